''' <summary>
''' Returns an impingement plate for an Object key through a default indexer.
''' </summary>
Public Interface _ImpingementPlates
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _ImpingementPlate
End Interface
