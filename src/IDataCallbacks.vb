
''' <summary>
''' A caller's item handler inherits this class and overrides the notifications it wants; the
''' methods it leaves alone do nothing.
''' </summary>
Public MustInherit Class IDataCallbackHandler

    Public Overridable Sub ValueModified(ByVal intSource As _IDataItem, ByVal vPrevValue As Object, ByVal vNewValue As Object, ByVal eSource As _IDataItem.eDataSource)
    End Sub

    Public Overridable Sub FreeSource(ByVal intSource As _IDataItem)
    End Sub
End Class

Public Class IDataCallbackSource
    Implements _IDataCallbackSource

    Public Enum eDataCallbackTypes
        dctValueChanged
        dctFreeMe
    End Enum

    ''' <summary>
    ''' Empty body: the handler is not stored, so TriggerCallback reaches no one.
    ''' </summary>
    Public Sub AddHandler_Renamed(ByVal intHandler As IDataCallbackHandler, ByVal Optional bCheckForExisting As Boolean = False) Implements _IDataCallbackSource.AddHandler_Renamed
    End Sub

    Public Sub RemoveHandler_Renamed(ByVal intHandler As IDataCallbackHandler) Implements _IDataCallbackSource.RemoveHandler_Renamed
    End Sub

    Friend Sub TriggerCallback(ByVal eType As eDataCallbackTypes, ByVal intSource As IDataItem, ByVal vVal1 As Object, ByVal vVal2 As Object, ByVal eSource As IDataItem.eDataSource)
    End Sub
End Class
