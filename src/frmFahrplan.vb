''' <summary>
''' Main window that starts the program, runs a menu-driven interface and forwards picture-button
''' clicks to ChangeMenu, swapping each button's image while it is pressed. Route fields, hour and
''' minute trackbars and the calendar fill txtZeit and the shared TempDate. One file browser
''' (lstFileList, txtCurrentPath, cmbFileType) serves three uses, chosen by FavoriteFilePath.Which:
''' naming an HTML export, naming a raw save, or picking a file to load. Each caller sets the filter
''' list, the read-only state and Which before switching to MenuTree.SelectFile. Saving and
''' exporting join the stored path and file name directly.
''' </summary>
Public Class frmFahrplan

    Inherits System.Windows.Forms.Form

    Public Shared Sub Main()
        ' Passes the form's default instance, so the message loop runs until that form closes or
        ' Application.Exit is called from picMenu6.
        Application.Run(frmFahrplan)
    End Sub

    Private Sub frmFahrplan_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        Me.Focus()

    End Sub

    Private Sub frmFahrplan_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' SetStartUp runs before the title is built, and the title is assembled from the shared
        ' Version value.
        SetStartUp()
        Me.Text = "Belbeno's Fahrplanauskunft v" & Version
    End Sub

    ''' <summary>
    ''' Each picture button shows imgThumbButtonDown or imgMenuButtonDown while the mouse is held
    ''' and gets its own image back on MouseUp. The pairs below differ only in the control and the
    ''' image they restore.
    ''' </summary>
    Private Sub picCheck_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picCheck.MouseDown
        picCheck.Image = imgThumbButtonDown
    End Sub

    Private Sub picCheck_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picCheck.MouseUp
        picCheck.Image = imgThumbButtonCheck
    End Sub

    Private Sub picBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picBack.Click
        ' LoadConfigs runs only when Back is pressed from the Einstellungen menu, and it runs
        ' before ChangeMenu switches away.
        If CurrentMenu = MenuTree.Einstellungen Then LoadConfigs()
        ChangeMenu(MenuTree.Back)
    End Sub

    Private Sub picBack_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picBack.MouseDown
        picBack.Image = imgThumbButtonDown
    End Sub

    Private Sub picBack_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picBack.MouseUp
        picBack.Image = imgThumbButtonBack
    End Sub

    Private Sub picMenu1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMenu1.Click
        ChangeMenu(MenuTree.FahrPlanErstellenOrt)
    End Sub

    Private Sub picMenu1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMenu1.MouseDown
        picMenu1.Image = imgMenuButtonDown
    End Sub

    Private Sub picMenu1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMenu1.MouseUp
        picMenu1.Image = imgMenuButtonFahrplanErstellen
    End Sub

    Private Sub picMenu2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMenu2.Click
        ChangeMenu(MenuTree.Favoriten)
    End Sub

    Private Sub picMenu2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMenu2.MouseDown
        picMenu2.Image = imgMenuButtonDown
    End Sub

    Private Sub picMenu2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMenu2.MouseUp
        picMenu2.Image = imgMenuButtonFavoriten
    End Sub

    Private Sub picMenu3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMenu3.Click
        ChangeMenu(MenuTree.Einstellungen)
    End Sub

    Private Sub picMenu3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMenu3.MouseDown
        picMenu3.Image = imgMenuButtonDown
    End Sub

    Private Sub picMenu3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMenu3.MouseUp
        picMenu3.Image = imgMenuButtonEinstellungen
    End Sub
    Private Sub picMenu4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMenu4.Click
        ChangeMenu(MenuTree.Debug)
    End Sub
    Private Sub picMenu4_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMenu4.MouseDown
        picMenu4.Image = imgMenuButtonDown
    End Sub

    Private Sub picMenu4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMenu4.MouseUp
        picMenu4.Image = imgMenuButtonUp
    End Sub
    Private Sub picMenu5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMenu5.Click
        ChangeMenu(MenuTree.Hilfe)
    End Sub
    Private Sub picMenu5_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMenu5.MouseDown
        picMenu5.Image = imgMenuButtonDown
    End Sub

    Private Sub picMenu5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMenu5.MouseUp
        picMenu5.Image = imgMenuButtonHelp
    End Sub
    Private Sub picMenu6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMenu6.Click
        ' Application.Exit ends the message loop started in Main and closes all open forms of the
        ' application.
        Application.Exit()
    End Sub
    Private Sub picMenu6_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMenu6.MouseDown
        picMenu6.Image = imgMenuButtonDown
    End Sub

    Private Sub picMenu6_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMenu6.MouseUp
        picMenu6.Image = imgMenuButtonExit
    End Sub


    Private Sub picCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picCheck.Click
        CheckButtonClick()
    End Sub

    Private Sub frmFahrplan_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Up Then

        End If
        If e.KeyCode = Keys.Down Then

        End If
        If e.KeyCode = Keys.Left Then

        End If
        If e.KeyCode = Keys.Right Then

        End If
        If e.KeyCode = Keys.Return Then

        End If

    End Sub

