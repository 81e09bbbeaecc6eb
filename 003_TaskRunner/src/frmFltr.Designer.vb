<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFltr
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboFltr As System.Windows.Forms.ComboBox
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents cboOpr As System.Windows.Forms.ComboBox
    Friend WithEvents txtVal As System.Windows.Forms.TextBox
    Friend WithEvents cboRng As System.Windows.Forms.ComboBox
    Friend WithEvents txtCrit As System.Windows.Forms.TextBox
    Friend WithEvents ttpFltr As System.Windows.Forms.ToolTip
    Friend WithEvents lstFltrs As System.Windows.Forms.ListBox
    Friend WithEvents btnRmv As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents cboAOR As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cboFltr = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.cboOpr = New System.Windows.Forms.ComboBox
        Me.txtVal = New System.Windows.Forms.TextBox
        Me.cboRng = New System.Windows.Forms.ComboBox
        Me.txtCrit = New System.Windows.Forms.TextBox
        Me.ttpFltr = New System.Windows.Forms.ToolTip(Me.components)
        Me.lstFltrs = New System.Windows.Forms.ListBox
        Me.btnRmv = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.cboAOR = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'cboFltr
        '
        Me.cboFltr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFltr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboFltr.Items.AddRange(New Object() {"Include", "Exclude"})
        Me.cboFltr.Location = New System.Drawing.Point(8, 8)
        Me.cboFltr.Name = "cboFltr"
        Me.cboFltr.Size = New System.Drawing.Size(64, 21)
        Me.cboFltr.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(68, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 24)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "files where..."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboType.Location = New System.Drawing.Point(80, 40)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(88, 21)
        Me.cboType.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(312, 152)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 23)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(232, 152)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 23)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "Done"
        '
        'cboOpr
        '
        Me.cboOpr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOpr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboOpr.Location = New System.Drawing.Point(172, 40)
        Me.cboOpr.Name = "cboOpr"
        Me.cboOpr.Size = New System.Drawing.Size(94, 21)
        Me.cboOpr.TabIndex = 3
        '
        'txtVal
        '
        Me.txtVal.Location = New System.Drawing.Point(270, 40)
        Me.txtVal.MaxLength = 3
        Me.txtVal.Name = "txtVal"
        Me.txtVal.Size = New System.Drawing.Size(24, 20)
        Me.txtVal.TabIndex = 4
        Me.txtVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cboRng
        '
        Me.cboRng.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRng.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboRng.Items.AddRange(New Object() {"Today", "This Week", "This Month", "This Year", "Days Ago", "Weeks Ago", "Months Ago", "Years Ago"})
        Me.cboRng.Location = New System.Drawing.Point(298, 40)
        Me.cboRng.Name = "cboRng"
        Me.cboRng.Size = New System.Drawing.Size(86, 21)
        Me.cboRng.TabIndex = 5
        '
        'txtCrit
        '
        Me.txtCrit.Location = New System.Drawing.Point(270, 40)
        Me.txtCrit.MaxLength = 50
        Me.txtCrit.Name = "txtCrit"
        Me.txtCrit.Size = New System.Drawing.Size(112, 20)
        Me.txtCrit.TabIndex = 6
        '
        'lstFltrs
        '
        Me.lstFltrs.HorizontalScrollbar = True
        Me.lstFltrs.Location = New System.Drawing.Point(88, 72)
        Me.lstFltrs.Name = "lstFltrs"
        Me.lstFltrs.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstFltrs.Size = New System.Drawing.Size(296, 69)
        Me.lstFltrs.Sorted = True
        Me.lstFltrs.TabIndex = 9
        '
        'btnRmv
        '
        Me.btnRmv.Enabled = False
        Me.btnRmv.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRmv.Location = New System.Drawing.Point(8, 112)
        Me.btnRmv.Name = "btnRmv"
        Me.btnRmv.Size = New System.Drawing.Size(72, 23)
        Me.btnRmv.TabIndex = 8
        Me.btnRmv.Text = "<< Remove"
        '
        'btnAdd
        '
        Me.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAdd.Location = New System.Drawing.Point(8, 80)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(72, 23)
        Me.btnAdd.TabIndex = 7
        Me.btnAdd.Text = "Add >>"
        '
        'cboAOR
        '
        Me.cboAOR.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAOR.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboAOR.Items.AddRange(New Object() {" OR", "AND"})
        Me.cboAOR.Location = New System.Drawing.Point(8, 40)
        Me.cboAOR.Name = "cboAOR"
        Me.cboAOR.Size = New System.Drawing.Size(48, 21)
        Me.cboAOR.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(52, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 24)
        Me.Label2.TabIndex = 45
        Me.Label2.Text = "the"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmFltr
        '
        Me.AcceptButton = Me.btnAdd
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(394, 183)
        Me.ControlBox = False
        Me.Controls.Add(Me.cboAOR)
        Me.Controls.Add(Me.btnRmv)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lstFltrs)
        Me.Controls.Add(Me.txtVal)
        Me.Controls.Add(Me.cboOpr)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cboType)
        Me.Controls.Add(Me.cboFltr)
        Me.Controls.Add(Me.cboRng)
        Me.Controls.Add(Me.txtCrit)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmFltr"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Filter"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
