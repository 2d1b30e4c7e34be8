Imports System.IO
Imports System.Net.Sockets
Imports System.Reflection
Imports Microsoft.Win32
Imports NetMeterRevV5

''' <summary>
''' The tests share one collection, so no two forms run at once. Its fixture starts the stand-in
''' statistics server at the test config's address with the program's own version, puts stubs/
''' first on PATH, and puts back the registry values that the form writes.
''' </summary>
<CollectionDefinition("Desktop")>
Public Class DesktopCollection
    Implements ICollectionFixture(Of Desktop)
End Class

''' <summary>
''' Built once for the whole Desktop collection and disposed after its last test; its shared members
''' are helpers that the test classes import.
''' </summary>
Public Class Desktop
    Implements IDisposable

    Public Const RunKey As String = "Software\Microsoft\Windows\CurrentVersion\Run"
    Public Shared ReadOnly PositionValues As String() = {"NetMeterLeft", "NetMeterTop", "IsRevealed"}
    ''' <summary>
    ''' Fetch appends page names straight to this address, so it must end with a slash.
    ''' </summary>
    Public Shared ReadOnly Server As String = Configuration.ConfigurationManager.AppSettings("Server")
    Public Shared ReadOnly Stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs"))
    Private ReadOnly StatServer As Process
    ''' <summary>
    ''' Keyed by value name, or by RunKey for the Run value; Nothing means the value was absent, and
    ''' Dispose deletes it again.
    ''' </summary>
    Private ReadOnly Saved As New Dictionary(Of String, Object)

    Public Sub New()
        ' Ensures the Run key exists, so the OpenSubKey below cannot return Nothing.
        Registry.CurrentUser.CreateSubKey(RunKey).Close()
        For Each name As String In PositionValues
            Saved(name) = Registry.CurrentUser.GetValue(name)
        Next
        Saved(RunKey) = Registry.CurrentUser.OpenSubKey(RunKey).GetValue("NetMeter Revolution")
        ' Only this process's PATH changes, so programs that the form starts by name are found in
        ' stubs first.
        Environment.SetEnvironmentVariable("PATH", Stubs & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        ' Given the program's own version, the form sees no newer release; the update test starts
        ' a second server to get one.
        StatServer = StartServer(Server, GetType(NetMeterRevolutionMain).Assembly.GetName().Version.ToString())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StatServer.Kill()
        For Each value As KeyValuePair(Of String, Object) In Saved
            ' OpenSubKey("") with write access opens the HKEY_CURRENT_USER root, where the
            ' position values live.
            Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(If(value.Key = RunKey, RunKey, ""), True)
            Dim name As String = If(value.Key = RunKey, "NetMeter Revolution", value.Key)
            If value.Value Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, value.Value)
        Next
    End Sub

    ''' <summary>Starts StatServer.exe under Mono and returns once it listens.</summary>
    Public Shared Function StartServer(ByVal prefix As String, ByVal version As String) As Process
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StatServer.exe")
        Dim info As New ProcessStartInfo("mono", """" & exe & """ " & prefix & " " & version) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim p As Process = Process.Start(info)
        ' The server prints its first line only after its listener starts, so this read waits
        ' until the server can answer.
        p.StandardOutput.ReadLine()
        Return p
    End Function

    Public Shared Function Fetch(ByVal page As String) As String
        Using client As New Net.WebClient()
            Return client.DownloadString(Server & page)
        End Using
    End Function

    ''' <summary>Calls a member that the form or a control keeps to itself, such as a timer's OnTick.</summary>
    Public Shared Sub Raise(ByVal target As Object, ByVal method As String, ParamArray args As Object())
        Try
            target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
        Catch ex As TargetInvocationException
            ' Unwrapping lets Assert.Throws see the method's own exception, such as a
            ' Win32Exception from Process.Start.
            Throw ex.InnerException
        End Try
    End Sub

    Public Shared Sub Tick(ByVal timer As Timer)
        ' Raises Tick at once, whether or not the timer is enabled or its interval has passed.
        Raise(timer, "OnTick", EventArgs.Empty)
    End Sub

    Public Shared Function Field(ByVal name As String) As FieldInfo
        Return GetType(NetMeterRevolutionMain).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

    ''' <summary>Sends this many bytes over loopback, from one socket to another.</summary>
    Public Shared Sub MakeTraffic(ByVal bytes As Integer)
        Dim listener As New TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Using client As New TcpClient()
            client.Connect(CType(listener.LocalEndpoint, Net.IPEndPoint))
            Using peer As TcpClient = listener.AcceptTcpClient()
                ' Draining on another task keeps the write below from blocking once the socket
                ' buffers fill.
                Dim reading As Threading.Tasks.Task = Threading.Tasks.Task.Run(Sub() peer.GetStream().CopyTo(Stream.Null))
                client.GetStream().Write(New Byte(bytes - 1) {}, 0, bytes)
                ' Ending the send side lets CopyTo return, so after the Wait every byte has
                ' crossed.
                client.Client.Shutdown(SocketShutdown.Send)
                reading.Wait()
            End Using
        End Using
        listener.Stop()
    End Sub

    Public Shared Function LeftButton() As MouseEventArgs
        Return New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
    End Function

End Class
