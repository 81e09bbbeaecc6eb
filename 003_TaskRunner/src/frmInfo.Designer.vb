<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInfo
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.btnOK = New System.Windows.Forms.Button
		Me.lblMsg = New System.Windows.Forms.Label
		Me.picTR = New System.Windows.Forms.PictureBox
		Me.chkOpt = New System.Windows.Forms.CheckBox
		CType(Me.picTR, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'btnOK
		'
		Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnOK.Location = New System.Drawing.Point(311, 193)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(75, 23)
		Me.btnOK.TabIndex = 1
		Me.btnOK.Text = "OK"
		Me.btnOK.UseVisualStyleBackColor = True
		'
		'lblMsg
		'
		Me.lblMsg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblMsg.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lblMsg.Location = New System.Drawing.Point(50, 9)
		Me.lblMsg.Name = "lblMsg"
		Me.lblMsg.Size = New System.Drawing.Size(336, 172)
		Me.lblMsg.TabIndex = 2
		'
		'picTR
		'
		Me.picTR.Image = My.Resources.Resources.runner
		Me.picTR.Location = New System.Drawing.Point(12, 9)
		Me.picTR.Name = "picTR"
		Me.picTR.Size = New System.Drawing.Size(32, 32)
		Me.picTR.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picTR.TabIndex = 3
		Me.picTR.TabStop = False
		'
		'chkOpt
		'
		Me.chkOpt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.chkOpt.AutoSize = True
		Me.chkOpt.Checked = True
		Me.chkOpt.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkOpt.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkOpt.Location = New System.Drawing.Point(12, 198)
		Me.chkOpt.Name = "chkOpt"
		Me.chkOpt.Size = New System.Drawing.Size(153, 18)
		Me.chkOpt.TabIndex = 4
		Me.chkOpt.Text = "Don't show me this again."
		Me.chkOpt.UseVisualStyleBackColor = True
		'
		'frmInfo
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(398, 228)
		Me.ControlBox = False
		Me.Controls.Add(Me.chkOpt)
		Me.Controls.Add(Me.picTR)
		Me.Controls.Add(Me.lblMsg)
		Me.Controls.Add(Me.btnOK)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmInfo"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Just so you know..."
		CType(Me.picTR, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents lblMsg As System.Windows.Forms.Label
	Friend WithEvents picTR As System.Windows.Forms.PictureBox
	Friend WithEvents chkOpt As System.Windows.Forms.CheckBox
#End Region
End Class
