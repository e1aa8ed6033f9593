''' <summary>
''' Gives an impingement rod line read-only access to its centre positions.
''' </summary>
Public Interface _ImpingementRodLine
    ReadOnly Property CentrePosition() As _CentrePositions
End Interface
