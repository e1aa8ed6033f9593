
''' <summary>
''' TubeVibration stands in front of a generic data group and forwards almost every member to it,
''' adding typed access to five integer items and one CentrePosition subgroup. A caller first
''' assigns SourceGroup; for an unbuilt group it then calls MakeFromTemplate. Either path runs
''' sb_ConnectSpecialRefs, which looks the items up by name once and caches them, so the typed
''' properties can read and write through those references later. Events from the source group are
''' raised again as this object's own events. TubeVibrations wraps a collection of such groups in
''' the same forwarding way, and TubeVibrationTempl builds the template whose item and subgroup
''' names the cache lookup depends on.
''' </summary>
Public Class TubeVibration
    Implements _IDGSpecialisation
    Implements _IGroupCallbackSource
    Implements _IDataObject
    Implements _IDataGroup
    Implements _TubeVibration

#Region "Attributes"
    ''' <summary>
    ''' The source group seen as _IDataObject. ID, ContainerDataSet, DisplayName, ObjectName,
    ''' ObjectType, LoadXML and MakeXMLContent all go through it, so each of them throws
    ''' NullReferenceException until SourceGroup is assigned.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    ''' <summary>
    ''' The source group seen as a callback source. It backs only AddHandler_Renamed and
    ''' RemoveHandler_Renamed.
    ''' </summary>
    Private m_intSrcGroupCBS As _IGroupCallbackSource

    ''' <summary>
    ''' Declared WithEvents so that the four Handles subs below receive the source's events.
    ''' Assigning SourceGroup detaches them from the previous group and attaches them to the new
    ''' one.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup

    ''' <summary>
    ''' These are Nothing until sb_ConnectSpecialRefs runs. They may refer to the items of a
    ''' previous source if SourceGroup is later set to an unbuilt group or Nothing.
    ''' </summary>
    Private m_var_TubeLineIndex As IDataItem
    Private m_var_VibrationTubeIndex As IDataItem
    Private m_var_TubeLineNumber As IDataItem
    Private m_var_VibrationIndicator As IDataItem
    Private m_var_ResonanceIndicator As IDataItem
    ''' <summary>
    ''' sb_ConnectSpecialRefs converts the first CentrePosition list entry to this concrete class,
    ''' so that entry must be a CentrePosition instance or the assignment throws.
    ''' </summary>
    Private m_grp_CentrePosition As CentrePosition
#End Region

