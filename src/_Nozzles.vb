''' <summary>
''' Default indexer returns a nozzle for an Object key, allowing nozzles(key) syntax.
''' </summary>
Public Interface _Nozzles
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _Nozzle
End Interface
