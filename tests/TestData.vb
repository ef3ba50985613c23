' Shared set-up: the program's form, its start-up, and a fresh copy of the shipped data for each test.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module TestData
    Private started As Boolean

    ''' <summary>The form's default instance, as the program's modules reach it.</summary>
    Public ReadOnly Property Form() As frmFahrplan
        Get
            Return Global.Fahrplanauskunft.My.MyProject.Forms.frmFahrplan
        End Get
    End Property

    Public ReadOnly Property ExeFolder() As String
        Get
            Return Path.GetDirectoryName(GetType(frmFahrplan).Assembly.Location)
        End Get
    End Property

    ''' <summary>
    ''' Runs the program's start-up once, then points AppPath at a new copy of Config, Templates,
    ''' Save and Temp, and reloads the settings from it.
    ''' </summary>
    Public Function Fresh() As String
        Dim root As String = Path.Combine(Path.GetTempPath(), "fahrplan-tests")
        If Not started Then
            SetStartUp()
            CreateHandles(Form)
            If Directory.Exists(root) Then Directory.Delete(root, True)
            started = True
        End If
        Dim folder As String = Path.Combine(root, Guid.NewGuid().ToString("N"))
        FileIO.FileSystem.CopyDirectory(Path.Combine(ExeFolder, "Config"), Path.Combine(folder, "Config"))
        FileIO.FileSystem.CopyDirectory(Path.Combine(ExeFolder, "Templates"), Path.Combine(folder, "Templates"))
        Directory.CreateDirectory(Path.Combine(folder, "Save"))
        Directory.CreateDirectory(Path.Combine(folder, "Temp"))
        StructureVars.AppPath = folder
        SetOtherVars()
        LoadConfigs()
        SetUpTemplateList()
        SetFahrPlanWindow()
        ChangeMenu(StructureVars.MenuTree.MainMenu)
        Return folder
    End Function

    ''' <summary>Creates the window handles, as showing the form does; some events wait for them.</summary>
    Private Sub CreateHandles(ByVal parent As Control)
        Dim created As IntPtr = parent.Handle
        For Each child As Control In parent.Controls
            CreateHandles(child)
        Next
    End Sub

    ''' <summary>Raises a control's Click event, as a click on it does.</summary>
    Public Sub ClickOn(ByVal target As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>A loopback port that nothing listens on.</summary>
    Public Function ClosedPort() As Integer
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        ClosedPort = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
    End Function

    Public Function Lines(ByVal file As String) As String()
        Return Split(LoadFile(file), vbNewLine)
    End Function
End Module
