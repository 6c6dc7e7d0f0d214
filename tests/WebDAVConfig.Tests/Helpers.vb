Imports System.Reflection

' The tests share the settings files, the current folder and the message loop, so they run one
' at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the web service stand-in (stubs/WebDAVService) on a free localhost port with the data
''' that the test gives, and stops it at Dispose.
''' </summary>
Public Class ServiceStandIn
    Implements IDisposable

    Public ReadOnly Url As String
    Public ReadOnly DataFile As String = Path.GetTempFileName()
    Private ReadOnly service As Process

    Public Sub New(data As String)
        File.WriteAllText(DataFile, JObject.Parse(data).ToString())
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Url = "http://localhost:" & port & "/"
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WebDAVService.exe")
        service = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & port & " """ & DataFile & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        service.StandardOutput.ReadLine() ' It prints once it listens.
    End Sub

    Public Function Data() As JObject
        Return JObject.Parse(File.ReadAllText(DataFile))
    End Function

    Public Function Company(companyKey As Long) As JObject
        Return Data()("companies").Children(Of JObject).First(Function(c) CLng(c("CompanyKey")) = companyKey)
    End Function

    Public Function Row(companyKey As Long, list As String, keyName As String, key As Long) As JObject
        Return Company(companyKey)(list).Children(Of JObject).First(Function(r) CLng(r(keyName)) = key)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        service.Kill()
        service.WaitForExit()
    End Sub

End Class

''' <summary>
''' Answers the message and input boxes that the code under test opens, while it runs a message
''' loop on this thread: each box gets the next answer ("Yes", "No", "OK", or "OK:text" to type the
''' text first; "OK" once they run out), and Shown keeps what each said as "title: message".
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Shown As New List(Of String)
    Private ReadOnly answers As Queue(Of String)
    Private ReadOnly answered As New HashSet(Of Form)
    Private WithEvents timer As New Timer With {.Interval = 50}

    Public Sub New(ParamArray answers() As String)
        Me.answers = New Queue(Of String)(answers)
        timer.Start()
    End Sub

    Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form).ToList
            If TypeOf box Is Main OrElse answered.Contains(box) Then Continue For
            answered.Add(box)
            Dim message = box.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(box)
            Shown.Add(box.Text & ": " & If(message, String.Join(" ", box.Controls.OfType(Of Label).Select(Function(l) l.Text))))
            Dim answer() As String = If(answers.Count > 0, answers.Dequeue(), "OK").Split({":"c}, 2)
            If answer.Length > 1 Then box.Controls.OfType(Of TextBox).First().Text = answer(1)
            box.Controls.OfType(Of Button).First(Function(b) b.Text = answer(0)).PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub

End Class

''' <summary>
''' Keeps this program's settings file (the test host's) and the current folder as they were
''' before each test, so a save in one test is not read by the next.
''' </summary>
Public MustInherit Class SettingsTest
    Implements IDisposable

    Protected ReadOnly SettingsFile As String = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile
    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "webdav-test-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly savedSettings As String = File.ReadAllText(SettingsFile)
    Private ReadOnly savedFolder As String = Environment.CurrentDirectory

    Protected Sub New()
        Directory.CreateDirectory(Folder)
        Environment.CurrentDirectory = Folder
    End Sub

    ''' <summary>
    ''' The value of an appSettings key in a settings file, or Nothing.
    ''' </summary>
    Protected Shared Function Setting(file As String, key As String) As String
        Return XDocument.Load(file).Descendants("add").Where(Function(a) a.@key = key).Select(Function(a) a.@value).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Reads the settings file again, as a restart of the program does. Mono keeps the file it read
    ''' in its configuration system, which RefreshSection does not clear.
    ''' </summary>
    Protected Shared Sub Restart()
        Dim system As Object = GetType(Configuration.ConfigurationManager).GetField("configSystem", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        system.GetType.GetField("cfg", BindingFlags.NonPublic Or BindingFlags.Instance)?.SetValue(system, Nothing)
        Configuration.ConfigurationManager.RefreshSection("appSettings")
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = savedFolder
        File.WriteAllText(SettingsFile, savedSettings)
        Restart()
        Directory.Delete(Folder, True)
    End Sub

End Class
