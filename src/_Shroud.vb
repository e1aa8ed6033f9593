
''' <summary>
''' Describes a shroud by internal diameter, wall thickness and type, plus its centre positions;
''' wall thickness reads and writes as Double and type as ShroudType, while internal diameter stays
''' read-only.
''' </summary>
Public Interface _Shroud
    ReadOnly Property internalDiameter() As _IDataItem
    ReadOnly Property wallThickness() As _IDataItem
    Property wallThicknessValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As Double
    ReadOnly Property ShroudType() As _IDataItem
    Property ShroudTypeValue(Optional ByVal eSource As _IDataItem.eDataSource = _IDataItem.eDataSource.dsStdOrder) As ShroudType
    ReadOnly Property CentrePosition() As _CentrePositions
End Interface
