''' <summary>
''' Mirrors _SStripCentral member for member, with set number, thickness, width, angle from vertical
''' and a centre position. Thickness, width and angle have read-write Double accessors whose
''' optional source defaults to dsStdOrder.
''' </summary>
Public Interface _SStripPeripheral
    ReadOnly Property setNumber() As _IDataItem
    ReadOnly Property thickness() As _IDataItem
    Property thicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property width() As _IDataItem
    Property widthValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property degreesFromVertical() As _IDataItem
    Property degreesFromVerticalValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property CentrePosition() As _CentrePosition
End Interface
