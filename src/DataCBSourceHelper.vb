Public Class DataCBSourceHelper
    'Storage of this routine from original code. This is helper routine to
    '   allow all code then identical to C++ version.
    Private ReadOnly m_colCallbackHandlers As Generic.List(Of IDataCallbackHandler)
    ''' <summary>
    ''' Handlers are called back in the order they were registered.
    ''' </summary>
    Public Sub New()
        m_colCallbackHandlers = New Generic.List(Of IDataCallbackHandler)
    End Sub


    ''' <summary>
    ''' Without bCheckForExisting the same handler can be added twice, and it then receives every
    ''' callback twice. The check compares by reference.
    ''' </summary>
    Public Sub AddHandler_Renamed(ByVal intHandler As IDataCallbackHandler, Optional ByVal bCheckForExisting As Boolean = False)
        'Insist on standard _IDataObject name
        If bCheckForExisting Then
            Dim intHndlr As IDataCallbackHandler
            For Each intHndlr In Me.m_colCallbackHandlers
                If intHndlr Is intHandler Then
                    Exit Sub 'Already has it. Bomb out - should this return error?
                End If
            Next intHndlr
        End If
        Me.m_colCallbackHandlers.Add(intHandler)
    End Sub

    Public Sub RemoveHandler_Renamed(ByVal intHandler As IDataCallbackHandler)
        'Insist on standard _IDataObject name
        Dim intHndlr As IDataCallbackHandler
        Dim iLoop As Integer = 0
        ' Only the first matching entry is removed. A handler that was never added is ignored.
        For Each intHndlr In Me.m_colCallbackHandlers
            If intHndlr Is intHandler Then
                Me.m_colCallbackHandlers.RemoveAt(iLoop)
                ' Exit For is required, because enumerating on after RemoveAt throws
                ' InvalidOperationException.
                Exit For
            End If
            iLoop = iLoop + 1
        Next intHndlr
    End Sub
    'END Storage routine.
    Friend Sub TriggerCallback(ByVal eType As IDataCallbackSource.eDataCallbackTypes, _
                            ByVal intSource As IDataItem, _
                            ByVal vVal1 As Object, _
                            ByVal vVal2 As Object, _
                            ByVal eSource As IDataItem.eDataSource)
        'Dispatch appropriate callback.
        Dim intHandler As IDataCallbackHandler
        ' Other callback types are ignored. A handler must not add or remove handlers while it is
        ' being called, because changing the list mid-loop throws InvalidOperationException.
        Select Case eType
            Case IDataCallbackSource.eDataCallbackTypes.dctValueChanged
                For Each intHandler In m_colCallbackHandlers
                    ' CType maps eSource to the _IDataItem enum by its underlying number.
                    intHandler.ValueModified(intSource, vVal1, vVal2, CType(eSource, _IDataItem.eDataSource))
                Next intHandler
            Case IDataCallbackSource.eDataCallbackTypes.dctFreeMe
                For Each intHandler In m_colCallbackHandlers
                    intHandler.FreeSource(intSource)
                Next intHandler
        End Select
    End Sub
End Class