#Region "Interface"
    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
    ''' <summary>
    ''' Private, so clients reach it only as FreeMe through the _IDataGroup interface.
    ''' m_objSrcGroup_FreeMe raises it.
    ''' </summary>
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe

    ''' <summary>
    ''' Returns the cached item itself, not its value. It is Nothing until the items are connected.
    ''' </summary>
    Public ReadOnly Property TubeLineIndex() As _IDataItem Implements _TubeVibration.TubeLineIndex
        Get
            Return m_var_TubeLineIndex
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes go through the cached item, so this throws NullReferenceException before
    ''' MakeFromTemplate or assigning a built group has connected the items.
    ''' </summary>
    Public Property TubeLineIndexValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer
        Get
            TubeLineIndexValue = m_var_TubeLineIndex.Value(eSource)
        End Get
        Set(ByVal Value As Integer)
            m_var_TubeLineIndex.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property VibrationTubeIndex() As _IDataItem Implements _TubeVibration.VibrationTubeIndex
        Get
            Return m_var_VibrationTubeIndex
        End Get
    End Property

    ''' <summary>
    ''' eSource selects which of the item's data sources is read or written and defaults to
    ''' dsStdOrder. The same pattern holds for each Value property in this class.
    ''' </summary>
    Public Property VibrationTubeIndexValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer Implements _TubeVibration.VibrationTubeIndexValue
        Get
            VibrationTubeIndexValue = m_var_VibrationTubeIndex.Value(eSource)
        End Get
        Set(ByVal Value As Integer)
            m_var_VibrationTubeIndex.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property TubeLineNumber() As _IDataItem Implements _TubeVibration.TubeLineNumber
        Get
            Return m_var_TubeLineNumber
        End Get
    End Property

    Public Property TubeLineNumberValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer Implements _TubeVibration.TubeLineNumberValue
        Get
            TubeLineNumberValue = m_var_TubeLineNumber.Value(eSource)
        End Get
        Set(ByVal Value As Integer)
            m_var_TubeLineNumber.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property VibrationIndicator() As _IDataItem Implements _TubeVibration.VibrationIndicator
        Get
            Return m_var_VibrationIndicator
        End Get
    End Property

    Public Property VibrationIndicatorValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer Implements _TubeVibration.VibrationIndicatorValue
        Get
            VibrationIndicatorValue = m_var_VibrationIndicator.Value(eSource)
        End Get
        Set(ByVal Value As Integer)
            m_var_VibrationIndicator.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property ResonanceIndicator() As _IDataItem Implements _TubeVibration.ResonanceIndicator
        Get
            Return m_var_ResonanceIndicator
        End Get
    End Property

    Public Property ResonanceIndicatorValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer Implements _TubeVibration.ResonanceIndicatorValue
        Get
            ResonanceIndicatorValue = m_var_ResonanceIndicator.Value(eSource)
        End Get
        Set(ByVal Value As Integer)
            m_var_ResonanceIndicator.Value(eSource) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the cached first CentrePosition subgroup. It is Nothing until MakeFromTemplate runs
    ''' or a built group is assigned.
    ''' </summary>
    Public ReadOnly Property CentrePosition() As _CentrePosition Implements _TubeVibration.CentrePosition
        Get
            Return m_grp_CentrePosition
        End Get
    End Property

    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            Return m_objSrcGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            ' All three fields hold the same object under different interfaces. The source must
            ' implement _IDataObject and _IGroupCallbackSource as well, or the implicit
            ' conversions below throw InvalidCastException. The cached items are reconnected
            ' here only for a built group (Template set); otherwise MakeFromTemplate does it.
            m_objSrcGroup = Value
            m_intSrcGroupObj = m_objSrcGroup
            m_intSrcGroupCBS = m_objSrcGroup
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

    ''' <summary>
    ''' The ID lives on the source group, so renaming through this wrapper renames the source group.
    ''' </summary>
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
            ' The SourceGroup setter already requires the source to implement _IDataObject, so
            ' this TryCast succeeds whenever a source is set. With no source set, the member
            ' access throws NullReferenceException.
            ParentGroup = TryCast(m_objSrcGroup, _IDataObject).ParentGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).ParentGroup() = Value
        End Set
    End Property

    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            RootGroup = TryCast(m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(m_objSrcGroup, _IDataObject).RootGroup() = Value
        End Set
    End Property

    ''' <summary>
    ''' sGroupName is untyped and passes through unchanged. sb_ConnectSpecialRefs uses this same
    ''' lookup with "CentrePosition".
    ''' </summary>
    Public ReadOnly Property SubGroupList(ByVal sGroupName) As _IDataGroups Implements _IDataGroup.SubGroupList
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
        Set(ByVal Value As Object)
            m_objSrcGroup.Tag = Value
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

    ''' <summary>
    ''' The arguments pass through untouched, so subscribers see the source group's own parent
    ''' reference, not this wrapper, as intParent.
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
    ''' Re-raised through the private ReleaseMe, which appears to clients as the FreeMe event of
    ''' _IDataGroup.
    ''' </summary>
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        RaiseEvent ReleaseMe(intGroup)
    End Sub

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
    ''' Both the SourceGroup setter and MakeFromTemplate call this. It requires a built source
    ''' group, because the lookups use the item keys that TubeVibrationTempl registers. Renaming an
    ''' item there without changing it here breaks the lookup for that item.
    ''' </summary>
    Private Sub sb_ConnectSpecialRefs()
        m_var_TubeLineIndex = m_objSrcGroup.Items("TubeLineIndex")
        m_var_VibrationTubeIndex = m_objSrcGroup.Items("VibrationTubeIndex")
        m_var_TubeLineNumber = m_objSrcGroup.Items("TubeLineNumber")
        m_var_VibrationIndicator = m_objSrcGroup.Items("VibrationIndicator")
        m_var_ResonanceIndicator = m_objSrcGroup.Items("ResonanceIndicator")
        ' Takes entry 1 of the CentrePosition list. TubeVibrationTempl sets AutoMakeCount,
        ' LowCountLimit and HighCountLimit all to 1 for that reference, so this picks the single
        ' CentrePosition the template describes.
        m_grp_CentrePosition = m_objSrcGroup.SubGroupList("CentrePosition")(1)
    End Sub

#End Region


#Region "MethodWrappers"
    Public Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanCreateSubGroup
        CanCreateSubGroup = m_objSrcGroup.CanCreateSubGroup(sGroupName)
    End Function

    Public Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanDeleteSubGroup
        CanDeleteSubGroup = m_objSrcGroup.CanDeleteSubGroup(sGroupName)
    End Function

    Public Function CreateSubGroup(ByVal sGroupName As String) As _IDataGroup Implements _IDataGroup.CreateSubGroup
        CreateSubGroup = m_objSrcGroup.CreateSubGroup(sGroupName)
    End Function

    Public Sub DeleteSubGroup(ByVal sID As String) Implements _IDataGroup.DeleteSubGroup
        m_objSrcGroup.DeleteSubGroup(sID)
    End Sub

    Public Function FindObject(ByVal sID As String) As _IDataObject Implements _IDataGroup.FindObject
        FindObject = m_objSrcGroup.FindObject(sID)
    End Function

    ''' <summary>
    ''' SourceGroup must be assigned before this is called, or the forwarded call throws
    ''' NullReferenceException.
    ''' </summary>
    Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        ' This must come after the build, because the named items and the CentrePosition subgroup
        ' exist only once the source has been made from the template.
        sb_ConnectSpecialRefs()
    End Sub

    Public Sub Free() Implements _IDataGroup.Free
        m_objSrcGroup.Free()
    End Sub

    ''' <summary>
    ''' Forwarded unchanged. m_grp_CentrePosition is not looked up again here, so after the
    ''' CentrePosition count changes the cached reference still points to the object it held before.
    ''' </summary>
    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub


    ''' <summary>
    ''' bDeep defaults to True and is passed straight to the source group. The cached item
    ''' references are left in place.
    ''' </summary>
    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
        m_objSrcGroup.Reset(bDeep)
    End Sub

    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub

    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        MakeXMLContent = m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function

    ''' <summary>
    ''' bCheckForExisting is passed through unchanged, so any duplicate handling is left to the
    ''' source group's callback implementation.
    ''' </summary>
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub
#End Region

End Class

''' <summary>
''' Wraps a collection of data groups and forwards each member to it. It adds a typed Item, through
''' the _TubeVibrations interface, that returns entries as _TubeVibration. SourceGroupSet must be
''' assigned before any other member is used, or they throw NullReferenceException.
''' </summary>
Public Class TubeVibrations
    Implements _IDGSSpecialisation
    Implements _IDataGroups
    Implements _TubeVibrations

#Region "Attributes"
    ''' <summary>
    ''' The wrapped collection, set only through SourceGroupSet. It is read by every other member.
    ''' </summary>
    Private m_objSrcSet As IDataGroups
#End Region

#Region "Interface"

    Public Function Add(ByVal objNewMember As _IDataGroup) As _IDataGroup Implements _IDataGroups.Add
        Add = m_objSrcSet.Add(objNewMember)
    End Function

    Public ReadOnly Property Count() As Integer Implements _IDataGroups.Count
        Get
            Count = m_objSrcSet.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns the entry as a plain _IDataGroup. The _TubeVibrations interface goes through
    ''' _TubeVibrations_Item instead.
    ''' </summary>
    Public ReadOnly Property Item(ByVal vntIndexKey) As _IDataGroup Implements _IDataGroups.Item
        Get
            Item = m_objSrcSet.Item(vntIndexKey)
        End Get
    End Property

    ''' <summary>
    ''' Only the upper bound is checked. With Count 3, key 4 returns Nothing, while keys 3 and below
    ''' are forwarded to the set, including 0 or negatives, which the set then handles. The returned
    ''' group is converted to _TubeVibration, so each entry must implement that interface.
    ''' </summary>
    Private ReadOnly Property _TubeVibrations_Item(ByVal vntIndexKey As Object) As _TubeVibration Implements _TubeVibrations.Item
        Get
            If vntIndexKey > Count Then
                _TubeVibrations_Item = Nothing
            Else
                _TubeVibrations_Item = m_objSrcSet.Item(vntIndexKey)
            End If
        End Get
    End Property


    Public ReadOnly Property UniqueIndex() As Integer Implements _IDataGroups.UniqueIndex
        Get
            UniqueIndex = m_objSrcSet.UniqueIndex
        End Get
    End Property

    ''' <summary>
    ''' Write-only. There is no getter, so the wrapped collection can be reached only through the
    ''' forwarding members.
    ''' </summary>
    Public WriteOnly Property SourceGroupSet() As IDataGroups Implements _IDGSSpecialisation.SourceGroupSet
        Set(ByVal Value As IDataGroups)
            m_objSrcSet = Value
        End Set
    End Property

    Public ReadOnly Property Items() As Collection Implements _IDataGroups.Items
        Get
            Items = m_objSrcSet.Items
        End Get
    End Property

    Public Function Exists(ByVal sKey As String) As Boolean Implements _IDataGroups.Exists
        Exists = m_objSrcSet.Exists(sKey)
    End Function

    ''' <summary>
    ''' vntIndexKey is untyped and passes through as given, so it may be an index or a key, as the
    ''' set allows.
    ''' </summary>
    Public Sub Remove(ByVal vntIndexKey) Implements _IDataGroups.Remove
        m_objSrcSet.Remove(vntIndexKey)
    End Sub
#End Region

End Class

''' <summary>
''' Defines the TubeVibration group layout: one required CentrePosition subgroup and five integer
''' items. Every _IDataGroupTemplate member forwards to the inner template built in the constructor.
''' </summary>
Public Class TubeVibrationTempl
    Implements _IDataGroupTemplate

    ''' <summary>
    ''' Becomes the inner template's GroupName. It is also the name TubeVibration's callers use for
    ''' this group kind.
    ''' </summary>
    Private Const sName As String = "TubeVibration"
    ''' <summary>
    ''' The inner template that does the real work. It is created and filled by
    ''' Class_Initialize_Renamed, so it is never Nothing after construction.
    ''' </summary>
    Private m_intGrp As IDataGroupTemplate

    ''' <summary>
    ''' Each item is registered under a key equal to its ItemName.
    ''' TubeVibration.sb_ConnectSpecialRefs fetches items by exactly these strings, so the names
    ''' here and there must stay in step.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        Dim intDef As IDataItemDef
        Dim intGRef As IGroupRef

        m_intGrp = New IDataGroupTemplate
        m_intGrp.GroupName = sName

        ' Add reference to CentrePosition group
        intGRef = New IGroupRef
        intGRef.GroupName = "CentrePosition"
        ' Setting AutoMakeCount, LowCountLimit and HighCountLimit all to 1 describes exactly one
        ' CentrePosition subgroup. TubeVibration relies on that when it reads entry 1 of the list.
        intGRef.AutoMakeCount = 1
        intGRef.LowCountLimit = 1
        intGRef.HighCountLimit = 1
        m_intGrp.AddGroupRef(intGRef, "CentrePosition")

        ' Add TubeLineIndex
        intDef = New IDataItemDef
        With intDef
            .ItemName = "TubeLineIndex"
            ' All five items are declared as dotInteger, which matches the Integer type of
            ' TubeVibration's Value properties.
            .DataType = IDataItemDef.eDataObjectType.dotInteger
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intDef, "TubeLineIndex")

        ' Add VibrationTubeIndex
        intDef = New IDataItemDef
        With intDef
            .ItemName = "VibrationTubeIndex"
            .DataType = IDataItemDef.eDataObjectType.dotInteger
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intDef, "VibrationTubeIndex")

        ' Add TubeLineNumber
        intDef = New IDataItemDef
        With intDef
            .ItemName = "TubeLineNumber"
            .DataType = IDataItemDef.eDataObjectType.dotInteger
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intDef, "TubeLineNumber")

        ' Add VibrationIndicator
        intDef = New IDataItemDef
        With intDef
            .ItemName = "VibrationIndicator"
            .DataType = IDataItemDef.eDataObjectType.dotInteger
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intDef, "VibrationIndicator")

        ' Add ResonanceIndicator
        intDef = New IDataItemDef
        With intDef
            .ItemName = "ResonanceIndicator"
            .DataType = IDataItemDef.eDataObjectType.dotInteger
            .DefaultVal = Nothing
            .Units = " "
            .EnumerationList = Nothing
        End With
        m_intGrp.AddItem(intDef, "ResonanceIndicator")

    End Sub
    ''' <summary>
    ''' Runs Class_Initialize_Renamed, so every instance already holds the complete layout before
    ''' any forwarding member is called.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Forwards to the inner template, so any refs added here extend the layout built in the
    ''' constructor.
    ''' </summary>
    Public Function AddGroupRef(ByVal intRef As IGroupRef, Optional ByVal sKey As String = "") As IGroupRef Implements _IDataGroupTemplate.AddGroupRef
        AddGroupRef = m_intGrp.AddGroupRef(intRef, sKey)
    End Function

    Public Function AddItem(ByVal intItem As IDataItemDef, Optional ByVal sKey As String = "") As IDataItemDef Implements _IDataGroupTemplate.AddItem
        AddItem = m_intGrp.AddItem(intItem, sKey)
    End Function

    Public Property GroupName() As String Implements _IDataGroupTemplate.GroupName
        Get
            GroupName = m_intGrp.GroupName
        End Get
        Set(ByVal Value As String)
            m_intGrp.GroupName() = Value
        End Set
    End Property

    Public ReadOnly Property GroupRefCount() As Integer Implements _IDataGroupTemplate.GroupRefCount
        Get
            GroupRefCount = m_intGrp.GroupRefCount
        End Get
    End Property

    Public ReadOnly Property GroupRefs(ByVal Index) As IGroupRef Implements _IDataGroupTemplate.GroupRefs
        Get
            GroupRefs = m_intGrp.GroupRefs(Index)
        End Get
    End Property

    Public ReadOnly Property ItemCount() As Integer Implements _IDataGroupTemplate.ItemCount
        Get
            ItemCount = m_intGrp.ItemCount
        End Get
    End Property

    Public ReadOnly Property Item(ByVal Index) As IDataItemDef Implements _IDataGroupTemplate.Item
        Get
            Item = m_intGrp.Item(Index)
        End Get
    End Property

    Public Property ParentPackage() As _ITemplatePackage Implements _IDataGroupTemplate.ParentPackage
        Get
            ParentPackage = m_intGrp.ParentPackage
        End Get
        Set(ByVal Value As _ITemplatePackage)
            m_intGrp.ParentPackage() = Value
        End Set
    End Property


    ''' <summary>
    ''' Private, so Free is reachable only through the _IDataGroupTemplate interface. It frees only
    ''' the inner template.
    ''' </summary>
    Private Sub _IDataGroupTemplate_Free() Implements _IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub
End Class
