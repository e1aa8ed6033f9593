''' <summary>
''' Defines one pass region by its blanked-tube count, pass number, x and y limits and its tube
''' lines. The pass number reads and writes as Integer and the four limits as Double. Each of these
''' accessors takes an optional source that defaults to dsStdOrder, while nBlankedTubes is exposed
''' only as a read-only _IDataItem.
''' </summary>
Public Interface _PassRegion
    ReadOnly Property nBlankedTubes() As _IDataItem
    ReadOnly Property passNumber() As _IDataItem
    Property passNumberValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer
    ReadOnly Property xMin() As _IDataItem
    Property xMinValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property xMax() As _IDataItem
    Property xMaxValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property yMin() As _IDataItem
    Property yMinValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property yMax() As _IDataItem
    Property yMaxValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property TubeLine() As _TubeLines
End Interface
