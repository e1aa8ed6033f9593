''' <summary>
''' Returns a pass region for an Object key through a default indexer.
''' </summary>
Public Interface _PassRegions
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _PassRegion
End Interface
