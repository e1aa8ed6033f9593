''' <summary>
''' Carries only the rear head type, as a read-only _IDataItem.
''' </summary>
Public Interface _RearHead
    ReadOnly Property RearHeadType() As _IDataItem
End Interface
