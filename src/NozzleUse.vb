' Wraps a generic data group, assigned through SourceGroup, and passes nearly every group, object
' and callback member through to it. It adds typed access to the group's two items, "useType" and
' "location". The same source object is kept under three interface views, all cast once in the
' SourceGroup setter. SourceGroup must be set before any other member is used. The item references
' are cached either when an already built group is assigned or after MakeFromTemplate builds one.
' Events raised by the source group are raised again from the wrapper, so listeners attached to
' the wrapper receive them.
Option Strict On

Public Class NozzleUse
    Implements _NozzleUse, _IDataGroup, _IDGSpecialisation, _IGroupCallbackSource, _IDataObject

    Public Event CreatedSubGroup As _IDataGroup.CreatedSubGroupEventHandler Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup As _IDataGroup.DeletingSubGroupEventHandler Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup As _IDataGroup.DeletedSubGroupEventHandler Implements _IDataGroup.DeletedSubGroup
    Private Event ReleaseMe As _IDataGroup.FreeMeEventHandler Implements _IDataGroup.FreeMe

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses at the end of the class receive the source
    ''' group's events. Assigning a new group moves the subscription from the old object to the new
    ''' one.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup
    ''' <summary>
    ''' Holds the same object as m_objSrcGroup, cast to _IDataObject. CType throws
    ''' InvalidCastException when the assigned group lacks that interface.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    Private m_intSrcGroupCBS As _IGroupCallbackSource

    ''' <summary>
    ''' Nothing until sb_ConnectSpecialRefs runs, from MakeFromTemplate or on assigning a built
    ''' group. Using the typed accessors before that throws NullReferenceException.
    ''' </summary>
    Private m_var_useType As IDataItem
    ''' <summary>
    ''' Cached with m_var_useType by the same routine, so it becomes usable at the same time.
    ''' </summary>
    Private m_var_location As IDataItem

    Public ReadOnly Property useType As _IDataItem Implements _NozzleUse.useType
        Get
            Return m_var_useType
        End Get
    End Property
    ''' <summary>
    ''' eSource chooses which stored value is read or written, and defaults to dsStdOrder. The
    ''' stored value is converted back to NozzleUseType with CType, which works because the template
    ''' registers each enumeration entry under the integer value of that enum member.
    ''' </summary>
    Public Property useTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.NozzleUseType
        Get
            Return CType(m_var_useType.Value(eSource), ExchangerPackage.NozzleUseType)
        End Get
        Set(ByVal Value As ExchangerPackage.NozzleUseType)
            m_var_useType.Value(eSource) = Value
        End Set
    End Property
    Public ReadOnly Property location As _IDataItem Implements _NozzleUse.location
        Get
            Return m_var_location
        End Get
    End Property
    ''' <summary>
    ''' The item is defined as a single in the template, and CDbl widens it to Double when read.
    ''' </summary>
    Public Property locationValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _NozzleUse.locationValue
        Get
            Return CDbl(m_var_location.Value(eSource))
        End Get
        Set(ByVal Value As Double)
            m_var_location.Value(eSource) = Value
        End Set
    End Property

    Public Property SourceGroup As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            Return m_objSrcGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            ' The three interface views are replaced together so that they always refer to the
            ' same object.
            m_objSrcGroup = Value
            m_intSrcGroupObj = CType(m_objSrcGroup, _IDataObject)
            m_intSrcGroupCBS = CType(m_objSrcGroup, _IGroupCallbackSource)
            ' The refs are connected only when the group already has a template, meaning it was
            ' already built. A group that is not yet built gets its refs later, from
            ' MakeFromTemplate.
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

    Public Property RootGroup As _IDataGroup Implements _IDataObject.RootGroup
        Get
            ' TryCast gives Nothing when the source group lacks _IDataObject, and the member
            ' access then throws NullReferenceException.
            Return TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set
    End Property

    Public ReadOnly Property Items As IDataItems Implements _IDataGroup.Items
        Get
            Return m_objSrcGroup.Items
        End Get
    End Property

    ''' <summary>
    ''' Called to set the parent to be the collection in a data set
    ''' </summary>
    ''' <remarks>
    ''' This property should ONLY be called by the containing DataSet or possibly ParentGroup.
    ''' This is NOT used for defining the Group's ParentGroup, just its ParentDataSet 
    ''' condition.
    ''' </remarks>
    Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal Value As DataSet)
            ' Only the source group records the data set; the wrapper keeps no copy of it.
            m_objSrcGroup.ParentDataSet = Value
        End Set
    End Property
    ''' <summary>
    ''' Points to DataGroups that contains this DataGroup
    ''' </summary>
    Public Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            Return TryCast(m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).ParentGroup = Value
        End Set
    End Property
    Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            Return m_objSrcGroup.SubGroupList(sGroupName)
        End Get
    End Property
    Public ReadOnly Property SubGroups As IDataGroups Implements _IDataGroup.SubGroups
        Get
            Return m_objSrcGroup.SubGroups
        End Get
    End Property
    Public Property Tag() As Object Implements _IDataGroup.Tag
        Get
            Return m_objSrcGroup.Tag
        End Get
        Set(ByVal Value As Object)
            m_objSrcGroup.Tag = Value
        End Set
    End Property
    Public Property Template As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Return m_objSrcGroup.Template
        End Get
        Set(ByVal Value As _IDataGroupTemplate)
            m_objSrcGroup.Template = Value
        End Set
    End Property
    Public ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
        Get
            Return m_intSrcGroupObj.ContainerDataSet
        End Get
    End Property
    Public ReadOnly Property DisplayName() As String Implements _IDataObject.DisplayName
        Get
            Return m_intSrcGroupObj.DisplayName
        End Get
    End Property

    ''' <summary>
    ''' The ID Property identifies the specific object as well as the group
    ''' object which holds it.
    ''' </summary>
    Public Property ID As String Implements _IDataObject.ID
        Get
            Return m_intSrcGroupObj.ID
        End Get
        Set(ByVal Value As String)
            m_intSrcGroupObj.ID = Value
        End Set
    End Property
    Public ReadOnly Property ObjectName As String Implements _IDataObject.ObjectName
        Get
            Return m_intSrcGroupObj.ObjectName
        End Get
    End Property
    Public ReadOnly Property ObjectType As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            Return m_intSrcGroupObj.ObjectType
        End Get
    End Property
    Private Sub sb_ConnectSpecialRefs()
        ' The keys must match those passed to AddItem in NozzleUseTempl. If either side is
        ' renamed, the lookup no longer finds the item.
        m_var_useType = CType(m_objSrcGroup.Items.Item("useType"), IDataItem)
        m_var_location = CType(m_objSrcGroup.Items.Item("location"), IDataItem)
    End Sub
    Public Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanCreateSubGroup
        Return m_objSrcGroup.CanCreateSubGroup(sGroupName)
    End Function
    Public Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanDeleteSubGroup
        Return m_objSrcGroup.CanDeleteSubGroup(sGroupName)
    End Function
    Public Function CreateSubGroup(ByVal sGroupName As String) As _IDataGroup Implements _IDataGroup.CreateSubGroup
        Return m_objSrcGroup.CreateSubGroup(sGroupName)
    End Function
    Public Sub DeleteSubGroup(ByVal sID As String) Implements _IDataGroup.DeleteSubGroup
        m_objSrcGroup.DeleteSubGroup(sID)
    End Sub
    Public Function FindObject(ByVal sID As String) As _IDataObject Implements _IDataGroup.FindObject
        Return m_objSrcGroup.FindObject(sID)
    End Function
    Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        ' The source group must be built first, because the items looked up next exist only after
        ' construction.
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        sb_ConnectSpecialRefs()
    End Sub
    Public Sub Free() Implements _IDataGroup.Free
        ' Only the source group is freed. The cached item references and the event subscription
        ' stay in place on the wrapper.
        m_objSrcGroup.Free()
    End Sub
    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub
    Public Sub Reset(Optional bDeep As Boolean = True) Implements _IDataGroup.Reset
        m_objSrcGroup.Reset(bDeep)
    End Sub
    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub
    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function
    'now the event forwarding
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, _
                          Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        ' Handlers are registered directly on the source group's callback source, and the wrapper
        ' keeps no list of its own.
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub
    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub
    ''' <summary>
    ''' The arguments are passed on unchanged, so intParent is whatever the source group supplied,
    ''' not this wrapper. Because they are ByRef, any change a listener makes flows back to the
    ''' source's raise.
    ''' </summary>
    Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
        RaiseEvent CreatedSubGroup(intParent, intNewGroup)
    End Sub
    Private Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup
        RaiseEvent DeletedSubGroup(intParent, sSubGroupID)
    End Sub
    Private Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup
        RaiseEvent DeletingSubGroup(intParent, sSubGroupID)
    End Sub
    ''' <summary>
    ''' The FreeMe event is raised again through the private ReleaseMe event. ReleaseMe implements
    ''' _IDataGroup.FreeMe, so listeners subscribed through that interface still receive it.
    ''' </summary>
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        RaiseEvent ReleaseMe(intGroup)
    End Sub
End Class
