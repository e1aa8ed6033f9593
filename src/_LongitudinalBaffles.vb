''' <summary>
''' Returns a longitudinal baffle for an Object key through a default indexer.
''' </summary>
Public Interface _LongitudinalBaffles
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _LongitudinalBaffle
End Interface
