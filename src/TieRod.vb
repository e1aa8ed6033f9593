' Wraps a generic data group as a tie rod. Every data-group, data-object and callback-source
' member is forwarded to the group assigned through SourceGroup, and that group's sub-group and
' free events are raised again as this object's own. It also caches two typed shortcuts, the
' "diameter" item and the first "CentrePosition" sub-group, in sb_ConnectSpecialRefs. SourceGroup
' must be assigned first. The shortcuts are then filled at once if that group already has a
' template, or later by MakeFromTemplate; until then they are Nothing.
Option Explicit

Imports System.Xml
Public Class TieRod
    Implements DataObjects._TieRod, DataObjects._IDGSpecialisation, DataObjects._IGroupCallbackSource, DataObjects._IDataObject, DataObjects._IDataGroup

    ''' <summary>
    ''' These three events pass on exactly the arguments the source group raised them with, so a
    ''' subscriber sees the source group's parent reference, not this wrapper.
    ''' </summary>
    Public Event CreatedSubGroup As DataObjects._IDataGroup.CreatedSubGroupEventHandler Implements DataObjects._IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup As DataObjects._IDataGroup.DeletingSubGroupEventHandler Implements DataObjects._IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup As DataObjects._IDataGroup.DeletedSubGroupEventHandler Implements DataObjects._IDataGroup.DeletedSubGroup
    ''' <summary>
    ''' Declared Private but bound to _IDataGroup.FreeMe, so a caller holding this object through
    ''' that interface still receives it; m_objSrcGroup_FreeMe raises it.
    ''' </summary>
    Private Event ReleaseMe As DataObjects._IDataGroup.FreeMeEventHandler Implements DataObjects._IDataGroup.FreeMe
    ''' <summary>
    ''' WithEvents lets the Handles clauses at the end of the class relay the source group's events;
    ''' the two interface fields below are cast from this same reference.
    ''' </summary>
    Private WithEvents m_objSrcGroup As DataObjects._IDataGroup
    '// Members to support the IDataObject interfaces
    Private m_intSrcGroupObj As DataObjects._IDataObject
    Private m_intSrcGroupCBS As DataObjects._IGroupCallbackSource

    ''' <summary>
    ''' This stays Nothing until MakeFromTemplate runs or a built group is assigned. diameterValue
    ''' called before then throws NullReferenceException.
    ''' </summary>
    Private m_var_diameter As DataObjects.IDataItem
    ''' <summary>
    ''' Returns the cached item, so it stays Nothing until sb_ConnectSpecialRefs has run.
    ''' </summary>
    Public ReadOnly Property diameter() As DataObjects._IDataItem Implements DataObjects._TieRod.diameter
        Get
            Return m_var_diameter
        End Get
    End Property
    ''' <summary>
    ''' Not part of the _TieRod interface; it reads and writes the cached item's value for one data
    ''' source, dsStdOrder unless another is given, so diameterValue = 0.05 stores 0.05 under
    ''' dsStdOrder.
    ''' </summary>
    Public Property diameterValue(Optional ByVal eSource As DataObjects._IDataItem.eDataSource = DataObjects._IDataItem.eDataSource.dsStdOrder) As Double
        Get
            Return m_var_diameter.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            m_var_diameter.Value(eSource) = Value
        End Set
    End Property
    Private m_grp_CentrePosition As CentrePosition
    ''' <summary>
    ''' Like diameter, it returns Nothing until the sub-group has been connected.
    ''' </summary>
    Public ReadOnly Property CentrePosition() As DataObjects._CentrePosition Implements DataObjects._TieRod.CentrePosition
        Get
            Return m_grp_CentrePosition
        End Get
    End Property
    Public Property SourceGroup() As DataObjects._IDataGroup Implements DataObjects._IDGSpecialisation.SourceGroup
        Get
            Return m_objSrcGroup
        End Get
        Set(ByVal intGrp As DataObjects._IDataGroup)

            ' Assigning a WithEvents field unhooks the handlers from the old group and hooks them
            ' to the new one. The cached diameter and CentrePosition are refreshed here only for a
            ' built group; otherwise MakeFromTemplate sets them.
            m_objSrcGroup = intGrp

            '// Set up the IDataObject interfaces
            m_intSrcGroupObj = CType(m_objSrcGroup, DataObjects._IDataObject)
            ' CType to an interface throws InvalidCastException when the group does not implement
            ' it, so a group lacking _IDataObject or _IGroupCallbackSource fails here, after
            ' m_objSrcGroup has already been replaced; Nothing converts to Nothing.
            m_intSrcGroupCBS = CType(m_objSrcGroup, DataObjects._IGroupCallbackSource)
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()

        End Set
    End Property
    Public Property RootGroup() As DataObjects._IDataGroup Implements DataObjects._IDataObject.RootGroup
        Get
            ' The setter's CType already throws for a group without _IDataObject, so TryCast here
            ' yields Nothing only when no source group is assigned, and reading RootGroup then
            ' throws NullReferenceException.
            Return TryCast(m_objSrcGroup, DataObjects._IDataObject).RootGroup
        End Get
        Set(ByVal intGrp As DataObjects._IDataGroup)
            TryCast(m_objSrcGroup, DataObjects._IDataObject).RootGroup = intGrp
        End Set
    End Property
    Public ReadOnly Property Items() As DataObjects.IDataItems Implements DataObjects._IDataGroup.Items
        Get
            Return m_objSrcGroup.Items
        End Get
    End Property
    Public WriteOnly Property ParentDataSet() As DataObjects.DataSet Implements DataObjects._IDataGroup.ParentDataSet
        Set(ByVal Value As DataObjects.DataSet)
            m_objSrcGroup.ParentDataSet = Value
        End Set
    End Property
    Public Property ParentGroup() As DataObjects._IDataGroup Implements DataObjects._IDataObject.ParentGroup
        Get
            Return TryCast(m_objSrcGroup, DataObjects._IDataObject).ParentGroup
        End Get
        Set(ByVal intGrp As DataObjects._IDataGroup)
            TryCast(m_objSrcGroup, DataObjects._IDataObject).ParentGroup = intGrp
        End Set
    End Property
    Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As DataObjects._IDataGroups Implements DataObjects._IDataGroup.SubGroupList
        Get
            Return m_objSrcGroup.SubGroupList(sGroupName)
        End Get
    End Property
    Public ReadOnly Property SubGroups() As DataObjects.IDataGroups Implements DataObjects._IDataGroup.SubGroups
        Get
            Return m_objSrcGroup.SubGroups
        End Get
    End Property
    Public Property Tag() As Object Implements DataObjects._IDataGroup.Tag
        Get
            Return m_objSrcGroup.Tag
        End Get
        Set(ByVal Value As Object)
            m_objSrcGroup.Tag = Value
        End Set
    End Property
    Public Property Template() As DataObjects._IDataGroupTemplate Implements DataObjects._IDataGroup.Template
        Get
            Return m_objSrcGroup.Template
        End Get
        Set(ByVal Value As DataObjects._IDataGroupTemplate)
            m_objSrcGroup.Template = Value
        End Set
    End Property
    Public ReadOnly Property ContainerDataSet() As DataObjects.DataSet Implements DataObjects._IDataObject.ContainerDataSet
        Get
            ' The _IDataObject members use the reference cast once in the SourceGroup setter
            ' rather than casting again on each call.
            Return m_intSrcGroupObj.ContainerDataSet
        End Get
    End Property
    Public ReadOnly Property DisplayName() As String Implements DataObjects._IDataObject.DisplayName
        Get
            Return m_intSrcGroupObj.DisplayName
        End Get
    End Property
    Public Property ID() As String Implements DataObjects._IDataObject.ID
        Get
            Return m_intSrcGroupObj.ID
        End Get
        Set(ByVal Value As String)
            m_intSrcGroupObj.ID = Value
        End Set
    End Property
    Public ReadOnly Property ObjectName() As String Implements DataObjects._IDataObject.ObjectName
        Get
            Return m_intSrcGroupObj.ObjectName
        End Get
    End Property
    Public ReadOnly Property ObjectType() As DataObjects.IDataItemDef.eDataObjectType Implements DataObjects._IDataObject.ObjectType
        Get
            Return m_intSrcGroupObj.ObjectType
        End Get
    End Property
    Private Sub sb_ConnectSpecialRefs()

        ' Both lookups go by name in the source group, so its items and sub-groups must already
        ' exist; this is why the method runs only after a template build, or for a group that
        ' already has a template.
        m_var_diameter = m_objSrcGroup.Items("diameter")
        ' Takes element (1), the first entry in the CentrePosition list; TieRodTempl sets that
        ' list's counts to one. The element is implicitly converted to the CentrePosition class,
        ' which fails if the sub-group is some other type.
        m_grp_CentrePosition = m_objSrcGroup.SubGroupList("CentrePosition")(1)
    End Sub
    Public Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean Implements DataObjects._IDataGroup.CanCreateSubGroup
        CanCreateSubGroup = m_objSrcGroup.CanCreateSubGroup(sGroupName)
    End Function
    Public Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean Implements DataObjects._IDataGroup.CanDeleteSubGroup
        CanDeleteSubGroup = m_objSrcGroup.CanDeleteSubGroup(sGroupName)
    End Function
    Public Function CreateSubGroup(ByVal sGroupName As String) As DataObjects._IDataGroup Implements DataObjects._IDataGroup.CreateSubGroup
        CreateSubGroup = m_objSrcGroup.CreateSubGroup(sGroupName)
    End Function
    Public Sub DeleteSubGroup(ByVal sID As String) Implements DataObjects._IDataGroup.DeleteSubGroup
        m_objSrcGroup.DeleteSubGroup(sID)
    End Sub
    Public Function FindObject(ByVal sID As String) As DataObjects._IDataObject Implements DataObjects._IDataGroup.FindObject
        FindObject = m_objSrcGroup.FindObject(sID)
    End Function
    ''' <summary>
    ''' Order matters: the source group builds itself from the template first, and only then are the
    ''' shortcuts looked up in what it built. SourceGroup must already be set, or the first call
    ''' throws NullReferenceException.
    ''' </summary>
    Public Sub MakeFromTemplate(ByVal intTempl As Templates._ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements DataObjects._IDataGroup.MakeFromTemplate
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        Call sb_ConnectSpecialRefs()
    End Sub
    ''' <summary>
    ''' Only the source group is freed; the cached diameter and CentrePosition references are left
    ''' as they are.
    ''' </summary>
    Public Sub Free() Implements DataObjects._IDataGroup.Free
        m_objSrcGroup.Free()
    End Sub
    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements DataObjects._IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub
    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements DataObjects._IDataGroup.Reset
        m_objSrcGroup.Reset(bDeep)
    End Sub
    Public Sub LoadXML(ByRef intElement As XmlElement) Implements DataObjects._IDataObject.LoadXML
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub
    Public Function MakeXMLContent(ByRef XMLDoc As XmlDocument) As XmlDocumentFragment Implements DataObjects._IDataObject.MakeXMLContent
        MakeXMLContent = m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function
    ''' <summary>
    ''' Registration is forwarded to the source group's callback interface together with the
    ''' duplicate-check flag, so the handler list lives there.
    ''' </summary>
    Public Sub AddHandler_Renamed(ByVal intHandler As DataObjects.IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements DataObjects._IGroupCallbackSource.AddHandler_Renamed
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub
    Public Sub RemoveHandler_Renamed(ByVal intHandler As DataObjects.IGroupCallbackHandler) Implements DataObjects._IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

    ''' <summary>
    ''' RaiseEvent passes these ByRef arguments by reference, so a subscriber that reassigns one
    ''' changes the variable the source group raised the event with.
    ''' </summary>
    Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As DataObjects._IDataGroup, ByRef intNewGroup As DataObjects._IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
        RaiseEvent CreatedSubGroup(intParent, intNewGroup)
    End Sub
    Private Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As DataObjects._IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup
        RaiseEvent DeletedSubGroup(intParent, sSubGroupID)
    End Sub
    Private Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As DataObjects._IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup
        RaiseEvent DeletingSubGroup(intParent, sSubGroupID)
    End Sub
    ''' <summary>
    ''' Relays the source group's free request through the private event bound to FreeMe.
    ''' </summary>
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As DataObjects._IDataGroup) Handles m_objSrcGroup.FreeMe
        RaiseEvent ReleaseMe(intGroup)
    End Sub
End Class
