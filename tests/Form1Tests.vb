' Tests of the program's jobs through Form1, with the SQL Server stand-in of stubs/ running in this process.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Form1Tests
    Private Const KeyPath As String = "SOFTWARE\Microsoft\Microsoft SQL Server"
    Private Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "crearBaseDatosSQLVB-" & Guid.NewGuid().ToString("N"))

    ' Mono reads MONO_REGISTRY_PATH once, so it is set before anything opens the registry.
    Shared Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Folder, "registry"))
        Dim arguments = {Path.Combine(Folder, "data"), "sa", "Secreto1", "SQLEXPRESS:14330"}
        Dim server As New Threading.Thread(Sub() SqlServer.Program.Main(arguments))
        server.IsBackground = True
        server.Start()
        Do Until File.Exists(Path.Combine(Folder, "data", "SQLEXPRESS", "master.mdf"))
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    Private Shared Function Install(ByVal ParamArray instances() As String) As Form1
        ' With False no error is raised when the key is absent; calling Install with no instances
        ' leaves the key missing.
        Registry.LocalMachine.DeleteSubKeyTree(KeyPath, False)
        If instances.Length > 0 Then Registry.LocalMachine.CreateSubKey(KeyPath).SetValue("InstalledInstances", instances)
        Dim form As New Form1()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ' Clicks a button and closes each message box that the click opens, as a user would.
    Private Shared Function Click(ByVal form As Form1, ByVal button As String) As String
        ' A Windows Forms timer ticks on this thread while a modal message box pumps messages, so
        ' it can close the box and let PerformClick return.
        Dim closer As New Timer()
        closer.Interval = 200
        AddHandler closer.Tick, Sub()
                                    ' ToList copies first, because closing a form removes it from
                                    ' OpenForms.
                                    For Each other In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                                        other.Close()
                                    Next
                                End Sub
        closer.Start()
        CType(form.Controls(button), Button).PerformClick()
        closer.Stop()
        Return form.Controls("LabelInfo").Text
    End Function

    <Fact>
    Public Sub StartListsInstalledInstances()
        Using form = Install("MSSQLSERVER", "SQLEXPRESS")
            Dim combo = CType(form.Controls("cboInstancias"), ComboBox)
            Assert.Equal({"(local)", "(local)\SQLEXPRESS"}, combo.Items.Cast(Of String)())
            Assert.Equal("(local)", combo.Text)
            Assert.Equal("Indica la base de datos a crear y selecciona la instancia", form.Controls("LabelInfo").Text)
        End Using
        Using form = Install()
            Dim combo = CType(form.Controls("cboInstancias"), ComboBox)
            Assert.Empty(combo.Items)
            Assert.Equal("(local)", combo.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SalirClosesTheWindow()
        Dim form = Install()
        CType(form.Controls("btnSalir"), Button).PerformClick()
        Assert.False(form.Visible)
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub CrearBaseCreatesTheDatabaseAndReportsErrors()
        Using form = Install("MSSQLSERVER", "SQLEXPRESS")
            form.Controls("Usuario").Text = "sa"
            form.Controls("Contrasena").Text = "Secreto1"
            Dim combo = CType(form.Controls("cboInstancias"), ComboBox)
            combo.SelectedIndex = combo.Items.IndexOf("(local)\SQLEXPRESS")
            form.Controls("txtBase").Text = "a]b"
            Assert.Equal("Base de datos creada correctamente", Click(form, "btnCrearBase"))
            Assert.True(File.Exists(Path.Combine(Folder, "data", "SQLEXPRESS", "a]b.mdf")))
            Assert.Equal("Error al crear la base de datos", Click(form, "btnCrearBase"))
            form.Controls("Contrasena").Text = "otra"
            Assert.Equal("Error al conectarse a la base de datos", Click(form, "btnCrearBase"))
        End Using
    End Sub

    <Fact>
    Public Sub FindListsTheServerOfEachInstanceOnTheNetwork()
        Dim clicks As New List(Of String)
        Using form = Install()
            Dim combo = CType(form.Controls("cboInstancias"), ComboBox)
            ' "antes" must be gone afterwards, since the expected list holds only the two replies.
            combo.Items.Add("antes")
            Click(form, "Button1")
            Dim until = DateTime.Now.AddSeconds(10)
            Do Until combo.Items.Count = 2 OrElse DateTime.Now > until
                Application.DoEvents()
            Loop
            Assert.Equal({"localhost", "localhost"}, combo.Items.Cast(Of String)())
            For Each button In {form.Controls("Button1"), form.Controls("btnSalir")}
                ' Each click becomes an xdotool command aimed at the button's centre, with {0}
                ' later replaced by the program's window id.
                clicks.Add("mousemove --window {0} " & (button.Left + button.Width \ 2) & " " & (button.Top + button.Height \ 2) & " click 1")
            Next
        End Using
        ' "..." then "Salir" in the program itself: it ends without an error from the search still running.
        Using program = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "crearBaseDatosSQLVB.exe") & """") With {.UseShellExecute = False})
            Dim window = ""
            Do Until window <> "" OrElse program.HasExited
                window = Xdotool("search --onlyvisible --name ""^Crear base de datos""")
            Loop
            For Each action In clicks
                Xdotool(String.Format(action, window))
            Next
            ' Exit code 0 within ten seconds shows Salir ended the program while the search was
            ' still running.
            Assert.True(program.WaitForExit(10000))
            Assert.Equal(0, program.ExitCode)
        End Using
    End Sub

    ' Runs xdotool, which moves and clicks the pointer of the X display, and returns what it prints.
    Private Shared Function Xdotool(ByVal arguments As String) As String
        Using run = Process.Start(New ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Return run.StandardOutput.ReadToEnd().Trim()
        End Using
    End Function
End Class
