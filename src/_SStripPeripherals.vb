''' <summary>
''' Returns an SStripPeripheral entry for an Object key through a default indexer.
''' </summary>
Public Interface _SStripPeripherals
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _SStripPeripheral
End Interface