#Region "Fahrpläne"

#Region "Fahrplanerstellung"

    ''' <summary>
    ''' The four values go into locals first because assigning one combo box from another directly
    ''' would overwrite a value still needed. With start "A"/"X" and end "B"/"Y", the result is
    ''' start "B"/"Y" and end "A"/"X".
    ''' </summary>
    Private Sub btnBackRide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackRide.Click
        Dim StartOrt, StartHalte, EndOrt, EndHalte As String
        StartOrt = cmbStartOrt.Text
        StartHalte = cmbStartHalteStelle.Text
        EndOrt = cmbEndOrt.Text
        EndHalte = cmbEndHalteStelle.Text
        cmbStartOrt.Text = EndOrt
        cmbStartHalteStelle.Text = EndHalte
        cmbEndOrt.Text = StartOrt
        cmbEndHalteStelle.Text = StartHalte
    End Sub

    ''' <summary>
    ''' Fills all four route fields from the stored defaults, replacing whatever the user typed.
    ''' </summary>
    Private Sub btnDefaultFahrPlan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDefaultFahrPlan.Click
        cmbStartOrt.Text = Config.FahrPlanErstellen.Standard.StartOrt
        cmbStartHalteStelle.Text = Config.FahrPlanErstellen.Standard.StartHalteStelle
        cmbEndOrt.Text = Config.FahrPlanErstellen.Standard.EndOrt
        cmbEndHalteStelle.Text = Config.FahrPlanErstellen.Standard.EndHalteStelle
    End Sub

    ''' <summary>
    ''' Both handlers rebuild the text from both trackbars, so moving either one keeps txtZeit in
    ''' step with the pair.
    ''' </summary>
    Private Sub trbStunden_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trbStunden.ValueChanged
        txtZeit.Text = FormatTimeString(trbStunden.Value, trbMinuten.Value)
    End Sub

    Private Sub trbMinuten_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trbMinuten.ValueChanged
        txtZeit.Text = FormatTimeString(trbStunden.Value, trbMinuten.Value)
    End Sub

    Private Sub btnSetTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetTime.Click
        ' Setting Value outside a trackbar's Minimum–Maximum throws, so trbStunden must span 0–23
        ' and trbMinuten 0–59.
        trbStunden.Value = Date.Now.Hour
        trbMinuten.Value = Date.Now.Minute
        ' ValueChanged fires only when a value actually changes, so this line sets the text even
        ' when the bars already showed the current time.
        txtZeit.Text = FormatTimeString(trbStunden.Value, trbMinuten.Value)
    End Sub

    Private Sub cmbStartOrt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStartOrt.GotFocus
        ' SIP.Enabled is switched on while any of the four route combo boxes has focus and
        ' switched off when the panel itself takes focus.
        SIP.Enabled = True
    End Sub

    Private Sub cmbStartHalteStelle_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStartHalteStelle.GotFocus
        SIP.Enabled = True
    End Sub

    Private Sub cmbEndOrt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEndOrt.GotFocus
        SIP.Enabled = True
    End Sub

    Private Sub cmbEndHalteStelle_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEndHalteStelle.GotFocus
        SIP.Enabled = True
    End Sub

    Private Sub pnlFahrplanErstellenOrt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlFahrplanErstellenOrt.GotFocus
        SIP.Enabled = False
    End Sub

