
' Wraps a generic data group so that a nozzle's two numeric items and three sub-group collections
' can be reached through typed members. Every other group, data-object and callback member is
' passed straight through to that source group. Nozzle holds no data of its own: the source group
' must be assigned through SourceGroup before any other member is used, and the typed references
' are cached only once that group has been built from its template. Nozzles does the same for a
' set of groups. NozzleTempl builds, in its constructor, the template whose item and group keys
' the cached lookups depend on.
Imports System.Xml

''' <summary>
''' The only state here is the source group, two casts of it, and the five cached references. The
''' cached references are replaced only when sb_ConnectSpecialRefs runs.
''' </summary>
Public Class Nozzle '--AutoSpDGS(append to class header)
    Implements _Nozzle
    Implements DGSIntfs._IDGSpecialisation
    Implements GCBIntfs._IGroupCallbackSource
    Implements DOIntfs._IDataObject
    Implements GDSIntfs._IDataGroup

    ''' <summary>
    ''' Each of these events is raised again by the matching handler at the end of the class, with
    ''' the same ByRef arguments, so listeners on the wrapper see every sub-group change made on the
    ''' source group.
    ''' </summary>
    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup
    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup
    ''' <summary>
    ''' Although the event is private, it implements FreeMe, so callers reaching this object through
    ''' _IDataGroup still get the source group's FreeMe notification, re-raised with the same group
    ''' argument.
    ''' </summary>
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below follow this field: assigning a new
    ''' group moves the subscriptions from the old group to the new one.
    ''' </summary>
    Private WithEvents m_objSrcGroup As _IDataGroup
    ''' <summary>
    ''' These hold the same object as m_objSrcGroup, cast once in the SourceGroup setter. CType
    ''' throws if the assigned group lacks either interface, and gives Nothing when the group is
    ''' Nothing.
    ''' </summary>
    Private m_intSrcGroupObj As DOIntfs._IDataObject
    Private m_intSrcGroupCBS As GCBIntfs._IGroupCallbackSource

    ''' <summary>
    ''' Typed caches filled only by sb_ConnectSpecialRefs. They stay Nothing on a fresh instance.
    ''' </summary>
    Dim m_var_internalDiameter As IDataItem
    Dim m_var_wallThickness As IDataItem

    Dim m_grp_NozzleUse As NozzleUse
    Dim m_grpset_ImpingementPlate As ImpingementPlates
    Dim m_grpset_ImpingementRodLine As ImpingementRodLines

    Public ReadOnly Property internalDiameter() As DOIntfs._IDataItem Implements _Nozzle.internalDiameter
        Get
            Return m_var_internalDiameter
        End Get
    End Property

    Public Property internalDiameterValue(
                Optional ByVal eSource As DOIntfs._IDataItem.eDataSource = DOIntfs._IDataItem.eDataSource.dsStdOrder) As Double
        Get
            ' Reads through the cached data item, so this fails if used before MakeFromTemplate
            ' or a built SourceGroup has connected it. eSource defaults to dsStdOrder.
            internalDiameterValue = CDbl(m_var_internalDiameter.Value(eSource))
        End Get
        Set(ByVal Value As Double)
            ' The write goes to the data source chosen by eSource, so a value set under one source
            ' is not necessarily what a read under another source returns.
            m_var_internalDiameter.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property wallThickness() As DOIntfs._IDataItem Implements _Nozzle.wallThickness
        Get
            Return m_var_wallThickness
        End Get
    End Property

    Public Property wallThicknessValue(
                Optional ByVal eSource As DOIntfs._IDataItem.eDataSource = DOIntfs._IDataItem.eDataSource.dsStdOrder) As Double Implements _Nozzle.wallThicknessValue
        Get
            ' Same pattern as internalDiameterValue. If the item's value is Nothing, CDbl returns
            ' 0 rather than failing.
            wallThicknessValue = CDbl(m_var_wallThickness.Value(eSource))
        End Get
        Set(ByVal Value As Double)
            m_var_wallThickness.Value(eSource) = Value
        End Set
    End Property

    ''' <summary>
    ''' The three sub-group properties return the cached references, which are Nothing until the
    ''' source group has been connected.
    ''' </summary>
    Public ReadOnly Property NozzleUse() As _NozzleUse Implements _Nozzle.NozzleUse
        Get
            Return m_grp_NozzleUse
        End Get
    End Property

    Public ReadOnly Property ImpingementPlate() As _ImpingementPlates Implements _Nozzle.ImpingementPlate
        Get
            Return m_grpset_ImpingementPlate
        End Get
    End Property

    Public ReadOnly Property ImpingementRodLine() As _ImpingementRodLines Implements _Nozzle.ImpingementRodLine
        Get
            Return m_grpset_ImpingementRodLine
        End Get
    End Property

    Property SourceGroup() As GDSIntfs._IDataGroup Implements DGSIntfs._IDGSpecialisation.SourceGroup
        Get
            Return m_objSrcGroup
        End Get
        Set(ByVal Value As GDSIntfs._IDataGroup)
            ' The field is assigned first so that the casts and sb_ConnectSpecialRefs work on the
            ' new group.
            m_objSrcGroup = Value
            m_intSrcGroupObj = CType(m_objSrcGroup, DOIntfs._IDataObject)
            m_intSrcGroupCBS = CType(m_objSrcGroup, GCBIntfs._IGroupCallbackSource)
            ' A group that has not been built yet (Template is Nothing) skips the lookups;
            ' MakeFromTemplate connects them later. In that case the typed fields keep whatever
            ' they held before.
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

    Public Property RootGroup() As GDSIntfs._IDataGroup Implements DOIntfs._IDataObject.RootGroup
        Get
            ' TryCast gives Nothing when the source group is not an _IDataObject, and the member
            ' access on that result then throws NullReferenceException.
            Return (TryCast(m_objSrcGroup, DOIntfs._IDataObject)).RootGroup
        End Get
        Set(ByVal Value As GDSIntfs._IDataGroup)
            TryCast(m_objSrcGroup, DOIntfs._IDataObject).RootGroup = Value
        End Set
    End Property

    ''' <summary>
    ''' This member and the ones after it through ObjectType forward without checking for Nothing,
    ''' so each one throws if SourceGroup was never set.
    ''' </summary>
    Public ReadOnly Property Items() As GDSIntfs.IDataItems Implements GDSIntfs._IDataGroup.Items
        Get
            Return m_objSrcGroup.Items
        End Get
    End Property

    Public WriteOnly Property ParentDataSet() As GDSIntfs.DataSet Implements GDSIntfs._IDataGroup.ParentDataSet
        Set(ByVal Value As GDSIntfs.DataSet)
            m_objSrcGroup.ParentDataSet = Value
        End Set
    End Property

    Public Property ParentGroup() As GDSIntfs._IDataGroup Implements DOIntfs._IDataObject.ParentGroup
        Get
            Return (TryCast(m_objSrcGroup, DOIntfs._IDataObject)).ParentGroup
        End Get
        Set(ByVal Value As GDSIntfs._IDataGroup)
            TryCast(m_objSrcGroup, DOIntfs._IDataObject).ParentGroup = Value
        End Set
    End Property

    Public ReadOnly Property SubGroupList(ByVal sGroupName) As GDSIntfs._IDataGroups Implements GDSIntfs._IDataGroup.SubGroupList
        Get
            Return m_objSrcGroup.SubGroupList(sGroupName)
        End Get
    End Property

    Public ReadOnly Property SubGroups() As GDSIntfs.IDataGroups Implements GDSIntfs._IDataGroup.SubGroups
        Get
            Return m_objSrcGroup.SubGroups
        End Get
    End Property

    Public Property Tag() As Object Implements GDSIntfs._IDataGroup.Tag
        Get
            Return m_objSrcGroup.Tag
        End Get
        Set(ByVal Value As Object)
            m_objSrcGroup.Tag = Value
        End Set
    End Property

    Public Property Template() As GDSIntfs._IDataGroupTemplate Implements GDSIntfs._IDataGroup.Template
        Get
            Return m_objSrcGroup.Template
        End Get
        Set(ByVal Value As GDSIntfs._IDataGroupTemplate)
            m_objSrcGroup.Template = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses the cast cached by the SourceGroup setter instead of casting on each call as RootGroup
    ''' and ParentGroup do.
    ''' </summary>
    Public ReadOnly Property ContainerDataSet() As GDSIntfs.DataSet Implements DOIntfs._IDataObject.ContainerDataSet
        Get
            Return m_intSrcGroupObj.ContainerDataSet
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String Implements DOIntfs._IDataObject.DisplayName
        Get
            Return m_intSrcGroupObj.DisplayName
        End Get
    End Property

    Public Property ID() As String Implements DOIntfs._IDataObject.ID
        Get
            Return m_intSrcGroupObj.ID
        End Get
        Set(ByVal Value As String)
            m_intSrcGroupObj.ID = Value
        End Set
    End Property

    Public ReadOnly Property ObjectName() As String Implements DOIntfs._IDataObject.ObjectName
        Get
            Return m_intSrcGroupObj.ObjectName
        End Get
    End Property

    Public ReadOnly Property ObjectType() As DOIntfs.IDataItemDef.eDataObjectType Implements DOIntfs._IDataObject.ObjectType
        Get
            Return m_intSrcGroupObj.ObjectType
        End Get
    End Property

    ''' <summary>
    ''' Runs from MakeFromTemplate and when a built group is assigned to SourceGroup, so the typed
    ''' fields and the three sub-group properties stay Nothing until then. The names looked up here
    ''' must match the item and group keys that NozzleTempl registers.
    ''' </summary>
    Private Sub sb_ConnectSpecialRefs()
        '--Connect item refs
        m_var_internalDiameter = m_objSrcGroup.Items("internalDiameter")
        ' These key strings must equal the item keys passed to AddItem in NozzleTempl. A mismatch
        ' makes the lookup fail here rather than on first use.
        m_var_wallThickness = m_objSrcGroup.Items("wallThickness")

        '--Connect onegroup refs
        m_grp_NozzleUse = m_objSrcGroup.SubGroupList("NozzleUse").Item(1)

        '--Connect group set refs
        m_grpset_ImpingementPlate = m_objSrcGroup.SubGroupList("ImpingementPlate")
        ' The two group-set fields keep the list objects themselves. NozzleUse above takes element
        ' 1 of its list, relying on the template's count of exactly one, made automatically.
        m_grpset_ImpingementRodLine = m_objSrcGroup.SubGroupList("ImpingementRodLine")
    End Sub

    Public Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean Implements GDSIntfs._IDataGroup.CanCreateSubGroup
        CanCreateSubGroup = m_objSrcGroup.CanCreateSubGroup(sGroupName)
    End Function

    Public Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean Implements GDSIntfs._IDataGroup.CanDeleteSubGroup
        CanDeleteSubGroup = m_objSrcGroup.CanDeleteSubGroup(sGroupName)
    End Function

    ''' <summary>
    ''' The new group comes back from the source group. Any CreatedSubGroup event it raises reaches
    ''' listeners through the handler below.
    ''' </summary>
    Public Function CreateSubGroup(ByVal sGroupName As String) As GDSIntfs._IDataGroup Implements GDSIntfs._IDataGroup.CreateSubGroup
        CreateSubGroup = m_objSrcGroup.CreateSubGroup(sGroupName)
    End Function

    Public Sub DeleteSubGroup(ByVal sID As String) Implements GDSIntfs._IDataGroup.DeleteSubGroup
        m_objSrcGroup.DeleteSubGroup(sID)
    End Sub

    Public Function FindObject(ByVal sID As String) As DOIntfs._IDataObject Implements GDSIntfs._IDataGroup.FindObject
        FindObject = m_objSrcGroup.FindObject(sID)
    End Function

    Public Sub MakeFromTemplate(ByVal intTempl As tpltyp._ITemplatePackage,
                        ByVal sGroupName As String,
                        ByVal sID As String,
                        ByVal bTopLevel As Boolean) Implements GDSIntfs._IDataGroup.MakeFromTemplate

        ' The source group must be built before connecting, because the items and sub-group lists
        ' that sb_ConnectSpecialRefs looks up only exist afterwards.
        m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        sb_ConnectSpecialRefs()
    End Sub

    Public Sub Free() Implements GDSIntfs._IDataGroup.Free
        ' Only the source group is freed. The cached item and group references in this wrapper are
        ' left as they are.
        m_objSrcGroup.Free()
    End Sub

    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements GDSIntfs._IDataGroup.SetSubGroupCount
        ' Limits on the count, such as 1 to 10 for ImpingementRodLine in NozzleTempl, are left to
        ' the source group.
        m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub

    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements GDSIntfs._IDataGroup.Reset
        m_objSrcGroup.Reset(bDeep)
    End Sub

    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements DOIntfs._IDataObject.LoadXML
        ' Loading and serialising go through the source group's data-object interface, so the XML
        ' holds the source group's content.
        m_intSrcGroupObj.LoadXML(intElement)
    End Sub

    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements DOIntfs._IDataObject.MakeXMLContent
        MakeXMLContent = m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function

    Public Sub AddHandler_Renamed(ByVal intHandler As GCBIntfs.IGroupCallbackHandler,
                          Optional ByVal bCheckForExisting As Boolean = False) _
           Implements GCBIntfs._IGroupCallbackSource.AddHandler_Renamed

        ' Handlers are registered on the source group itself, so they receive the source group's
        ' callbacks, not separate ones from this wrapper.
        m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    Public Sub RemoveHandler_Renamed(ByVal intHandler As GCBIntfs.IGroupCallbackHandler) Implements GCBIntfs._IGroupCallbackSource.RemoveHandler_Renamed
        m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

    ''' <summary>
    ''' These four handlers raise the wrapper's events with the arguments unchanged. The parent
    ''' argument is therefore the source group's value, not this wrapper.
    ''' </summary>
    Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As GDSIntfs._IDataGroup, ByRef intNewGroup As GDSIntfs._IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
        RaiseEvent CreatedSubGroup(intParent, intNewGroup)
    End Sub

    Private Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As GDSIntfs._IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup
        RaiseEvent DeletedSubGroup(intParent, sSubGroupID)
    End Sub

    Private Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As GDSIntfs._IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup
        RaiseEvent DeletingSubGroup(intParent, sSubGroupID)
    End Sub

    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As GDSIntfs._IDataGroup) Handles m_objSrcGroup.FreeMe
        ' A FreeMe from the source group is surfaced as ReleaseMe, which implements FreeMe for
        ' this wrapper.
        RaiseEvent ReleaseMe(intGroup)
    End Sub

End Class

''' <summary>
''' Forwards every collection member to the set given through SourceGroupSet. The set is write-only
''' and has no default, so each member throws until it is set.
''' </summary>
Public Class Nozzles '--AutoSpDGS(append to class header)
    Implements _Nozzles
    Implements DGSIntfs._IDGSSpecialisation
    Implements GDSIntfs._IDataGroups

    Private m_objSrcSet As IDataGroups

    WriteOnly Property SourceGroupSet() As GDSIntfs.IDataGroups Implements DGSIntfs._IDGSSpecialisation.SourceGroupSet
        Set(ByVal Value As GDSIntfs.IDataGroups)
            m_objSrcSet = Value
        End Set
    End Property

    ''' <summary>
    ''' Although the property is private, it is reachable through _Nozzles.Item. The element is
    ''' converted to _Nozzle at run time, which throws if the set holds a group that does not
    ''' implement it.
    ''' </summary>
    Private ReadOnly Property NozzleItem(ByVal vntIndexKey) As _Nozzle Implements _Nozzles.Item
        Get
            Return m_objSrcSet.Item(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property Items() As Collection Implements GDSIntfs._IDataGroups.Items
        Get
            Return m_objSrcSet.Items
        End Get
    End Property

    Public ReadOnly Property Count() As Integer Implements GDSIntfs._IDataGroups.Count
        Get
            Return m_objSrcSet.Count
        End Get
    End Property

    Public ReadOnly Property UniqueIndex() As Integer Implements GDSIntfs._IDataGroups.UniqueIndex
        Get
            Return m_objSrcSet.UniqueIndex
        End Get
    End Property

    Public ReadOnly Property Item(ByVal vntIndexKey) As GDSIntfs._IDataGroup Implements GDSIntfs._IDataGroups.Item
        Get
            ' The untyped counterpart used through _IDataGroups. It returns the same element as
            ' NozzleItem without the conversion to _Nozzle.
            Item = m_objSrcSet.Item(vntIndexKey)
        End Get
    End Property

    Public Function Add(ByVal objNewMember As GDSIntfs._IDataGroup) As GDSIntfs._IDataGroup Implements GDSIntfs._IDataGroups.Add
        Add = m_objSrcSet.Add(objNewMember)
    End Function

    Public Function Exists(ByVal sKey As String) As Boolean Implements GDSIntfs._IDataGroups.Exists
        Exists = m_objSrcSet.Exists(sKey)
    End Function

    Public Sub Remove(ByVal vntIndexKey) Implements GDSIntfs._IDataGroups.Remove
        Call m_objSrcSet.Remove(vntIndexKey)
    End Sub
End Class

''' <summary>
''' Defines the Nozzle group template in its constructor and forwards every template member to the
''' inner template built there.
''' </summary>
Public Class NozzleTempl '--AutoSpTempl(append to class header)
    Implements tpltyp._IDataGroupTemplate

    ''' <summary>
    ''' The group name given to the inner template in the constructor.
    ''' </summary>
    Private Const sName As String = "Nozzle"
    Dim m_intGrp As IDataGroupTemplate

    ''' <summary>
    ''' Builds the whole template at construction. Each sub-group reference and item is added under
    ''' a key equal to its name, which is what the string lookups in Nozzle.sb_ConnectSpecialRefs
    ''' rely on.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        Dim intItemDef As IDataItemDef
        Dim intGroupRef As IGroupRef

        m_intGrp = New IDataGroupTemplate
        With m_intGrp
            .GroupName = sName

            intGroupRef = New IGroupRef
            With intGroupRef
                .GroupName = "NozzleUse"
                ' An automatic count of 1 with low and high limits of 1 gives exactly one
                ' NozzleUse group. That is why the wrapper can take element 1 of its list without
                ' checking.
                .AutoMakeCount = 1
                .LowCountLimit = 1
                .HighCountLimit = 1
            End With
            m_intGrp.AddGroupRef(intGroupRef, "NozzleUse")

            intGroupRef = New IGroupRef
            With intGroupRef
                .GroupName = "ImpingementPlate"
                ' An automatic count of 0 means no plate is created up front, and the high limit
                ' of 1 allows at most one. The list can therefore be empty.
                .AutoMakeCount = 0
                .LowCountLimit = 0
                .HighCountLimit = 1
            End With
            m_intGrp.AddGroupRef(intGroupRef, "ImpingementPlate")

            intGroupRef = New IGroupRef
            With intGroupRef
                .GroupName = "ImpingementRodLine"
                .AutoMakeCount = 0
                .LowCountLimit = 0
                ' Up to ten rod lines are allowed and none is made automatically, so the count
                ' ranges from 0 to 10.
                .HighCountLimit = 10
            End With
            m_intGrp.AddGroupRef(intGroupRef, "ImpingementRodLine")


            intItemDef = New IDataItemDef
            With intItemDef
                .ItemName = "internalDiameter"
                .DataType = IDataItemDef.eDataObjectType.dotSingle
                ' With no default value, an item starts as Nothing. Nozzle's CDbl read then
                ' returns 0 until a value is set.
                .DefaultVal = Nothing
                .Units = "m"
                .EnumerationList = Nothing
            End With
            m_intGrp.AddItem(intItemDef, "internalDiameter")

            intItemDef = New IDataItemDef
            With intItemDef
                .ItemName = "wallThickness"
                .DataType = IDataItemDef.eDataObjectType.dotSingle
                .DefaultVal = Nothing
                .Units = "m"
                .EnumerationList = Nothing
            End With
            m_intGrp.AddItem(intItemDef, "wallThickness")

        End With
    End Sub

    Public Sub New()
        MyBase.New()
        ' The template is complete before the constructor returns, so AddGroupRef and AddItem
        ' calls made afterwards add to the predefined entries.
        Class_Initialize_Renamed()
    End Sub

    Public Function AddGroupRef(ByVal intRef As tpltyp.IGroupRef, Optional ByVal sKey As String = "") As tpltyp.IGroupRef _
           Implements tpltyp._IDataGroupTemplate.AddGroupRef
        ' Later additions go to the same inner template as those made in the constructor.
        AddGroupRef = m_intGrp.AddGroupRef(intRef, sKey)
    End Function

    Public Function AddItem(ByVal intItem As DOIntfs.IDataItemDef, Optional ByVal sKey As String = "") As DOIntfs.IDataItemDef Implements tpltyp._IDataGroupTemplate.AddItem
        AddItem = m_intGrp.AddItem(intItem, sKey)
    End Function

    Public Property GroupName() As String Implements tpltyp._IDataGroupTemplate.GroupName
        Get
            GroupName = m_intGrp.GroupName
        End Get
        Set(ByVal Value As String)
            m_intGrp.GroupName = Value
        End Set
    End Property

    Public ReadOnly Property GroupRefCount() As Integer Implements tpltyp._IDataGroupTemplate.GroupRefCount
        Get
            GroupRefCount = m_intGrp.GroupRefCount
        End Get
    End Property

    Public ReadOnly Property GroupRefs(ByVal Index) As tpltyp.IGroupRef Implements tpltyp._IDataGroupTemplate.GroupRefs
        Get
            GroupRefs = m_intGrp.GroupRefs(Index)
        End Get
    End Property

    Public ReadOnly Property ItemCount() As Integer Implements tpltyp._IDataGroupTemplate.ItemCount
        Get
            ItemCount = m_intGrp.ItemCount
        End Get
    End Property

    Public ReadOnly Property Item(ByVal Index) As DOIntfs.IDataItemDef Implements tpltyp._IDataGroupTemplate.Item
        Get
            Item = m_intGrp.Item(Index)
        End Get
    End Property

    Public Property ParentPackage() As tpltyp._ITemplatePackage Implements tpltyp._IDataGroupTemplate.ParentPackage
        Get
            ParentPackage = m_intGrp.ParentPackage
        End Get
        Set(ByVal Value As tpltyp._ITemplatePackage)
            m_intGrp.ParentPackage = Value
        End Set
    End Property

    ''' <summary>
    ''' Although Free is private, it is reachable through _IDataGroupTemplate and frees the inner
    ''' template.
    ''' </summary>
    Private Sub Free() Implements tpltyp._IDataGroupTemplate.Free
        m_intGrp.Free()
    End Sub
End Class
