Partial Class frmSch
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents tbbDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSpace1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbRun As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents imgSch As System.Windows.Forms.ImageList
    Friend WithEvents tbrSch As System.Windows.Forms.ToolBar
    Friend WithEvents lvwSch As System.Windows.Forms.ListView
    Friend WithEvents tbbNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents ctmSch As System.Windows.Forms.ContextMenu
    Friend WithEvents hdrNext As System.Windows.Forms.ColumnHeader
    Friend WithEvents hdrSts As System.Windows.Forms.ColumnHeader
    Friend WithEvents hdrLast As System.Windows.Forms.ColumnHeader
    Friend WithEvents hdrSch As System.Windows.Forms.ColumnHeader
    Friend WithEvents tbbProp As System.Windows.Forms.ToolBarButton
    Friend WithEvents hdrTask As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTS As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEM As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpt As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOH As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTF As System.Windows.Forms.MenuItem
    Friend WithEvents mnuXTS As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBrk1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBrk2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbt As System.Windows.Forms.MenuItem
    Friend WithEvents hdrAct As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuWS As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTRL As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTSL As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEML As System.Windows.Forms.MenuItem
    Friend WithEvents ctmRun As System.Windows.Forms.MenuItem
    Friend WithEvents ctmAbort As System.Windows.Forms.MenuItem
    Friend WithEvents ctmAct As System.Windows.Forms.MenuItem
    Friend WithEvents ctmDelete As System.Windows.Forms.MenuItem
    Friend WithEvents ctmProp As System.Windows.Forms.MenuItem
    Friend WithEvents ctmNew As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRun As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbort As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAct As System.Windows.Forms.MenuItem
    Friend WithEvents ctmClone As System.Windows.Forms.MenuItem
    Friend WithEvents grpSch As System.Windows.Forms.GroupBox
    Friend WithEvents mnuTH As System.Windows.Forms.MenuItem
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSch))
        Me.tbrSch = New System.Windows.Forms.ToolBar
        Me.tbbNew = New System.Windows.Forms.ToolBarButton
        Me.tbbProp = New System.Windows.Forms.ToolBarButton
        Me.tbbDelete = New System.Windows.Forms.ToolBarButton
        Me.tbbSpace1 = New System.Windows.Forms.ToolBarButton
        Me.tbbRun = New System.Windows.Forms.ToolBarButton
        Me.tbbExit = New System.Windows.Forms.ToolBarButton
        Me.imgSch = New System.Windows.Forms.ImageList(Me.components)
        Me.grpSch = New System.Windows.Forms.GroupBox
        Me.lvwSch = New System.Windows.Forms.ListView
        Me.hdrTask = New System.Windows.Forms.ColumnHeader
        Me.hdrAct = New System.Windows.Forms.ColumnHeader
        Me.hdrSch = New System.Windows.Forms.ColumnHeader
        Me.hdrNext = New System.Windows.Forms.ColumnHeader
        Me.hdrLast = New System.Windows.Forms.ColumnHeader
        Me.hdrSts = New System.Windows.Forms.ColumnHeader
        Me.ctmSch = New System.Windows.Forms.ContextMenu
        Me.ctmRun = New System.Windows.Forms.MenuItem
        Me.ctmAbort = New System.Windows.Forms.MenuItem
        Me.ctmAct = New System.Windows.Forms.MenuItem
        Me.ctmDelete = New System.Windows.Forms.MenuItem
        Me.ctmClone = New System.Windows.Forms.MenuItem
        Me.ctmProp = New System.Windows.Forms.MenuItem
        Me.mnuBrk2 = New System.Windows.Forms.MenuItem
        Me.ctmNew = New System.Windows.Forms.MenuItem
        Me.mnuMain = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuNew = New System.Windows.Forms.MenuItem
        Me.mnuProp = New System.Windows.Forms.MenuItem
        Me.mnuDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuRun = New System.Windows.Forms.MenuItem
        Me.mnuAbort = New System.Windows.Forms.MenuItem
        Me.mnuAct = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuXTS = New System.Windows.Forms.MenuItem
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
        Me.grpSch.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbrSch
        '
        Me.tbrSch.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbrSch.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbNew, Me.tbbProp, Me.tbbDelete, Me.tbbSpace1, Me.tbbRun, Me.tbbExit})
        Me.tbrSch.ButtonSize = New System.Drawing.Size(16, 16)
        Me.tbrSch.Divider = False
        Me.tbrSch.Dock = System.Windows.Forms.DockStyle.None
        Me.tbrSch.DropDownArrows = True
        Me.tbrSch.ImageList = Me.imgSch
        Me.tbrSch.Location = New System.Drawing.Point(3, 0)
        Me.tbrSch.Name = "tbrSch"
        Me.tbrSch.ShowToolTips = True
        Me.tbrSch.Size = New System.Drawing.Size(671, 26)
        Me.tbrSch.TabIndex = 0
        Me.tbrSch.TabStop = True
        '
        'tbbNew
        '
        Me.tbbNew.ImageIndex = 0
        Me.tbbNew.Name = "tbbNew"
        Me.tbbNew.Tag = "New"
        Me.tbbNew.ToolTipText = "Add New Scheduled Task"
        '
        'tbbProp
        '
        Me.tbbProp.ImageIndex = 1
        Me.tbbProp.Name = "tbbProp"
        Me.tbbProp.Tag = "Prop"
        Me.tbbProp.ToolTipText = "View Task Properties"
        '
        'tbbDelete
        '
        Me.tbbDelete.ImageIndex = 2
        Me.tbbDelete.Name = "tbbDelete"
        Me.tbbDelete.Tag = "Delete"
        Me.tbbDelete.ToolTipText = "Delete Selected Task(s)"
        '
        'tbbSpace1
        '
        Me.tbbSpace1.Enabled = False
        Me.tbbSpace1.Name = "tbbSpace1"
        Me.tbbSpace1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbRun
        '
        Me.tbbRun.ImageIndex = 3
        Me.tbbRun.Name = "tbbRun"
        Me.tbbRun.Tag = "Run"
        Me.tbbRun.ToolTipText = "Run Selected Task(s)"
        '
        'tbbExit
        '
        Me.tbbExit.ImageIndex = 4
        Me.tbbExit.Name = "tbbExit"
        Me.tbbExit.Tag = "Exit"
        Me.tbbExit.ToolTipText = "Exit"
        '
        'imgSch
        '
        Me.imgSch.ImageStream = CType(resources.GetObject("imgSch.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgSch.TransparentColor = System.Drawing.Color.Transparent
        Me.imgSch.Images.SetKeyName(0, "")
        Me.imgSch.Images.SetKeyName(1, "")
        Me.imgSch.Images.SetKeyName(2, "")
        Me.imgSch.Images.SetKeyName(3, "")
        Me.imgSch.Images.SetKeyName(4, "")
        '
        'grpSch
        '
        Me.grpSch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.grpSch.Controls.Add(Me.lvwSch)
        Me.grpSch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSch.Location = New System.Drawing.Point(8, 24)
        Me.grpSch.Name = "grpSch"
        Me.grpSch.Size = New System.Drawing.Size(704, 310)
        Me.grpSch.TabIndex = 1
        Me.grpSch.TabStop = False
        Me.grpSch.Text = "Current Scheduled Tasks"
        '
        'lvwSch
        '
        Me.lvwSch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.lvwSch.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.hdrTask, Me.hdrAct, Me.hdrSch, Me.hdrNext, Me.hdrLast, Me.hdrSts})
        Me.lvwSch.ContextMenu = Me.ctmSch
        Me.lvwSch.FullRowSelect = True
        Me.lvwSch.HideSelection = False
        Me.lvwSch.Location = New System.Drawing.Point(8, 16)
        Me.lvwSch.Name = "lvwSch"
        Me.lvwSch.ShowItemToolTips = True
        Me.lvwSch.Size = New System.Drawing.Size(688, 286)
        Me.lvwSch.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwSch.TabIndex = 0
        Me.lvwSch.UseCompatibleStateImageBehavior = False
        Me.lvwSch.View = System.Windows.Forms.View.Details
        '
        'hdrTask
        '
        Me.hdrTask.Text = "Task Name"
        Me.hdrTask.Width = 72
        '
        'hdrAct
        '
        Me.hdrAct.Text = "Action"
        Me.hdrAct.Width = 147
        '
        'hdrSch
        '
        Me.hdrSch.Text = "Schedule Type"
        Me.hdrSch.Width = 129
        '
        'hdrNext
        '
        Me.hdrNext.Text = "Next Run-Time"
        Me.hdrNext.Width = 107
        '
        'hdrLast
        '
        Me.hdrLast.Text = "Last Ended"
        Me.hdrLast.Width = 110
        '
        'hdrSts
        '
        Me.hdrSts.Text = "Status"
        Me.hdrSts.Width = 119
        '
        'ctmSch
        '
        Me.ctmSch.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ctmRun, Me.ctmAbort, Me.ctmAct, Me.ctmDelete, Me.ctmClone, Me.ctmProp, Me.mnuBrk2, Me.ctmNew})
        '
        'ctmRun
        '
        Me.ctmRun.Index = 0
        Me.ctmRun.Text = "&Run Task"
        '
        'ctmAbort
        '
        Me.ctmAbort.Index = 1
        Me.ctmAbort.Text = "A&bort Task"
        '
        'ctmAct
        '
        Me.ctmAct.Index = 2
        Me.ctmAct.Text = "De&activate Task"
        '
        'ctmDelete
        '
        Me.ctmDelete.Index = 3
        Me.ctmDelete.Text = "&Delete Task"
        '
        'ctmClone
        '
        Me.ctmClone.Index = 4
        Me.ctmClone.Text = "&Clone Task"
        '
        'ctmProp
        '
        Me.ctmProp.DefaultItem = True
        Me.ctmProp.Index = 5
        Me.ctmProp.Text = "&Properties"
        '
        'mnuBrk2
        '
        Me.mnuBrk2.Index = 6
        Me.mnuBrk2.Text = "-"
        '
        'ctmNew
        '
        Me.ctmNew.Index = 7
        Me.ctmNew.Text = "&New Task"
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuView, Me.mnuTools, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNew, Me.mnuProp, Me.mnuDelete, Me.MenuItem1, Me.mnuRun, Me.mnuAbort, Me.mnuAct, Me.MenuItem5, Me.mnuXTS, Me.mnuExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuNew
        '
        Me.mnuNew.Index = 0
        Me.mnuNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.mnuNew.Text = "Add &New Task"
        '
        'mnuProp
        '
        Me.mnuProp.Index = 1
        Me.mnuProp.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.mnuProp.Text = "Task &Properties"
        '
        'mnuDelete
        '
        Me.mnuDelete.Index = 2
        Me.mnuDelete.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.mnuDelete.Text = "&Delete Task"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 3
        Me.MenuItem1.Text = "-"
        '
        'mnuRun
        '
        Me.mnuRun.Index = 4
        Me.mnuRun.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.mnuRun.Text = "&Run Task"
        '
        'mnuAbort
        '
        Me.mnuAbort.Index = 5
        Me.mnuAbort.Shortcut = System.Windows.Forms.Shortcut.CtrlB
        Me.mnuAbort.Text = "A&bort Task"
        '
        'mnuAct
        '
        Me.mnuAct.Index = 6
        Me.mnuAct.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        Me.mnuAct.Text = "De&activate Task"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 7
        Me.MenuItem5.Text = "-"
        '
        'mnuXTS
        '
        Me.mnuXTS.Index = 8
        Me.mnuXTS.Text = "&Close Scheduler"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 9
        Me.mnuExit.Text = "&Exit TaskRunner"
        '
        'mnuView
        '
        Me.mnuView.Index = 1
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTRL, Me.mnuTSL, Me.mnuEML})
        Me.mnuView.Text = "&View"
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
        Me.mnuAbt.Text = "&About TaskRunner..."
        '
        'frmSch
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(720, 343)
        Me.Controls.Add(Me.grpSch)
        Me.Controls.Add(Me.tbrSch)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.mnuMain
        Me.MinimizeBox = False
        Me.Name = "frmSch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TR - Task Scheduler"
        Me.grpSch.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
