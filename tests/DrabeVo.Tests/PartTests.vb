''' <summary>
''' Checks the typed part wrappers: values kept per data source and how they are combined, template
''' group references counted from one, count limits on repeated sub-groups, and wrappers pointed at
''' an existing source group. Values go through the typed *Value properties with a data source
''' argument. The form without an argument reads the combined value the assertions describe.
''' NewExchanger always creates "HX1" in the given set.
''' </summary>
Public Class PartTests

    Private Const eDefault As _IDataItem.eDataSource = _IDataItem.eDataSource.dsDefault
    Private Const eUser As _IDataItem.eDataSource = _IDataItem.eDataSource.dsUser
    Private Const eEngine As _IDataItem.eDataSource = _IDataItem.eDataSource.dsEngine
    Private Const eGUI As _IDataItem.eDataSource = _IDataItem.eDataSource.dsGUI
    Private Const eUserThenEngine As _IDataItem.eDataSource = _IDataItem.eDataSource.dsUserThenEngine

    Private Shared Function NewExchanger(ByVal ds As DataSet) As Exchanger
        Return ds.CreateDataGroup("Exchanger", "HX1", "Exchanger")
    End Function

    <Fact>
    Public Sub TypedValuesAreKeptPerSource()
        Dim hx = NewExchanger(New DataSet)
        Dim shell As HXShell = hx.HXShell
        Dim bundle As TubeBundle = hx.TubeBundle

        shell.wallThicknessValue(eUser) = 0.012
        shell.wallThicknessValue(eEngine) = 0.01
        Assert.Equal(0.012, shell.wallThicknessValue(eUser), 6)
        Assert.Equal(0.01, shell.wallThicknessValue(eEngine), 6)
        ' With both user and engine set, the plain getter and dsUserThenEngine both return the
        ' user value, 0.012.
        Assert.Equal(0.012, shell.wallThicknessValue, 6)
        Assert.Equal(0.012, shell.wallThicknessValue(eUserThenEngine), 6)

        shell.shellTypeValue(eEngine) = shellType.shltJ
        ' With only an engine value set, the plain getter falls back to it.
        Assert.Equal(shellType.shltJ, shell.shellTypeValue)
        Assert.Equal(shellType.shltJ, shell.shellTypeValue(eUserThenEngine))
        ' Setting without a source writes the user value, as the read with eUser confirms.
        shell.shellTypeValue = shellType.shltX
        Assert.Equal(shellType.shltX, shell.shellTypeValue)
        Assert.Equal(shellType.shltX, shell.shellTypeValue(eUser))

        shell.kettleLargeShellDiameterValue(eDefault) = 1.5
        Assert.Equal(1.5, shell.kettleLargeShellDiameterValue, 6)
        shell.kettleLargeShellDiameterValue(eGUI) = 2.5
        ' The plain getter sees default and GUI values, and the GUI value 2.5 is returned over the
        ' default 1.5.
        Assert.Equal(2.5, shell.kettleLargeShellDiameterValue, 6)
        ' dsUserThenEngine ignores default and GUI values, so it gives 0 when neither user nor
        ' engine is set.
        Assert.Equal(0, shell.kettleLargeShellDiameterValue(eUserThenEngine))

        bundle.tubeODValue = 0.019
        bundle.tubeLayoutAngleValue(eEngine) = tubeLayoutAngle.tla45
        ' tubeODValue set without a source is stored as the user value.
        Assert.Equal(0.019, bundle.tubeODValue(eUser), 6)
        Assert.Equal(tubeLayoutAngle.tla45, bundle.tubeLayoutAngleValue)

        Dim use As NozzleUse = shell.Nozzle(1).NozzleUse
        use.useTypeValue(eUser) = NozzleUseType.Outlet
        Assert.Equal(NozzleUseType.Outlet, use.useTypeValue)
        ' The second nozzle's use type was never set, so it reads as 0.
        Assert.Equal(0, CInt(CType(shell.Nozzle(2).NozzleUse, NozzleUse).useTypeValue))

        bundle.CreateSubGroup("TieRod")
        ' A newly created tie rod is reached by a 1-based index, and its CentrePosition is typed.
        bundle.TieRod(1).CentrePosition.yValue(eEngine) = 0.25
        Assert.Equal(0.25, bundle.TieRod(1).CentrePosition.yValue, 6)
    End Sub

    <Fact>
    Public Sub TemplateGroupRefsCountFromOne()
        Dim templ = NewExchanger(New DataSet).Template
        Assert.Equal("Shell", templ(1).GroupName)
        Assert.Equal("RearHead", templ(templ.GroupRefCount).GroupName)
        Assert.Equal("TubeBundle", templ("TubeBundle").GroupName)
        ' Group references run from 1 to GroupRefCount and can also be looked up by name. Index 0
        ' and GroupRefCount + 1 both throw ArgumentException.
        Assert.Throws(Of ArgumentException)(Function() templ(0))
        Assert.Throws(Of ArgumentException)(Function() templ(templ.GroupRefCount + 1))
    End Sub

    <Fact>
    Public Sub RepeatedPartsStayWithinTheirLimits()
        Dim ds As New DataSet
        Dim hx = NewExchanger(ds)
        Dim shell As HXShell = hx.HXShell
        Dim bundle As TubeBundle = hx.TubeBundle

        ' Nozzle: 2..3
        Assert.True(shell.CanCreateSubGroup("Nozzle"))
        Dim third = shell.CreateSubGroup("Nozzle")
        Assert.Equal("\HX1\Shell\1\Nozzle[]\3", CType(third, _IDataObject).ID)
        Assert.IsType(Of Nozzle)(shell.Nozzle(3))
        ' At three nozzles the upper limit holds: CanCreateSubGroup is False and CreateSubGroup
        ' throws with the message "Group limits exceeded".
        Assert.False(shell.CanCreateSubGroup("Nozzle"))
        Assert.Equal("Group limits exceeded", Assert.Throws(Of Exception)(Function() shell.CreateSubGroup("Nozzle")).Message)

        Assert.True(shell.CanDeleteSubGroup("Nozzle"))
        shell.DeleteSubGroup("\HX1\Shell\1\Nozzle[]\3")
        ' Back at two nozzles, the lower limit blocks any further deletion.
        Assert.False(shell.CanDeleteSubGroup("Nozzle"))
        Assert.Throws(Of Exception)(Sub() shell.DeleteSubGroup("\HX1\Shell\1\Nozzle[]\2"))

        shell.SetSubGroupCount("Nozzle", 9)
        ' A requested count of 9 is clamped to 3.
        Assert.Equal(3, shell.SubGroupList("Nozzle").Count)
        ' The new nozzle gets number 4, not 3, so the number of the deleted nozzle is not reused.
        Assert.Equal("\HX1\Shell\1\Nozzle[]\4", CType(shell.Nozzle(3), _IDataObject).ID)
        shell.SetSubGroupCount("Nozzle", 0)
        ' A requested count of 0 is clamped up to the minimum of 2.
        Assert.Equal(2, shell.SubGroupList("Nozzle").Count)

        ' TieRod: 0..20, typed through the bundle's set
        bundle.SetSubGroupCount("TieRod", 25)
        ' A requested count of 25 is clamped to the limit of 20.
        Assert.Equal(20, bundle.SubGroupList("TieRod").Count)
        Assert.IsType(Of TieRod)(bundle.TieRod(20))
        Assert.False(bundle.CanCreateSubGroup("TieRod"))
        bundle.CreateSubGroup("BaffDrainNotch")
        Assert.IsType(Of BaffDrainNotch)(bundle.BaffDrainNotch(1))
        ' After one BaffDrainNotch is created, no more are allowed.
        Assert.False(bundle.CanCreateSubGroup("BaffDrainNotch"))

        ' Sealing rod lines hold the CentrePosition set, one per end.
        bundle.CreateSubGroup("SealingRodLine")
        Dim rodLine As SealingRodLine = bundle.SealingRodLine(1)
        ' A new sealing rod line already holds two centre positions.
        Assert.Equal(2, CType(rodLine.CentrePosition, _IDataGroups).Count)
        rodLine.CentrePosition(2).yValue(eUser) = 0.5
        Assert.Equal(0.5, rodLine.CentrePosition(2).yValue, 6)
        Dim rod As RodLine = ds.CreateDataGroup("RodLine", "R1", "Exchanger")
        ' A RodLine created as a top-level group also exposes a typed CentrePosition set.
        Assert.IsType(Of CentrePosition)(rod.CentrePosition(1))

        ' A longitudinal baffle takes a new ID from its caller and is found under it.
        Dim baffle = bundle.CreateSubGroup("LongitudinalBaffle")
        ' Assigning the ID re-keys the baffle, so FindObject finds it under the new path.
        CType(baffle, _IDataObject).ID = "\HX1\TubeBundle\1\LongitudinalBaffle[]\7"
        Assert.Same(baffle, ds.FindObject("\HX1\TubeBundle\1\LongitudinalBaffle[]\7"))
    End Sub

    <Fact>
    Public Sub WrapperOverABuiltGroupReachesItsItems()
        Dim ds As New DataSet
        Dim first As Region = ds.CreateDataGroup("Region", "R1", "Exchanger")
        Dim second As Region = ds.CreateDataGroup("Region", "R2", "Exchanger")
        first.xMinValue(eUser) = 0.1
        Dim region As New Region
        ' A Region made with New reaches data only after SourceGroup is set.
        region.SourceGroup = first.SourceGroup
        Assert.Equal(0.1, region.xMinValue, 6)
        ' Switching SourceGroup sends reads and writes to the second group, while the first group
        ' keeps 0.1.
        region.SourceGroup = second.SourceGroup
        region.xMinValue(eEngine) = 0.3
        Assert.Equal(0.3, second.xMinValue, 6)
        Assert.Equal(0.1, first.xMinValue, 6)

        Dim strip As SealingStrip = ds.CreateDataGroup("SealingStrip", "S1", "Exchanger")
        strip.CentrePosition.yValue(eUser) = 0.4
        Dim strip2 As New SealingStrip
        strip2.SourceGroup = strip.SourceGroup
        ' The CentrePosition sub-group also follows the newly assigned source group.
        Assert.Equal(0.4, strip2.CentrePosition.yValue, 6)

        ' A centre position read from an XML element
        Dim doc As New Xml.XmlDocument
        doc.LoadXml("<CentrePosition><x value=""1.5""/></CentrePosition>")
        Dim pos As New CentrePosition
        ' The wrapper needs a SourceGroup from a created group before LoadXML can read the x
        ' element's value attribute into xValue.
        pos.SourceGroup = CType(ds.CreateDataGroup("CentrePosition", "C1", "Exchanger"), CentrePosition).SourceGroup
        pos.LoadXML(doc.DocumentElement)
        Assert.Equal(1.5, pos.xValue, 6)
    End Sub

End Class
