''' <summary>
''' Default indexer returns an impingement rod line for an Object key.
''' </summary>
Public Interface _ImpingementRodLines
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _ImpingementRodLine
End Interface
