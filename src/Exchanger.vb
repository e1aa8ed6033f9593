' Wraps a source data group and makes it usable through the data-group, data-object and
' callback-source interfaces by forwarding their members to that group, while adding typed access
' to its Shell, TubeBundle, FrontHead and RearHead sub-groups. SourceGroup must be assigned first:
' it stores the group and two interface views of it that the forwarding members read, and none of
' them checks for Nothing. The typed sub-group references are filled from the group's named
' sub-group lists, either when a built group is assigned or after MakeFromTemplate builds one.
' Events raised by the source group are caught through WithEvents and raised again from this
' object.
Option Explicit On
Option Strict On

#Region "   Imports statements"

#End Region

''' <summary>
''' The _Exchanger properties return cached typed references; the other four interfaces are met by
''' delegating to m_objSrcGroup or one of its two cast views.
''' </summary>
Public Class Exchanger
    Implements _Exchanger
    Implements _IDGSpecialisation
    Implements _IGroupCallbackSource
    Implements _IDataObject
    Implements _IDataGroup

#Region "Class declarations"
    ''' <summary>
    ''' Raised only when the source group raises its own CreatedSubGroup, so subscribers to this
    ''' object see sub-groups created on the source.
    ''' </summary>
    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup                              'See IDataGroup.vb
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup                'See IDataGroup.vb
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup                 'See IDataGroup.vb
    ''' <summary>
    ''' Declared Private but still reachable through _IDataGroup.FreeMe, so handlers attached via
    ''' the interface receive it; it is raised only when the source group raises FreeMe.
    ''' </summary>
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe                   'See IDataGroup.vb


    ''' <summary>
    ''' WithEvents makes each assignment in SourceGroup detach the handlers at the end of the class
    ''' from the previous group and attach them to the new one, so only the current source's events
    ''' are forwarded.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup                                 'Group storing the data being exchanged

    ''' <summary>
    ''' The same object as m_objSrcGroup viewed as _IDataObject; the _IDataObject properties and the
    ''' XML methods go through it, and SourceGroup sets it together with m_objSrcGroup.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    ''' <summary>
    ''' The same object viewed as _IGroupCallbackSource, used only for handler registration.
    ''' </summary>
    Private m_intSrcGroupCBS As _IGroupCallbackSource


    ''' <summary>
    ''' Typed references to the first entry of each named sub-group list, cached by
    ''' sb_ConnectSpecialRefs; neither the sub-group events nor Free refresh or clear them.
    ''' </summary>
    Private m_grp_Shell As HXShell
    Private m_grp_TubeBundle As TubeBundle
    Private m_grp_FrontHead As FrontHead
    Private m_grp_RearHead As RearHead

#End Region

