''' <summary>
''' Presents one source data group under the UTube type by passing every group, object and
''' callback-source member on to it, and adds a typed TubeLine property for its TubeLine sub-groups.
''' SourceGroup must be assigned first, because each forwarding member uses the source fields
''' without a check. The source is held three times, once per interface, so the calls need no casts.
''' Its events arrive through the WithEvents field and are raised again from this object, with
''' FreeMe coming out as the private ReleaseMe event. MakeFromTemplate builds the source and then
''' caches TubeLine.
''' </summary>
Public Class UTube
    Implements _IDGSpecialisation
    Implements _IGroupCallbackSource
    Implements _IDataObject
    Implements _IDataGroup

    ''' <summary>
    ''' Declared WithEvents, so assigning a new source detaches the handlers below from the old
    ''' group and attaches them to the new one.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup
    ''' <summary>
    ''' Same object as m_objSrcGroup, seen as _IDataObject; it is assigned only in the SourceGroup
    ''' setter.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    ''' <summary>
    ''' Same object again, seen as _IGroupCallbackSource, so handler registration can go straight to
    ''' the source.
    ''' </summary>
    Private m_intSrcGroupCBS As _IGroupCallbackSource

    ''' <summary>
    ''' Set only by sb_ConnectSpecialRefs, so TubeLine stays Nothing until MakeFromTemplate has run
    ''' or a built group is assigned. Assigning an unbuilt SourceGroup does not refresh it.
    ''' </summary>
    Private m_grpset_TubeLine As TubeLines


    ''' <summary>
    ''' Returns the field cached by sb_ConnectSpecialRefs and does not look the collection up on the
    ''' source at each call.
    ''' </summary>
    Public ReadOnly Property TubeLine() As _TubeLines
        Get
            Return Me.m_grpset_TubeLine
        End Get
    End Property
    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            Return Me.m_objSrcGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            ' The three fields are updated before the Template check, so that check reads the new
            ' source. Assigning Nothing clears all three fields but leaves the cached TubeLine as
            ' it was.
            Me.m_objSrcGroup = Value
            Me.m_intSrcGroupObj = Me.m_objSrcGroup
            Me.m_intSrcGroupCBS = Me.m_objSrcGroup
            ' A source that already has a template is treated as built, so its TubeLine collection
            ' is cached now; otherwise caching waits for MakeFromTemplate.
            If Not Me.m_objSrcGroup Is Nothing AndAlso Not Me.m_objSrcGroup.Template Is Nothing Then Me.sb_ConnectSpecialRefs()
        End Set
    End Property
#Region "_IDataGroup"


#Region " IDataGroup Interface Implementation "

    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            ' TryCast gives Nothing when the source is not an _IDataObject, and reading RootGroup
            ' from it then raises a NullReferenceException rather than returning Nothing;
            ' ParentGroup works the same way.
            Return TryCast(Me.m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(Me.m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set
    End Property
    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            Return Me.m_objSrcGroup.Items
        End Get
    End Property
    Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal Value As DataSet)
            Me.m_objSrcGroup.ParentDataSet = Value
        End Set
    End Property
    Public Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            Return TryCast(Me.m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(Me.m_objSrcGroup, _IDataObject).ParentGroup = Value
        End Set
    End Property
    ''' <summary>
    ''' As the default property, it lets callers write a group followed by a group name in brackets,
    ''' which is the form sb_ConnectSpecialRefs uses on the source.
    ''' </summary>
    Default Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            Return Me.m_objSrcGroup(sGroupName)
        End Get
    End Property
    Public ReadOnly Property SubGroups() As IDataGroups Implements _IDataGroup.SubGroups
        Get
            Return Me.m_objSrcGroup.SubGroups
        End Get
    End Property
    Public Property Tag() As Object Implements _IDataGroup.Tag
        Get
            Return Me.m_objSrcGroup.Tag
        End Get
        Set(ByVal Value As Object)
            Me.m_objSrcGroup.Tag = Value
        End Set
    End Property
    Public Property Template() As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Return Me.m_objSrcGroup.Template
        End Get
        Set(ByVal Value As _IDataGroupTemplate)
            Me.m_objSrcGroup.Template = Value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' The _IDataObject members from here on go through m_intSrcGroupObj instead of casting, so
    ''' they need SourceGroup set to an object that implements _IDataObject.
    ''' </summary>
    Public ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
        Get
            Return Me.m_intSrcGroupObj.ContainerDataSet
        End Get
    End Property
    Public ReadOnly Property DisplayName() As String Implements _IDataObject.DisplayName
        Get
            Return Me.m_intSrcGroupObj.DisplayName
        End Get
    End Property
    Public Property ID() As String Implements _IDataObject.ID
        Get
            Return Me.m_intSrcGroupObj.ID
        End Get
        Set(ByVal Value As String)
            Me.m_intSrcGroupObj.ID = Value
        End Set
    End Property
    Public ReadOnly Property ObjectName() As String Implements _IDataObject.ObjectName
        Get
            Return Me.m_intSrcGroupObj.ObjectName
        End Get
    End Property
    Public ReadOnly Property ObjectType() As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            Return Me.m_intSrcGroupObj.ObjectType
        End Get
    End Property


#End Region
    Private Sub sb_ConnectSpecialRefs()

        ' Reads the sub-group collection under the key "TubeLine", the key that UTubeTempl gives
        ' its TubeLine group reference, and stores it as TubeLines.
        Me.m_grpset_TubeLine = Me.m_objSrcGroup("TubeLine")

    End Sub
    Public Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanCreateSubGroup
        Return Me.m_objSrcGroup.CanCreateSubGroup(sGroupName)
    End Function
    Public Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanDeleteSubGroup
        Return Me.m_objSrcGroup.CanDeleteSubGroup(sGroupName)
    End Function
    Public Function CreateSubGroup(ByVal sGroupName As String) As _IDataGroup Implements _IDataGroup.CreateSubGroup
        Return Me.m_objSrcGroup.CreateSubGroup(sGroupName)
    End Function
    Public Sub DeleteSubGroup(ByVal sID As String) Implements _IDataGroup.DeleteSubGroup
        Me.m_objSrcGroup.DeleteSubGroup(sID)
    End Sub
    Public Function FindObject(ByVal sID As String) As _IDataObject Implements _IDataGroup.FindObject
        Return Me.m_objSrcGroup.FindObject(sID)
    End Function
    Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        ' The source is built first, so the lookup that follows finds the TubeLine sub-groups the
        ' template has just created.
        Me.m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)

        Me.sb_ConnectSpecialRefs()
    End Sub
    ''' <summary>
    ''' Frees only the source; the source fields and the cached TubeLine keep their references
    ''' afterwards.
    ''' </summary>
    Public Sub Free() Implements _IDataGroup.Free
        Me.m_objSrcGroup.Free()
    End Sub
    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        Me.m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub
    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
        Me.m_objSrcGroup.Reset(bDeep)
    End Sub

    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
        ' Loading XML does not call sb_ConnectSpecialRefs, so TubeLine still holds the collection
        ' that was cached before the load.
        Me.m_intSrcGroupObj.LoadXML(intElement)
    End Sub
    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return Me.m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function

    ''' <summary>
    ''' Handlers are registered on the source itself; this object keeps no handler list of its own.
    ''' </summary>
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        Me.m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)

    End Sub
    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        Me.m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)

    End Sub

    ''' <summary>
    ''' Each handler below raises the source's event again with the same ByRef arguments, so
    ''' listeners attached to this object see sub-group changes made on the source.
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
    ''' The source's FreeMe is passed on through ReleaseMe, the private event that implements
    ''' _IDataGroup.FreeMe.
    ''' </summary>
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        RaiseEvent ReleaseMe(intGroup)
    End Sub


    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
    ''' <summary>
    ''' Because it is private, it can be handled only through an _IDataGroup reference, not through
    ''' a UTube-typed one.
    ''' </summary>
    Private Event ReleaseMe As _IDataGroup.FreeMeEventHandler Implements _IDataGroup.FreeMe

End Class
