''' <summary>
''' Drives menu navigation on the main form. ChangeMenu records the target in the shared
''' StructureVars.CurrentMenu and calls HideAllMenus to clear the header and push every panel back.
''' It then brings the matching panel forward and shows the buttons that panel needs.
''' CheckButtonClick reads the same CurrentMenu to decide what the check button does, usually moving
''' on through ChangeMenu. Plan creation steps through the Ort, Zeit and Erweitert panels in order,
''' and the file panel returns its chosen path through StructureVars.FavoriteFilePath before going
''' to the timetable view.
''' </summary>
Module MenuFunction

#Region "Change Menus"
    ''' <summary>
    ''' Sets CurrentMenu and shows the matching panel. Back works out the parent from the numeric
    ''' menu code: codes not divisible by 10 step back by 1. Codes divisible by 10 step back by 10,
    ''' and those up to Hilfe (50) return to the main menu. Back on the main menu changes nothing.
    ''' </summary>
    Public Sub ChangeMenu(ByVal ChoosenMenu As StructureVars.MenuTree)
        ' Any value other than Back is taken as is. Back is worked out from the menu currently
        ' shown rather than from a history, so its result depends only on CurrentMenu.
        If ChoosenMenu = StructureVars.MenuTree.Back Then
            If StructureVars.CurrentMenu <> StructureVars.MenuTree.MainMenu Then
                If (StructureVars.CurrentMenu Mod 10) = 0 Then
                    If StructureVars.CurrentMenu <= StructureVars.MenuTree.Hilfe Then
                        StructureVars.CurrentMenu = StructureVars.MenuTree.MainMenu
                    ElseIf StructureVars.CurrentMenu = StructureVars.MenuTree.SelectFile And StructureVars.FavoriteFilePath.Which = "Load" Then
                        StructureVars.CurrentMenu = StructureVars.MenuTree.Favoriten
                    Else : StructureVars.CurrentMenu = StructureVars.CurrentMenu - 10
                    End If
                Else : StructureVars.CurrentMenu = StructureVars.CurrentMenu - 1
                End If
            End If
        Else : StructureVars.CurrentMenu = ChoosenMenu
        End If

        ' Runs after CurrentMenu is settled, so every branch below starts with both buttons hidden
        ' and empty titles. A branch that sets no button leaves it hidden, as with the check
        ' button on Hilfe and both buttons on the main menu.
        HideAllMenus()

        With frmFahrplan
            If StructureVars.CurrentMenu = StructureVars.MenuTree.MainMenu Then
                .mnuName.Text = "Hauptmenü"
                .pnlMenu.BringToFront()
            ElseIf StructureVars.CurrentMenu = StructureVars.MenuTree.FahrPlanErstellenOrt Then
                .mnuName.Text = "Plan erstellen"
                ' Only the three plan-creation steps fill mnuNumber, so every other menu leaves it
                ' empty.
                .mnuNumber.Text = "1 von 3"
                ' SetFahrPlanWindow runs on every entry to step one, including when Back returns
                ' here from step two.
                SetFahrPlanWindow()
                .pnlFahrplanErstellenOrt.BringToFront()
                .picBack.Visible = True
                .picCheck.Visible = True
            ElseIf StructureVars.CurrentMenu = StructureVars.MenuTree.FahrPlanErstellenZeit Then
                .mnuName.Text = "Plan erstellen"
                .mnuNumber.Text = "2 von 3"
                .pnlFahrPlanErstellenZeit.BringToFront()
                .picBack.Visible = True
                .picCheck.Visible = True
            ElseIf StructureVars.CurrentMenu = StructureVars.MenuTree.FahrPlanErstellenErweitert Then
                .mnuName.Text = "Plan erstellen"
                .mnuNumber.Text = "3 von 3"
                .pnlFahrPlanErstellenErweitert.BringToFront()
                .picBack.Visible = True
                .picCheck.Visible = True
            ElseIf StructureVars.CurrentMenu = StructureVars.MenuTree.FahrPlanAnzeigen Then
                .mnuName.Text = "Fahrplan"
                .pnlFahrPlanAnzeigen.BringToFront()
                .picBack.Visible = True
                .picCheck.Visible = True
            ElseIf StructureVars.CurrentMenu = StructureVars.MenuTree.Debug Then
                .mnuName.Text = "Debug"
                .pnlDebug.BringToFront()
                .picBack.Visible = True
                .picCheck.Visible = True
            ElseIf StructureVars.CurrentMenu = StructureVars.MenuTree.Favoriten Then
                .mnuName.Text = "Favoriten"
                .pnlFavoriten.BringToFront()
                .picBack.Visible = True
                .picCheck.Visible = True
            ElseIf StructureVars.CurrentMenu = StructureVars.MenuTree.Einstellungen Then
                .mnuName.Text = "Einstellungen"
                ' Entering settings resets its state: the tree is collapsed and OldFahrPlanNode,
                ' the combo box and the label are cleared, so nothing from a previous visit is
                ' shown.
                .tvwConfig.CollapseAll()
                StructureVars.Config.OldFahrPlanNode = ""
                .cmbEinstellungen.Items.Clear()
                .lblEinstellungen.Text = ""
                .pnlEinstellungen.BringToFront()
                .picBack.Visible = True
                .picCheck.Visible = True
            ElseIf StructureVars.CurrentMenu = StructureVars.MenuTree.Hilfe Then
                .mnuName.Text = "Hilfe"
                .pnlHilfe.BringToFront()
                .picBack.Visible = True
            ElseIf StructureVars.CurrentMenu = StructureVars.MenuTree.SelectFile Then
                ' The file panel sets no title, so the header stays empty from HideAllMenus.
                .pnlSelectFile.BringToFront()
                .picBack.Visible = True
                .picCheck.Visible = True
            End If
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Resets the shared header and buttons and sends every panel back. ChangeMenu calls it before
    ''' raising one panel, so a panel added to the form must also be listed here or it can stay in
    ''' front.
    ''' </summary>
    Public Sub HideAllMenus()
        With frmFahrplan
            .picBack.Visible = False
            .picCheck.Visible = False
            ' SIP is disabled on each menu change, and nothing in this module enables it again.
            .SIP.Enabled = False
            .mnuName.Text = ""
            .mnuNumber.Text = ""
            .pnlMenu.SendToBack()
            .pnlFahrplanErstellenOrt.SendToBack()
            .pnlFahrPlanErstellenZeit.SendToBack()
            .pnlFahrPlanErstellenErweitert.SendToBack()
            .pnlFahrPlanAnzeigen.SendToBack()
            .pnlFavoriten.SendToBack()
            .pnlDebug.SendToBack()
            .pnlEinstellungen.SendToBack()
            .pnlHilfe.SendToBack()
            .pnlSelectFile.SendToBack()
        End With
    End Sub

    ''' <summary>
    ''' Performs the check button's action for the menu in CurrentMenu. Menus not tested here, such
    ''' as the main menu and Hilfe, do nothing.
    ''' </summary>
    Public Sub CheckButtonClick()
        If StructureVars.CurrentMenu = StructureVars.MenuTree.Debug Then
            If UseSocket() = True Then
                GetHTMLData()
            End If
        ElseIf StructureVars.CurrentMenu = StructureVars.MenuTree.FahrPlanErstellenOrt Then
            ChangeMenu(StructureVars.MenuTree.FahrPlanErstellenZeit)
        ElseIf StructureVars.CurrentMenu = StructureVars.MenuTree.FahrPlanErstellenZeit Then
            ChangeMenu(StructureVars.MenuTree.FahrPlanErstellenErweitert)
            ' Calls itself once more. CurrentMenu is now Erweitert, so a single click on step two
            ' also shows step three and builds the plan at once.
            CheckButtonClick()
        ElseIf StructureVars.CurrentMenu = StructureVars.MenuTree.FahrPlanErstellenErweitert Then
            CreateFahrplan()
            With frmFahrplan
                ' The default export name is DatePrint's timestamp, then the plan's date, time and
                ' start and end places. The raw name below uses the same pattern and differs only
                ' by ending in .fps instead of .htm.
                StructureVars.FavoriteFilePath.HTMLFileName = Fahrplanauskunft.OtherFunctions.DatePrint & " " _
                & StructureVars.ErstellterFahrplan.Datum.Tag & "." _
                & StructureVars.ErstellterFahrplan.Datum.Monat & "." _
                & StructureVars.ErstellterFahrplan.Datum.Jahr & " " _
                & StructureVars.ErstellterFahrplan.UhrZeit.Stunden & "." _
                & StructureVars.ErstellterFahrplan.UhrZeit.Minuten & " " _
                & StructureVars.ErstellterFahrplan.StartOrt & "_" _
                & StructureVars.ErstellterFahrplan.StartHalteStelle & "-" _
                & StructureVars.ErstellterFahrplan.EndOrt & "_" _
                & StructureVars.ErstellterFahrplan.EndHalteStelle & ".htm"
                .txtHTMLExportFileName.Text = StructureVars.FavoriteFilePath.HTMLPath & StructureVars.FavoriteFilePath.HTMLFileName
                ' Moving the caret to the end scrolls the box so the file-name part of the long
                ' path is in view.
                .txtHTMLExportFileName.SelectionStart = .txtHTMLExportFileName.Text.Length

                StructureVars.FavoriteFilePath.RawFileName = Fahrplanauskunft.OtherFunctions.DatePrint & " " _
                & StructureVars.ErstellterFahrplan.Datum.Tag & "." _
                & StructureVars.ErstellterFahrplan.Datum.Monat & "." _
                & StructureVars.ErstellterFahrplan.Datum.Jahr & " " _
                & StructureVars.ErstellterFahrplan.UhrZeit.Stunden & "." _
                & StructureVars.ErstellterFahrplan.UhrZeit.Minuten & " " _
                & StructureVars.ErstellterFahrplan.StartOrt & "_" _
                & StructureVars.ErstellterFahrplan.StartHalteStelle & "-" _
                & StructureVars.ErstellterFahrplan.EndOrt & "_" _
                & StructureVars.ErstellterFahrplan.EndHalteStelle & ".fps"
                .txtSaveFileName.Text = StructureVars.FavoriteFilePath.RawPath & StructureVars.FavoriteFilePath.RawFileName
                .txtSaveFileName.SelectionStart = .txtSaveFileName.Text.Length
            End With
        ElseIf StructureVars.CurrentMenu = StructureVars.MenuTree.FahrPlanAnzeigen Then
            ChangeMenu(StructureVars.MenuTree.MainMenu)
        ElseIf StructureVars.CurrentMenu = StructureVars.MenuTree.SelectFile Then
            ' Which records what the file panel was opened for. HTML and Raw store the chosen
            ' folder and name and refresh the matching textbox, while Load reads and shows a saved
            ' plan.
            If StructureVars.FavoriteFilePath.Which = "HTML" Then
                StructureVars.FavoriteFilePath.HTMLFileName = frmFahrplan.txtFileName.Text
                StructureVars.FavoriteFilePath.HTMLPath = frmFahrplan.txtCurrentPath.Text
                frmFahrplan.txtHTMLExportFileName.Text = StructureVars.FavoriteFilePath.HTMLPath & StructureVars.FavoriteFilePath.HTMLFileName
            ElseIf StructureVars.FavoriteFilePath.Which = "Raw" Then
                StructureVars.FavoriteFilePath.RawFileName = frmFahrplan.txtFileName.Text
                StructureVars.FavoriteFilePath.RawPath = frmFahrplan.txtCurrentPath.Text
                frmFahrplan.txtSaveFileName.Text = StructureVars.FavoriteFilePath.RawPath & StructureVars.FavoriteFilePath.RawFileName
            ElseIf StructureVars.FavoriteFilePath.Which = "Load" And frmFahrplan.txtFileName.Text <> "" Then
                ' Path and name are joined with no separator, so txtCurrentPath must already end
                ' in one.
                StructureVars.FavoriteFilePath.LoadFilePath = frmFahrplan.txtCurrentPath.Text & frmFahrplan.txtFileName.Text
                LoadRawFahrplan(StructureVars.FavoriteFilePath.LoadFilePath)
                CompileTemplate("")
            End If
            ' Every case returns to the timetable view, including a Load with an empty file name,
            ' which loads nothing.
            ChangeMenu(StructureVars.MenuTree.FahrPlanAnzeigen)
            frmFahrplan.txtFileName.ReadOnly = False
        ElseIf StructureVars.CurrentMenu = StructureVars.MenuTree.Einstellungen Then
            ' Applies the selected node's value before saving, so the last edit is stored too. With
            ' no node selected there is no edit to apply.
            If Not frmFahrplan.tvwConfig.SelectedNode Is Nothing Then ChangeConfigMenu(frmFahrplan.tvwConfig.SelectedNode.Text, True)
            SaveConfigs()
            MsgBox("Einstellungen gespeichert!", MsgBoxStyle.Information, Nothing)
        End If
    End Sub
End Module
