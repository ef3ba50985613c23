Option Strict On

Module StartUp
    Public Sub SetStartUp()
        'Set App Path
        ' CodeBase is a URI; its LocalPath is the plain file path on Windows and on Mono.
        AppPath = System.IO.Path.GetDirectoryName(New Uri(System.Reflection.[Assembly].GetExecutingAssembly().GetName().CodeBase).LocalPath)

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
