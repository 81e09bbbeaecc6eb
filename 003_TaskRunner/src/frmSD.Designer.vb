Partial Class frmSD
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

    Friend WithEvents lblSts As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnAbort As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rdoLO As System.Windows.Forms.RadioButton
    Friend WithEvents rdoRS As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSD As System.Windows.Forms.RadioButton
    Friend WithEvents lblTsk As System.Windows.Forms.Label
    Friend WithEvents rdoET As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSD))
        Me.lblSts = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnAbort = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.rdoLO = New System.Windows.Forms.RadioButton
        Me.rdoRS = New System.Windows.Forms.RadioButton
        Me.rdoSD = New System.Windows.Forms.RadioButton
        Me.lblTsk = New System.Windows.Forms.Label
        Me.rdoET = New System.Windows.Forms.RadioButton
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblSts
        '
        Me.lblSts.Location = New System.Drawing.Point(40, 8)
        Me.lblSts.Name = "lblSts"
        Me.lblSts.Size = New System.Drawing.Size(312, 24)
        Me.lblSts.TabIndex = 0
        Me.lblSts.Text = "Waiting for remaining Tasks..."
        Me.lblSts.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 24)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Current Task:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnAbort
        '
        Me.btnAbort.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAbort.Location = New System.Drawing.Point(256, 40)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(96, 23)
        Me.btnAbort.TabIndex = 0
        Me.btnAbort.Text = "Abort Task"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(168, 24)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "After all Tasks have completed:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rdoLO
        '
        Me.rdoLO.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoLO.Location = New System.Drawing.Point(288, 104)
        Me.rdoLO.Name = "rdoLO"
        Me.rdoLO.Size = New System.Drawing.Size(72, 24)
        Me.rdoLO.TabIndex = 4
        Me.rdoLO.Text = "Log Off"
        '
        'rdoRS
        '
        Me.rdoRS.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoRS.Location = New System.Drawing.Point(216, 104)
        Me.rdoRS.Name = "rdoRS"
        Me.rdoRS.Size = New System.Drawing.Size(72, 24)
        Me.rdoRS.TabIndex = 3
        Me.rdoRS.Text = "Restart"
        '
        'rdoSD
        '
        Me.rdoSD.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoSD.Location = New System.Drawing.Point(128, 104)
        Me.rdoSD.Name = "rdoSD"
        Me.rdoSD.Size = New System.Drawing.Size(88, 24)
        Me.rdoSD.TabIndex = 2
        Me.rdoSD.Text = "Shutdown"
        '
        'lblTsk
        '
        Me.lblTsk.Location = New System.Drawing.Point(80, 40)
        Me.lblTsk.Name = "lblTsk"
        Me.lblTsk.Size = New System.Drawing.Size(176, 24)
        Me.lblTsk.TabIndex = 7
        Me.lblTsk.Text = "None"
        Me.lblTsk.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rdoET
        '
        Me.rdoET.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoET.Location = New System.Drawing.Point(8, 104)
        Me.rdoET.Name = "rdoET"
        Me.rdoET.Size = New System.Drawing.Size(120, 24)
        Me.rdoET.TabIndex = 1
        Me.rdoET.Text = "Exit TaskRunner"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox1.TabIndex = 9
        Me.PictureBox1.TabStop = False
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(4, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(354, 2)
        Me.Label3.TabIndex = 10
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmSD
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(362, 136)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.rdoET)
        Me.Controls.Add(Me.lblTsk)
        Me.Controls.Add(Me.rdoSD)
        Me.Controls.Add(Me.rdoRS)
        Me.Controls.Add(Me.rdoLO)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnAbort)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblSts)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSD"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TaskRunner Shutdown Manager..."
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.ResumeLayout(False)

    End Sub

End Class
