''' <summary>
''' Returns a plugged-tube entry for an Object key through a default indexer.
''' </summary>
Public Interface _TubePluggeds
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _TubePlugged
End Interface
