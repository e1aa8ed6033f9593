''' <summary>
''' Implements the group callback-source interface with methods whose bodies do nothing, so adding
''' or removing a handler and triggering a callback have no effect here; the enum names four
''' callback kinds that match the four notifications of IGroupCallbackHandler.
''' </summary>
Public Class IGroupCallbackSource
    Implements _IGroupCallbackSource

    Public Enum eGroupCallbackTypes
        gctNewSubGroup = 0
        gctDeletingSubObject = 1
        gctDeletedSubObject = 2
        gctFreeMe = 3
    End Enum

    Public Sub AddHandler_Renamed(intHandler As IGroupCallbackHandler, Optional bCheckForExisting As Boolean = False) _
                            Implements _IGroupCallbackSource.AddHandler_Renamed
    End Sub

    Public Sub RemoveHandler_Renamed(intHandler As IGroupCallbackHandler) _
                            Implements _IGroupCallbackSource.RemoveHandler_Renamed
    End Sub

    Friend Sub TriggerCallback(eType As IGroupCallbackSource.eGroupCallbackTypes, intSource As IDataGroup, vOpt As Object)
    End Sub

End Class
