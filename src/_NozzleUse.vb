''' <summary>
''' Records a nozzle's use type and location; only location has a Double accessor.
''' </summary>
Public Interface _NozzleUse
    ReadOnly Property useType() As _IDataItem
    ReadOnly Property location() As _IDataItem
    Property locationValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
End Interface
