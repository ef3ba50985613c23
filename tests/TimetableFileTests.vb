''' <summary>Showing, exporting, saving and loading a timetable, and the file picker.</summary>
Public Class TimetableFileTests
    ''' <summary>
    ''' Runs once per test instance, so each test gets its own data folder, and the expected paths
    ''' below are built from it.
    ''' </summary>
    Private ReadOnly folder As String = Fresh()

    ''' <summary>Two connections as a query leaves them: one with a change, one by bus.</summary>
    Private Shared Sub FillTimetable()
        ' The array runs from 0 to 16 by 0 to 32. Cell (0,0) holds the number of connections,
        ' column 0 of row x holds the overview of connection x, and columns 1 onward hold its
        ' trips.
        StructureVars.FahrPlan = New StructureVars.FahrPlanDaten(16, 32) {}
        With StructureVars.ErstellterFahrplan
            .StartOrt = "Wuppertal"
            .StartHalteStelle = "Hbf"
            .EndOrt = "Düsseldorf"
            .EndHalteStelle = "Hbf"
            ' "arr" makes the page read "Ankunft 09:30 am 15.12.2026".
            .AbfahrtOrAnkunft = "arr"
            .UhrZeit.Stunden = "09"
            .UhrZeit.Minuten = "30"
            .Datum.Tag = "15"
            .Datum.Monat = "12"
            .Datum.Jahr = "2026"
        End With
        ' Two connections give two top-level nodes in the display tree.
        StructureVars.FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten = 2
        Overview(1, "07:45", "08:25", "0:40", "1", 2)
        Trip(1, 1, "07:45", "Wuppertal Hbf - Gleis 1", "S 8", "08:05", "Wuppertal Vohwinkel - Gleis 2")
        Trip(1, 2, "08:10", "Wuppertal Vohwinkel", "Bus 683", "08:25", "Düsseldorf Hbf")
        Overview(2, "08:31", "09:07", "0:36", "0", 1)
        Trip(2, 1, "08:31", "Wuppertal Hbf - Gleis 3", "RE 4", "09:07", "Düsseldorf Hbf - Gleis 14")
    End Sub

    ''' <summary>
    ''' Fills column 0 of row x: the fixed date, the times, the duration, the number of changes, and
    ''' the trip count that says how many trip columns follow.
    ''' </summary>
    Private Shared Sub Overview(ByVal x As Integer, ByVal start As String, ByVal finish As String, ByVal duration As String, ByVal changes As String, ByVal trips As Byte)
        With StructureVars.FahrPlan(x, 0).FahrPlanOverView
            .Datum = "15.12.26"
            .StartZeit = start
            .EndZeit = finish
            .FahrtDauer = duration
            .Umstiege = changes
        End With
        StructureVars.FahrPlan(x, 0).FahrplanMain.AnzahlTrips = trips
    End Sub

    ''' <summary>
    ''' Fills trip column y of connection row x.
    ''' </summary>
    Private Shared Sub Trip(ByVal x As Integer, ByVal y As Integer, ByVal start As String, ByVal from As String, ByVal vehicle As String, ByVal finish As String, ByVal destination As String)
        With StructureVars.FahrPlan(x, y).FahrplanMain
            .StartZeit = start
            .StartPunkt = from
            .FahrZeugTyp = vehicle
            .EndZeit = finish
            .EndPunkt = destination
        End With
    End Sub

    ''' <summary>
    ''' Covers the header, both overview rows and trip columns of both connections, so it serves
    ''' every save and load test.
    ''' </summary>
    Private Shared Sub AssertTimetableLoaded()
        Assert.Equal("Düsseldorf", StructureVars.ErstellterFahrplan.EndOrt)
        Assert.Equal("2026", StructureVars.ErstellterFahrplan.Datum.Jahr)
        Assert.Equal(2, CInt(StructureVars.FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten))
        Assert.Equal("0:36", StructureVars.FahrPlan(2, 0).FahrPlanOverView.FahrtDauer)
        Assert.Equal(2, CInt(StructureVars.FahrPlan(1, 0).FahrplanMain.AnzahlTrips))
        Assert.Equal("Bus 683", StructureVars.FahrPlan(1, 2).FahrplanMain.FahrZeugTyp)
        Assert.Equal("Wuppertal Vohwinkel", StructureVars.FahrPlan(1, 2).FahrplanMain.StartPunkt)
        Assert.Equal("Düsseldorf Hbf - Gleis 14", StructureVars.FahrPlan(2, 1).FahrplanMain.EndPunkt)
    End Sub

    Private Shared Function ItemsOf(ByVal list As ListBox) As String()
        Return list.Items.Cast(Of String)().ToArray()
    End Function

    Private Shared Sub Pick(ByVal entry As String)
        ' Setting SelectedIndex raises the list's selection change: a folder entry or [..] changes
        ' the folder, and a file fills txtFileName.
        Form.lstFileList.SelectedIndex = Form.lstFileList.Items.IndexOf(entry)
    End Sub

    <Fact>
    Public Sub ShowWritesThePageAndTheTree()
        FillTimetable()
        ' With an empty target, the page goes to Temp\Fahrplan.htm and the tree is filled too.
        CompileTemplate("")

        Dim page As String = LoadFile(folder & "\Temp\Fahrplan.htm")
        ' Umlauts are written as HTML entities, and the space in "S 8" becomes &ensp;.
        Assert.Contains("<h2>Wuppertal Hbf - D&uuml;sseldorf Hbf</h2>", page)
        Assert.Contains("Ankunft 09:30 am 15.12.2026", page)
        Assert.Contains("<td>15.12.26</td><td>07:45</td><td>08:25</td><td>0:40</td><td>1</td>", page)
        Assert.Contains("<td>15.12.26</td><td>08:31</td><td>09:07</td><td>0:36</td><td>0</td>", page)
        ' The icon is chosen per vehicle: "S 8" and "RE 4" get train.gif, "Bus 683" gets bus.gif,
        ' each with a path under TemplatePath.
        Dim icons As String = "<img src=""" & StructureVars.Config.TemplatePath & "\"
        Assert.Contains("<td>1</td><td>07:45</td><td>Wuppertal Hbf - Gleis 1</td><td>" & icons & "train.gif""> S&ensp;8</td>", page)
        Assert.Contains("<td>" & icons & "bus.gif""> Bus 683</td><td>08:25</td><td>D&uuml;sseldorf Hbf</td>", page)
        Assert.Contains(icons & "train.gif""> RE 4", page)

        Dim tree As TreeNodeCollection = Form.tvwFahrplanAnzeigen.Nodes
        Assert.Equal(2, tree.Count)
        ' Node text is "Verbindung n - duration(changes)".
        Assert.Equal("Verbindung 2 - 0:36(0)", tree(1).Text)
        ' Connection 1 has one overview node plus one node for each of its 2 trips, giving 3.
        Assert.Equal(3, tree(0).Nodes.Count)
        Assert.Equal("Uhrzeit: 07:45-08:25(0:40)", tree(0).Nodes(0).Nodes(1).Text)
        Assert.Equal("Einstieg: 08:10 Wuppertal Vohwinkel", tree(0).Nodes(2).Nodes(1).Text)
    End Sub

    <Fact>
    Public Sub ExportHtmlToThePickedPath()
        FillTimetable()
        ClickOn(Form.btnHTMLExportPath)
        Assert.Equal(StructureVars.MenuTree.SelectFile, StructureVars.CurrentMenu)
        ' The picker opens in the Save folder with a trailing backslash.
        Assert.Equal(folder & "\Save\", Form.txtCurrentPath.Text)
        Form.txtFileName.Text = "fahrt.htm"
        ' Confirming returns to the timetable view and stores the chosen folder and name, which
        ' are used below.
        CheckButtonClick()

        Assert.Equal(StructureVars.MenuTree.FahrPlanAnzeigen, StructureVars.CurrentMenu)
        Assert.Equal(folder & "\Save\fahrt.htm", Form.txtHTMLExportFileName.Text)
        ' The export button's step, short of its message box.
        CompileTemplate(StructureVars.FavoriteFilePath.HTMLPath & StructureVars.FavoriteFilePath.HTMLFileName)
        Assert.Contains("<td>15.12.26</td><td>08:31</td>", File.ReadAllText(Path.Combine(folder, "Save", "fahrt.htm")))
    End Sub

    <Fact>
    Public Sub SavedTimetableReadsBackTheSame()
        FillTimetable()
        ClickOn(Form.btnSavePath)
        ' The save picker preselects the *.fps filter.
        Assert.Equal("*.fps", Form.cmbFileType.Text)
        Form.txtFileName.Text = "fahrt.fps"
        CheckButtonClick()
        Assert.Equal(folder & "\Save\fahrt.fps", Form.txtSaveFileName.Text)
        ' The save button's step, short of its message box.
        SaveRawFahrplan(StructureVars.FavoriteFilePath.RawPath & StructureVars.FavoriteFilePath.RawFileName)
        Assert.True(File.Exists(Path.Combine(folder, "Save", "fahrt.fps")))

        ' Both are cleared so the load has to restore everything itself.
        StructureVars.FahrPlan = New StructureVars.FahrPlanDaten(16, 32) {}
        StructureVars.ErstellterFahrplan = Nothing
        LoadRawFahrplan(folder & "\Save\fahrt.fps")
        AssertTimetableLoaded()
    End Sub

    <Fact>
    Public Sub CompactFileReadsBackTheSame()
        FillTimetable()
        ' A second file format, read back by its own loader; the start and end points of trip 1
        ' are checked as well.
        SaveRawFahrplan2(folder & "\Save\fahrt2.fps")
        StructureVars.FahrPlan = New StructureVars.FahrPlanDaten(16, 32) {}
        StructureVars.ErstellterFahrplan = Nothing
        LoadRawFahrplan2(folder & "\Save\fahrt2.fps")

        AssertTimetableLoaded()
        Assert.Equal("Wuppertal Vohwinkel - Gleis 2", StructureVars.FahrPlan(1, 1).FahrplanMain.EndPunkt)
        Assert.Equal("Wuppertal Hbf - Gleis 1", StructureVars.FahrPlan(1, 1).FahrplanMain.StartPunkt)
    End Sub

    <Fact>
    Public Sub LoadTheLastTimetable()
        FillTimetable()
        ' btnLastFahrPlan reads this file from Temp, then shows the timetable and writes the page
        ' again.
        SaveRawFahrplan(folder & "\Temp\lastfahrplan.fps")
        StructureVars.FahrPlan = New StructureVars.FahrPlanDaten(16, 32) {}
        ClickOn(Form.picMenu2)
        ClickOn(Form.btnLastFahrPlan)

        AssertTimetableLoaded()
        Assert.Equal(StructureVars.MenuTree.FahrPlanAnzeigen, StructureVars.CurrentMenu)
        Assert.Equal(2, Form.tvwFahrplanAnzeigen.Nodes.Count)
        Assert.Contains("Bus 683", LoadFile(folder & "\Temp\Fahrplan.htm"))
    End Sub

    <Fact>
    Public Sub LoadATimetableFromAFilePickedInTheList()
        FillTimetable()
        ' A subfolder holding one .fps file and one .txt file tests the filter.
        Directory.CreateDirectory(Path.Combine(folder, "Save", "Archiv"))
        SaveRawFahrplan(folder & "\Save\Archiv\fahrt.fps")
        File.WriteAllText(Path.Combine(folder, "Save", "Archiv", "notiz.txt"), "")
        StructureVars.FahrPlan = New StructureVars.FahrPlanDaten(16, 32) {}
        ClickOn(Form.picMenu2)
        ClickOn(Form.btnFahrPlanFileLoad)
        ' The list opens with [\] and [..], then folders in brackets; Save holds nothing but
        ' Archiv.
        Assert.Equal(New String() {"[\]", "[..]", "[Archiv]"}, ItemsOf(Form.lstFileList))

        Pick("[Archiv]")
        Assert.Equal(folder & "\Save\Archiv\", Form.txtCurrentPath.Text)
        Assert.Equal(New String() {"[\]", "[..]", "fahrt.fps"}, ItemsOf(Form.lstFileList))
        ' The second file type also lists notiz.txt.
        Form.cmbFileType.SelectedIndex = 1
        Assert.Contains("notiz.txt", ItemsOf(Form.lstFileList))
        Pick("[..]")
        Assert.Equal(folder & "\Save\", Form.txtCurrentPath.Text)
        Pick("[..]")
        ' Two steps up from Archiv reach the data folder root, which lists its Templates folder.
        Assert.Equal(folder & "\", Form.txtCurrentPath.Text)
        Assert.Contains("[Templates]", ItemsOf(Form.lstFileList))
        ' Up from the folder the path began with.
        Pick("[..]")
        ' Above the folder the path began with, the path ends in "/" instead of "\".
        Assert.Equal(Path.GetDirectoryName(folder) & "/", Form.txtCurrentPath.Text)

        Form.cmbFileType.SelectedIndex = 0
        ' Jumps straight back to Archiv with the .fps filter instead of climbing down again.
        SetUpDirList(folder & "\Save\Archiv\", "*.fps")
        Pick("fahrt.fps")
        Assert.Equal("fahrt.fps", Form.txtFileName.Text)
        ' Confirming in load mode loads the file and fills the route, the trackbars, txtZeit and
        ' chkAnkunft from "arr", and makes txtFileName editable again.
        CheckButtonClick()

        AssertTimetableLoaded()
        Assert.Equal(StructureVars.MenuTree.FahrPlanAnzeigen, StructureVars.CurrentMenu)
        Assert.Equal("Wuppertal", Form.cmbStartOrt.Text)
        Assert.Equal(9, Form.trbStunden.Value)
        Assert.Equal("09:30", Form.txtZeit.Text)
        Assert.True(Form.chkAnkunft.Checked)
        Assert.False(Form.txtFileName.ReadOnly)
    End Sub
End Class
