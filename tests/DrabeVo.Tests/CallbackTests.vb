''' <summary>
''' Checks that group and item callback handlers, and the events raised by typed wrappers, report
''' sub-group creation, deletion, freeing and value changes in the expected order. GroupLog and
''' ItemLog turn each callback into a line of text. Each test then compares the collected lines with
''' the expected sequence. NewShell creates an exchanger in a fresh DataSet and returns its typed
''' shell, so each test works on a new tree.
''' </summary>
Public Class CallbackTests

    ''' <summary>
    ''' Each group callback becomes one text entry, so the assertion checks both the order of the
    ''' calls and their number.
    ''' </summary>
    Private Class GroupLog
        Inherits IGroupCallbackHandler
        Public ReadOnly Calls As New List(Of String)
        Public Overrides Sub SubGroupAdded(intSource As IDataGroup, intSubObject As _IDataObject)
            Calls.Add("Added " & intSubObject.ID)
        End Sub
        Public Overrides Sub SubGroupDeleting(intSource As IDataGroup, intSubObject As _IDataObject)
            Calls.Add("Deleting " & intSubObject.ID)
        End Sub
        Public Overrides Sub SubGroupDeleted(intSource As IDataGroup, sSubObjectID As String)
            Calls.Add("Deleted " & sSubObjectID)
        End Sub
        Public Overrides Sub FreeSource(intSource As IDataGroup)
            Calls.Add("Free " & intSource.ID)
        End Sub
    End Class

    Private Class ItemLog
        Inherits IDataCallbackHandler
        Public ReadOnly Calls As New List(Of String)
        Public Overrides Sub ValueModified(intSource As _IDataItem, vPrevValue As Object, vNewValue As Object, eSource As _IDataItem.eDataSource)
            Dim inv = Globalization.CultureInfo.InvariantCulture
            ' Writes "name prev>new source". A previous value of Nothing prints as "-".
            ' InvariantCulture keeps 0.5 from being written as "0,5" under another culture.
            Calls.Add(CType(intSource, _IDataObject).ObjectName & " " & Convert.ToString(If(vPrevValue, "-"), inv) & ">" & Convert.ToString(vNewValue, inv) & " " & eSource.ToString())
        End Sub
    End Class

    Private Shared Function NewShell() As HXShell
        Return CType((New DataSet).CreateDataGroup("Exchanger", "HX1", "Exchanger"), Exchanger).HXShell
    End Function

    <Fact>
    Public Sub GroupHandlerHearsCreateDeleteAndFree()
        Dim shell = NewShell()
        Dim log As New GroupLog
        ' The same log is registered twice, the second time with True. The expected list still
        ' holds each event only once.
        shell.AddHandler_Renamed(log)
        shell.AddHandler_Renamed(log, True)
        shell.CreateSubGroup("Nozzle")
        ' The new nozzle's ID ends in 3 because the shell already holds two nozzles when it is
        ' created.
        shell.DeleteSubGroup("\HX1\Shell\1\Nozzle[]\3")
        Dim other As New GroupLog
        ' This handler is added and then removed before any event fires, so Assert.Empty confirms
        ' it hears nothing.
        shell.AddHandler_Renamed(other)
        shell.RemoveHandler_Renamed(other)
        shell.Free()
        Assert.Equal({"Added \HX1\Shell\1\Nozzle[]\3", "Deleting \HX1\Shell\1\Nozzle[]\3",
                      "Deleted \HX1\Shell\1\Nozzle[]\3", "Free \HX1\Shell\1"}, log.Calls)
        Assert.Empty(other.Calls)
    End Sub

    <Fact>
    Public Sub ItemHandlerHearsValueChanges()
        Dim shell = NewShell()
        Dim log As New ItemLog
        ' The handler goes on the wallThickness item itself, reached through the
        ' _IDataCallbackSource cast, rather than on the shell.
        CType(shell.Items("wallThickness"), _IDataCallbackSource).AddHandler_Renamed(log)
        shell.wallThicknessValue(_IDataItem.eDataSource.dsEngine) = 0.5
        shell.wallThicknessValue(_IDataItem.eDataSource.dsEngine) = 0.25
        ' The first entry shows "-" because no engine value was set before 0.5, so the previous
        ' value is Nothing.
        Assert.Equal({"wallThickness ->0.5 dsEngine", "wallThickness 0.5>0.25 dsEngine"}, log.Calls)
    End Sub

    <Fact>
    Public Sub WrappersRaiseTheirSourceGroupEvents()
        Dim ds As New DataSet
        Dim shell As HXShell = CType(ds.CreateDataGroup("Exchanger", "HX1", "Exchanger"), Exchanger).HXShell
        Dim seen As New List(Of String)
        AddHandler shell.CreatedSubGroup, Sub(ByRef p As _IDataGroup, ByRef n As _IDataGroup) seen.Add("Created " & CType(n, _IDataObject).ID)
        AddHandler shell.DeletedSubGroup, Sub(ByRef p As _IDataGroup, ByRef sID As String) seen.Add("Deleted " & sID)
        ' FreeMe is declared on _IDataGroup, so the shell must be cast to attach to it.
        AddHandler CType(shell, _IDataGroup).FreeMe, Sub(ByRef g As _IDataGroup) seen.Add("FreeMe shell")
        shell.CreateSubGroup("Nozzle")
        shell.DeleteSubGroup("\HX1\Shell\1\Nozzle[]\3")
        shell.Free()

        ' A UTube created directly as a top-level group must also raise FreeMe when freed. Its
        ' entry comes after the shell's.
        Dim uTube As _IDataGroup = ds.CreateDataGroup("UTube", "U1", "Exchanger")
        AddHandler uTube.FreeMe, Sub(ByRef g As _IDataGroup) seen.Add("FreeMe utube")
        uTube.Free()
        Assert.Equal({"Created \HX1\Shell\1\Nozzle[]\3", "Deleted \HX1\Shell\1\Nozzle[]\3", "FreeMe shell", "FreeMe utube"}, seen)
    End Sub

End Class
