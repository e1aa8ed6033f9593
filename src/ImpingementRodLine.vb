''' <summary>
''' Wraps a generic data group and forwards the _IDataGroup, _IDataObject and callback-source
''' members to it, adding a typed CentrePosition view. Setting SourceGroup stores the wrapped group
''' under three interface types and, when that group has a template, resolves CentrePosition from
''' it. MakeFromTemplate builds the wrapped group and then resolves CentrePosition too. Events from
''' the wrapped group are raised again as this object's own, so listeners attached here see
''' sub-group creation, deletion and free requests. SourceGroup must be set before any other member
''' is used, because each forward dereferences the stored group.
''' </summary>
Public Class ImpingementRodLine
    Implements _ImpingementRodLine
    Implements _IDGSpecialisation
    Implements _IGroupCallbackSource
    Implements _IDataObject
    Implements _IDataGroup
    ''' <summary>
    ''' WithEvents lets the handlers below receive the wrapped group's events, and reassigning
    ''' SourceGroup moves those subscriptions to the new group.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup
    ''' <summary>
    ''' These two hold the same object as m_objSrcGroup, seen through _IDataObject and
    ''' _IGroupCallbackSource. The SourceGroup setter keeps all three in step.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    Private m_intSrcGroupCBS As _IGroupCallbackSource


    Private m_grpset_CentrePosition As CentrePositions
    ''' <summary>
    ''' This is Nothing until MakeFromTemplate, or assigning a built SourceGroup, has run
    ''' sb_ConnectSpecialRefs; assigning an unbuilt group does not connect it.
    ''' </summary>
    Public ReadOnly Property CentrePosition() As _CentrePositions Implements _ImpingementRodLine.CentrePosition
        Get
            CentrePosition = m_grpset_CentrePosition
        End Get
    End Property

    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            SourceGroup = m_objSrcGroup
        End Get
        Set(ByVal intSrcGrp As _IDataGroup)
            m_objSrcGroup = intSrcGrp
            m_intSrcGroupObj = m_objSrcGroup
            m_intSrcGroupCBS = m_objSrcGroup
            ' The lookup runs only when a group is present and has a template. Otherwise
            ' CentrePosition keeps its previous value, so assigning Nothing leaves it pointing at
            ' the earlier group's set.
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property
    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            Return m_objSrcGroup.Items
        End Get
    End Property
    Public WriteOnly Property ParentDataSet() As DrabeVo.DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal Value As DrabeVo.DataSet)
            m_objSrcGroup.ParentDataSet = Value
        End Set
    End Property
    Public Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            ' TryCast yields Nothing if the wrapped group does not implement _IDataObject, and the
            ' member access then throws NullReferenceException. The same holds for RootGroup.
            Return TryCast(m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).ParentGroup = Value
        End Set
    End Property

    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            Return TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get

        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set
    End Property

    ''' <summary>
    ''' Implements _IDataGroup.SubGroupList; it reaches sub-group sets by name through the source
    ''' group's default property.
    ''' </summary>
    Public ReadOnly Property SubGroupList(ByVal sGroupName) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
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
        Set(ByVal Value)
            m_objSrcGroup.Tag = Value
        End Set
    End Property

    Public Property Template() As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Return m_objSrcGroup.Template
        End Get
        Set(ByVal Value As _IDataGroupTemplate)
            m_objSrcGroup.Template = Value
        End Set
    End Property

    Public ReadOnly Property ContainerDataSet() As DrabeVo.DataSet Implements _IDataObject.ContainerDataSet
        Get
            ' The _IDataObject members read through the copy stored by the SourceGroup setter, not
            ' through a fresh cast.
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
        Set(ByVal Value As String)
            m_intSrcGroupObj.ID = Value
        End Set
    End Property
    Public ReadOnly Property ObjectName() As String Implements _IDataObject.ObjectName
        Get
            Return m_intSrcGroupObj.ObjectName
        End Get
    End Property

    Public ReadOnly Property ObjectType() As DrabeVo.IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            Return m_intSrcGroupObj.ObjectType
        End Get
    End Property

    Private Sub sb_ConnectSpecialRefs()
        ' DirectCast requires the default-property lookup to return a CentrePositions instance.
        ' Any other type throws InvalidCastException, while Nothing passes through and leaves
        ' CentrePosition empty.
        m_grpset_CentrePosition = DirectCast(m_objSrcGroup("CentrePosition"), CentrePositions)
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
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        ' This runs after the build so that the lookup reads the group as it was built from
        ' intTempl.
        sb_ConnectSpecialRefs()
    End Sub


    Public Sub Free() Implements _IDataGroup.Free
        ' Only the wrapped group is freed. CentrePosition and the stored references stay as they
        ' were.
        m_objSrcGroup.Free()
    End Sub
    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub
    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
        m_objSrcGroup.Reset(bDeep)
    End Sub

    'Interface implementations for GroupCallBackSource
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        ' Handlers are registered on the wrapped group itself; this object keeps no handler list
        ' of its own.
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub
    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub
    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function

    Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As DrabeVo._IDataGroup, ByRef intNewGroup As DrabeVo._IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
        ' The arguments pass through unchanged, so they name the objects the wrapped group
        ' supplied, not this wrapper.
        RaiseEvent CreatedSubGroup(intParent, intNewGroup)
    End Sub

    Private Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As DrabeVo._IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup
        RaiseEvent DeletedSubGroup(intParent, sSubGroupID)
    End Sub

    Private Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As DrabeVo._IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup
        RaiseEvent DeletingSubGroup(intParent, sSubGroupID)
    End Sub

    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As DrabeVo._IDataGroup) Handles m_objSrcGroup.FreeMe
        ' The wrapped group's FreeMe is raised again as ReleaseMe, which is private but implements
        ' _IDataGroup.FreeMe.
        RaiseEvent ReleaseMe(intGroup)
    End Sub

    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
    ''' <summary>
    ''' Being private, this event can be subscribed to only through the _IDataGroup interface.
    ''' </summary>
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe
End Class
