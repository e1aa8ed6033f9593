''' <summary>
''' Every method is empty, so calling any of them has no effect.
''' </summary>
Public Class IGroupCallbackHandler

    Public Sub SubGroupAdded(intSource As IDataGroup, intSubObject As _IDataObject)
    End Sub

    Public Sub SubGroupDeleting(intSource As IDataGroup, intSubObject As _IDataObject)
    End Sub

    Public Sub SubGroupDeleted(intSource As IDataGroup, sSubObjectID As String)
    End Sub

    Public Sub FreeSource(intSource As IDataGroup)
    End Sub

End Class