#Region "_IDataGroup PROPERTIES"
    '------------------------------------------------------------------------------------------------------------------------------------------
    'PUBLIC        FROM       _Exchanger              Shell
    Public ReadOnly Property HXShell() As _HXShell Implements _Exchanger.HXShell
        Get
            ' Returns Nothing until MakeFromTemplate runs or a built group is assigned.
            Return m_grp_Shell
        End Get
    End Property
    '------------------------------------------------------------------------------------------------------------------------------------------
    'PUBLIC        FROM       _Exchanger              TubeBundle
    Public ReadOnly Property TubeBundle() As _TubeBundle Implements _Exchanger.TubeBundle
        Get
            Return m_grp_TubeBundle
        End Get
    End Property
    '------------------------------------------------------------------------------------------------------------------------------------------
    'PUBLIC        FROM       _Exchanger              FrontHead
    Public ReadOnly Property FrontHead() As _FrontHead Implements _Exchanger.FrontHead
        Get
            Return m_grp_FrontHead
        End Get
    End Property
    '------------------------------------------------------------------------------------------------------------------------------------------
    'PUBLIC        FROM       _Exchanger              RearHead
    Public ReadOnly Property RearHead() As _RearHead Implements _Exchanger.RearHead
        Get
            Return m_grp_RearHead
        End Get
    End Property
    '------------------------------------------------------------------------------------------------------------------------------------------
    'PUBLIC         FROM       _IDGSpecialisation      SourceGroup
    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Set(ByVal Value As _IDataGroup)
            ' A built group (Template set) fills the four typed sub-group references here; for
            ' an unbuilt group only MakeFromTemplate does, and Nothing leaves them as they were.
            m_objSrcGroup = Value

            ' CType to an interface throws InvalidCastException if the assigned group does not
            ' implement _IDataObject and _IGroupCallbackSource; Nothing passes through as Nothing,
            ' leaving the forwarding members unusable until a group is set.
            m_intSrcGroupObj = CType(m_objSrcGroup, _IDataObject)
            m_intSrcGroupCBS = CType(m_objSrcGroup, _IGroupCallbackSource)
            ' AndAlso stops Template from being read when Value is Nothing.
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
        Get
            Return m_objSrcGroup
        End Get
    End Property
    '------------------------------------------------------------------------------------------------------------------------------------------
    'PUBLIC         FROM       _IDataObject            RootGroup
    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            ' Reads through the source group's _IDataObject view; with no source group set, the
            ' member access throws NullReferenceException.
            Return TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set
    End Property

    '------------------------------------------------------------------------------------------------------------------------------------------
    'PUBLIC         FROM       _IDataGroup             Items
    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            ' From here on the members are plain pass-throughs, and each throws
            ' NullReferenceException if SourceGroup has not been set.
            Return m_objSrcGroup.Items
        End Get
    End Property

    '------------------------------------------------------------------------------------------------------------------------------------------
    'PUBLIC         FROM       _IDataGroup             ParentDataSet
    Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal Value As DataSet)
            m_objSrcGroup.ParentDataSet = Value
        End Set
    End Property

    '------------------------------------------------------------------------------------------------------------------------------------------
    'PUBLIC         FROM       _IDataObject            ParentGroup
    Public Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            Return TryCast(m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).ParentGroup = Value
        End Set
    End Property

    '------------------------------------------------------------------------------------------------------------------------------------------
    'PUBLIC         FROM       _IDataGroup             SubGroup
    Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            ' sb_ConnectSpecialRefs calls the source's version of this property with the four
            ' literal sub-group names.
            Return m_objSrcGroup.SubGroupList(sGroupName)
        End Get
    End Property
    Public ReadOnly Property SubGroups() As IDataGroups Implements _IDataGroup.SubGroups
        Get
            Return m_objSrcGroup.SubGroups
        End Get
    End Property
    '------------------------------------------------------------------------------------------------------------------------------------------
    'PUBLIC         FROM       _IDataGroup             Tag
    Public Property Tag() As Object Implements _IDataGroup.Tag

        Get
            Return m_objSrcGroup.Tag
        End Get

        Set(ByVal Value As Object)
            m_objSrcGroup.Tag = Value
        End Set

    End Property

    ''' <summary>
    ''' Setting Template here only changes the source group; the typed references are filled only by
    ''' SourceGroup and MakeFromTemplate, so assigning a template this way does not fill them.
    ''' </summary>
    Public Property Template() As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Return m_objSrcGroup.Template
        End Get
        Set(ByVal Value As _IDataGroupTemplate)
            m_objSrcGroup.Template = Value
        End Set
    End Property


#End Region

#Region "_IDataObject PROPERTIES"

    '------------------------------------------------------------------------------------------------------------------------------------------
    'PUBLIC                                            ContainerDataSet
    Public ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
        Get
            Return m_intSrcGroupObj.ContainerDataSet
        End Get
    End Property
    '------------------------------------------------------------------------------------------------------------------------------------------
    'PUBLIC                                            DisplayName
    Public ReadOnly Property DisplayName() As String Implements _IDataObject.DisplayName
        Get
            Return m_intSrcGroupObj.DisplayName
        End Get
    End Property
    '------------------------------------------------------------------------------------------------------------------------------------------
    'PUBLIC         FROM       _IDataObject            ID
    Public Property ID() As String Implements _IDataObject.ID
        Get
            Return m_intSrcGroupObj.ID
        End Get
        Set(ByVal Value As String)
            m_intSrcGroupObj.ID = Value
        End Set
    End Property
    '------------------------------------------------------------------------------------------------------------------------------------------
    'PUBLIC         FROM       _IDataObject            ObjectName
    Public ReadOnly Property ObjectName() As String Implements _IDataObject.ObjectName
        Get
            Return m_intSrcGroupObj.ObjectName
        End Get
    End Property
    '------------------------------------------------------------------------------------------------------------------------------------------
    'PUBLIC         FROM       _IDataObject            ObjectType
    Public ReadOnly Property ObjectType() As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            Return m_intSrcGroupObj.ObjectType
        End Get
    End Property
