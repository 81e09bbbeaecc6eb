<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEml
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents tbbDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSpace1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbRun As System.Windows.Forms.ToolBarButton
    Friend WithEvents hdrEml As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwEml As System.Windows.Forms.ListView
    Friend WithEvents tbrEml As System.Windows.Forms.ToolBar
    Friend WithEvents tbbNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbProp As System.Windows.Forms.ToolBarButton
    Friend WithEvents imgEml As System.Windows.Forms.ImageList
    Friend WithEvents ctmEml As System.Windows.Forms.ContextMenu
    Friend WithEvents imgSts As System.Windows.Forms.ImageList
    Friend WithEvents tbbRead As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuXEM As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTRL As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTSL As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEML As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTS As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEM As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWS As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpt As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOH As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTF As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBrk1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbt As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents ctmRead As System.Windows.Forms.MenuItem
    Friend WithEvents ctmProp As System.Windows.Forms.MenuItem
    Friend WithEvents ctmDelete As System.Windows.Forms.MenuItem
    Friend WithEvents ctmNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRead As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRun As System.Windows.Forms.MenuItem
    Friend WithEvents hdrNm As System.Windows.Forms.ColumnHeader
    Friend WithEvents ctmRun As System.Windows.Forms.MenuItem
    Friend WithEvents grpEml As System.Windows.Forms.GroupBox
    Friend WithEvents mnuTH As System.Windows.Forms.MenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEml))
        Me.lvwEml = New System.Windows.Forms.ListView
        Me.hdrEml = New System.Windows.Forms.ColumnHeader
        Me.hdrNm = New System.Windows.Forms.ColumnHeader
        Me.ctmEml = New System.Windows.Forms.ContextMenu
        Me.ctmRead = New System.Windows.Forms.MenuItem
        Me.ctmProp = New System.Windows.Forms.MenuItem
        Me.ctmDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.ctmNew = New System.Windows.Forms.MenuItem
        Me.ctmRun = New System.Windows.Forms.MenuItem
        Me.imgSts = New System.Windows.Forms.ImageList(Me.components)
        Me.grpEml = New System.Windows.Forms.GroupBox
        Me.tbrEml = New System.Windows.Forms.ToolBar
        Me.tbbNew = New System.Windows.Forms.ToolBarButton
        Me.tbbProp = New System.Windows.Forms.ToolBarButton
        Me.tbbRead = New System.Windows.Forms.ToolBarButton
        Me.tbbDelete = New System.Windows.Forms.ToolBarButton
        Me.tbbSpace1 = New System.Windows.Forms.ToolBarButton
        Me.tbbRun = New System.Windows.Forms.ToolBarButton
        Me.tbbExit = New System.Windows.Forms.ToolBarButton
        Me.imgEml = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuMain = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuNew = New System.Windows.Forms.MenuItem
        Me.mnuProp = New System.Windows.Forms.MenuItem
        Me.mnuDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.mnuRead = New System.Windows.Forms.MenuItem
        Me.mnuRun = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.mnuXEM = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.mnuTRL = New System.Windows.Forms.MenuItem
        Me.mnuTSL = New System.Windows.Forms.MenuItem
        Me.mnuEML = New System.Windows.Forms.MenuItem
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuTS = New System.Windows.Forms.MenuItem
        Me.mnuEM = New System.Windows.Forms.MenuItem
        Me.mnuWS = New System.Windows.Forms.MenuItem
        Me.mnuOpt = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuTH = New System.Windows.Forms.MenuItem
        Me.mnuOH = New System.Windows.Forms.MenuItem
        Me.mnuTF = New System.Windows.Forms.MenuItem
        Me.mnuBrk1 = New System.Windows.Forms.MenuItem
        Me.mnuAbt = New System.Windows.Forms.MenuItem
        Me.grpEml.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvwEml
        '
        Me.lvwEml.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwEml.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.hdrEml, Me.hdrNm})
        Me.lvwEml.ContextMenu = Me.ctmEml
        Me.lvwEml.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwEml.HideSelection = False
        Me.lvwEml.Location = New System.Drawing.Point(8, 16)
        Me.lvwEml.Name = "lvwEml"
        Me.lvwEml.Size = New System.Drawing.Size(422, 261)
        Me.lvwEml.SmallImageList = Me.imgSts
        Me.lvwEml.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwEml.TabIndex = 0
        Me.lvwEml.UseCompatibleStateImageBehavior = False
        Me.lvwEml.View = System.Windows.Forms.View.List
        '
        'hdrEml
        '
        Me.hdrEml.Text = "Email Account"
        Me.hdrEml.Width = 360
        '
        'hdrNm
        '
        Me.hdrNm.Text = "ItmNm"
        '
        'ctmEml
        '
        Me.ctmEml.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ctmRead, Me.ctmProp, Me.ctmDelete, Me.MenuItem2, Me.ctmNew, Me.ctmRun})
        '
        'ctmRead
        '
        Me.ctmRead.DefaultItem = True
        Me.ctmRead.Index = 0
        Me.ctmRead.Text = "Read Email"
        '
        'ctmProp
        '
        Me.ctmProp.Index = 1
        Me.ctmProp.Text = "Properties"
        '
        'ctmDelete
        '
        Me.ctmDelete.Index = 2
        Me.ctmDelete.Text = "Delete"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 3
        Me.MenuItem2.Text = "-"
        '
        'ctmNew
        '
        Me.ctmNew.Index = 4
        Me.ctmNew.Text = "New Account"
        '
        'ctmRun
        '
        Me.ctmRun.Index = 5
        Me.ctmRun.Text = "Run Email Check"
        '
        'imgSts
        '
        Me.imgSts.ImageStream = CType(resources.GetObject("imgSts.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgSts.TransparentColor = System.Drawing.Color.Transparent
        Me.imgSts.Images.SetKeyName(0, "")
        Me.imgSts.Images.SetKeyName(1, "")
        '
        'grpEml
        '
        Me.grpEml.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpEml.Controls.Add(Me.lvwEml)
        Me.grpEml.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpEml.Location = New System.Drawing.Point(8, 24)
        Me.grpEml.Name = "grpEml"
        Me.grpEml.Size = New System.Drawing.Size(438, 286)
        Me.grpEml.TabIndex = 1
        Me.grpEml.TabStop = False
        Me.grpEml.Text = "Current Email Accounts"
        '
        'tbrEml
        '
        Me.tbrEml.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbrEml.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbNew, Me.tbbProp, Me.tbbRead, Me.tbbDelete, Me.tbbSpace1, Me.tbbRun, Me.tbbExit})
        Me.tbrEml.ButtonSize = New System.Drawing.Size(16, 16)
        Me.tbrEml.Divider = False
        Me.tbrEml.Dock = System.Windows.Forms.DockStyle.None
        Me.tbrEml.DropDownArrows = True
        Me.tbrEml.ImageList = Me.imgEml
        Me.tbrEml.Location = New System.Drawing.Point(3, 0)
        Me.tbrEml.Name = "tbrEml"
        Me.tbrEml.ShowToolTips = True
        Me.tbrEml.Size = New System.Drawing.Size(439, 26)
        Me.tbrEml.TabIndex = 0
        Me.tbrEml.TabStop = True
        '
        'tbbNew
        '
        Me.tbbNew.ImageIndex = 0
        Me.tbbNew.Name = "tbbNew"
        Me.tbbNew.Tag = "New"
        Me.tbbNew.ToolTipText = "Add New Email Account"
        '
        'tbbProp
        '
        Me.tbbProp.ImageIndex = 1
        Me.tbbProp.Name = "tbbProp"
        Me.tbbProp.Tag = "Prop"
        Me.tbbProp.ToolTipText = "View Account Properties"
        '
        'tbbRead
        '
        Me.tbbRead.ImageIndex = 2
        Me.tbbRead.Name = "tbbRead"
        Me.tbbRead.Tag = "Read"
        Me.tbbRead.ToolTipText = "Read Email"
        '
        'tbbDelete
        '
        Me.tbbDelete.ImageIndex = 3
        Me.tbbDelete.Name = "tbbDelete"
        Me.tbbDelete.Tag = "Delete"
        Me.tbbDelete.ToolTipText = "Delete Email Account(s)"
        '
        'tbbSpace1
        '
        Me.tbbSpace1.Enabled = False
        Me.tbbSpace1.Name = "tbbSpace1"
        Me.tbbSpace1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbRun
        '
        Me.tbbRun.ImageIndex = 4
        Me.tbbRun.Name = "tbbRun"
        Me.tbbRun.Tag = "Run"
        Me.tbbRun.ToolTipText = "Check for New Email"
        '
        'tbbExit
        '
        Me.tbbExit.ImageIndex = 5
        Me.tbbExit.Name = "tbbExit"
        Me.tbbExit.Tag = "Exit"
        Me.tbbExit.ToolTipText = "Exit"
        '
        'imgEml
        '
        Me.imgEml.ImageStream = CType(resources.GetObject("imgEml.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgEml.TransparentColor = System.Drawing.Color.Transparent
        Me.imgEml.Images.SetKeyName(0, "")
        Me.imgEml.Images.SetKeyName(1, "")
        Me.imgEml.Images.SetKeyName(2, "")
        Me.imgEml.Images.SetKeyName(3, "")
        Me.imgEml.Images.SetKeyName(4, "")
        Me.imgEml.Images.SetKeyName(5, "")
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuView, Me.mnuTools, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNew, Me.mnuProp, Me.mnuDelete, Me.MenuItem8, Me.mnuRead, Me.mnuRun, Me.MenuItem7, Me.mnuXEM, Me.mnuExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuNew
        '
        Me.mnuNew.Index = 0
        Me.mnuNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.mnuNew.Text = "Add &New Account"
        '
        'mnuProp
        '
        Me.mnuProp.Index = 1
        Me.mnuProp.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.mnuProp.Text = "Account &Properties"
        '
        'mnuDelete
        '
        Me.mnuDelete.Index = 2
        Me.mnuDelete.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.mnuDelete.Text = "&Delete Account"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 3
        Me.MenuItem8.Text = "-"
        '
        'mnuRead
        '
        Me.mnuRead.Index = 4
        Me.mnuRead.Shortcut = System.Windows.Forms.Shortcut.CtrlM
        Me.mnuRead.Text = "Read E&mail"
        '
        'mnuRun
        '
        Me.mnuRun.Index = 5
        Me.mnuRun.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.mnuRun.Text = "&Run Email Check"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 6
        Me.MenuItem7.Text = "-"
        '
        'mnuXEM
        '
        Me.mnuXEM.Index = 7
        Me.mnuXEM.Text = "&Close Email Monitor"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 8
        Me.mnuExit.Text = "&Exit TaskRunner"
        '
        'mnuView
        '
        Me.mnuView.Index = 1
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTRL, Me.mnuTSL, Me.mnuEML})
        Me.mnuView.Text = "View"
        '
        'mnuTRL
        '
        Me.mnuTRL.Index = 0
        Me.mnuTRL.Text = "&TaskRunner Log..."
        '
        'mnuTSL
        '
        Me.mnuTSL.Index = 1
        Me.mnuTSL.Text = "Task &Scheduler Log..."
        '
        'mnuEML
        '
        Me.mnuEML.Index = 2
        Me.mnuEML.Text = "&Email Monitor Log..."
        '
        'mnuTools
        '
        Me.mnuTools.Index = 2
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTS, Me.mnuEM, Me.mnuWS, Me.mnuOpt})
        Me.mnuTools.Text = "&Tools"
        '
        'mnuTS
        '
        Me.mnuTS.Index = 0
        Me.mnuTS.Shortcut = System.Windows.Forms.Shortcut.CtrlT
        Me.mnuTS.Text = "&Task Scheduler"
        '
        'mnuEM
        '
        Me.mnuEM.Index = 1
        Me.mnuEM.Shortcut = System.Windows.Forms.Shortcut.CtrlE
        Me.mnuEM.Text = "&Email Monitor"
        '
        'mnuWS
        '
        Me.mnuWS.Index = 2
        Me.mnuWS.Shortcut = System.Windows.Forms.Shortcut.CtrlW
        Me.mnuWS.Text = "&Web Search"
        '
        'mnuOpt
        '
        Me.mnuOpt.Index = 3
        Me.mnuOpt.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.mnuOpt.Text = "&Options..."
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 3
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTH, Me.mnuOH, Me.mnuTF, Me.mnuBrk1, Me.mnuAbt})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuTH
        '
        Me.mnuTH.Index = 0
        Me.mnuTH.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.mnuTH.Text = "TaskRunner &Help"
        '
        'mnuOH
        '
        Me.mnuOH.Index = 1
        Me.mnuOH.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.mnuOH.ShowShortcut = False
        Me.mnuOH.Text = "&Online Help"
        '
        'mnuTF
        '
        Me.mnuTF.Index = 2
        Me.mnuTF.Text = "&TaskRunner Forum"
        '
        'mnuBrk1
        '
        Me.mnuBrk1.Index = 3
        Me.mnuBrk1.Text = "-"
        '
        'mnuAbt
        '
        Me.mnuAbt.Index = 4
        Me.mnuAbt.Text = "About TaskRunner..."
        '
        'frmEml
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(454, 323)
        Me.Controls.Add(Me.tbrEml)
        Me.Controls.Add(Me.grpEml)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.mnuMain
        Me.MinimizeBox = False
        Me.Name = "frmEml"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TR - Email Monitor"
        Me.grpEml.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
