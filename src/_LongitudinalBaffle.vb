''' <summary>
''' Holds a longitudinal baffle's thickness, width and angle from vertical as _IDataItem entries
''' with a centre position; width and angle get Double accessors, but thickness does not.
''' </summary>
Public Interface _LongitudinalBaffle
    ReadOnly Property thickness() As _IDataItem
    ReadOnly Property width() As _IDataItem
    Property widthValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property degreesFromVertical() As _IDataItem
    Property degreesFromVerticalValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property CentrePosition() As _CentrePosition
End Interface
