Option Strict On
Option Explicit On
'
'
Public Class SealingRodLine
    Implements _IDGSpecialisation, _IGroupCallbackSource, _IDataObject, _IDataGroup
    '
    Private WithEvents m_objSrcGroup As _IDataGroup
    ''' <summary>
    ''' The source group cast to _IDataObject and cached by the SourceGroup setter.
    ''' ContainerDataSet, DisplayName, ID, ObjectName, ObjectType, LoadXML and MakeXMLContent all
    ''' read through this field. RootGroup and ParentGroup cast afresh on each call instead.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    ''' <summary>
    ''' The same source group cast to _IGroupCallbackSource, also cached by the SourceGroup setter.
    ''' AddHandler_Renamed and RemoveHandler_Renamed forward to it.
    ''' </summary>
    Private m_intSrcGroupCBS As _IGroupCallbackSource
    ''' <summary>
    ''' Only sb_ConnectSpecialRefs sets this, taking the source group's item keyed "diameter". The
    ''' diameter and diameterValue properties both read it.
    ''' </summary>
    Private m_var_diameter As IDataItem 'Connect special data items
    ''' <summary>
    ''' Only sb_ConnectSpecialRefs sets this, from the source group's default indexer with the key
    ''' "CentrePosition". The CentrePosition property returns it.
    ''' </summary>
    Private m_grpset_CentrePosition As CentrePositions
    '
    Public ReadOnly Property diameter() As _IDataItem
        Get
            ' This is Nothing until MakeFromTemplate has run or a built group is assigned.
            ' Setting an unbuilt SourceGroup does not connect it.
            Return (Me.m_var_diameter)
        End Get
    End Property
    '
    Public Property diameterValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            ' The template declares this item as dotSingle. It is widened to Double here, so
            ' diameterValue(ds) reads the diameter in metres.
            Return CDbl(Me.m_var_diameter.Value(eSource))
        End Get
        Set(value As Double)
            ' The value is written straight into the item's slot for eSource, and no copy is kept
            ' here. With no argument the slot is dsStdOrder, so diameterValue = 0.012 stores into
            ' the standard-order slot.
            Me.m_var_diameter.Value(eSource) = value
        End Set
    End Property
    '
    Public ReadOnly Property CentrePosition() As _CentrePositions
        Get
            ' This is Nothing until MakeFromTemplate or a built SourceGroup has connected the
            ' CentrePosition set.
            Return Me.m_grpset_CentrePosition
        End Get
    End Property
    '
    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            ' This returns whatever was last assigned, and that may be Nothing.
            Return Me.m_objSrcGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            ' Assigning the WithEvents field unhooks the event handlers below from the previous
            ' group and hooks them to this one.
            Me.m_objSrcGroup = Value
            ' Both cached casts are refreshed on each assignment, so they track the same object as
            ' m_objSrcGroup. Assigning Nothing makes both of them Nothing as well.
            Me.m_intSrcGroupObj = CType(Me.m_objSrcGroup, _IDataObject)
            Me.m_intSrcGroupCBS = CType(Me.m_objSrcGroup, _IGroupCallbackSource)
            ' The special references are reconnected only for a group that already has a Template.
            ' Otherwise m_var_diameter and m_grpset_CentrePosition keep whatever they held for the
            ' previous group, since nothing clears them.
            If Not Me.m_objSrcGroup Is Nothing AndAlso Not Me.m_objSrcGroup.Template Is Nothing Then Me.sb_ConnectSpecialRefs()
        End Set
    End Property
    '
    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            ' TryCast yields Nothing for a group without _IDataObject, so this line then throws
            ' NullReferenceException rather than InvalidCastException.
            Return (TryCast(Me.m_objSrcGroup, _IDataObject).RootGroup)
        End Get
        Set(ByVal Value As _IDataGroup)
            ' This has the same behaviour as the getter when the group lacks _IDataObject.
            TryCast(Me.m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set
    End Property
    '
    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            ' Items, ParentDataSet, SubGroupList, SubGroups, Tag and Template forward directly to
            ' m_objSrcGroup. Each of them fails with NullReferenceException while no source group
            ' is set.
            Return (Me.m_objSrcGroup.Items)
        End Get
    End Property
    '
    Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal Value As DataSet)
            ' The data set is handed to the source group, and the wrapper keeps no copy of its
            ' own.
            Me.m_objSrcGroup.ParentDataSet = Value
        End Set
    End Property
    '
    Public Property ParentGroup() As _IDataGroup Implements _IDataObject.ParentGroup
        Get
            ' Unlike the members that use m_intSrcGroupObj, this casts afresh on every call.
            Return (TryCast(Me.m_objSrcGroup, _IDataObject).ParentGroup)
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(Me.m_objSrcGroup, _IDataObject).ParentGroup = Value
        End Set
    End Property
    '
    Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            ' sGroupName is passed on as Object unchanged, so the source group decides which key
            ' types it accepts.
            Return Me.m_objSrcGroup.SubGroupList(sGroupName)
        End Get
    End Property
    '
    Public ReadOnly Property SubGroups() As IDataGroups Implements _IDataGroup.SubGroups
        Get
            Return Me.m_objSrcGroup.SubGroups
        End Get
    End Property
    '
    Public Property Tag() As Object Implements _IDataGroup.Tag
        Get
            ' Assigning to the property name sets its return value, which here is the source
            ' group's Tag.
            Tag = Me.m_objSrcGroup.Tag
        End Get
        Set(ByVal Value As Object)
            Me.m_objSrcGroup.Tag = Value
        End Set
    End Property
    '
    Public Property Template() As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Return Me.m_objSrcGroup.Template
        End Get
        Set(ByVal Value As _IDataGroupTemplate)
            ' Setting Template here does not call sb_ConnectSpecialRefs. The special references
            ' are reconnected only by the SourceGroup setter or by MakeFromTemplate.
            Me.m_objSrcGroup.Template = Value
        End Set
    End Property
    '
    Public ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
        Get
            ' This uses the cast cached in the SourceGroup setter, so it fails if SourceGroup was
            ' never assigned.
            Return (Me.m_intSrcGroupObj.ContainerDataSet)
        End Get
    End Property
    '
    Public ReadOnly Property DisplayName() As String Implements _IDataObject.DisplayName
        Get
            DisplayName = Me.m_intSrcGroupObj.DisplayName
        End Get
    End Property
    '
    Public Property ID() As String Implements _IDataObject.ID
        Get
            Return (Me.m_intSrcGroupObj.ID)
        End Get
        Set(ByVal sID As String)
            ' The ID is stored on the source group, and the wrapper holds no ID of its own.
            Me.m_intSrcGroupObj.ID = sID
        End Set
    End Property
    '
    Public ReadOnly Property ObjectName() As String Implements _IDataObject.ObjectName
        Get
            Return (Me.m_intSrcGroupObj.ObjectName)
        End Get
    End Property
    '
    Public ReadOnly Property ObjectType() As IDataItemDef.eDataObjectType Implements _IDataObject.ObjectType
        Get
            Return (Me.m_intSrcGroupObj.ObjectType)
        End Get
    End Property
    '
    Private Sub sb_ConnectSpecialRefs()
        'Connect special data items
        Me.m_var_diameter = CType(Me.m_objSrcGroup.Items("diameter"), IDataItem)
        '
        'Connect special group sets
        Me.m_grpset_CentrePosition = CType(Me.m_objSrcGroup("CentrePosition"), CentrePositions)
    End Sub
    '
    Public Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanCreateSubGroup
        ' This check, and the sub-group operations below, delegate to the source group unchanged.
        ' The wrapper adds no checks of its own.
        CanCreateSubGroup = Me.m_objSrcGroup.CanCreateSubGroup(sGroupName)
    End Function
    '
    Public Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanDeleteSubGroup
        CanDeleteSubGroup = Me.m_objSrcGroup.CanDeleteSubGroup(sGroupName)
    End Function
    '
    Public Function CreateSubGroup(ByVal sGroupName As String) As _IDataGroup Implements _IDataGroup.CreateSubGroup
        ' The returned group is the source group's own object, and it is not wrapped in a
        ' specialisation.
        Return Me.m_objSrcGroup.CreateSubGroup(sGroupName)
    End Function
    '
    Public Sub DeleteSubGroup(ByVal sID As String) Implements _IDataGroup.DeleteSubGroup
        ' Unlike CanDeleteSubGroup, which takes a group name, this takes the sub-group's ID.
        Me.m_objSrcGroup.DeleteSubGroup(sID)
    End Sub
    '
    Public Function FindObject(ByVal sID As String) As _IDataObject Implements _IDataGroup.FindObject
        FindObject = Me.m_objSrcGroup.FindObject(sID)
    End Function
    '
    Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        ' The source group must be built first; the special references are looked up only after
        ' its items and sub-groups exist.
        Me.m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        '
        Call sb_ConnectSpecialRefs()
    End Sub
    '
    Public Sub Free() Implements _IDataGroup.Free
        ' Only the source group is freed here. m_var_diameter and m_grpset_CentrePosition still
        ' hold their references afterwards.
        Me.m_objSrcGroup.Free()
    End Sub
    '
    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        ' iCount is passed on without any range check, so the source group alone decides how zero
        ' or negative counts behave.
        Me.m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub
    '
    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
        ' Because bDeep defaults to True, calling Reset() with no argument asks the source group
        ' for a deep reset.
        Me.m_objSrcGroup.Reset(bDeep)
    End Sub
    '
    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
        ' intElement is forwarded ByRef, so if the source group replaces the element, the caller
        ' sees the replacement.
        Me.m_intSrcGroupObj.LoadXML(intElement)
    End Sub
    '
    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        ' The source group builds the whole fragment. The wrapper contributes no XML of its own
        ' for diameter or CentrePosition.
        Return Me.m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function
    '
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        ' Handlers are registered on the source group itself, so the source group is what calls
        ' them back, not this wrapper.
        Call Me.m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub
    '
    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        Call Me.m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub
    '
    Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
        ' The arguments are passed on unchanged, so intParent is the source group's value, not
        ' this wrapper.
        RaiseEvent CreatedSubGroup(intParent, intNewGroup)
    End Sub
    '
    Private Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup
        ' The arguments stay ByRef through RaiseEvent. A listener that changes sSubGroupID
        ' therefore changes the variable the source group passed.
        RaiseEvent DeletedSubGroup(intParent, sSubGroupID)
    End Sub
    '
    Private Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup
        ' Like DeletedSubGroup, this is passed on with the source group's own arguments unchanged.
        RaiseEvent DeletingSubGroup(intParent, sSubGroupID)
    End Sub
    '
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        ' This is re-raised through the private ReleaseMe, which implements _IDataGroup.FreeMe.
        ' Only listeners bound through the interface receive it.
        RaiseEvent ReleaseMe(intGroup)
    End Sub
    '
    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
    '
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
    '
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
    '
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe
    '
End Class
'
