Imports System.IO
Imports System.Net.NetworkInformation
Imports NetMeterRevV5
Imports App.Tests.Desktop

''' <summary>What the form stores on the statistics server and reads from it.</summary>
<Collection("Desktop")>
Public Class ServerTests

    ''' <summary>
    ''' The tests take the form's key to be the machine name, and read the server under it.
    ''' </summary>
    Private Shared ReadOnly Key As String = Environment.MachineName
    Private Shared ReadOnly Today As String = DateTime.Now.ToString("ddMMyyyy")
    ''' <summary>
    ''' In the stubs folder, which the fixture puts first on PATH; the limit tests read from it the
    ''' arguments a shutdown was started with.
    ''' </summary>
    Private Shared ReadOnly ShutdownLog As String = Path.Combine(Stubs, "shutdown.log")

    Private Shared Function Total(ByVal f As NetMeterRevolutionMain) As Long
        Return CLng(Field("netdown").GetValue(f))
    End Function

    Private Shared Function Alerts() As Integer
        ' Takes the count from the stats page's "alerts: N" text; a key with no alerts shows 0
        ' there.
        Return CInt(Text.RegularExpressions.Regex.Match(Fetch("stats?key=" & Key), "alerts: (\d+)").Groups(1).Value)
    End Function

    ''' <summary>A form, shown, that has counted some traffic and been through one minute's save.</summary>
    Private Shared Function CountedForm() As NetMeterRevolutionMain
        Dim f As New NetMeterRevolutionMain()
        f.Show()
        ' The ticks before and after the traffic bracket it, so those 100000 loopback bytes fall
        ' into the counted download.
        Tick(f.Timer1)
        MakeTraffic(100000)
        Tick(f.Timer1)
        Tick(f.UploadData)
        Return f
    End Function

    Private Shared Function ShutdownArguments() As String
        ' Polls up to 50 times, 100 ms apart, so for about five seconds; Nothing means no shutdown
        ' was started.
        For i As Integer = 1 To 50
            If File.Exists(ShutdownLog) Then Return File.ReadAllText(ShutdownLog).Trim()
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub TotalsAreSavedEachMinuteAndLoadedBackAtStart()
        Dim f As NetMeterRevolutionMain = CountedForm()
        Dim down As Long = Total(f)
        Assert.True(down > 100000)
        ' The load page answers down, up and hub on separate lines; only the down line is
        ' compared.
        Assert.StartsWith("down=" & down & vbLf, Fetch("load?key=" & Key & "&date=" & Today))
        f.Dispose()
        f = New NetMeterRevolutionMain()
        f.Show()
        Assert.Equal(down, Total(f))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub NewDateLoadsThatDaysTotals()
        Dim f As NetMeterRevolutionMain = CountedForm()
        Dim stored As Long = Total(f)
        ' A past date makes the next UploadData tick see the day change; netdown is then set to 5,
        ' so a reload can be told apart from a kept count.
        Field("scdateString").SetValue(f, "01012000")
        Field("netdown").SetValue(f, 5L)
        Tick(f.UploadData)
        Assert.Equal(Today, Field("scdateString").GetValue(f))
        Assert.Equal(stored, Total(f))
        ' A fresh key has nothing stored for today, so the same date change now loads zero.
        Field("appkey").SetValue(f, "nothing stored " & Guid.NewGuid().ToString())
        Field("scdateString").SetValue(f, "01012000")
        Tick(f.UploadData)
        Assert.Equal(0L, Total(f))
        f.Dispose()
    End Sub

    ' On a thread of its own, so no quit message left by another test's exit ends the modal box.
    Private Shared Function UpdatePrompt(ByVal server As String) As String
        Dim prompt As String = Nothing
        Dim ui As New Threading.Thread(
            Sub()
                Dim f As New NetMeterRevolutionMain()
                Field("Server").SetValue(f, server)
                ' A Windows Forms timer ticks only while this thread runs a message loop, which
                ' during Show is the modal Update box's own loop; answering No closes the box.
                Dim answer As New Timer With {.Interval = 200}
                AddHandler answer.Tick, Sub()
                                            For Each open As Form In Application.OpenForms
                                                If open.Text = "Update" Then
                                                    prompt = open.Text
                                                    open.DialogResult = DialogResult.No
                                                End If
                                            Next
                                        End Sub
                answer.Start()
                f.Show()
                answer.Stop()
                f.Dispose()
            End Sub)
        ui.Start()
        ui.Join()
        Return prompt
    End Function

    <Fact>
    Public Sub UpdateCheckPromptsWhenTheServerHasAnotherVersion()
        ' This server has its own port and a version unlike the program's, so the form's update
        ' check finds a difference.
        Dim other As Process = StartServer("http://localhost:8092/", "9.9.9.9")
        Dim prompt As String = UpdatePrompt("http://localhost:8092/")
        other.Kill()
        other.WaitForExit()
        Assert.Equal("Update", prompt)
        ' With that server killed, nothing answers at this address, and the check gives no prompt.
        Assert.Null(UpdatePrompt("http://localhost:8092/"))
    End Sub

    ' Under Mono, Process.Start of a URL fails with Win32Exception (see shared/mono-notes.md): the
    ' click's attempt shows as that, and the page it names is fetched from the server.
    <Fact>
    Public Sub StatisticsOpensThisKeysStatsPage()
        Dim f As New NetMeterRevolutionMain()
        Assert.Throws(Of ComponentModel.Win32Exception)(Sub() f.ViewStatisticsToolStripMenuItem.PerformClick())
        Assert.Throws(Of ComponentModel.Win32Exception)(Sub() Raise(f._viewstatsbtn2, "OnClick", LeftButton()))
        Assert.Contains("Statistics of " & Key, Fetch("stats?key=" & Key))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub DonateAndReportABugOpenTheirPages()
        Dim f As New NetMeterRevolutionMain()
        Assert.Throws(Of ComponentModel.Win32Exception)(Sub() f.DonateToolStripMenuItem.PerformClick())
        Assert.Throws(Of ComponentModel.Win32Exception)(Sub() f.ReportABugToolStripMenuItem.PerformClick())
        Assert.Contains("donate", Fetch("donate"))
        Assert.Contains("bug", Fetch("bug"))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub LimitOverNotifiesTheServerAndLogsOff()
        ' aisDisable is set small enough that the traffic CountedForm makes is over it, and
        ' aslogEnable=1 picks logging off.
        Fetch("setlimits?key=" & Key & "&aisEnable=1&aisDisable=0.001&aslogEnable=1")
        File.Delete(ShutdownLog)
        Dim before As Integer = Alerts()
        Dim f As NetMeterRevolutionMain = CountedForm()
        Assert.True(f.LimitsTimer.Enabled)
        Assert.Equal(10000, f.LimitsTimer.Interval)
        Tick(f.LimitsTimer)
        Assert.Equal(before + 1, Alerts())
        Assert.Equal("-l", ShutdownArguments())
        f.Dispose()
    End Sub

    <Fact>
    Public Sub DisabledOrZeroLimitsDoNothing()
        ' aisEnable=0 keeps the limits timer off, even with a limit that would be passed and the
        ' exit action chosen.
        Fetch("setlimits?key=" & Key & "&aisEnable=0&aisDisable=0.001&aslogEnable=3")
        Dim f As NetMeterRevolutionMain = CountedForm()
        Assert.False(f.LimitsTimer.Enabled)
        ' Limits not named in setlimits become 0 on this server, so every limit is now zero;
        ' UploadData is then ticked so the form reads them again.
        Fetch("setlimits?key=" & Key & "&aisEnable=1&aslogEnable=3")
        Tick(f.UploadData)
        Dim before As Integer = Alerts()
        Tick(f.LimitsTimer)
        Assert.Equal(before, Alerts())
        Assert.False(f.IsDisposed)
        f.Dispose()
    End Sub

    <Theory>
    <InlineData(2, "-s")>
    <InlineData(3, Nothing)>
    Public Sub LimitActionsShutDownOrExit(ByVal action As Integer, ByVal shutdown As String)
        ' A small aisClock limit, which the counted form passes by its first LimitsTimer tick.
        Fetch("setlimits?key=" & Key & "&aisEnable=1&aisClock=0.001&aslogEnable=" & action)
        File.Delete(ShutdownLog)
        Dim f As NetMeterRevolutionMain = CountedForm()
        Tick(f.LimitsTimer)
        Assert.Equal(shutdown, ShutdownArguments())
        Assert.Equal(action = 3, f.IsDisposed)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub ConnectionCheckResumesTheMinuteSaveWhileConnected()
        ' Connected here means that some non-loopback interface is up.
        Dim connected As Boolean = NetworkInterface.GetAllNetworkInterfaces().Any(Function(n) n.OperationalStatus = OperationalStatus.Up AndAlso n.NetworkInterfaceType <> NetworkInterfaceType.Loopback)
        Dim f As New NetMeterRevolutionMain()
        ' UploadData starts in the state opposite to the expected one, so the assertion shows that
        ' the CCTestTimer tick set it.
        f.UploadData.Enabled = Not connected
        Tick(f.CCTestTimer)
        Assert.Equal(connected, f.UploadData.Enabled)
        f.Dispose()
    End Sub

End Class
