''' <summary>
''' Bounds the tube region with an OTL item and x and y limits. xMin, xMax, yMin and yMax each read
''' and write as Double, with an optional source that defaults to dsStdOrder, while OTL stays a
''' read-only _IDataItem with no Value accessor.
''' </summary>
Public Interface _TubeRegion
    ReadOnly Property OTL() As _IDataItem
    ReadOnly Property xMin() As _IDataItem
    Property xMinValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property xMax() As _IDataItem
    Property xMaxValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property yMin() As _IDataItem
    Property yMinValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property yMax() As _IDataItem
    Property yMaxValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
End Interface
