
''' <summary>
''' Describes a tube line by identifier and type, with the type read and written as TubeLineType,
''' and links its vibration records, plugged-tube records and centre positions.
''' </summary>
Public Interface _TubeLine
    ReadOnly Property tubeLineIdentifier() As _IDataItem
    ReadOnly Property tubeType() As _IDataItem
    Property tubeTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As TubeLineType
    ReadOnly Property TubeVibration() As _TubeVibrations
    ReadOnly Property TubePlugged() As _TubePluggeds
    ReadOnly Property CentrePosition() As _CentrePositions
End Interface
