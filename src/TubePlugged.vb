' Wraps a generic data group as a tube-plugged record, with typed access to its TubeLineIndex and
' TubeLineNumber items and its CentrePosition sub-group. Every group, object and callback member
' forwards to the source set through SourceGroup. The source's events are re-raised from this
' object. The typed members use references cached by sb_ConnectSpecialRefs, so SourceGroup must be
' set first. After that, either MakeFromTemplate or a source that already has a template must come
' before any typed access.
Option Strict Off
Option Explicit On

Public Class TubePlugged
    Implements _TubePlugged
	Implements _IDGSpecialisation
	Implements _IGroupCallbackSource
	Implements _IDataObject
	Implements _IDataGroup
	
	''' <summary>
	''' WithEvents binds the relay handlers at the end of the class to whichever group is currently
	''' assigned. Reassigning the field unhooks the previous source.
	''' </summary>
	Private WithEvents m_objSrcGroup As _IDataGroup
	''' <summary>
	''' Points to the same object as m_objSrcGroup. It and the next field hold that object through
	''' the _IDataObject and _IGroupCallbackSource views, so forwarding members need no cast.
	''' </summary>
	Private m_intSrcGroupObj As _IDataObject
	Private m_intSrcGroupCBS As _IGroupCallbackSource
	''' <summary>
	''' These cached references stay Nothing until MakeFromTemplate, or assigning a built SourceGroup,
	''' calls sb_ConnectSpecialRefs.
	''' Until then the typed properties throw NullReferenceException.
	''' </summary>
	Private m_var_TubeLineIndex As IDataItem
	Private m_var_TubeLineNumber As IDataItem
	Private m_grp_CentrePosition As CentrePosition
	
	Public ReadOnly Property TubeLineIndex() As _IDataItem Implements _TubePlugged.TubeLineIndex
        Get
            TubeLineIndex = m_var_TubeLineIndex
        End Get
    End Property

    ''' <summary>
    ''' Reads or writes through the cached item for the chosen data source, which is dsStdOrder when
    ''' omitted. The Integer comes from an implicit run-time conversion of Value.
    ''' </summary>
    Public Property TubeLineIndexValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer
        Get
            TubeLineIndexValue = m_var_TubeLineIndex.Value(eSource)
        End Get
        Set(ByVal Value As Integer)
            m_var_TubeLineIndex.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property TubeLineNumber() As _IDataItem Implements _TubePlugged.TubeLineNumber
        Get
            TubeLineNumber = m_var_TubeLineNumber
        End Get
    End Property

    ''' <summary>
    ''' Follows the same pattern as TubeLineIndexValue, but this property is also exposed through
    ''' the _TubePlugged interface.
    ''' </summary>
    Public Property TubeLineNumberValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer Implements _TubePlugged.TubeLineNumberValue
        Get
            TubeLineNumberValue = m_var_TubeLineNumber.Value(eSource)
        End Get
        Set(ByVal Value As Integer)
            m_var_TubeLineNumber.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property CentrePosition() As _CentrePosition Implements _TubePlugged.CentrePosition
        Get
            CentrePosition = m_grp_CentrePosition
        End Get
    End Property
    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            SourceGroup = m_objSrcGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            ' Stores one object under three interface types. With Option Strict Off the
            ' conversions happen at run time, so a source lacking _IDataObject or
            ' _IGroupCallbackSource raises InvalidCastException here rather than later.
            m_objSrcGroup = Value
            m_intSrcGroupObj = m_objSrcGroup
            m_intSrcGroupCBS = m_objSrcGroup
            ' The cached references are refreshed only when the new source is not Nothing and
            ' already has a template. Otherwise they keep their previous values, which may belong
            ' to an earlier source, until MakeFromTemplate runs.
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property
    Public Property ID() As String Implements _IDataObject.ID
        Get
            ID = m_intSrcGroupObj.ID
        End Get
        Set(ByVal Value As String)
            m_intSrcGroupObj.ID = Value
        End Set
    End Property

    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            Items = m_objSrcGroup.Items
        End Get
    End Property

    Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal Value As DataSet)
            m_objSrcGroup.ParentDataSet = Value
        End Set
    End Property

    Public Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            ' Reaches the _IDataObject view with TryCast on each call instead of through
            ' m_intSrcGroupObj. Both refer to the same source object.
            ParentGroup = TryCast(m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).ParentGroup = Value
        End Set
    End Property

    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            RootGroup = TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set
    End Property

    Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            SubGroupList = m_objSrcGroup.SubGroupList(sGroupName)
        End Get
    End Property

    Public ReadOnly Property SubGroups() As IDataGroups Implements _IDataGroup.SubGroups
        Get
            SubGroups = m_objSrcGroup.SubGroups
        End Get
    End Property

    Public Property Tag() As Object Implements _IDataGroup.Tag
        Get
            Tag = m_objSrcGroup.Tag
        End Get
        Set(ByVal objTag As Object)
            m_objSrcGroup.Tag = objTag
        End Set
    End Property

    Public Property Template() As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Template = m_objSrcGroup.Template
        End Get
        Set(ByVal Value As _IDataGroupTemplate)
            m_objSrcGroup.Template = Value
        End Set
	End Property
	
    Public ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
        Get
            ContainerDataSet = m_intSrcGroupObj.ContainerDataSet
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String Implements _IDataObject.DisplayName
        Get
            DisplayName = m_intSrcGroupObj.DisplayName
        End Get
    End Property

    Public ReadOnly Property ObjectName() As String Implements _IDataObject.ObjectName
        Get
            ObjectName = m_intSrcGroupObj.ObjectName
        End Get
    End Property

    Public ReadOnly Property ObjectType() As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            ObjectType = m_intSrcGroupObj.ObjectType
        End Get
	End Property
	
	''' <summary>
	''' Looks up the two items by key in the source's Items and takes the first entry of the
	''' CentrePosition list. The CType raises InvalidCastException if that entry is not a
	''' CentrePosition instance.
	''' </summary>
	Private Sub sb_ConnectSpecialRefs()
		With m_objSrcGroup
			m_var_TubeLineIndex = .Items.Item("TubeLineIndex")
			m_var_TubeLineNumber = .Items.Item("TubeLineNumber")
            m_grp_CentrePosition = CType(.SubGroupList("CentrePosition").Item(1), CentrePosition)
        End With
    End Sub

    Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanCreateSubGroup
        CanCreateSubGroup = m_objSrcGroup.CanCreateSubGroup(sGroupName)
    End Function

    Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanDeleteSubGroup
        CanDeleteSubGroup = m_objSrcGroup.CanDeleteSubGroup(sGroupName)
    End Function

    Function CreateSubGroup(ByVal sGroupName As String) As _IDataGroup Implements _IDataGroup.CreateSubGroup
        CreateSubGroup = m_objSrcGroup.CreateSubGroup(sGroupName)
    End Function

    Sub DeleteSubGroup(ByVal sID As String) Implements _IDataGroup.DeleteSubGroup
        m_objSrcGroup.DeleteSubGroup(sID)
    End Sub

    Function FindObject(ByVal sID As String) As _IDataObject Implements _IDataGroup.FindObject
        FindObject = m_objSrcGroup.FindObject(sID)
    End Function

    ''' <summary>
    ''' Builds the source first and only then caches references. In the reverse order, the items and
    ''' sub-groups would be looked up before the template had created them.
    ''' </summary>
    Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        sb_ConnectSpecialRefs()
    End Sub

    ''' <summary>
    ''' Frees the source only. The cached item and sub-group references stay assigned.
    ''' </summary>
    Public Sub Free() Implements _IDataGroup.Free
        m_objSrcGroup.Free()
    End Sub

    Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub

    Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
        m_objSrcGroup.Reset(bDeep)
    End Sub

    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub

    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        MakeXMLContent = m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function


    ''' <summary>
    ''' Handlers are registered on the source itself, so they receive its callbacks directly.
    ''' bCheckForExisting is passed through unchanged.
    ''' </summary>
    Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup

    ''' <summary>
    ''' Relays the source's event with its original arguments, so intParent is the source group
    ''' rather than this wrapper. Because the parameters are ByRef, a handler's change to an
    ''' argument flows back to the source's RaiseEvent.
    ''' </summary>
    Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As ATVInterfacesVB._IDataGroup, ByRef intNewGroup As ATVInterfacesVB._IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
        RaiseEvent CreatedSubGroup(intParent, intNewGroup)
    End Sub


    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup

    ''' <summary>
    ''' Deletion events use the same relay and keep sSubGroupID exactly as the source reported it.
    ''' </summary>
    Private Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As ATVInterfacesVB._IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup
        RaiseEvent DeletedSubGroup(intParent, sSubGroupID)
    End Sub

    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup

    Private Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As ATVInterfacesVB._IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup
        RaiseEvent DeletingSubGroup(intParent, sSubGroupID)
    End Sub

    ''' <summary>
    ''' The private name ReleaseMe still fulfils _IDataGroup.FreeMe through Implements. Subscribers
    ''' using the interface therefore see it as FreeMe.
    ''' </summary>
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe

    ''' <summary>
    ''' Forwards the source's FreeMe with the argument the source supplied, unchanged.
    ''' </summary>
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As ATVInterfacesVB._IDataGroup) Handles m_objSrcGroup.FreeMe
        RaiseEvent ReleaseMe(intGroup)
    End Sub
End Class
