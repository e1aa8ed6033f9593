''' <summary>
''' Returns a tie rod for an Object key through a default indexer.
''' </summary>
Public Interface _TieRods
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _TieRod
End Interface
