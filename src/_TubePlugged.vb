''' <summary>
''' Marks a plugged tube by tube-line index and tube-line number, with Integer access to the number
''' only, plus one centre position.
''' </summary>
Public Interface _TubePlugged
    ReadOnly Property TubeLineIndex() As _IDataItem
    ReadOnly Property TubeLineNumber() As _IDataItem
    Property TubeLineNumberValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer
    ReadOnly Property CentrePosition() As _CentrePosition
End Interface
