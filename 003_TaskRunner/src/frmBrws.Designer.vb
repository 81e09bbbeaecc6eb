Imports System.Windows.Forms

Partial Class frmBrws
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBrws))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.chkSub = New System.Windows.Forms.CheckBox
        Me.imgFldr = New System.Windows.Forms.ImageList(Me.components)
        Me.btnNew = New System.Windows.Forms.Button
        Me.lvwBrws = New System.Windows.Forms.ListView
        Me.imgLrg = New System.Windows.Forms.ImageList(Me.components)
        Me.imgSml = New System.Windows.Forms.ImageList(Me.components)
        Me.btnBack = New System.Windows.Forms.Button
        Me.lblAddr = New System.Windows.Forms.Label
        Me.txtFldr = New System.Windows.Forms.TextBox
        Me.lblFldr = New System.Windows.Forms.Label
        Me.tvwBrws = New TaskRunner.FolderBrowser
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(230, 326)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(150, 326)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        '
        'chkSub
        '
        Me.chkSub.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSub.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSub.Location = New System.Drawing.Point(8, 326)
        Me.chkSub.Name = "chkSub"
        Me.chkSub.Size = New System.Drawing.Size(120, 24)
        Me.chkSub.TabIndex = 3
        Me.chkSub.Text = "Include Subfolders"
        '
        'imgFldr
        '
        Me.imgFldr.ImageStream = CType(resources.GetObject("imgFldr.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgFldr.TransparentColor = System.Drawing.Color.Transparent
        Me.imgFldr.Images.SetKeyName(0, "")
        Me.imgFldr.Images.SetKeyName(1, "")
        Me.imgFldr.Images.SetKeyName(2, "")
        '
        'btnNew
        '
        Me.btnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNew.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNew.Location = New System.Drawing.Point(8, 326)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(72, 23)
        Me.btnNew.TabIndex = 4
        Me.btnNew.Text = "New Folder"
        '
        'lvwBrws
        '
        Me.lvwBrws.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwBrws.HideSelection = False
        Me.lvwBrws.LargeImageList = Me.imgLrg
        Me.lvwBrws.Location = New System.Drawing.Point(8, 32)
        Me.lvwBrws.Name = "lvwBrws"
        Me.lvwBrws.Size = New System.Drawing.Size(294, 286)
        Me.lvwBrws.SmallImageList = Me.imgSml
        Me.lvwBrws.TabIndex = 1
        Me.lvwBrws.UseCompatibleStateImageBehavior = False
        Me.lvwBrws.View = System.Windows.Forms.View.List
        '
        'imgLrg
        '
        Me.imgLrg.ImageStream = CType(resources.GetObject("imgLrg.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgLrg.TransparentColor = System.Drawing.Color.Transparent
        Me.imgLrg.Images.SetKeyName(0, "")
        '
        'imgSml
        '
        Me.imgSml.ImageStream = CType(resources.GetObject("imgSml.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgSml.TransparentColor = System.Drawing.Color.Transparent
        Me.imgSml.Images.SetKeyName(0, "")
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.Location = New System.Drawing.Point(262, 4)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(40, 23)
        Me.btnBack.TabIndex = 7
        Me.btnBack.Text = "Back"
        '
        'lblAddr
        '
        Me.lblAddr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAddr.Location = New System.Drawing.Point(8, 4)
        Me.lblAddr.Name = "lblAddr"
        Me.lblAddr.Size = New System.Drawing.Size(254, 24)
        Me.lblAddr.TabIndex = 7
        Me.lblAddr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFldr
        '
        Me.txtFldr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFldr.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.txtFldr.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystemDirectories
        Me.txtFldr.Location = New System.Drawing.Point(48, 300)
        Me.txtFldr.Name = "txtFldr"
        Me.txtFldr.Size = New System.Drawing.Size(254, 20)
        Me.txtFldr.TabIndex = 2
        '
        'lblFldr
        '
        Me.lblFldr.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFldr.Location = New System.Drawing.Point(8, 302)
        Me.lblFldr.Name = "lblFldr"
        Me.lblFldr.Size = New System.Drawing.Size(40, 16)
        Me.lblFldr.TabIndex = 9
        Me.lblFldr.Text = "Folder:"
        Me.lblFldr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tvwBrws
        '
        Me.tvwBrws.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvwBrws.HideSelection = False
        Me.tvwBrws.ImageIndex = 0
        Me.tvwBrws.ImageList = Me.imgFldr
        Me.tvwBrws.Location = New System.Drawing.Point(8, 8)
        Me.tvwBrws.Name = "tvwBrws"
        Me.tvwBrws.SelectedImageIndex = 0
        Me.tvwBrws.Size = New System.Drawing.Size(294, 286)
        Me.tvwBrws.TabIndex = 0
        '
        'frmBrws
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(310, 358)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblFldr)
        Me.Controls.Add(Me.txtFldr)
        Me.Controls.Add(Me.lblAddr)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.chkSub)
        Me.Controls.Add(Me.lvwBrws)
        Me.Controls.Add(Me.tvwBrws)
        Me.Name = "frmBrws"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#Region "Control Declarations"
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents chkSub As System.Windows.Forms.CheckBox
    Friend WithEvents imgFldr As System.Windows.Forms.ImageList
    Friend WithEvents tvwBrws As TaskRunner.FolderBrowser
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents lvwBrws As System.Windows.Forms.ListView
    Friend WithEvents imgLrg As System.Windows.Forms.ImageList
    Friend WithEvents imgSml As System.Windows.Forms.ImageList
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents lblAddr As System.Windows.Forms.Label
    Friend WithEvents txtFldr As System.Windows.Forms.TextBox
    Friend WithEvents lblFldr As System.Windows.Forms.Label
#End Region
End Class