#End Region

#Region "_IDGSpecialisation Support Functions "

    ''' <summary>
    ''' Takes item 1 of each list, so only that entry is exposed even if a list holds more; CType to
    ''' the concrete class throws InvalidCastException if the entry is another type. The lists are
    ''' read in order, so a failure on a later one leaves the earlier references already replaced.
    ''' </summary>
    Private Sub sb_ConnectSpecialRefs()

        m_grp_Shell = CType(m_objSrcGroup.SubGroupList("Shell").Item(1), HXShell)                    'Transfer the group reference
        m_grp_TubeBundle = CType(m_objSrcGroup.SubGroupList("TubeBundle").Item(1), TubeBundle)
        m_grp_FrontHead = CType(m_objSrcGroup.SubGroupList("FrontHead").Item(1), FrontHead)
        m_grp_RearHead = CType(m_objSrcGroup.SubGroupList("RearHead").Item(1), RearHead)

    End Sub

#End Region

    Public Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanCreateSubGroup
        Return m_objSrcGroup.CanCreateSubGroup(sGroupName)
    End Function




    Public Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanDeleteSubGroup
        Return m_objSrcGroup.CanDeleteSubGroup(sGroupName)
    End Function


    Public Function CreateSubGroup(ByVal sGroupName As String) As _IDataGroup Implements _IDataGroup.CreateSubGroup
        ' The new group is returned as the source gave it; it is not stored in the typed
        ' references, even for one of the four names sb_ConnectSpecialRefs reads.
        Return m_objSrcGroup.CreateSubGroup(sGroupName)
    End Function


    Public Sub DeleteSubGroup(ByVal sID As String) Implements _IDataGroup.DeleteSubGroup
        ' Nothing here re-runs sb_ConnectSpecialRefs, so deleting one of the four sub-groups does
        ' not clear its cached typed reference.
        m_objSrcGroup.DeleteSubGroup(sID)
    End Sub

    Public Function FindObject(ByVal sID As String) As _IDataObject Implements _IDataGroup.FindObject
        Return m_objSrcGroup.FindObject(sID)
    End Function

    Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        ' The arguments pass through unchanged; if this call throws, sb_ConnectSpecialRefs is
        ' skipped and the typed references keep their previous values.
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        ' This must follow the template build, so the Shell, TubeBundle, FrontHead and
        ' RearHead sub-groups read here already exist. Unless a built group was assigned, the
        ' four typed properties return Nothing before this call.
        sb_ConnectSpecialRefs()
    End Sub

    Public Sub Free() Implements _IDataGroup.Free
        ' Only the source group is freed; m_objSrcGroup, its cast views and the four typed
        ' references all stay set.
        m_objSrcGroup.Free()
    End Sub

    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub


    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
        ' When called on this class directly with the argument omitted, bDeep is True and a deep
        ' reset is requested.
        m_objSrcGroup.Reset(bDeep)
    End Sub

    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
        ' intElement is ByRef and handed on ByRef, so the source group's LoadXML may replace the
        ' caller's variable.
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub

    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function



    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        ' Handlers are registered on the source group, not on this object, so they stay with the
        ' group that was current at registration and do not move when SourceGroup changes.
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

    '----------------------------------------------------------------------------------------------------------------------------------------------------------
    'Routines to watch for the addition and deletion of layer groups
    Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
        ' The ByRef parameters go straight into RaiseEvent, so an assignment by a downstream
        ' handler writes back to the variables the source group raised with.
        RaiseEvent CreatedSubGroup(intParent, intNewGroup)
    End Sub

    Private Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup
        ' Forwarded after the source reports the deletion; the ID is passed unchanged.
        RaiseEvent DeletedSubGroup(intParent, sSubGroupID)
    End Sub

    Private Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup
        ' Forwarded before the source deletes the sub-group, with the same ByRef write-back as
        ' CreatedSubGroup.
        RaiseEvent DeletingSubGroup(intParent, sSubGroupID)
    End Sub

    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        ' The source group's FreeMe is surfaced as ReleaseMe, which implements FreeMe for this
        ' class.
        RaiseEvent ReleaseMe(intGroup)
    End Sub
End Class
