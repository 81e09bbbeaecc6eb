<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWait
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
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
        Me.components = New System.ComponentModel.Container
        Me.lblWait = New System.Windows.Forms.Label
        Me.prgWait = New System.Windows.Forms.ProgressBar
        Me.timWait = New System.Windows.Forms.Timer(Me.components)
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblDL = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblWait
        '
        Me.lblWait.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWait.Location = New System.Drawing.Point(12, 0)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Size = New System.Drawing.Size(295, 68)
        Me.lblWait.TabIndex = 1
        Me.lblWait.Text = "Wait"
        Me.lblWait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'prgWait
        '
        Me.prgWait.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgWait.Location = New System.Drawing.Point(12, 71)
        Me.prgWait.Name = "prgWait"
        Me.prgWait.Size = New System.Drawing.Size(295, 23)
        Me.prgWait.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.prgWait.TabIndex = 2
        '
        'timWait
        '
        Me.timWait.Enabled = True
        Me.timWait.Interval = 500
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(129, 100)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblDL
        '
        Me.lblDL.BackColor = System.Drawing.Color.Transparent
        Me.lblDL.Location = New System.Drawing.Point(9, 100)
        Me.lblDL.Name = "lblDL"
        Me.lblDL.Size = New System.Drawing.Size(123, 23)
        Me.lblDL.TabIndex = 4
        Me.lblDL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmWait
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(319, 128)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblDL)
        Me.Controls.Add(Me.prgWait)
        Me.Controls.Add(Me.lblWait)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmWait"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Processing..."
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblWait As System.Windows.Forms.Label
    Friend WithEvents prgWait As System.Windows.Forms.ProgressBar
    Friend WithEvents timWait As System.Windows.Forms.Timer
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblDL As System.Windows.Forms.Label
End Class
