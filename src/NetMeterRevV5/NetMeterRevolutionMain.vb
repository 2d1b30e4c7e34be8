' Shows a small window and a tray icon with the current download and upload speeds, and keeps
' running per-day traffic totals in step with a statistics server through HTTP GET requests. Each
' Timer1 tick samples the adapter counters, adds the sample to the totals and formats the labels.
' A one-minute timer writes the totals for the current date key to the server, handles date
' rollover and re-reads the usage limits, while a five-second timer pauses that upload timer
' whenever no connection is reported. When limits are enabled, a ten-second timer compares the
' totals with them and can log off, shut down or exit. Every server exchange goes through
' DoServerRequest2, whose empty-string result stands for both an empty answer and a failed
' request.
Imports System.Security.Permissions
Imports System.Net
Imports System.Management
Imports System.IO
Imports Microsoft.Win32
Imports App.Holders
Namespace NetMeterRevV5
Partial Public NotInheritable Class NetMeterRevolutionMain

    ''' <summary>
    ''' The wininet call fills dwFlag with connection-description bits and returns nonzero when a
    ''' connection exists; IsWebConnected turns that result into a Boolean.
    ''' </summary>
    Private Declare Function InternetGetConnectedState Lib "wininet" _
    (ByRef dwFlag As Integer, ByVal dwReserved As Integer) As Integer

    Private Const INTERNET_CONNECTION_LAN As Long = &H2
    Private Const INTERNET_CONNECTION_MODEM As Long = &H1
    Private Const INTERNET_CONNECTION_PROXY As Long = &H4
    Private Const INTERNET_CONNECTION_OFFLINE As Long = &H20
    Private Const INTERNET_CONNECTION_CONFIGURED As Long = &H40
    Private Const INTERNET_RAS_INSTALLED As Long = &H10

    ''' <summary>
    ''' Returns True when the call reports a connection, and writes a label for the first matching
    ''' flag into ConnType.
    ''' </summary>
    Function IsWebConnected(Optional ByRef ConnType As String = "") As Boolean

        Dim dwFlags As Integer
        IsWebConnected = InternetGetConnectedState(dwFlags, 0)

        ' Select Case True takes the first Case whose test holds, so when several bits are set the
        ' earlier test wins: flags &H6 (LAN and proxy) give "LAN". With none of these bits set,
        ' ConnType keeps the value passed in.
        Select Case True
            Case (dwFlags And INTERNET_CONNECTION_LAN) <> 0
                ConnType = "LAN"
            Case (dwFlags And INTERNET_CONNECTION_MODEM) <> 0
                ConnType = "Modem"
            Case (dwFlags And INTERNET_CONNECTION_PROXY) <> 0
                ConnType = "PROXY"
            Case (dwFlags And INTERNET_CONNECTION_OFFLINE) <> 0
                ConnType = "OFFLINE"
            Case (dwFlags And INTERNET_CONNECTION_CONFIGURED) <> 0
                ConnType = "MODEM-BUSY"
            Case (dwFlags And INTERNET_RAS_INSTALLED) <> 0
                ConnType = "RAS Installed"
        End Select

    End Function
    ''' <summary>
    ''' Running totals for the current date key: download, upload and their sum. They are loaded
    ''' from and written back to the server and grow on every Timer1 tick.
    ''' </summary>
    Dim netdown As Long = 0
    Dim netup As Long = 0
    Dim nethub As Long = 0

    Private Delegate Sub LabelUpdateHandler(ByVal l As Label, _
                 ByVal t As String, _
                 ByVal offset As Integer)
    ''' <summary>
    ''' Source of the per-adapter samples; only entries reporting IsPrimed take part in the deltas
    ''' and speeds.
    ''' </summary>
    Private adapters As New PerformanceCounterModule.CounterMonitor
    ''' <summary>
    ''' Latest sample summed over adapters; DisplayOnTaskbar rescales these in place for display,
    ''' and CollectSpeed resets them to zero before each new sum.
    ''' </summary>
    Public downspeed As Double = 0
    Public upspeed As Double = 0

    ''' <summary>
    ''' Day key sent with every load, save and update request; UpdateDBTime moves it when the local
    ''' date changes.
    ''' </summary>
    Dim scdateString As String = DateTime.Now.ToString("ddMMyyyy")

    ''' <summary>
    ''' Compared as plain text with the server's version answer in CheckForUpdates.
    ''' </summary>
    Private currd As String = My.Application.Info.Version.ToString()

    ''' <summary>
    ''' The key under which the statistics server keeps this computer's totals and limits.
    ''' </summary>
    Private appkey As String = My.Computer.Name

    ''' <summary>
    ''' The statistics server's address, from the setting Server in App.config.
    ''' </summary>
    Private Server As String = System.Configuration.ConfigurationManager.AppSettings("Server")

    ''' <summary>
    ''' Only the value 1 starts LimitsTimer (see CheckAutoLog).
    ''' </summary>
    Private LimitsEnabled As Integer = 0

    ''' <summary>
    ''' Thresholds compared with netdown, netup and nethub; ReadLimits stores each as the server
    ''' value times 1024 × 1024, and 0 leaves that check off.
    ''' </summary>
    Private LimitDown As Integer = 0
    Private LimitUp As Integer = 0
    Private LimitHub As Integer = 0

    ''' <summary>
    ''' 1 logs the user off, 2 shuts down, 3 exits this program; any other value takes no action
    ''' when a limit is passed.
    ''' </summary>
    Private LimitAction As Integer = 0

    Private ptop As New Point

    ''' <summary>
    ''' Cursor position relative to the form's corner at mouse-down, kept so that dragging does not
    ''' make the form jump.
    ''' </summary>
    Private xpointOffset As Integer
    Private ypointOffset As Integer

    ''' <summary>
    ''' Order matters: the update check runs first and may end the program; the default bottom-right
    ''' place is set and then replaced by any stored position from GetOffset; PreLoad runs before
    ''' PreSave so that the totals already on the server are written back instead of being
    ''' overwritten with zeros.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, _
                 ByVal e As EventArgs) Handles MyBase.Load

        CheckForUpdates()

        With Me
            ' Places the form 10 pixels in from the bottom-right corner of the primary screen's
            ' working area.
            .Location = New Point(Screen.PrimaryScreen.WorkingArea.Width - .Width - 10, _
                                  Screen.PrimaryScreen.WorkingArea.Height - .Height - 10)
        End With

        GetOffset()

        NMTray.Visible = True

        ' UploadData fires every minute and CCTestTimer every five seconds; limits are first read
        ' on the first UploadData tick, so LimitsTimer cannot start during the first minute.
        UploadData.Enabled = True
        UploadData.Interval = 60000
        UploadData.Start()
        CCTestTimer.Enabled = True

        CCTestTimer.Interval = 5000
        CCTestTimer.Start()
        Try
            PreLoad()
            PreSave()
            LimitSettingsPreCheck()
            ' Failures here are ignored; each of these calls also catches its own exceptions.
            DoServerRequest2("online?key=" & appkey)

        Catch ex As Exception
        End Try

    End Sub
    Private Sub CheckForUpdates()

        Dim LatestVersion As String = DoServerRequest2("version")
        ' This is a plain string comparison, so any difference from the running version, older or
        ' newer, triggers the prompt. An empty answer means the server could not be reached.
        If LatestVersion <> "" AndAlso LatestVersion <> currd Then
            If MessageBox.Show("Version " & currd & " is installed and " & LatestVersion & " is available. Download it?", _
                               "Update", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                ' Opens the download page with the default handler and then ends the program.
                Process.Start(Server & "download")
                Application.Exit()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Asks whether a record exists for this key and day: an empty answer leads to a save of a new
    ''' record, "1" to an update, and any other text to nothing. Because a failed request also
    ''' returns "", an unreachable server leads to a save attempt, which then fails quietly in turn.
    ''' </summary>
    Public Sub PreSave()
        Try
            Select Case DoServerRequest2("exists?key=" & appkey & "&date=" & scdateString)

                Case ""

                    SavetoDB()

                Case "1"
                    UpdateDB()
            End Select
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only an empty answer to the limits query, which a failed request also produces, makes it ask
    ''' the server to create limits for this key.
    ''' </summary>
    Public Sub LimitSettingsPreCheck()
        Try
            Select Case DoServerRequest2("limits?key=" & appkey)

                Case ""
                    SaveLimits()
            End Select
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A non-empty answer to newlimits counts as an error and is reported back; unlike SavetoDB,
    ''' the answer is not trimmed first, so whitespace alone also counts.
    ''' </summary>
    Private Sub SaveLimits()
        Try
            Select Case DoServerRequest2("newlimits?key=" & appkey)

                Case ""

                Case Else
                    DoServerRequest2("error?key=" & appkey & "&in=limits")
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Parses "name=value" lines separated by line feeds; only the trimmed names down, up and hub
    ''' are used, and negative values become 0. An empty or failed answer leaves the totals as they
    ''' were. A matching name with no "=" or an unparsable number throws, which ends parsing and
    ''' leaves later lines unread.
    ''' </summary>
    Public Sub PreLoad()
        Try
            Const SEPARATOR As Char = "="c
            Dim Result As String = DoServerRequest2("load?key=" & appkey & "&date=" & scdateString)
            Dim VarArr() As String
            Dim Line As String
            For Each Line In Result.Split(ControlChars.Lf)

                VarArr = Line.Split(SEPARATOR)

                If VarArr(0).Trim() = "down" Then
                    netdown = CLng(VarArr(1))
                    If netdown > 0 Then
                    Else
                        netdown = 0
                    End If
                ElseIf VarArr(0).Trim() = "up" Then
                    netup = CLng(VarArr(1))
                    If netup > 0 Then
                    Else
                        netup = 0
                    End If
                ElseIf VarArr(0).Trim() = "hub" Then
                    nethub = CLng(VarArr(1))
                    If nethub > 0 Then
                    Else
                        nethub = 0
                    End If
                End If

            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Creates the day's record with the current totals; any answer other than blank counts as
    ''' failure and is reported with an error request naming save.
    ''' </summary>
    Public Sub SavetoDB()
        Try
            Dim Result As String = DoServerRequest2("save?key=" & appkey & "&date=" & scdateString _
                & "&down=" & netdown & "&up=" & netup & "&hub=" & nethub)

            Select Case Result.Trim()

                Case ""

                Case Else
                    DoServerRequest2("error?key=" & appkey & "&in=save")

            End Select

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same exchange as SavetoDB but for an existing record, with failures reported under update.
    ''' </summary>
    Public Sub UpdateDB()
        Try
            Dim Result As String = DoServerRequest2("update?key=" & appkey & "&date=" & scdateString _
                & "&down=" & netdown & "&up=" & netup & "&hub=" & nethub)

            Select Case Result.Trim()

                Case ""

                Case Else
                    DoServerRequest2("error?key=" & appkey & "&in=update")

            End Select

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Asks each primed adapter entry to compute its deltas before CollectSpeed reads them; an
    ''' exception from any entry ends the pass for the remaining entries.
    ''' </summary>
    Private Sub fillAdapters()

        Try
            For Each adapter As PerformanceCounterModule.CounterEntry In _
                adapters.Entries

                If adapter.IsPrimed Then

                    adapter.ComputeDeltas()

                End If

            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Sums the first and second deltas of every primed entry as download and upload speed,
    ''' clamping the running sums at zero after each entry.
    ''' </summary>
    Private Sub CollectSpeed()

        upspeed = 0
        downspeed = 0

        For Each adapter As PerformanceCounterModule.CounterEntry In _
            adapters.Entries

            If adapter.IsPrimed Then
                downspeed += adapter.GetFirstDelta()
                upspeed += adapter.GetSecondDelta()
                If downspeed < 0 Then downspeed = 0
                If upspeed < 0 Then upspeed = 0

            End If
        Next
        If downspeed < 0 OrElse upspeed < 0 Then
            MessageBox.Show("Speed values cant be negative values!", "")
            Application.Exit()
        End If

        ' Called with raw values, since DisplayOnTaskbar both adds them to the totals and rescales
        ' them for the labels.
        DisplayOnTaskbar()

    End Sub

    Private Sub DisplayOnTaskbar()

        Dim dunit = ""

        Dim txt1 = ""
        Dim txt2 = ""

        Dim ext2 = ""

        ' netdown is a Long, so the Double sum is rounded to a whole number on assignment; the
        ' totals use the raw speeds because the rescaling below comes after.
        netdown = netdown + downspeed
        netup = netup + upspeed

        ' nethub is recomputed from the two totals every time, not accumulated separately.
        nethub = netdown + netup

        ' Values below 1024 are shown as they are, values below 2^20 are divided by 1024 with "K",
        ' and larger ones are divided by 1024 twice with "M". For example 1536 gives "1.5 KB/s",
        ' 3145728 gives "3 MB/s" and 500 gives "500 B/s".
        If downspeed < 1024 Then
            dunit = ""
        ElseIf downspeed < 2 ^ 20 Then
            downspeed = downspeed / 1024
            dunit = "K"
        Else
            dunit = "M"
            downspeed = downspeed / 1024 / 1024

        End If

        If upspeed < 1024 Then
            ext2 = ""
        ElseIf upspeed < 2 ^ 20 Then
            upspeed = upspeed / 1024
            ext2 = "K"
        Else
            ext2 = "M"
            upspeed = upspeed / 1024 / 1024
        End If

        ' The "0.#" format keeps at most one decimal place.
        txt1 = txt1 & downspeed.ToString("0.#") & " " & dunit & "B/s"
        txt2 = txt2 & upspeed.ToString("0.#") & " " & ext2 & "B/s"

        Label1.Text = txt1
        Label2.Text = txt2

    End Sub

    ''' <summary>
    ''' Each Timer1 tick first lets the entries compute deltas, then sums and shows them; the tick
    ''' interval is not set here.
    ''' </summary>
    Private Sub TimerTick(ByVal sender As Object, _
                 ByVal e As EventArgs) Handles Timer1.Tick

        fillAdapters()
        CollectSpeed()

    End Sub
    ''' <summary>
    ''' Only a left click on the tray icon toggles visibility.
    ''' </summary>
    Private Sub ShowHide(sender As Object, e As MouseEventArgs) Handles NMTray.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Me.Visible Then
                Me.Visible = False

            Else
                Me.Visible = True

            End If
        End If
    End Sub
    Private Sub StatisticsMain(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewStatisticsToolStripMenuItem.Click

        Process.Start(Server & "stats?key=" & appkey)

    End Sub
    Private Sub Exitapp(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitNetMeterToolStripMenuItem.Click

        Application.Exit()

    End Sub

    ''' <summary>
    ''' Runs once a minute while UploadData is enabled; CheckConnection disables it while offline,
    ''' so saves and day rollover wait until the connection is back, while the totals keep growing
    ''' in memory.
    ''' </summary>
    Private Sub UpdateDBTime(ByVal sender As Object, ByVal e As System.EventArgs) Handles UploadData.Tick

        Dim ccdate As String = DateTime.Now.ToString("ddMMyyyy")

        ' When the local date rolls over, the date key moves to the new day and the totals start
        ' from zero, or from what is stored for that key, before PreSave writes them.
        If ccdate = scdateString Then

        Else

            scdateString = ccdate
            netdown = 0
            netup = 0
            nethub = 0
            PreLoad()

        End If

        PreSave()

        ' Limits are refreshed after each save, and ReadLimits then starts or stops LimitsTimer.
        ReadLimits()
    End Sub
    ''' <summary>
    ''' Maps aisEnable to LimitsEnabled, aisDisable, aisFrequency and aisClock to the download,
    ''' upload and combined limits, and aslogEnable to LimitAction. Limit values are multiplied by
    ''' 1024 × 1024, so 1.5 becomes 1572864. A value of 2048 or more overflows Integer, which, like
    ''' any other parse error, ends the loop and keeps the values already read.
    ''' </summary>
    Private Sub ReadLimits()
        Try
            Const SEPARATOR As Char = "="c
            Dim Result As String = DoServerRequest2("limits?key=" & appkey)
            Dim VarArr() As String
            Dim Line As String
            For Each Line In Result.Split(ControlChars.Lf)

                VarArr = Line.Split(SEPARATOR)

                If VarArr(0).Trim() = "aisEnable" Then
                    LimitsEnabled = CInt(VarArr(1))

                ElseIf VarArr(0).Trim() = "aisDisable" Then
                    LimitDown = CInt(CDbl(VarArr(1)) * 1024 * 1024)

                ElseIf VarArr(0).Trim() = "aisFrequency" Then
                    LimitUp = CInt(CDbl(VarArr(1)) * 1024 * 1024)

                ElseIf VarArr(0).Trim() = "aisClock" Then
                    LimitHub = CInt(CDbl(VarArr(1)) * 1024 * 1024)

                ElseIf VarArr(0).Trim() = "aslogEnable" Then
                    LimitAction = CInt(VarArr(1))

                End If

            Next
        Catch ex As Exception

        End Try


        ' Runs even when parsing failed, so the timer follows whatever values were read.
        CheckAutoLog()

    End Sub
    ''' <summary>
    ''' A ten-second LimitsTimer runs only while LimitsEnabled is 1; any other value stops it.
    ''' </summary>
    Private Sub CheckAutoLog()
        Try
            If LimitsEnabled = 1 Then
                With LimitsTimer
                    .Interval = 10000
                    .Enabled = True
                    .Start()

                End With

            Else
                LimitsTimer.Enabled = False
                LimitsTimer.Stop()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ShowHideFromMenu(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowHideToolStripMenuItem.Click

        If Me.Visible Then
            Me.Visible = False

        Else
            Me.Visible = True

        End If

    End Sub

    Private Sub CheckLimits(ByVal sender As Object, ByVal e As System.EventArgs) Handles LimitsTimer.Tick
        ' And binds more tightly than Or, so each limit is tested as "exceeded and non-zero", and
        ' any one of the three triggers the action. Example: LimitDown 1048576 with netdown
        ' 2000000 fires even when the other two limits are 0.
        If LimitDown < netdown And LimitDown > 0 Or
        LimitUp < netup And LimitUp > 0 Or
        LimitHub < nethub And LimitHub > 0 Then

            ' Each action first sends an alert for this key; a failed alert does not prevent the
            ' action.
            Select Case LimitAction

                Case 1
                    Try
                        DoServerRequest2("alert?key=" & appkey)

                    Catch ex As Exception

                    End Try
                    Shell("shutdown.exe -l", AppWinStyle.MinimizedFocus)

                Case 2
                    Try
                        DoServerRequest2("alert?key=" & appkey)

                    Catch ex As Exception

                    End Try
                    Shell("shutdown.exe -s", AppWinStyle.MinimizedFocus)

                Case 3
                    Try
                        DoServerRequest2("alert?key=" & appkey)

                    Catch ex As Exception

                    End Try
                    Application.Exit()

            End Select

        End If
    End Sub
    ''' <summary>
    ''' Only the Boolean result is used; it decides whether UploadData keeps firing.
    ''' </summary>
    Private Sub CheckConnection(ByVal sender As Object, ByVal e As System.EventArgs) Handles CCTestTimer.Tick

        If Not IsWebConnected() Then
            UploadData.Enabled = False
        Else
            UploadData.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Writes the value under the current user's Run key; if the key cannot be opened or written,
    ''' the exception is swallowed.
    ''' </summary>
    Public Sub AddToAutoStart _
        (ByVal name As String, ByVal path As String)

        Try
            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
            regKey.SetValue(name, path)
            regKey.Close()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' DeleteValue with False does not throw when the value is absent.
    ''' </summary>
    Public Sub RemoveFromAutostart _
        (ByVal name As String)

        Try
            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
            regKey.DeleteValue(name, False)
            regKey.Close()

        Catch ex As Exception

        End Try
    End Sub
    Private Sub SaveExitPosition()

        Try
            Dim rk As RegistryKey = Registry.CurrentUser.OpenSubKey("", True)

            If rk Is Nothing Then
                rk = Registry.CurrentUser.CreateSubKey("")
            End If

            Dim appsubkey As RegistryKey = rk.OpenSubKey("")
            appsubkey.Close()
            rk.Close()

            Dim appnmrvk As RegistryKey = Registry.CurrentUser.OpenSubKey("", True)
            appnmrvk.SetValue("NetMeterLeft", Me.Location.X)
            appnmrvk.SetValue("NetMeterTop", Me.Location.Y)
            appnmrvk.SetValue("IsRevealed", Me.TopMost.ToString())
            appnmrvk.Close()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' If opening or reading the key fails, the exception is caught and the position set in
    ''' Form1_Load stays.
    ''' </summary>
    Private Sub GetOffset()

        Try
            Dim rk As RegistryKey = Registry.CurrentUser.OpenSubKey("", True)

            'Reading Offset Preferences

            Dim pointLeft As Integer = CInt(rk.GetValue("NetMeterLeft", Me.Left))
            Dim pointTop As Integer = CInt(rk.GetValue("NetMeterTop", Me.Top))
            ' CBool parses the "True"/"False" text written by SaveExitPosition. If the values
            ' are absent, the current position and topmost state stay.
            Dim pointReveal As Boolean = CBool(rk.GetValue("IsRevealed", Me.TopMost))

            Me.TopMost = pointReveal
            rk.Close()
            Me.Location = New Point(pointLeft, pointTop)

        Catch ex As Exception

        End Try

    End Sub
    Private Sub MovetoDefaultExitPosition(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles SetDefaultFormPositionToolStripMenuItem.Click

        With Me
            .Location = New Point(Screen.PrimaryScreen.WorkingArea.Width - .Width - 10, _
                                  Screen.PrimaryScreen.WorkingArea.Height - .Height - 10)
        End With

    End Sub
    Private Sub ReportaBug(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportABugToolStripMenuItem.Click

        Process.Start(Server & "bug")

    End Sub

    ''' <summary>
    ''' Removes any existing entry first, so the Run value ends up pointing at the current
    ''' executable path.
    ''' </summary>
    Private Sub EnableAutoStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles EnableToolStripMenuItem.Click

        RemoveFromAutostart("NetMeter Revolution")
        AddToAutoStart _
            ("NetMeter Revolution",
             Application.ExecutablePath)

    End Sub
    Private Sub DisableAutoStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles DisableToolStripMenuItem.Click
        RemoveFromAutostart("NetMeter Revolution")
    End Sub
    ''' <summary>
    ''' Example: a cursor at (500, 300) with the form at (450, 280) stores (50, 20); moving the
    ''' cursor to (600, 400) then puts the form at (550, 380).
    ''' </summary>
    Private Sub Form1_MouseDown _
    (ByVal sender As Object, ByVal e As MouseEventArgs) _
    Handles Me.MouseDown

        Me.xpointOffset = Cursor.Position.X - Me.Location.X
        Me.ypointOffset = Cursor.Position.Y - Me.Location.Y

    End Sub
    Private Sub Form1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) _
    Handles Me.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then

            ptop = Cursor.Position
            ptop.X = ptop.X - xpointOffset
            ptop.Y = ptop.Y - ypointOffset
            Me.Location = ptop

        End If
    End Sub
    Private Sub Donation(ByVal sender As Object, ByVal e As System.EventArgs) Handles DonateToolStripMenuItem.Click

        Process.Start(Server & "donate")

    End Sub
    Private Sub AlwaysOnTopEnable(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrueToolStripMenuItem.Click

        Me.TopMost = True

    End Sub
    Private Sub AlwaysOnTopDisable(ByVal sender As Object, ByVal e As System.EventArgs) Handles FalseToolStripMenuItem.Click

        Me.TopMost = False

    End Sub
    ''' <summary>
    ''' Only left-button clicks act.
    ''' </summary>
    Private Sub extnmbtn_Click(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _extnmbtn2.Click
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Application.Exit()
        End If
    End Sub
    Private Sub viewstatsbtn_Click(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _viewstatsbtn2.Click
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Process.Start(Server & "stats?key=" & appkey)
        End If
    End Sub
    ''' <summary>
    ''' The whole response body is returned. Any exception from creating the
    ''' request, fetching the response or reading it is caught here, and the function returns an
    ''' empty string.
    ''' </summary>
    Public Function DoServerRequest2(ByVal page As String) As String

        Dim oResponse As System.IO.Stream = Nothing
        Try
            Dim sContents As String
            Dim oSR As StreamReader
            ' The page text is appended directly to Server with no separator added, so Server &
            ' "version" is the full address of the version request.
            Dim oWR As WebRequest = WebRequest.Create(Server & page)
            oResponse = oWR.GetResponse().GetResponseStream()
            oSR = New StreamReader(oResponse)

            sContents = oSR.ReadToEnd()
            ' On success the stream is disposed before the reader that wraps it; on failure only
            ' the stream, if one was obtained, is disposed.
            oResponse.Dispose()
            oSR.Dispose()
            DoServerRequest2 = sContents

        Catch ex As Exception
            If oResponse IsNot Nothing Then oResponse.Dispose()
            DoServerRequest2 = ""

        End Try
    End Function
End Class
End Namespace
