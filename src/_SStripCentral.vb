''' <summary>
''' Gives an SStripCentral entry a set number, thickness, width and angle from vertical as
''' _IDataItem entries, plus a centre position. Every item except set number also has a read-write
''' Double accessor whose source defaults to dsStdOrder.
''' </summary>
Public Interface _SStripCentral
    ReadOnly Property setNumber() As _IDataItem
    ReadOnly Property thickness() As _IDataItem
    Property thicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property width() As _IDataItem
    Property widthValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property degreesFromVertical() As _IDataItem
    Property degreesFromVerticalValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property CentrePosition() As _CentrePosition
End Interface
