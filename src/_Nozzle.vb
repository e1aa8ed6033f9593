''' <summary>
''' Describes a nozzle by internal diameter and wall thickness, giving only wall thickness a Double
''' accessor, and links its use, impingement plates and impingement rod lines.
''' </summary>
Public Interface _Nozzle
    ReadOnly Property internalDiameter() As _IDataItem
    ReadOnly Property wallThickness() As _IDataItem
    Property wallThicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property NozzleUse() As _NozzleUse
    ReadOnly Property ImpingementPlate() As _ImpingementPlates
    ReadOnly Property ImpingementRodLine() As _ImpingementRodLines
End Interface
