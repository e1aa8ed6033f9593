''' <summary>
''' Gives a tie rod a diameter item and one centre position, both read-only.
''' </summary>
Public Interface _TieRod
    ReadOnly Property diameter() As _IDataItem
    ReadOnly Property CentrePosition() As _CentrePosition
End Interface
