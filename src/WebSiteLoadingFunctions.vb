' Sends a timetable query to one of two configured providers over a raw TCP connection and turns
' the returned page into the shared FahrPlan table. CreateFahrplan copies the form inputs into
' StructureVars.ErstellterFahrplan and then calls UseSocket, which posts them and stores the reply
' in StructureVars.RawHTML and in a temp file. GetHTMLData then cuts each field out of that text,
' taking what lies between configured start and end markers. It writes the connection count into
' FahrPlan(0, 0), each connection's overview and leg count into column 0 of its row, and its legs
' into columns 1 and up. Pages it does not recognise go to the debug view instead, and
' CreateFahrplan checks for that view before it builds and saves anything.
Imports System.Net.Sockets

Module WebSiteLoadingFunctions

    ''' <summary>
    ''' Parses StructureVars.RawHTML into StructureVars.FahrPlan using the marker pairs of the
    ''' configured provider. It runs two passes: one collects the overview of each connection and
    ''' sets the connection count, and the other walks the detail block of each connection to read
    ''' its legs. Every field is taken with the same pattern: Pos is the match of the start marker
    ''' plus that marker's length, PosEnd is the next end marker after it, and Mid takes what lies
    ''' between. For example, a start marker of length 10 found at 40 gives Pos 50, and an end
    ''' marker at 55 then yields the 5 characters 50 to 54.
    ''' </summary>
    Public Sub GetHTMLData()
        ' Index 1 tracks the whole results section, index 2 the current group and index 3 the
        ' current field, and index 0 is not used. The counters are Bytes, so they hold at most
        ' 255.
        Dim Pos(3) As Integer, PosEnd(3) As Integer
        Dim GruppeCount1 As Byte = 1, GruppeCount2 As Byte = 1
        Dim RawHTMLlocal As String

        RawHTMLlocal = StructureVars.RawHTML

        ' Carriage returns and line feeds are removed so that markers which span a line break in
        ' the page still match as one string.
        RawHTMLlocal = Replace(RawHTMLlocal, Chr(13), "")
        RawHTMLlocal = Replace(RawHTMLlocal, Chr(10), "")

        If StructureVars.Config.Provider = "VRR.de" Then

            ' A page is taken as a valid result only if it contains this text, and the check runs
            ' on the unstripped RawHTML.
            If InStr(StructureVars.RawHTML, "1. Fahrt") Then

                ' The overview groups are searched for from the start of the overview section
                ' onward.
                Pos(1) = InStr(RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTripOverview.GesamtTrennung.Starter)
                PosEnd(1) = InStr(Pos(1), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTripOverview.GesamtTrennung.Ender)

                ' Each group has its own start marker, made by putting the group number in place
                ' of the "|<->|" placeholder. The loop reads groups 1, 2, 3 and so on, and it
                ' stops at the first number that no longer appears after Pos(1).
                While InStr(Pos(1), RawHTMLlocal, Replace(StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTripOverview.GruppenTrennung.Starter, "|<->|", GruppeCount1)) <> 0

                    ' Pos(2) points just past this group's numbered marker, so the field searches
                    ' below start inside the group.
                    Pos(2) = InStr(Pos(1), RawHTMLlocal, Replace(StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTripOverview.GruppenTrennung.Starter, "|<->|", GruppeCount1)) + Len(Replace(StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTripOverview.GruppenTrennung.Starter, "|<->|", GruppeCount1))
                    PosEnd(2) = InStr(Pos(2), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTripOverview.GruppenTrennung.Ender)

                    ' In this branch each overview field is searched for from the group start
                    ' Pos(2), so the order of the fields on the page does not matter. The marker
                    ' lengths come from the separate Len table, so they must match the marker
                    ' strings.
                    Pos(3) = InStr(Pos(2), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTripOverview.Datum.Starter) + StructureVars.Analysis.OriginalVRR.Len.AnalyseTripOverviewLen.Datum.Starter
                    PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTripOverview.Datum.Ender)
                    StructureVars.FahrPlan(GruppeCount1, 0).FahrPlanOverView.Datum = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))
                    Pos(3) = InStr(Pos(2), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTripOverview.StartZeit.Starter) + StructureVars.Analysis.OriginalVRR.Len.AnalyseTripOverviewLen.StartZeit.Starter
                    PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTripOverview.StartZeit.Ender)
                    StructureVars.FahrPlan(GruppeCount1, 0).FahrPlanOverView.StartZeit = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))
                    Pos(3) = InStr(Pos(2), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTripOverview.EndZeit.Starter) + StructureVars.Analysis.OriginalVRR.Len.AnalyseTripOverviewLen.EndZeit.Starter
                    PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTripOverview.EndZeit.Ender)
                    StructureVars.FahrPlan(GruppeCount1, 0).FahrPlanOverView.EndZeit = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))
                    Pos(3) = InStr(Pos(2), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTripOverview.FahrtDauer.Starter) + StructureVars.Analysis.OriginalVRR.Len.AnalyseTripOverviewLen.FahrtDauer.Starter
                    PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTripOverview.FahrtDauer.Ender)
                    StructureVars.FahrPlan(GruppeCount1, 0).FahrPlanOverView.FahrtDauer = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))
                    Pos(3) = InStr(Pos(2), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTripOverview.Umstiege.Starter) + StructureVars.Analysis.OriginalVRR.Len.AnalyseTripOverviewLen.Umstiege.Starter
                    PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTripOverview.Umstiege.Ender)
                    StructureVars.FahrPlan(GruppeCount1, 0).FahrPlanOverView.Umstiege = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))

                    ' The count is rewritten on every pass, so once the loop ends it equals the
                    ' number of the last group found, and it stays 0 when no group matched.
                    StructureVars.FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten = GruppeCount1
                    GruppeCount1 += 1

                End While

                ' The counter is reset so that the detail pass numbers its groups the same way as
                ' the overview pass.
                GruppeCount1 = 1

                Pos(1) = InStr(RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.GesamtTrennung.Starter)
                PosEnd(1) = InStr(Pos(1), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.GesamtTrennung.Ender)

                ' The detail pass visits exactly as many groups as the overview pass counted.
                Do Until GruppeCount1 > StructureVars.FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten

                    ' The detail group start is built from the group number in the same way as the
                    ' overview markers.
                    Pos(2) = InStr(Pos(1), RawHTMLlocal, Replace(StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.GruppenTrennung.Starter, "|<->|", GruppeCount1)) + Len(Replace(StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.GruppenTrennung.Starter, "|<->|", GruppeCount1))
                    PosEnd(2) = InStr(Pos(2), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.GruppenTrennung.Ender)

                    GruppeCount2 = 1

                    ' Legs are numbered in their own start-time marker, and a leg is read only
                    ' while that marker exists and lies before the end of the current group. A
                    ' marker for the next leg number that appears in a later group therefore ends
                    ' the loop.
                    While Not InStr(Pos(2), RawHTMLlocal, Replace(StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.StartZeit.Starter, "|<->|", GruppeCount2)) = 0 And InStr(Pos(2), RawHTMLlocal, Replace(StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.StartZeit.Starter, "|<->|", GruppeCount2)) < PosEnd(2)
                        Pos(3) = InStr(Pos(2), RawHTMLlocal, Replace(StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.StartZeit.Starter, "|<->|", GruppeCount2)) + Len(Replace(StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.StartZeit.Starter, "|<->|", GruppeCount2))
                        PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.StartZeit.Ender)
                        StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.StartZeit = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))
                        ' From here each search begins at the previous PosEnd(3), so the fields of
                        ' a leg must appear in this order: start time, start point, vehicle type,
                        ' end time, end point.
                        Pos(3) = InStr(PosEnd(3), RawHTMLlocal, Replace(StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.StartPunkt.Starter, "|<->|", GruppeCount2)) + Len(Replace(StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.StartPunkt.Starter, "|<->|", GruppeCount2))
                        PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.StartPunkt.Ender)
                        StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.StartPunkt = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))
                        Pos(3) = InStr(PosEnd(3), RawHTMLlocal, Replace(StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.FahrZeugTyp.Starter, "|<->|", GruppeCount2)) + Len(Replace(StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.FahrZeugTyp.Starter, "|<->|", GruppeCount2))
                        PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.FahrZeugTyp.Ender)
                        ' Line breaks inside the vehicle cell are joined into one line, so "X<br
                        ' />Y" becomes "X - Y".
                        StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.FahrZeugTyp = Replace(Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3)), "<br />", " - ")
                        Pos(3) = InStr(PosEnd(3), RawHTMLlocal, Replace(StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.EndZeit.Starter, "|<->|", GruppeCount2)) + Len(Replace(StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.EndZeit.Starter, "|<->|", GruppeCount2))
                        PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.EndZeit.Ender)
                        StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.EndZeit = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))
                        Pos(3) = InStr(PosEnd(3), RawHTMLlocal, Replace(StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.EndPunkt.Starter, "|<->|", GruppeCount2)) + Len(Replace(StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.EndPunkt.Starter, "|<->|", GruppeCount2))
                        PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.OriginalVRR.AnalyseHTML.AnalyseTrip.EndPunkt.Ender)
                        StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.EndPunkt = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))

                        ' The leg count is stored in column 0 of the connection's row, next to its
                        ' overview.
                        StructureVars.FahrPlan(GruppeCount1, 0).FahrplanMain.AnzahlTrips = GruppeCount2
                        GruppeCount2 += 1
                    End While
                    GruppeCount1 += 1
                Loop
            ElseIf InStr(StructureVars.RawHTML, "Bitte auswählen") Then
                ' This text marks a page that asks the user to choose between options. The raw
                ' page is shown as text, and the Try around the navigation keeps a failed load of
                ' the temp file that UseSocket saved from blocking the switch to the debug view.
                frmFahrplan.txtDebug.Text = "Eine Eingabe ist fehlerhaft: Unvollständige Angaben?" + vbNewLine + vbNewLine + StructureVars.RawHTML
                Try
                    frmFahrplan.webDebug.Navigate(New Uri(StructureVars.AppPath + "\Temp\recieved.htm"))
                Catch
                End Try
                ' CreateFahrplan checks for the debug menu right after this call and stops, so
                ' nothing is compiled from the empty table.
                ChangeMenu(StructureVars.MenuTree.Debug)

            Else
                ' Any other page from this provider is reported as a general error, together with
                ' its raw text and the saved copy.
                frmFahrplan.txtDebug.Text = "Es ist ein Fehler aufgetreten!" + vbNewLine + vbNewLine + StructureVars.RawHTML
                Try
                    frmFahrplan.webDebug.Navigate(New Uri(StructureVars.AppPath + "\Temp\recieved.htm"))
                Catch
                End Try
                ChangeMenu(StructureVars.MenuTree.Debug)
            End If

        ElseIf StructureVars.Config.Provider = "Deutsche Bahn" Then

            ' A page is accepted as a result only if it contains this text.
            If InStr(StructureVars.RawHTML, "Ihre Hinfahrtm") Then

                ' The cleaned text is written back to the shared RawHTML, while the searches below
                ' keep using RawHTMLlocal, the copy that has only had its line breaks removed.
                StructureVars.RawHTML = CleanUpHTML(StructureVars.RawHTML, False)

                ' Starting at 1 lets the first search cover the whole page.
                Pos(2) = 1
                PosEnd(2) = Len(StructureVars.RawHTML)

                ' In this branch the group marker carries no number. Each pass moves Pos(2) past
                ' the marker it found, so the next search finds the next group, and the loop ends
                ' when no further marker follows.
                While InStr(Pos(2), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.GruppenTrennung.Starter) <> 0

                    Pos(2) = InStr(Pos(2), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.GruppenTrennung.Starter) + Len(StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.GruppenTrennung.Starter)
                    PosEnd(2) = InStr(Pos(2), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.GruppenTrennung.Ender)

                    ' The overview fields are chained from one PosEnd(3) to the next, so they must
                    ' appear in this order: date, start time, duration, changes, end time. The
                    ' date search starts at Pos(2).
                    Pos(3) = InStr(Pos(2), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.Datum.Starter) + StructureVars.Analysis.DeutscheBahn.Len.AnalyseTripOverviewLen.Datum.Starter
                    PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.Datum.Ender)
                    StructureVars.FahrPlan(GruppeCount1, 0).FahrPlanOverView.Datum = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))
                    Pos(3) = InStr(PosEnd(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.StartZeit.Starter) + StructureVars.Analysis.DeutscheBahn.Len.AnalyseTripOverviewLen.StartZeit.Starter
                    PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.StartZeit.Ender)
                    StructureVars.FahrPlan(GruppeCount1, 0).FahrPlanOverView.StartZeit = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))
                    Pos(3) = InStr(PosEnd(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.FahrtDauer.Starter) + StructureVars.Analysis.DeutscheBahn.Len.AnalyseTripOverviewLen.FahrtDauer.Starter
                    PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.FahrtDauer.Ender)
                    StructureVars.FahrPlan(GruppeCount1, 0).FahrPlanOverView.FahrtDauer = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))
                    Pos(3) = InStr(PosEnd(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.Umstiege.Starter) + StructureVars.Analysis.DeutscheBahn.Len.AnalyseTripOverviewLen.Umstiege.Starter
                    PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.Umstiege.Ender)
                    StructureVars.FahrPlan(GruppeCount1, 0).FahrPlanOverView.Umstiege = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))
                    Pos(3) = InStr(PosEnd(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.EndZeit.Starter) + StructureVars.Analysis.DeutscheBahn.Len.AnalyseTripOverviewLen.EndZeit.Starter
                    PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTripOverview.EndZeit.Ender)
                    StructureVars.FahrPlan(GruppeCount1, 0).FahrPlanOverView.EndZeit = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))

                    ' As in the first branch, the count ends up as the number of the last group
                    ' read.
                    StructureVars.FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten = GruppeCount1
                    GruppeCount1 += 1

                End While

                GruppeCount1 = 1

                ' The detail groups are searched for from the start of the page.
                Pos(1) = 1
                PosEnd(1) = Len(StructureVars.RawHTML)

                ' TripPos(0) is the scan position used to count leg markers inside the current
                ' group.
                Dim TripPos(1) As Integer
                While GruppeCount1 <= StructureVars.FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten

                    ' Here the group number is put into the marker minus one, so the first
                    ' connection uses 0, the second 1, and so on.
                    Pos(2) = InStr(Pos(1), RawHTMLlocal, Replace(StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.GruppenTrennung.Starter, "|<->|", GruppeCount1 - 1)) + Len(Replace(StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.GruppenTrennung.Starter, "|<->|", GruppeCount1 - 1))
                    PosEnd(2) = InStr(Pos(2), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.GruppenTrennung.Ender)
                    ' Field searches for the first leg begin at the start of the group.
                    PosEnd(3) = Pos(2)
                    Dim TripCount As Byte = 0
                    TripPos(0) = Pos(2)
                    TripPos(1) = PosEnd(2)

                    ' InStr returns 0 when no marker is left, which sets TripPos(0) to the marker
                    ' length and ends the loop, as does passing the group end. For example, with
                    ' the group at 500 to 2000 and 10-character markers at 600, 900 and 2300,
                    ' TripPos goes 500, 610, 910, 2310, and TripCount becomes 3.
                    While TripPos(0) > Len(StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.TripPreCount.Starter) And TripPos(0) < PosEnd(2)
                        TripPos(0) = InStr(TripPos(0), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.TripPreCount.Starter) + Len(StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.TripPreCount.Starter)
                        TripCount += 1
                    End While

                    GruppeCount2 = 1

                    ' Legs are read while their number is below TripCount, so a TripCount of 3
                    ' reads legs 1 and 2.
                    While TripCount > GruppeCount2
                        'Startpunkt und Zeit
                        Pos(3) = InStr(PosEnd(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartPunkt.Starter) + Len(StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartPunkt.Starter)
                        ' The end marker is searched for from the field start, and the next
                        ' field's search starts from here.
                        PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartPunkt.Ender)
                        ' The start point is stored first, and a platform number may be added to
                        ' it below.
                        StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.StartPunkt = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))

                        ' The start date is located only to move PosEnd(3) past it, so that the
                        ' start time search begins after the date. Its value is not stored.
                        Pos(3) = InStr(PosEnd(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartDatum.Starter) + Len(StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartDatum.Starter)
                        PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartDatum.Ender)
                        Pos(3) = InStr(PosEnd(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartZeit.Starter) + Len(StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartZeit.Starter)
                        PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartZeit.Ender)
                        ' The time cell may contain a link, which the next step strips off.
                        StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.StartZeit = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))

                        'Link muss raus!
                        If StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.StartZeit.Contains("<a") Then
                            ' Only the text before the first "<" is kept, so "10:15<a ...>"
                            ' becomes "10:15".
                            StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.StartZeit = StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.StartZeit.Split("<")(0)
                        End If

                        ' The platform cell is read into a buffer rather than into its own field.
                        Pos(3) = InStr(PosEnd(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartGleis.Starter) + Len(StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartGleis.Starter)
                        PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.StartGleis.Ender)
                        Dim BufferGleis As String = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))

                        ' A cell holding only "&nbsp;" has no platform. Any other value is
                        ' appended, for example turning "X" into "X - Gleis 4".
                        If BufferGleis <> "&nbsp;" Then
                            StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.StartPunkt += " - Gleis " + BufferGleis
                        End If
                        'Fahrzeug typ
                        Pos(3) = InStr(PosEnd(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.FahrZeugTyp.Starter) + Len(StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.FahrZeugTyp.Starter)
                        ' The vehicle cell may be plain text or wrapped in a link.
                        PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.FahrZeugTyp.Ender)
                        StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.FahrZeugTyp = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))
                        ' When the cell holds a link, the closing tags are removed first.
                        ' Substring then takes the 1-based InStrRev position of the last ">" as
                        ' its 0-based start, so only the text after that ">" remains. For
                        ' "<span><a>RE 1", the last ">" is at 9, and Substring(9) gives "RE 1".
                        If StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.FahrZeugTyp.Contains("</a>") Then
                            StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.FahrZeugTyp = StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.FahrZeugTyp.Replace("</a></span>", "")
                            StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.FahrZeugTyp = StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.FahrZeugTyp.Substring(InStrRev(StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.FahrZeugTyp, ">"))
                        End If

                        'Endpunkt und Zeit

                        Pos(3) = InStr(PosEnd(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndPunkt.Starter) + Len(StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndPunkt.Starter)
                        ' The end point, end date, end time and end platform follow the same
                        ' chained order as the start fields.
                        PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndPunkt.Ender)
                        StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.EndPunkt = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))
                        ' As with the start date, the end date only moves the search position
                        ' forward.
                        Pos(3) = InStr(PosEnd(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndDatum.Starter) + Len(StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndDatum.Starter)
                        PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndDatum.Ender)
                        Pos(3) = InStr(PosEnd(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndZeit.Starter) + Len(StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndZeit.Starter)
                        PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndZeit.Ender)
                        StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.EndZeit = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))

                        ' The end platform is handled like the start platform and is appended to
                        ' EndPunkt.
                        Pos(3) = InStr(PosEnd(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndGleis.Starter) + Len(StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndGleis.Starter)
                        PosEnd(3) = InStr(Pos(3), RawHTMLlocal, StructureVars.Analysis.DeutscheBahn.AnalyseHTML.AnalyseTrip.EndGleis.Ender)
                        BufferGleis = Mid(RawHTMLlocal, Pos(3), PosEnd(3) - Pos(3))

                        If BufferGleis <> "&nbsp;" Then
                            StructureVars.FahrPlan(GruppeCount1, GruppeCount2).FahrplanMain.EndPunkt += " - Gleis " + BufferGleis
                        End If
                        ' The stored leg count is the number of the last leg read, and it is not
                        ' set when no leg is read.
                        StructureVars.FahrPlan(GruppeCount1, 0).FahrplanMain.AnzahlTrips = GruppeCount2
                        GruppeCount2 += 1

                    End While
                    ' Moving to the next connection number also changes the numbered group marker
                    ' searched for on the next pass.
                    GruppeCount1 += 1

                End While

            ElseIf InStr(StructureVars.RawHTML, "mehrere mögliche Haltestellen gefunden") Then
                ' This text marks a page on which a stop name was ambiguous, so the input is
                ' reported as incomplete. The page is then shown in the debug view, as in the
                ' first branch.
                frmFahrplan.txtDebug.Text = "Eine Eingabe ist fehlerhaft: Unvollständige Angaben?" + vbNewLine + vbNewLine + StructureVars.RawHTML
                Try
                    frmFahrplan.webDebug.Navigate(New Uri(StructureVars.AppPath + "\Temp\recieved.htm"))
                Catch
                End Try
                ' Switching to the debug view here is what makes CreateFahrplan stop after
                ' parsing.
                ChangeMenu(StructureVars.MenuTree.Debug)
            Else
                ' Any other page is reported as a general error, together with its raw text.
                frmFahrplan.txtDebug.Text = "Es ist ein Fehler aufgetreten!" + vbNewLine + vbNewLine + StructureVars.RawHTML
                Try
                    frmFahrplan.webDebug.Navigate(New Uri(StructureVars.AppPath + "\Temp\recieved.htm"))
                Catch
                End Try
                ChangeMenu(StructureVars.MenuTree.Debug)
            End If
        End If

    End Sub



    ''' <summary>
    ''' Builds an HTTP/1.0 form POST by hand for the configured provider, sends it over a TCP
    ''' connection, either direct or through an HTTP proxy, and reads the whole reply into
    ''' StructureVars.RawHTML. The reply is kept unparsed, so it still begins with the status line
    ''' and headers. It returns True after a completed exchange and False if anything in the
    ''' connection block throws.
    ''' </summary>
    Public Function UseSocket() As Boolean
        Dim HTMLPostData As String, HTMLSocketData As String
        Dim RequestBytes() As Byte
        ' This client is used for a direct connection, and it is replaced by the proxy connection
        ' when a proxy is configured.
        Dim client As New TcpClient
        Dim Stream As NetworkStream
        Dim ServerAdress As String = ""
        Dim Port As String = ""
        Dim Success As Boolean
        Dim DepOrArr As Byte
        Dim PProxyClientFactory As Starksoft.Net.Proxy.PPC.ProxyClientFactory
        Dim PProxyClient As Starksoft.Net.Proxy.PPC.IProxyClient

        ' The form values are joined into the body exactly as the form holds them, and the
        ' direction "dep" or "arr" is sent as is.
        If StructureVars.Config.Provider = "VRR.de" Then
            'OriginalVRR (885)
            HTMLPostData = "sessionID=0&language=de&place_origin=" + StructureVars.ErstellterFahrplan.StartOrt + "&type_origin=stop&name_origin=" + StructureVars.ErstellterFahrplan.StartHalteStelle + "&place_destination=" + StructureVars.ErstellterFahrplan.EndOrt + "&type_destination=stop&name_destination=" + StructureVars.ErstellterFahrplan.EndHalteStelle + "&itdTimeHour=" + StructureVars.ErstellterFahrplan.UhrZeit.Stunden + "&itdTimeMinute=" + StructureVars.ErstellterFahrplan.UhrZeit.Minuten + "&itdTripDateTimeDepArr=" + StructureVars.ErstellterFahrplan.AbfahrtOrAnkunft + "&itdDateDay=" + StructureVars.ErstellterFahrplan.Datum.Tag + "&itdDateMonth=" + StructureVars.ErstellterFahrplan.Datum.Monat + "&itdDateYear=" + StructureVars.ErstellterFahrplan.Datum.Jahr + "&maxChanges=" + StructureVars.ErstellterFahrplan.Umstiege + "&suchen=Verbindung+suchen&ptOptionsActive=1&changeSpeed=normal&lineRestriction=" & StructureVars.ErstellterFahrplan.LinienArt
            'OriginalVRR (885)
            HTMLSocketData = "POST " + StructureVars.Analysis.OriginalVRR.ServerConfig.WebSite + " HTTP/1.0" + vbNewLine + "Content-Type: application/x-www-form-urlencoded;charset=utf-8" + vbNewLine + "Content-Length: " + CStr(System.Text.Encoding.UTF8.GetByteCount(HTMLPostData)) + vbNewLine + vbNewLine + HTMLPostData
            'OriginalVRR (885)
            RequestBytes = System.Text.Encoding.UTF8.GetBytes(HTMLSocketData)
            'OriginalVRR (885)
            ServerAdress = StructureVars.Analysis.OriginalVRR.ServerConfig.ServerAdress
            ' The port is kept as a string and converted with CInt when connecting, so a value
            ' that is not a number throws inside the Try and counts as a failure.
            Port = StructureVars.Analysis.OriginalVRR.ServerConfig.Port

        ElseIf StructureVars.Config.Provider = "Deutsche Bahn" Then
            ' This provider expects the direction as a number: 1 for "dep" and 0 for anything
            ' else.
            If StructureVars.ErstellterFahrplan.AbfahrtOrAnkunft = "dep" Then
                DepOrArr = 1
            Else
                DepOrArr = 0
            End If

            'Deutsche Bahn AG (5921)
            HTMLPostData = "queryPageDisplayed=yes&HWAI%3DJS%21ajax=yes&HWAI%3DJS%21js=yes&HWAI%3DQUERY%21direction=single%21&REQ0JourneyStopsS0A=1&REQ0JourneyStopsS0G=" + StructureVars.ErstellterFahrplan.StartOrt + " " + StructureVars.ErstellterFahrplan.StartHalteStelle + "&REQ0JourneyStopsS0ID=&REQ0JourneyStopsZ0A=1&REQ0JourneyStopsZ0G=" + StructureVars.ErstellterFahrplan.EndOrt + " " + StructureVars.ErstellterFahrplan.EndHalteStelle + "&REQ0JourneyStopsZ0ID=&REQ0JourneyStops1A=1&REQ0JourneyStops1G=&REQ0JourneyStops1ID=&REQ0JourneyStopover1=hh%3Amm&REQ0JourneyStops2ID=&REQ1JourneyStops1ID=&REQ1JourneyStops2ID=&REQ0JourneyDate=" + StructureVars.ErstellterFahrplan.Datum.Tag + "." + StructureVars.ErstellterFahrplan.Datum.Monat + "." + StructureVars.ErstellterFahrplan.Datum.Jahr + "&REQ0JourneyTime=" + StructureVars.ErstellterFahrplan.UhrZeit.Stunden + ":" + StructureVars.ErstellterFahrplan.UhrZeit.Minuten + "&REQ0HafasSearchForw=" + CStr(DepOrArr) + "&REQ1JourneyDate=&REQ1JourneyTime=&REQ1HafasSearchForw=1&REQ0JourneyProduct_prod_list=2%3A0111111111000000&HWAI%3DQUERY%24PRODUCTS%240_0%21show=yes&REQ0HafasChangeTime=0%3A1&existOptimizePrice=1&REQ0HafasOptimize1=0%3A1&existOptionBits=yes&existIntermodalDep_enable=yes&REQ0JourneyDep__enable=Foot&existIntermodalDest_enable=yes&REQ0JourneyDest__enable=Foot&HWAI%3D%7EQUERY%21hideExtInt=&REQ0JourneyDep_Foot_minDist=0&REQ0JourneyDest_Foot_minDist=0&REQ0JourneyDep_Foot_maxDist=2000&REQ0JourneyDest_Foot_maxDist=2000&REQ0JourneyDep_Bike_minDist=0&REQ0JourneyDest_Bike_minDist=0&REQ0JourneyDep_Bike_maxDist=5000&REQ0JourneyDest_Bike_maxDist=5000&REQ0JourneyDep_Taxi_minDist=2000&REQ0JourneyDest_Taxi_minDist=2000&REQ0JourneyDep_Taxi_maxDist=50000&REQ0JourneyDest_Taxi_maxDist=50000&REQ0JourneyDep_KissRide_minDist=2000&REQ0JourneyDest_KissRide_minDist=2000&REQ0JourneyDep_KissRide_maxDist=50000&REQ0JourneyDest_KissRide_maxDist=50000&traveller_E=1&traveller_K=0&traveller_B=0&REQ0Tariff_TravellerType.1=E&REQ0Tariff_TravellerReductionClass.1=0&REQ0Tariff_TravellerAge.1=&REQ0Tariff_Class=2&start=Suchen"
            'Deutsche Bahn AG (5921)
            HTMLSocketData = "POST " + StructureVars.Analysis.DeutscheBahn.ServerConfig.WebSite + " HTTP/1.0" + vbNewLine + "Content-Type: application/x-www-form-urlencoded;charset=utf-8" + vbNewLine + "Content-Length: " + CStr(System.Text.Encoding.UTF8.GetByteCount(HTMLPostData)) + vbNewLine + vbNewLine + HTMLPostData
            'Deutsche Bahn AG (5921)
            RequestBytes = System.Text.Encoding.UTF8.GetBytes(HTMLSocketData)
            'Deutsche Bahn AG (5921)
            ServerAdress = StructureVars.Analysis.DeutscheBahn.ServerConfig.ServerAdress
            Port = StructureVars.Analysis.DeutscheBahn.ServerConfig.Port
        End If


        ' Any exception in this block, from connecting, writing, reading or saving, is caught and
        ' turned into a False result.
        Try
            ' A proxy is used only when NeedProxy is "Ja" and a proxy address is set.
            If StructureVars.Config.NeedProxy = "Ja" And StructureVars.Config.ProxyURL <> "" Then

                PProxyClientFactory = New Starksoft.Net.Proxy.PPC.ProxyClientFactory()
                ' Credentials are passed only when the user name or the password is filled in.
                ' When both are empty, the proxy is contacted without them.
                If StructureVars.Config.ProxyUser = "" And StructureVars.Config.ProxyPass = "" Then
                    PProxyClient = PProxyClientFactory.CreateProxyClient(Starksoft.Net.Proxy.PPC.ProxyType.Http, StructureVars.Config.ProxyURL, CInt(StructureVars.Config.ProxyPort))
                Else
                    PProxyClient = PProxyClientFactory.CreateProxyClient(Starksoft.Net.Proxy.PPC.ProxyType.Http, StructureVars.Config.ProxyURL, CInt(StructureVars.Config.ProxyPort), StructureVars.Config.ProxyUser, StructureVars.Config.ProxyPass)
                End If
                ' CreateConnection returns a client that is already connected to the target
                ' through the proxy, so no further Connect is needed.
                client = PProxyClient.CreateConnection(ServerAdress, CInt(Port))
            Else
                client.Connect(ServerAdress, CInt(Port))
            End If

            ' Reading and writing both go through this single stream.
            Stream = client.GetStream


            ' When the stream cannot do both, no request is sent and RawHTML keeps its earlier
            ' content, but Success is still set to True below.
            If Stream.CanWrite And Stream.CanRead Then
                'senden des HTML Codes
                Stream.Write(RequestBytes, 0, RequestBytes.Length)
                ' ReadToEnd returns only when the server closes the connection, which an HTTP/1.0
                ' server does after its response by default.
                Dim sr As New IO.StreamReader(Stream, System.Text.Encoding.UTF8)
                StructureVars.RawHTML = sr.ReadToEnd
                sr.Close()
                ' The saved copy is the file that GetHTMLData loads into the debug browser when a
                ' page is not recognised.
                SaveFile(StructureVars.AppPath + "\Temp\recieved.htm", StructureVars.RawHTML)
            End If

            client.Close()
            ' This line is reached only when nothing above threw.
            Success = True

        Catch

            Success = False
            ' Every exception gets the same message, whatever its cause.
            frmFahrplan.txtDebug.Text = "No Internet Connection! (Socket Error)"
            ChangeMenu(StructureVars.MenuTree.Debug)
        End Try

        Return Success

    End Function

    ''' <summary>
    ''' Copies the search form into StructureVars.ErstellterFahrplan and then runs the query, the
    ''' parsing and the display in that order. The date comes from StructureVars.TempDate rather
    ''' than from a form control.
    ''' </summary>
    Public Sub CreateFahrplan()

        StructureVars.ErstellterFahrplan.StartOrt = frmFahrplan.cmbStartOrt.Text
        StructureVars.ErstellterFahrplan.StartHalteStelle = frmFahrplan.cmbStartHalteStelle.Text
        StructureVars.ErstellterFahrplan.EndOrt = frmFahrplan.cmbEndOrt.Text
        StructureVars.ErstellterFahrplan.EndHalteStelle = frmFahrplan.cmbEndHalteStelle.Text
        ' "99" is sent as the maximum number of changes, and only the first provider's request
        ' uses it.
        StructureVars.ErstellterFahrplan.Umstiege = "99"
        ' The time text is split by position, so "08:45" gives hours "08" and minutes "45". Both
        ' parts expect a two-digit hour and a two-digit minute at the ends of the text.
        StructureVars.ErstellterFahrplan.UhrZeit.Minuten = Right(frmFahrplan.txtZeit.Text, 2)
        StructureVars.ErstellterFahrplan.UhrZeit.Stunden = Left(frmFahrplan.txtZeit.Text, 2)
        StructureVars.ErstellterFahrplan.Datum.Jahr = StructureVars.TempDate.Jahr
        StructureVars.ErstellterFahrplan.Datum.Monat = StructureVars.TempDate.Monat
        StructureVars.ErstellterFahrplan.Datum.Tag = StructureVars.TempDate.Tag
        ' The line restriction is also sent only in the first provider's request.
        StructureVars.ErstellterFahrplan.LinienArt = StructureVars.LineRestrictions.Alle
        ' "dep" and "arr" are the values UseSocket checks to build the direction parameter.
        If frmFahrplan.chkAbfahrt.Checked Then
            StructureVars.ErstellterFahrplan.AbfahrtOrAnkunft = "dep"
        Else
            StructureVars.ErstellterFahrplan.AbfahrtOrAnkunft = "arr"
        End If

        ' The page is parsed only after a successful request. The template, the last timetable and
        ' the raw timetable file are then built from what GetHTMLData stored, unless it found an
        ' error page and switched to the debug view.
        If UseSocket() Then
            GetHTMLData()
            If StructureVars.CurrentMenu = StructureVars.MenuTree.Debug Then Exit Sub
            CompileTemplate("")
            SaveLastFahrPlan()
            ' The raw timetable is saved to a fixed temp path, so each search overwrites the last
            ' one.
            SaveRawFahrplan(StructureVars.AppPath + "\Temp\lastfahrplan.fps")
            ChangeMenu(StructureVars.MenuTree.FahrPlanAnzeigen)
        Else
            ' UseSocket has already switched to the debug view in its Catch, and switching again
            ' here leaves that view showing.
            ChangeMenu(StructureVars.MenuTree.Debug)
        End If

    End Sub


End Module
