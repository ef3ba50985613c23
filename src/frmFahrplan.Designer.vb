<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFahrplan
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFahrplan))
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Main")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Provider")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Fahrpläne")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Erstellung")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Standards")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Abfahrtsort Std.")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Abfahrtshaltestelle Std.")
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Ankunftsort Std.")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Ankunftshaltestelle Std.")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Werte behalten")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Abfahrtsort bht.")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Abfahrtshaltestelle bht.")
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Ankunftsort bht.")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Ankunftshaltestelle bht.")
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Anderes")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Abfahrt o. Ankunft")
        Dim TreeNode25 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Anzeige")
        Dim TreeNode26 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Template")
        Dim TreeNode27 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Proxy")
        Dim TreeNode28 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Proxy Enabled")
        Dim TreeNode29 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Proxy URL")
        Dim TreeNode30 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Proxy Port")
        Dim TreeNode31 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Proxy Username")
        Dim TreeNode32 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Proxy Passwort")
        Me.picBack = New System.Windows.Forms.PictureBox
        Me.picCheck = New System.Windows.Forms.PictureBox
        Me.imgButtonList = New System.Windows.Forms.ImageList
        Me.lblButtonBackground = New System.Windows.Forms.Label
        Me.imgMenu = New System.Windows.Forms.ImageList
        Me.pnlMenu = New System.Windows.Forms.Panel
        Me.picMenu6 = New System.Windows.Forms.PictureBox
        Me.picMenu4 = New System.Windows.Forms.PictureBox
        Me.picMenu5 = New System.Windows.Forms.PictureBox
        Me.picMenu3 = New System.Windows.Forms.PictureBox
        Me.picMenu2 = New System.Windows.Forms.PictureBox
        Me.picMenu1 = New System.Windows.Forms.PictureBox
        Me.pnlFavoriten = New System.Windows.Forms.Panel
        Me.btnFahrPlanFileLoad = New System.Windows.Forms.Button
        Me.btnLastFahrPlan = New System.Windows.Forms.Button
        Me.pnlEinstellungen = New System.Windows.Forms.Panel
        Me.tvwConfig = New System.Windows.Forms.TreeView
        Me.pnlEinstellungsInfo = New System.Windows.Forms.Panel
        Me.cmbEinstellungen = New System.Windows.Forms.ComboBox
        Me.lblEinstellungen = New System.Windows.Forms.Label
        Me.pnlHilfe = New System.Windows.Forms.Panel
        Me.tabHelpContainer = New System.Windows.Forms.TabControl
        Me.tabHelp = New System.Windows.Forms.TabPage
        Me.txtHelp = New System.Windows.Forms.TextBox
        Me.tabAbout = New System.Windows.Forms.TabPage
        Me.txtAbout = New System.Windows.Forms.TextBox
        Me.pnlDebug = New System.Windows.Forms.Panel
        Me.tabDebug = New System.Windows.Forms.TabControl
        Me.tabDebugText = New System.Windows.Forms.TabPage
        Me.txtDebug = New System.Windows.Forms.TextBox
        Me.tabDebugHTML = New System.Windows.Forms.TabPage
        Me.webDebug = New System.Windows.Forms.WebBrowser
        Me.pnlFahrplanErstellenOrt = New System.Windows.Forms.Panel
        Me.btnDefaultFahrPlan = New System.Windows.Forms.Button
        Me.cmbEndHalteStelle = New System.Windows.Forms.ComboBox
        Me.cmbEndOrt = New System.Windows.Forms.ComboBox
        Me.cmbStartHalteStelle = New System.Windows.Forms.ComboBox
        Me.cmbStartOrt = New System.Windows.Forms.ComboBox
        Me.btnBackRide = New System.Windows.Forms.Button
        Me.lblEndHalteStelle = New System.Windows.Forms.Label
        Me.lblEndOrt = New System.Windows.Forms.Label
        Me.lblStartHalteStelle = New System.Windows.Forms.Label
        Me.lblStartOrt = New System.Windows.Forms.Label
        Me.pnlFahrPlanErstellenZeit = New System.Windows.Forms.Panel
        Me.chkAnkunft = New System.Windows.Forms.RadioButton
        Me.chkAbfahrt = New System.Windows.Forms.RadioButton
        Me.mcaDatum = New System.Windows.Forms.MonthCalendar
        Me.btnSetTime = New System.Windows.Forms.Button
        Me.txtZeit = New System.Windows.Forms.TextBox
        Me.trbMinuten = New System.Windows.Forms.TrackBar
        Me.trbStunden = New System.Windows.Forms.TrackBar
        Me.SIP = New Microsoft.WindowsCE.Forms.InputPanel(Me.components)
        Me.mnuContainer = New System.Windows.Forms.MainMenu
        Me.mnuName = New System.Windows.Forms.MenuItem
        Me.mnuNumber = New System.Windows.Forms.MenuItem
        Me.pnlFahrPlanAnzeigen = New System.Windows.Forms.Panel
        Me.tabFahrPlanAnzeige = New System.Windows.Forms.TabControl
        Me.tabFahrplanHTML = New System.Windows.Forms.TabPage
        Me.webFahrPlanAnzeigen = New System.Windows.Forms.WebBrowser
        Me.tabFahrplanTree = New System.Windows.Forms.TabPage
        Me.tvwFahrplanAnzeigen = New System.Windows.Forms.TreeView
        Me.tabFahrplanSave = New System.Windows.Forms.TabPage
        Me.btnSaveFavorite = New System.Windows.Forms.Button
        Me.btnSavePath = New System.Windows.Forms.Button
        Me.btnSaveFahrplan = New System.Windows.Forms.Button
        Me.txtSaveFileName = New System.Windows.Forms.TextBox
        Me.btnHTMLExportPath = New System.Windows.Forms.Button
        Me.btnExportHTML = New System.Windows.Forms.Button
        Me.txtHTMLExportFileName = New System.Windows.Forms.TextBox
        Me.pnlFahrPlanErstellenErweitert = New System.Windows.Forms.Panel
        Me.pnlSelectFile = New System.Windows.Forms.Panel
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.cmbFileType = New System.Windows.Forms.ComboBox
        Me.lstFileList = New System.Windows.Forms.ListBox
        Me.txtCurrentPath = New System.Windows.Forms.TextBox
        Me.pnlMenu.SuspendLayout()
        Me.pnlFavoriten.SuspendLayout()
        Me.pnlEinstellungen.SuspendLayout()
        Me.pnlEinstellungsInfo.SuspendLayout()
        Me.pnlHilfe.SuspendLayout()
        Me.tabHelpContainer.SuspendLayout()
        Me.tabHelp.SuspendLayout()
        Me.tabAbout.SuspendLayout()
        Me.pnlDebug.SuspendLayout()
        Me.tabDebug.SuspendLayout()
        Me.tabDebugText.SuspendLayout()
        Me.tabDebugHTML.SuspendLayout()
        Me.pnlFahrplanErstellenOrt.SuspendLayout()
        Me.pnlFahrPlanErstellenZeit.SuspendLayout()
        Me.pnlFahrPlanAnzeigen.SuspendLayout()
        Me.tabFahrPlanAnzeige.SuspendLayout()
        Me.tabFahrplanHTML.SuspendLayout()
        Me.tabFahrplanTree.SuspendLayout()
        Me.tabFahrplanSave.SuspendLayout()
        Me.pnlSelectFile.SuspendLayout()
        Me.SuspendLayout()
        '
        'picBack
        '
        Me.picBack.Location = New System.Drawing.Point(10, 250)
        Me.picBack.Name = "picBack"
        Me.picBack.Size = New System.Drawing.Size(100, 40)
        Me.picBack.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'picCheck
        '
        Me.picCheck.Location = New System.Drawing.Point(130, 250)
        Me.picCheck.Name = "picCheck"
        Me.picCheck.Size = New System.Drawing.Size(100, 40)
        Me.picCheck.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'imgButtonList
        '
        Me.imgButtonList.ImageSize = New System.Drawing.Size(100, 40)
        Me.imgButtonList.Images.Clear()
        Me.imgButtonList.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.imgButtonList.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.imgButtonList.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        '
        'lblButtonBackground
        '
        Me.lblButtonBackground.BackColor = System.Drawing.Color.LightGray
        Me.lblButtonBackground.Location = New System.Drawing.Point(0, 243)
        Me.lblButtonBackground.Name = "lblButtonBackground"
        Me.lblButtonBackground.Size = New System.Drawing.Size(240, 51)
        '
        'imgMenu
        '
        Me.imgMenu.ImageSize = New System.Drawing.Size(110, 70)
        Me.imgMenu.Images.Clear()
        Me.imgMenu.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.imgMenu.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.imgMenu.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.imgMenu.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.imgMenu.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.imgMenu.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        Me.imgMenu.Images.Add(CType(resources.GetObject("resource9"), System.Drawing.Image))
        '
        'pnlMenu
        '
        Me.pnlMenu.BackColor = System.Drawing.Color.LightGray
        Me.pnlMenu.Controls.Add(Me.picMenu6)
        Me.pnlMenu.Controls.Add(Me.picMenu4)
        Me.pnlMenu.Controls.Add(Me.picMenu5)
        Me.pnlMenu.Controls.Add(Me.picMenu3)
        Me.pnlMenu.Controls.Add(Me.picMenu2)
        Me.pnlMenu.Controls.Add(Me.picMenu1)
        Me.pnlMenu.Location = New System.Drawing.Point(0, 0)
        Me.pnlMenu.Name = "pnlMenu"
        Me.pnlMenu.Size = New System.Drawing.Size(240, 243)
        '
        'picMenu6
        '
        Me.picMenu6.Location = New System.Drawing.Point(125, 165)
        Me.picMenu6.Name = "picMenu6"
        Me.picMenu6.Size = New System.Drawing.Size(110, 70)
        Me.picMenu6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'picMenu4
        '
        Me.picMenu4.Location = New System.Drawing.Point(125, 85)
        Me.picMenu4.Name = "picMenu4"
        Me.picMenu4.Size = New System.Drawing.Size(110, 70)
        Me.picMenu4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'picMenu5
        '
        Me.picMenu5.Location = New System.Drawing.Point(5, 165)
        Me.picMenu5.Name = "picMenu5"
        Me.picMenu5.Size = New System.Drawing.Size(110, 70)
        Me.picMenu5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'picMenu3
        '
        Me.picMenu3.Location = New System.Drawing.Point(5, 85)
        Me.picMenu3.Name = "picMenu3"
        Me.picMenu3.Size = New System.Drawing.Size(110, 70)
        Me.picMenu3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'picMenu2
        '
        Me.picMenu2.Location = New System.Drawing.Point(125, 5)
        Me.picMenu2.Name = "picMenu2"
        Me.picMenu2.Size = New System.Drawing.Size(110, 70)
        Me.picMenu2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'picMenu1
        '
        Me.picMenu1.Location = New System.Drawing.Point(5, 5)
        Me.picMenu1.Name = "picMenu1"
        Me.picMenu1.Size = New System.Drawing.Size(110, 70)
        Me.picMenu1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'pnlFavoriten
        '
        Me.pnlFavoriten.BackColor = System.Drawing.Color.LightGray
        Me.pnlFavoriten.Controls.Add(Me.btnFahrPlanFileLoad)
        Me.pnlFavoriten.Controls.Add(Me.btnLastFahrPlan)
        Me.pnlFavoriten.Location = New System.Drawing.Point(0, 0)
        Me.pnlFavoriten.Name = "pnlFavoriten"
        Me.pnlFavoriten.Size = New System.Drawing.Size(240, 243)
        '
        'btnFahrPlanFileLoad
        '
        Me.btnFahrPlanFileLoad.Location = New System.Drawing.Point(18, 59)
        Me.btnFahrPlanFileLoad.Name = "btnFahrPlanFileLoad"
        Me.btnFahrPlanFileLoad.Size = New System.Drawing.Size(201, 33)
        Me.btnFahrPlanFileLoad.TabIndex = 1
        Me.btnFahrPlanFileLoad.Text = "Fahrplan aus Datei Laden"
        '
        'btnLastFahrPlan
        '
        Me.btnLastFahrPlan.Location = New System.Drawing.Point(18, 12)
        Me.btnLastFahrPlan.Name = "btnLastFahrPlan"
        Me.btnLastFahrPlan.Size = New System.Drawing.Size(201, 33)
        Me.btnLastFahrPlan.TabIndex = 0
        Me.btnLastFahrPlan.Text = "Letzten Fahrplan Laden"
        '
        'pnlEinstellungen
        '
        Me.pnlEinstellungen.BackColor = System.Drawing.Color.LightGray
        Me.pnlEinstellungen.Controls.Add(Me.tvwConfig)
        Me.pnlEinstellungen.Controls.Add(Me.pnlEinstellungsInfo)
        Me.pnlEinstellungen.Location = New System.Drawing.Point(0, 0)
        Me.pnlEinstellungen.Name = "pnlEinstellungen"
        Me.pnlEinstellungen.Size = New System.Drawing.Size(240, 243)
        '
        'tvwConfig
        '
        Me.tvwConfig.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tvwConfig.Location = New System.Drawing.Point(0, 84)
        Me.tvwConfig.Name = "tvwConfig"
        TreeNode2.Text = "Provider"
        TreeNode1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode2})
        TreeNode1.Text = "Main"
        TreeNode6.Tag = "Gibt den standardmäßige Abfahrtsort an"
        TreeNode6.Text = "Abfahrtsort Std."
        TreeNode7.Tag = "Gibt die standardmäßige Abfahrtshaltestelle an"
        TreeNode7.Text = "Abfahrtshaltestelle Std."
        TreeNode8.Tag = "Gibt den standardmäßige Ankunfstort an"
        TreeNode8.Text = "Ankunftsort Std."
        TreeNode9.Tag = "Gibt die standardmäßige Ankunfsthaltestelle an"
        TreeNode9.Text = "Ankunftshaltestelle Std."
        TreeNode5.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode6, TreeNode7, TreeNode8, TreeNode9})
        TreeNode5.Text = "Standards"
        TreeNode11.Tag = "Gibt an ob der standardmäßige Abfahrtsort behalten oder der letz" & _
            "te Eingetragene benutzt werden soll"
        TreeNode11.Text = "Abfahrtsort bht."
        TreeNode12.Tag = "Gibt an ob die standardmäßige Abfahrtshaltestelle behalten oder " & _
            "die letzte Eingetragene benutzt werden soll"
        TreeNode12.Text = "Abfahrtshaltestelle bht."
        TreeNode13.Tag = "Gibt an ob der standardmäßige Ankunftsort behalten oder der letz" & _
            "te Eingetragene benutzt werden soll"
        TreeNode13.Text = "Ankunftsort bht."
        TreeNode14.Tag = "Gibt an ob die standardmäßige Ankunftshaltestelle behalten oder " & _
            "die letzte Eingetragene benutzt werden soll"
        TreeNode14.Text = "Ankunftshaltestelle bht."
        TreeNode10.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode11, TreeNode12, TreeNode13, TreeNode14})
        TreeNode10.Text = "Werte behalten"
        TreeNode16.Tag = "Gibt an ob Abfahrt oder Ankunft standardmäßig angewählt sein soll"
        TreeNode16.Text = "Abfahrt o. Ankunft"
        TreeNode15.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode16})
        TreeNode15.Text = "Anderes"
        TreeNode4.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode5, TreeNode10, TreeNode15})
        TreeNode4.Text = "Erstellung"
        TreeNode26.Text = "Template"
        TreeNode25.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode26})
        TreeNode25.Text = "Anzeige"
        TreeNode3.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode4, TreeNode25})
        TreeNode3.Text = "Fahrpläne"
        TreeNode28.Tag = "HTTP Proxy Support de- und aktivieren"
        TreeNode28.Text = "Proxy Enabled"
        TreeNode29.Tag = "Gib hier die URL des Proxys an"
        TreeNode29.Text = "Proxy URL"
        TreeNode30.Tag = "Gib hier den Port des Proxys an (Standart:80)"
        TreeNode30.Text = "Proxy Port"
        TreeNode31.Tag = "Gib hier den Usernamen für den Proxys an"
        TreeNode31.Text = "Proxy Username"
        TreeNode32.Tag = "Gib hier das Passwort für den Proxy an"
        TreeNode32.Text = "Proxy Passwort"
        TreeNode27.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode28, TreeNode29, TreeNode30, TreeNode31, TreeNode32})
        TreeNode27.Text = "Proxy"
        Me.tvwConfig.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode3, TreeNode27})
        Me.tvwConfig.Size = New System.Drawing.Size(240, 159)
        Me.tvwConfig.TabIndex = 0
        '
        'pnlEinstellungsInfo
        '
        Me.pnlEinstellungsInfo.BackColor = System.Drawing.Color.LightGray
        Me.pnlEinstellungsInfo.Controls.Add(Me.cmbEinstellungen)
        Me.pnlEinstellungsInfo.Controls.Add(Me.lblEinstellungen)
        Me.pnlEinstellungsInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlEinstellungsInfo.Location = New System.Drawing.Point(0, 0)
        Me.pnlEinstellungsInfo.Name = "pnlEinstellungsInfo"
        Me.pnlEinstellungsInfo.Size = New System.Drawing.Size(240, 82)
        '
        'cmbEinstellungen
        '
        Me.cmbEinstellungen.Location = New System.Drawing.Point(3, 4)
        Me.cmbEinstellungen.Name = "cmbEinstellungen"
        Me.cmbEinstellungen.Size = New System.Drawing.Size(232, 22)
        Me.cmbEinstellungen.TabIndex = 1
        '
        'lblEinstellungen
        '
        Me.lblEinstellungen.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.lblEinstellungen.Location = New System.Drawing.Point(6, 29)
        Me.lblEinstellungen.Name = "lblEinstellungen"
        Me.lblEinstellungen.Size = New System.Drawing.Size(231, 50)
        '
        'pnlHilfe
        '
        Me.pnlHilfe.BackColor = System.Drawing.Color.LightGray
        Me.pnlHilfe.Controls.Add(Me.tabHelpContainer)
        Me.pnlHilfe.Location = New System.Drawing.Point(0, 0)
        Me.pnlHilfe.Name = "pnlHilfe"
        Me.pnlHilfe.Size = New System.Drawing.Size(240, 243)
        '
        'tabHelpContainer
        '
        Me.tabHelpContainer.Controls.Add(Me.tabHelp)
        Me.tabHelpContainer.Controls.Add(Me.tabAbout)
        Me.tabHelpContainer.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.tabHelpContainer.Location = New System.Drawing.Point(0, 0)
        Me.tabHelpContainer.Name = "tabHelpContainer"
        Me.tabHelpContainer.SelectedIndex = 0
        Me.tabHelpContainer.Size = New System.Drawing.Size(240, 243)
        Me.tabHelpContainer.TabIndex = 0
        '
        'tabHelp
        '
        Me.tabHelp.BackColor = System.Drawing.Color.LightGray
        Me.tabHelp.Controls.Add(Me.txtHelp)
        Me.tabHelp.Location = New System.Drawing.Point(0, 0)
        Me.tabHelp.Name = "tabHelp"
        Me.tabHelp.Size = New System.Drawing.Size(240, 215)
        Me.tabHelp.Text = "Hilfe"
        '
        'txtHelp
        '
        Me.txtHelp.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.txtHelp.Location = New System.Drawing.Point(4, 4)
        Me.txtHelp.Multiline = True
        Me.txtHelp.Name = "txtHelp"
        Me.txtHelp.ReadOnly = True
        Me.txtHelp.Size = New System.Drawing.Size(231, 208)
        Me.txtHelp.TabIndex = 0
        Me.txtHelp.Text = "My Website:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "http://www.timetable.example/fahrplanauskunft.html" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "If you like my software please do a little donation to:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "PayPal:donate@mail.example" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Thank y" & _
            "ou!" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'tabAbout
        '
        Me.tabAbout.BackColor = System.Drawing.Color.LightGray
        Me.tabAbout.Controls.Add(Me.txtAbout)
        Me.tabAbout.Location = New System.Drawing.Point(0, 0)
        Me.tabAbout.Name = "tabAbout"
        Me.tabAbout.Size = New System.Drawing.Size(240, 215)
        Me.tabAbout.Text = "About"
        '
        'txtAbout
        '
        Me.txtAbout.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.txtAbout.Location = New System.Drawing.Point(6, 5)
        Me.txtAbout.Multiline = True
        Me.txtAbout.Name = "txtAbout"
        Me.txtAbout.ReadOnly = True
        Me.txtAbout.Size = New System.Drawing.Size(229, 208)
        Me.txtAbout.TabIndex = 0
        '
        'pnlDebug
        '
        Me.pnlDebug.BackColor = System.Drawing.Color.LightGray
        Me.pnlDebug.Controls.Add(Me.tabDebug)
        Me.pnlDebug.Location = New System.Drawing.Point(0, 0)
        Me.pnlDebug.Name = "pnlDebug"
        Me.pnlDebug.Size = New System.Drawing.Size(240, 243)
        '
        'tabDebug
        '
        Me.tabDebug.Controls.Add(Me.tabDebugText)
        Me.tabDebug.Controls.Add(Me.tabDebugHTML)
        Me.tabDebug.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabDebug.Location = New System.Drawing.Point(0, 0)
        Me.tabDebug.Name = "tabDebug"
        Me.tabDebug.SelectedIndex = 0
        Me.tabDebug.Size = New System.Drawing.Size(240, 243)
        Me.tabDebug.TabIndex = 0
        '
        'tabDebugText
        '
        Me.tabDebugText.Controls.Add(Me.txtDebug)
        Me.tabDebugText.Location = New System.Drawing.Point(0, 0)
        Me.tabDebugText.Name = "tabDebugText"
        Me.tabDebugText.Size = New System.Drawing.Size(240, 220)
        Me.tabDebugText.Text = "Text"
        '
        'txtDebug
        '
        Me.txtDebug.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDebug.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.txtDebug.Location = New System.Drawing.Point(0, 0)
        Me.txtDebug.Multiline = True
        Me.txtDebug.Name = "txtDebug"
        Me.txtDebug.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtDebug.Size = New System.Drawing.Size(240, 220)
        Me.txtDebug.TabIndex = 1
        Me.txtDebug.Text = "Debug Data"
        Me.txtDebug.WordWrap = False
        '
        'tabDebugHTML
        '
        Me.tabDebugHTML.Controls.Add(Me.webDebug)
        Me.tabDebugHTML.Location = New System.Drawing.Point(0, 0)
        Me.tabDebugHTML.Name = "tabDebugHTML"
        Me.tabDebugHTML.Size = New System.Drawing.Size(232, 217)
        Me.tabDebugHTML.Text = "HTML"
        '
        'webDebug
        '
        Me.webDebug.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webDebug.Location = New System.Drawing.Point(0, 0)
        Me.webDebug.Name = "webDebug"
        Me.webDebug.Size = New System.Drawing.Size(232, 217)
        '
        'pnlFahrplanErstellenOrt
        '
        Me.pnlFahrplanErstellenOrt.BackColor = System.Drawing.Color.LightGray
        Me.pnlFahrplanErstellenOrt.Controls.Add(Me.btnDefaultFahrPlan)
        Me.pnlFahrplanErstellenOrt.Controls.Add(Me.cmbEndHalteStelle)
        Me.pnlFahrplanErstellenOrt.Controls.Add(Me.cmbEndOrt)
        Me.pnlFahrplanErstellenOrt.Controls.Add(Me.cmbStartHalteStelle)
        Me.pnlFahrplanErstellenOrt.Controls.Add(Me.cmbStartOrt)
        Me.pnlFahrplanErstellenOrt.Controls.Add(Me.btnBackRide)
        Me.pnlFahrplanErstellenOrt.Controls.Add(Me.lblEndHalteStelle)
        Me.pnlFahrplanErstellenOrt.Controls.Add(Me.lblEndOrt)
        Me.pnlFahrplanErstellenOrt.Controls.Add(Me.lblStartHalteStelle)
        Me.pnlFahrplanErstellenOrt.Controls.Add(Me.lblStartOrt)
        Me.pnlFahrplanErstellenOrt.Location = New System.Drawing.Point(0, 0)
        Me.pnlFahrplanErstellenOrt.Name = "pnlFahrplanErstellenOrt"
        Me.pnlFahrplanErstellenOrt.Size = New System.Drawing.Size(240, 243)
        '
        'btnDefaultFahrPlan
        '
        Me.btnDefaultFahrPlan.Location = New System.Drawing.Point(130, 190)
        Me.btnDefaultFahrPlan.Name = "btnDefaultFahrPlan"
        Me.btnDefaultFahrPlan.Size = New System.Drawing.Size(100, 45)
        Me.btnDefaultFahrPlan.TabIndex = 32
        Me.btnDefaultFahrPlan.Text = "Standard"
        '
        'cmbEndHalteStelle
        '
        Me.cmbEndHalteStelle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cmbEndHalteStelle.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.cmbEndHalteStelle.Location = New System.Drawing.Point(10, 150)
        Me.cmbEndHalteStelle.Name = "cmbEndHalteStelle"
        Me.cmbEndHalteStelle.Size = New System.Drawing.Size(220, 24)
        Me.cmbEndHalteStelle.TabIndex = 27
        '
        'cmbEndOrt
        '
        Me.cmbEndOrt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cmbEndOrt.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.cmbEndOrt.Location = New System.Drawing.Point(10, 107)
        Me.cmbEndOrt.Name = "cmbEndOrt"
        Me.cmbEndOrt.Size = New System.Drawing.Size(220, 24)
        Me.cmbEndOrt.TabIndex = 26
        '
        'cmbStartHalteStelle
        '
        Me.cmbStartHalteStelle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cmbStartHalteStelle.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.cmbStartHalteStelle.Location = New System.Drawing.Point(10, 62)
        Me.cmbStartHalteStelle.Name = "cmbStartHalteStelle"
        Me.cmbStartHalteStelle.Size = New System.Drawing.Size(220, 24)
        Me.cmbStartHalteStelle.TabIndex = 25
        '
        'cmbStartOrt
        '
        Me.cmbStartOrt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cmbStartOrt.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.cmbStartOrt.Location = New System.Drawing.Point(10, 22)
        Me.cmbStartOrt.Name = "cmbStartOrt"
        Me.cmbStartOrt.Size = New System.Drawing.Size(220, 24)
        Me.cmbStartOrt.TabIndex = 24
        '
        'btnBackRide
        '
        Me.btnBackRide.Location = New System.Drawing.Point(10, 190)
        Me.btnBackRide.Name = "btnBackRide"
        Me.btnBackRide.Size = New System.Drawing.Size(100, 45)
        Me.btnBackRide.TabIndex = 15
        Me.btnBackRide.Text = "Rückfahrt"
        '
        'lblEndHalteStelle
        '
        Me.lblEndHalteStelle.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblEndHalteStelle.Location = New System.Drawing.Point(7, 131)
        Me.lblEndHalteStelle.Name = "lblEndHalteStelle"
        Me.lblEndHalteStelle.Size = New System.Drawing.Size(139, 20)
        Me.lblEndHalteStelle.Text = "Nach: Haltestelle"
        '
        'lblEndOrt
        '
        Me.lblEndOrt.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblEndOrt.Location = New System.Drawing.Point(7, 89)
        Me.lblEndOrt.Name = "lblEndOrt"
        Me.lblEndOrt.Size = New System.Drawing.Size(139, 20)
        Me.lblEndOrt.Text = "Nach: Stadt/Ort"
        '
        'lblStartHalteStelle
        '
        Me.lblStartHalteStelle.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblStartHalteStelle.Location = New System.Drawing.Point(7, 46)
        Me.lblStartHalteStelle.Name = "lblStartHalteStelle"
        Me.lblStartHalteStelle.Size = New System.Drawing.Size(139, 20)
        Me.lblStartHalteStelle.Text = "Von: Haltestelle"
        '
        'lblStartOrt
        '
        Me.lblStartOrt.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblStartOrt.Location = New System.Drawing.Point(7, 6)
        Me.lblStartOrt.Name = "lblStartOrt"
        Me.lblStartOrt.Size = New System.Drawing.Size(139, 20)
        Me.lblStartOrt.Text = "Von: Stadt/Ort"
        '
        'pnlFahrPlanErstellenZeit
        '
        Me.pnlFahrPlanErstellenZeit.BackColor = System.Drawing.Color.LightGray
        Me.pnlFahrPlanErstellenZeit.Controls.Add(Me.chkAnkunft)
        Me.pnlFahrPlanErstellenZeit.Controls.Add(Me.chkAbfahrt)
        Me.pnlFahrPlanErstellenZeit.Controls.Add(Me.mcaDatum)
        Me.pnlFahrPlanErstellenZeit.Controls.Add(Me.btnSetTime)
        Me.pnlFahrPlanErstellenZeit.Controls.Add(Me.txtZeit)
        Me.pnlFahrPlanErstellenZeit.Controls.Add(Me.trbMinuten)
        Me.pnlFahrPlanErstellenZeit.Controls.Add(Me.trbStunden)
        Me.pnlFahrPlanErstellenZeit.Location = New System.Drawing.Point(0, 0)
        Me.pnlFahrPlanErstellenZeit.Name = "pnlFahrPlanErstellenZeit"
        Me.pnlFahrPlanErstellenZeit.Size = New System.Drawing.Size(240, 243)
        '
        'chkAnkunft
        '
        Me.chkAnkunft.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Regular)
        Me.chkAnkunft.Location = New System.Drawing.Point(130, 215)
        Me.chkAnkunft.Name = "chkAnkunft"
        Me.chkAnkunft.Size = New System.Drawing.Size(100, 25)
        Me.chkAnkunft.TabIndex = 9
        Me.chkAnkunft.TabStop = False
        Me.chkAnkunft.Text = "Ankunft"
        '
        'chkAbfahrt
        '
        Me.chkAbfahrt.Checked = True
        Me.chkAbfahrt.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Regular)
        Me.chkAbfahrt.Location = New System.Drawing.Point(10, 215)
        Me.chkAbfahrt.Name = "chkAbfahrt"
        Me.chkAbfahrt.Size = New System.Drawing.Size(100, 25)
        Me.chkAbfahrt.TabIndex = 8
        Me.chkAbfahrt.Text = "Abfahrt"
        '
        'mcaDatum
        '
        Me.mcaDatum.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.mcaDatum.Location = New System.Drawing.Point(50, 64)
        Me.mcaDatum.MaxSelectionCount = 1
        Me.mcaDatum.Name = "mcaDatum"
        Me.mcaDatum.ShowToday = False
        Me.mcaDatum.Size = New System.Drawing.Size(149, 140)
        Me.mcaDatum.TabIndex = 7
        '
        'btnSetTime
        '
        Me.btnSetTime.Location = New System.Drawing.Point(138, 21)
        Me.btnSetTime.Name = "btnSetTime"
        Me.btnSetTime.Size = New System.Drawing.Size(58, 32)
        Me.btnSetTime.TabIndex = 6
        Me.btnSetTime.Text = "Now"
        '
        'txtZeit
        '
        Me.txtZeit.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.txtZeit.Location = New System.Drawing.Point(56, 21)
        Me.txtZeit.Name = "txtZeit"
        Me.txtZeit.Size = New System.Drawing.Size(59, 32)
        Me.txtZeit.TabIndex = 5
        Me.txtZeit.Text = "00:00"
        Me.txtZeit.WordWrap = False
        '
        'trbMinuten
        '
        Me.trbMinuten.LargeChange = 1
        Me.trbMinuten.Location = New System.Drawing.Point(205, 6)
        Me.trbMinuten.Maximum = 59
        Me.trbMinuten.Name = "trbMinuten"
        Me.trbMinuten.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trbMinuten.Size = New System.Drawing.Size(35, 205)
        Me.trbMinuten.TabIndex = 4
        Me.trbMinuten.TickFrequency = 5
        '
        'trbStunden
        '
        Me.trbStunden.LargeChange = 1
        Me.trbStunden.Location = New System.Drawing.Point(10, 3)
        Me.trbStunden.Maximum = 23
        Me.trbStunden.Name = "trbStunden"
        Me.trbStunden.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trbStunden.Size = New System.Drawing.Size(40, 208)
        Me.trbStunden.TabIndex = 2
        Me.trbStunden.Value = 1
        '
        'mnuContainer
        '
        Me.mnuContainer.MenuItems.Add(Me.mnuName)
        Me.mnuContainer.MenuItems.Add(Me.mnuNumber)
        '
        'mnuName
        '
        Me.mnuName.Text = "PageName"
        '
        'mnuNumber
        '
        Me.mnuNumber.Text = "PageNumber"
        '
        'pnlFahrPlanAnzeigen
        '
        Me.pnlFahrPlanAnzeigen.BackColor = System.Drawing.Color.LightGray
        Me.pnlFahrPlanAnzeigen.Controls.Add(Me.tabFahrPlanAnzeige)
        Me.pnlFahrPlanAnzeigen.Location = New System.Drawing.Point(0, 0)
        Me.pnlFahrPlanAnzeigen.Name = "pnlFahrPlanAnzeigen"
        Me.pnlFahrPlanAnzeigen.Size = New System.Drawing.Size(240, 243)
        '
        'tabFahrPlanAnzeige
        '
        Me.tabFahrPlanAnzeige.Controls.Add(Me.tabFahrplanHTML)
        Me.tabFahrPlanAnzeige.Controls.Add(Me.tabFahrplanTree)
        Me.tabFahrPlanAnzeige.Controls.Add(Me.tabFahrplanSave)
        Me.tabFahrPlanAnzeige.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.tabFahrPlanAnzeige.Location = New System.Drawing.Point(0, 0)
        Me.tabFahrPlanAnzeige.Name = "tabFahrPlanAnzeige"
        Me.tabFahrPlanAnzeige.SelectedIndex = 0
        Me.tabFahrPlanAnzeige.Size = New System.Drawing.Size(240, 244)
        Me.tabFahrPlanAnzeige.TabIndex = 0
        '
        'tabFahrplanHTML
        '
        Me.tabFahrplanHTML.Controls.Add(Me.webFahrPlanAnzeigen)
        Me.tabFahrplanHTML.Location = New System.Drawing.Point(0, 0)
        Me.tabFahrplanHTML.Name = "tabFahrplanHTML"
        Me.tabFahrplanHTML.Size = New System.Drawing.Size(240, 216)
        Me.tabFahrplanHTML.Text = "HTML"
        '
        'webFahrPlanAnzeigen
        '
        Me.webFahrPlanAnzeigen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webFahrPlanAnzeigen.Location = New System.Drawing.Point(0, 0)
        Me.webFahrPlanAnzeigen.Name = "webFahrPlanAnzeigen"
        Me.webFahrPlanAnzeigen.Size = New System.Drawing.Size(240, 216)
        '
        'tabFahrplanTree
        '
        Me.tabFahrplanTree.BackColor = System.Drawing.Color.LightGray
        Me.tabFahrplanTree.Controls.Add(Me.tvwFahrplanAnzeigen)
        Me.tabFahrplanTree.Location = New System.Drawing.Point(0, 0)
        Me.tabFahrplanTree.Name = "tabFahrplanTree"
        Me.tabFahrplanTree.Size = New System.Drawing.Size(232, 213)
        Me.tabFahrplanTree.Text = "Baum"
        '
        'tvwFahrplanAnzeigen
        '
        Me.tvwFahrplanAnzeigen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwFahrplanAnzeigen.Location = New System.Drawing.Point(0, 0)
        Me.tvwFahrplanAnzeigen.Name = "tvwFahrplanAnzeigen"
        Me.tvwFahrplanAnzeigen.Size = New System.Drawing.Size(232, 213)
        Me.tvwFahrplanAnzeigen.TabIndex = 0
        '
        'tabFahrplanSave
        '
        Me.tabFahrplanSave.BackColor = System.Drawing.Color.LightGray
        Me.tabFahrplanSave.Controls.Add(Me.btnSaveFavorite)
        Me.tabFahrplanSave.Controls.Add(Me.btnSavePath)
        Me.tabFahrplanSave.Controls.Add(Me.btnSaveFahrplan)
        Me.tabFahrplanSave.Controls.Add(Me.txtSaveFileName)
        Me.tabFahrplanSave.Controls.Add(Me.btnHTMLExportPath)
        Me.tabFahrplanSave.Controls.Add(Me.btnExportHTML)
        Me.tabFahrplanSave.Controls.Add(Me.txtHTMLExportFileName)
        Me.tabFahrplanSave.Location = New System.Drawing.Point(0, 0)
        Me.tabFahrplanSave.Name = "tabFahrplanSave"
        Me.tabFahrplanSave.Size = New System.Drawing.Size(232, 213)
        Me.tabFahrplanSave.Text = "Speichern"
        '
        'btnSaveFavorite
        '
        Me.btnSaveFavorite.Enabled = False
        Me.btnSaveFavorite.Location = New System.Drawing.Point(10, 165)
        Me.btnSaveFavorite.Name = "btnSaveFavorite"
        Me.btnSaveFavorite.Size = New System.Drawing.Size(220, 39)
        Me.btnSaveFavorite.TabIndex = 6
        Me.btnSaveFavorite.Text = "Als Favoriten speichern"
        '
        'btnSavePath
        '
        Me.btnSavePath.Location = New System.Drawing.Point(125, 121)
        Me.btnSavePath.Name = "btnSavePath"
        Me.btnSavePath.Size = New System.Drawing.Size(100, 30)
        Me.btnSavePath.TabIndex = 5
        Me.btnSavePath.Text = "Ändern"
        '
        'btnSaveFahrplan
        '
        Me.btnSaveFahrplan.Location = New System.Drawing.Point(10, 121)
        Me.btnSaveFahrplan.Name = "btnSaveFahrplan"
        Me.btnSaveFahrplan.Size = New System.Drawing.Size(100, 30)
        Me.btnSaveFahrplan.TabIndex = 4
        Me.btnSaveFahrplan.Text = "Save Fahrplan"
        '
        'txtSaveFileName
        '
        Me.txtSaveFileName.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.txtSaveFileName.Location = New System.Drawing.Point(7, 86)
        Me.txtSaveFileName.Multiline = True
        Me.txtSaveFileName.Name = "txtSaveFileName"
        Me.txtSaveFileName.ReadOnly = True
        Me.txtSaveFileName.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtSaveFileName.Size = New System.Drawing.Size(223, 29)
        Me.txtSaveFileName.TabIndex = 3
        Me.txtSaveFileName.Text = "Raw Save Path"
        Me.txtSaveFileName.WordWrap = False
        '
        'btnHTMLExportPath
        '
        Me.btnHTMLExportPath.Location = New System.Drawing.Point(125, 42)
        Me.btnHTMLExportPath.Name = "btnHTMLExportPath"
        Me.btnHTMLExportPath.Size = New System.Drawing.Size(100, 30)
        Me.btnHTMLExportPath.TabIndex = 2
        Me.btnHTMLExportPath.Text = "Ändern"
        '
        'btnExportHTML
        '
        Me.btnExportHTML.Location = New System.Drawing.Point(10, 42)
        Me.btnExportHTML.Name = "btnExportHTML"
        Me.btnExportHTML.Size = New System.Drawing.Size(100, 30)
        Me.btnExportHTML.TabIndex = 1
        Me.btnExportHTML.Text = " Export HTML"
        '
        'txtHTMLExportFileName
        '
        Me.txtHTMLExportFileName.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.txtHTMLExportFileName.Location = New System.Drawing.Point(7, 7)
        Me.txtHTMLExportFileName.Multiline = True
        Me.txtHTMLExportFileName.Name = "txtHTMLExportFileName"
        Me.txtHTMLExportFileName.ReadOnly = True
        Me.txtHTMLExportFileName.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtHTMLExportFileName.Size = New System.Drawing.Size(223, 29)
        Me.txtHTMLExportFileName.TabIndex = 0
        Me.txtHTMLExportFileName.Text = "Export HTML Path"
        Me.txtHTMLExportFileName.WordWrap = False
        '
        'pnlFahrPlanErstellenErweitert
        '
        Me.pnlFahrPlanErstellenErweitert.BackColor = System.Drawing.Color.LightGray
        Me.pnlFahrPlanErstellenErweitert.Location = New System.Drawing.Point(0, 0)
        Me.pnlFahrPlanErstellenErweitert.Name = "pnlFahrPlanErstellenErweitert"
        Me.pnlFahrPlanErstellenErweitert.Size = New System.Drawing.Size(240, 243)
        '
        'pnlSelectFile
        '
        Me.pnlSelectFile.BackColor = System.Drawing.Color.LightGray
        Me.pnlSelectFile.Controls.Add(Me.txtFileName)
        Me.pnlSelectFile.Controls.Add(Me.cmbFileType)
        Me.pnlSelectFile.Controls.Add(Me.lstFileList)
        Me.pnlSelectFile.Controls.Add(Me.txtCurrentPath)
        Me.pnlSelectFile.Location = New System.Drawing.Point(0, 0)
        Me.pnlSelectFile.Name = "pnlSelectFile"
        Me.pnlSelectFile.Size = New System.Drawing.Size(240, 243)
        '
        'txtFileName
        '
        Me.txtFileName.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.txtFileName.Location = New System.Drawing.Point(3, 46)
        Me.txtFileName.Multiline = True
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtFileName.Size = New System.Drawing.Size(235, 30)
        Me.txtFileName.TabIndex = 4
        Me.txtFileName.WordWrap = False
        '
        'cmbFileType
        '
        Me.cmbFileType.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.cmbFileType.Location = New System.Drawing.Point(3, 24)
        Me.cmbFileType.Name = "cmbFileType"
        Me.cmbFileType.Size = New System.Drawing.Size(235, 19)
        Me.cmbFileType.TabIndex = 3
        '
        'lstFileList
        '
        Me.lstFileList.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lstFileList.Location = New System.Drawing.Point(3, 82)
        Me.lstFileList.Name = "lstFileList"
        Me.lstFileList.Size = New System.Drawing.Size(235, 158)
        Me.lstFileList.TabIndex = 2
        '
        'txtCurrentPath
        '
        Me.txtCurrentPath.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.txtCurrentPath.Location = New System.Drawing.Point(3, 3)
        Me.txtCurrentPath.Name = "txtCurrentPath"
        Me.txtCurrentPath.ReadOnly = True
        Me.txtCurrentPath.Size = New System.Drawing.Size(235, 18)
        Me.txtCurrentPath.TabIndex = 0
        Me.txtCurrentPath.Text = "\"
        '
        'frmFahrplan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.Controls.Add(Me.pnlHilfe)
        Me.Controls.Add(Me.pnlEinstellungen)
        Me.Controls.Add(Me.pnlMenu)
        Me.Controls.Add(Me.pnlSelectFile)
        Me.Controls.Add(Me.pnlFahrPlanAnzeigen)
        Me.Controls.Add(Me.pnlFahrplanErstellenOrt)
        Me.Controls.Add(Me.pnlFavoriten)
        Me.Controls.Add(Me.pnlFahrPlanErstellenZeit)
        Me.Controls.Add(Me.pnlDebug)
        Me.Controls.Add(Me.picCheck)
        Me.Controls.Add(Me.picBack)
        Me.Controls.Add(Me.lblButtonBackground)
        Me.Controls.Add(Me.pnlFahrPlanErstellenErweitert)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.mnuContainer
        Me.Name = "frmFahrplan"
        Me.Text = "Fahrplanauskunft"
        Me.TopMost = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.pnlMenu.ResumeLayout(False)
        Me.pnlFavoriten.ResumeLayout(False)
        Me.pnlEinstellungen.ResumeLayout(False)
        Me.pnlEinstellungsInfo.ResumeLayout(False)
        Me.pnlHilfe.ResumeLayout(False)
        Me.tabHelpContainer.ResumeLayout(False)
        Me.tabHelp.ResumeLayout(False)
        Me.tabAbout.ResumeLayout(False)
        Me.pnlDebug.ResumeLayout(False)
        Me.tabDebug.ResumeLayout(False)
        Me.tabDebugText.ResumeLayout(False)
        Me.tabDebugHTML.ResumeLayout(False)
        Me.pnlFahrplanErstellenOrt.ResumeLayout(False)
        Me.pnlFahrPlanErstellenZeit.ResumeLayout(False)
        Me.pnlFahrPlanAnzeigen.ResumeLayout(False)
        Me.tabFahrPlanAnzeige.ResumeLayout(False)
        Me.tabFahrplanHTML.ResumeLayout(False)
        Me.tabFahrplanTree.ResumeLayout(False)
        Me.tabFahrplanSave.ResumeLayout(False)
        Me.pnlSelectFile.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picBack As System.Windows.Forms.PictureBox
    Friend WithEvents picCheck As System.Windows.Forms.PictureBox
    Friend WithEvents imgButtonList As System.Windows.Forms.ImageList
    Friend WithEvents lblButtonBackground As System.Windows.Forms.Label
    Friend WithEvents imgMenu As System.Windows.Forms.ImageList
    Friend WithEvents pnlMenu As System.Windows.Forms.Panel
    Friend WithEvents picMenu6 As System.Windows.Forms.PictureBox
    Friend WithEvents picMenu4 As System.Windows.Forms.PictureBox
    Friend WithEvents picMenu5 As System.Windows.Forms.PictureBox
    Friend WithEvents picMenu3 As System.Windows.Forms.PictureBox
    Friend WithEvents picMenu2 As System.Windows.Forms.PictureBox
    Friend WithEvents picMenu1 As System.Windows.Forms.PictureBox
    Friend WithEvents pnlFavoriten As System.Windows.Forms.Panel
    Friend WithEvents pnlEinstellungen As System.Windows.Forms.Panel
    Friend WithEvents pnlHilfe As System.Windows.Forms.Panel
    Friend WithEvents pnlDebug As System.Windows.Forms.Panel
    Friend WithEvents pnlFahrplanErstellenOrt As System.Windows.Forms.Panel
    Friend WithEvents lblEndHalteStelle As System.Windows.Forms.Label
    Friend WithEvents lblEndOrt As System.Windows.Forms.Label
    Friend WithEvents lblStartHalteStelle As System.Windows.Forms.Label
    Friend WithEvents lblStartOrt As System.Windows.Forms.Label
    Friend WithEvents btnBackRide As System.Windows.Forms.Button
    Friend WithEvents cmbStartOrt As System.Windows.Forms.ComboBox
    Friend WithEvents cmbEndHalteStelle As System.Windows.Forms.ComboBox
    Friend WithEvents cmbEndOrt As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStartHalteStelle As System.Windows.Forms.ComboBox
    Friend WithEvents pnlFahrPlanErstellenZeit As System.Windows.Forms.Panel
    Friend WithEvents trbStunden As System.Windows.Forms.TrackBar
    Friend WithEvents trbMinuten As System.Windows.Forms.TrackBar
    Friend WithEvents txtZeit As System.Windows.Forms.TextBox
    Friend WithEvents btnSetTime As System.Windows.Forms.Button
    Friend WithEvents tabDebug As System.Windows.Forms.TabControl
    Friend WithEvents tabDebugText As System.Windows.Forms.TabPage
    Friend WithEvents txtDebug As System.Windows.Forms.TextBox
    Friend WithEvents tabDebugHTML As System.Windows.Forms.TabPage
    Friend WithEvents webDebug As System.Windows.Forms.WebBrowser
    Friend WithEvents SIP As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents mcaDatum As System.Windows.Forms.MonthCalendar
    Friend WithEvents chkAnkunft As System.Windows.Forms.RadioButton
    Friend WithEvents chkAbfahrt As System.Windows.Forms.RadioButton
    Friend WithEvents btnDefaultFahrPlan As System.Windows.Forms.Button
    Friend WithEvents tvwConfig As System.Windows.Forms.TreeView
    Friend WithEvents pnlEinstellungsInfo As System.Windows.Forms.Panel
    Friend WithEvents lblEinstellungen As System.Windows.Forms.Label
    Friend WithEvents cmbEinstellungen As System.Windows.Forms.ComboBox
    Friend WithEvents mnuContainer As System.Windows.Forms.MainMenu
    Friend WithEvents mnuName As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNumber As System.Windows.Forms.MenuItem
    Friend WithEvents pnlFahrPlanAnzeigen As System.Windows.Forms.Panel
    Friend WithEvents tabFahrPlanAnzeige As System.Windows.Forms.TabControl
    Friend WithEvents tabFahrplanHTML As System.Windows.Forms.TabPage
    Friend WithEvents tabFahrplanTree As System.Windows.Forms.TabPage
    Friend WithEvents tabFahrplanSave As System.Windows.Forms.TabPage
    Friend WithEvents webFahrPlanAnzeigen As System.Windows.Forms.WebBrowser
    Friend WithEvents tvwFahrplanAnzeigen As System.Windows.Forms.TreeView
    Friend WithEvents pnlFahrPlanErstellenErweitert As System.Windows.Forms.Panel
    Friend WithEvents txtHTMLExportFileName As System.Windows.Forms.TextBox
    Friend WithEvents btnHTMLExportPath As System.Windows.Forms.Button
    Friend WithEvents btnExportHTML As System.Windows.Forms.Button
    Friend WithEvents btnSavePath As System.Windows.Forms.Button
    Friend WithEvents btnSaveFahrplan As System.Windows.Forms.Button
    Friend WithEvents txtSaveFileName As System.Windows.Forms.TextBox
    Friend WithEvents pnlSelectFile As System.Windows.Forms.Panel
    Friend WithEvents btnSaveFavorite As System.Windows.Forms.Button
    Friend WithEvents btnLastFahrPlan As System.Windows.Forms.Button
    Friend WithEvents btnFahrPlanFileLoad As System.Windows.Forms.Button
    Friend WithEvents txtCurrentPath As System.Windows.Forms.TextBox
    Friend WithEvents lstFileList As System.Windows.Forms.ListBox
    Friend WithEvents cmbFileType As System.Windows.Forms.ComboBox
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents tabHelpContainer As System.Windows.Forms.TabControl
    Friend WithEvents tabHelp As System.Windows.Forms.TabPage
    Friend WithEvents txtHelp As System.Windows.Forms.TextBox
    Friend WithEvents tabAbout As System.Windows.Forms.TabPage
    Friend WithEvents txtAbout As System.Windows.Forms.TextBox


End Class
