''' <summary>
''' A caller's group handler inherits this class and overrides the notifications it wants; the
''' methods it leaves alone do nothing.
''' </summary>
Public MustInherit Class IGroupCallbackHandler

    Public Overridable Sub SubGroupAdded(intSource As IDataGroup, intSubObject As _IDataObject)
    End Sub

    Public Overridable Sub SubGroupDeleting(intSource As IDataGroup, intSubObject As _IDataObject)
    End Sub

    Public Overridable Sub SubGroupDeleted(intSource As IDataGroup, sSubObjectID As String)
    End Sub

    Public Overridable Sub FreeSource(intSource As IDataGroup)
    End Sub

End Class
