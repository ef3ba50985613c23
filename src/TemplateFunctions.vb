''' <summary>
''' Renders the parsed timetable into an HTML page and into a tree view. CompileTemplate loads the
''' template named by Config.TemplateFile, cuts it at marker tags into a header, a per-connection
''' overview block, per-connection trip blocks containing a per-leg block, and a footer, then fills
''' them from ErstellterFahrplan and FahrPlan. Without an alternative path it saves the page under
''' AppPath\Temp, calls CompileTree and shows the page in frmFahrplan's browser; with one it only
''' writes that file. CompileTree rebuilds the tree from the same FahrPlan data, using FixHTML to
''' strip tags.
''' </summary>
Module TemplateFunctions
	Sub CompileTemplate(Optional ByVal AlternativePath As String="")
		' Slot 0 is the unconsumed rest of the template; slots 1 to 7 receive the header, overview
		' block, text before the trips, trip header, leg block, trip footer and footer.
		Dim TemplateContend(7) As String
		Dim CompileFahrPlan As String

		Dim x As Byte
		Dim y As Byte
		Dim tmpString As String

		TemplateContend(0) = LoadFile(Config.TemplateFile)

		' Each cut keeps the text before a marker and then drops everything through the marker's
		' end, so each marker must appear in this order. With "AB[<StartTemplateOverview>]C",
		' InStr gives 3, Left keeps "AB", and Mid starts at 3 + 25 = 28, the "C". A missing marker
		' makes InStr return 0 and Left receive -1, which raises an ArgumentException.
		TemplateContend(1) = Left(TemplateContend(0), InStr(1, TemplateContend(0), "[<StartTemplateOverview>]") - 1)
		TemplateContend(0) = Mid(TemplateContend(0), InStr(1, TemplateContend(0), "[<StartTemplateOverview>]") + Len("[<StartTemplateOverview>]"))
		TemplateContend(2) = Left(TemplateContend(0), InStr(1, TemplateContend(0), "[<EndTemplateOverview>]") - 1)
		TemplateContend(0) = Mid(TemplateContend(0), InStr(1, TemplateContend(0), "[<EndTemplateOverview>]") + Len("[<EndTemplateOverview>]"))

		TemplateContend(3) = Left(TemplateContend(0), InStr(1, TemplateContend(0), "[<StartTemplateTrips>]") - 1)
		TemplateContend(0) = Mid(TemplateContend(0), InStr(1, TemplateContend(0), "[<StartTemplateTrips>]") + Len("[<StartTemplateTrips>]"))

		TemplateContend(4) = Left(TemplateContend(0), InStr(1, TemplateContend(0), "[<StartTemplateSpecial>]") - 1)
		TemplateContend(0) = Mid(TemplateContend(0), InStr(1, TemplateContend(0), "[<StartTemplateSpecial>]") + Len("[<StartTemplateSpecial>]"))
		TemplateContend(5) = Left(TemplateContend(0), InStr(1, TemplateContend(0), "[<EndTemplateSpecial>]") - 1)
		TemplateContend(0) = Mid(TemplateContend(0), InStr(1, TemplateContend(0), "[<EndTemplateSpecial>]") + Len("[<EndTemplateSpecial>]"))

		TemplateContend(6) = Left(TemplateContend(0), InStr(1, TemplateContend(0), "[<EndTemplateTrips>]") - 1)
		TemplateContend(0) = Mid(TemplateContend(0), InStr(1, TemplateContend(0), "[<EndTemplateTrips>]") + Len("[<EndTemplateTrips>]"))

		TemplateContend(7) = TemplateContend(0)

		CompileFahrPlan = TemplateContend(1)

		' These tags are replaced while the string holds only the header, so the same tags in
		' later blocks stay literal text.
		CompileFahrPlan = Replace(CompileFahrPlan, "[<StartCity>]", ErstellterFahrplan.StartOrt)
		CompileFahrPlan = Replace(CompileFahrPlan, "[<StartPoint>]", ErstellterFahrplan.StartHalteStelle)
		CompileFahrPlan = Replace(CompileFahrPlan, "[<FinishCity>]", ErstellterFahrplan.EndOrt)
		CompileFahrPlan = Replace(CompileFahrPlan, "[<FinishPoint>]", ErstellterFahrplan.EndHalteStelle)

		If ErstellterFahrplan.AbfahrtOrAnkunft = "arr" Then
			CompileFahrPlan = Replace(CompileFahrPlan, "[<TripDepArr>]", "Ankunft")
		Else
			CompileFahrPlan = Replace(CompileFahrPlan, "[<TripDepArr>]", "Abfahrt")
		End If

		' Parts are joined as stored without padding, so hours "9" and minutes "5" give "9:5".
		CompileFahrPlan = Replace(CompileFahrPlan, "[<TripTime>]", ErstellterFahrplan.UhrZeit.Stunden & ":" & ErstellterFahrplan.UhrZeit.Minuten)
		CompileFahrPlan = Replace(CompileFahrPlan, "[<TripDate>]", ErstellterFahrplan.Datum.Tag & "." & ErstellterFahrplan.Datum.Monat & "." & ErstellterFahrplan.Datum.Jahr)

		' Each pass appends one overview block and replaces over the whole accumulated text;
		' earlier copies are already filled, so only the new block changes. An AnzahlFahrten of 0
		' skips the loop.
		For x = 1 To FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten
			CompileFahrPlan = CompileFahrPlan & TemplateContend(2)
			CompileFahrPlan = Replace(CompileFahrPlan, "[<GroupStartDate>]", FahrPlan(x, 0).FahrPlanOverView.Datum)
			CompileFahrPlan = Replace(CompileFahrPlan, "[<GroupStartTime>]", FahrPlan(x, 0).FahrPlanOverView.StartZeit)
			CompileFahrPlan = Replace(CompileFahrPlan, "[<GroupFinishTime>]", FahrPlan(x, 0).FahrPlanOverView.EndZeit)
			CompileFahrPlan = Replace(CompileFahrPlan, "[<GroupTripTime>]", FahrPlan(x, 0).FahrPlanOverView.FahrtDauer)
			CompileFahrPlan = Replace(CompileFahrPlan, "[<GroupChanges>]", FahrPlan(x, 0).FahrPlanOverView.Umstiege)
			CompileFahrPlan = Replace(CompileFahrPlan, "[<GroupNumber>]", CStr(x))
		Next x

		CompileFahrPlan = CompileFahrPlan & TemplateContend(3)

		For x = 1 To FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten
			CompileFahrPlan = CompileFahrPlan & TemplateContend(4)
			CompileFahrPlan = Replace(CompileFahrPlan, "[<TripNumber>]", CStr(x))

			For y = 1 To FahrPlan(x, 0).FahrplanMain.AnzahlTrips

				' Each rule replaces every occurrence in the output of the rules before it, so
				' order matters: "Schw-B 60" first becomes "Schwebebahn  60", which the next rule
				' then gives the schwebebahn.gif icon.
				tmpString = FahrPlan(x, y).FahrplanMain.FahrZeugTyp
				tmpString = Replace(tmpString, "Schw-B", "Schwebebahn ")

				tmpString = Replace(tmpString, "Schwebebahn", "<img src=""schwebebahn.gif""> Schwebebahn")
				tmpString = Replace(tmpString, "Bus", "<img src=""bus.gif""> Bus")

				tmpString = Replace(tmpString, "Niederflurbus", "<img src=""nf_bus.gif""> Niederflurbus")

				tmpString = Replace(tmpString, "S-Bahn", "<img src=""s_Bahn.gif""> S-Bahn")

				tmpString = Replace(tmpString, "R-Bahn", "<img src=""train.gif""> R-Bahn")
				tmpString = Replace(tmpString, "RB ", "<img src=""train.gif""> RB ")
				tmpString = Replace(tmpString, "S ", "<img src=""train.gif""> S&ensp;")
				' The trailing space becomes &ensp;, so the later "RE " rule no longer matches
				' inside IRE and no second icon is added.
				tmpString = Replace(tmpString, "IRE ", "<img src=""train.gif""> IRE&ensp;")
				tmpString = Replace(tmpString, "RE ", "<img src=""train.gif""> RE ")
				tmpString = Replace(tmpString, "IC ", "<img src=""train.gif""> IC ")
				tmpString = Replace(tmpString, "ICE ", "<img src=""train.gif""> ICE ")
				tmpString = Replace(tmpString, "EN ", "<img src=""train.gif""> EN ")
				tmpString = Replace(tmpString, "CNL ", "<img src=""train.gif""> CNL ")
				tmpString = Replace(tmpString, "NZ ", "<img src=""train.gif""> NZ ")
				tmpString = Replace(tmpString, "EC ", "<img src=""train.gif""> EC ")
				tmpString = Replace(tmpString, "DB ", "<img src=""train.gif""> DB ")
				tmpString = Replace(tmpString, "NWB ", "<img src=""train.gif""> NWB ")
				tmpString = Replace(tmpString, "ME ", "<img src=""train.gif""> ME ")

				tmpString = Replace(tmpString, "nicht umsteigen", "<img src=""attention.gif""> nicht umsteigen ")

				tmpString = Replace(tmpString, "Anschluss", "<img src=""walk.gif""> Anschluss ")
				tmpString = Replace(tmpString, "Fußweg", "<img src=""walk.gif""> Fußweg ")
				tmpString = Replace(tmpString, "Fu&szlig;weg", "<img src=""walk.gif""> Fu&szlig;weg ")
				tmpString = Replace(tmpString, "Fu&#223;weg", "<img src=""walk.gif""> Fu&#223;weg ")

				' Runs once after all icon rules, so every img src in the text, whether inserted
				' above or already in the data, gets the template folder prefix; with TemplatePath
				' "C:\Tpl", bus.gif becomes C:\Tpl\bus.gif.
				tmpString = Replace(tmpString, "<img src=""", "<img src=""" & Config.TemplatePath & "\")


				CompileFahrPlan = CompileFahrPlan & TemplateContend(5)

				CompileFahrPlan = Replace(CompileFahrPlan, "[<SpecialNumber>]", CStr(y))
				CompileFahrPlan = Replace(CompileFahrPlan, "[<SpecialStartTime>]", FahrPlan(x, y).FahrplanMain.StartZeit)
				CompileFahrPlan = Replace(CompileFahrPlan, "[<SpecialStartStop>]", FahrPlan(x, y).FahrplanMain.StartPunkt)
				CompileFahrPlan = Replace(CompileFahrPlan, "[<SpecialBus>]", tmpString)
				CompileFahrPlan = Replace(CompileFahrPlan, "[<SpecialFinishTime>]", FahrPlan(x, y).FahrplanMain.EndZeit)
				CompileFahrPlan = Replace(CompileFahrPlan, "[<SpecialFinishStop>]", FahrPlan(x, y).FahrplanMain.EndPunkt)

			Next y

			CompileFahrPlan = CompileFahrPlan & TemplateContend(6)
		Next x

		CompileFahrPlan = CompileFahrPlan & TemplateContend(7)

		' Runs after the footer is appended, so a [<TemplatePath>] in the footer points into the
		' template folder too.
		CompileFahrPlan = Replace(CompileFahrPlan, "[<TemplatePath>]", Config.TemplatePath & "\")

		' Runs last over the whole page, template text and data alike, and covers only these four
		' lowercase characters, so capital umlauts pass through unchanged while the Fußweg text
		' inserted earlier becomes Fu&szlig;weg.
		CompileFahrPlan = Replace(CompileFahrPlan, "ä", "&auml;")
		CompileFahrPlan = Replace(CompileFahrPlan, "ü", "&uuml;")
		CompileFahrPlan = Replace(CompileFahrPlan, "ö", "&ouml;")
		CompileFahrPlan = Replace(CompileFahrPlan, "ß", "&szlig;")

        If AlternativePath = "" Then
            SaveFile(AppPath & "\Temp\Fahrplan.htm", CompileFahrPlan)
            ' The Catch is empty, so a failure in CompileTree, in building the Uri or in
            ' navigating is swallowed, and the tab is switched to index 0 regardless.
            Try
                CompileTree()
                frmFahrplan.webFahrPlanAnzeigen.Navigate(New Uri(AppPath & "\Temp\Fahrplan.htm"))
            Catch
            End Try
            frmFahrplan.tabFahrPlanAnzeige.SelectedIndex = 0
        Else
            ' An alternative path only writes the file; the tree and browser are left as they
            ' were.
            SaveFile(AlternativePath, CompileFahrPlan)
        End If
    End Sub

    ''' <summary>
    ''' The lazy pattern removes each tag up to its nearest closing bracket, so
    ''' "&lt;b&gt;0:45&lt;/b&gt;" becomes "0:45"; entities such as &amp;szlig; remain, and because
    ''' the dot does not match a newline, a tag split across lines is kept.
    ''' </summary>
    Private Function FixHTML(ByVal source As String) As String
        source = System.Text.RegularExpressions.Regex.Replace(source, "<.*?>", String.Empty)
        Return source
    End Function

    ''' <summary>
    ''' One root node per connection, holding an info node with date and time, then one node per leg
    ''' with vehicle, boarding and alighting lines.
    ''' </summary>
    Sub CompileTree()
        frmFahrplan.tvwFahrplanAnzeigen.Nodes.Clear()

        For x As Integer = 1 To FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten
            Dim ConnectionIndex As Integer
            Dim ChildIndex As Integer

            ' Add returns the new node, whose Index is x - 1 because the tree was just cleared.
            ' With x = 2, FahrtDauer "<b>0:45</b>" and Umstiege "1" the text is "Verbindung 2 -
            ' 0:45(1)".
            ConnectionIndex = frmFahrplan.tvwFahrplanAnzeigen.Nodes.Add("Verbindung " & x & " - " & FixHTML(FahrPlan(x, 0).FahrPlanOverView.FahrtDauer) & "(" & FixHTML(FahrPlan(x, 0).FahrPlanOverView.Umstiege) & ")").Index

            ' Writes the stripped duration to one extensionless file per connection, Debug0,
            ' Debug1 and so on, in AppPath\Temp.
            SaveFile(AppPath & "\Temp\Debug" & ConnectionIndex, FixHTML(FahrPlan(x, 0).FahrPlanOverView.FahrtDauer))
            ChildIndex = frmFahrplan.tvwFahrplanAnzeigen.Nodes(ConnectionIndex).Nodes.Add("Verbindungs Infos").Index

            frmFahrplan.tvwFahrplanAnzeigen.Nodes(ConnectionIndex).Nodes(ChildIndex).Nodes.Add("Datum: " & FixHTML(FahrPlan(x, 0).FahrPlanOverView.Datum))
            frmFahrplan.tvwFahrplanAnzeigen.Nodes(ConnectionIndex).Nodes(ChildIndex).Nodes.Add("Uhrzeit: " & FixHTML(FahrPlan(x, 0).FahrPlanOverView.StartZeit) & "-" & FixHTML(FahrPlan(x, 0).FahrPlanOverView.EndZeit) & "(" & FixHTML(FahrPlan(x, 0).FahrPlanOverView.FahrtDauer) & ")")

            For y As Integer = 1 To FahrPlan(x, 0).FahrplanMain.AnzahlTrips

                ' ChildIndex is reused here: it now points at this leg's node, not the info node.
                ChildIndex = frmFahrplan.tvwFahrplanAnzeigen.Nodes(ConnectionIndex).Nodes.Add("Trip " & y).Index

                frmFahrplan.tvwFahrplanAnzeigen.Nodes(ConnectionIndex).Nodes(ChildIndex).Nodes.Add("Fahrzeug: " & FixHTML(FahrPlan(x, y).FahrplanMain.FahrZeugTyp))
                frmFahrplan.tvwFahrplanAnzeigen.Nodes(ConnectionIndex).Nodes(ChildIndex).Nodes.Add("Einstieg: " & FixHTML(FahrPlan(x, y).FahrplanMain.StartZeit) & " " & FixHTML(FahrPlan(x, y).FahrplanMain.StartPunkt))
                frmFahrplan.tvwFahrplanAnzeigen.Nodes(ConnectionIndex).Nodes(ChildIndex).Nodes.Add("Ausstieg: " & FixHTML(FahrPlan(x, y).FahrplanMain.EndZeit) & " " & FixHTML(FahrPlan(x, y).FahrplanMain.EndPunkt))

            Next y

        Next x

    End Sub
End Module
