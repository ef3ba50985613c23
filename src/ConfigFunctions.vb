''' <summary>
''' Saves and restores the settings and the generated timetables as text files, and drives the
''' settings editor on frmFahrplan. Settings and proxy data are stored one value per line, so
''' LoadConfig and SaveConfig must keep the same field order. Timetables are stored as
''' marker-delimited strings. SaveRawFahrplan and LoadRawFahrplan use a layout split into
''' "[&lt;Part&gt;]" sections. The "2" pair walks a counted, marker-prefixed layout, which
''' LoadRawFahrplan only detects in order to reject it. Loaders fill the shared Config,
''' ErstellterFahrplan and FahrPlan globals and then copy values into the form's controls.
''' ChangeConfigMenu uses the same node names to fill the settings combo (SaveConfig False) or to
''' write its text back into Config (SaveConfig True).
''' </summary>
Module ConfigFunctions

    ''' <summary>
    ''' Löscht unnötige Zeichen
    ''' </summary>
    ''' <param name="CleanString">Der Text (e.g. HTML)</param>
    ''' <returns>Geänderter Text</returns>
    Public Function CleanUpHTML(ByVal CleanString As String, Optional ByVal SpecialChars As Boolean = False) As String
        ' &nbsp; is removed without a replacement, so "Hbf&nbsp;Gleis" becomes "HbfGleis". Other
        ' entities stay unless SpecialChars is set.
        CleanString = CleanString.Replace("&nbsp;", "")
        ' With SpecialChars set, the German umlauts and ß are decoded from both their numeric and
        ' named entity forms. Any other entity is left as it is.
        If SpecialChars = True Then
            CleanString = CleanString.Replace("&#252;", "ü").Replace("&uuml;", "ü")
            CleanString = CleanString.Replace("&#228;", "ä").Replace("&auml;", "ä")
            CleanString = CleanString.Replace("&#246;", "ö").Replace("&ouml;", "ö")
            CleanString = CleanString.Replace("&#220;", "Ü").Replace("&Uuml;", "Ü")
            CleanString = CleanString.Replace("&#196;", "Ä").Replace("&Auml;", "Ä")
            CleanString = CleanString.Replace("&#214;", "Ö").Replace("&Ouml;", "Ö")
            CleanString = CleanString.Replace("&#223;", "ß").Replace("&szlig;", "ß")
        End If
        Return CleanString
    End Function

    ''' <summary>
    '''  Läd die Konfiguration aus den Config-Files
    ''' </summary>
    ''' <remarks>Proxy, Stadt, Startort, Template etc... </remarks>
    Public Sub LoadConfig()
        Dim ConfigSplit() As String
        ' config.cfg is read as one string and split into lines. Each setting is identified only
        ' by its line position.
        Dim ConfigString As String = LoadFile(AppPath & "\Config\config.cfg")

        ' Fields 0 to 10 must match the order SaveConfig writes. The file needs at least eleven
        ' lines, or a later index is out of range.
        ConfigSplit = Split(ConfigString, vbNewLine)

        ' The ConfigKeepSave fields hold the words "Keep" or "DontKeep", which ChangeConfigMenu
        ' writes. LoadLastFahrPlan and SaveLastFahrPlan test them.
        Config.FahrPlanErstellen.ConfigKeepSave.LastStartOrt = ConfigSplit(0)
        Config.FahrPlanErstellen.ConfigKeepSave.LastStartHalteStelle = ConfigSplit(1)
        Config.FahrPlanErstellen.ConfigKeepSave.LastEndOrt = ConfigSplit(2)
        Config.FahrPlanErstellen.ConfigKeepSave.LastEndHalteStelle = ConfigSplit(3)
        ' Holds the combo text "Abfahrt" or "Ankunft" as chosen in ChangeConfigMenu.
        Config.FahrPlanErstellen.AbfahrtOrAnkunft = ConfigSplit(4)

        Config.FahrPlanErstellen.Standard.StartOrt = ConfigSplit(5)
        Config.FahrPlanErstellen.Standard.StartHalteStelle = ConfigSplit(6)
        Config.FahrPlanErstellen.Standard.EndOrt = ConfigSplit(7)
        Config.FahrPlanErstellen.Standard.EndHalteStelle = ConfigSplit(8)

        Config.TemplateName = ConfigSplit(9)
        ' The template path is derived here and nowhere else in this module. For example, a
        ' TemplateName of "Blue" gives AppPath\Templates\HTML\Blue, and the file becomes
        ' AppPath\Templates\HTML\Blue\template.htm.
        Config.TemplatePath = AppPath & "\Templates\HTML\" & Config.TemplateName
        Config.TemplateFile = Config.TemplatePath & "\template.htm"

        Config.Provider = ConfigSplit(10)

        ' An empty provider line falls back to the first provider that ChangeConfigMenu offers.
        If Config.Provider = "" Then Config.Provider = "Deutsche Bahn"

        ' proxy.cfg uses the same line-per-value scheme, with five fields in the order SaveProxy's
        ' counterpart in SaveConfig writes them.
        ConfigString = LoadFile(AppPath & "\Config\proxy.cfg")
        ConfigSplit = Split(ConfigString, vbNewLine)

        ' NeedProxy holds the combo text "Nein" or "Ja" from the "Proxy Enabled" node.
        Config.NeedProxy = ConfigSplit(0)
        Config.ProxyURL = ConfigSplit(1)
        Config.ProxyPort = ConfigSplit(2)
        Config.ProxyUser = ConfigSplit(3)
        Config.ProxyPass = ConfigSplit(4)

    End Sub

    ''' <summary>
    ''' Speichert die Konfiguration in Config-Files
    ''' </summary>
    ''' <remarks>Proxy, Stadt, Startort, Template etc... </remarks>
    Public Sub SaveConfig()
        Dim ConfigString As String
        ' The concatenation order defines the line indices LoadConfig reads: 0 to 3 for the keep
        ' flags, 4 for departure or arrival, 5 to 8 for the defaults, 9 for the template and 10
        ' for the provider. There is no trailing newline, so splitting gives exactly eleven
        ' entries.
        ConfigString = Config.FahrPlanErstellen.ConfigKeepSave.LastStartOrt & vbNewLine & _
            Config.FahrPlanErstellen.ConfigKeepSave.LastStartHalteStelle & vbNewLine & _
            Config.FahrPlanErstellen.ConfigKeepSave.LastEndOrt & vbNewLine & _
            Config.FahrPlanErstellen.ConfigKeepSave.LastEndHalteStelle & vbNewLine & _
            Config.FahrPlanErstellen.AbfahrtOrAnkunft & vbNewLine & _
            Config.FahrPlanErstellen.Standard.StartOrt & vbNewLine & _
            Config.FahrPlanErstellen.Standard.StartHalteStelle & vbNewLine & _
            Config.FahrPlanErstellen.Standard.EndOrt & vbNewLine & _
            Config.FahrPlanErstellen.Standard.EndHalteStelle & vbNewLine & _
            Config.TemplateName & vbNewLine & _
            Config.Provider

        SaveFile(AppPath & "\Config\config.cfg", ConfigString)

        ' Writes the five proxy lines in the order LoadConfig reads them back, indices 0 to 4.
        ConfigString = Config.NeedProxy & vbNewLine & _
            Config.ProxyURL & vbNewLine & _
            Config.ProxyPort & vbNewLine & _
            Config.ProxyUser & vbNewLine & _
            Config.ProxyPass

        SaveFile(AppPath & "\Config\proxy.cfg", ConfigString)
    End Sub

    ''' <summary>
    ''' Läd den letzen erstellten Fahrplan (lastFahrplan.txt)
    ''' </summary>
    ''' <remarks>...letzter StartOrt etc....</remarks>
    Public Sub LoadLastFahrPlan()
        ' lastFahrplan.txt holds four lines (start town, start stop, end town, end stop), as
        ' written by SaveLastFahrPlan.
        Dim ConfigString As String = LoadFile(AppPath & "\Config\lastFahrplan.txt")
        Dim ConfigSplit() As String = Split(ConfigString, vbNewLine)

        ' Only the exact word "Keep" replaces the remembered value with the standard default. Any
        ' other flag, including an empty one, takes the line from the file. The same test is
        ' repeated for each of the four fields.
        If Config.FahrPlanErstellen.ConfigKeepSave.LastStartOrt <> "Keep" Then
            ' Indices 0 to 3 are read only in their non-Keep branches, so a short file fails only
            ' for fields that are not set to "Keep".
            Config.FahrPlanErstellen.LastStartOrt = ConfigSplit(0)
        Else
            Config.FahrPlanErstellen.LastStartOrt = Config.FahrPlanErstellen.Standard.StartOrt
        End If

        If Config.FahrPlanErstellen.ConfigKeepSave.LastStartHalteStelle <> "Keep" Then
            Config.FahrPlanErstellen.LastStartHalteStelle = ConfigSplit(1)
        Else
            Config.FahrPlanErstellen.LastStartHalteStelle = Config.FahrPlanErstellen.Standard.StartHalteStelle
        End If

        If Config.FahrPlanErstellen.ConfigKeepSave.LastEndOrt <> "Keep" Then
            Config.FahrPlanErstellen.LastEndOrt = ConfigSplit(2)
        Else
            Config.FahrPlanErstellen.LastEndOrt = Config.FahrPlanErstellen.Standard.EndOrt
        End If

        If Config.FahrPlanErstellen.ConfigKeepSave.LastEndHalteStelle <> "Keep" Then
            Config.FahrPlanErstellen.LastEndHalteStelle = ConfigSplit(3)
        Else
            Config.FahrPlanErstellen.LastEndHalteStelle = Config.FahrPlanErstellen.Standard.EndHalteStelle
        End If
    End Sub

    ''' <summary>
    ''' Speichert den letzen erstellten Fahrplan (lastFahrplan.txt)
    ''' </summary>
    ''' <remarks>...letzter StartOrt etc....</remarks>
    Public Sub SaveLastFahrPlan()
        ' Unlike LoadLastFahrPlan, the remembered values come from the form's combo boxes. Under
        ' "Keep", the standard default is stored in the file instead.
        If Config.FahrPlanErstellen.ConfigKeepSave.LastStartOrt <> "Keep" Then
            Config.FahrPlanErstellen.LastStartOrt = frmFahrplan.cmbStartOrt.Text
        Else
            Config.FahrPlanErstellen.LastStartOrt = Config.FahrPlanErstellen.Standard.StartOrt
        End If

        If Config.FahrPlanErstellen.ConfigKeepSave.LastStartHalteStelle <> "Keep" Then
            Config.FahrPlanErstellen.LastStartHalteStelle = frmFahrplan.cmbStartHalteStelle.Text
        Else
            Config.FahrPlanErstellen.LastStartHalteStelle = Config.FahrPlanErstellen.Standard.StartHalteStelle
        End If

        If Config.FahrPlanErstellen.ConfigKeepSave.LastEndOrt <> "Keep" Then
            Config.FahrPlanErstellen.LastEndOrt = frmFahrplan.cmbEndOrt.Text
        Else
            Config.FahrPlanErstellen.LastEndOrt = Config.FahrPlanErstellen.Standard.EndOrt
        End If

        If Config.FahrPlanErstellen.ConfigKeepSave.LastEndHalteStelle <> "Keep" Then
            Config.FahrPlanErstellen.LastEndHalteStelle = frmFahrplan.cmbEndHalteStelle.Text
        Else
            Config.FahrPlanErstellen.LastEndHalteStelle = Config.FahrPlanErstellen.Standard.EndHalteStelle
        End If

        ' Four lines joined by vbNewLine without a trailing newline, matching indices 0 to 3 in
        ' LoadLastFahrPlan.
        Dim ConfigString As String = Config.FahrPlanErstellen.LastStartOrt & vbNewLine & _
            Config.FahrPlanErstellen.LastStartHalteStelle & vbNewLine & _
            Config.FahrPlanErstellen.LastEndOrt & vbNewLine & _
            Config.FahrPlanErstellen.LastEndHalteStelle

        SaveFile(AppPath & "\Config\lastFahrplan.txt", ConfigString)

    End Sub

    ''' <summary>
    ''' Speichert ein Favorisierten Fahrplan
    ''' </summary>
    ''' <param name="FilePath">Der Pfad wohin es gespeichert werden soll</param>
    Public Sub SaveFavorite(ByVal FilePath As String)
        ' The array has indices 0 to 11. Slots 1 to 11 receive the current ErstellterFahrplan
        ' fields.
        Dim ConfigString(11) As String

        ConfigString(1) = ErstellterFahrplan.StartOrt
        ConfigString(2) = ErstellterFahrplan.StartHalteStelle
        ConfigString(3) = ErstellterFahrplan.EndOrt
        ConfigString(4) = ErstellterFahrplan.EndHalteStelle
        ConfigString(5) = ErstellterFahrplan.Umstiege
        ConfigString(6) = ErstellterFahrplan.UhrZeit.Minuten
        ConfigString(7) = ErstellterFahrplan.UhrZeit.Stunden
        ConfigString(8) = ErstellterFahrplan.Datum.Jahr
        ConfigString(9) = ErstellterFahrplan.Datum.Monat
        ConfigString(10) = ErstellterFahrplan.Datum.Tag
        ConfigString(11) = ErstellterFahrplan.LinienArt

    End Sub

    ''' <summary>
    ''' (V2.0.0) Speichert den erstellten Fahrplan in einer Datei, welche HTML komprimiert
    ''' </summary>
    ''' <param name="FilePath">Der Pfad wo der Fahrplan abgelegt werden soll</param>
    Public Sub SaveRawFahrplan2(ByVal FilePath As String)
        Dim ScanOver As Byte
        Dim ScanOver2 As Byte
        Dim ConfigString As String = ""

        ' The format starts with the connection count in parentheses, for example "(3)". Row
        ' FahrPlan(0, 0) carries that count, and rows 1 to N hold the connections.
        ConfigString = "(" & FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten & ")"

        ' Every header field is preceded by the marker. With a closing marker appended at the end,
        ' the loader can always cut a value between two markers. For example:
        ' "(2)[<ErstellterFahrplan>]Köln[<ErstellterFahrplan>]Hbf...".
        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.StartOrt
        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.StartHalteStelle
        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.EndOrt
        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.EndHalteStelle
        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.AbfahrtOrAnkunft

        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.UhrZeit.Stunden
        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.UhrZeit.Minuten

        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.Datum.Tag
        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.Datum.Monat
        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.Datum.Jahr

        ' Closes the last header field (Jahr) so LoadRawFahrplan2 finds its end.
        ConfigString = ConfigString & "[<ErstellterFahrplan>]"

        ' Writes one overview row per connection from FahrPlan(i, 0). Each of the five values is
        ' preceded by "[<Overview>]", and a single closing marker follows the loop.
        For ScanOver = 1 To FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten Step 1
            ConfigString = ConfigString & "[<Overview>]" & FahrPlan(ScanOver, 0).FahrPlanOverView.Datum
            ConfigString = ConfigString & "[<Overview>]" & FahrPlan(ScanOver, 0).FahrPlanOverView.StartZeit
            ConfigString = ConfigString & "[<Overview>]" & FahrPlan(ScanOver, 0).FahrPlanOverView.EndZeit
            ConfigString = ConfigString & "[<Overview>]" & FahrPlan(ScanOver, 0).FahrPlanOverView.FahrtDauer
            ConfigString = ConfigString & "[<Overview>]" & FahrPlan(ScanOver, 0).FahrPlanOverView.Umstiege
        Next ScanOver

        ConfigString = ConfigString & "[<Overview>]"

        ' Each connection writes its own trip count, such as "(2)", followed by its trips from
        ' FahrPlan(i, j) with j counting from 1. A closing "[<Special>]" ends each group.
        For ScanOver = 1 To FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten Step 1
            ConfigString = ConfigString & "(" & FahrPlan(ScanOver, 0).FahrplanMain.AnzahlTrips & ")"
            For ScanOver2 = 1 To FahrPlan(ScanOver, 0).FahrplanMain.AnzahlTrips Step 1
                ConfigString = ConfigString & "[<Special>]" & FahrPlan(ScanOver, ScanOver2).FahrplanMain.StartZeit
                ConfigString = ConfigString & "[<Special>]" & FahrPlan(ScanOver, ScanOver2).FahrplanMain.StartPunkt
                ConfigString = ConfigString & "[<Special>]" & FahrPlan(ScanOver, ScanOver2).FahrplanMain.FahrZeugTyp
                ConfigString = ConfigString & "[<Special>]" & FahrPlan(ScanOver, ScanOver2).FahrplanMain.EndZeit
                ConfigString = ConfigString & "[<Special>]" & FahrPlan(ScanOver, ScanOver2).FahrplanMain.EndPunkt
            Next ScanOver2
            ConfigString = ConfigString & "[<Special>]"
        Next ScanOver

        SaveFile(FilePath, ConfigString)
    End Sub

    ''' <summary>
    ''' (V2.0.0) Läd den erstellten Fahrplan aus einer HTML Komprimierten Datei
    ''' </summary>
    ''' <param name="FilePath">Der Pfad wo der Fahrplan zu laden ist</param>
    Public Sub LoadRawFahrplan2(ByVal FilePath As String)
        Dim ScanOver As Byte
        Dim ScanOver2 As Byte
        Dim ConfigString As String = ""
        Dim DeleteString As String = ""
        Dim DeleteStringLenght As Byte

        ConfigString = LoadFile(FilePath)

        ' Discards everything up to and including the first "(". The text up to the next ")" is
        ' then the connection count. It is assigned as a string and converted by VB's implicit
        ' conversion.
        ConfigString = Mid(ConfigString, InStr(ConfigString, "(") + 1)
        FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten = Left(ConfigString, InStr(ConfigString, ")") - 1)

        DeleteString = "[<ErstellterFahrplan>]"
        ' The marker is 22 characters long. Mid from its position plus 22 moves the cursor to the
        ' first character after it.
        DeleteStringLenght = Len(DeleteString)
        ' Walking cursor: each Left reads the text up to the next marker, and the following Mid
        ' discards that value and its marker. The two calls must stay paired in this order.
        ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

        ErstellterFahrplan.StartOrt = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)
        ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

        ErstellterFahrplan.StartHalteStelle = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)
        ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

        ErstellterFahrplan.EndOrt = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)
        ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

        ErstellterFahrplan.EndHalteStelle = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)
        ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

        ErstellterFahrplan.AbfahrtOrAnkunft = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)
        ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

        ErstellterFahrplan.UhrZeit.Stunden = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)
        ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

        ErstellterFahrplan.UhrZeit.Minuten = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)
        ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

        ErstellterFahrplan.Datum.Tag = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)
        ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)
        ErstellterFahrplan.Datum.Monat = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)
        ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

        ' Jahr is read without advancing the cursor. The next loop's first Mid jumps past the rest
        ' of Jahr, the closing header marker and the first "[<Overview>]" in one step.
        ErstellterFahrplan.Datum.Jahr = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)

        For ScanOver = 1 To FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten Step 1
            DeleteString = "[<Overview>]"
            DeleteStringLenght = Len(DeleteString)
            ' At the start of each pass, the cursor sits at the previous value (Jahr or the prior
            ' Umstiege). This Mid moves it to the first character of this row's Datum.
            ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

            FahrPlan(ScanOver, 0).FahrPlanOverView.Datum = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)
            ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

            FahrPlan(ScanOver, 0).FahrPlanOverView.StartZeit = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)
            ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

            FahrPlan(ScanOver, 0).FahrPlanOverView.EndZeit = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)
            ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

            FahrPlan(ScanOver, 0).FahrPlanOverView.FahrtDauer = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)
            ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

            ' Umstiege is left under the cursor, so the next pass's initial Mid, or the later
            ' search for "(", skips past it.
            FahrPlan(ScanOver, 0).FahrPlanOverView.Umstiege = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)

        Next ScanOver

        For ScanOver = 1 To FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten Step 1
            ' Skips to the next "(" to read this connection's trip count. This jumps over the last
            ' value and closing markers that the previous group left behind.
            ConfigString = Mid(ConfigString, InStr(ConfigString, "(") + 1)
            FahrPlan(ScanOver, 0).FahrplanMain.AnzahlTrips = Left(ConfigString, InStr(ConfigString, ")") - 1)
            For ScanOver2 = 1 To FahrPlan(ScanOver, 0).FahrplanMain.AnzahlTrips Step 1
                DeleteString = "[<Special>]"
                DeleteStringLenght = Len(DeleteString)
                ' Same walking pattern as the overview rows, with the 11-character "[<Special>]"
                ' marker. After each trip, the cursor rests on its EndPunkt.
                ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

                FahrPlan(ScanOver, ScanOver2).FahrplanMain.StartZeit = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)
                ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

                FahrPlan(ScanOver, ScanOver2).FahrplanMain.StartPunkt = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)
                ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

                FahrPlan(ScanOver, ScanOver2).FahrplanMain.FahrZeugTyp = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)
                ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

                FahrPlan(ScanOver, ScanOver2).FahrplanMain.EndZeit = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)
                ConfigString = Mid(ConfigString, InStr(ConfigString, DeleteString) + DeleteStringLenght)

                FahrPlan(ScanOver, ScanOver2).FahrplanMain.EndPunkt = Left(ConfigString, InStr(ConfigString, DeleteString) - 1)

            Next ScanOver2
        Next ScanOver

        With frmFahrplan
            ' Only the exact value "dep" checks chkAbfahrt. Any other text, including an empty
            ' one, checks chkAnkunft.
            If ErstellterFahrplan.AbfahrtOrAnkunft = "dep" Then
                .chkAbfahrt.Checked = True
            Else
                .chkAnkunft.Checked = True
            End If

            .cmbStartOrt.Text = ErstellterFahrplan.StartOrt
            .cmbStartHalteStelle.Text = ErstellterFahrplan.StartHalteStelle
            .cmbEndOrt.Text = ErstellterFahrplan.EndOrt
            .cmbEndHalteStelle.Text = ErstellterFahrplan.EndHalteStelle

            ' Trackbar Value must lie within the control's Minimum and Maximum, so an out-of-range
            ' hour or minute from the file throws here.
            .trbStunden.Value = ErstellterFahrplan.UhrZeit.Stunden
            .trbMinuten.Value = ErstellterFahrplan.UhrZeit.Minuten

            ' The time text box is rebuilt from the trackbar values just set, so it shows the
            ' loaded time.
            .txtZeit.Text = FormatTimeString(.trbStunden.Value, .trbMinuten.Value)

        End With
    End Sub

    ''' <summary>
    ''' Speichert den erstellten Fahrplan in einer Datei
    ''' </summary>
    ''' <param name="FilePath">Der Pfad wo der Fahrplan abgelegt werden soll</param>
    Public Sub SaveRawFahrplan(ByVal FilePath As String)
        Dim ScanOver As Byte
        Dim ScanOver2 As Byte
        Dim ConfigString As String = ""

        ' LoadRawFahrplan tests only the fixed prefix of this header, which is how it tells this
        ' format from others.
        ConfigString = "BelbeNo's Fahrplanauskunft v" & Version & " - Fahrplan"

        ConfigString = ConfigString & "[<Part>]"

        ' The count is the first header field. After splitting, it lands at index 1, because index
        ' 0 is the empty text before the first marker.
        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten
        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.StartOrt
        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.StartHalteStelle
        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.EndOrt
        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.EndHalteStelle
        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.AbfahrtOrAnkunft

        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.UhrZeit.Stunden
        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.UhrZeit.Minuten

        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.Datum.Tag
        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.Datum.Monat
        ConfigString = ConfigString & "[<ErstellterFahrplan>]" & ErstellterFahrplan.Datum.Jahr

        ConfigString = ConfigString & "[<Part>]"

        'Overview von allen gefundenen Verbindungen.. Tag, Trips, Dauer etc....

        For ScanOver = 1 To FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten Step 1
            ' Each connection starts with "[<OverviewGroup>]". The loader splits on this marker,
            ' so group i becomes element i.
            ConfigString = ConfigString & "[<OverviewGroup>]"

            ConfigString = ConfigString & "[<Overview>]" & FahrPlan(ScanOver, 0).FahrPlanOverView.Datum
            ConfigString = ConfigString & "[<Overview>]" & FahrPlan(ScanOver, 0).FahrPlanOverView.StartZeit
            ConfigString = ConfigString & "[<Overview>]" & FahrPlan(ScanOver, 0).FahrPlanOverView.EndZeit
            ConfigString = ConfigString & "[<Overview>]" & FahrPlan(ScanOver, 0).FahrPlanOverView.FahrtDauer
            ConfigString = ConfigString & "[<Overview>]" & FahrPlan(ScanOver, 0).FahrPlanOverView.Umstiege
        Next ScanOver

        ConfigString = ConfigString & "[<Part>]"

        'Spezial Teil...., dieser teil wird nicht gefiltert...
        'Deshalb so viele tags

        For ScanOver = 1 To FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten Step 1
            ' The trip count follows "[<SpecialGroup>]" directly. After splitting on
            ' "[<SpecialTrip>]", it is element 0 of the group.
            ConfigString = ConfigString & "[<SpecialGroup>]" & FahrPlan(ScanOver, 0).FahrplanMain.AnzahlTrips
            For ScanOver2 = 1 To FahrPlan(ScanOver, 0).FahrplanMain.AnzahlTrips Step 1
                ConfigString = ConfigString & "[<SpecialTrip>]"
                ConfigString = ConfigString & "[<Special>]" & FahrPlan(ScanOver, ScanOver2).FahrplanMain.StartZeit
                ConfigString = ConfigString & "[<Special>]" & FahrPlan(ScanOver, ScanOver2).FahrplanMain.StartPunkt
                ConfigString = ConfigString & "[<Special>]" & FahrPlan(ScanOver, ScanOver2).FahrplanMain.FahrZeugTyp
                ConfigString = ConfigString & "[<Special>]" & FahrPlan(ScanOver, ScanOver2).FahrplanMain.EndZeit
                ConfigString = ConfigString & "[<Special>]" & FahrPlan(ScanOver, ScanOver2).FahrplanMain.EndPunkt
            Next ScanOver2
        Next ScanOver

        ' Removes every LF from the values. After this, the only CRLF pairs are the ones added
        ' next around "[<Part>]", which are exactly what LoadRawFahrplan splits on.
        ConfigString = Replace(ConfigString, vbLf, "")
        ' Example: "...2024[<Part>][<OverviewGroup>]" becomes "...2024", a CRLF, "[<Part>]", a
        ' CRLF, then "[<OverviewGroup>]". The file therefore splits into header,
        ' ErstellterFahrplan, overview and trip sections.
        ConfigString = Replace(ConfigString, "[<Part>]", vbNewLine & "[<Part>]" & vbNewLine)

        ' Without SpecialChars only &nbsp; is removed; the markers contain none, so they stay
        ' intact.
        SaveFile(FilePath, CleanUpHTML(ConfigString))
    End Sub

    ''' <summary>
    ''' Läd den erstellten Fahrplan aus einer Datei
    ''' </summary>
    ''' <param name="FilePath">Der Pfad wo sich die Datei befindet</param>
    Public Sub LoadRawFahrplan(ByVal FilePath As String)
        Dim ScanOver As Byte
        Dim ScanOver2 As Byte
        Dim ConfigString As String = ""

        ' The declared sizes do not matter, since each Split call below replaces these arrays with
        ' a new array of its own length.
        Dim RawString(3) As String
        Dim RawErstellterFahrPlan(11) As String
        Dim RawFahrPlanOverView(64) As String
        Dim RawFahrPlanOverViewSingle(5) As String
        Dim RawFahrplanSpecial(64) As String
        Dim RawFahrplanSpecialTrips(64) As String
        Dim RawFahrplanSpecialSingle(5) As String

        ConfigString = LoadFile(FilePath)

        ' Only files that begin with this header prefix are parsed. Everything else goes to the
        ' message branch.
        If ConfigString.StartsWith("BelbeNo's Fahrplanauskunft") Then
            ' The limit of 4 keeps any further separator inside element 3, so the trip section
            ' stays whole.
            RawString = Split(ConfigString, vbNewLine & "[<Part>]" & vbNewLine, 4)

            '[0] = Config-Source
            '[1] = Erstellter Fahrplan
            '[2] = FahrPlanOverView
            '[3] = Fahrplan

            RawErstellterFahrPlan = Split(RawString(1), "[<ErstellterFahrplan>]", 12)
            ' Index 0 is the empty text before the first marker, so the eleven fields are at
            ' indices 1 to 11. The limit of 12 keeps any extra marker text inside Jahr.
            FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten = RawErstellterFahrPlan(1)
            ErstellterFahrplan.StartOrt = RawErstellterFahrPlan(2)
            ErstellterFahrplan.StartHalteStelle = RawErstellterFahrPlan(3)
            ErstellterFahrplan.EndOrt = RawErstellterFahrPlan(4)
            ErstellterFahrplan.EndHalteStelle = RawErstellterFahrPlan(5)
            ErstellterFahrplan.AbfahrtOrAnkunft = RawErstellterFahrPlan(6)
            ErstellterFahrplan.UhrZeit.Stunden = RawErstellterFahrPlan(7)
            ErstellterFahrplan.UhrZeit.Minuten = RawErstellterFahrPlan(8)
            ErstellterFahrplan.Datum.Tag = RawErstellterFahrPlan(9)
            ErstellterFahrplan.Datum.Monat = RawErstellterFahrPlan(10)
            ErstellterFahrplan.Datum.Jahr = RawErstellterFahrPlan(11)


            ' Element 0 is the empty text before the first group, so connection i is element i.
            ' With the limit of 65, a 65th or later group would stay joined inside element 64.
            RawFahrPlanOverView = Split(RawString(2), "[<OverviewGroup>]", 65)

            '1-5 = Datum, Start, Ende, Dauer, Umstiege

            For ScanOver = 1 To FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten Step 1
                ' Each group splits into an empty element 0 and the five overview values at 1 to
                ' 5, in the order SaveRawFahrplan wrote them.
                RawFahrPlanOverViewSingle = Split(RawFahrPlanOverView(ScanOver), "[<Overview>]", 6)
                FahrPlan(ScanOver, 0).FahrPlanOverView.Datum = RawFahrPlanOverViewSingle(1)
                FahrPlan(ScanOver, 0).FahrPlanOverView.StartZeit = RawFahrPlanOverViewSingle(2)
                FahrPlan(ScanOver, 0).FahrPlanOverView.EndZeit = RawFahrPlanOverViewSingle(3)
                FahrPlan(ScanOver, 0).FahrPlanOverView.FahrtDauer = RawFahrPlanOverViewSingle(4)
                FahrPlan(ScanOver, 0).FahrPlanOverView.Umstiege = RawFahrPlanOverViewSingle(5)
            Next ScanOver

            RawFahrplanSpecial = Split(RawString(3), "[<SpecialGroup>]", 65)

            For ScanOver = 1 To FahrPlan(0, 0).FahrPlanOverView.AnzahlFahrten Step 1
                ' Element 0 is the trip count, and trips 1 to n follow. For a group
                ' "2[<SpecialTrip>]...[<SpecialTrip>]...", element 0 is "2".
                RawFahrplanSpecialTrips = Split(RawFahrplanSpecial(ScanOver), "[<SpecialTrip>]", 65)

                ' Parentheses are trimmed, so both "2" and "(2)" parse. CByte throws on a
                ' non-numeric value or one above 255.
                FahrPlan(ScanOver, 0).FahrplanMain.AnzahlTrips = CByte(RawFahrplanSpecialTrips(0).Trim("("c).Trim(")"c))

                For ScanOver2 = 1 To FahrPlan(ScanOver, 0).FahrplanMain.AnzahlTrips Step 1
                    ' Same scheme as the overview: element 0 is empty and elements 1 to 5 hold
                    ' start time, start point, vehicle type, end time and end point.
                    RawFahrplanSpecialSingle = Split(RawFahrplanSpecialTrips(ScanOver2), "[<Special>]", 6)
                    FahrPlan(ScanOver, ScanOver2).FahrplanMain.StartZeit = RawFahrplanSpecialSingle(1)
                    FahrPlan(ScanOver, ScanOver2).FahrplanMain.StartPunkt = RawFahrplanSpecialSingle(2)
                    FahrPlan(ScanOver, ScanOver2).FahrplanMain.FahrZeugTyp = RawFahrplanSpecialSingle(3)
                    FahrPlan(ScanOver, ScanOver2).FahrplanMain.EndZeit = RawFahrplanSpecialSingle(4)
                    FahrPlan(ScanOver, ScanOver2).FahrplanMain.EndPunkt = RawFahrplanSpecialSingle(5)
                Next ScanOver2
            Next ScanOver

            With frmFahrplan
                ' The form is updated only after all data is parsed, using the same rules as
                ' LoadRawFahrplan2: "dep" selects departure, and trackbar values must be in range.
                If ErstellterFahrplan.AbfahrtOrAnkunft = "dep" Then
                    .chkAbfahrt.Checked = True
                Else
                    .chkAnkunft.Checked = True
                End If

                .cmbStartOrt.Text = ErstellterFahrplan.StartOrt
                .cmbStartHalteStelle.Text = ErstellterFahrplan.StartHalteStelle
                .cmbEndOrt.Text = ErstellterFahrplan.EndOrt
                .cmbEndHalteStelle.Text = ErstellterFahrplan.EndHalteStelle

                .trbStunden.Value = ErstellterFahrplan.UhrZeit.Stunden
                .trbMinuten.Value = ErstellterFahrplan.UhrZeit.Minuten

                .txtZeit.Text = FormatTimeString(.trbStunden.Value, .trbMinuten.Value)

            End With
        Else
            ' A file that starts with "(" and contains the header marker has the layout written by
            ' SaveRawFahrplan2. It is reported as incompatible and is not loaded.
            If ConfigString.StartsWith("(") And InStr(ConfigString, "[<ErstellterFahrplan>]") > 0 Then
                ' TopMost is cleared so the message box can appear above the form. It is set to
                ' True again afterwards, whatever its earlier value was.
                frmFahrplan.TopMost = False
                MsgBox("Fahrplan nicht kompatibel" & vbNewLine & "Bitte neuen erstellen!")
                frmFahrplan.TopMost = True
            Else
                frmFahrplan.TopMost = False
                MsgBox("Das ist kein Fahrplan!")
                frmFahrplan.TopMost = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Speichert Config, Proxy und Letzten Fahrplan
    ''' </summary>
    ''' <remarks>Lädt die Config ebenso neu</remarks>
    Public Sub SaveConfigs()
        ' SaveConfig runs before LoadConfigs rereads the files. SaveLastFahrPlan reads the current
        ' combo texts and the keep flags saved just before it.
        SaveConfig()
        SaveLastFahrPlan()
        LoadConfigs()
    End Sub

    ''' <summary>
    ''' Übertrag die Quicklist in die Config liste
    ''' </summary>
    ''' <param name="Orte">Soll die Liste der Orte in die QuickList</param>
    ''' <param name="HalteStellen">Soll die Liste der HalteStellen in die QuickList</param>
    ''' <remarks>Nur eins von beiden kann übertragen werden</remarks>
    Public Sub QuickListToConfig(Optional ByVal Orte As Boolean = False, Optional ByVal HalteStellen As Boolean = False)
        ' Fills the settings combo without clearing it, so the caller must clear Items first, as
        ' ChangeConfigMenu does in read mode. Orte is tested first, so if both flags are set, only
        ' towns are added.
        Dim ScanOver As Byte
        With frmFahrplan.cmbEinstellungen
            If Orte = True Then
                For ScanOver = 0 To QuickList.StaedteAnzahl - 1
                    ' The list ends at the first empty entry, even if the count is larger.
                    If QuickList.Staedte(ScanOver) = "" Then Exit For
                    .Items.Add(QuickList.Staedte(ScanOver))
                Next ScanOver
            ElseIf HalteStellen = True Then
                For ScanOver = 0 To QuickList.HalteStellenAnzahl - 1

                    ' Stops at the first empty stop name, as the town loop does.
                    If QuickList.HalteStellen(ScanOver) = "" Then Exit For
                    .Items.Add(QuickList.HalteStellen(ScanOver))
                Next ScanOver
            End If
        End With
    End Sub

    ''' <summary>
    ''' Wechselt das Config-Menu
    ''' </summary>
    ''' <param name="TreeViewText">SelectedNode.Text</param>
    ''' <param name="SaveConfig">Soll gespeichert oder gelesen werden</param>
    Public Sub ChangeConfigMenu(ByVal TreeViewText As String, Optional ByVal SaveConfig As Boolean = False)
        ' Called with SaveConfig False, it fills cmbEinstellungen for the chosen node. Called with
        ' True, it stores the combo's text into the matching Config field for the node name passed
        ' in.
        Dim ScanOverString As String
        With frmFahrplan.cmbEinstellungen
            If SaveConfig = False Then
                ' In read mode, the node being shown is recorded and the combo is emptied before
                ' the case fills it again.
                Config.OldFahrPlanNode = TreeViewText
                ' The caption comes from the selected node's Tag, so frmFahrplan.tvwConfig must
                ' have a selected node when this runs in read mode.
                frmFahrplan.lblEinstellungen.Text = frmFahrplan.tvwConfig.SelectedNode.Tag
                .Items.Clear()
            End If

            ' Node texts must match these literals exactly. Unknown text does nothing except, in
            ' read mode, clearing the combo.
            Select Case TreeViewText
                Case "Provider"
                    If SaveConfig = False Then
                        ' DropDownList allows only the listed items. A stored value that matches
                        ' none of them is not shown.
                        .DropDownStyle = ComboBoxStyle.DropDownList
                        .Items.Add("Deutsche Bahn")
                        .Items.Add("VRR.de")
                        .Text = Config.Provider
                    Else
                        ' The combo text is stored as it is. If it is empty, LoadConfig falls back
                        ' to the first listed provider.
                        Config.Provider = .Text
                    End If
                Case "Abfahrtsort Std."
                    If SaveConfig = False Then
                        .DropDownStyle = ComboBoxStyle.DropDown
                        ' Passing True to the first optional parameter adds the town list. The
                        ' named HalteStellen argument in the stop nodes adds stops instead.
                        QuickListToConfig(True)
                        .Text = Config.FahrPlanErstellen.Standard.StartOrt
                    Else
                        Config.FahrPlanErstellen.Standard.StartOrt = .Text
                    End If
                Case "Abfahrtshaltestelle Std."
                    If SaveConfig = False Then
                        .DropDownStyle = ComboBoxStyle.DropDown
                        QuickListToConfig(HalteStellen:=True)
                        .Text = Config.FahrPlanErstellen.Standard.StartHalteStelle
                    Else
                        Config.FahrPlanErstellen.Standard.StartHalteStelle = .Text
                    End If
                Case "Ankunftsort Std."
                    If SaveConfig = False Then
                        .DropDownStyle = ComboBoxStyle.DropDown
                        QuickListToConfig(True)
                        .Text = Config.FahrPlanErstellen.Standard.EndOrt
                    Else
                        Config.FahrPlanErstellen.Standard.EndOrt = .Text
                    End If
                Case "Ankunftshaltestelle Std."
                    If SaveConfig = False Then
                        .DropDownStyle = ComboBoxStyle.DropDown
                        QuickListToConfig(HalteStellen:=True)
                        .Text = Config.FahrPlanErstellen.Standard.EndHalteStelle
                    Else
                        Config.FahrPlanErstellen.Standard.EndHalteStelle = .Text
                    End If
                Case "Abfahrtsort bht."
                    If SaveConfig = False Then
                        .DropDownStyle = ComboBoxStyle.DropDownList
                        .Items.Add("Alten Wert behalten")
                        .Items.Add("Auf Standard zurückgreifen")
                        ' A stored "Keep" is shown as "fall back to the standard". Any other
                        ' stored value is shown as "keep the old value".
                        If Config.FahrPlanErstellen.ConfigKeepSave.LastStartOrt = "Keep" Then
                            .Text = "Auf Standard zurückgreifen"
                        Else
                            .Text = "Alten Wert behalten"
                        End If
                    Else
                        ' Choosing "keep the old value" stores "DontKeep". Any other text,
                        ' including an empty one, stores "Keep", which makes LoadLastFahrPlan and
                        ' SaveLastFahrPlan use the standard default.
                        If .Text = "Alten Wert behalten" Then
                            Config.FahrPlanErstellen.ConfigKeepSave.LastStartOrt = "DontKeep"
                        Else
                            Config.FahrPlanErstellen.ConfigKeepSave.LastStartOrt = "Keep"
                        End If
                    End If
                Case "Abfahrtshaltestelle bht."
                    If SaveConfig = False Then
                        .DropDownStyle = ComboBoxStyle.DropDownList
                        .Items.Add("Alten Wert behalten")
                        .Items.Add("Auf Standard zurückgreifen")
                        If Config.FahrPlanErstellen.ConfigKeepSave.LastStartHalteStelle = "Keep" Then
                            .Text = "Auf Standard zurückgreifen"
                        Else
                            .Text = "Alten Wert behalten"
                        End If
                    Else
                        ' Same mapping as the start town, applied to the start stop flag.
                        If .Text = "Alten Wert behalten" Then
                            Config.FahrPlanErstellen.ConfigKeepSave.LastStartHalteStelle = "DontKeep"
                        Else
                            Config.FahrPlanErstellen.ConfigKeepSave.LastStartHalteStelle = "Keep"
                        End If
                    End If
                Case "Ankunftsort bht."
                    If SaveConfig = False Then
                        .DropDownStyle = ComboBoxStyle.DropDownList
                        .Items.Add("Alten Wert behalten")
                        .Items.Add("Auf Standard zurückgreifen")
                        If Config.FahrPlanErstellen.ConfigKeepSave.LastEndOrt = "Keep" Then
                            .Text = "Auf Standard zurückgreifen"
                        Else
                            .Text = "Alten Wert behalten"
                        End If
                    Else
                        ' Same mapping, applied to the end town flag.
                        If .Text = "Alten Wert behalten" Then
                            Config.FahrPlanErstellen.ConfigKeepSave.LastEndOrt = "DontKeep"
                        Else
                            Config.FahrPlanErstellen.ConfigKeepSave.LastEndOrt = "Keep"
                        End If
                    End If
                Case "Ankunftshaltestelle bht."
                    If SaveConfig = False Then
                        .DropDownStyle = ComboBoxStyle.DropDownList
                        .Items.Add("Alten Wert behalten")
                        .Items.Add("Auf Standard zurückgreifen")
                        If Config.FahrPlanErstellen.ConfigKeepSave.LastEndHalteStelle = "Keep" Then
                            .Text = "Auf Standard zurückgreifen"
                        Else
                            .Text = "Alten Wert behalten"
                        End If
                    Else
                        ' Same mapping, applied to the end stop flag.
                        If .Text = "Alten Wert behalten" Then
                            Config.FahrPlanErstellen.ConfigKeepSave.LastEndHalteStelle = "DontKeep"
                        Else
                            Config.FahrPlanErstellen.ConfigKeepSave.LastEndHalteStelle = "Keep"
                        End If
                    End If
                Case "Abfahrt o. Ankunft"
                    If SaveConfig = False Then
                        .DropDownStyle = ComboBoxStyle.DropDownList
                        .Items.Add("Abfahrt")
                        .Items.Add("Ankunft")
                        .Text = Config.FahrPlanErstellen.AbfahrtOrAnkunft
                    Else
                        Config.FahrPlanErstellen.AbfahrtOrAnkunft = .Text
                    End If
                Case "Template"
                    If SaveConfig = False Then
                        .DropDownStyle = ComboBoxStyle.DropDownList
                        ' The For Each stops at the first entry equal to Nothing. In VB string
                        ' comparison, this is also true for an empty string.
                        For Each ScanOverString In TemplateNames
                            If ScanOverString = Nothing Then Exit For
                            .Items.Add(ScanOverString)
                        Next ScanOverString
                        .Text = Config.TemplateName
                    Else
                        ' TemplatePath and TemplateFile are derived only in LoadConfig, so a
                        ' changed name takes effect there once it runs again.
                        Config.TemplateName = .Text
                    End If
                Case "Proxy Enabled"
                    If SaveConfig = False Then
                        .DropDownStyle = ComboBoxStyle.DropDownList
                        .Items.Add("Nein")
                        .Items.Add("Ja")
                        ' The combo offers only "Nein" and "Ja", so NeedProxy holds one of those
                        ' texts whenever it was set through this menu.
                        .Text = Config.NeedProxy
                    Else
                        Config.NeedProxy = .Text
                    End If
                Case "Proxy URL"
                    If SaveConfig = False Then
                        ' Free-text nodes use DropDown with no items, so any typed value is
                        ' accepted and stored unchanged.
                        .DropDownStyle = ComboBoxStyle.DropDown
                        .Text = Config.ProxyURL
                    Else
                        Config.ProxyURL = .Text
                    End If
                Case "Proxy Port"
                    If SaveConfig = False Then
                        .DropDownStyle = ComboBoxStyle.DropDown
                        .Text = Config.ProxyPort
                    Else
                        Config.ProxyPort = .Text
                    End If
                Case "Proxy Username"
                    If SaveConfig = False Then
                        .DropDownStyle = ComboBoxStyle.DropDown
                        .Text = Config.ProxyUser
                    Else
                        Config.ProxyUser = .Text
                    End If
                Case "Proxy Passwort"
                    If SaveConfig = False Then
                        .DropDownStyle = ComboBoxStyle.DropDown
                        .Text = Config.ProxyPass
                    Else
                        Config.ProxyPass = .Text
                    End If
            End Select
        End With

    End Sub

End Module
