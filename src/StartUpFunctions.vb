' Prepares the program's shared startup state by filling module-level variables (imported through
' StructureVars) and the controls of the default frmFahrplan instance. It copies today's date,
' moves images from the form's image lists into variables and then onto picture boxes, and sets
' server host, port and path per service. It also sets the save-folder paths, restores the
' timetable inputs from Config, and fills the place and stop combo boxes from two text files. The
' largest part defines HTML start/end marker strings per service with their stored lengths, plus
' the "[<Name>]" tokens used in templates. Some calls depend on others: PicsToVars must come
' before PicsToControls, and Config must be filled before SetFahrPlanWindow reads it.
Imports Fahrplanauskunft.StructureVars
Imports Fahrplanauskunft.OtherFunctions

Module StartUpFunctions
    ''' <summary>
    ''' Splits today's date into the day, month and year fields of TempDate, each taken from
    ''' DateTime.Today.
    ''' </summary>
    Public Sub MonthControlFix()
        TempDate.Tag = DateTime.Today.Day
        TempDate.Monat = DateTime.Today.Month
        TempDate.Jahr = DateTime.Today.Year
    End Sub

    ''' <summary>
    ''' Pulls the images out of the two ImageLists by fixed position into shared variables, so the
    ''' position of each picture in the designer's image list decides its meaning.
    ''' ImageList.Images.Item throws ArgumentOutOfRangeException for an index past the end, so
    ''' imgButtonList needs at least 3 images and imgMenu at least 7.
    ''' </summary>
    Public Sub PicsToVars()
        With frmFahrplan.imgButtonList.Images
            imgThumbButtonCheck = .Item(0)
            imgThumbButtonBack = .Item(1)
            imgThumbButtonDown = .Item(2)
        End With
        ' Menu images are expected in this order: create timetable, favourites, settings, help,
        ' exit, up, down at indexes 0 to 6.
        With frmFahrplan.imgMenu.Images
            imgMenuButtonFahrplanErstellen = .Item(0)
            imgMenuButtonFavoriten = .Item(1)
            imgMenuButtonEinstellungen = .Item(2)
            imgMenuButtonHelp = .Item(3)
            imgMenuButtonExit = .Item(4)
            imgMenuButtonUp = .Item(5)
            imgMenuButtonDown = .Item(6)
        End With
    End Sub

    ''' <summary>
    ''' Copies the shared image variables onto the picture boxes; it reads only what PicsToVars
    ''' stored, so calling it first leaves the boxes without those images.
    ''' </summary>
    Public Sub PicsToControls()
        With frmFahrplan
            .picCheck.Image = imgThumbButtonCheck
            .picBack.Image = imgThumbButtonBack
            .picMenu1.Image = imgMenuButtonFahrplanErstellen
            .picMenu2.Image = imgMenuButtonFavoriten
            .picMenu3.Image = imgMenuButtonEinstellungen
            ' The fourth menu slot shows the up image and help moves to slot five, so slot numbers
            ' do not match the order of the image list.
            .picMenu4.Image = imgMenuButtonUp
            .picMenu5.Image = imgMenuButtonHelp
            .picMenu6.Image = imgMenuButtonExit
        End With
    End Sub

    ''' <summary>
    ''' Sets host name, port and request path for the two services in the shared Analysis structure;
    ''' the request is evidently built from these three parts, so the path starts with a slash and
    ''' the host carries no scheme.
    ''' </summary>
    Public Sub SetServerVars()
        With Analysis
            .OriginalVRR.ServerConfig.ServerAdress = "www.vrr.de"
            ' Ports are kept as text, not numbers, so any code joining them to the host works with
            ' strings.
            .OriginalVRR.ServerConfig.Port = "80"
            .OriginalVRR.ServerConfig.WebSite = "/de/fahrplanauskunft/index.html"
            .DeutscheBahn.ServerConfig.ServerAdress = "reiseauskunft.bahn.de"
            .DeutscheBahn.ServerConfig.Port = "80"
            .DeutscheBahn.ServerConfig.WebSite = "/bin/query.exe/dn?ld=212.147&seqnr=1&ident=[<SessionID>]&rt=1&rememberSortType=minDeparture&jumpToDetails=yes&HWAI=CONNECTION$C0-0!id=C0-0!HwaiConId=C0-0!HwaiDetailStatus=details!;CONNECTION$C0-1!id=C0-1!HwaiConId=C0-1!HwaiDetailStatus=details!;CONNECTION$C0-2!id=C0-2!HwaiConId=C0-2!HwaiDetailStatus=details!;CONNECTION$C0-0!id=C0-0!HwaiConId=C0-0!HwaiDetailStatus=details!;CONNECTION$C0-1!id=C0-1!HwaiConId=C0-1!HwaiDetailStatus=details!;CONNECTION$C0-2!id=C0-2!HwaiConId=C0-2!HwaiDetailStatus=details!;"
            .DeutscheBahn.ServerConfig.WebSite = "/bin/query.exe/dn?ld=212.147&rt=1&rememberSortType=minDeparture&jumpToDetails=yes&HWAI=CONNECTION$C0-0!id=C0-0!HwaiConId=C0-0!HwaiDetailStatus=details!;CONNECTION$C0-1!id=C0-1!HwaiConId=C0-1!HwaiDetailStatus=details!;CONNECTION$C0-2!id=C0-2!HwaiConId=C0-2!HwaiDetailStatus=details!;CONNECTION$C0-0!id=C0-0!HwaiConId=C0-0!HwaiDetailStatus=details!;CONNECTION$C0-1!id=C0-1!HwaiConId=C0-1!HwaiDetailStatus=details!;CONNECTION$C0-2!id=C0-2!HwaiConId=C0-2!HwaiDetailStatus=details!;"
        End With
    End Sub

    Public Sub SetOtherVars()
        ' Both favourite paths point to the same Save folder under AppPath and end with a
        ' backslash, so a file name can be appended directly without adding a separator.
        FavoriteFilePath.HTMLPath = AppPath & "\Save\"
        FavoriteFilePath.RawPath = AppPath & "\Save\"
    End Sub

    ''' <summary>
    ''' Puts the saved inputs from Config back into the timetable form and sets the time controls to
    ''' the current clock time; it reads Config as it stands at call time, so the loading code has
    ''' to run first.
    ''' </summary>
    Public Sub SetFahrPlanWindow()
        With frmFahrplan
            ' Only the exact text "Abfahrt" checks the departure box; any other value, including
            ' an empty one, checks the arrival box instead.
            If Config.FahrPlanErstellen.AbfahrtOrAnkunft = "Abfahrt" Then .chkAbfahrt.Checked = True Else .chkAnkunft.Checked = True
            .cmbStartOrt.Text = Config.FahrPlanErstellen.LastStartOrt
            .cmbStartHalteStelle.Text = Config.FahrPlanErstellen.LastStartHalteStelle
            .cmbEndOrt.Text = Config.FahrPlanErstellen.LastEndOrt
            .cmbEndHalteStelle.Text = Config.FahrPlanErstellen.LastEndHalteStelle

            ' TrackBar.Value throws ArgumentOutOfRangeException outside Minimum..Maximum, so the
            ' hour bar must allow 0 to 23 and the minute bar 0 to 59.
            .trbStunden.Value = DateTime.Now.Hour
            .trbMinuten.Value = DateTime.Now.Minute

            ' The time text is built from the trackbar values rather than a fresh clock reading,
            ' so text box and trackbars show the same time; at 9:05 FormatTimeString receives 9
            ' and 5.
            .txtZeit.Text = FormatTimeString(.trbStunden.Value, .trbMinuten.Value)
        End With
    End Sub

    ''' <summary>
    ''' Loads the stored configuration first and then the last timetable, in that fixed order.
    ''' </summary>
    Public Sub LoadConfigs()
        LoadConfig()
        LoadLastFahrPlan()
    End Sub

    ''' <summary>
    ''' Reads the place list and the stop list from the Config folder and adds each entry to both
    ''' the start and the end combo box, so start and end offer the same choices.
    ''' </summary>
    Public Sub LoadQuickSelectData()
        Dim FileText(2) As String

        ' FileText(1) and FileText(2) receive the file text returned by LoadFile, which is then
        ' split into lines.
        FileText(1) = LoadFile(AppPath & "\Config\orte.txt")
        ' The limit of 20 makes Split return at most 20 elements; if the file has more than 19
        ' line breaks, the 20th element holds the whole rest of the text, breaks included.
        QuickList.Staedte = Split(FileText(1), vbCrLf, 20)
        ' Split of an empty text returns one empty element, so the count is at least 1 and the
        ' loops below never run from 0 to -1.
        QuickList.StaedteAnzahl = QuickList.Staedte.Length

        FileText(2) = LoadFile(AppPath & "\Config\haltestellen.txt")
        QuickList.HalteStellen = Split(FileText(2), vbCrLf, 20)
        QuickList.HalteStellenAnzahl = QuickList.HalteStellen.Length

        With frmFahrplan
            ' A Byte counter is enough because Split caps both arrays at 20 elements, giving at
            ' most index 19.
            Dim Counter As Byte

            For Counter = 0 To QuickList.StaedteAnzahl - 1
                ' The first empty line ends the loop, so entries after a blank line are never
                ' added; a file ending in a line break yields an empty last element that stops the
                ' loop there.
                If QuickList.Staedte(Counter) = "" Then
                    Exit For
                Else
                    ' Items.Add appends without checking for duplicates, so running this method a
                    ' second time lists every entry twice.
                    .cmbStartOrt.Items.Add(QuickList.Staedte(Counter))
                    .cmbEndOrt.Items.Add(QuickList.Staedte(Counter))
                End If
            Next

            For Counter = 0 To QuickList.HalteStellenAnzahl - 1
                If QuickList.HalteStellen(Counter) = "" Then
                    Exit For
                Else
                    .cmbStartHalteStelle.Items.Add(QuickList.HalteStellen(Counter))
                    .cmbEndHalteStelle.Items.Add(QuickList.HalteStellen(Counter))
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Sets, per service, pairs of Starter and Ender texts that mark where a piece of the result
    ''' HTML begins and ends, first for the trip overview table and then for the single trips. After
    ''' each service's texts it stores their character counts in the matching Len structure, so a
    ''' search can skip past a found marker by its length.
    ''' </summary>
    Public Sub SetAnalysingVars()
        With Analysis
            '<<------------------------------->>    Original Overview Trip
            '
            .OriginalVRR.AnalyseHTML.AnalyseTripOverview.GesamtTrennung.Starter = "<a href=" & Chr(34) & "#fahrt1" & Chr(34) & ">1.Fahrt</a>"
            ' The whole overview section starts at the link to the first trip and ends at the
            ' closing table tag; Chr(34) puts the double quotes of the HTML attribute into the
            ' text.
            .OriginalVRR.AnalyseHTML.AnalyseTripOverview.GesamtTrennung.Ender = "</table>"

            ' The token |<->| takes the place where the whole-section marker has the digit 1, once
            ' in the link target and once in the link text, so this marker describes one group per
            ' trip number.
            .OriginalVRR.AnalyseHTML.AnalyseTripOverview.GruppenTrennung.Starter = "<a href=" & Chr(34) & "#fahrt|<->|" & Chr(34) & ">|<->|.Fahrt</a>"
            ' The group end spans a line break: Len gives 5 for the closing row tag, 2 for vbCrLf
            ' and 4 for the opening row tag, 11 in all.
            .OriginalVRR.AnalyseHTML.AnalyseTripOverview.GruppenTrennung.Ender = "</tr>" & vbCrLf & "<tr>"


            .OriginalVRR.AnalyseHTML.AnalyseTripOverview.Datum.Starter = "headers=" & Chr(34) & "datelabel" & Chr(34) & ">"
            .OriginalVRR.AnalyseHTML.AnalyseTripOverview.Datum.Ender = "</td>"

            ' Start and end times differ only in the headers value ab or an; the start cell also
            ' carries a right-align style that must match the HTML exactly.
            .OriginalVRR.AnalyseHTML.AnalyseTripOverview.StartZeit.Starter = "headers=" & Chr(34) & "ab" & Chr(34) & " style=" & Chr(34) & "text-align:right;" & Chr(34) & ">"
            .OriginalVRR.AnalyseHTML.AnalyseTripOverview.StartZeit.Ender = "</td>"

            .OriginalVRR.AnalyseHTML.AnalyseTripOverview.EndZeit.Starter = "headers=" & Chr(34) & "an" & Chr(34) & ">"
            .OriginalVRR.AnalyseHTML.AnalyseTripOverview.EndZeit.Ender = "</td>"

            .OriginalVRR.AnalyseHTML.AnalyseTripOverview.FahrtDauer.Starter = "headers=" & Chr(34) & "dauer" & Chr(34) & ">"
            .OriginalVRR.AnalyseHTML.AnalyseTripOverview.FahrtDauer.Ender = "</td>"

            .OriginalVRR.AnalyseHTML.AnalyseTripOverview.Umstiege.Starter = "headers=" & Chr(34) & "umst" & Chr(34) & " style=" & Chr(34) & "padding-left:8px;" & Chr(34) & ">"
            .OriginalVRR.AnalyseHTML.AnalyseTripOverview.Umstiege.Ender = "</td>"

            '<<----------------------------- >>    Original Trips
            '
            .OriginalVRR.AnalyseHTML.AnalyseTrip.GesamtTrennung.Starter = "1. Fahrt</h3>"
            ' In the trip details the section runs from the heading of trip 1 to the grey note
            ' text that follows the trips.
            .OriginalVRR.AnalyseHTML.AnalyseTrip.GesamtTrennung.Ender = "<span class=" & Chr(34) & "gray" & Chr(34) & ">Alle Angaben ohne"

            ' Len counts the token itself: 5 for |<->|, 7 for the dot, space and Fahrt, 5 for the
            ' closing heading tag, giving 17; a text with the token replaced by one digit is 4
            ' characters shorter.
            .OriginalVRR.AnalyseHTML.AnalyseTrip.GruppenTrennung.Starter = "|<->|. Fahrt</h3>"
            .OriginalVRR.AnalyseHTML.AnalyseTrip.GruppenTrennung.Ender = "</table>"

            ' Start and end time use the same headers value aban with the token and differ only in
            ' the text after the tag, ab or an, each followed by a space.
            .OriginalVRR.AnalyseHTML.AnalyseTrip.StartZeit.Starter = "headers=" & Chr(34) & "aban|<->|" & Chr(34) & ">ab "
            .OriginalVRR.AnalyseHTML.AnalyseTrip.StartZeit.Ender = "</td>"

            ' Start and end stop have identical markers, so they cannot be told apart by marker
            ' text alone, only by which occurrence is found.
            .OriginalVRR.AnalyseHTML.AnalyseTrip.StartPunkt.Starter = "headers=" & Chr(34) & "stop|<->|" & Chr(34) & ">"
            .OriginalVRR.AnalyseHTML.AnalyseTrip.StartPunkt.Ender = "</td>"

            .OriginalVRR.AnalyseHTML.AnalyseTrip.FahrZeugTyp.Starter = "headers=" & Chr(34) & "verkehrsmittel|<->|" & Chr(34) & " rowspan=" & Chr(34) & "2" & Chr(34) & ">"
            .OriginalVRR.AnalyseHTML.AnalyseTrip.FahrZeugTyp.Ender = "</td>"

            .OriginalVRR.AnalyseHTML.AnalyseTrip.EndZeit.Starter = "headers=" & Chr(34) & "aban|<->|" & Chr(34) & ">an "
            .OriginalVRR.AnalyseHTML.AnalyseTrip.EndZeit.Ender = "</td>"

            .OriginalVRR.AnalyseHTML.AnalyseTrip.EndPunkt.Starter = "headers=" & Chr(34) & "stop|<->|" & Chr(34) & ">"
            .OriginalVRR.AnalyseHTML.AnalyseTrip.EndPunkt.Ender = "</td>"


            ' Each length is taken from the string assigned above, so these lines must follow the
            ' assignments; if a marker text is changed elsewhere later, its stored length is no
            ' longer updated.
            .OriginalVRR.Len.AnalyseTripOverviewLen.GesamtTrennung.Starter = Len(.OriginalVRR.AnalyseHTML.AnalyseTripOverview.GesamtTrennung.Starter)
            .OriginalVRR.Len.AnalyseTripOverviewLen.GesamtTrennung.Ender = Len(.OriginalVRR.AnalyseHTML.AnalyseTripOverview.GesamtTrennung.Ender)
            .OriginalVRR.Len.AnalyseTripOverviewLen.GruppenTrennung.Starter = Len(.OriginalVRR.AnalyseHTML.AnalyseTripOverview.GruppenTrennung.Starter)
            .OriginalVRR.Len.AnalyseTripOverviewLen.GruppenTrennung.Ender = Len(.OriginalVRR.AnalyseHTML.AnalyseTripOverview.GruppenTrennung.Ender)

            .OriginalVRR.Len.AnalyseTripOverviewLen.Datum.Starter = Len(.OriginalVRR.AnalyseHTML.AnalyseTripOverview.Datum.Starter)
            .OriginalVRR.Len.AnalyseTripOverviewLen.Datum.Ender = Len(.OriginalVRR.AnalyseHTML.AnalyseTripOverview.Datum.Ender)
            .OriginalVRR.Len.AnalyseTripOverviewLen.StartZeit.Starter = Len(.OriginalVRR.AnalyseHTML.AnalyseTripOverview.StartZeit.Starter)
            .OriginalVRR.Len.AnalyseTripOverviewLen.StartZeit.Ender = Len(.OriginalVRR.AnalyseHTML.AnalyseTripOverview.StartZeit.Ender)
            .OriginalVRR.Len.AnalyseTripOverviewLen.EndZeit.Starter = Len(.OriginalVRR.AnalyseHTML.AnalyseTripOverview.EndZeit.Starter)
            .OriginalVRR.Len.AnalyseTripOverviewLen.EndZeit.Ender = Len(.OriginalVRR.AnalyseHTML.AnalyseTripOverview.EndZeit.Ender)
            .OriginalVRR.Len.AnalyseTripOverviewLen.FahrtDauer.Starter = Len(.OriginalVRR.AnalyseHTML.AnalyseTripOverview.FahrtDauer.Starter)
            .OriginalVRR.Len.AnalyseTripOverviewLen.FahrtDauer.Ender = Len(.OriginalVRR.AnalyseHTML.AnalyseTripOverview.FahrtDauer.Ender)
            .OriginalVRR.Len.AnalyseTripOverviewLen.Umstiege.Starter = Len(.OriginalVRR.AnalyseHTML.AnalyseTripOverview.Umstiege.Starter)
            .OriginalVRR.Len.AnalyseTripOverviewLen.Umstiege.Ender = Len(.OriginalVRR.AnalyseHTML.AnalyseTripOverview.Umstiege.Ender)

            .OriginalVRR.Len.AnalyseTripLen.GesamtTrennung.Starter = Len(.OriginalVRR.AnalyseHTML.AnalyseTrip.GesamtTrennung.Starter)
            .OriginalVRR.Len.AnalyseTripLen.GesamtTrennung.Ender = Len(.OriginalVRR.AnalyseHTML.AnalyseTrip.GesamtTrennung.Ender)
            .OriginalVRR.Len.AnalyseTripLen.GruppenTrennung.Starter = Len(.OriginalVRR.AnalyseHTML.AnalyseTrip.GruppenTrennung.Starter)
            .OriginalVRR.Len.AnalyseTripLen.GruppenTrennung.Ender = Len(.OriginalVRR.AnalyseHTML.AnalyseTrip.GruppenTrennung.Ender)
            .OriginalVRR.Len.AnalyseTripLen.StartZeit.Starter = Len(.OriginalVRR.AnalyseHTML.AnalyseTrip.StartZeit.Starter)
            .OriginalVRR.Len.AnalyseTripLen.StartZeit.Ender = Len(.OriginalVRR.AnalyseHTML.AnalyseTrip.StartZeit.Ender)
            .OriginalVRR.Len.AnalyseTripLen.StartPunkt.Starter = Len(.OriginalVRR.AnalyseHTML.AnalyseTrip.StartPunkt.Starter)
            .OriginalVRR.Len.AnalyseTripLen.StartPunkt.Ender = Len(.OriginalVRR.AnalyseHTML.AnalyseTrip.StartPunkt.Ender)
            .OriginalVRR.Len.AnalyseTripLen.FahrZeugTyp.Starter = Len(.OriginalVRR.AnalyseHTML.AnalyseTrip.FahrZeugTyp.Starter)
            .OriginalVRR.Len.AnalyseTripLen.FahrZeugTyp.Ender = Len(.OriginalVRR.AnalyseHTML.AnalyseTrip.FahrZeugTyp.Ender)
            .OriginalVRR.Len.AnalyseTripLen.EndZeit.Starter = Len(.OriginalVRR.AnalyseHTML.AnalyseTrip.EndZeit.Starter)
            .OriginalVRR.Len.AnalyseTripLen.EndZeit.Ender = Len(.OriginalVRR.AnalyseHTML.AnalyseTrip.EndZeit.Ender)
            .OriginalVRR.Len.AnalyseTripLen.EndPunkt.Starter = Len(.OriginalVRR.AnalyseHTML.AnalyseTrip.EndPunkt.Starter)
            .OriginalVRR.Len.AnalyseTripLen.EndPunkt.Ender = Len(.OriginalVRR.AnalyseHTML.AnalyseTrip.EndPunkt.Ender)

            '<<------------------------------->>    Deutsche Bahn Overview Trip
            '
            .DeutscheBahn.AnalyseHTML.AnalyseTripOverview.GesamtTrennung.Starter = ""
            ' Both whole-section markers of this service are empty, so the stored lengths for them
            ' become 0.
            .DeutscheBahn.AnalyseHTML.AnalyseTripOverview.GesamtTrennung.Ender = ""

            ' The class value begins with a space inside the quotes, and the marker matches only
            ' with that space present.
            .DeutscheBahn.AnalyseHTML.AnalyseTripOverview.GruppenTrennung.Starter = "<tr class=" & Chr(34) & " firstrow" & Chr(34) & ">"
            .DeutscheBahn.AnalyseHTML.AnalyseTripOverview.GruppenTrennung.Ender = "<tr id="

            .DeutscheBahn.AnalyseHTML.AnalyseTripOverview.Datum.Starter = "<td class=" & Chr(34) & "date" & Chr(34) & ">"
            .DeutscheBahn.AnalyseHTML.AnalyseTripOverview.Datum.Ender = "</td>"

            ' Start and end time share the same marker text, so again only the order of occurrence
            ' within a group separates them.
            .DeutscheBahn.AnalyseHTML.AnalyseTripOverview.StartZeit.Starter = "<td class=" & Chr(34) & "time" & Chr(34) & ">"
            .DeutscheBahn.AnalyseHTML.AnalyseTripOverview.StartZeit.Ender = "</td>"

            ' Duration and changes cells both carry rowspan 2 and the lastrow class, and their
            ' markers differ only in the first class word.
            .DeutscheBahn.AnalyseHTML.AnalyseTripOverview.FahrtDauer.Starter = "<td class=" & Chr(34) & "duration lastrow" & Chr(34) & " rowspan=" & Chr(34) & "2" & Chr(34) & ">"
            .DeutscheBahn.AnalyseHTML.AnalyseTripOverview.FahrtDauer.Ender = "</td>"

            .DeutscheBahn.AnalyseHTML.AnalyseTripOverview.Umstiege.Starter = "<td class=" & Chr(34) & "changes lastrow" & Chr(34) & " rowspan=" & Chr(34) & "2" & Chr(34) & ">"
            .DeutscheBahn.AnalyseHTML.AnalyseTripOverview.Umstiege.Ender = "</td>"

            .DeutscheBahn.AnalyseHTML.AnalyseTripOverview.EndZeit.Starter = "<td class=" & Chr(34) & "time" & Chr(34) & ">"
            .DeutscheBahn.AnalyseHTML.AnalyseTripOverview.EndZeit.Ender = "</td>"

            '<<----------------------------- >>    Deutsche Bahn Trips
            '
            .DeutscheBahn.AnalyseHTML.AnalyseTrip.GesamtTrennung.Starter = ""
            .DeutscheBahn.AnalyseHTML.AnalyseTrip.GesamtTrennung.Ender = ""

            ' A trip group starts at an element id made of trC0- plus the token and ends at the
            ' container with the class moreDetailContainer.
            .DeutscheBahn.AnalyseHTML.AnalyseTrip.GruppenTrennung.Starter = "id=" & Chr(34) & "trC0-|<->|" & Chr(34)
            .DeutscheBahn.AnalyseHTML.AnalyseTrip.GruppenTrennung.Ender = "class=" & Chr(34) & "moreDetailContainer" & Chr(34)

            .DeutscheBahn.AnalyseHTML.AnalyseTrip.StartPunkt.Starter = "<td style=" & Chr(34) & "width:190px; height: 16px; white-space: normal;" & Chr(34) & ">"
            .DeutscheBahn.AnalyseHTML.AnalyseTrip.StartPunkt.Ender = "</td>"

            ' Start date and start time differ only in the width inside the style, 70px against
            ' 45px, so the pixel values must match the HTML exactly.
            .DeutscheBahn.AnalyseHTML.AnalyseTrip.StartDatum.Starter = "<td class=" & Chr(34) & "nowrap" & Chr(34) & " style=" & Chr(34) & "width:70px;" & Chr(34) & ">"
            .DeutscheBahn.AnalyseHTML.AnalyseTrip.StartDatum.Ender = "</td>"

            .DeutscheBahn.AnalyseHTML.AnalyseTrip.StartZeit.Starter = "<td class=" & Chr(34) & "nowrap" & Chr(34) & " style=" & Chr(34) & "width:45px;" & Chr(34) & ">"
            .DeutscheBahn.AnalyseHTML.AnalyseTrip.StartZeit.Ender = "</td>"

            .DeutscheBahn.AnalyseHTML.AnalyseTrip.StartGleis.Starter = "<td class=" & Chr(34) & "nowrap platform" & Chr(34) & " style=" & Chr(34) & "width:50px;" & Chr(34) & ">"
            .DeutscheBahn.AnalyseHTML.AnalyseTrip.StartGleis.Ender = "</td>"

            .DeutscheBahn.AnalyseHTML.AnalyseTrip.FahrZeugTyp.Starter = "<td rowspan=" & Chr(34) & "2" & Chr(34) & " class=" & Chr(34) & "nowrap lastrow" & Chr(34) & " style=" & Chr(34) & "width:60px;" & Chr(34) & ">"
            .DeutscheBahn.AnalyseHTML.AnalyseTrip.FahrZeugTyp.Ender = "</td>"

            .DeutscheBahn.AnalyseHTML.AnalyseTrip.EndPunkt.Starter = "<td style=" & Chr(34) & "white-space: normal;" & Chr(34) & ">"
            .DeutscheBahn.AnalyseHTML.AnalyseTrip.EndPunkt.Ender = "</td>"

            ' The end date marker is the bare cell tag, 4 characters by Len; it also occurs at the
            ' start of other plain cells, so the search position decides which cell it finds.
            .DeutscheBahn.AnalyseHTML.AnalyseTrip.EndDatum.Starter = "<td>"
            .DeutscheBahn.AnalyseHTML.AnalyseTrip.EndDatum.Ender = "</td>"

            ' The end time marker has a space before the closing angle bracket, which a match
            ' requires as well.
            .DeutscheBahn.AnalyseHTML.AnalyseTrip.EndZeit.Starter = "<td class=" & Chr(34) & "nowrap" & Chr(34) & " >"
            .DeutscheBahn.AnalyseHTML.AnalyseTrip.EndZeit.Ender = "</td>"

            .DeutscheBahn.AnalyseHTML.AnalyseTrip.EndGleis.Starter = "<td class=" & Chr(34) & "nowrap platform" & Chr(34) & ">"
            .DeutscheBahn.AnalyseHTML.AnalyseTrip.EndGleis.Ender = "</td>"

            ' For TripPreCount only a Starter is set here, and no length is stored for it below.
            .DeutscheBahn.AnalyseHTML.AnalyseTrip.TripPreCount.Starter = "<tr class=" & Chr(34) & "last" & Chr(34) & ">"


            ' Same length table as for the first service; as there, these counts must come after
            ' the strings, and the empty whole-section markers give 0.
            .DeutscheBahn.Len.AnalyseTripOverviewLen.GesamtTrennung.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.GesamtTrennung.Starter)
            .DeutscheBahn.Len.AnalyseTripOverviewLen.GesamtTrennung.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.GesamtTrennung.Ender)
            .DeutscheBahn.Len.AnalyseTripOverviewLen.GruppenTrennung.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.GruppenTrennung.Starter)
            .DeutscheBahn.Len.AnalyseTripOverviewLen.GruppenTrennung.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.GruppenTrennung.Ender)

            .DeutscheBahn.Len.AnalyseTripOverviewLen.Datum.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.Datum.Starter)
            .DeutscheBahn.Len.AnalyseTripOverviewLen.Datum.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.Datum.Ender)
            .DeutscheBahn.Len.AnalyseTripOverviewLen.StartZeit.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.StartZeit.Starter)
            .DeutscheBahn.Len.AnalyseTripOverviewLen.StartZeit.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.StartZeit.Ender)
            .DeutscheBahn.Len.AnalyseTripOverviewLen.EndZeit.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.EndZeit.Starter)
            .DeutscheBahn.Len.AnalyseTripOverviewLen.EndZeit.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.EndZeit.Ender)
            .DeutscheBahn.Len.AnalyseTripOverviewLen.FahrtDauer.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.FahrtDauer.Starter)
            .DeutscheBahn.Len.AnalyseTripOverviewLen.FahrtDauer.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.FahrtDauer.Ender)
            .DeutscheBahn.Len.AnalyseTripOverviewLen.Umstiege.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.Umstiege.Starter)
            .DeutscheBahn.Len.AnalyseTripOverviewLen.Umstiege.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.Umstiege.Ender)

            .DeutscheBahn.Len.AnalyseTripLen.GesamtTrennung.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.GesamtTrennung.Starter)
            .DeutscheBahn.Len.AnalyseTripLen.GesamtTrennung.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.GesamtTrennung.Ender)
            .DeutscheBahn.Len.AnalyseTripLen.GruppenTrennung.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.GruppenTrennung.Starter)
            .DeutscheBahn.Len.AnalyseTripLen.GruppenTrennung.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.GruppenTrennung.Ender)
            ' Most Ender values are the closing cell tag, so their stored length is 5.
            .DeutscheBahn.Len.AnalyseTripLen.StartDatum.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartDatum.Starter)
            .DeutscheBahn.Len.AnalyseTripLen.StartDatum.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartDatum.Ender)
            .DeutscheBahn.Len.AnalyseTripLen.StartZeit.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartZeit.Starter)
            .DeutscheBahn.Len.AnalyseTripLen.StartZeit.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartZeit.Ender)
            .DeutscheBahn.Len.AnalyseTripLen.StartGleis.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartGleis.Starter)
            .DeutscheBahn.Len.AnalyseTripLen.StartGleis.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartGleis.Ender)
            .DeutscheBahn.Len.AnalyseTripLen.StartPunkt.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartPunkt.Starter)
            .DeutscheBahn.Len.AnalyseTripLen.StartPunkt.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartPunkt.Ender)
            .DeutscheBahn.Len.AnalyseTripLen.FahrZeugTyp.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.FahrZeugTyp.Starter)
            .DeutscheBahn.Len.AnalyseTripLen.FahrZeugTyp.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.FahrZeugTyp.Ender)
            .DeutscheBahn.Len.AnalyseTripLen.EndDatum.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndDatum.Starter)
            .DeutscheBahn.Len.AnalyseTripLen.EndDatum.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndDatum.Ender)
            .DeutscheBahn.Len.AnalyseTripLen.EndZeit.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndZeit.Starter)
            .DeutscheBahn.Len.AnalyseTripLen.EndZeit.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndZeit.Ender)
            .DeutscheBahn.Len.AnalyseTripLen.EndGleis.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndGleis.Starter)
            .DeutscheBahn.Len.AnalyseTripLen.EndGleis.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndGleis.Ender)
            .DeutscheBahn.Len.AnalyseTripLen.EndPunkt.Starter = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndPunkt.Starter)
            .DeutscheBahn.Len.AnalyseTripLen.EndPunkt.Ender = Len(.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndPunkt.Ender)
        End With
    End Sub

    ''' <summary>
    ''' Sets the tokens of the "[&lt;Name&gt;]" form that mark where values and sections sit in a
    ''' template: trip settings, overview group fields and single trip fields. A Starter and Ender
    ''' pair bounds each repeatable section.
    ''' </summary>
    Public Sub SetTemplateVars()
        With TemplateVars
            ' Start and destination each have a city token and a stop token.
            .TripConfig.StartCity = "[<StartCity>]"
            .TripConfig.StartPoint = "[<StartPoint>]"
            .TripConfig.FinishCity = "[<FinishCity>]"
            .TripConfig.FinishPoint = "[<FinishPoint>]"
            .TripConfig.AbfahrtOrAnkunft = "[<TripDepArr>]"
            .TripConfig.UhrZeit = "[<TripTime>]"
            .TripConfig.Datum = "[<TripDate>]"
            ' The overview section lies between StartTemplateOverview and EndTemplateOverview; the
            ' group fields between them are written per overview group.
            .Overview.StartEnd.Starter = "[<StartTemplateOverview>]"
            .Overview.GroupStartDate = "[<GroupStartDate>]"
            .Overview.GroupStartTime = "[<GroupStartTime>]"
            .Overview.GroupFinishTime = "[<GroupFinishTime>]"
            .Overview.GroupTripTime = "[<GroupTripTime>]"
            .Overview.GroupChanges = "[<GroupChanges>]"
            .Overview.GroupNumber = "[<GroupNumber>]"
            .Overview.StartEnd.Ender = "[<EndTemplateOverview>]"
            ' The trip section has its own start and end tokens and a TripNumber token for the
            ' number of each trip.
            .Trips.StartEnd.Starter = "[<StartTemplateTrips>]"
            .Trips.TripNumber = "[<TripNumber>]"
            ' SpecialTrips belongs to Trips, and its start and end pair is set between the Trips
            ' pair, with time, stop and bus tokens for the start and finish of each special entry.
            .Trips.SpecialTrips.StartEnd.Starter = "[<StartTemplateSpecial>]"
            .Trips.SpecialTrips.SpecialNumber = "[<SpecialNumber>]"
            .Trips.SpecialTrips.SpecialStartTime = "[<SpecialStartTime>]"
            .Trips.SpecialTrips.SpecialStartStop = "[<SpecialStartStop>]"
            .Trips.SpecialTrips.SpecialBus = "[<SpecialBus>]"
            .Trips.SpecialTrips.SpecialFinishTime = "[<SpecialFinishTime>]"
            .Trips.SpecialTrips.SpecialFinishStop = "[<SpecialFinishStop>]"
            .Trips.SpecialTrips.StartEnd.Ender = "[<EndTemplateSpecial>]"
            .Trips.StartEnd.Ender = "[<EndTemplateTrips>]"
        End With
    End Sub
End Module
