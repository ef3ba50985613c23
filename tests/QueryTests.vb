Imports TimetableServer

''' <summary>
''' Queries through the program's own proxy setting to the stand-in timetable server, started on a
''' free loopback port for each test.
''' </summary>
Public Class QueryTests
    Implements IDisposable

    ''' <summary>
    ''' Folder whose Temp and Config subfolders the file assertions read after a query.
    ''' </summary>
    Private ReadOnly folder As String
    Private ReadOnly server As StandInServer
    ''' <summary>
    ''' Collects one line per request from the server: CONNECT target, method and path, proxy user
    ''' and form body. The server writes and flushes that line before it sends the page, so the line
    ''' is already here once the query has its answer.
    ''' </summary>
    Private ReadOnly serverLog As New StringWriter()

    Public Sub New()
        folder = Fresh()
        ' Port 0 lets the system pick a free loopback port. Start stores the chosen port in Port,
        ' so UseProxy must come after Start; before it, Port is still 0.
        server = New StandInServer(0, Path.Combine(ExeFolder, "timetable.txt"), serverLog)
        server.Start()
        UseProxy(server.Port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the listener makes the blocked AcceptTcpClient in the server's accept thread
        ' throw, and that thread's loop catches the exception and ends.
        server.Stop()
    End Sub

    ''' <summary>
    ''' When user and password are both empty, the proxy client sends no Proxy-Authorization header,
    ''' and the server logs the credentials as none.
    ''' </summary>
    Private Shared Sub UseProxy(ByVal port As Integer, Optional ByVal user As String = "", Optional ByVal password As String = "")
        StructureVars.Config.NeedProxy = "Ja"
        StructureVars.Config.ProxyURL = "127.0.0.1"
        StructureVars.Config.ProxyPort = CStr(port)
        StructureVars.Config.ProxyUser = user
        StructureVars.Config.ProxyPass = password
    End Sub

    ''' <summary>Fills the two steps of the trip as a user does, then presses check on step 2.</summary>
    Private Shared Sub Query(ByVal provider As String, ByVal startOrt As String, ByVal startHalt As String, ByVal endOrt As String, ByVal endHalt As String, ByVal time As String, Optional ByVal departure As Boolean = True)
        StructureVars.Config.Provider = provider
        ' Reset so that the count checked afterwards can only come from this query; after a failed
        ' query the count must still be 0.
        StructureVars.FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten = 0
        ClickOn(Form.picMenu1)
        Form.cmbStartOrt.Text = startOrt
        Form.cmbStartHalteStelle.Text = startHalt
        Form.cmbEndOrt.Text = endOrt
        Form.cmbEndHalteStelle.Text = endHalt
        ' The first click leaves the stop entry, and the assertion confirms that the time step was
        ' reached before date and time are set.
        CheckButtonClick()
        Assert.Equal(StructureVars.MenuTree.FahrPlanErstellenZeit, StructureVars.CurrentMenu)
        ' The server writes this day back into its page: with a two-digit year for Bahn and a
        ' four-digit year for VRR. That is why the date assertions differ by provider.
        Form.mcaDatum.SetDate(New Date(2026, 12, 15))
        Form.txtZeit.Text = time
        If departure Then Form.chkAbfahrt.Checked = True Else Form.chkAnkunft.Checked = True
        CheckButtonClick()
    End Sub

    ''' <summary>
    ''' As these tests use it, row 0 column 0 holds the connection count. In row n, column 0 holds
    ''' the overview of connection n, and columns 1 onward hold its legs.
    ''' </summary>
    Private Shared Function Leg(ByVal connection As Integer, ByVal number As Integer) As StructureVars.FahrPlanMain
        Return StructureVars.FahrPlan(connection, number).FahrplanMain
    End Function

    <Fact>
    Public Sub DeutscheBahnConnectionWithAChange()
        Query("Deutsche Bahn", "Wuppertal", "Hbf", "Solingen", "Rathaus", "08:00")

        Assert.Equal(StructureVars.MenuTree.FahrPlanAnzeigen, StructureVars.CurrentMenu)
        ' The server returns at most three connections, so a count of three means the search
        ' filled the whole list.
        Assert.Equal(3, CInt(StructureVars.FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten))
        With StructureVars.FahrPlan(1, 0).FahrPlanOverView
            Assert.Equal("15.12.26", .Datum)
            Assert.Equal("08:25", .StartZeit)
            Assert.Equal("08:59", .EndZeit)
            ' The Bahn page writes the duration as unpadded hours, a colon and two-digit minutes,
            ' so 34 minutes gives 0:34. The VRR page pads both parts, which gives 00:36 below.
            Assert.Equal("0:34", .FahrtDauer)
            Assert.Equal("1", .Umstiege)
        End With
        Assert.Equal(2, CInt(StructureVars.FahrPlan(1, 0).FahrplanMain.AnzahlTrips))
        Assert.Equal("Wuppertal Hbf - Gleis 1", Leg(1, 1).StartPunkt)
        Assert.Equal("S 8", Leg(1, 1).FahrZeugTyp)
        Assert.Equal("Wuppertal Vohwinkel - Gleis 2", Leg(1, 1).EndPunkt)
        ' A bus stop has no platform: the name stands alone.
        Assert.Equal("Wuppertal Vohwinkel", Leg(1, 2).StartPunkt)
        Assert.Equal("08:35", Leg(1, 2).StartZeit)
        Assert.Equal("Bus 683", Leg(1, 2).FahrZeugTyp)
        Assert.Equal("08:59", Leg(1, 2).EndZeit)
        Assert.Equal("Solingen Rathaus", Leg(1, 2).EndPunkt)

        ' There is one tree node per connection, and the first node's text joins the duration with
        ' the change count in brackets.
        Assert.Equal(3, Form.tvwFahrplanAnzeigen.Nodes.Count)
        Assert.Equal("Verbindung 1 - 0:34(1)", Form.tvwFahrplanAnzeigen.Nodes(0).Text)
        Assert.Contains("Solingen Rathaus", LoadFile(folder & "\Temp\Fahrplan.htm"))
        Assert.StartsWith("BelbeNo's Fahrplanauskunft", LoadFile(folder & "\Temp\lastfahrplan.fps"))
        Assert.Equal(New String() {"Wuppertal", "Hbf", "Solingen", "Rathaus"}, Lines(folder & "\Config\lastFahrplan.txt"))
        ' Shows that the request went as a CONNECT through the proxy to port 80 of the Bahn host,
        ' not as a direct POST to the server.
        Assert.Contains("CONNECT reiseauskunft.bahn.de:80 | POST /bin/query.exe/dn?", serverLog.ToString())
        Assert.Contains("proxy credentials: none", serverLog.ToString())
    End Sub

    <Fact>
    Public Sub VrrConnection()
        Query("VRR.de", "Hagen", "Hbf", "Düsseldorf", "Hbf", "08:00")

        Assert.Contains("CONNECT www.vrr.de:80 | POST /de/fahrplanauskunft/index.html", serverLog.ToString())
        ' "ü" is two bytes: the announced length still covers the whole form, up to its last field.
        Assert.EndsWith("&lineRestriction=400", serverLog.ToString().TrimEnd())
        Assert.Equal(StructureVars.MenuTree.FahrPlanAnzeigen, StructureVars.CurrentMenu)
        Assert.Equal(3, CInt(StructureVars.FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten))
        With StructureVars.FahrPlan(1, 0).FahrPlanOverView
            Assert.Equal("15.12.2026", .Datum)
            Assert.Equal("08:12", .StartZeit)
            Assert.Equal("08:48", .EndZeit)
            Assert.Equal("00:36", .FahrtDauer)
            Assert.Equal("0", .Umstiege)
        End With
        Assert.Equal(1, CInt(StructureVars.FahrPlan(1, 0).FahrplanMain.AnzahlTrips))
        Assert.Equal("08:12", Leg(1, 1).StartZeit)
        Assert.Equal("Hagen Hbf", Leg(1, 1).StartPunkt)
        ' The server writes the line name, a line break and then Richtung with the run's last
        ' stop. The program joins these as name, a dash, then Richtung and the stop.
        Assert.Equal("R-Bahn RE4 - Richtung Düsseldorf Hbf", Leg(1, 1).FahrZeugTyp)
        Assert.Equal("08:48", Leg(1, 1).EndZeit)
        Assert.Equal("Düsseldorf Hbf", Leg(1, 1).EndPunkt)
        ' The second connection leaves later than the first, because the server keeps a connection
        ' only when it departs later than every one kept before it.
        Assert.Equal("08:23", StructureVars.FahrPlan(2, 0).FahrPlanOverView.StartZeit)
        Assert.Equal(3, Form.tvwFahrplanAnzeigen.Nodes.Count)
    End Sub

    <Fact>
    Public Sub ArrivalTimeFindsConnectionsArrivingBefore()
        Query("Deutsche Bahn", "Wuppertal", "Hbf", "Essen", "Hbf", "10:00", departure:=False)

        Assert.Equal("arr", StructureVars.ErstellterFahrplan.AbfahrtOrAnkunft)
        Assert.Equal(3, CInt(StructureVars.FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten))
        ' For an arrival query the server keeps the last three connections of its list, which is
        ' sorted by arrival. So the connections here arrive in order, up to the requested time.
        Assert.Equal("07:15", StructureVars.FahrPlan(1, 0).FahrPlanOverView.EndZeit)
        Assert.Equal("09:15", StructureVars.FahrPlan(3, 0).FahrPlanOverView.EndZeit)
        Assert.Contains("Ankunft 10:00", LoadFile(folder & "\Temp\Fahrplan.htm"))
    End Sub

    <Fact>
    Public Sub UnknownStopShowsTheDebugView()
        ' The server finds no station under the unknown name, so each provider's page reports the
        ' stop instead of giving connections, and the program shows that page in the debug view.
        Query("Deutsche Bahn", "Nirgendwo", "Hbf", "Essen", "Hbf", "08:00")
        Assert.Equal(StructureVars.MenuTree.Debug, StructureVars.CurrentMenu)
        Assert.StartsWith("Eine Eingabe ist fehlerhaft", Form.txtDebug.Text)
        Assert.Contains("mehrere mögliche Haltestellen gefunden", Form.txtDebug.Text)

        Query("VRR.de", "Essen", "Hbf", "Nirgendwo", "Hbf", "08:00")
        Assert.Equal(StructureVars.MenuTree.Debug, StructureVars.CurrentMenu)
        Assert.StartsWith("Eine Eingabe ist fehlerhaft", Form.txtDebug.Text)
        Assert.Contains("Bitte auswählen", Form.txtDebug.Text)

        ' A known stop with no connection that day is an error page of another kind.
        Query("Deutsche Bahn", "Wuppertal", "Hbf", "Essen", "Hbf", "23:30")
        Assert.StartsWith("Es ist ein Fehler aufgetreten!", Form.txtDebug.Text)
    End Sub

    <Fact>
    Public Sub NothingListeningIsASocketError()
        UseProxy(ClosedPort())

        ' Connecting to the proxy fails before any request is sent, so the count that Query reset
        ' stays 0.
        Query("Deutsche Bahn", "Wuppertal", "Hbf", "Essen", "Hbf", "08:00")
        Assert.Equal(StructureVars.MenuTree.Debug, StructureVars.CurrentMenu)
        Assert.Equal("No Internet Connection! (Socket Error)", Form.txtDebug.Text)
        Assert.Equal(0, CInt(StructureVars.FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten))
    End Sub

    <Fact>
    Public Sub CheckInTheDebugViewQueriesAgain()
        UseProxy(ClosedPort())
        Query("Deutsche Bahn", "Wuppertal", "Vohwinkel", "Essen", "Hbf", "08:00")
        Assert.Equal(StructureVars.MenuTree.Debug, StructureVars.CurrentMenu)
        UseProxy(server.Port)
        ' Pressing check again in the debug view repeats the query with the stop entries still
        ' filled in, this time through the working proxy.
        CheckButtonClick()

        Assert.Equal(3, CInt(StructureVars.FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten))
        Assert.Equal("Wuppertal Vohwinkel - Gleis 2", Leg(1, 1).StartPunkt)
        Assert.Equal("RE 49", Leg(1, 2).FahrZeugTyp)
    End Sub

    <Fact>
    Public Sub ProxyWithUserAndPassword()
        UseProxy(server.Port, "anna", "geheim")
        Query("Deutsche Bahn", "Hagen", "Hbf", "Wuppertal", "Oberbarmen", "08:00")
        ' The server logs only the user name, the part before the colon, and never the password.
        Assert.Contains("proxy credentials: anna", serverLog.ToString())
        Assert.Equal("Wuppertal Oberbarmen - Gleis 2", Leg(1, 1).EndPunkt)
    End Sub
End Class