#End Region

#Region "Einstellungen"
    Private Sub tvwConfig_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwConfig.AfterSelect
        ' The node recorded in Config.OldFahrPlanNode is passed with True first, then the newly
        ' selected node's text with False.
        ChangeConfigMenu(Config.OldFahrPlanNode, True)
        ChangeConfigMenu(tvwConfig.SelectedNode.Text, False)
    End Sub

#End Region

#End Region

#Region "Debug"

#End Region

#Region "FahrplanAnzeigen"
    Private Sub txtHTMLExportFileName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtHTMLExportFileName.KeyUp
        ' Pressing Enter puts a CR LF pair into the box. Removing it shortens the text by two
        ' characters, so the caret is moved back by two. For example, "abc" plus Enter gives caret
        ' 5, which becomes caret 3 after "abc" is restored.
        If InStr(txtHTMLExportFileName.Text, vbCrLf) Then
            Dim cursorPosition As Integer = txtHTMLExportFileName.SelectionStart

            txtHTMLExportFileName.Text = Replace(txtHTMLExportFileName.Text, vbCrLf, "")
            txtHTMLExportFileName.SelectionStart = cursorPosition - 2
        End If
    End Sub

    Private Sub txtSaveFileName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSaveFileName.KeyUp
        If InStr(txtSaveFileName.Text, vbCrLf) Then
            Dim cursorPosition As Integer = txtSaveFileName.SelectionStart

            txtSaveFileName.Text = Replace(txtSaveFileName.Text, vbCrLf, "")
            txtSaveFileName.SelectionStart = cursorPosition - 2
        End If
    End Sub

    Private Sub btnHTMLExportPath_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHTMLExportPath.Click
        ' The name box is editable and the filter is only "*.*". The current HTML file name is
        ' preset, and the listing starts at the Save folder under AppPath.
        txtFileName.Text = ""
        txtFileName.ReadOnly = False
        cmbFileType.Items.Clear()
        cmbFileType.Items.Add("*.*")
        cmbFileType.Text = "*.*"
        txtFileName.Text = FavoriteFilePath.HTMLFileName
        SetUpDirList(AppPath & "\Save\", cmbFileType.Text)
        ' Which is set to "HTML" before the menu changes, so the shared browser knows which target
        ' the chosen name belongs to.
        FavoriteFilePath.Which = "HTML"
        ChangeMenu(MenuTree.SelectFile)
    End Sub

    Private Sub btnSavePath_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSavePath.Click
        txtFileName.Text = ""
        txtFileName.ReadOnly = False
        cmbFileType.Items.Clear()
        cmbFileType.Items.Add("*.fps")
        cmbFileType.Items.Add("*.*")
        ' For raw saves, "*.fps" is preselected and "*.*" is offered as a second filter. Which is
        ' set to "Raw".
        cmbFileType.Text = "*.fps"
        txtFileName.Text = FavoriteFilePath.RawFileName
        SetUpDirList(AppPath & "\Save\", cmbFileType.Text)
        FavoriteFilePath.Which = "Raw"
        ChangeMenu(MenuTree.SelectFile)
    End Sub

    Private Sub btnExportHTML_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExportHTML.Click
        ' Path and name are joined with no separator in between, so HTMLPath must already end with
        ' "\". The message appears only after CompileTemplate returns.
        CompileTemplate(FavoriteFilePath.HTMLPath & FavoriteFilePath.HTMLFileName)
        MsgBox("Datei gespeichert unter:" & vbCrLf & FavoriteFilePath.HTMLPath & FavoriteFilePath.HTMLFileName)
    End Sub

    Private Sub btnSaveFahrplan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveFahrplan.Click
        ' As with the HTML export, RawPath must end with "\" because it is joined directly to
        ' RawFileName.
        SaveRawFahrplan(FavoriteFilePath.RawPath & FavoriteFilePath.RawFileName)
        MsgBox("Datei gespeichert unter:" & vbCrLf & FavoriteFilePath.RawPath & FavoriteFilePath.RawFileName)
    End Sub

#End Region

    Public Sub mcaDatum_DateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles mcaDatum.DateChanged
        ' Only e.Start is read, so for a range selection just the first day is stored into
        ' TempDate.
        TempDate.Tag = e.Start.Day
        TempDate.Monat = e.Start.Month
        TempDate.Jahr = e.Start.Year
    End Sub

    Private Sub btnLastFahrPlan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLastFahrPlan.Click
        ' The fixed file Temp\lastfahrplan.fps is loaded and compiled with an empty target name
        ' before the display menu is shown. Loading must come first so the compile works on the
        ' loaded data.
        LoadRawFahrplan(AppPath & "\Temp\lastfahrplan.fps")
        CompileTemplate("")
        ChangeMenu(MenuTree.FahrPlanAnzeigen)
    End Sub

    Private Sub btnFahrPlanFileLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFahrPlanFileLoad.Click
        txtFileName.Text = ""
        cmbFileType.Items.Clear()
        cmbFileType.Items.Add("*.fps")
        cmbFileType.Items.Add("*.*")
        cmbFileType.Text = "*.fps"
        ' In load mode the name box is read-only, so a file name can only come from clicking an
        ' entry in lstFileList.
        txtFileName.ReadOnly = True
        SetUpDirList(AppPath & "\Save\", cmbFileType.Text)
        FavoriteFilePath.Which = "Load"
        ChangeMenu(MenuTree.SelectFile)
    End Sub

    Private Sub txtCurrentPath_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCurrentPath.KeyUp

    End Sub

    Private Sub lstFileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFileList.SelectedIndexChanged
        Dim tmpSelectedPath As String
        ' List entries follow one scheme: "[\]" jumps to the root, "[..]" goes up a level, other
        ' bracketed entries are folders, and anything else is a file.
        Select Case lstFileList.SelectedItem
            Case "[\]"
                SetUpDirList("\", cmbFileType.Text)
                Exit Sub
            Case "[..]"
                ' Only paths longer than two characters go up a level. For example, "\Save\" loses
                ' its trailing "\" to give "\Save", InStrRev finds "\" at 1, and the result is
                ' "\". The root "\" itself is left as it is. A "/" from a Mono path counts as "\" too.
                If Len(txtCurrentPath.Text) > 2 Then
                    tmpSelectedPath = Mid$(txtCurrentPath.Text, 1, Len(txtCurrentPath.Text) - 1)
                    txtCurrentPath.Text = Mid$(tmpSelectedPath, 1, InStrRev(tmpSelectedPath.Replace("/", "\"), "\"))
                    SetUpDirList(txtCurrentPath.Text, cmbFileType.Text)
                End If
                Exit Sub
        End Select
        ' A bracketed entry is a folder. Mid$ drops the first and last characters, so "[Bilder]"
        ' (length 8) gives Mid$(…, 2, 6) = "Bilder". In "\Save\" this opens "\Save\Bilder\", and
        ' the trailing "\" is what the "[..]" branch relies on.
        If Mid$(lstFileList.SelectedItem, 1, 1) = "[" Then
            SetUpDirList(txtCurrentPath.Text & Mid$(lstFileList.SelectedItem, 2, Len(lstFileList.SelectedItem) - 2) & "\", cmbFileType.Text)
        Else
            ' Selecting a file only copies its name into txtFileName and leaves the current folder
            ' unchanged.
            txtFileName.Text = lstFileList.SelectedItem
            Exit Sub
        End If

    End Sub

    Private Sub cmbFileType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFileType.SelectedIndexChanged
        ' Changing the filter lists the same folder again with the new pattern.
        SetUpDirList(txtCurrentPath.Text, cmbFileType.Text)
    End Sub

    Private Sub txtFileName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFileName.KeyUp
        ' Same Enter-stripping as the export and save name boxes, with the caret moved back two
        ' characters to match the removed CR LF pair.
        If InStr(txtFileName.Text, vbCrLf) Then
            Dim cursorPosition As Integer = txtFileName.SelectionStart

            txtFileName.Text = Replace(txtFileName.Text, vbCrLf, "")
            txtFileName.SelectionStart = cursorPosition - 2
        End If
    End Sub

End Class
