Imports System.IO
Imports Microsoft.Win32
Imports NetMeterRevV5
Imports App.Tests.Desktop

''' <summary>The strip, its tray icon and menu, and what it keeps in the registry.</summary>
<Collection("Desktop")>
Public Class StripTests

    ''' <summary>
    ''' The point is 10 pixels in from the working area's right and bottom edges; a 1920×1040 area
    ''' with a 300×30 form gives (1610, 1000).
    ''' </summary>
    Private Shared Function Corner(ByVal f As Form) As Point
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        Return New Point(area.Width - f.Width - 10, area.Height - f.Height - 10)
    End Function

    <Fact>
    Public Sub StartOpensInTheCornerThenAtTheSavedPosition()
        ' Deleting the saved position and topmost values makes the form fall back to the corner.
        Dim hkcu As RegistryKey = Registry.CurrentUser.OpenSubKey("", True)
        For Each name As String In PositionValues
            hkcu.DeleteValue(name, False)
        Next
        Using f As New NetMeterRevolutionMain()
            f.Show()
            Assert.Equal(Corner(f), f.Location)
            Assert.Equal(FormBorderStyle.None, f.FormBorderStyle)
            Assert.True(f.TopMost)
            Assert.True(f.NMTray.Visible)
        End Using
        ' Under Mono, the form's closing of its own handle to this key ends this one too.
        hkcu = Registry.CurrentUser.OpenSubKey("", True)
        hkcu.SetValue("NetMeterLeft", 123)
        hkcu.SetValue("NetMeterTop", 45)
        ' Stored as the string "False", which the next start reads back as not topmost.
        hkcu.SetValue("IsRevealed", "False")
        Using f As New NetMeterRevolutionMain()
            f.Show()
            Assert.Equal(New Point(123, 45), f.Location)
            Assert.False(f.TopMost)
        End Using
    End Sub

    <Fact>
    Public Sub SecondLaunchExitsAndLeavesTheFirstRunning()
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "App.exe")
        Dim first As Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False})
        Try
            ' Gives the first instance time to start before the second one is launched.
            Threading.Thread.Sleep(5000)
            Dim second As Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False})
            ' The second instance has to quit on its own within 30 seconds with exit code 0, while
            ' the first keeps running.
            Assert.True(second.WaitForExit(30000))
            Assert.Equal(0, second.ExitCode)
            Assert.False(first.HasExited)
        Finally
            ' Kills the first instance even when an assertion fails, so it does not outlive the
            ' test.
            first.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub SpeedsShowAsANumberWithItsUnitAfterTheTick()
        Using f As New NetMeterRevolutionMain()
            ' The ticks bracket 4,000,000 loopback bytes, so both speeds reach MB/s and start with
            ' a nonzero digit.
            Tick(f.Timer1)
            MakeTraffic(4000000)
            Tick(f.Timer1)
            Assert.Matches("^[1-9][0-9.]* MB/s$", f.Label1.Text)
            Assert.Matches("^[1-9][0-9.]* MB/s$", f.Label2.Text)
        End Using
    End Sub

    <Fact>
    Public Sub UnitFollowsTheSpeed()
        Using f As New NetMeterRevolutionMain()
            ' 500 stays in B/s; 2048 is 2 × 1024, shown as 2 KB/s; 3145728 is 3 × 1048576, shown
            ' as 3 MB/s.
            f.downspeed = 500
            f.upspeed = 2048
            ' DisplayOnTaskbar is private, so it is called through Raise.
            Raise(f, "DisplayOnTaskbar")
            Assert.Equal("500 B/s", f.Label1.Text)
            Assert.Equal("2 KB/s", f.Label2.Text)
            f.downspeed = 3145728
            Raise(f, "DisplayOnTaskbar")
            Assert.Equal("3 MB/s", f.Label1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TrayLeftClickAndMenuToggleTheStrip()
        Using f As New NetMeterRevolutionMain()
            f.Show()
            Raise(f.NMTray, "OnMouseClick", LeftButton())
            Assert.False(f.Visible)
            ' A right click leaves the hidden strip hidden; only left clicks toggle it.
            Raise(f.NMTray, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
            Assert.False(f.Visible)
            Raise(f.NMTray, "OnMouseClick", LeftButton())
            Assert.True(f.Visible)
            f.ShowHideToolStripMenuItem.PerformClick()
            Assert.False(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub AlwaysOnTopEnableAndDisable()
        Using f As New NetMeterRevolutionMain()
            f.FalseToolStripMenuItem.PerformClick()
            Assert.False(f.TopMost)
            f.TrueToolStripMenuItem.PerformClick()
            Assert.True(f.TopMost)
        End Using
    End Sub

    <Fact>
    Public Sub AutoStartEnableWritesTheRunValueAndDisableRemovesIt()
        Using f As New NetMeterRevolutionMain()
            f.EnableToolStripMenuItem.PerformClick()
            ' Compared with this process's Application.ExecutablePath, which the form also sees,
            ' since it runs in the same process.
            Assert.Equal(Application.ExecutablePath, Registry.CurrentUser.OpenSubKey(RunKey).GetValue("NetMeter Revolution"))
            f.DisableToolStripMenuItem.PerformClick()
            Assert.Null(Registry.CurrentUser.OpenSubKey(RunKey).GetValue("NetMeter Revolution"))
        End Using
    End Sub

    <Fact>
    Public Sub ResetWindowPositionGoesBackToTheCorner()
        Using f As New NetMeterRevolutionMain()
            f.Show()
            ' The form is moved away from the corner first, so the reset has something to undo.
            f.Location = New Point(30, 30)
            f.SetDefaultFormPositionToolStripMenuItem.PerformClick()
            Assert.Equal(Corner(f), f.Location)
        End Using
    End Sub

    <Fact>
    Public Sub DragFollowsTheMouseWhileTheLeftButtonIsHeld()
        Using f As New NetMeterRevolutionMain()
            f.Show()
            f.Location = New Point(100, 100)
            ' With the form at (100, 100) and the cursor at (150, 120), the grab offset is (50,
            ' 20); moving the cursor to (250, 170) should put the form at (200, 150).
            Cursor.Position = New Point(150, 120)
            Raise(f, "OnMouseDown", LeftButton())
            Cursor.Position = New Point(250, 170)
            Raise(f, "OnMouseMove", LeftButton())
            Assert.Equal(New Point(200, 150), f.Location)
            Cursor.Position = New Point(300, 300)
            ' Without the left button held, cursor moves leave the form where it is.
            Raise(f, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 0, 0, 0))
            Assert.Equal(New Point(200, 150), f.Location)
        End Using
    End Sub

    <Fact>
    Public Sub ExitSavesPositionAndTopmostForTheNextStart()
        Dim f As New NetMeterRevolutionMain()
        f.Show()
        f.Location = New Point(321, 123)
        f.TopMost = False
        ' Exit disposes the form after storing its position and topmost, which the next start
        ' reads back.
        f.ExitNetMeterToolStripMenuItem.PerformClick()
        Assert.True(f.IsDisposed)
        f = New NetMeterRevolutionMain()
        f.Show()
        Assert.Equal(New Point(321, 123), f.Location)
        Assert.False(f.TopMost)
        ' The exit button on the strip also disposes the form.
        Raise(f._extnmbtn2, "OnClick", LeftButton())
        Assert.True(f.IsDisposed)
    End Sub

End Class
