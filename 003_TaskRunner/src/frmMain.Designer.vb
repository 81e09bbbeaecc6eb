Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents ctmMain As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents nicMain As System.Windows.Forms.NotifyIcon
    Friend WithEvents timEml As System.Windows.Forms.Timer
    Friend WithEvents mnuTS As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEM As System.Windows.Forms.MenuItem
    Friend WithEvents timSch As System.Windows.Forms.Timer
    Friend WithEvents mnuBrk As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpt As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWS As System.Windows.Forms.MenuItem
    Friend WithEvents timBak As System.Windows.Forms.Timer
    Friend WithEvents timOver As System.Windows.Forms.Timer
    Friend WithEvents timVer As System.Windows.Forms.Timer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.nicMain = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ctmMain = New System.Windows.Forms.ContextMenu
        Me.mnuTS = New System.Windows.Forms.MenuItem
        Me.mnuEM = New System.Windows.Forms.MenuItem
        Me.mnuWS = New System.Windows.Forms.MenuItem
        Me.mnuOpt = New System.Windows.Forms.MenuItem
        Me.mnuBrk = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.timSch = New System.Windows.Forms.Timer(Me.components)
        Me.timEml = New System.Windows.Forms.Timer(Me.components)
        Me.timBak = New System.Windows.Forms.Timer(Me.components)
        Me.timVer = New System.Windows.Forms.Timer(Me.components)
        Me.timOver = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'nicMain
        '
        Me.nicMain.ContextMenu = Me.ctmMain
        Me.nicMain.Icon = CType(resources.GetObject("nicMain.Icon"), System.Drawing.Icon)
        Me.nicMain.Text = "TaskRunner"
        Me.nicMain.Visible = True
        '
        'ctmMain
        '
        Me.ctmMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTS, Me.mnuEM, Me.mnuWS, Me.mnuOpt, Me.mnuBrk, Me.mnuExit})
        '
        'mnuTS
        '
        Me.mnuTS.DefaultItem = True
        Me.mnuTS.Index = 0
        Me.mnuTS.Text = "&Task Scheduler"
        '
        'mnuEM
        '
        Me.mnuEM.Index = 1
        Me.mnuEM.Text = "&Email Monitor"
        '
        'mnuWS
        '
        Me.mnuWS.Index = 2
        Me.mnuWS.Text = "&Web Search"
        '
        'mnuOpt
        '
        Me.mnuOpt.Index = 3
        Me.mnuOpt.Text = "&Options..."
        '
        'mnuBrk
        '
        Me.mnuBrk.Index = 4
        Me.mnuBrk.Text = "-"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 5
        Me.mnuExit.Text = "E&xit TaskRunner"
        '
        'timSch
        '
        Me.timSch.Enabled = True
        Me.timSch.Interval = 10000
        '
        'timEml
        '
        Me.timEml.Enabled = True
        Me.timEml.Interval = 60000
        '
        'timBak
        '
        Me.timBak.Enabled = True
        Me.timBak.Interval = 7200000
        '
        'timVer
        '
        Me.timVer.Enabled = True
        Me.timVer.Interval = 86400000
        '
        'timOver
        '
        Me.timOver.Enabled = True
        Me.timOver.Interval = 60000
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(114, 0)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.Text = "TaskRunner"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.ResumeLayout(False)

    End Sub

End Class
