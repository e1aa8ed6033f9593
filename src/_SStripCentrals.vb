''' <summary>
''' Default indexer returns an SStripCentral entry for an Object key.
''' </summary>
Public Interface _SStripCentrals
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _SStripCentral
End Interface
