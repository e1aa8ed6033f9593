
Public Interface _TubeBundle
    ''' <summary>
    ''' tubeOD is exposed only as its data item, with no typed Value accessor.
    ''' </summary>
    ReadOnly Property tubeOD() As _IDataItem
    ReadOnly Property sealingRodDiameter() As _IDataItem
    ''' <summary>
    ''' Every Value accessor here defaults eSource to dsStdOrder, and callers fix that default at
    ''' compile time.
    ''' </summary>
    Property sealingRodDiameterValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property impingementRodDiameter() As _IDataItem
    Property impingementRodDiameterValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property tubeLineOrient() As _IDataItem
    ''' <summary>
    ''' Values typed Orientation, UTubeType, tubeLayoutAngle and similar are not Double, so
    ''' assignments take those types.
    ''' </summary>
    Property tubeLineOrientValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Orientation
    ReadOnly Property tubePitchInLine() As _IDataItem
    Property tubePitchInLineValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property sealingRodPitch() As _IDataItem
    Property sealingRodPitchValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property impingementRodPitch() As _IDataItem
    Property impingementRodPitchValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property linePitch() As _IDataItem
    Property linePitchValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property UTubeType() As _IDataItem
    Property UTubeTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As UTubeType
    ReadOnly Property PassLayoutType() As _IDataItem
    Property PassLayoutTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As PassLayoutType
    ReadOnly Property baffleConfiguration() As _IDataItem
    Property baffleConfigurationValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As baffleConfiguration
    ReadOnly Property tubeLayoutAngle() As _IDataItem
    Property tubeLayoutAngleValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As tubeLayoutAngle
    ReadOnly Property tubePitch() As _IDataItem
    Property tubePitchValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property tubeAlignment() As _IDataItem
    Property tubeAlignmentValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As tubeAlignment
    ReadOnly Property layoutSymmetry() As _IDataItem
    Property layoutSymmetryValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As layoutSymmetry
    ReadOnly Property effectiveTubeCount() As _IDataItem
    ''' <summary>
    ''' effectiveTubeCount is Integer, unlike the Double pitches and diameters.
    ''' </summary>
    Property effectiveTubeCountValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer
    ReadOnly Property tubeType() As _IDataItem
    Property tubeTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As tubeType
    ReadOnly Property userEditable() As _IDataItem
    Property userEditableValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Editable
    ''' <summary>
    ''' TubeRegion returns one _TubeRegion, while the members after it return plural types.
    ''' </summary>
    ReadOnly Property TubeRegion() As _TubeRegion
    ReadOnly Property PassRegion() As _PassRegions
    ReadOnly Property BaffleSupportPlate() As _BaffleSupportPlates
    ReadOnly Property TieRod() As _TieRods
    ReadOnly Property SStripPeripheral() As _SStripPeripherals
    ReadOnly Property SStripCentral() As _SStripCentrals
    ''' <summary>
    ''' SealingRodLines, BaffDrainNotchs, DummyTubeLines and DetunningBaffles lack the leading
    ''' underscore, so these members bind to those types directly.
    ''' </summary>
    ReadOnly Property SealingRodLine() As SealingRodLines
    ReadOnly Property LongitudinalBaffle() As _LongitudinalBaffles
    ReadOnly Property BaffDrainNotch() As BaffDrainNotchs
    ReadOnly Property DummyTubeLine() As DummyTubeLines
    ReadOnly Property Shroud() As _Shrouds
    ReadOnly Property DetunningBaffle() As DetunningBaffles
    ReadOnly Property BundleRunner() As _BundleRunners
End Interface
