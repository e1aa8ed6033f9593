''' <summary>
''' Default indexer returns a tube line for an Object key.
''' </summary>
Public Interface _TubeLines
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _TubeLine
End Interface
