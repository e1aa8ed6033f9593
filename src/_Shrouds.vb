''' <summary>
''' Default indexer returns a shroud for an Object key.
''' </summary>
Public Interface _Shrouds
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _Shroud
End Interface
