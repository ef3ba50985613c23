''' <summary>
''' Checks start-up and the settings screen. Start-up fills the form's lists, its defaults and the
''' about text. In the settings tree, a value is picked by selecting a node in tvwConfig and typing
''' into cmbEinstellungen, and it goes into StructureVars.Config at once. SaveConfigs writes the
''' values to config.cfg, proxy.cfg and lastFahrplan.txt under Config, and LoadConfigs reads them
''' back. The back button drops unsaved values by reloading the files.
''' </summary>
Public Class StartAndSettingsTests
    <Fact>
    Public Sub StartUpFillsTheMainWindow()
        ' Fresh has already run the start-up once; calling SetStartUp again points AppPath back at
        ' the exe folder, as the next assertion checks.
        Fresh()
        SetStartUp()
        Assert.Equal(ExeFolder, StructureVars.AppPath)
        Assert.Equal("Hauptmenü", Form.mnuName.Text)
        Assert.Equal(StructureVars.MenuTree.MainMenu, StructureVars.CurrentMenu)
        Assert.Contains("Düsseldorf", Form.cmbStartOrt.Items.Cast(Of String)())
        Assert.Contains("Vohwinkel", Form.cmbEndHalteStelle.Items.Cast(Of String)())
        Assert.Equal("Wuppertal", Form.cmbStartOrt.Text)
        Assert.Equal("Düsseldorf", Form.cmbEndOrt.Text)
        ' The template list is built with Default first.
        Assert.Equal("Default", StructureVars.TemplateNames(0))
        Assert.Contains("v" & StructureVars.Version, Form.txtAbout.Text)
    End Sub
End Class

Public Class SettingsTests
    ''' <summary>Selects a node of the settings tree, which raises AfterSelect, then picks a value.</summary>
    Private Shared Sub Choose(ByVal node As String, Optional ByVal value As String = Nothing)
        ' The value is typed only after the selection, so it goes to that node and not to the one
        ' selected before.
        Form.tvwConfig.SelectedNode = FindNode(Form.tvwConfig.Nodes, node)
        If value IsNot Nothing Then Form.cmbEinstellungen.Text = value
    End Sub

    ''' <summary>
    ''' Searches depth-first and returns the first node in pre-order with matching text, or Nothing
    ''' when no node matches.
    ''' </summary>
    Private Shared Function FindNode(ByVal nodes As TreeNodeCollection, ByVal text As String) As TreeNode
        For Each node As TreeNode In nodes
            If node.Text = text Then Return node
            Dim found As TreeNode = FindNode(node.Nodes, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub SettingsAreSavedAndReadBack()
        Dim folder As String = Fresh()
        ClickOn(Form.picMenu3)
        Choose("Provider", "VRR.de")
        Choose("Abfahrtsort Std.", "Essen")
        Choose("Ankunftshaltestelle Std.", "Rathaus")
        Choose("Abfahrtsort bht.", "Auf Standard zurückgreifen")
        Choose("Abfahrt o. Ankunft", "Ankunft")
        Choose("Template", "Default")
        Assert.Contains("Default", Form.cmbEinstellungen.Items.Cast(Of String)())
        Choose("Proxy Enabled", "Ja")
        Choose("Proxy URL", "127.0.0.1")
        Choose("Proxy Port", "3128")
        Choose("Proxy Username", "anna")
        Choose("Proxy Passwort", "geheim")
        Form.cmbStartOrt.Text = "Hagen"
        Form.cmbEndOrt.Text = "Solingen"

        ' The check button's steps, short of its message box.
        ChangeConfigMenu(Form.tvwConfig.SelectedNode.Text, True)
        SaveConfigs()

        ' Line order is four keep flags, then arrival or departure, the standard start place and
        ' stop, the end place and stop, the template and the provider. Choosing the fallback for
        ' the start place shows as the first flag, Keep, and Hbf stays as the default stop.
        Assert.Equal(New String() {"Keep", "DontKeep", "DontKeep", "DontKeep", "Ankunft", "Essen", "Hbf", "Düsseldorf", "Rathaus", "Default", "VRR.de"}, Lines(folder & "\Config\config.cfg"))
        Assert.Equal(New String() {"Ja", "127.0.0.1", "3128", "anna", "geheim"}, Lines(folder & "\Config\proxy.cfg"))
        ' The kept flag writes the standard start place as the last one; the end place is the form's.
        Assert.Equal(New String() {"Essen", "Hbf", "Solingen", "Hbf"}, Lines(folder & "\Config\lastFahrplan.txt"))

        ' With Config cleared, every value checked below must come from the files.
        StructureVars.Config = Nothing
        LoadConfigs()
        Assert.Equal("VRR.de", StructureVars.Config.Provider)
        Assert.Equal("Essen", StructureVars.Config.FahrPlanErstellen.LastStartOrt)
        Assert.Equal("Solingen", StructureVars.Config.FahrPlanErstellen.LastEndOrt)
        ' TemplateFile is built from AppPath, Templates\HTML, the template name and template.htm.
        Assert.Equal(folder & "\Templates\HTML\Default\template.htm", StructureVars.Config.TemplateFile)
        Assert.Equal("geheim", StructureVars.Config.ProxyPass)

        ' Shown again, each node offers the saved value.
        ClickOn(Form.picMenu3)
        ' Without a value, Choose only selects, so the combo shows what was stored.
        Choose("Abfahrtsort bht.")
        Assert.Equal("Auf Standard zurückgreifen", Form.cmbEinstellungen.Text)
        Choose("Proxy Port")
        Assert.Equal("3128", Form.cmbEinstellungen.Text)
    End Sub

    <Fact>
    Public Sub BackLeavesTheSettingsUnsaved()
        Fresh()
        ClickOn(Form.picMenu3)
        Choose("Provider", "VRR.de")
        Choose("Proxy URL", "127.0.0.1")
        ' The provider is already in Config before any save.
        Assert.Equal("VRR.de", StructureVars.Config.Provider)
        ClickOn(Form.picBack)
        Assert.Equal(StructureVars.MenuTree.MainMenu, StructureVars.CurrentMenu)
        ' Back reloads the files, so the shipped defaults return: Deutsche Bahn and an empty proxy
        ' URL.
        Assert.Equal("Deutsche Bahn", StructureVars.Config.Provider)
        Assert.Equal("", StructureVars.Config.ProxyURL)
    End Sub
End Class
