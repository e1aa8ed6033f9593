' TubeRow presents a data group by wrapping a source group and passing its group, data-object and
' callback-source members through to it. It also relays the source's events. The source is held in
' three fields, one per interface, all taken from the same object in the SourceGroup setter.
' SourceGroup must be set before other members are used, since the delegating members dereference
' these fields. The class also caches a typed reference to the source's "TubeLine" sub-group list,
' refreshed after a template build or when a built source is assigned.
Imports System.Xml

Public Class TubeRow
    Implements _IDGSpecialisation
    Implements _IGroupCallbackSource
    Implements _IDataObject
    Implements _IDataGroup

    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe

    ''' <summary>
    ''' Declared WithEvents so the four handlers at the end attach to whatever object is assigned
    ''' here. Reassigning SourceGroup moves the subscription to the new source and stops relaying
    ''' events from the old one.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup
    ''' <summary>
    ''' Same object as m_objSrcGroup seen through _IDataObject. It backs ContainerDataSet,
    ''' DisplayName, ID, ObjectName, ObjectType, LoadXML and MakeXMLContent, and stays Nothing until
    ''' SourceGroup is assigned.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    ''' <summary>
    ''' Same object seen through _IGroupCallbackSource, used only by the two handler registration
    ''' methods.
    ''' </summary>
    Private m_intSrcGroupCBS As _IGroupCallbackSource
    ''' <summary>
    ''' This is filled by MakeFromTemplate or by assigning a built group. Until then, TubeLine
    ''' returns Nothing.
    ''' </summary>
    Private m_grpset_TubeLine As TubeLines

    ''' <summary>
    ''' Returns the cached set rather than looking it up on the source each time. It reflects only
    ''' the state at the last template build or built-source assignment.
    ''' </summary>
    Public ReadOnly Property TubeLine() As _TubeLines
        Get
            Return m_grpset_TubeLine
        End Get
    End Property
    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            Return m_objSrcGroup
        End Get
        Set(ByVal value As _IDataGroup)
            ' The source group is stored first so the two interface views below are taken from the
            ' same object. The source must also implement _IDataObject and _IGroupCallbackSource,
            ' or these implicit conversions fail. Only a built source (Template set) refreshes the
            ' cached TubeLine set here.
            m_objSrcGroup = value
            m_intSrcGroupObj = m_objSrcGroup
            m_intSrcGroupCBS = m_objSrcGroup
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            ' Goes through a fresh TryCast of the source rather than m_intSrcGroupObj. Both are
            ' the same object once SourceGroup is set, but if the source is Nothing or not an
            ' _IDataObject the member access throws.
            Return TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = value
        End Set
    End Property

    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            Return m_objSrcGroup.Items
        End Get
    End Property

    Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal value As DataSet)
            m_objSrcGroup.ParentDataSet = value
        End Set
    End Property
    Public Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            Return TryCast(m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(ByVal value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).ParentGroup = value
        End Set
    End Property

    Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            ' Indexes the source group by name through its default member, the same lookup form
            ' sb_ConnectSpecialRefs uses for "TubeLine".
            Return m_objSrcGroup(sGroupName)
        End Get
    End Property
    Public ReadOnly Property SubGroups() As IDataGroups Implements _IDataGroup.SubGroups
        Get
            Return m_objSrcGroup.SubGroups
        End Get
    End Property

    Public Property Tag() As Object Implements _IDataGroup.Tag
        Get
            Return m_objSrcGroup.Tag
        End Get
        Set(ByVal value As Object)
            m_objSrcGroup.Tag = value
        End Set
    End Property


#Region "LINK_TO_TEMPLATE"
    Public Property Template() As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Return m_objSrcGroup.Template
        End Get
        Set(ByVal Value As _IDataGroupTemplate)
            m_objSrcGroup.Template = Value
        End Set
    End Property
#End Region
#Region "LINK_TO_IDATAOBJECT"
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
    Public Property ID() As String Implements _IDataObject.ID
        Get
            Return m_intSrcGroupObj.ID
        End Get
        Set(ByVal value As String)
            m_intSrcGroupObj.ID = value
        End Set
    End Property
    Public ReadOnly Property ObjectName() As String Implements _IDataObject.ObjectName
        Get
            Return m_intSrcGroupObj.ObjectName
        End Get
    End Property
    Public ReadOnly Property ObjectType() As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            Return m_intSrcGroupObj.ObjectType
        End Get
    End Property
#End Region

    Private Sub sb_ConnectSpecialRefs()
        ' Uses the key "TubeLine", which TubeRowTempl registers as a group reference. The implicit
        ' conversion to TubeLines throws if the list returned is of another type.
        m_grpset_TubeLine = m_objSrcGroup("TubeLine")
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
        ' The source is built first so its sub-group lists exist. Refreshing the cache before this
        ' call would read the lists as they were before the build.
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        sb_ConnectSpecialRefs()
    End Sub
    ''' <summary>
    ''' Only the source is freed. The cached TubeLine reference and the three interface fields still
    ''' point at their objects afterwards.
    ''' </summary>
    Public Sub Free() Implements _IDataGroup.Free
        m_objSrcGroup.Free()
    End Sub
    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub
    ''' <summary>
    ''' Deep reset is the default. The cached TubeLine set is not refreshed here, so it keeps
    ''' referring to the object it held before the reset.
    ''' </summary>
    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
        m_objSrcGroup.Reset(bDeep)
    End Sub
    Public Sub LoadXML(ByRef intElement As XmlElement) Implements _IDataObject.LoadXML
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub
    Public Function MakeXMLContent(ByRef XMLDoc As XmlDocument) As XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        ' Registration lives on the source group; this wrapper keeps no handler list of its own,
        ' so RemoveHandler_Renamed must reach the same source to undo it.
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub
    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub
    Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
        ' Each relay passes the source's ByRef arguments on unchanged, so listeners see the parent
        ' group exactly as the source reported it.
        RaiseEvent CreatedSubGroup(intParent, intNewGroup)
    End Sub
    Private Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup
        RaiseEvent DeletedSubGroup(intParent, sSubGroupID)
    End Sub
    Private Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup
        RaiseEvent DeletingSubGroup(intParent, sSubGroupID)
    End Sub
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        ' The source's FreeMe is re-raised through the private ReleaseMe event, which implements
        ' _IDataGroup.FreeMe. Listeners attached through that interface therefore receive it.
        RaiseEvent ReleaseMe(intGroup)
    End Sub
End Class
