Namespace NetMeterRevV5
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial NotInheritable Class NetMeterRevolutionMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            DoServerRequest2("offline?key=" & appkey)
            PreSave()
            SaveExitPosition()
            If disposing Then
                ' Under Mono, a tray icon disposed while shown leaves a window whose finalizer blocks the exit.
                NMTray.Visible = False
                If (Not (components) Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NetMeterRevolutionMain))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NMTray = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ShowHideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DonateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportABugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewStatisticsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AlwaysOnTopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TrueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FalseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoStartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetDefaultFormPositionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitNetMeterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me._extnmbtn2 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me._viewstatsbtn2 = New System.Windows.Forms.Label()
        Me.UploadData = New System.Windows.Forms.Timer(Me.components)
        Me.LimitsTimer = New System.Windows.Forms.Timer(Me.components)
        Me.CCTestTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(49, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(186, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, 13)
        Me.Label2.TabIndex = 1
        '
        'NMTray
        '
        Me.NMTray.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NMTray.Icon = CType(resources.GetObject("NMTray.Icon"), System.Drawing.Icon)
        Me.NMTray.Text = "NetMeter Revolution"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowHideToolStripMenuItem, Me.DonateToolStripMenuItem, Me.ReportABugToolStripMenuItem, Me.ViewStatisticsToolStripMenuItem, Me.AlwaysOnTopToolStripMenuItem, Me.AutoStartToolStripMenuItem, Me.SetDefaultFormPositionToolStripMenuItem, Me.ExitNetMeterToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(209, 180)
        '
        'ShowHideToolStripMenuItem
        '
        Me.ShowHideToolStripMenuItem.Name = "ShowHideToolStripMenuItem"
        Me.ShowHideToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.ShowHideToolStripMenuItem.Text = "Show \ Hide"
        '
        'DonateToolStripMenuItem
        '
        Me.DonateToolStripMenuItem.Name = "DonateToolStripMenuItem"
        Me.DonateToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.DonateToolStripMenuItem.Text = "Donate, if you want!"
        '
        'ReportABugToolStripMenuItem
        '
        Me.ReportABugToolStripMenuItem.Name = "ReportABugToolStripMenuItem"
        Me.ReportABugToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.ReportABugToolStripMenuItem.Text = "Report a Bug"
        '
        'ViewStatisticsToolStripMenuItem
        '
        Me.ViewStatisticsToolStripMenuItem.Name = "ViewStatisticsToolStripMenuItem"
        Me.ViewStatisticsToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.ViewStatisticsToolStripMenuItem.Text = "Statistics"
        '
        'AlwaysOnTopToolStripMenuItem
        '
        Me.AlwaysOnTopToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TrueToolStripMenuItem, Me.FalseToolStripMenuItem})
        Me.AlwaysOnTopToolStripMenuItem.Name = "AlwaysOnTopToolStripMenuItem"
        Me.AlwaysOnTopToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.AlwaysOnTopToolStripMenuItem.Text = "Always On Top"
        '
        'TrueToolStripMenuItem
        '
        Me.TrueToolStripMenuItem.Name = "TrueToolStripMenuItem"
        Me.TrueToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.TrueToolStripMenuItem.Text = "Enable & Revert"
        '
        'FalseToolStripMenuItem
        '
        Me.FalseToolStripMenuItem.Name = "FalseToolStripMenuItem"
        Me.FalseToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.FalseToolStripMenuItem.Text = "Disable"
        '
        'AutoStartToolStripMenuItem
        '
        Me.AutoStartToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnableToolStripMenuItem, Me.DisableToolStripMenuItem})
        Me.AutoStartToolStripMenuItem.Name = "AutoStartToolStripMenuItem"
        Me.AutoStartToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.AutoStartToolStripMenuItem.Text = "AutoStart"
        '
        'EnableToolStripMenuItem
        '
        Me.EnableToolStripMenuItem.Name = "EnableToolStripMenuItem"
        Me.EnableToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.EnableToolStripMenuItem.Text = "Enable"
        '
        'DisableToolStripMenuItem
        '
        Me.DisableToolStripMenuItem.Name = "DisableToolStripMenuItem"
        Me.DisableToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.DisableToolStripMenuItem.Text = "Disable"
        '
        'SetDefaultFormPositionToolStripMenuItem
        '
        Me.SetDefaultFormPositionToolStripMenuItem.Name = "SetDefaultFormPositionToolStripMenuItem"
        Me.SetDefaultFormPositionToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.SetDefaultFormPositionToolStripMenuItem.Text = "Reset window position"
        '
        'ExitNetMeterToolStripMenuItem
        '
        Me.ExitNetMeterToolStripMenuItem.Name = "ExitNetMeterToolStripMenuItem"
        Me.ExitNetMeterToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.ExitNetMeterToolStripMenuItem.Text = "Exit NetMeter Revolution"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me._extnmbtn2)
        Me.Panel1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Panel1.Location = New System.Drawing.Point(296, 10)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(51, 18)
        Me.Panel1.TabIndex = 2
        '
        'extnmbtn
        '
        Me._extnmbtn2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._extnmbtn2.AutoSize = True
        Me._extnmbtn2.BackColor = System.Drawing.Color.Transparent
        Me._extnmbtn2.Location = New System.Drawing.Point(4, 3)
        Me._extnmbtn2.Name = "extnmbtn"
        Me._extnmbtn2.Size = New System.Drawing.Size(44, 13)
        Me._extnmbtn2.TabIndex = 4
        Me._extnmbtn2.Text = "Back to"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me._viewstatsbtn2)
        Me.Panel2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Panel2.Location = New System.Drawing.Point(357, 10)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(55, 18)
        Me.Panel2.TabIndex = 3
        '
        'viewstatsbtn
        '
        Me._viewstatsbtn2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._viewstatsbtn2.AutoSize = True
        Me._viewstatsbtn2.BackColor = System.Drawing.Color.Transparent
        Me._viewstatsbtn2.Location = New System.Drawing.Point(-1, 3)
        Me._viewstatsbtn2.Name = "viewstatsbtn"
        Me._viewstatsbtn2.Size = New System.Drawing.Size(57, 13)
        Me._viewstatsbtn2.TabIndex = 5
        Me._viewstatsbtn2.Text = "Stats"
        '
        'UploadData
        '
        Me.UploadData.Interval = 1000
        '
        'LimitsTimer
        '
        '
        'CCTestTimer
        '
        Me.CCTestTimer.Interval = 5000
        '
        'NetMeterRevolutionMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.mod2
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(432, 40)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NetMeterRevolutionMain"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "NetMeter Revolution"
        Me.TopMost = True
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NMTray As System.Windows.Forms.NotifyIcon
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ViewStatisticsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitNetMeterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UploadData As Timer
    Friend WithEvents ShowHideToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AutoStartToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EnableToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DisableToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SetDefaultFormPositionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AlwaysOnTopToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TrueToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FalseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LimitsTimer As Timer
    Friend WithEvents CCTestTimer As Timer
    Friend WithEvents ReportABugToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DonateToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents _extnmbtn2 As Label
    Friend WithEvents _viewstatsbtn2 As Label
End Class
End Namespace
