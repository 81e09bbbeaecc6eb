<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOpt
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tabOpt = New System.Windows.Forms.TabControl
        Me.tpGen = New System.Windows.Forms.TabPage
        Me.tpEml = New System.Windows.Forms.TabPage
        Me.tpFTP = New System.Windows.Forms.TabPage
        Me.lblDflt = New System.Windows.Forms.Label
        Me.cboDflt = New System.Windows.Forms.ComboBox
        Me.lblRun = New System.Windows.Forms.Label
        Me.cboRun = New System.Windows.Forms.ComboBox
        Me.chkCfm = New System.Windows.Forms.CheckBox
        Me.chkSDCfm = New System.Windows.Forms.CheckBox
        Me.chkRB = New System.Windows.Forms.CheckBox
        Me.lblLog = New System.Windows.Forms.Label
        Me.nudLog = New System.Windows.Forms.NumericUpDown
        Me.lblSrch = New System.Windows.Forms.Label
        Me.nudSrch = New System.Windows.Forms.NumericUpDown
        Me.chkKey = New System.Windows.Forms.CheckBox
        Me.cboTSKey = New System.Windows.Forms.ComboBox
        Me.cboEMKey = New System.Windows.Forms.ComboBox
        Me.cboWSKey = New System.Windows.Forms.ComboBox
        Me.lblKeys = New System.Windows.Forms.Label
        Me.lblTim = New System.Windows.Forms.Label
        Me.txtTim = New System.Windows.Forms.TextBox
        Me.lblSMTP = New System.Windows.Forms.Label
        Me.txtSMTP = New System.Windows.Forms.TextBox
        Me.lblPort = New System.Windows.Forms.Label
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.lblRply = New System.Windows.Forms.Label
        Me.txtRply = New System.Windows.Forms.TextBox
        Me.chkAuth = New System.Windows.Forms.CheckBox
        Me.lblEUser = New System.Windows.Forms.Label
        Me.txtEUser = New System.Windows.Forms.TextBox
        Me.lblEPass = New System.Windows.Forms.Label
        Me.txtEPass = New System.Windows.Forms.TextBox
        Me.lblFTP = New System.Windows.Forms.Label
        Me.txtFTP = New System.Windows.Forms.TextBox
        Me.lblFUser = New System.Windows.Forms.Label
        Me.txtFUser = New System.Windows.Forms.TextBox
        Me.lblFPass = New System.Windows.Forms.Label
        Me.txtFPass = New System.Windows.Forms.TextBox
        Me.chkPasv = New System.Windows.Forms.CheckBox
        Me.lblASCII = New System.Windows.Forms.Label
        Me.lstASCII = New System.Windows.Forms.ListBox
        Me.txtASCII = New System.Windows.Forms.TextBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnRmv = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.tabOpt.SuspendLayout()
        Me.tpGen.SuspendLayout()
        Me.tpEml.SuspendLayout()
        Me.tpFTP.SuspendLayout()
        '
        'tabOpt
        '
        Me.tabOpt.Controls.AddRange(New System.Windows.Forms.Control() {Me.tpGen, Me.tpEml, Me.tpFTP})
        Me.tabOpt.Location = New System.Drawing.Point(8, 8)
        Me.tabOpt.Name = "tabOpt"
        Me.tabOpt.SelectedIndex = 0
        Me.tabOpt.Size = New System.Drawing.Size(364, 268)
        Me.tabOpt.TabIndex = 0
        '
        'tpGen
        '
        Me.tpGen.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblDflt, Me.cboDflt, Me.lblRun, Me.cboRun, Me.chkCfm, Me.chkSDCfm, Me.chkRB, Me.lblLog, Me.nudLog, Me.lblSrch, Me.nudSrch, Me.chkKey, Me.cboTSKey, Me.cboEMKey, Me.cboWSKey, Me.lblKeys})
        Me.tpGen.Name = "tpGen"
        Me.tpGen.TabIndex = 0
        Me.tpGen.Text = "General"
        '
        'tpEml
        '
        Me.tpEml.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblTim, Me.txtTim, Me.lblSMTP, Me.txtSMTP, Me.lblPort, Me.txtPort, Me.lblRply, Me.txtRply, Me.chkAuth, Me.lblEUser, Me.txtEUser, Me.lblEPass, Me.txtEPass})
        Me.tpEml.Name = "tpEml"
        Me.tpEml.TabIndex = 1
        Me.tpEml.Text = "Email"
        '
        'tpFTP
        '
        Me.tpFTP.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblFTP, Me.txtFTP, Me.lblFUser, Me.txtFUser, Me.lblFPass, Me.txtFPass, Me.chkPasv, Me.lblASCII, Me.lstASCII, Me.txtASCII, Me.btnAdd, Me.btnRmv})
        Me.tpFTP.Name = "tpFTP"
        Me.tpFTP.TabIndex = 2
        Me.tpFTP.Text = "FTP"
        '
        'lblDflt
        '
        Me.lblDflt.Location = New System.Drawing.Point(12, 15)
        Me.lblDflt.Name = "lblDflt"
        Me.lblDflt.Size = New System.Drawing.Size(130, 20)
        Me.lblDflt.TabIndex = 0
        Me.lblDflt.Text = "Default window:"
        '
        'cboDflt
        '
        Me.cboDflt.Location = New System.Drawing.Point(150, 12)
        Me.cboDflt.Name = "cboDflt"
        Me.cboDflt.Size = New System.Drawing.Size(190, 21)
        Me.cboDflt.TabIndex = 1
        Me.cboDflt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDflt.Items.AddRange(New Object() {"Task Scheduler", "Email Monitor", "Web Search"})
        '
        'lblRun
        '
        Me.lblRun.Location = New System.Drawing.Point(12, 42)
        Me.lblRun.Name = "lblRun"
        Me.lblRun.Size = New System.Drawing.Size(130, 20)
        Me.lblRun.TabIndex = 2
        Me.lblRun.Text = "Missed tasks at start:"
        '
        'cboRun
        '
        Me.cboRun.Location = New System.Drawing.Point(150, 39)
        Me.cboRun.Name = "cboRun"
        Me.cboRun.Size = New System.Drawing.Size(190, 21)
        Me.cboRun.TabIndex = 3
        Me.cboRun.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRun.Items.AddRange(New Object() {"Ask to run", "Always run", "Don't run"})
        '
        'chkCfm
        '
        Me.chkCfm.Location = New System.Drawing.Point(12, 66)
        Me.chkCfm.Name = "chkCfm"
        Me.chkCfm.Size = New System.Drawing.Size(320, 20)
        Me.chkCfm.TabIndex = 4
        Me.chkCfm.Text = "Confirm before running tasks"
        Me.chkCfm.Checked = True
        '
        'chkSDCfm
        '
        Me.chkSDCfm.Location = New System.Drawing.Point(12, 88)
        Me.chkSDCfm.Name = "chkSDCfm"
        Me.chkSDCfm.Size = New System.Drawing.Size(320, 20)
        Me.chkSDCfm.TabIndex = 5
        Me.chkSDCfm.Text = "Ask before running shutdown tasks at exit"
        Me.chkSDCfm.Checked = True
        '
        'chkRB
        '
        Me.chkRB.Location = New System.Drawing.Point(12, 110)
        Me.chkRB.Name = "chkRB"
        Me.chkRB.Size = New System.Drawing.Size(320, 20)
        Me.chkRB.TabIndex = 6
        Me.chkRB.Text = "Delete files to the Recycle Bin"
        '
        'lblLog
        '
        Me.lblLog.Location = New System.Drawing.Point(12, 138)
        Me.lblLog.Name = "lblLog"
        Me.lblLog.Size = New System.Drawing.Size(130, 20)
        Me.lblLog.TabIndex = 7
        Me.lblLog.Text = "Log size limit (KB):"
        '
        'nudLog
        '
        Me.nudLog.Location = New System.Drawing.Point(150, 136)
        Me.nudLog.Name = "nudLog"
        Me.nudLog.Size = New System.Drawing.Size(80, 20)
        Me.nudLog.TabIndex = 8
        Me.nudLog.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudLog.Maximum = New Decimal(New Integer() {102400, 0, 0, 0})
        Me.nudLog.Value = New Decimal(New Integer() {512, 0, 0, 0})
        '
        'lblSrch
        '
        Me.lblSrch.Location = New System.Drawing.Point(12, 164)
        Me.lblSrch.Name = "lblSrch"
        Me.lblSrch.Size = New System.Drawing.Size(130, 20)
        Me.lblSrch.TabIndex = 9
        Me.lblSrch.Text = "Search history size:"
        '
        'nudSrch
        '
        Me.nudSrch.Location = New System.Drawing.Point(150, 162)
        Me.nudSrch.Name = "nudSrch"
        Me.nudSrch.Size = New System.Drawing.Size(80, 20)
        Me.nudSrch.TabIndex = 10
        Me.nudSrch.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudSrch.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'chkKey
        '
        Me.chkKey.Location = New System.Drawing.Point(12, 190)
        Me.chkKey.Name = "chkKey"
        Me.chkKey.Size = New System.Drawing.Size(130, 20)
        Me.chkKey.TabIndex = 11
        Me.chkKey.Text = "Hot keys (Ctrl +)"
        Me.chkKey.Checked = True
        '
        'cboTSKey
        '
        Me.cboTSKey.Location = New System.Drawing.Point(150, 188)
        Me.cboTSKey.Name = "cboTSKey"
        Me.cboTSKey.Size = New System.Drawing.Size(60, 21)
        Me.cboTSKey.TabIndex = 12
        Me.cboTSKey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cboEMKey
        '
        Me.cboEMKey.Location = New System.Drawing.Point(215, 188)
        Me.cboEMKey.Name = "cboEMKey"
        Me.cboEMKey.Size = New System.Drawing.Size(60, 21)
        Me.cboEMKey.TabIndex = 13
        Me.cboEMKey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cboWSKey
        '
        Me.cboWSKey.Location = New System.Drawing.Point(280, 188)
        Me.cboWSKey.Name = "cboWSKey"
        Me.cboWSKey.Size = New System.Drawing.Size(60, 21)
        Me.cboWSKey.TabIndex = 14
        Me.cboWSKey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblKeys
        '
        Me.lblKeys.Location = New System.Drawing.Point(150, 212)
        Me.lblKeys.Name = "lblKeys"
        Me.lblKeys.Size = New System.Drawing.Size(200, 20)
        Me.lblKeys.TabIndex = 15
        Me.lblKeys.Text = "Scheduler   Email     Search"
        '
        'lblTim
        '
        Me.lblTim.Location = New System.Drawing.Point(12, 15)
        Me.lblTim.Name = "lblTim"
        Me.lblTim.Size = New System.Drawing.Size(150, 20)
        Me.lblTim.TabIndex = 16
        Me.lblTim.Text = "Check email every (min.):"
        '
        'txtTim
        '
        Me.txtTim.Location = New System.Drawing.Point(170, 12)
        Me.txtTim.Name = "txtTim"
        Me.txtTim.Size = New System.Drawing.Size(60, 20)
        Me.txtTim.TabIndex = 17
        Me.txtTim.Text = "1"
        '
        'lblSMTP
        '
        Me.lblSMTP.Location = New System.Drawing.Point(12, 45)
        Me.lblSMTP.Name = "lblSMTP"
        Me.lblSMTP.Size = New System.Drawing.Size(150, 20)
        Me.lblSMTP.TabIndex = 18
        Me.lblSMTP.Text = "SMTP server:"
        '
        'txtSMTP
        '
        Me.txtSMTP.Location = New System.Drawing.Point(170, 42)
        Me.txtSMTP.Name = "txtSMTP"
        Me.txtSMTP.Size = New System.Drawing.Size(170, 20)
        Me.txtSMTP.TabIndex = 19
        '
        'lblPort
        '
        Me.lblPort.Location = New System.Drawing.Point(12, 71)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(150, 20)
        Me.lblPort.TabIndex = 20
        Me.lblPort.Text = "Port:"
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(170, 68)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(60, 20)
        Me.txtPort.TabIndex = 21
        Me.txtPort.Text = "25"
        '
        'lblRply
        '
        Me.lblRply.Location = New System.Drawing.Point(12, 97)
        Me.lblRply.Name = "lblRply"
        Me.lblRply.Size = New System.Drawing.Size(150, 20)
        Me.lblRply.TabIndex = 22
        Me.lblRply.Text = "Reply-to address:"
        '
        'txtRply
        '
        Me.txtRply.Location = New System.Drawing.Point(170, 94)
        Me.txtRply.Name = "txtRply"
        Me.txtRply.Size = New System.Drawing.Size(170, 20)
        Me.txtRply.TabIndex = 23
        '
        'chkAuth
        '
        Me.chkAuth.Location = New System.Drawing.Point(12, 122)
        Me.chkAuth.Name = "chkAuth"
        Me.chkAuth.Size = New System.Drawing.Size(320, 20)
        Me.chkAuth.TabIndex = 24
        Me.chkAuth.Text = "The server requires authentication"
        '
        'lblEUser
        '
        Me.lblEUser.Location = New System.Drawing.Point(12, 149)
        Me.lblEUser.Name = "lblEUser"
        Me.lblEUser.Size = New System.Drawing.Size(150, 20)
        Me.lblEUser.TabIndex = 25
        Me.lblEUser.Text = "User name:"
        '
        'txtEUser
        '
        Me.txtEUser.Location = New System.Drawing.Point(170, 146)
        Me.txtEUser.Name = "txtEUser"
        Me.txtEUser.Size = New System.Drawing.Size(170, 20)
        Me.txtEUser.TabIndex = 26
        '
        'lblEPass
        '
        Me.lblEPass.Location = New System.Drawing.Point(12, 175)
        Me.lblEPass.Name = "lblEPass"
        Me.lblEPass.Size = New System.Drawing.Size(150, 20)
        Me.lblEPass.TabIndex = 27
        Me.lblEPass.Text = "Password:"
        '
        'txtEPass
        '
        Me.txtEPass.Location = New System.Drawing.Point(170, 172)
        Me.txtEPass.Name = "txtEPass"
        Me.txtEPass.Size = New System.Drawing.Size(170, 20)
        Me.txtEPass.TabIndex = 28
        Me.txtEPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        '
        'lblFTP
        '
        Me.lblFTP.Location = New System.Drawing.Point(12, 15)
        Me.lblFTP.Name = "lblFTP"
        Me.lblFTP.Size = New System.Drawing.Size(150, 20)
        Me.lblFTP.TabIndex = 29
        Me.lblFTP.Text = "Default FTP server:"
        '
        'txtFTP
        '
        Me.txtFTP.Location = New System.Drawing.Point(170, 12)
        Me.txtFTP.Name = "txtFTP"
        Me.txtFTP.Size = New System.Drawing.Size(170, 20)
        Me.txtFTP.TabIndex = 30
        '
        'lblFUser
        '
        Me.lblFUser.Location = New System.Drawing.Point(12, 41)
        Me.lblFUser.Name = "lblFUser"
        Me.lblFUser.Size = New System.Drawing.Size(150, 20)
        Me.lblFUser.TabIndex = 31
        Me.lblFUser.Text = "User name:"
        '
        'txtFUser
        '
        Me.txtFUser.Location = New System.Drawing.Point(170, 38)
        Me.txtFUser.Name = "txtFUser"
        Me.txtFUser.Size = New System.Drawing.Size(170, 20)
        Me.txtFUser.TabIndex = 32
        '
        'lblFPass
        '
        Me.lblFPass.Location = New System.Drawing.Point(12, 67)
        Me.lblFPass.Name = "lblFPass"
        Me.lblFPass.Size = New System.Drawing.Size(150, 20)
        Me.lblFPass.TabIndex = 33
        Me.lblFPass.Text = "Password:"
        '
        'txtFPass
        '
        Me.txtFPass.Location = New System.Drawing.Point(170, 64)
        Me.txtFPass.Name = "txtFPass"
        Me.txtFPass.Size = New System.Drawing.Size(170, 20)
        Me.txtFPass.TabIndex = 34
        Me.txtFPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        '
        'chkPasv
        '
        Me.chkPasv.Location = New System.Drawing.Point(12, 90)
        Me.chkPasv.Name = "chkPasv"
        Me.chkPasv.Size = New System.Drawing.Size(320, 20)
        Me.chkPasv.TabIndex = 35
        Me.chkPasv.Text = "Passive mode"
        Me.chkPasv.Checked = True
        '
        'lblASCII
        '
        Me.lblASCII.Location = New System.Drawing.Point(12, 114)
        Me.lblASCII.Name = "lblASCII"
        Me.lblASCII.Size = New System.Drawing.Size(320, 20)
        Me.lblASCII.TabIndex = 36
        Me.lblASCII.Text = "Extensions sent in ASCII mode:"
        '
        'lstASCII
        '
        Me.lstASCII.Location = New System.Drawing.Point(12, 134)
        Me.lstASCII.Name = "lstASCII"
        Me.lstASCII.Size = New System.Drawing.Size(150, 82)
        Me.lstASCII.TabIndex = 37
        Me.lstASCII.Sorted = True
        Me.lstASCII.Items.AddRange(New Object() {".asp", ".bat", ".c", ".cf", ".cfm", ".cgi", ".conf", ".cpp", ".css", ".dhtml", ".diz", ".h", ".hpp", ".htm", ".html", ".inc", ".js", ".mak", ".nfo", ".ps", ".pas", ".patch", ".php", ".phtml", ".pinerc", ".pl", ".qmail", ".rtf", ".sh", ".shtml", ".sql", ".svg", ".tcl", ".tpl", ".vbs", ".xml"})
        '
        'txtASCII
        '
        Me.txtASCII.Location = New System.Drawing.Point(170, 134)
        Me.txtASCII.Name = "txtASCII"
        Me.txtASCII.Size = New System.Drawing.Size(80, 20)
        Me.txtASCII.TabIndex = 38
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(256, 132)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(84, 23)
        Me.btnAdd.TabIndex = 39
        Me.btnAdd.Text = "&Add"
        '
        'btnRmv
        '
        Me.btnRmv.Location = New System.Drawing.Point(256, 160)
        Me.btnRmv.Name = "btnRmv"
        Me.btnRmv.Size = New System.Drawing.Size(84, 23)
        Me.btnRmv.TabIndex = 40
        Me.btnRmv.Text = "&Remove"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(216, 284)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(297, 284)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'frmOpt
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(380, 316)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.tabOpt, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOpt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TaskRunner Options"
        Me.tabOpt.ResumeLayout(False)
        Me.tpGen.ResumeLayout(False)
        Me.tpEml.ResumeLayout(False)
        Me.tpFTP.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabOpt As System.Windows.Forms.TabControl
    Friend WithEvents tpGen As System.Windows.Forms.TabPage
    Friend WithEvents tpEml As System.Windows.Forms.TabPage
    Friend WithEvents tpFTP As System.Windows.Forms.TabPage
    Friend WithEvents lblDflt As System.Windows.Forms.Label
    Friend WithEvents cboDflt As System.Windows.Forms.ComboBox
    Friend WithEvents lblRun As System.Windows.Forms.Label
    Friend WithEvents cboRun As System.Windows.Forms.ComboBox
    Friend WithEvents chkCfm As System.Windows.Forms.CheckBox
    Friend WithEvents chkSDCfm As System.Windows.Forms.CheckBox
    Friend WithEvents chkRB As System.Windows.Forms.CheckBox
    Friend WithEvents lblLog As System.Windows.Forms.Label
    Friend WithEvents nudLog As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSrch As System.Windows.Forms.Label
    Friend WithEvents nudSrch As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkKey As System.Windows.Forms.CheckBox
    Friend WithEvents cboTSKey As System.Windows.Forms.ComboBox
    Friend WithEvents cboEMKey As System.Windows.Forms.ComboBox
    Friend WithEvents cboWSKey As System.Windows.Forms.ComboBox
    Friend WithEvents lblKeys As System.Windows.Forms.Label
    Friend WithEvents lblTim As System.Windows.Forms.Label
    Friend WithEvents txtTim As System.Windows.Forms.TextBox
    Friend WithEvents lblSMTP As System.Windows.Forms.Label
    Friend WithEvents txtSMTP As System.Windows.Forms.TextBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents lblRply As System.Windows.Forms.Label
    Friend WithEvents txtRply As System.Windows.Forms.TextBox
    Friend WithEvents chkAuth As System.Windows.Forms.CheckBox
    Friend WithEvents lblEUser As System.Windows.Forms.Label
    Friend WithEvents txtEUser As System.Windows.Forms.TextBox
    Friend WithEvents lblEPass As System.Windows.Forms.Label
    Friend WithEvents txtEPass As System.Windows.Forms.TextBox
    Friend WithEvents lblFTP As System.Windows.Forms.Label
    Friend WithEvents txtFTP As System.Windows.Forms.TextBox
    Friend WithEvents lblFUser As System.Windows.Forms.Label
    Friend WithEvents txtFUser As System.Windows.Forms.TextBox
    Friend WithEvents lblFPass As System.Windows.Forms.Label
    Friend WithEvents txtFPass As System.Windows.Forms.TextBox
    Friend WithEvents chkPasv As System.Windows.Forms.CheckBox
    Friend WithEvents lblASCII As System.Windows.Forms.Label
    Friend WithEvents lstASCII As System.Windows.Forms.ListBox
    Friend WithEvents txtASCII As System.Windows.Forms.TextBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnRmv As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
