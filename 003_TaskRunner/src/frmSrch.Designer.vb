<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSrch
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnSrch As System.Windows.Forms.Button
    Friend WithEvents lblCrit As System.Windows.Forms.Label
    Friend WithEvents rdoSchG As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rdoSchL As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSchY As System.Windows.Forms.RadioButton
    Friend WithEvents rdoRefGD As System.Windows.Forms.RadioButton
    Friend WithEvents rdoRefT As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rdoRefD As System.Windows.Forms.RadioButton
    Friend WithEvents rdoRefGM As System.Windows.Forms.RadioButton
    Friend WithEvents rdoRefGG As System.Windows.Forms.RadioButton
    Friend WithEvents rdoNwsG As System.Windows.Forms.RadioButton
    Friend WithEvents rdoNwsC As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents rdoNwsF As System.Windows.Forms.RadioButton
    Friend WithEvents rdoShpE As System.Windows.Forms.RadioButton
    Friend WithEvents rdoShpG As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents rdoRefGT As System.Windows.Forms.RadioButton
    Friend WithEvents cboRefGT As System.Windows.Forms.ComboBox
    Friend WithEvents cboSrch As System.Windows.Forms.ComboBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSrch))
        Me.btnSrch = New System.Windows.Forms.Button
        Me.cboSrch = New System.Windows.Forms.ComboBox
        Me.lblCrit = New System.Windows.Forms.Label
        Me.rdoSchG = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.rdoSchL = New System.Windows.Forms.RadioButton
        Me.rdoSchY = New System.Windows.Forms.RadioButton
        Me.rdoRefGD = New System.Windows.Forms.RadioButton
        Me.rdoRefT = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.rdoRefD = New System.Windows.Forms.RadioButton
        Me.rdoRefGM = New System.Windows.Forms.RadioButton
        Me.rdoRefGG = New System.Windows.Forms.RadioButton
        Me.rdoNwsG = New System.Windows.Forms.RadioButton
        Me.rdoNwsC = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.rdoNwsF = New System.Windows.Forms.RadioButton
        Me.rdoShpE = New System.Windows.Forms.RadioButton
        Me.rdoShpG = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.rdoRefGT = New System.Windows.Forms.RadioButton
        Me.cboRefGT = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'btnSrch
        '
        Me.btnSrch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSrch.Location = New System.Drawing.Point(400, 5)
        Me.btnSrch.Name = "btnSrch"
        Me.btnSrch.Size = New System.Drawing.Size(72, 23)
        Me.btnSrch.TabIndex = 1
        Me.btnSrch.Text = "Search"
        '
        'cboSrch
        '
        Me.cboSrch.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboSrch.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboSrch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboSrch.Location = New System.Drawing.Point(106, 6)
        Me.cboSrch.MaxDropDownItems = 10
        Me.cboSrch.Name = "cboSrch"
        Me.cboSrch.Size = New System.Drawing.Size(288, 21)
        Me.cboSrch.TabIndex = 0
        '
        'lblCrit
        '
        Me.lblCrit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCrit.Location = New System.Drawing.Point(3, 10)
        Me.lblCrit.Name = "lblCrit"
        Me.lblCrit.Size = New System.Drawing.Size(98, 18)
        Me.lblCrit.TabIndex = 3
        Me.lblCrit.Text = "Search Criteria:"
        Me.lblCrit.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'rdoSchG
        '
        Me.rdoSchG.AutoSize = True
        Me.rdoSchG.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoSchG.Location = New System.Drawing.Point(106, 33)
        Me.rdoSchG.Name = "rdoSchG"
        Me.rdoSchG.Size = New System.Drawing.Size(65, 18)
        Me.rdoSchG.TabIndex = 2
        Me.rdoSchG.TabStop = True
        Me.rdoSchG.Text = "Google"
        Me.rdoSchG.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 17)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Search Engines"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'rdoSchL
        '
        Me.rdoSchL.AutoSize = True
        Me.rdoSchL.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoSchL.Location = New System.Drawing.Point(210, 33)
        Me.rdoSchL.Name = "rdoSchL"
        Me.rdoSchL.Size = New System.Drawing.Size(51, 18)
        Me.rdoSchL.TabIndex = 3
        Me.rdoSchL.TabStop = True
        Me.rdoSchL.Text = "Live"
        Me.rdoSchL.UseVisualStyleBackColor = True
        '
        'rdoSchY
        '
        Me.rdoSchY.AutoSize = True
        Me.rdoSchY.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoSchY.Location = New System.Drawing.Point(310, 33)
        Me.rdoSchY.Name = "rdoSchY"
        Me.rdoSchY.Size = New System.Drawing.Size(62, 18)
        Me.rdoSchY.TabIndex = 4
        Me.rdoSchY.TabStop = True
        Me.rdoSchY.Text = "Yahoo"
        Me.rdoSchY.UseVisualStyleBackColor = True
        '
        'rdoRefGD
        '
        Me.rdoRefGD.AutoSize = True
        Me.rdoRefGD.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoRefGD.Location = New System.Drawing.Point(106, 56)
        Me.rdoRefGD.Name = "rdoRefGD"
        Me.rdoRefGD.Size = New System.Drawing.Size(99, 18)
        Me.rdoRefGD.TabIndex = 5
        Me.rdoRefGD.TabStop = True
        Me.rdoRefGD.Text = "Google:Define"
        Me.rdoRefGD.UseVisualStyleBackColor = True
        '
        'rdoRefT
        '
        Me.rdoRefT.AutoSize = True
        Me.rdoRefT.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoRefT.Location = New System.Drawing.Point(210, 102)
        Me.rdoRefT.Name = "rdoRefT"
        Me.rdoRefT.Size = New System.Drawing.Size(104, 18)
        Me.rdoRefT.TabIndex = 10
        Me.rdoRefT.TabStop = True
        Me.rdoRefT.Text = "Thesaurus.com"
        Me.rdoRefT.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 17)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Reference"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'rdoRefD
        '
        Me.rdoRefD.AutoSize = True
        Me.rdoRefD.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoRefD.Location = New System.Drawing.Point(106, 102)
        Me.rdoRefD.Name = "rdoRefD"
        Me.rdoRefD.Size = New System.Drawing.Size(101, 18)
        Me.rdoRefD.TabIndex = 9
        Me.rdoRefD.TabStop = True
        Me.rdoRefD.Text = "Dictionary.com"
        Me.rdoRefD.UseVisualStyleBackColor = True
        '
        'rdoRefGM
        '
        Me.rdoRefGM.AutoSize = True
        Me.rdoRefGM.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoRefGM.Location = New System.Drawing.Point(310, 56)
        Me.rdoRefGM.Name = "rdoRefGM"
        Me.rdoRefGM.Size = New System.Drawing.Size(94, 18)
        Me.rdoRefGM.TabIndex = 7
        Me.rdoRefGM.TabStop = True
        Me.rdoRefGM.Text = "Google:Maps"
        Me.rdoRefGM.UseVisualStyleBackColor = True
        '
        'rdoRefGG
        '
        Me.rdoRefGG.AutoSize = True
        Me.rdoRefGG.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoRefGG.Location = New System.Drawing.Point(210, 56)
        Me.rdoRefGG.Name = "rdoRefGG"
        Me.rdoRefGG.Size = New System.Drawing.Size(102, 18)
        Me.rdoRefGG.TabIndex = 6
        Me.rdoRefGG.TabStop = True
        Me.rdoRefGG.Text = "Google:Groups"
        Me.rdoRefGG.UseVisualStyleBackColor = True
        '
        'rdoNwsG
        '
        Me.rdoNwsG.AutoSize = True
        Me.rdoNwsG.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoNwsG.Location = New System.Drawing.Point(106, 125)
        Me.rdoNwsG.Name = "rdoNwsG"
        Me.rdoNwsG.Size = New System.Drawing.Size(95, 18)
        Me.rdoNwsG.TabIndex = 11
        Me.rdoNwsG.TabStop = True
        Me.rdoNwsG.Text = "Google:News"
        Me.rdoNwsG.UseVisualStyleBackColor = True
        '
        'rdoNwsC
        '
        Me.rdoNwsC.AutoSize = True
        Me.rdoNwsC.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoNwsC.Location = New System.Drawing.Point(310, 125)
        Me.rdoNwsC.Name = "rdoNwsC"
        Me.rdoNwsC.Size = New System.Drawing.Size(54, 18)
        Me.rdoNwsC.TabIndex = 13
        Me.rdoNwsC.TabStop = True
        Me.rdoNwsC.Text = "CNN"
        Me.rdoNwsC.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 125)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 17)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "News"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'rdoNwsF
        '
        Me.rdoNwsF.AutoSize = True
        Me.rdoNwsF.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoNwsF.Location = New System.Drawing.Point(210, 125)
        Me.rdoNwsF.Name = "rdoNwsF"
        Me.rdoNwsF.Size = New System.Drawing.Size(78, 18)
        Me.rdoNwsF.TabIndex = 12
        Me.rdoNwsF.TabStop = True
        Me.rdoNwsF.Text = "Fox News"
        Me.rdoNwsF.UseVisualStyleBackColor = True
        '
        'rdoShpE
        '
        Me.rdoShpE.AutoSize = True
        Me.rdoShpE.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoShpE.Location = New System.Drawing.Point(210, 148)
        Me.rdoShpE.Name = "rdoShpE"
        Me.rdoShpE.Size = New System.Drawing.Size(55, 18)
        Me.rdoShpE.TabIndex = 15
        Me.rdoShpE.TabStop = True
        Me.rdoShpE.Text = "eBay"
        Me.rdoShpE.UseVisualStyleBackColor = True
        '
        'rdoShpG
        '
        Me.rdoShpG.AutoSize = True
        Me.rdoShpG.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoShpG.Location = New System.Drawing.Point(106, 148)
        Me.rdoShpG.Name = "rdoShpG"
        Me.rdoShpG.Size = New System.Drawing.Size(113, 18)
        Me.rdoShpG.TabIndex = 14
        Me.rdoShpG.TabStop = True
        Me.rdoShpG.Text = "Google:Shopping"
        Me.rdoShpG.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 148)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 17)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "Shopping"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(400, 33)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 23)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'rdoRefGT
        '
        Me.rdoRefGT.AutoSize = True
        Me.rdoRefGT.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoRefGT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoRefGT.Location = New System.Drawing.Point(106, 79)
        Me.rdoRefGT.Name = "rdoRefGT"
        Me.rdoRefGT.Size = New System.Drawing.Size(112, 18)
        Me.rdoRefGT.TabIndex = 8
        Me.rdoRefGT.TabStop = True
        Me.rdoRefGT.Text = "Google:Translate"
        Me.rdoRefGT.UseVisualStyleBackColor = True
        '
        'cboRefGT
        '
        Me.cboRefGT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRefGT.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboRefGT.FormattingEnabled = True
        Me.cboRefGT.Location = New System.Drawing.Point(210, 76)
        Me.cboRefGT.Name = "cboRefGT"
        Me.cboRefGT.Size = New System.Drawing.Size(184, 21)
        Me.cboRefGT.TabIndex = 16
        '
        'frmSrch
        '
        Me.AcceptButton = Me.btnSrch
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(476, 171)
        Me.Controls.Add(Me.cboRefGT)
        Me.Controls.Add(Me.rdoRefGT)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.rdoShpE)
        Me.Controls.Add(Me.rdoShpG)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.rdoNwsG)
        Me.Controls.Add(Me.rdoNwsC)
        Me.Controls.Add(Me.rdoNwsF)
        Me.Controls.Add(Me.rdoRefGM)
        Me.Controls.Add(Me.rdoRefGG)
        Me.Controls.Add(Me.rdoRefGD)
        Me.Controls.Add(Me.rdoRefT)
        Me.Controls.Add(Me.rdoRefD)
        Me.Controls.Add(Me.rdoSchY)
        Me.Controls.Add(Me.rdoSchL)
        Me.Controls.Add(Me.rdoSchG)
        Me.Controls.Add(Me.cboSrch)
        Me.Controls.Add(Me.btnSrch)
        Me.Controls.Add(Me.lblCrit)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSrch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TR - Web Search"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
