''' <summary>
''' Builds an exchanger model, saves it as XML, loads it into a fresh DataSet and prints what it
''' reads back. Usage: dotnet run --project examples/DrabeVo.Example [file.xml]
''' </summary>
Module Program

    Sub Main(ByVal args() As String)
        Dim sFile As String = If(args.Length > 0, args(0), "exchanger.xml")
        ' eUser and eEngine pick which source slot of an item a read or write uses, and each value
        ' below is read back under the same source it was written with, as tube OD is written and
        ' read with eEngine.
        Dim eUser = _IDataItem.eDataSource.dsUser
        Dim eEngine = _IDataItem.eDataSource.dsEngine

        Dim ds As New DataSet
        Dim hx As Exchanger = ds.CreateDataGroup("Exchanger", "HX1", "Exchanger")
        Dim shell As HXShell = hx.HXShell
        shell.wallThicknessValue(eUser) = 0.012
        shell.shellTypeValue(eUser) = shellType.shltF
        CType(hx.TubeBundle, TubeBundle).tubeODValue(eEngine) = 0.019
        CType(hx.FrontHead, FrontHead).FrontHeadTypeValue(eUser) = FrontHeadType.hedtB
        ' Asks for three Nozzle sub groups under the shell; the count printed from the loaded copy
        ' shows whether that count survived the save and load.
        shell.SetSubGroupCount("Nozzle", 3)
        ds.SaveXML(sFile)
        Console.WriteLine("Saved " & sFile)

        Dim loaded As New DataSet
        ' LoadXML reports failure through its Boolean result, and the program stops here rather
        ' than reading from a DataSet that holds nothing.
        If Not loaded.LoadXML(sFile) Then
            Console.WriteLine("Could not load " & sFile)
            Return
        End If
        ' Paths start with a backslash and name one object ID per segment, so "\HX1" is the
        ' top-level exchanger created above.
        Dim hx2 As Exchanger = loaded.FindObject("\HX1")
        Dim shell2 As HXShell = hx2.HXShell
        Console.WriteLine("Shell wall thickness (user): " & shell2.wallThicknessValue(eUser))
        Console.WriteLine("Shell type (user):           " & shell2.shellTypeValue(eUser).ToString())
        Console.WriteLine("Tube OD (engine):            " & CType(hx2.TubeBundle, TubeBundle).tubeODValue(eEngine))
        Console.WriteLine("Front head type (user):      " & CType(hx2.FrontHead, FrontHead).FrontHeadTypeValue(eUser).ToString())
        Console.WriteLine("Nozzle count:                " & shell2.SubGroupList("Nozzle").Count)
        Dim found As _IDataObject = loaded.FindObject("\HX1\Shell\1\wallThickness")
        ' FindObject gives Nothing when the path matches no object, which is printed as "(not
        ' found)" instead of reading ID from Nothing.
        Console.WriteLine("FindObject \HX1\Shell\1\wallThickness: " & If(found Is Nothing, "(not found)", found.ID))
    End Sub

End Module
