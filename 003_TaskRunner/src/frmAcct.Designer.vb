<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAcct
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAcct))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grpCfg = New System.Windows.Forms.GroupBox
        Me.chkSSL = New System.Windows.Forms.CheckBox
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.txtPass = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtSvr = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.tabMain = New System.Windows.Forms.TabControl
        Me.tabGen = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cboRead = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtRead = New System.Windows.Forms.TextBox
        Me.lblRead = New System.Windows.Forms.Label
        Me.btnRead = New System.Windows.Forms.Button
        Me.grpNot = New System.Windows.Forms.GroupBox
        Me.chkPop = New System.Windows.Forms.CheckBox
        Me.txtWav = New System.Windows.Forms.TextBox
        Me.chkWav = New System.Windows.Forms.CheckBox
        Me.btnWav = New System.Windows.Forms.Button
        Me.grpCfg.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.tabGen.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpNot.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(224, 448)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(304, 448)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'grpCfg
        '
        Me.grpCfg.Controls.Add(Me.chkSSL)
        Me.grpCfg.Controls.Add(Me.txtPort)
        Me.grpCfg.Controls.Add(Me.txtPass)
        Me.grpCfg.Controls.Add(Me.Label4)
        Me.grpCfg.Controls.Add(Me.txtUser)
        Me.grpCfg.Controls.Add(Me.Label2)
        Me.grpCfg.Controls.Add(Me.txtSvr)
        Me.grpCfg.Controls.Add(Me.Label1)
        Me.grpCfg.Controls.Add(Me.Label9)
        Me.grpCfg.Controls.Add(Me.cboType)
        Me.grpCfg.Controls.Add(Me.txtName)
        Me.grpCfg.Controls.Add(Me.Label6)
        Me.grpCfg.Controls.Add(Me.Label5)
        Me.grpCfg.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpCfg.Location = New System.Drawing.Point(8, 8)
        Me.grpCfg.Name = "grpCfg"
        Me.grpCfg.Size = New System.Drawing.Size(344, 208)
        Me.grpCfg.TabIndex = 0
        Me.grpCfg.TabStop = False
        Me.grpCfg.Text = "Account Configuration"
        '
        'chkSSL
        '
        Me.chkSSL.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSSL.Location = New System.Drawing.Point(96, 184)
        Me.chkSSL.Name = "chkSSL"
        Me.chkSSL.Size = New System.Drawing.Size(184, 16)
        Me.chkSSL.TabIndex = 13
        Me.chkSSL.Text = "Use a Secure Connection (SSL)"
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(296, 88)
        Me.txtPort.MaxLength = 5
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(40, 20)
        Me.txtPort.TabIndex = 8
        '
        'txtPass
        '
        Me.txtPass.Location = New System.Drawing.Point(96, 152)
        Me.txtPass.Name = "txtPass"
        Me.txtPass.PasswordChar = "*"c
        Me.txtPass.Size = New System.Drawing.Size(168, 20)
        Me.txtPass.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(28, 152)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 23)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Password:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(96, 120)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(168, 20)
        Me.txtUser.TabIndex = 10
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(28, 120)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 23)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Username:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSvr
        '
        Me.txtSvr.Location = New System.Drawing.Point(96, 88)
        Me.txtSvr.Name = "txtSvr"
        Me.txtSvr.Size = New System.Drawing.Size(168, 20)
        Me.txtSvr.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 88)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 23)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Server Name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(12, 56)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 23)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Server Type:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboType.Items.AddRange(New Object() {"POP", "IMAP", "Gmail", "Hotmail"})
        Me.cboType.Location = New System.Drawing.Point(96, 56)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(80, 21)
        Me.cboType.TabIndex = 3
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(96, 24)
        Me.txtName.MaxLength = 25
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(168, 20)
        Me.txtName.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(4, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 23)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Account Name:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(262, 88)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 23)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Port:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tabGen)
        Me.tabMain.Location = New System.Drawing.Point(8, 8)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(368, 432)
        Me.tabMain.TabIndex = 0
        '
        'tabGen
        '
        Me.tabGen.Controls.Add(Me.GroupBox1)
        Me.tabGen.Controls.Add(Me.grpCfg)
        Me.tabGen.Controls.Add(Me.grpNot)
        Me.tabGen.Location = New System.Drawing.Point(4, 22)
        Me.tabGen.Name = "tabGen"
        Me.tabGen.Size = New System.Drawing.Size(360, 406)
        Me.tabGen.TabIndex = 0
        Me.tabGen.Text = "General"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboRead)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtRead)
        Me.GroupBox1.Controls.Add(Me.lblRead)
        Me.GroupBox1.Controls.Add(Me.btnRead)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(8, 224)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(344, 88)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Read Email Using..."
        '
        'cboRead
        '
        Me.cboRead.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRead.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboRead.Items.AddRange(New Object() {"Default Email Client", "Open Application...", "Open Website..."})
        Me.cboRead.Location = New System.Drawing.Point(72, 24)
        Me.cboRead.Name = "cboRead"
        Me.cboRead.Size = New System.Drawing.Size(120, 21)
        Me.cboRead.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 23)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Method:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRead
        '
        Me.txtRead.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.txtRead.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.txtRead.Enabled = False
        Me.txtRead.Location = New System.Drawing.Point(72, 56)
        Me.txtRead.Name = "txtRead"
        Me.txtRead.Size = New System.Drawing.Size(184, 20)
        Me.txtRead.TabIndex = 3
        '
        'lblRead
        '
        Me.lblRead.Location = New System.Drawing.Point(4, 56)
        Me.lblRead.Name = "lblRead"
        Me.lblRead.Size = New System.Drawing.Size(64, 23)
        Me.lblRead.TabIndex = 2
        Me.lblRead.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnRead
        '
        Me.btnRead.Enabled = False
        Me.btnRead.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRead.Location = New System.Drawing.Point(264, 54)
        Me.btnRead.Name = "btnRead"
        Me.btnRead.Size = New System.Drawing.Size(72, 23)
        Me.btnRead.TabIndex = 4
        Me.btnRead.Text = "Browse"
        '
        'grpNot
        '
        Me.grpNot.Controls.Add(Me.chkPop)
        Me.grpNot.Controls.Add(Me.txtWav)
        Me.grpNot.Controls.Add(Me.chkWav)
        Me.grpNot.Controls.Add(Me.btnWav)
        Me.grpNot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpNot.Location = New System.Drawing.Point(8, 320)
        Me.grpNot.Name = "grpNot"
        Me.grpNot.Size = New System.Drawing.Size(344, 80)
        Me.grpNot.TabIndex = 2
        Me.grpNot.TabStop = False
        Me.grpNot.Text = "When New Mail Arrives..."
        '
        'chkPop
        '
        Me.chkPop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkPop.Location = New System.Drawing.Point(16, 18)
        Me.chkPop.Name = "chkPop"
        Me.chkPop.Size = New System.Drawing.Size(176, 24)
        Me.chkPop.TabIndex = 0
        Me.chkPop.Text = "Display a Pop-up Notification"
        '
        'txtWav
        '
        Me.txtWav.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.txtWav.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.txtWav.Location = New System.Drawing.Point(104, 48)
        Me.txtWav.Name = "txtWav"
        Me.txtWav.Size = New System.Drawing.Size(152, 20)
        Me.txtWav.TabIndex = 2
        '
        'chkWav
        '
        Me.chkWav.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkWav.Location = New System.Drawing.Point(16, 48)
        Me.chkWav.Name = "chkWav"
        Me.chkWav.Size = New System.Drawing.Size(96, 24)
        Me.chkWav.TabIndex = 1
        Me.chkWav.Text = "Play a Sound:"
        '
        'btnWav
        '
        Me.btnWav.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnWav.Location = New System.Drawing.Point(264, 46)
        Me.btnWav.Name = "btnWav"
        Me.btnWav.Size = New System.Drawing.Size(72, 23)
        Me.btnWav.TabIndex = 3
        Me.btnWav.Text = "Browse"
        '
        'frmAcct
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(386, 479)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAcct"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Account Properties"
        Me.grpCfg.ResumeLayout(False)
        Me.grpCfg.PerformLayout()
        Me.tabMain.ResumeLayout(False)
        Me.tabGen.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpNot.ResumeLayout(False)
        Me.grpNot.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tabGen As System.Windows.Forms.TabPage
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents txtSvr As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPass As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents grpCfg As System.Windows.Forms.GroupBox
    Friend WithEvents grpNot As System.Windows.Forms.GroupBox
    Friend WithEvents chkPop As System.Windows.Forms.CheckBox
    Friend WithEvents chkWav As System.Windows.Forms.CheckBox
    Friend WithEvents txtWav As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboRead As System.Windows.Forms.ComboBox
    Friend WithEvents txtRead As System.Windows.Forms.TextBox
    Friend WithEvents lblRead As System.Windows.Forms.Label
    Friend WithEvents btnRead As System.Windows.Forms.Button
    Friend WithEvents btnWav As System.Windows.Forms.Button
    Friend WithEvents chkSSL As System.Windows.Forms.CheckBox
End Class
