' The separators that LoadXML uses are global, so no test runs beside this one.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class CultureTests

    <Fact>
    Public Sub DecimalTextReadsTheSameInAnyCulture()
        ' The current culture is saved so that Finally restores it even when an assertion fails.
        Dim previous = Globalization.CultureInfo.CurrentCulture
        Dim sFile = IO.Path.GetTempFileName()
        Try
            ' German culture uses a comma as the decimal separator, so "2.5" would be misread if
            ' LoadXML parsed with the current culture.
            Globalization.CultureInfo.CurrentCulture = New Globalization.CultureInfo("de-DE")
            ' internalDiameter holds text that is not a number, yet LoadXML must still return
            ' True.
            IO.File.WriteAllText(sFile, "<DataGroups><Group Name=""Shell"" ID=""S1"" TemplatePackage=""Exchanger"">" &
                                 "<wallThickness value=""2.5""/><internalDiameter source=""engine"" value=""not a number""/></Group></DataGroups>")
            Dim ds As New DataSet
            Assert.True(ds.LoadXML(sFile))
            Dim shell As HXShell = ds.FindObject("\S1")
            Assert.Equal(2.5, shell.wallThicknessValue(_IDataItem.eDataSource.dsUser), 6)

            ' Declared as Object so that Value(...) is called late-bound.
            Dim item As Object = shell.kettleLargeShellThickness
            item.Value(_IDataItem.eDataSource.dsGUI) = "1.25"
            Assert.Equal(1.25, shell.kettleLargeShellThicknessValue, 6)
            ' A non-numeric GUI string gives a typed value of 0 instead of throwing.
            item.Value(_IDataItem.eDataSource.dsGUI) = "abc"
            Assert.Equal(0, shell.kettleLargeShellThicknessValue)
        Finally
            Globalization.CultureInfo.CurrentCulture = previous
            IO.File.Delete(sFile)
        End Try
    End Sub

End Class
