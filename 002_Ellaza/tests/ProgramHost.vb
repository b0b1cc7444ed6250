Imports System.ComponentModel
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' What the tests of the program share. One process holds one main form (My.Forms' default instance), so
''' the tests run one at a time in the collection "Program". The fixture gives the program its own data
''' folder, serves stubs/datahost/site on 127.0.0.1 and points the address setting at it, and closes the
''' message boxes the program raises under Xvfb, keeping their texts for the tests to read.
''' </summary>
Public NotInheritable Class ProgramHost
    Implements IDisposable

    Public ReadOnly RepoRoot As String
    Public ReadOnly DataRoot As String
    Public ReadOnly Port As Integer
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>The button (its text) that the next message boxes are answered with; Nothing closes them.</summary>
    Public Answer As String
    Private ReadOnly _server As Process
    Private ReadOnly _closer As New Timer With {.Interval = 150}

    Public Sub New()
        RepoRoot = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(RepoRoot, "Ellaza.sln"))
            RepoRoot = Path.GetDirectoryName(RepoRoot.TrimEnd("/"c))
        Loop
        DataRoot = Path.Combine(Path.GetTempPath(), "ellaza-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(DataRoot)
        ' Mono reads the user's application data folder from XDG_CONFIG_HOME; the program keeps its data in
        ' that path cut after "\Ellaza" (DefaultSetup_ProgramPaths).
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", AppData)

        ' The host's zip files are built from their plain folders with the zip tool.
        Process.Start("sh", Path.Combine(RepoRoot, "stubs", "datahost", "make-zips.sh")).WaitForExit()
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start() : Port = CType(l.LocalEndpoint, IPEndPoint).Port : l.Stop()
        _server = Process.Start(New ProcessStartInfo("python3", "-m http.server " & Port & " --bind 127.0.0.1 --directory " &
            Path.Combine(RepoRoot, "stubs", "datahost", "site")) With {.UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True})
        For i As Integer = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", Port) : End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Global.Ellaza.My.Settings.DataHostAddress = "127.0.0.1:" & Port

        AddHandler _closer.Tick, AddressOf CloseMessageBoxes
        _closer.Start()
    End Sub

    ''' <summary>The folder the program keeps its data in (what it cuts from the user's application data).</summary>
    Public ReadOnly Property AppData As String
        Get
            Return Path.Combine(DataRoot, "Ellaza")
        End Get
    End Property

    ''' <summary>Creates and shows the main form as My.Application does, behind the design-time licence context.</summary>
    Public Function MainForm() As Global.Ellaza.Ellaza
        LicenseManager.CurrentContext = New System.ComponentModel.Design.DesigntimeLicenseContext()
        Dim f As Global.Ellaza.Ellaza = Global.Ellaza.My.MyProject.Forms.Ellaza
        If Not f.Visible Then f.Show()
        Pump()
        Return f
    End Function

    ''' <summary>Lets the form's message loop run (Idle handlers, timers) for a while. Mono raises Application.Idle
    ''' only inside its own message loop, not in DoEvents, so each round raises it as that loop would.</summary>
    Public Sub Pump(Optional ByVal milliseconds As Integer = 300)
        Dim until As Date = Now.AddMilliseconds(milliseconds)
        Dim raiseIdle As MethodInfo = GetType(Application).GetMethod("RaiseIdle", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
        Do
            Application.DoEvents()
            If raiseIdle IsNot Nothing Then raiseIdle.Invoke(Nothing, {EventArgs.Empty})
            Threading.Thread.Sleep(10)
        Loop While Now < until
    End Sub

    Private Sub CloseMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Dim t As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Messages.Add(If(t Is Nothing, f.Text, CStr(t.GetValue(f))))
                Dim b As Button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(c) c.Text.Replace("&", "") = Answer)
                If b IsNot Nothing Then b.PerformClick()
                If Not f.IsDisposed Then f.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _closer.Stop()
        If Not _server.HasExited Then _server.Kill()
    End Sub
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramHost)
End Class
