Option Strict On

Module StartUp
    Private I As Integer

    Public Sub SetStartUp()
        'Set App Path
        AppPath = System.IO.Path.GetDirectoryName(System.Reflection.[Assembly].GetExecutingAssembly().GetName().CodeBase)
        ' CodeBase is a URI, so GetDirectoryName leaves a "file:\" prefix; it is cut off to get a
        ' plain directory path.
        If AppPath.StartsWith("file:\") = True Then AppPath = AppPath.Substring(6)

        'Load Configs
        LoadConfigs()

        'Load Quick Select Data
        LoadQuickSelectData()

        'Load Templates for Config
        SetUpTemplateList()

        'Get Starting Datas
        SetAnalysingVars()
        SetServerVars()
        SetTemplateVars()
        SetOtherVars()

        'Windows SIP Bug
        MonthControlFix()

        'Set Form Control ...
        StartUpFunctions.SetFahrPlanWindow()
        ' Shows the main menu only after the window has been set up.
        MenuFunction.ChangeMenu(StructureVars.MenuTree.MainMenu)

        'Pics
        PicsToVars()
        PicsToControls()

        frmFahrplan.txtAbout.Text = "Fahrplanauskunft v" & StructureVars.Version & vbNewLine & "by BelbeNo... :)"
    End Sub
End Module
