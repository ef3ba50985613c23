''' <summary>
''' Drives the timetable form through its route helpers, its time and date controls and its menus,
''' by raising clicks and setting control values directly, then checks the form's text and the
''' shared StructureVars state. The constructor calls Fresh. xUnit builds a new instance for each
''' test, so every test starts on the main menu with its own copy of the data folder.
''' </summary>
Public Class RouteAndMenuTests
    Public Sub New()
        Fresh()
    End Sub

    <Fact>
    Public Sub RouteHelpersFillPlacesTimeAndDate()
        ClickOn(Form.picMenu1)
        Form.cmbStartOrt.Text = "Hagen"
        Form.cmbStartHalteStelle.Text = "Oberbarmen"
        Form.cmbEndOrt.Text = "Essen"
        Form.cmbEndHalteStelle.Text = "Rathaus"
        ' btnBackRide swaps start and end, each place with its stop, as the assertion shows.
        ClickOn(Form.btnBackRide)
        Assert.Equal(New String() {"Essen", "Rathaus", "Hagen", "Oberbarmen"}, New String() {Form.cmbStartOrt.Text, Form.cmbStartHalteStelle.Text, Form.cmbEndOrt.Text, Form.cmbEndHalteStelle.Text})
        ' btnDefaultFahrPlan restores the route that start-up also shows: Wuppertal Hbf to
        ' Düsseldorf Hbf.
        ClickOn(Form.btnDefaultFahrPlan)
        Assert.Equal(New String() {"Wuppertal", "Hbf", "Düsseldorf", "Hbf"}, New String() {Form.cmbStartOrt.Text, Form.cmbStartHalteStelle.Text, Form.cmbEndOrt.Text, Form.cmbEndHalteStelle.Text})

        ' Moves on to the next step of plan creation, the one with the time controls; MenusAndBack
        ' checks this as "2 von 3".
        CheckButtonClick()
        Form.trbStunden.Value = 7
        Form.trbMinuten.Value = 5
        ' Both trackbars feed txtZeit as zero-padded hours and minutes, so 7 and 5 give "07:05".
        Assert.Equal("07:05", Form.txtZeit.Text)
        ' The time is taken before the click, so the set time is checked as minutes of the day
        ' lying between before and after; 14:03, for example, is 843.
        Dim before As Date = Date.Now
        ClickOn(Form.btnSetTime)
        Dim shown As Integer = Form.trbStunden.Value * 60 + Form.trbMinuten.Value
        Assert.InRange(shown, before.Hour * 60 + before.Minute, Date.Now.Hour * 60 + Date.Now.Minute)
        ' The text must match FormatTimeString applied to the trackbar values.
        Assert.Equal(FormatTimeString(CByte(Form.trbStunden.Value), CByte(Form.trbMinuten.Value)), Form.txtZeit.Text)

        ' SetDate raises the date change, which stores day and month as strings.
        Form.mcaDatum.SetDate(New Date(2026, 12, 24))
        Assert.Equal("24", StructureVars.TempDate.Tag)
        Assert.Equal("12", StructureVars.TempDate.Monat)

        ' The query takes the date; with nothing listening it ends in the debug view.
        StructureVars.Config.ProxyPort = CStr(ClosedPort())
        StructureVars.Config.NeedProxy = "Ja"
        StructureVars.Config.ProxyURL = "127.0.0.1"
        CheckButtonClick()
        ' The second check builds ErstellterFahrplan from the picked date and the default start
        ' place.
        Assert.Equal("24", StructureVars.ErstellterFahrplan.Datum.Tag)
        Assert.Equal("2026", StructureVars.ErstellterFahrplan.Datum.Jahr)
        Assert.Equal("Wuppertal", StructureVars.ErstellterFahrplan.StartOrt)
    End Sub

    <Fact>
    Public Sub MenusAndBack()
        ClickOn(Form.picMenu1)
        Assert.Equal("Plan erstellen", Form.mnuName.Text)
        Assert.Equal("1 von 3", Form.mnuNumber.Text)
        CheckButtonClick()
        Assert.Equal("2 von 3", Form.mnuNumber.Text)
        ' A step of the trip goes back one step, a main screen to the main menu.
        ClickOn(Form.picBack)
        ' Back from step 2 lands on the first step, FahrPlanErstellenOrt.
        Assert.Equal(StructureVars.MenuTree.FahrPlanErstellenOrt, StructureVars.CurrentMenu)
        ClickOn(Form.picBack)
        Assert.Equal("Hauptmenü", Form.mnuName.Text)
        ' Back on the main menu leaves it on the main menu.
        ClickOn(Form.picBack)
        Assert.Equal(StructureVars.MenuTree.MainMenu, StructureVars.CurrentMenu)

        ClickOn(Form.picMenu4)
        Assert.Equal("Debug", Form.mnuName.Text)
        ' The menu icons switch screens from anywhere, here straight from Debug to Hilfe.
        ClickOn(Form.picMenu5)
        Assert.Equal("Hilfe", Form.mnuName.Text)
        ClickOn(Form.picBack)
        Assert.Equal(StructureVars.MenuTree.MainMenu, StructureVars.CurrentMenu)

        ' The picker opened for loading goes back to Favoriten.
        ClickOn(Form.picMenu2)
        Assert.Equal("Favoriten", Form.mnuName.Text)
        ClickOn(Form.btnFahrPlanFileLoad)
        Assert.Equal("", Form.mnuName.Text)
        ' The picker returns to the screen that opened it.
        ClickOn(Form.picBack)
        Assert.Equal(StructureVars.MenuTree.Favoriten, StructureVars.CurrentMenu)
        ClickOn(Form.picBack)
        Assert.Equal(StructureVars.MenuTree.MainMenu, StructureVars.CurrentMenu)
    End Sub
End Class
