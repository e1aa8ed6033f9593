''' <summary>
''' Default indexer returns a tube vibration entry for an Object key.
''' </summary>
Public Interface _TubeVibrations
    Default ReadOnly Property Item(ByVal vntIndexKey As Object) As _TubeVibration
End Interface
