''' <summary>
''' Exercises DataSet: building exchanger groups from a template package, looking up objects by
''' path, saving and loading XML, resetting and deleting groups, keeping template packages, and
''' enumeration values. Each test starts from a new DataSet. NewExchanger creates an "Exchanger"
''' group in the "Exchanger" package under the given ID.
''' </summary>
Public Class DataSetTests

    Private Const eUser As _IDataItem.eDataSource = _IDataItem.eDataSource.dsUser
    Private Const eEngine As _IDataItem.eDataSource = _IDataItem.eDataSource.dsEngine

    Private Shared Function NewExchanger(ByVal ds As DataSet, ByVal sID As String) As Exchanger
        Return ds.CreateDataGroup("Exchanger", sID, "Exchanger")
    End Function

    <Fact>
    Public Sub CreateBuildsTheTypedTree()
        Dim ds As New DataSet
        Dim hx = NewExchanger(ds, "HX1")
        Assert.IsType(Of HXShell)(hx.HXShell)
        Assert.IsType(Of TubeRegion)(hx.TubeBundle.TubeRegion)
        Assert.IsType(Of NozzleUse)(hx.HXShell.Nozzle(1).NozzleUse)
        Assert.IsType(Of FrontHead)(hx.FrontHead)
        Assert.IsType(Of RearHead)(hx.RearHead)
        Dim hx2 = NewExchanger(ds, "HX2")
        ' Shell IDs follow the pattern \ID\Shell\1. DataGroups counts only top-level groups, which
        ' gives 2.
        Assert.Equal("\HX2\Shell\1", CType(hx2.HXShell, _IDataObject).ID)
        Assert.Equal(2, ds.DataGroups.Count)
    End Sub

    <Fact>
    Public Sub FindObjectFollowsBackslashPaths()
        Dim ds As New DataSet
        Dim hx = NewExchanger(ds, "HX1")
        Assert.Same(hx, ds.FindObject("\HX1"))
        ' Nozzle[]\2 addresses the second entry of the repeated nozzle list.
        Assert.Same(hx.HXShell.Nozzle(2), ds.FindObject("\HX1\Shell\1\Nozzle[]\2"))
        ' A path without a leading backslash still resolves.
        Assert.Same(hx.HXShell.wallThickness, ds.FindObject("HX1\Shell\1\wallThickness"))
        ' An unknown group or item path returns Nothing, not an exception.
        Assert.Null(ds.FindObject("\HX9"))
        Assert.Null(ds.FindObject("\HX1\Shell\1\noSuchItem"))
    End Sub

    <Fact>
    Public Sub SaveAndLoadKeepValuesAndCounts()
        Dim sFile = IO.Path.GetTempFileName()
        Try
            Dim ds As New DataSet
            Dim shell As HXShell = NewExchanger(ds, "HX1").HXShell
            ' User and engine values are stored separately, and both must survive the save and
            ' load.
            shell.wallThicknessValue(eUser) = 0.012
            shell.wallThicknessValue(eEngine) = 0.01
            shell.shellTypeValue(eUser) = shellType.shltK
            ' The nozzle count is raised to 3 so the loaded count shows that repeated sub-groups
            ' are saved.
            shell.SetSubGroupCount("Nozzle", 3)
            ds.SaveXML(sFile)

            Dim loaded As New DataSet
            Assert.True(loaded.LoadXML(sFile))
            Dim shell2 As HXShell = CType(loaded.FindObject("\HX1"), Exchanger).HXShell
            Assert.Equal(0.012, shell2.wallThicknessValue(eUser), 6)
            Assert.Equal(0.01, shell2.wallThicknessValue(eEngine), 6)
            Assert.Equal(shellType.shltK, shell2.shellTypeValue(eUser))
            Assert.Equal(3, shell2.SubGroupList("Nozzle").Count)

            IO.File.WriteAllText(sFile, "not xml")
            ' Both a malformed file and a missing file make LoadXML return False rather than
            ' throw.
            Assert.False(loaded.LoadXML(sFile))
            Assert.False(loaded.LoadXML(sFile & ".missing"))
        Finally
            IO.File.Delete(sFile)
        End Try
    End Sub

    <Fact>
    Public Sub ResetAndDeleteDataGroup()
        Dim ds As New DataSet
        Dim hx = NewExchanger(ds, "HX1")
        Dim shell As HXShell = hx.HXShell
        shell.wallThicknessValue(eUser) = 0.02
        shell.SetSubGroupCount("Nozzle", 3)
        ' Reset clears the user value to Nothing and brings the nozzles back to 2, the count a new
        ' exchanger starts with.
        hx.Reset()
        Dim item As Object = shell.wallThickness
        Assert.Null(item.Value(eUser))
        Assert.Equal(2, shell.SubGroupList("Nozzle").Count)

        ' After deletion, the path lookup fails and the set is empty.
        ds.DeleteDataGroup("\HX1")
        Assert.Null(ds.FindObject("\HX1"))
        Assert.Equal(0, ds.DataGroups.Count)
    End Sub

    <Fact>
    Public Sub PackagesAreKeptUnderTheRequestedName()
        Dim ds As New DataSet
        NewExchanger(ds, "HX1")
        ds.CreateDataGroup("Exchanger", "P1", "Plant")
        ds.CreateDataGroup("Exchanger", "P2", "Plant")
        Assert.True(ds.Templates.Exists("Plant"))
        ' Two groups go into "Plant" and one into "Exchanger", giving two packages. A package is
        ' shared by name and kept under the requested name, even though the group type is
        ' "Exchanger".
        Assert.Equal(2, ds.Templates.Count)

        Dim handler As _ITemplatePackageHandler = New TemplatePackageHandler
        handler.MakeTemplatePackage("Exchanger")
        ' MakeTemplatePackage is called a second time for the same name, and the result still
        ' carries that name.
        Assert.Equal("Exchanger", handler.MakeTemplatePackage("Exchanger").TemplatePackageName)
    End Sub

    <Fact>
    Public Sub EnumerationValuesKeepTheirEntry()
        Dim list As New IEnumerationList
        list.Add("Unset")
        list.Add("Zero", "z", 0)
        ' "Unset" is added first, yet list(0) must return the entry given the value 0.
        Assert.Equal("Zero", list(0).Text)

        Dim sFile = IO.Path.GetTempFileName()
        Try
            Dim ds As New DataSet
            Dim shell As HXShell = NewExchanger(ds, "HX1").HXShell
            ' Adds an entry with value 11 to the template's shellType list, so that 11 can be set,
            ' saved and read back.
            shell.Template.Item("shellType").EnumerationList.Add("Large kettle", "shltL", 11)
            shell.shellTypeValue(eUser) = 11
            ds.SaveXML(sFile)
            Assert.True(ds.LoadXML(sFile))
            Assert.Equal(11, CInt(CType(ds.FindObject("\HX1"), Exchanger).HXShell.shellTypeValue(eUser)))
        Finally
            IO.File.Delete(sFile)
        End Try
    End Sub

End Class
