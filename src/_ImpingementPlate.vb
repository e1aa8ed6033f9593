''' <summary>
''' Describes one impingement plate through _IDataItem entries for type, thickness, width and angle
''' from vertical, plus a centre position; thickness, width and angle also have read-write Double
''' accessors whose optional source defaults to dsStdOrder.
''' </summary>
Public Interface _ImpingementPlate
    ReadOnly Property PlateType() As _IDataItem
    ReadOnly Property thickness() As _IDataItem
    Property thicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property width() As _IDataItem
    Property widthValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property degreesFromVertical() As _IDataItem
    Property degreesFromVerticalValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property CentrePosition() As _CentrePosition
End Interface
