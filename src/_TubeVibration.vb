''' <summary>
''' Holds one tube's vibration entry: its tube-line index, vibration tube index, tube-line number,
''' vibration and resonance indicators, and a centre position. Every item except TubeLineIndex has
''' an Integer Value accessor taking an optional source that defaults to dsStdOrder, so callers can
''' read or set these numbers alongside the _IDataItem form.
''' </summary>
Public Interface _TubeVibration
    ReadOnly Property TubeLineIndex() As _IDataItem
    ReadOnly Property VibrationTubeIndex() As _IDataItem
    Property VibrationTubeIndexValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer
    ReadOnly Property TubeLineNumber() As _IDataItem
    Property TubeLineNumberValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer
    ReadOnly Property VibrationIndicator() As _IDataItem
    Property VibrationIndicatorValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer
    ReadOnly Property ResonanceIndicator() As _IDataItem
    Property ResonanceIndicatorValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Integer
    ReadOnly Property CentrePosition() As _CentrePosition
End Interface
