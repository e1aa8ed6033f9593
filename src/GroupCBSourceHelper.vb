''' <summary>
''' Keeps a list of group callback handlers and passes each callback to them in registration order.
''' Handlers are matched by reference identity when checking for duplicates and when removing them.
''' </summary>
Public Class GroupCBSourceHelper
    Private ReadOnly m_colCallbackHandlers As List(Of IGroupCallbackHandler)

    Sub New()
        m_colCallbackHandlers = New List(Of IGroupCallbackHandler)
    End Sub

    ''' <summary>
    ''' By default a handler is appended even if it is already listed, and it then receives each
    ''' callback once per registration; with bCheckForExisting True, the call returns without adding
    ''' when the same reference is present.
    ''' </summary>
    Public Sub AddHandler_Renamed(ByRef intHandler As IGroupCallbackHandler, Optional ByRef bCheckForExisting As Boolean = False)
        If Not bCheckForExisting Then
            m_colCallbackHandlers.Add(intHandler)
        Else
            For Each intHndlr In m_colCallbackHandlers
                If intHndlr Is intHandler Then Return
            Next
            m_colCallbackHandlers.Add(intHandler)
        End If
    End Sub

    ''' <summary>
    ''' Removes only the first matching entry: with [A, B, A], removing A drops index 0 and leaves
    ''' [B, A].
    ''' </summary>
    Public Sub RemoveHandler_Renamed(ByRef intHandler As IGroupCallbackHandler)
        Dim iPos As Integer

        For Each intHndlr In m_colCallbackHandlers
            If intHndlr Is intHandler Then
                ' Exit For must follow RemoveAt at once, because continuing a For Each over a List
                ' after changing it throws.
                m_colCallbackHandlers.RemoveAt(iPos)
                Exit For
            End If
            iPos += 1
        Next
    End Sub

    ''' <summary>
    ''' vOpt is the sub-group for new and deleting callbacks and the sub-group ID string for deleted
    ''' ones; FreeMe ignores it, and any other type does nothing.
    ''' </summary>
    Friend Sub TriggerCallback(ByRef eType As IGroupCallbackSource.eGroupCallbackTypes, ByRef intSource As _IDataGroup, ByRef vOpt As Object)
        Select Case eType
            Case IGroupCallbackSource.eGroupCallbackTypes.gctNewSubGroup
                Dim intSubGroup As _IDataGroup
                intSubGroup = vOpt
                For Each intHandler In m_colCallbackHandlers
                    intHandler.SubGroupAdded(intSource, intSubGroup)
                Next

            Case IGroupCallbackSource.eGroupCallbackTypes.gctDeletingSubObject
                Dim intSubGroup As _IDataGroup
                intSubGroup = vOpt
                For Each intHandler In m_colCallbackHandlers
                    intHandler.SubGroupDeleting(intSource, intSubGroup)
                Next

            Case IGroupCallbackSource.eGroupCallbackTypes.gctDeletedSubObject
                Dim sSubGroupID As String
                sSubGroupID = vOpt
                For Each intHandler In m_colCallbackHandlers
                    intHandler.SubGroupDeleted(intSource, sSubGroupID)
                Next

            Case IGroupCallbackSource.eGroupCallbackTypes.gctFreeMe
                For Each intHandler In m_colCallbackHandlers
                    intHandler.FreeSource(intSource)
                Next
        End Select
    End Sub
End Class
