
''' <summary>
''' Wraps a generic data group, called the source group, and adds typed, named access to its items
''' and subgroup collections on top of it. Every interface member is passed straight through to that
''' group, and the events it raises are raised again from this object. The SourceGroup setter stores
''' the group under three interface views. When the group already has a template, the setter also
''' fills the cached item and subgroup fields through sb_ConnectSpecialRefs. MakeFromTemplate builds
''' the group and then fills the same cache. SourceGroup must be set before any other member is
''' used, and the typed properties stay Nothing until the cache has been filled.
''' </summary>
Public Class TubeBundle
    Implements _TubeBundle, _IDataGroup, _IDGSpecialisation, _IGroupCallbackSource, _IDataObject


    'fields
    '----------------------------------------------

    Private WithEvents m_objSrcGroup As _IDataGroup
    ''' <summary>
    ''' Holds the same object as m_objSrcGroup, seen as _IDataObject. The SourceGroup setter assigns
    ''' it through an implicit interface conversion, so the source group must implement
    ''' _IDataObject. ContainerDataSet, DisplayName, ID, ObjectName, ObjectType, LoadXML and
    ''' MakeXMLContent all read it.
    ''' </summary>
    Private m_intSrcGroupObj As _IDataObject
    ''' <summary>
    ''' Holds the same object again, seen as _IGroupCallbackSource and set in the same setter. Only
    ''' AddHandler_Renamed and RemoveHandler_Renamed use it.
    ''' </summary>
    Private m_intSrcGroupCBS As _IGroupCallbackSource



    ''' <summary>
    ''' These item references are cached by sb_ConnectSpecialRefs, looked up by exact item name.
    ''' They stay Nothing until a source group with a template is assigned or MakeFromTemplate runs.
    ''' The Value properties below dereference them with no check, so using them before that point
    ''' throws a NullReferenceException.
    ''' </summary>
    Private m_var_tubeOD As IDataItem
    Private m_var_sealingRodDiameter As IDataItem
    Private m_var_impingementRodDiameter As IDataItem
    Private m_var_tubeLineOrient As IDataItem
    Private m_var_tubePitchInLine As IDataItem
    Private m_var_sealingRodPitch As IDataItem
    Private m_var_impingementRodPitch As IDataItem
    Private m_var_linePitch As IDataItem
    Private m_var_UTubeType As IDataItem
    Private m_var_PassLayoutType As IDataItem
    Private m_var_baffleConfiguration As IDataItem
    Private m_var_tubeLayoutAngle As IDataItem
    Private m_var_tubePitch As IDataItem
    Private m_var_tubeAlignment As IDataItem
    Private m_var_layoutSymmetry As IDataItem
    Private m_var_effectiveTubeCount As IDataItem
    Private m_var_tubeType As IDataItem
    Private m_var_userEditable As IDataItem


    ''' <summary>
    ''' This is a single group, not a set: the element at index 1 of the source group's TubeRegion
    ''' list.
    ''' </summary>
    Private m_grp_TubeRegion As TubeRegion
    ''' <summary>
    ''' Each subgroup collection is fetched by name from the source group's default indexer and
    ''' stored as its concrete class. The object the source returns for each name must therefore be
    ''' that class, or the assignment fails.
    ''' </summary>
    Private m_grpset_PassRegion As PassRegions
    Private m_grpset_BaffleSupportPlate As BaffleSupportPlates
    Private m_grpset_TieRod As TieRods
    Private m_grpset_SStripPeripheral As SStripPeripherals
    Private m_grpset_SStripCentral As SStripCentrals
    Private m_grpset_SealingRodLine As SealingRodLines
    Private m_grpset_LongitudinalBaffle As LongitudinalBaffles
    Private m_grpset_BaffDrainNotch As BaffDrainNotchs
    Private m_grpset_DummyTubeLine As DummyTubeLines
    Private m_grpset_Shroud As Shrouds
    Private m_grpset_DetunningBaffle As DetunningBaffles
    Private m_grpset_BundleRunner As BundleRunners

    ' _TubeBundle


    Public Event CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Implements _IDataGroup.CreatedSubGroup


    ''' <summary>
    ''' The source group raises this event, and m_objSrcGroup_DeletingSubGroup raises it again here
    ''' with the same arguments.
    ''' </summary>
    Public Event DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletingSubGroup


    Public Event DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Implements _IDataGroup.DeletedSubGroup


    ''' <summary>
    ''' The event is declared Private but implements _IDataGroup.FreeMe, so a caller can subscribe
    ''' only through an _IDataGroup reference. It is raised when the source group raises FreeMe.
    ''' </summary>
    Private Event ReleaseMe(ByRef intGroup As _IDataGroup) Implements _IDataGroup.FreeMe


    ''' <summary>
    ''' Each item follows the same pattern: one read-only property hands out the cached item object
    ''' itself, and a companion Value property reads or writes that item's value.
    ''' </summary>
    Public ReadOnly Property tubeOD() As _IDataItem Implements _TubeBundle.tubeOD
        Get
            Return Me.m_var_tubeOD
        End Get
    End Property

    ''' <summary>
    ''' The source argument picks which stored value of the item to read or write, and defaults to
    ''' dsStdOrder. Unlike the other Value properties it has no Implements clause, so it is
    ''' reachable only through the TubeBundle class type, not through _TubeBundle.
    ''' </summary>
    Public Property tubeODValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
        Get
            Return Me.m_var_tubeOD.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            Me.m_var_tubeOD.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property sealingRodDiameter() As _IDataItem Implements _TubeBundle.sealingRodDiameter
        Get
            Return Me.m_var_sealingRodDiameter
        End Get
    End Property

    Public Property sealingRodDiameterValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _TubeBundle.sealingRodDiameterValue
        Get
            Return Me.m_var_sealingRodDiameter.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            Me.m_var_sealingRodDiameter.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property impingementRodDiameter() As _IDataItem Implements _TubeBundle.impingementRodDiameter
        Get
            Return Me.m_var_impingementRodDiameter
        End Get
    End Property

    Public Property impingementRodDiameterValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _TubeBundle.impingementRodDiameterValue
        Get
            Return Me.m_var_impingementRodDiameter.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            Me.m_var_impingementRodDiameter.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property tubeLineOrient() As _IDataItem Implements _TubeBundle.tubeLineOrient
        Get
            Return Me.m_var_tubeLineOrient
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes the item's value with the ExchangerPackage.Orientation type. The value
    ''' itself sits in the cached item, not in this class.
    ''' </summary>
    Public Property tubeLineOrientValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.Orientation Implements _TubeBundle.tubeLineOrientValue
        Get
            Return Me.m_var_tubeLineOrient.Value(eSource)
        End Get
        Set(ByVal Value As ExchangerPackage.Orientation)
            Me.m_var_tubeLineOrient.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property tubePitchInLine() As _IDataItem Implements _TubeBundle.tubePitchInLine
        Get
            Return Me.m_var_tubePitchInLine
        End Get
    End Property

    Public Property tubePitchInLineValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _TubeBundle.tubePitchInLineValue
        Get
            Return Me.m_var_tubePitchInLine.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            Me.m_var_tubePitchInLine.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property sealingRodPitch() As _IDataItem Implements _TubeBundle.sealingRodPitch
        Get
            Return Me.m_var_sealingRodPitch
        End Get
    End Property

    Public Property sealingRodPitchValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _TubeBundle.sealingRodPitchValue
        Get
            Return Me.m_var_sealingRodPitch.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            Me.m_var_sealingRodPitch.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property impingementRodPitch() As _IDataItem Implements _TubeBundle.impingementRodPitch
        Get
            Return Me.m_var_impingementRodPitch
        End Get
    End Property

    Public Property impingementRodPitchValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _TubeBundle.impingementRodPitchValue
        Get
            Return Me.m_var_impingementRodPitch.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            Me.m_var_impingementRodPitch.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property linePitch() As _IDataItem Implements _TubeBundle.linePitch
        Get
            Return Me.m_var_linePitch
        End Get
    End Property

    Public Property linePitchValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _TubeBundle.linePitchValue
        Get
            Return Me.m_var_linePitch.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            Me.m_var_linePitch.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property UTubeType() As _IDataItem Implements _TubeBundle.UTubeType
        Get
            Return Me.m_var_UTubeType
        End Get
    End Property

    Public Property UTubeTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.UTubeType Implements _TubeBundle.UTubeTypeValue
        Get
            Return Me.m_var_UTubeType.Value(eSource)
        End Get
        Set(ByVal Value As ExchangerPackage.UTubeType)
            Me.m_var_UTubeType.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property PassLayoutType() As _IDataItem Implements _TubeBundle.PassLayoutType
        Get
            Return Me.m_var_PassLayoutType
        End Get
    End Property

    Public Property PassLayoutTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.PassLayoutType Implements _TubeBundle.PassLayoutTypeValue
        Get
            Return Me.m_var_PassLayoutType.Value(eSource)
        End Get
        Set(ByVal Value As ExchangerPackage.PassLayoutType)
            Me.m_var_PassLayoutType.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property baffleConfiguration() As _IDataItem Implements _TubeBundle.baffleConfiguration
        Get
            Return Me.m_var_baffleConfiguration
        End Get
    End Property

    Public Property baffleConfigurationValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.baffleConfiguration Implements _TubeBundle.baffleConfigurationValue
        Get
            Return Me.m_var_baffleConfiguration.Value(eSource)
        End Get
        Set(ByVal Value As ExchangerPackage.baffleConfiguration)
            Me.m_var_baffleConfiguration.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property tubeLayoutAngle() As _IDataItem Implements _TubeBundle.tubeLayoutAngle
        Get
            Return Me.m_var_tubeLayoutAngle
        End Get
    End Property

    Public Property tubeLayoutAngleValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.tubeLayoutAngle Implements _TubeBundle.tubeLayoutAngleValue
        Get
            Return Me.m_var_tubeLayoutAngle.Value(eSource)
        End Get
        Set(ByVal Value As ExchangerPackage.tubeLayoutAngle)
            Me.m_var_tubeLayoutAngle.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property tubePitch() As _IDataItem Implements _TubeBundle.tubePitch
        Get
            Return Me.m_var_tubePitch
        End Get
    End Property

    Public Property tubePitchValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double Implements _TubeBundle.tubePitchValue
        Get
            Return Me.m_var_tubePitch.Value(eSource)
        End Get
        Set(ByVal Value As Double)
            Me.m_var_tubePitch.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property tubeAlignment() As _IDataItem Implements _TubeBundle.tubeAlignment
        Get
            Return Me.m_var_tubeAlignment
        End Get
    End Property

    Public Property tubeAlignmentValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.tubeAlignment Implements _TubeBundle.tubeAlignmentValue
        Get
            Return Me.m_var_tubeAlignment.Value(eSource)
        End Get
        Set(ByVal Value As ExchangerPackage.tubeAlignment)
            Me.m_var_tubeAlignment.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property layoutSymmetry() As _IDataItem Implements _TubeBundle.layoutSymmetry
        Get
            Return Me.m_var_layoutSymmetry
        End Get
    End Property

    Public Property layoutSymmetryValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.layoutSymmetry Implements _TubeBundle.layoutSymmetryValue
        Get
            Return Me.m_var_layoutSymmetry.Value(eSource)
        End Get
        Set(ByVal Value As ExchangerPackage.layoutSymmetry)
            Me.m_var_layoutSymmetry.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property effectiveTubeCount() As _IDataItem Implements _TubeBundle.effectiveTubeCount
        Get
            Return Me.m_var_effectiveTubeCount
        End Get
    End Property

    ''' <summary>
    ''' This is the only Integer-valued item here; the other numeric items are Double.
    ''' </summary>
    Public Property effectiveTubeCountValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer Implements _TubeBundle.effectiveTubeCountValue
        Get
            Return Me.m_var_effectiveTubeCount.Value(eSource)
        End Get
        Set(ByVal Value As Integer)
            Me.m_var_effectiveTubeCount.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property tubeType() As _IDataItem Implements _TubeBundle.tubeType
        Get
            Return Me.m_var_tubeType
        End Get
    End Property

    Public Property tubeTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.tubeType Implements _TubeBundle.tubeTypeValue
        Get
            Return Me.m_var_tubeType.Value(eSource)
        End Get
        Set(ByVal Value As ExchangerPackage.tubeType)
            Me.m_var_tubeType.Value(eSource) = Value
        End Set
    End Property

    Public ReadOnly Property userEditable() As _IDataItem Implements _TubeBundle.userEditable
        Get
            Return Me.m_var_userEditable
        End Get
    End Property

    ''' <summary>
    ''' Reads or writes the stored userEditable value as an ExchangerPackage.Editable. This class
    ''' does not consult it before any of its own setters run.
    ''' </summary>
    Public Property userEditableValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ExchangerPackage.Editable Implements _TubeBundle.userEditableValue
        Get
            Return Me.m_var_userEditable.Value(eSource)
        End Get
        Set(ByVal Value As ExchangerPackage.Editable)
            Me.m_var_userEditable.Value(eSource) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the cached TubeRegion field directly, so it gives Nothing until
    ''' sb_ConnectSpecialRefs has run.
    ''' </summary>
    Public ReadOnly Property TubeRegion() As _TubeRegion Implements _TubeBundle.TubeRegion
        Get
            Return Me.m_grp_TubeRegion
        End Get
    End Property

    Public ReadOnly Property PassRegion() As _PassRegions Implements _TubeBundle.PassRegion
        Get
            Return Me.m_grpset_PassRegion
        End Get
    End Property

    Public ReadOnly Property BaffleSupportPlate() As _BaffleSupportPlates Implements _TubeBundle.BaffleSupportPlate
        Get
            Return Me.m_grpset_BaffleSupportPlate
        End Get
    End Property

    Public ReadOnly Property TieRod() As _TieRods Implements _TubeBundle.TieRod
        Get
            Return Me.m_grpset_TieRod
        End Get
    End Property

    Public ReadOnly Property SStripPeripheral() As _SStripPeripherals Implements _TubeBundle.SStripPeripheral
        Get
            Return Me.m_grpset_SStripPeripheral
        End Get
    End Property

    Public ReadOnly Property SStripCentral() As _SStripCentrals Implements _TubeBundle.SStripCentral
        Get
            Return Me.m_grpset_SStripCentral
        End Get
    End Property

    ''' <summary>
    ''' Returns the concrete SealingRodLines class rather than an interface type. BaffDrainNotch,
    ''' DummyTubeLine and DetunningBaffle do the same.
    ''' </summary>
    Public ReadOnly Property SealingRodLine() As SealingRodLines Implements _TubeBundle.SealingRodLine
        Get
            Return Me.m_grpset_SealingRodLine
        End Get
    End Property

    Public ReadOnly Property LongitudinalBaffle() As _LongitudinalBaffles Implements _TubeBundle.LongitudinalBaffle
        Get
            Return Me.m_grpset_LongitudinalBaffle
        End Get
    End Property

    Public ReadOnly Property BaffDrainNotch() As BaffDrainNotchs Implements _TubeBundle.BaffDrainNotch
        Get
            Return Me.m_grpset_BaffDrainNotch
        End Get
    End Property

    Public ReadOnly Property DummyTubeLine() As DummyTubeLines Implements _TubeBundle.DummyTubeLine
        Get
            Return Me.m_grpset_DummyTubeLine
        End Get
    End Property

    Public ReadOnly Property Shroud() As _Shrouds Implements _TubeBundle.Shroud
        Get
            Return Me.m_grpset_Shroud
        End Get
    End Property

    Public ReadOnly Property DetunningBaffle() As DetunningBaffles Implements _TubeBundle.DetunningBaffle
        Get
            Return Me.m_grpset_DetunningBaffle
        End Get
    End Property

    Public ReadOnly Property BundleRunner() As _BundleRunners Implements _TubeBundle.BundleRunner
        Get
            Return Me.m_grpset_BundleRunner
        End Get
    End Property

    ' _IDataGroup


    Public Property SourceGroup() As _IDataGroup Implements _IDGSpecialisation.SourceGroup
        Get
            ' Returns the stored group itself, not this wrapper.
            Return m_objSrcGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            ' The group is stored first because the two interface views and sb_ConnectSpecialRefs
            ' all read m_objSrcGroup. Assigning Nothing also sets both views to Nothing, but the
            ' cached item and subgroup fields keep their old references.
            m_objSrcGroup = Value
            m_intSrcGroupObj = m_objSrcGroup
            m_intSrcGroupCBS = m_objSrcGroup
            ' AndAlso stops the Template call on a Nothing group. The cache is filled only when a
            ' template exists, so a bare group that has not been built yet can be attached without
            ' its name lookups failing.
            If Not m_objSrcGroup Is Nothing AndAlso Not m_objSrcGroup.Template Is Nothing Then sb_ConnectSpecialRefs()
        End Set
    End Property

    Public Property RootGroup() As _IDataGroup Implements _IDataObject.RootGroup
        Get
            ' TryCast yields Nothing if the source group does not implement _IDataObject, and the
            ' member access then throws. The setter below has the same behaviour.
            Return TryCast(Me.m_objSrcGroup, _IDataObject).RootGroup
        End Get
        Set(ByVal Value As _IDataGroup)
            TryCast(Me.m_objSrcGroup, _IDataObject).RootGroup = Value
        End Set
    End Property

    ''' <summary>
    ''' This is the same collection sb_ConnectSpecialRefs reads by name, so an item reached through
    ''' Items and its cached field refer to one object.
    ''' </summary>
    Public ReadOnly Property Items() As IDataItems Implements _IDataGroup.Items
        Get
            Return m_objSrcGroup.Items
        End Get
    End Property

    ''' <summary>
    ''' Write-only property: the dataset is handed to the source group and nothing is kept here.
    ''' </summary>
    Public WriteOnly Property ParentDataSet() As DataSet Implements _IDataGroup.ParentDataSet
        Set(ByVal Value As DataSet)
            Me.m_objSrcGroup.ParentDataSet() = Value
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
    ''' The group name is typed Object and passed through unchanged, so whatever key type the source
    ''' group accepts is accepted here too.
    ''' </summary>
    Public ReadOnly Property SubGroupList(ByVal sGroupName As Object) As _IDataGroups Implements _IDataGroup.SubGroupList
        Get
            Return m_objSrcGroup.SubGroupList(sGroupName)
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

    ''' <summary>
    ''' Setting Template through this property does not call sb_ConnectSpecialRefs. The cached
    ''' fields keep their earlier references until MakeFromTemplate runs or SourceGroup is assigned
    ''' again.
    ''' </summary>
    Public Property Template() As _IDataGroupTemplate Implements _IDataGroup.Template
        Get
            Return Me.m_objSrcGroup.Template
        End Get
        Set(ByVal Value As _IDataGroupTemplate)
            Me.m_objSrcGroup.Template() = Value
        End Set
    End Property

    ' _IDataObject


    Public ReadOnly Property ContainerDataSet() As DataSet Implements _IDataObject.ContainerDataSet
        Get
            ' This member and the others in this section go through m_intSrcGroupObj, so they
            ' throw if SourceGroup was never set.
            Return m_intSrcGroupObj.ContainerDataSet
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String Implements _IDataObject.DisplayName
        Get
            Return m_intSrcGroupObj.DisplayName
        End Get
    End Property

    ''' <summary>
    ''' The ID is stored only in the source group. Reading it and writing it both go through
    ''' m_intSrcGroupObj, so this object has no separate identity.
    ''' </summary>
    Public Property ID() As String Implements _IDataObject.ID
        Get
            Return m_intSrcGroupObj.ID
        End Get
        Set(ByVal Value As String)
            m_intSrcGroupObj.ID() = Value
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

    ''' <summary>
    ''' Refreshes the cached typed references from the source group. It is private and called from
    ''' MakeFromTemplate and, for a built group, from the SourceGroup setter.
    ''' </summary>
    Private Sub sb_ConnectSpecialRefs()
        ' Each lookup uses the exact item name as the key. If the name is absent from the source
        ' group's Items, the result is whatever that collection returns for a missing key, and the
        ' Value properties then depend on it.
        m_var_tubeOD = m_objSrcGroup.Items("tubeOD")
        m_var_sealingRodDiameter = m_objSrcGroup.Items("sealingRodDiameter")
        m_var_impingementRodDiameter = m_objSrcGroup.Items("impingementRodDiameter")
        m_var_tubeLineOrient = m_objSrcGroup.Items("tubeLineOrient")
        m_var_tubePitchInLine = m_objSrcGroup.Items("tubePitchInLine")
        m_var_sealingRodPitch = m_objSrcGroup.Items("sealingRodPitch")
        m_var_impingementRodPitch = m_objSrcGroup.Items("impingementRodPitch")
        m_var_linePitch = m_objSrcGroup.Items("linePitch")
        m_var_UTubeType = m_objSrcGroup.Items("UTubeType")
        m_var_PassLayoutType = m_objSrcGroup.Items("PassLayoutType")
        m_var_baffleConfiguration = m_objSrcGroup.Items("baffleConfiguration")
        m_var_tubeLayoutAngle = m_objSrcGroup.Items("tubeLayoutAngle")
        m_var_tubePitch = m_objSrcGroup.Items("tubePitch")
        m_var_tubeAlignment = m_objSrcGroup.Items("tubeAlignment")
        m_var_layoutSymmetry = m_objSrcGroup.Items("layoutSymmetry")
        m_var_effectiveTubeCount = m_objSrcGroup.Items("effectiveTubeCount")
        m_var_tubeType = m_objSrcGroup.Items("tubeType")
        m_var_userEditable = m_objSrcGroup.Items("userEditable")

        ' The source group's TubeRegion list is fetched by name, and its element at index 1 is
        ' cached as the single TubeRegion. The list must therefore hold an entry at index 1 when
        ' this runs.
        m_grp_TubeRegion = m_objSrcGroup("TubeRegion").Item(1)
        ' The remaining collections are cached as whole list objects, not single elements. The
        ' PassRegion, TieRod and other properties hand out these stored references.
        m_grpset_PassRegion = m_objSrcGroup("PassRegion")
        m_grpset_BaffleSupportPlate = m_objSrcGroup("BaffleSupportPlate")
        m_grpset_TieRod = m_objSrcGroup("TieRod")
        m_grpset_SStripPeripheral = m_objSrcGroup("SStripPeripheral")
        m_grpset_SStripCentral = m_objSrcGroup("SStripCentral")
        m_grpset_SealingRodLine = m_objSrcGroup("SealingRodLine")
        m_grpset_LongitudinalBaffle = m_objSrcGroup("LongitudinalBaffle")
        m_grpset_BaffDrainNotch = m_objSrcGroup("BaffDrainNotch")
        m_grpset_DummyTubeLine = m_objSrcGroup("DummyTubeLine")
        m_grpset_Shroud = m_objSrcGroup("Shroud")
        m_grpset_DetunningBaffle = m_objSrcGroup("DetunningBaffle")
        m_grpset_BundleRunner = m_objSrcGroup("BundleRunner")

    End Sub


    ''' <summary>
    ''' This check and the ones below are passed to the source group unchanged, so the rules about
    ''' which subgroups may be created or deleted belong entirely to that group.
    ''' </summary>
    Public Function CanCreateSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanCreateSubGroup
        Return Me.m_objSrcGroup.CanCreateSubGroup(sGroupName)
    End Function


    Public Function CanDeleteSubGroup(ByVal sGroupName As String) As Boolean Implements _IDataGroup.CanDeleteSubGroup
        Return Me.m_objSrcGroup.CanDeleteSubGroup(sGroupName)
    End Function

    ''' <summary>
    ''' The new group comes from the source group, which also raises CreatedSubGroup; this object
    ''' passes that event on. The cached subgroup fields are not reloaded here.
    ''' </summary>
    Public Function CreateSubGroup(ByVal sGroupName As String) As _IDataGroup Implements _IDataGroup.CreateSubGroup
        Return Me.m_objSrcGroup.CreateSubGroup(sGroupName)
    End Function


    ''' <summary>
    ''' Deletion happens in the source group, and this object passes on its DeletingSubGroup and
    ''' DeletedSubGroup events. The cached fields are not reloaded.
    ''' </summary>
    Public Sub DeleteSubGroup(ByVal sID As String) Implements _IDataGroup.DeleteSubGroup
        Me.m_objSrcGroup.DeleteSubGroup(sID)
    End Sub

    ''' <summary>
    ''' The search by ID runs entirely in the source group.
    ''' </summary>
    Public Function FindObject(ByVal sID As String) As _IDataObject Implements _IDataGroup.FindObject
        Return Me.m_objSrcGroup.FindObject(sID)
    End Function


    ''' <summary>
    ''' The source group must build its items and subgroups first, because sb_ConnectSpecialRefs
    ''' then looks each one up by name. Reversing these two calls would cache references from a
    ''' group that has not been built yet.
    ''' </summary>
    Public Sub MakeFromTemplate(ByVal intTempl As _ITemplatePackage, ByVal sGroupName As String, ByVal sID As String, ByVal bTopLevel As Boolean) Implements _IDataGroup.MakeFromTemplate
        Me.m_objSrcGroup.MakeFromTemplate(intTempl, sGroupName, sID, bTopLevel)
        Me.sb_ConnectSpecialRefs()
    End Sub

    ''' <summary>
    ''' Only the source group is freed. The cached item and subgroup references in this object are
    ''' left as they were.
    ''' </summary>
    Public Sub Free() Implements _IDataGroup.Free
        Me.m_objSrcGroup.Free()
    End Sub

    ''' <summary>
    ''' The count for the named subgroup list is set in the source group. The cached collection
    ''' references are not reloaded afterwards.
    ''' </summary>
    Public Sub SetSubGroupCount(ByVal sGroupName As String, ByVal iCount As Integer) Implements _IDataGroup.SetSubGroupCount
        Me.m_objSrcGroup.SetSubGroupCount(sGroupName, iCount)
    End Sub


    ''' <summary>
    ''' bDeep defaults to True and is passed on unchanged, so a call with no argument asks the
    ''' source group for a deep reset.
    ''' </summary>
    Public Sub Reset(Optional ByVal bDeep As Boolean = True) Implements _IDataGroup.Reset
        Me.m_objSrcGroup.Reset(bDeep)
    End Sub


    ''' <summary>
    ''' The XML is loaded into the source group through its _IDataObject view. The cached references
    ''' are not reloaded afterwards.
    ''' </summary>
    Public Sub LoadXML(ByRef intElement As System.Xml.XmlElement) Implements _IDataObject.LoadXML
        Me.m_intSrcGroupObj.LoadXML(intElement)
    End Sub

    ''' <summary>
    ''' The XML fragment is built entirely by the source group, inside the caller's document.
    ''' </summary>
    Public Function MakeXMLContent(ByRef XMLDoc As System.Xml.XmlDocument) As System.Xml.XmlDocumentFragment Implements _IDataObject.MakeXMLContent
        Return Me.m_intSrcGroupObj.MakeXMLContent(XMLDoc)
    End Function


    ''' <summary>
    ''' bCheckForExisting defaults to False and is passed on unchanged. Handlers are registered on
    ''' the source group, not on this wrapper.
    ''' </summary>
    Public Sub AddHandler_Renamed(ByVal intHandler As IGroupCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False) Implements _IGroupCallbackSource.AddHandler_Renamed
        Me.m_intSrcGroupCBS.AddHandler_Renamed(intHandler, bCheckForExisting)
    End Sub

    ''' <summary>
    ''' Removal is also done by the source group, so the handler must have been added through it,
    ''' directly or through this class.
    ''' </summary>
    Public Sub RemoveHandler_Renamed(ByVal intHandler As IGroupCallbackHandler) Implements _IGroupCallbackSource.RemoveHandler_Renamed
        Me.m_intSrcGroupCBS.RemoveHandler_Renamed(intHandler)
    End Sub

    ''' <summary>
    ''' The arguments are passed on unchanged, so listeners see the source group as intParent, not
    ''' this TubeBundle.
    ''' </summary>
    Private Sub m_objSrcGroup_CreatedSubGroup(ByRef intParent As _IDataGroup, ByRef intNewGroup As _IDataGroup) Handles m_objSrcGroup.CreatedSubGroup
        RaiseEvent CreatedSubGroup(intParent, intNewGroup)
    End Sub

    ''' <summary>
    ''' This runs after the source group reports the deletion. The ID is passed on as received.
    ''' </summary>
    Private Sub m_objSrcGroup_DeletedSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletedSubGroup
        RaiseEvent DeletedSubGroup(intParent, sSubGroupID)
    End Sub

    ''' <summary>
    ''' The ID is passed ByRef unchanged to this object's own listeners.
    ''' </summary>
    Private Sub m_objSrcGroup_DeletingSubGroup(ByRef intParent As _IDataGroup, ByRef sSubGroupID As String) Handles m_objSrcGroup.DeletingSubGroup
        RaiseEvent DeletingSubGroup(intParent, sSubGroupID)
    End Sub

    ''' <summary>
    ''' The source group's FreeMe is raised again through the private ReleaseMe event, which is how
    ''' it reaches subscribers of _IDataGroup.FreeMe on this object. The group argument is still the
    ''' one the source group supplied.
    ''' </summary>
    Private Sub m_objSrcGroup_FreeMe(ByRef intGroup As _IDataGroup) Handles m_objSrcGroup.FreeMe
        RaiseEvent ReleaseMe(intGroup)
    End Sub


End Class
