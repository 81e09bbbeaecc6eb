Partial Public Class frmTask
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTask))
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grpTsk = New System.Windows.Forms.GroupBox
        Me.pnlNotes = New System.Windows.Forms.Panel
        Me.txtNotes = New System.Windows.Forms.TextBox
        Me.btnNOK = New System.Windows.Forms.Button
        Me.btnNotes = New TRUtils.Forms.ImageButton
        Me.txtSS = New System.Windows.Forms.TextBox
        Me.lblSS = New System.Windows.Forms.Label
        Me.chkSD = New System.Windows.Forms.CheckBox
        Me.chkSU = New System.Windows.Forms.CheckBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.cboAct = New System.Windows.Forms.ComboBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.dtpTime = New System.Windows.Forms.DateTimePicker
        Me.cboSch = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.dtpOnce = New System.Windows.Forms.DateTimePicker
        Me.grpDaily = New System.Windows.Forms.GroupBox
        Me.nudDMTo = New TRUtils.Forms.NumericUpDwn
        Me.nudDMFrm = New TRUtils.Forms.NumericUpDwn
        Me.chkDMth = New System.Windows.Forms.CheckBox
        Me.nudDDTo = New TRUtils.Forms.NumericUpDwn
        Me.nudDDFrm = New TRUtils.Forms.NumericUpDwn
        Me.chkDDay = New System.Windows.Forms.CheckBox
        Me.dtpDHTo = New System.Windows.Forms.DateTimePicker
        Me.dtpDHFrm = New System.Windows.Forms.DateTimePicker
        Me.chkDHour = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtDaily = New System.Windows.Forms.TextBox
        Me.cboDType = New System.Windows.Forms.ComboBox
        Me.chkD6 = New System.Windows.Forms.CheckBox
        Me.chkD5 = New System.Windows.Forms.CheckBox
        Me.chkD4 = New System.Windows.Forms.CheckBox
        Me.chkD3 = New System.Windows.Forms.CheckBox
        Me.chkD2 = New System.Windows.Forms.CheckBox
        Me.chkD1 = New System.Windows.Forms.CheckBox
        Me.chkD0 = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.grpWkly = New System.Windows.Forms.GroupBox
        Me.nudWMTo = New TRUtils.Forms.NumericUpDwn
        Me.nudWMFrm = New TRUtils.Forms.NumericUpDwn
        Me.chkWMth = New System.Windows.Forms.CheckBox
        Me.nudWDTo = New TRUtils.Forms.NumericUpDwn
        Me.nudWDFrm = New TRUtils.Forms.NumericUpDwn
        Me.chkWDay = New System.Windows.Forms.CheckBox
        Me.cboWkly = New System.Windows.Forms.ComboBox
        Me.chkW6 = New System.Windows.Forms.CheckBox
        Me.chkW5 = New System.Windows.Forms.CheckBox
        Me.chkW4 = New System.Windows.Forms.CheckBox
        Me.chkW3 = New System.Windows.Forms.CheckBox
        Me.chkW2 = New System.Windows.Forms.CheckBox
        Me.chkW1 = New System.Windows.Forms.CheckBox
        Me.chkW0 = New System.Windows.Forms.CheckBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.grpMthly = New System.Windows.Forms.GroupBox
        Me.nudMMTo = New TRUtils.Forms.NumericUpDwn
        Me.nudMMFrm = New TRUtils.Forms.NumericUpDwn
        Me.chkMMth = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cboMthly = New System.Windows.Forms.ComboBox
        Me.cboDOM = New System.Windows.Forms.ComboBox
        Me.cboWOM = New System.Windows.Forms.ComboBox
        Me.rdoWeek = New System.Windows.Forms.RadioButton
        Me.rdoDay = New System.Windows.Forms.RadioButton
        Me.Label30 = New System.Windows.Forms.Label
        Me.grpNtfy = New System.Windows.Forms.GroupBox
        Me.chkCPop = New System.Windows.Forms.CheckBox
        Me.txtCWav = New System.Windows.Forms.TextBox
        Me.chkCWav = New System.Windows.Forms.CheckBox
        Me.btnCWav = New System.Windows.Forms.Button
        Me.chkFPop = New System.Windows.Forms.CheckBox
        Me.txtFWav = New System.Windows.Forms.TextBox
        Me.chkFWav = New System.Windows.Forms.CheckBox
        Me.btnFWav = New System.Windows.Forms.Button
        Me.txtFEml = New System.Windows.Forms.TextBox
        Me.txtCEml = New System.Windows.Forms.TextBox
        Me.chkCplt = New System.Windows.Forms.CheckBox
        Me.chkFail = New System.Windows.Forms.CheckBox
        Me.chkFEml = New System.Windows.Forms.CheckBox
        Me.chkCEml = New System.Windows.Forms.CheckBox
        Me.tabMain = New System.Windows.Forms.TabControl
        Me.tabGen = New System.Windows.Forms.TabPage
        Me.tabOpt = New System.Windows.Forms.TabPage
        Me.pnlPM = New System.Windows.Forms.Panel
        Me.pmEmail = New System.Windows.Forms.TextBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.pmList = New System.Windows.Forms.ListView
        Me.colLName = New System.Windows.Forms.ColumnHeader
        Me.colLDesc = New System.Windows.Forms.ColumnHeader
        Me.colLSts = New System.Windows.Forms.ColumnHeader
        Me.pmPick = New System.Windows.Forms.ListView
        Me.colName = New System.Windows.Forms.ColumnHeader
        Me.colDesc = New System.Windows.Forms.ColumnHeader
        Me.colSts = New System.Windows.Forms.ColumnHeader
        Me.pmPickLbl = New System.Windows.Forms.Label
        Me.pmRemove = New System.Windows.Forms.Button
        Me.pmAdd = New System.Windows.Forms.Button
        Me.pmType = New System.Windows.Forms.ComboBox
        Me.pmNmPnl = New System.Windows.Forms.Panel
        Me.pmApply = New System.Windows.Forms.Button
        Me.pmName = New System.Windows.Forms.TextBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.pmRemote = New System.Windows.Forms.RadioButton
        Me.pmLocal = New System.Windows.Forms.RadioButton
        Me.pmListLbl = New System.Windows.Forms.Label
        Me.rctRect = New System.Windows.Forms.Label
        Me.pnlSC = New System.Windows.Forms.Panel
        Me.scPrf = New System.Windows.Forms.ComboBox
        Me.scLPrf = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.scFldr = New System.Windows.Forms.TextBox
        Me.scBrws = New System.Windows.Forms.Button
        Me.scMove = New System.Windows.Forms.ComboBox
        Me.scTDS = New System.Windows.Forms.TextBox
        Me.scTDF = New System.Windows.Forms.TextBox
        Me.scDF = New System.Windows.Forms.CheckBox
        Me.scDS = New System.Windows.Forms.CheckBox
        Me.scRB = New System.Windows.Forms.CheckBox
        Me.scDown = New System.Windows.Forms.CheckBox
        Me.scCook = New System.Windows.Forms.CheckBox
        Me.scTemp = New System.Windows.Forms.CheckBox
        Me.scHist = New System.Windows.Forms.CheckBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.scIE = New System.Windows.Forms.CheckBox
        Me.scFF = New System.Windows.Forms.CheckBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.scURL = New System.Windows.Forms.CheckBox
        Me.pnlPI = New System.Windows.Forms.Panel
        Me.piByte = New TRUtils.Forms.NumericUpDwn
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.piTO = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.piIP = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.pnlRN = New System.Windows.Forms.Panel
        Me.rnPri = New System.Windows.Forms.ComboBox
        Me.rnLPri = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.rnEml = New System.Windows.Forms.TextBox
        Me.rnPop = New System.Windows.Forms.TextBox
        Me.rnLEml = New System.Windows.Forms.Label
        Me.rnLPop = New System.Windows.Forms.Label
        Me.pnlSE = New System.Windows.Forms.Panel
        Me.sePri = New System.Windows.Forms.ComboBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.seCC = New System.Windows.Forms.TextBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.sePrv = New TRUtils.Forms.ImageButton
        Me.seAdd = New TRUtils.Forms.ImageButton
        Me.seDel = New TRUtils.Forms.ImageButton
        Me.seAtch = New System.Windows.Forms.ListBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.seBody = New System.Windows.Forms.TextBox
        Me.seFmt = New System.Windows.Forms.ComboBox
        Me.seSub = New System.Windows.Forms.TextBox
        Me.seTo = New System.Windows.Forms.TextBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.pnlDflt = New System.Windows.Forms.Panel
        Me.Label10 = New System.Windows.Forms.Label
        Me.pnlRO = New System.Windows.Forms.Panel
        Me.roTim = New System.Windows.Forms.TextBox
        Me.roLTim1 = New System.Windows.Forms.Label
        Me.roWeb = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.roArg = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.roMeth = New System.Windows.Forms.ComboBox
        Me.roOpt = New System.Windows.Forms.Label
        Me.roArgL = New System.Windows.Forms.Label
        Me.roBrws = New System.Windows.Forms.Button
        Me.roFile = New System.Windows.Forms.TextBox
        Me.roLTim2 = New System.Windows.Forms.Label
        Me.pnlBD = New System.Windows.Forms.Panel
        Me.bdFltrs = New System.Windows.Forms.ListBox
        Me.bdFRmv = New System.Windows.Forms.Button
        Me.bdFAdd = New System.Windows.Forms.Button
        Me.bdTArc = New TRUtils.Forms.NumericUpDwn
        Me.bdZLvl = New TRUtils.Forms.NumericUpDwn
        Me.bdLZLvl = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.bdPasv = New System.Windows.Forms.CheckBox
        Me.bdAddr = New System.Windows.Forms.TextBox
        Me.bdLAddr = New System.Windows.Forms.Label
        Me.bdPass = New System.Windows.Forms.TextBox
        Me.bdUser = New System.Windows.Forms.TextBox
        Me.bdLPass = New System.Windows.Forms.Label
        Me.bdLUser = New System.Windows.Forms.Label
        Me.bdAuth = New System.Windows.Forms.CheckBox
        Me.bdType = New System.Windows.Forms.ComboBox
        Me.bdArc = New System.Windows.Forms.CheckBox
        Me.bdStmp = New System.Windows.Forms.CheckBox
        Me.bdZip = New System.Windows.Forms.CheckBox
        Me.bdFltr = New System.Windows.Forms.CheckBox
        Me.bdFldr = New TRUtils.Forms.ImageButton
        Me.bdFile = New TRUtils.Forms.ImageButton
        Me.bdSrc = New System.Windows.Forms.ListView
        Me.hdrSrc = New System.Windows.Forms.ColumnHeader
        Me.hdrType = New System.Windows.Forms.ColumnHeader
        Me.ctmSrc = New System.Windows.Forms.ContextMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFldr = New System.Windows.Forms.MenuItem
        Me.mnuDel = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuChg = New System.Windows.Forms.MenuItem
        Me.mnuCFld = New System.Windows.Forms.MenuItem
        Me.mnuCFull = New System.Windows.Forms.MenuItem
        Me.bdBrws = New System.Windows.Forms.Button
        Me.bdDest = New System.Windows.Forms.TextBox
        Me.bdLDest = New System.Windows.Forms.Label
        Me.bdClr = New System.Windows.Forms.CheckBox
        Me.bdDel = New TRUtils.Forms.ImageButton
        Me.tabAdv = New System.Windows.Forms.TabPage
        Me.grpOth = New System.Windows.Forms.GroupBox
        Me.cboPri = New System.Windows.Forms.ComboBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.chkHide = New System.Windows.Forms.CheckBox
        Me.chkWait = New System.Windows.Forms.CheckBox
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ttpTask = New System.Windows.Forms.ToolTip(Me.components)
        Me.imgTsk = New System.Windows.Forms.ImageList(Me.components)
        Me.chkOver = New System.Windows.Forms.CheckBox
        Me.nudOver = New TRUtils.Forms.NumericUpDwn
        Me.txtOEml = New System.Windows.Forms.TextBox
        Me.Label35 = New System.Windows.Forms.Label
        Me.grpTsk.SuspendLayout()
        Me.pnlNotes.SuspendLayout()
        Me.grpDaily.SuspendLayout()
        CType(Me.nudDMTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDMFrm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDDTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDDFrm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpWkly.SuspendLayout()
        CType(Me.nudWMTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudWMFrm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudWDTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudWDFrm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMthly.SuspendLayout()
        CType(Me.nudMMTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMMFrm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpNtfy.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.tabGen.SuspendLayout()
        Me.tabOpt.SuspendLayout()
        Me.pnlPM.SuspendLayout()
        Me.pmNmPnl.SuspendLayout()
        Me.pnlSC.SuspendLayout()
        Me.pnlPI.SuspendLayout()
        CType(Me.piByte, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRN.SuspendLayout()
        Me.pnlSE.SuspendLayout()
        Me.pnlDflt.SuspendLayout()
        Me.pnlRO.SuspendLayout()
        Me.pnlBD.SuspendLayout()
        CType(Me.bdTArc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bdZLvl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAdv.SuspendLayout()
        Me.grpOth.SuspendLayout()
        CType(Me.nudOver, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(28, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 23)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Run Time:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(32, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 23)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Schedule:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(216, 416)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(296, 416)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'grpTsk
        '
        Me.grpTsk.Controls.Add(Me.pnlNotes)
        Me.grpTsk.Controls.Add(Me.btnNotes)
        Me.grpTsk.Controls.Add(Me.txtSS)
        Me.grpTsk.Controls.Add(Me.lblSS)
        Me.grpTsk.Controls.Add(Me.chkSD)
        Me.grpTsk.Controls.Add(Me.chkSU)
        Me.grpTsk.Controls.Add(Me.Label31)
        Me.grpTsk.Controls.Add(Me.cboAct)
        Me.grpTsk.Controls.Add(Me.txtName)
        Me.grpTsk.Controls.Add(Me.Label6)
        Me.grpTsk.Controls.Add(Me.dtpTime)
        Me.grpTsk.Controls.Add(Me.cboSch)
        Me.grpTsk.Controls.Add(Me.Label3)
        Me.grpTsk.Controls.Add(Me.Label2)
        Me.grpTsk.Controls.Add(Me.Label7)
        Me.grpTsk.Controls.Add(Me.dtpOnce)
        Me.grpTsk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpTsk.Location = New System.Drawing.Point(8, 8)
        Me.grpTsk.Name = "grpTsk"
        Me.grpTsk.Size = New System.Drawing.Size(336, 170)
        Me.grpTsk.TabIndex = 0
        Me.grpTsk.TabStop = False
        Me.grpTsk.Text = "Task Setup"
        '
        'pnlNotes
        '
        Me.pnlNotes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlNotes.Controls.Add(Me.txtNotes)
        Me.pnlNotes.Controls.Add(Me.btnNOK)
        Me.pnlNotes.Location = New System.Drawing.Point(271, 39)
        Me.pnlNotes.Name = "pnlNotes"
        Me.pnlNotes.Size = New System.Drawing.Size(10, 125)
        Me.pnlNotes.TabIndex = 3
        Me.pnlNotes.Visible = False
        '
        'txtNotes
        '
        Me.txtNotes.AcceptsReturn = True
        Me.txtNotes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtNotes.Location = New System.Drawing.Point(3, 3)
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.Size = New System.Drawing.Size(267, 95)
        Me.txtNotes.TabIndex = 0
        '
        'btnNOK
        '
        Me.btnNOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNOK.Location = New System.Drawing.Point(214, 101)
        Me.btnNOK.Name = "btnNOK"
        Me.btnNOK.Size = New System.Drawing.Size(56, 20)
        Me.btnNOK.TabIndex = 1
        Me.btnNOK.Text = "OK"
        Me.btnNOK.UseVisualStyleBackColor = True
        '
        'btnNotes
        '
        Me.btnNotes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNotes.Location = New System.Drawing.Point(254, 13)
        Me.btnNotes.Name = "btnNotes"
        Me.btnNotes.Size = New System.Drawing.Size(27, 25)
        Me.btnNotes.TabIndex = 2
        Me.ttpTask.SetToolTip(Me.btnNotes, "Task Notes")
        Me.btnNotes.UseVisualStyleBackColor = True
        '
        'txtSS
        '
        Me.txtSS.Location = New System.Drawing.Point(232, 82)
        Me.txtSS.MaxLength = 3
        Me.txtSS.Name = "txtSS"
        Me.txtSS.Size = New System.Drawing.Size(24, 20)
        Me.txtSS.TabIndex = 8
        Me.txtSS.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblSS
        '
        Me.lblSS.Location = New System.Drawing.Point(186, 80)
        Me.lblSS.Name = "lblSS"
        Me.lblSS.Size = New System.Drawing.Size(128, 24)
        Me.lblSS.TabIndex = 7
        Me.lblSS.Text = "is idle for          minutes."
        Me.lblSS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkSD
        '
        Me.chkSD.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSD.Location = New System.Drawing.Point(152, 144)
        Me.chkSD.Name = "chkSD"
        Me.chkSD.Size = New System.Drawing.Size(80, 16)
        Me.chkSD.TabIndex = 14
        Me.chkSD.Text = "Shutdown"
        '
        'chkSU
        '
        Me.chkSU.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSU.Location = New System.Drawing.Point(88, 144)
        Me.chkSU.Name = "chkSU"
        Me.chkSU.Size = New System.Drawing.Size(64, 16)
        Me.chkSU.TabIndex = 13
        Me.chkSU.Text = "Startup"
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(12, 144)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(72, 16)
        Me.Label31.TabIndex = 12
        Me.Label31.Text = "Also Run At:"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboAct
        '
        Me.cboAct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAct.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboAct.Items.AddRange(New Object() {"Run Executable/Open File", "Backup/Download/Delete", "Monitor Processes/Services", "Perform System Cleanup", "Reminder Notification", "Send an Email", "Ping an IP", "Log Off", "Restart", "Stand By", "Shut Down"})
        Me.cboAct.Location = New System.Drawing.Point(88, 48)
        Me.cboAct.Name = "cboAct"
        Me.cboAct.Size = New System.Drawing.Size(160, 21)
        Me.cboAct.TabIndex = 4
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(88, 16)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(160, 20)
        Me.txtName.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(22, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 23)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Task Name:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtpTime
        '
        Me.dtpTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTime.Location = New System.Drawing.Point(88, 112)
        Me.dtpTime.Name = "dtpTime"
        Me.dtpTime.ShowUpDown = True
        Me.dtpTime.Size = New System.Drawing.Size(72, 20)
        Me.dtpTime.TabIndex = 10
        Me.dtpTime.Value = New Date(2005, 9, 23, 0, 0, 0, 0)
        '
        'cboSch
        '
        Me.cboSch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboSch.Items.AddRange(New Object() {"Daily", "Weekly", "Monthly", "One-Time", "On Demand", "ScreenSaver"})
        Me.cboSch.Location = New System.Drawing.Point(88, 80)
        Me.cboSch.Name = "cboSch"
        Me.cboSch.Size = New System.Drawing.Size(96, 21)
        Me.cboSch.TabIndex = 6
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(44, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 23)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Action:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpOnce
        '
        Me.dtpOnce.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpOnce.Location = New System.Drawing.Point(88, 112)
        Me.dtpOnce.Name = "dtpOnce"
        Me.dtpOnce.Size = New System.Drawing.Size(136, 20)
        Me.dtpOnce.TabIndex = 11
        Me.dtpOnce.Value = New Date(2005, 9, 23, 0, 0, 0, 0)
        '
        'grpDaily
        '
        Me.grpDaily.Controls.Add(Me.nudDMTo)
        Me.grpDaily.Controls.Add(Me.nudDMFrm)
        Me.grpDaily.Controls.Add(Me.chkDMth)
        Me.grpDaily.Controls.Add(Me.nudDDTo)
        Me.grpDaily.Controls.Add(Me.nudDDFrm)
        Me.grpDaily.Controls.Add(Me.chkDDay)
        Me.grpDaily.Controls.Add(Me.dtpDHTo)
        Me.grpDaily.Controls.Add(Me.dtpDHFrm)
        Me.grpDaily.Controls.Add(Me.chkDHour)
        Me.grpDaily.Controls.Add(Me.Label5)
        Me.grpDaily.Controls.Add(Me.txtDaily)
        Me.grpDaily.Controls.Add(Me.cboDType)
        Me.grpDaily.Controls.Add(Me.chkD6)
        Me.grpDaily.Controls.Add(Me.chkD5)
        Me.grpDaily.Controls.Add(Me.chkD4)
        Me.grpDaily.Controls.Add(Me.chkD3)
        Me.grpDaily.Controls.Add(Me.chkD2)
        Me.grpDaily.Controls.Add(Me.chkD1)
        Me.grpDaily.Controls.Add(Me.chkD0)
        Me.grpDaily.Controls.Add(Me.Label1)
        Me.grpDaily.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpDaily.Location = New System.Drawing.Point(8, 184)
        Me.grpDaily.Name = "grpDaily"
        Me.grpDaily.Size = New System.Drawing.Size(336, 184)
        Me.grpDaily.TabIndex = 0
        Me.grpDaily.TabStop = False
        Me.grpDaily.Text = "Daily Schedule"
        '
        'nudDMTo
        '
        Me.nudDMTo.Enabled = False
        Me.nudDMTo.Location = New System.Drawing.Point(212, 118)
        Me.nudDMTo.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.nudDMTo.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDMTo.Name = "nudDMTo"
        Me.nudDMTo.Size = New System.Drawing.Size(36, 20)
        Me.nudDMTo.TabIndex = 11
        Me.nudDMTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudDMTo.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'nudDMFrm
        '
        Me.nudDMFrm.Enabled = False
        Me.nudDMFrm.Location = New System.Drawing.Point(120, 118)
        Me.nudDMFrm.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.nudDMFrm.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDMFrm.Name = "nudDMFrm"
        Me.nudDMFrm.Size = New System.Drawing.Size(36, 20)
        Me.nudDMFrm.TabIndex = 10
        Me.nudDMFrm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudDMFrm.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkDMth
        '
        Me.chkDMth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkDMth.Location = New System.Drawing.Point(24, 116)
        Me.chkDMth.Name = "chkDMth"
        Me.chkDMth.Size = New System.Drawing.Size(296, 24)
        Me.chkDMth.TabIndex = 9
        Me.chkDMth.Text = "Between month              and month              of the year."
        '
        'nudDDTo
        '
        Me.nudDDTo.Enabled = False
        Me.nudDDTo.Location = New System.Drawing.Point(188, 88)
        Me.nudDDTo.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudDDTo.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDDTo.Name = "nudDDTo"
        Me.nudDDTo.Size = New System.Drawing.Size(36, 20)
        Me.nudDDTo.TabIndex = 8
        Me.nudDDTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudDDTo.Value = New Decimal(New Integer() {31, 0, 0, 0})
        '
        'nudDDFrm
        '
        Me.nudDDFrm.Enabled = False
        Me.nudDDFrm.Location = New System.Drawing.Point(108, 88)
        Me.nudDDFrm.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudDDFrm.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDDFrm.Name = "nudDDFrm"
        Me.nudDDFrm.Size = New System.Drawing.Size(36, 20)
        Me.nudDDFrm.TabIndex = 7
        Me.nudDDFrm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudDDFrm.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkDDay
        '
        Me.chkDDay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkDDay.Location = New System.Drawing.Point(24, 86)
        Me.chkDDay.Name = "chkDDay"
        Me.chkDDay.Size = New System.Drawing.Size(280, 24)
        Me.chkDDay.TabIndex = 6
        Me.chkDDay.Text = "Between day              and day              of the month."
        '
        'dtpDHTo
        '
        Me.dtpDHTo.Enabled = False
        Me.dtpDHTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDHTo.Location = New System.Drawing.Point(184, 56)
        Me.dtpDHTo.Name = "dtpDHTo"
        Me.dtpDHTo.ShowUpDown = True
        Me.dtpDHTo.Size = New System.Drawing.Size(72, 20)
        Me.dtpDHTo.TabIndex = 5
        Me.dtpDHTo.Value = New Date(2005, 9, 23, 0, 0, 0, 0)
        '
        'dtpDHFrm
        '
        Me.dtpDHFrm.Enabled = False
        Me.dtpDHFrm.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDHFrm.Location = New System.Drawing.Point(88, 56)
        Me.dtpDHFrm.Name = "dtpDHFrm"
        Me.dtpDHFrm.ShowUpDown = True
        Me.dtpDHFrm.Size = New System.Drawing.Size(72, 20)
        Me.dtpDHFrm.TabIndex = 4
        Me.dtpDHFrm.Value = New Date(2005, 9, 23, 0, 0, 0, 0)
        '
        'chkDHour
        '
        Me.chkDHour.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkDHour.Location = New System.Drawing.Point(24, 56)
        Me.chkDHour.Name = "chkDHour"
        Me.chkDHour.Size = New System.Drawing.Size(184, 24)
        Me.chkDHour.TabIndex = 3
        Me.chkDHour.Text = "Between                          and"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 152)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 24)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Except on:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDaily
        '
        Me.txtDaily.Location = New System.Drawing.Point(88, 24)
        Me.txtDaily.MaxLength = 4
        Me.txtDaily.Name = "txtDaily"
        Me.txtDaily.Size = New System.Drawing.Size(32, 20)
        Me.txtDaily.TabIndex = 1
        Me.txtDaily.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cboDType
        '
        Me.cboDType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboDType.Items.AddRange(New Object() {"Day(s)", "Hour(s)", "Minute(s)"})
        Me.cboDType.Location = New System.Drawing.Point(128, 24)
        Me.cboDType.Name = "cboDType"
        Me.cboDType.Size = New System.Drawing.Size(64, 21)
        Me.cboDType.TabIndex = 2
        '
        'chkD6
        '
        Me.chkD6.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkD6.Location = New System.Drawing.Point(264, 144)
        Me.chkD6.Name = "chkD6"
        Me.chkD6.Size = New System.Drawing.Size(32, 32)
        Me.chkD6.TabIndex = 18
        Me.chkD6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkD5
        '
        Me.chkD5.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkD5.Location = New System.Drawing.Point(232, 144)
        Me.chkD5.Name = "chkD5"
        Me.chkD5.Size = New System.Drawing.Size(32, 32)
        Me.chkD5.TabIndex = 17
        Me.chkD5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkD4
        '
        Me.chkD4.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkD4.Location = New System.Drawing.Point(200, 144)
        Me.chkD4.Name = "chkD4"
        Me.chkD4.Size = New System.Drawing.Size(32, 32)
        Me.chkD4.TabIndex = 16
        Me.chkD4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkD3
        '
        Me.chkD3.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkD3.Location = New System.Drawing.Point(168, 144)
        Me.chkD3.Name = "chkD3"
        Me.chkD3.Size = New System.Drawing.Size(32, 32)
        Me.chkD3.TabIndex = 15
        Me.chkD3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkD2
        '
        Me.chkD2.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkD2.Location = New System.Drawing.Point(136, 144)
        Me.chkD2.Name = "chkD2"
        Me.chkD2.Size = New System.Drawing.Size(32, 32)
        Me.chkD2.TabIndex = 14
        Me.chkD2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkD1
        '
        Me.chkD1.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkD1.Location = New System.Drawing.Point(104, 144)
        Me.chkD1.Name = "chkD1"
        Me.chkD1.Size = New System.Drawing.Size(32, 32)
        Me.chkD1.TabIndex = 13
        Me.chkD1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkD0
        '
        Me.chkD0.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkD0.Location = New System.Drawing.Point(72, 144)
        Me.chkD0.Name = "chkD0"
        Me.chkD0.Size = New System.Drawing.Size(32, 32)
        Me.chkD0.TabIndex = 12
        Me.chkD0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Run every"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpWkly
        '
        Me.grpWkly.Controls.Add(Me.nudWMTo)
        Me.grpWkly.Controls.Add(Me.nudWMFrm)
        Me.grpWkly.Controls.Add(Me.chkWMth)
        Me.grpWkly.Controls.Add(Me.nudWDTo)
        Me.grpWkly.Controls.Add(Me.nudWDFrm)
        Me.grpWkly.Controls.Add(Me.chkWDay)
        Me.grpWkly.Controls.Add(Me.cboWkly)
        Me.grpWkly.Controls.Add(Me.chkW6)
        Me.grpWkly.Controls.Add(Me.chkW5)
        Me.grpWkly.Controls.Add(Me.chkW4)
        Me.grpWkly.Controls.Add(Me.chkW3)
        Me.grpWkly.Controls.Add(Me.chkW2)
        Me.grpWkly.Controls.Add(Me.chkW1)
        Me.grpWkly.Controls.Add(Me.chkW0)
        Me.grpWkly.Controls.Add(Me.Label19)
        Me.grpWkly.Controls.Add(Me.Label20)
        Me.grpWkly.Controls.Add(Me.Label21)
        Me.grpWkly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpWkly.Location = New System.Drawing.Point(8, 184)
        Me.grpWkly.Name = "grpWkly"
        Me.grpWkly.Size = New System.Drawing.Size(336, 184)
        Me.grpWkly.TabIndex = 2
        Me.grpWkly.TabStop = False
        Me.grpWkly.Text = "Weekly Schedule"
        '
        'nudWMTo
        '
        Me.nudWMTo.Enabled = False
        Me.nudWMTo.Location = New System.Drawing.Point(212, 138)
        Me.nudWMTo.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.nudWMTo.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWMTo.Name = "nudWMTo"
        Me.nudWMTo.Size = New System.Drawing.Size(36, 20)
        Me.nudWMTo.TabIndex = 19
        Me.nudWMTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudWMTo.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'nudWMFrm
        '
        Me.nudWMFrm.Enabled = False
        Me.nudWMFrm.Location = New System.Drawing.Point(120, 138)
        Me.nudWMFrm.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.nudWMFrm.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWMFrm.Name = "nudWMFrm"
        Me.nudWMFrm.Size = New System.Drawing.Size(36, 20)
        Me.nudWMFrm.TabIndex = 18
        Me.nudWMFrm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudWMFrm.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkWMth
        '
        Me.chkWMth.Location = New System.Drawing.Point(24, 136)
        Me.chkWMth.Name = "chkWMth"
        Me.chkWMth.Size = New System.Drawing.Size(296, 24)
        Me.chkWMth.TabIndex = 17
        Me.chkWMth.Text = "Between month              and month              of the year."
        '
        'nudWDTo
        '
        Me.nudWDTo.Enabled = False
        Me.nudWDTo.Location = New System.Drawing.Point(188, 98)
        Me.nudWDTo.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudWDTo.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWDTo.Name = "nudWDTo"
        Me.nudWDTo.Size = New System.Drawing.Size(36, 20)
        Me.nudWDTo.TabIndex = 13
        Me.nudWDTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudWDTo.Value = New Decimal(New Integer() {31, 0, 0, 0})
        '
        'nudWDFrm
        '
        Me.nudWDFrm.Enabled = False
        Me.nudWDFrm.Location = New System.Drawing.Point(108, 98)
        Me.nudWDFrm.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudWDFrm.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWDFrm.Name = "nudWDFrm"
        Me.nudWDFrm.Size = New System.Drawing.Size(36, 20)
        Me.nudWDFrm.TabIndex = 12
        Me.nudWDFrm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudWDFrm.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkWDay
        '
        Me.chkWDay.Location = New System.Drawing.Point(24, 96)
        Me.chkWDay.Name = "chkWDay"
        Me.chkWDay.Size = New System.Drawing.Size(288, 24)
        Me.chkWDay.TabIndex = 11
        Me.chkWDay.Text = "Between day              and day               of the month."
        '
        'cboWkly
        '
        Me.cboWkly.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWkly.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12"})
        Me.cboWkly.Location = New System.Drawing.Point(88, 24)
        Me.cboWkly.Name = "cboWkly"
        Me.cboWkly.Size = New System.Drawing.Size(56, 21)
        Me.cboWkly.TabIndex = 1
        '
        'chkW6
        '
        Me.chkW6.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkW6.Location = New System.Drawing.Point(272, 48)
        Me.chkW6.Name = "chkW6"
        Me.chkW6.Size = New System.Drawing.Size(32, 32)
        Me.chkW6.TabIndex = 10
        Me.chkW6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkW5
        '
        Me.chkW5.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkW5.Location = New System.Drawing.Point(240, 48)
        Me.chkW5.Name = "chkW5"
        Me.chkW5.Size = New System.Drawing.Size(32, 32)
        Me.chkW5.TabIndex = 9
        Me.chkW5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkW4
        '
        Me.chkW4.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkW4.Location = New System.Drawing.Point(208, 48)
        Me.chkW4.Name = "chkW4"
        Me.chkW4.Size = New System.Drawing.Size(32, 32)
        Me.chkW4.TabIndex = 8
        Me.chkW4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkW3
        '
        Me.chkW3.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkW3.Location = New System.Drawing.Point(176, 48)
        Me.chkW3.Name = "chkW3"
        Me.chkW3.Size = New System.Drawing.Size(32, 32)
        Me.chkW3.TabIndex = 7
        Me.chkW3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkW2
        '
        Me.chkW2.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkW2.Location = New System.Drawing.Point(144, 48)
        Me.chkW2.Name = "chkW2"
        Me.chkW2.Size = New System.Drawing.Size(32, 32)
        Me.chkW2.TabIndex = 6
        Me.chkW2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkW1
        '
        Me.chkW1.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkW1.Location = New System.Drawing.Point(112, 48)
        Me.chkW1.Name = "chkW1"
        Me.chkW1.Size = New System.Drawing.Size(32, 32)
        Me.chkW1.TabIndex = 5
        Me.chkW1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkW0
        '
        Me.chkW0.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkW0.Location = New System.Drawing.Point(80, 48)
        Me.chkW0.Name = "chkW0"
        Me.chkW0.Size = New System.Drawing.Size(32, 32)
        Me.chkW0.TabIndex = 4
        Me.chkW0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(40, 56)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(40, 24)
        Me.Label19.TabIndex = 3
        Me.Label19.Text = "On:"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(146, 24)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(48, 24)
        Me.Label20.TabIndex = 2
        Me.Label20.Text = "week(s)."
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(24, 24)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(56, 24)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Run every"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpMthly
        '
        Me.grpMthly.Controls.Add(Me.nudMMTo)
        Me.grpMthly.Controls.Add(Me.nudMMFrm)
        Me.grpMthly.Controls.Add(Me.chkMMth)
        Me.grpMthly.Controls.Add(Me.Label8)
        Me.grpMthly.Controls.Add(Me.cboMthly)
        Me.grpMthly.Controls.Add(Me.cboDOM)
        Me.grpMthly.Controls.Add(Me.cboWOM)
        Me.grpMthly.Controls.Add(Me.rdoWeek)
        Me.grpMthly.Controls.Add(Me.rdoDay)
        Me.grpMthly.Controls.Add(Me.Label30)
        Me.grpMthly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpMthly.Location = New System.Drawing.Point(8, 184)
        Me.grpMthly.Name = "grpMthly"
        Me.grpMthly.Size = New System.Drawing.Size(336, 184)
        Me.grpMthly.TabIndex = 1
        Me.grpMthly.TabStop = False
        Me.grpMthly.Text = "Monthly Schedule"
        '
        'nudMMTo
        '
        Me.nudMMTo.Enabled = False
        Me.nudMMTo.Location = New System.Drawing.Point(204, 106)
        Me.nudMMTo.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.nudMMTo.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMMTo.Name = "nudMMTo"
        Me.nudMMTo.Size = New System.Drawing.Size(36, 20)
        Me.nudMMTo.TabIndex = 9
        Me.nudMMTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudMMTo.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'nudMMFrm
        '
        Me.nudMMFrm.Enabled = False
        Me.nudMMFrm.Location = New System.Drawing.Point(112, 106)
        Me.nudMMFrm.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.nudMMFrm.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMMFrm.Name = "nudMMFrm"
        Me.nudMMFrm.Size = New System.Drawing.Size(36, 20)
        Me.nudMMFrm.TabIndex = 8
        Me.nudMMFrm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudMMFrm.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkMMth
        '
        Me.chkMMth.Location = New System.Drawing.Point(16, 104)
        Me.chkMMth.Name = "chkMMth"
        Me.chkMMth.Size = New System.Drawing.Size(296, 24)
        Me.chkMMth.TabIndex = 7
        Me.chkMMth.Text = "Between month              and month              of the year."
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(248, 64)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 24)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "of the month."
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboMthly
        '
        Me.cboMthly.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMthly.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30", "31"})
        Me.cboMthly.Location = New System.Drawing.Point(96, 24)
        Me.cboMthly.Name = "cboMthly"
        Me.cboMthly.Size = New System.Drawing.Size(56, 21)
        Me.cboMthly.TabIndex = 1
        '
        'cboDOM
        '
        Me.cboDOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDOM.Location = New System.Drawing.Point(168, 64)
        Me.cboDOM.Name = "cboDOM"
        Me.cboDOM.Size = New System.Drawing.Size(82, 21)
        Me.cboDOM.TabIndex = 5
        '
        'cboWOM
        '
        Me.cboWOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWOM.Items.AddRange(New Object() {"First", "Second", "Third", "Fourth", "Last"})
        Me.cboWOM.Location = New System.Drawing.Point(96, 64)
        Me.cboWOM.Name = "cboWOM"
        Me.cboWOM.Size = New System.Drawing.Size(64, 21)
        Me.cboWOM.TabIndex = 4
        '
        'rdoWeek
        '
        Me.rdoWeek.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoWeek.Location = New System.Drawing.Point(16, 64)
        Me.rdoWeek.Name = "rdoWeek"
        Me.rdoWeek.Size = New System.Drawing.Size(80, 24)
        Me.rdoWeek.TabIndex = 3
        Me.rdoWeek.TabStop = True
        Me.rdoWeek.Text = "Run on the"
        Me.rdoWeek.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rdoDay
        '
        Me.rdoDay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoDay.Location = New System.Drawing.Point(16, 24)
        Me.rdoDay.Name = "rdoDay"
        Me.rdoDay.Size = New System.Drawing.Size(80, 24)
        Me.rdoDay.TabIndex = 0
        Me.rdoDay.TabStop = True
        Me.rdoDay.Text = "Run on day"
        Me.rdoDay.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(152, 24)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(72, 24)
        Me.Label30.TabIndex = 2
        Me.Label30.Text = "of the month."
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpNtfy
        '
        Me.grpNtfy.Controls.Add(Me.txtOEml)
        Me.grpNtfy.Controls.Add(Me.nudOver)
        Me.grpNtfy.Controls.Add(Me.chkOver)
        Me.grpNtfy.Controls.Add(Me.chkCPop)
        Me.grpNtfy.Controls.Add(Me.txtCWav)
        Me.grpNtfy.Controls.Add(Me.chkCWav)
        Me.grpNtfy.Controls.Add(Me.btnCWav)
        Me.grpNtfy.Controls.Add(Me.chkFPop)
        Me.grpNtfy.Controls.Add(Me.txtFWav)
        Me.grpNtfy.Controls.Add(Me.chkFWav)
        Me.grpNtfy.Controls.Add(Me.btnFWav)
        Me.grpNtfy.Controls.Add(Me.txtFEml)
        Me.grpNtfy.Controls.Add(Me.txtCEml)
        Me.grpNtfy.Controls.Add(Me.chkCplt)
        Me.grpNtfy.Controls.Add(Me.chkFail)
        Me.grpNtfy.Controls.Add(Me.chkFEml)
        Me.grpNtfy.Controls.Add(Me.chkCEml)
        Me.grpNtfy.Controls.Add(Me.Label35)
        Me.grpNtfy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpNtfy.Location = New System.Drawing.Point(8, 8)
        Me.grpNtfy.Name = "grpNtfy"
        Me.grpNtfy.Size = New System.Drawing.Size(336, 259)
        Me.grpNtfy.TabIndex = 0
        Me.grpNtfy.TabStop = False
        Me.grpNtfy.Text = "Notifications"
        '
        'chkCPop
        '
        Me.chkCPop.Enabled = False
        Me.chkCPop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkCPop.Location = New System.Drawing.Point(32, 58)
        Me.chkCPop.Name = "chkCPop"
        Me.chkCPop.Size = New System.Drawing.Size(176, 24)
        Me.chkCPop.TabIndex = 3
        Me.chkCPop.Text = "Display a Pop-up Notification"
        '
        'txtCWav
        '
        Me.txtCWav.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.txtCWav.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.txtCWav.Enabled = False
        Me.txtCWav.Location = New System.Drawing.Point(120, 82)
        Me.txtCWav.Name = "txtCWav"
        Me.txtCWav.Size = New System.Drawing.Size(128, 20)
        Me.txtCWav.TabIndex = 5
        '
        'chkCWav
        '
        Me.chkCWav.Enabled = False
        Me.chkCWav.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkCWav.Location = New System.Drawing.Point(32, 82)
        Me.chkCWav.Name = "chkCWav"
        Me.chkCWav.Size = New System.Drawing.Size(96, 24)
        Me.chkCWav.TabIndex = 4
        Me.chkCWav.Text = "Play a Sound:"
        '
        'btnCWav
        '
        Me.btnCWav.Enabled = False
        Me.btnCWav.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCWav.Location = New System.Drawing.Point(256, 80)
        Me.btnCWav.Name = "btnCWav"
        Me.btnCWav.Size = New System.Drawing.Size(72, 23)
        Me.btnCWav.TabIndex = 6
        Me.btnCWav.Text = "Browse"
        '
        'chkFPop
        '
        Me.chkFPop.Enabled = False
        Me.chkFPop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkFPop.Location = New System.Drawing.Point(32, 153)
        Me.chkFPop.Name = "chkFPop"
        Me.chkFPop.Size = New System.Drawing.Size(176, 24)
        Me.chkFPop.TabIndex = 10
        Me.chkFPop.Text = "Display a Pop-up Notification"
        '
        'txtFWav
        '
        Me.txtFWav.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.txtFWav.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.txtFWav.Enabled = False
        Me.txtFWav.Location = New System.Drawing.Point(120, 177)
        Me.txtFWav.Name = "txtFWav"
        Me.txtFWav.Size = New System.Drawing.Size(128, 20)
        Me.txtFWav.TabIndex = 12
        '
        'chkFWav
        '
        Me.chkFWav.Enabled = False
        Me.chkFWav.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkFWav.Location = New System.Drawing.Point(32, 177)
        Me.chkFWav.Name = "chkFWav"
        Me.chkFWav.Size = New System.Drawing.Size(96, 24)
        Me.chkFWav.TabIndex = 11
        Me.chkFWav.Text = "Play a Sound:"
        '
        'btnFWav
        '
        Me.btnFWav.Enabled = False
        Me.btnFWav.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFWav.Location = New System.Drawing.Point(256, 175)
        Me.btnFWav.Name = "btnFWav"
        Me.btnFWav.Size = New System.Drawing.Size(72, 23)
        Me.btnFWav.TabIndex = 13
        Me.btnFWav.Text = "Browse"
        '
        'txtFEml
        '
        Me.txtFEml.Enabled = False
        Me.txtFEml.Location = New System.Drawing.Point(104, 129)
        Me.txtFEml.Name = "txtFEml"
        Me.txtFEml.Size = New System.Drawing.Size(224, 20)
        Me.txtFEml.TabIndex = 9
        Me.ttpTask.SetToolTip(Me.txtFEml, "Separate multiple email addresses using a semicolon (;)")
        '
        'txtCEml
        '
        Me.txtCEml.Enabled = False
        Me.txtCEml.Location = New System.Drawing.Point(104, 34)
        Me.txtCEml.Name = "txtCEml"
        Me.txtCEml.Size = New System.Drawing.Size(224, 20)
        Me.txtCEml.TabIndex = 2
        Me.ttpTask.SetToolTip(Me.txtCEml, "Separate multiple email addresses using a semicolon (;)")
        '
        'chkCplt
        '
        Me.chkCplt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkCplt.Location = New System.Drawing.Point(16, 13)
        Me.chkCplt.Name = "chkCplt"
        Me.chkCplt.Size = New System.Drawing.Size(304, 24)
        Me.chkCplt.TabIndex = 0
        Me.chkCplt.Text = "Notify me when this Task completes successfully."
        '
        'chkFail
        '
        Me.chkFail.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkFail.Location = New System.Drawing.Point(16, 108)
        Me.chkFail.Name = "chkFail"
        Me.chkFail.Size = New System.Drawing.Size(304, 24)
        Me.chkFail.TabIndex = 7
        Me.chkFail.Text = "Notify me if this Task encounters errors."
        '
        'chkFEml
        '
        Me.chkFEml.Enabled = False
        Me.chkFEml.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkFEml.Location = New System.Drawing.Point(32, 129)
        Me.chkFEml.Name = "chkFEml"
        Me.chkFEml.Size = New System.Drawing.Size(80, 24)
        Me.chkFEml.TabIndex = 8
        Me.chkFEml.Text = "Via Email:"
        '
        'chkCEml
        '
        Me.chkCEml.Enabled = False
        Me.chkCEml.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkCEml.Location = New System.Drawing.Point(32, 34)
        Me.chkCEml.Name = "chkCEml"
        Me.chkCEml.Size = New System.Drawing.Size(80, 24)
        Me.chkCEml.TabIndex = 1
        Me.chkCEml.Text = "Via Email:"
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tabGen)
        Me.tabMain.Controls.Add(Me.tabOpt)
        Me.tabMain.Controls.Add(Me.tabAdv)
        Me.tabMain.Location = New System.Drawing.Point(8, 8)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(360, 400)
        Me.tabMain.TabIndex = 0
        '
        'tabGen
        '
        Me.tabGen.Controls.Add(Me.grpTsk)
        Me.tabGen.Controls.Add(Me.grpDaily)
        Me.tabGen.Controls.Add(Me.grpWkly)
        Me.tabGen.Controls.Add(Me.grpMthly)
        Me.tabGen.Location = New System.Drawing.Point(4, 22)
        Me.tabGen.Name = "tabGen"
        Me.tabGen.Size = New System.Drawing.Size(352, 374)
        Me.tabGen.TabIndex = 0
        Me.tabGen.Text = "General"
        '
        'tabOpt
        '
        Me.tabOpt.Controls.Add(Me.pnlPM)
        Me.tabOpt.Controls.Add(Me.rctRect)
        Me.tabOpt.Controls.Add(Me.pnlSC)
        Me.tabOpt.Controls.Add(Me.pnlPI)
        Me.tabOpt.Controls.Add(Me.pnlRN)
        Me.tabOpt.Controls.Add(Me.pnlSE)
        Me.tabOpt.Controls.Add(Me.pnlDflt)
        Me.tabOpt.Controls.Add(Me.pnlRO)
        Me.tabOpt.Controls.Add(Me.pnlBD)
        Me.tabOpt.Location = New System.Drawing.Point(4, 22)
        Me.tabOpt.Name = "tabOpt"
        Me.tabOpt.Size = New System.Drawing.Size(352, 374)
        Me.tabOpt.TabIndex = 2
        Me.tabOpt.Text = "Action Options"
        '
        'pnlPM
        '
        Me.pnlPM.Controls.Add(Me.pmEmail)
        Me.pnlPM.Controls.Add(Me.Label34)
        Me.pnlPM.Controls.Add(Me.pmList)
        Me.pnlPM.Controls.Add(Me.pmPick)
        Me.pnlPM.Controls.Add(Me.pmPickLbl)
        Me.pnlPM.Controls.Add(Me.pmRemove)
        Me.pnlPM.Controls.Add(Me.pmAdd)
        Me.pnlPM.Controls.Add(Me.pmType)
        Me.pnlPM.Controls.Add(Me.pmNmPnl)
        Me.pnlPM.Controls.Add(Me.Label32)
        Me.pnlPM.Controls.Add(Me.pmRemote)
        Me.pnlPM.Controls.Add(Me.pmLocal)
        Me.pnlPM.Controls.Add(Me.pmListLbl)
        Me.pnlPM.Location = New System.Drawing.Point(2, 4)
        Me.pnlPM.Name = "pnlPM"
        Me.pnlPM.Size = New System.Drawing.Size(348, 368)
        Me.pnlPM.TabIndex = 35
        '
        'pmEmail
        '
        Me.pmEmail.Location = New System.Drawing.Point(80, 343)
        Me.pmEmail.Name = "pmEmail"
        Me.pmEmail.Size = New System.Drawing.Size(262, 20)
        Me.pmEmail.TabIndex = 15
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(5, 346)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(75, 13)
        Me.Label34.TabIndex = 14
        Me.Label34.Text = "Email alerts to:"
        '
        'pmList
        '
        Me.pmList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colLName, Me.colLDesc, Me.colLSts})
        Me.pmList.FullRowSelect = True
        Me.pmList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.pmList.HideSelection = False
        Me.pmList.Location = New System.Drawing.Point(6, 252)
        Me.pmList.Name = "pmList"
        Me.pmList.ShowGroups = False
        Me.pmList.Size = New System.Drawing.Size(336, 87)
        Me.pmList.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.pmList.TabIndex = 9
        Me.pmList.UseCompatibleStateImageBehavior = False
        Me.pmList.View = System.Windows.Forms.View.Details
        '
        'colLName
        '
        Me.colLName.Text = "Name"
        '
        'colLDesc
        '
        Me.colLDesc.Text = "Description"
        '
        'colLSts
        '
        Me.colLSts.Text = "Last Status"
        Me.colLSts.Width = 0
        '
        'pmPick
        '
        Me.pmPick.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colDesc, Me.colSts})
        Me.pmPick.FullRowSelect = True
        Me.pmPick.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.pmPick.HideSelection = False
        Me.pmPick.Location = New System.Drawing.Point(6, 67)
        Me.pmPick.Name = "pmPick"
        Me.pmPick.ShowGroups = False
        Me.pmPick.Size = New System.Drawing.Size(336, 156)
        Me.pmPick.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.pmPick.TabIndex = 5
        Me.pmPick.UseCompatibleStateImageBehavior = False
        Me.pmPick.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "Name"
        '
        'colDesc
        '
        Me.colDesc.Text = "Description"
        '
        'colSts
        '
        Me.colSts.Text = "Last Status"
        Me.colSts.Width = 0
        '
        'pmPickLbl
        '
        Me.pmPickLbl.AutoSize = True
        Me.pmPickLbl.Location = New System.Drawing.Point(3, 52)
        Me.pmPickLbl.Name = "pmPickLbl"
        Me.pmPickLbl.Size = New System.Drawing.Size(139, 13)
        Me.pmPickLbl.TabIndex = 12
        Me.pmPickLbl.Text = "Current Running Processes:"
        '
        'pmRemove
        '
        Me.pmRemove.Enabled = False
        Me.pmRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.pmRemove.Location = New System.Drawing.Point(276, 226)
        Me.pmRemove.Name = "pmRemove"
        Me.pmRemove.Size = New System.Drawing.Size(66, 23)
        Me.pmRemove.TabIndex = 7
        Me.pmRemove.Text = "Remove"
        Me.pmRemove.UseVisualStyleBackColor = True
        '
        'pmAdd
        '
        Me.pmAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.pmAdd.Location = New System.Drawing.Point(201, 226)
        Me.pmAdd.Name = "pmAdd"
        Me.pmAdd.Size = New System.Drawing.Size(66, 23)
        Me.pmAdd.TabIndex = 6
        Me.pmAdd.Text = "Add"
        Me.pmAdd.UseVisualStyleBackColor = True
        '
        'pmType
        '
        Me.pmType.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.pmType.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.pmType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pmType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.pmType.FormattingEnabled = True
        Me.pmType.Items.AddRange(New Object() {"Process", "Service"})
        Me.pmType.Location = New System.Drawing.Point(53, 3)
        Me.pmType.Name = "pmType"
        Me.pmType.Size = New System.Drawing.Size(60, 21)
        Me.pmType.TabIndex = 0
        '
        'pmNmPnl
        '
        Me.pmNmPnl.Controls.Add(Me.pmApply)
        Me.pmNmPnl.Controls.Add(Me.pmName)
        Me.pmNmPnl.Controls.Add(Me.Label33)
        Me.pmNmPnl.Enabled = False
        Me.pmNmPnl.Location = New System.Drawing.Point(3, 22)
        Me.pmNmPnl.Name = "pmNmPnl"
        Me.pmNmPnl.Size = New System.Drawing.Size(341, 33)
        Me.pmNmPnl.TabIndex = 5
        '
        'pmApply
        '
        Me.pmApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.pmApply.Location = New System.Drawing.Point(272, 5)
        Me.pmApply.Name = "pmApply"
        Me.pmApply.Size = New System.Drawing.Size(66, 23)
        Me.pmApply.TabIndex = 4
        Me.pmApply.Text = "Apply"
        Me.pmApply.UseVisualStyleBackColor = True
        '
        'pmName
        '
        Me.pmName.Location = New System.Drawing.Point(127, 7)
        Me.pmName.Name = "pmName"
        Me.pmName.Size = New System.Drawing.Size(142, 20)
        Me.pmName.TabIndex = 3
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(0, 10)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(126, 13)
        Me.Label33.TabIndex = 3
        Me.Label33.Text = "Remote Computer Name:"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(3, 7)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(132, 13)
        Me.Label32.TabIndex = 2
        Me.Label32.Text = "Monitor a                      on:"
        '
        'pmRemote
        '
        Me.pmRemote.AutoSize = True
        Me.pmRemote.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.pmRemote.Location = New System.Drawing.Point(227, 5)
        Me.pmRemote.Name = "pmRemote"
        Me.pmRemote.Size = New System.Drawing.Size(112, 18)
        Me.pmRemote.TabIndex = 2
        Me.pmRemote.TabStop = True
        Me.pmRemote.Text = "Remote Machine"
        Me.pmRemote.UseVisualStyleBackColor = True
        '
        'pmLocal
        '
        Me.pmLocal.AutoSize = True
        Me.pmLocal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.pmLocal.Location = New System.Drawing.Point(136, 5)
        Me.pmLocal.Name = "pmLocal"
        Me.pmLocal.Size = New System.Drawing.Size(99, 18)
        Me.pmLocal.TabIndex = 1
        Me.pmLocal.TabStop = True
        Me.pmLocal.Text = "This Computer"
        Me.pmLocal.UseVisualStyleBackColor = True
        '
        'pmListLbl
        '
        Me.pmListLbl.AutoSize = True
        Me.pmListLbl.Location = New System.Drawing.Point(3, 236)
        Me.pmListLbl.Name = "pmListLbl"
        Me.pmListLbl.Size = New System.Drawing.Size(109, 13)
        Me.pmListLbl.TabIndex = 13
        Me.pmListLbl.Text = "Processes to Monitor:"
        '
        'rctRect
        '
        Me.rctRect.BackColor = System.Drawing.SystemColors.Control
        Me.rctRect.Location = New System.Drawing.Point(0, 2)
        Me.rctRect.Name = "rctRect"
        Me.rctRect.Size = New System.Drawing.Size(352, 372)
        Me.rctRect.TabIndex = 30
        '
        'pnlSC
        '
        Me.pnlSC.Controls.Add(Me.scPrf)
        Me.pnlSC.Controls.Add(Me.scLPrf)
        Me.pnlSC.Controls.Add(Me.Label17)
        Me.pnlSC.Controls.Add(Me.scFldr)
        Me.pnlSC.Controls.Add(Me.scBrws)
        Me.pnlSC.Controls.Add(Me.scMove)
        Me.pnlSC.Controls.Add(Me.scTDS)
        Me.pnlSC.Controls.Add(Me.scTDF)
        Me.pnlSC.Controls.Add(Me.scDF)
        Me.pnlSC.Controls.Add(Me.scDS)
        Me.pnlSC.Controls.Add(Me.scRB)
        Me.pnlSC.Controls.Add(Me.scDown)
        Me.pnlSC.Controls.Add(Me.scCook)
        Me.pnlSC.Controls.Add(Me.scTemp)
        Me.pnlSC.Controls.Add(Me.scHist)
        Me.pnlSC.Controls.Add(Me.Label13)
        Me.pnlSC.Controls.Add(Me.scIE)
        Me.pnlSC.Controls.Add(Me.scFF)
        Me.pnlSC.Controls.Add(Me.Label12)
        Me.pnlSC.Controls.Add(Me.scURL)
        Me.pnlSC.Location = New System.Drawing.Point(2, 4)
        Me.pnlSC.Name = "pnlSC"
        Me.pnlSC.Size = New System.Drawing.Size(348, 368)
        Me.pnlSC.TabIndex = 31
        '
        'scPrf
        '
        Me.scPrf.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.scPrf.Enabled = False
        Me.scPrf.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.scPrf.Items.AddRange(New Object() {"Recycle Bin", "Folder..."})
        Me.scPrf.Location = New System.Drawing.Point(200, 40)
        Me.scPrf.Name = "scPrf"
        Me.scPrf.Size = New System.Drawing.Size(104, 21)
        Me.scPrf.TabIndex = 2
        '
        'scLPrf
        '
        Me.scLPrf.Enabled = False
        Me.scLPrf.Location = New System.Drawing.Point(156, 40)
        Me.scLPrf.Name = "scLPrf"
        Me.scLPrf.Size = New System.Drawing.Size(40, 24)
        Me.scLPrf.TabIndex = 28
        Me.scLPrf.Text = "Profile:"
        Me.scLPrf.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label17
        '
        Me.Label17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label17.Location = New System.Drawing.Point(6, 204)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(336, 2)
        Me.Label17.TabIndex = 27
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'scFldr
        '
        Me.scFldr.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.scFldr.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystemDirectories
        Me.scFldr.Enabled = False
        Me.scFldr.Location = New System.Drawing.Point(115, 288)
        Me.scFldr.Name = "scFldr"
        Me.scFldr.Size = New System.Drawing.Size(152, 20)
        Me.scFldr.TabIndex = 13
        '
        'scBrws
        '
        Me.scBrws.Enabled = False
        Me.scBrws.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.scBrws.Location = New System.Drawing.Point(272, 286)
        Me.scBrws.Name = "scBrws"
        Me.scBrws.Size = New System.Drawing.Size(72, 23)
        Me.scBrws.TabIndex = 14
        Me.scBrws.Text = "Browse"
        '
        'scMove
        '
        Me.scMove.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.scMove.Enabled = False
        Me.scMove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.scMove.Items.AddRange(New Object() {"Delete Files", "Move files to:"})
        Me.scMove.Location = New System.Drawing.Point(24, 288)
        Me.scMove.Name = "scMove"
        Me.scMove.Size = New System.Drawing.Size(86, 21)
        Me.scMove.TabIndex = 12
        '
        'scTDS
        '
        Me.scTDS.Enabled = False
        Me.scTDS.Location = New System.Drawing.Point(275, 226)
        Me.scTDS.MaxLength = 3
        Me.scTDS.Name = "scTDS"
        Me.scTDS.Size = New System.Drawing.Size(26, 20)
        Me.scTDS.TabIndex = 9
        Me.scTDS.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'scTDF
        '
        Me.scTDF.Enabled = False
        Me.scTDF.Location = New System.Drawing.Point(259, 256)
        Me.scTDF.MaxLength = 3
        Me.scTDF.Name = "scTDF"
        Me.scTDF.Size = New System.Drawing.Size(26, 20)
        Me.scTDF.TabIndex = 11
        Me.scTDF.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'scDF
        '
        Me.scDF.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.scDF.Location = New System.Drawing.Point(8, 256)
        Me.scDF.Name = "scDF"
        Me.scDF.Size = New System.Drawing.Size(312, 24)
        Me.scDF.TabIndex = 10
        Me.scDF.Text = "Cleanup Desktop Files that haven't been used in           days."
        '
        'scDS
        '
        Me.scDS.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.scDS.Location = New System.Drawing.Point(8, 224)
        Me.scDS.Name = "scDS"
        Me.scDS.Size = New System.Drawing.Size(324, 24)
        Me.scDS.TabIndex = 8
        Me.scDS.Text = "Delete Desktop Shortcuts that haven't been used in           days."
        '
        'scRB
        '
        Me.scRB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.scRB.Location = New System.Drawing.Point(8, 320)
        Me.scRB.Name = "scRB"
        Me.scRB.Size = New System.Drawing.Size(112, 24)
        Me.scRB.TabIndex = 15
        Me.scRB.Text = "Empty Recyle Bin"
        '
        'scDown
        '
        Me.scDown.Enabled = False
        Me.scDown.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.scDown.Location = New System.Drawing.Point(104, 168)
        Me.scDown.Name = "scDown"
        Me.scDown.Size = New System.Drawing.Size(212, 24)
        Me.scDown.TabIndex = 7
        Me.scDown.Text = "Clear Downloads History (Firefox Only)"
        '
        'scCook
        '
        Me.scCook.Enabled = False
        Me.scCook.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.scCook.Location = New System.Drawing.Point(104, 96)
        Me.scCook.Name = "scCook"
        Me.scCook.Size = New System.Drawing.Size(96, 24)
        Me.scCook.TabIndex = 4
        Me.scCook.Text = "Clear Cookies"
        '
        'scTemp
        '
        Me.scTemp.Enabled = False
        Me.scTemp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.scTemp.Location = New System.Drawing.Point(104, 120)
        Me.scTemp.Name = "scTemp"
        Me.scTemp.Size = New System.Drawing.Size(184, 24)
        Me.scTemp.TabIndex = 5
        Me.scTemp.Text = "Delete Temporary Internet Files"
        '
        'scHist
        '
        Me.scHist.Enabled = False
        Me.scHist.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.scHist.Location = New System.Drawing.Point(104, 72)
        Me.scHist.Name = "scHist"
        Me.scHist.Size = New System.Drawing.Size(96, 24)
        Me.scHist.TabIndex = 3
        Me.scHist.Text = "Clear History"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(44, 72)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(56, 23)
        Me.Label13.TabIndex = 11
        Me.Label13.Text = "Action(s):"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'scIE
        '
        Me.scIE.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.scIE.Location = New System.Drawing.Point(104, 16)
        Me.scIE.Name = "scIE"
        Me.scIE.Size = New System.Drawing.Size(112, 24)
        Me.scIE.TabIndex = 0
        Me.scIE.Text = "Internet Explorer"
        '
        'scFF
        '
        Me.scFF.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.scFF.Location = New System.Drawing.Point(104, 40)
        Me.scFF.Name = "scFF"
        Me.scFF.Size = New System.Drawing.Size(56, 24)
        Me.scFF.TabIndex = 1
        Me.scFF.Text = "Firefox"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(4, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(96, 24)
        Me.Label12.TabIndex = 10
        Me.Label12.Text = "Browser Cleanup:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'scURL
        '
        Me.scURL.Enabled = False
        Me.scURL.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.scURL.Location = New System.Drawing.Point(104, 144)
        Me.scURL.Name = "scURL"
        Me.scURL.Size = New System.Drawing.Size(212, 24)
        Me.scURL.TabIndex = 6
        Me.scURL.Text = "Clear URL Dropdown History (IE Only)"
        '
        'pnlPI
        '
        Me.pnlPI.Controls.Add(Me.piByte)
        Me.pnlPI.Controls.Add(Me.Label22)
        Me.pnlPI.Controls.Add(Me.Label18)
        Me.pnlPI.Controls.Add(Me.piTO)
        Me.pnlPI.Controls.Add(Me.Label16)
        Me.pnlPI.Controls.Add(Me.piIP)
        Me.pnlPI.Controls.Add(Me.Label14)
        Me.pnlPI.Location = New System.Drawing.Point(2, 4)
        Me.pnlPI.Name = "pnlPI"
        Me.pnlPI.Size = New System.Drawing.Size(348, 368)
        Me.pnlPI.TabIndex = 32
        '
        'piByte
        '
        Me.piByte.Location = New System.Drawing.Point(88, 66)
        Me.piByte.Maximum = New Decimal(New Integer() {1024, 0, 0, 0})
        Me.piByte.Minimum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.piByte.Name = "piByte"
        Me.piByte.Size = New System.Drawing.Size(48, 20)
        Me.piByte.TabIndex = 1
        Me.piByte.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.piByte.Value = New Decimal(New Integer() {32, 0, 0, 0})
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(16, 144)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(312, 32)
        Me.Label22.TabIndex = 8
        Me.Label22.Text = "Use the Advanced tab to send notifications, including the results of the ping, or" & _
            " a notification of a timeout."
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(44, 64)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(40, 23)
        Me.Label18.TabIndex = 6
        Me.Label18.Text = "Bytes:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'piTO
        '
        Me.piTO.Location = New System.Drawing.Point(88, 106)
        Me.piTO.MaxLength = 5
        Me.piTO.Name = "piTO"
        Me.piTO.Size = New System.Drawing.Size(40, 20)
        Me.piTO.TabIndex = 2
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(4, 104)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(80, 24)
        Me.Label16.TabIndex = 4
        Me.Label16.Text = "Timeout (ms):"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'piIP
        '
        Me.piIP.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.piIP.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.AllUrl
        Me.piIP.Location = New System.Drawing.Point(88, 24)
        Me.piIP.Name = "piIP"
        Me.piIP.Size = New System.Drawing.Size(232, 20)
        Me.piIP.TabIndex = 0
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(3, 24)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(80, 23)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "IP/Host Name:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlRN
        '
        Me.pnlRN.Controls.Add(Me.rnPri)
        Me.pnlRN.Controls.Add(Me.rnLPri)
        Me.pnlRN.Controls.Add(Me.Label24)
        Me.pnlRN.Controls.Add(Me.rnEml)
        Me.pnlRN.Controls.Add(Me.rnPop)
        Me.pnlRN.Controls.Add(Me.rnLEml)
        Me.pnlRN.Controls.Add(Me.rnLPop)
        Me.pnlRN.Location = New System.Drawing.Point(2, 4)
        Me.pnlRN.Name = "pnlRN"
        Me.pnlRN.Size = New System.Drawing.Size(348, 368)
        Me.pnlRN.TabIndex = 33
        '
        'rnPri
        '
        Me.rnPri.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.rnPri.Enabled = False
        Me.rnPri.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rnPri.Items.AddRange(New Object() {"Low", "Medium", "High"})
        Me.rnPri.Location = New System.Drawing.Point(88, 338)
        Me.rnPri.Name = "rnPri"
        Me.rnPri.Size = New System.Drawing.Size(80, 21)
        Me.rnPri.TabIndex = 6
        '
        'rnLPri
        '
        Me.rnLPri.Enabled = False
        Me.rnLPri.Location = New System.Drawing.Point(8, 338)
        Me.rnLPri.Name = "rnLPri"
        Me.rnLPri.Size = New System.Drawing.Size(74, 23)
        Me.rnLPri.TabIndex = 7
        Me.rnLPri.Text = "Email Priority:"
        Me.rnLPri.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(22, 12)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(304, 28)
        Me.Label24.TabIndex = 5
        Me.Label24.Text = "Use the Advanced tab to first choose what types of reminders to send (Email, Pop-" & _
            "up, Sound)."
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rnEml
        '
        Me.rnEml.AcceptsReturn = True
        Me.rnEml.AcceptsTab = True
        Me.rnEml.Enabled = False
        Me.rnEml.Location = New System.Drawing.Point(16, 128)
        Me.rnEml.Multiline = True
        Me.rnEml.Name = "rnEml"
        Me.rnEml.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.rnEml.Size = New System.Drawing.Size(320, 202)
        Me.rnEml.TabIndex = 4
        '
        'rnPop
        '
        Me.rnPop.AcceptsReturn = True
        Me.rnPop.Enabled = False
        Me.rnPop.Location = New System.Drawing.Point(16, 64)
        Me.rnPop.MaxLength = 80
        Me.rnPop.Multiline = True
        Me.rnPop.Name = "rnPop"
        Me.rnPop.Size = New System.Drawing.Size(320, 32)
        Me.rnPop.TabIndex = 3
        '
        'rnLEml
        '
        Me.rnLEml.Enabled = False
        Me.rnLEml.Location = New System.Drawing.Point(16, 112)
        Me.rnLEml.Name = "rnLEml"
        Me.rnLEml.Size = New System.Drawing.Size(296, 23)
        Me.rnLEml.TabIndex = 1
        Me.rnLEml.Text = "Enter the message to be displayed in an Email:"
        '
        'rnLPop
        '
        Me.rnLPop.Enabled = False
        Me.rnLPop.Location = New System.Drawing.Point(16, 48)
        Me.rnLPop.Name = "rnLPop"
        Me.rnLPop.Size = New System.Drawing.Size(296, 23)
        Me.rnLPop.TabIndex = 0
        Me.rnLPop.Text = "Enter the message to be displayed in a Pop-up:"
        '
        'pnlSE
        '
        Me.pnlSE.AutoScroll = True
        Me.pnlSE.Controls.Add(Me.sePri)
        Me.pnlSE.Controls.Add(Me.Label29)
        Me.pnlSE.Controls.Add(Me.seCC)
        Me.pnlSE.Controls.Add(Me.Label26)
        Me.pnlSE.Controls.Add(Me.sePrv)
        Me.pnlSE.Controls.Add(Me.seAdd)
        Me.pnlSE.Controls.Add(Me.seDel)
        Me.pnlSE.Controls.Add(Me.seAtch)
        Me.pnlSE.Controls.Add(Me.Label27)
        Me.pnlSE.Controls.Add(Me.seBody)
        Me.pnlSE.Controls.Add(Me.seFmt)
        Me.pnlSE.Controls.Add(Me.seSub)
        Me.pnlSE.Controls.Add(Me.seTo)
        Me.pnlSE.Controls.Add(Me.Label25)
        Me.pnlSE.Controls.Add(Me.Label23)
        Me.pnlSE.Controls.Add(Me.Label15)
        Me.pnlSE.Location = New System.Drawing.Point(2, 4)
        Me.pnlSE.Name = "pnlSE"
        Me.pnlSE.Size = New System.Drawing.Size(348, 368)
        Me.pnlSE.TabIndex = 34
        '
        'sePri
        '
        Me.sePri.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.sePri.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.sePri.ItemHeight = 13
        Me.sePri.Items.AddRange(New Object() {"Low", "Medium", "High"})
        Me.sePri.Location = New System.Drawing.Point(56, 80)
        Me.sePri.Name = "sePri"
        Me.sePri.Size = New System.Drawing.Size(80, 21)
        Me.sePri.TabIndex = 3
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(0, 80)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(48, 24)
        Me.Label29.TabIndex = 13
        Me.Label29.Text = "Priority:"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'seCC
        '
        Me.seCC.Location = New System.Drawing.Point(56, 32)
        Me.seCC.Name = "seCC"
        Me.seCC.Size = New System.Drawing.Size(288, 20)
        Me.seCC.TabIndex = 1
        Me.ttpTask.SetToolTip(Me.seCC, "Seperate multiple recipients using a semicolon.")
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(21, 32)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(27, 24)
        Me.Label26.TabIndex = 10
        Me.Label26.Text = "CC:"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'sePrv
        '
        Me.sePrv.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.sePrv.Location = New System.Drawing.Point(318, 80)
        Me.sePrv.Name = "sePrv"
        Me.sePrv.Size = New System.Drawing.Size(26, 26)
        Me.sePrv.TabIndex = 6
        Me.ttpTask.SetToolTip(Me.sePrv, "Preview in Browser")
        '
        'seAdd
        '
        Me.seAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.seAdd.Location = New System.Drawing.Point(288, 267)
        Me.seAdd.Name = "seAdd"
        Me.seAdd.Size = New System.Drawing.Size(26, 26)
        Me.seAdd.TabIndex = 7
        Me.ttpTask.SetToolTip(Me.seAdd, "Add Attachment")
        '
        'seDel
        '
        Me.seDel.Enabled = False
        Me.seDel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.seDel.Location = New System.Drawing.Point(318, 267)
        Me.seDel.Name = "seDel"
        Me.seDel.Size = New System.Drawing.Size(26, 26)
        Me.seDel.TabIndex = 8
        Me.ttpTask.SetToolTip(Me.seDel, "Delete Item")
        '
        'seAtch
        '
        Me.seAtch.Location = New System.Drawing.Point(6, 296)
        Me.seAtch.Name = "seAtch"
        Me.seAtch.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.seAtch.Size = New System.Drawing.Size(338, 69)
        Me.seAtch.Sorted = True
        Me.seAtch.TabIndex = 9
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(8, 272)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(72, 24)
        Me.Label27.TabIndex = 8
        Me.Label27.Text = "Attachments:"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'seBody
        '
        Me.seBody.AcceptsReturn = True
        Me.seBody.AcceptsTab = True
        Me.seBody.Location = New System.Drawing.Point(6, 110)
        Me.seBody.Multiline = True
        Me.seBody.Name = "seBody"
        Me.seBody.Size = New System.Drawing.Size(338, 152)
        Me.seBody.TabIndex = 5
        '
        'seFmt
        '
        Me.seFmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.seFmt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.seFmt.Items.AddRange(New Object() {"Plain Text", "HTML"})
        Me.seFmt.Location = New System.Drawing.Point(200, 80)
        Me.seFmt.Name = "seFmt"
        Me.seFmt.Size = New System.Drawing.Size(72, 21)
        Me.seFmt.TabIndex = 4
        '
        'seSub
        '
        Me.seSub.Location = New System.Drawing.Point(56, 56)
        Me.seSub.Name = "seSub"
        Me.seSub.Size = New System.Drawing.Size(288, 20)
        Me.seSub.TabIndex = 2
        '
        'seTo
        '
        Me.seTo.Location = New System.Drawing.Point(56, 8)
        Me.seTo.Name = "seTo"
        Me.seTo.Size = New System.Drawing.Size(288, 20)
        Me.seTo.TabIndex = 0
        Me.ttpTask.SetToolTip(Me.seTo, "Seperate multiple recipients using a semicolon.")
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(28, 8)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(21, 24)
        Me.Label25.TabIndex = 2
        Me.Label25.Text = "To:"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(2, 56)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(47, 24)
        Me.Label23.TabIndex = 1
        Me.Label23.Text = "Subject:"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(144, 80)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(48, 24)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Format:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlDflt
        '
        Me.pnlDflt.Controls.Add(Me.Label10)
        Me.pnlDflt.Location = New System.Drawing.Point(2, 4)
        Me.pnlDflt.Name = "pnlDflt"
        Me.pnlDflt.Size = New System.Drawing.Size(348, 368)
        Me.pnlDflt.TabIndex = 29
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(10, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(328, 23)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "There are no additional options available for this Action."
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlRO
        '
        Me.pnlRO.Controls.Add(Me.roTim)
        Me.pnlRO.Controls.Add(Me.roLTim1)
        Me.pnlRO.Controls.Add(Me.roWeb)
        Me.pnlRO.Controls.Add(Me.Label9)
        Me.pnlRO.Controls.Add(Me.roArg)
        Me.pnlRO.Controls.Add(Me.Label4)
        Me.pnlRO.Controls.Add(Me.roMeth)
        Me.pnlRO.Controls.Add(Me.roOpt)
        Me.pnlRO.Controls.Add(Me.roArgL)
        Me.pnlRO.Controls.Add(Me.roBrws)
        Me.pnlRO.Controls.Add(Me.roFile)
        Me.pnlRO.Controls.Add(Me.roLTim2)
        Me.pnlRO.Location = New System.Drawing.Point(2, 4)
        Me.pnlRO.Name = "pnlRO"
        Me.pnlRO.Size = New System.Drawing.Size(348, 368)
        Me.pnlRO.TabIndex = 28
        '
        'roTim
        '
        Me.roTim.Location = New System.Drawing.Point(136, 162)
        Me.roTim.MaxLength = 2
        Me.roTim.Name = "roTim"
        Me.roTim.Size = New System.Drawing.Size(24, 20)
        Me.roTim.TabIndex = 5
        Me.roTim.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'roLTim1
        '
        Me.roLTim1.Location = New System.Drawing.Point(84, 160)
        Me.roLTim1.Name = "roLTim1"
        Me.roLTim1.Size = New System.Drawing.Size(48, 23)
        Me.roLTim1.TabIndex = 29
        Me.roLTim1.Text = "Timeout:"
        Me.roLTim1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'roWeb
        '
        Me.roWeb.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.roWeb.Location = New System.Drawing.Point(72, 136)
        Me.roWeb.Name = "roWeb"
        Me.roWeb.Size = New System.Drawing.Size(152, 24)
        Me.roWeb.TabIndex = 4
        Me.roWeb.Text = "Web-based executable/file"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(35, 64)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(32, 23)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "File:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'roArg
        '
        Me.roArg.Location = New System.Drawing.Point(72, 104)
        Me.roArg.Name = "roArg"
        Me.roArg.Size = New System.Drawing.Size(184, 20)
        Me.roArg.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 23)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "Method:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'roMeth
        '
        Me.roMeth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.roMeth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.roMeth.Items.AddRange(New Object() {"Run Executable", "Open File"})
        Me.roMeth.Location = New System.Drawing.Point(72, 24)
        Me.roMeth.Name = "roMeth"
        Me.roMeth.Size = New System.Drawing.Size(104, 21)
        Me.roMeth.TabIndex = 0
        '
        'roOpt
        '
        Me.roOpt.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.roOpt.Location = New System.Drawing.Point(264, 104)
        Me.roOpt.Name = "roOpt"
        Me.roOpt.Size = New System.Drawing.Size(48, 16)
        Me.roOpt.TabIndex = 25
        Me.roOpt.Text = "*optional"
        '
        'roArgL
        '
        Me.roArgL.Location = New System.Drawing.Point(4, 104)
        Me.roArgL.Name = "roArgL"
        Me.roArgL.Size = New System.Drawing.Size(64, 23)
        Me.roArgL.TabIndex = 24
        Me.roArgL.Text = "Arguments:"
        Me.roArgL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'roBrws
        '
        Me.roBrws.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.roBrws.Location = New System.Drawing.Point(264, 62)
        Me.roBrws.Name = "roBrws"
        Me.roBrws.Size = New System.Drawing.Size(72, 23)
        Me.roBrws.TabIndex = 2
        Me.roBrws.Text = "Browse"
        '
        'roFile
        '
        Me.roFile.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.roFile.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.roFile.Location = New System.Drawing.Point(72, 64)
        Me.roFile.Name = "roFile"
        Me.roFile.Size = New System.Drawing.Size(184, 20)
        Me.roFile.TabIndex = 1
        '
        'roLTim2
        '
        Me.roLTim2.Location = New System.Drawing.Point(160, 160)
        Me.roLTim2.Name = "roLTim2"
        Me.roLTim2.Size = New System.Drawing.Size(50, 23)
        Me.roLTim2.TabIndex = 30
        Me.roLTim2.Text = "seconds."
        Me.roLTim2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlBD
        '
        Me.pnlBD.AutoScroll = True
        Me.pnlBD.Controls.Add(Me.bdFltrs)
        Me.pnlBD.Controls.Add(Me.bdFRmv)
        Me.pnlBD.Controls.Add(Me.bdFAdd)
        Me.pnlBD.Controls.Add(Me.bdTArc)
        Me.pnlBD.Controls.Add(Me.bdZLvl)
        Me.pnlBD.Controls.Add(Me.bdLZLvl)
        Me.pnlBD.Controls.Add(Me.Label11)
        Me.pnlBD.Controls.Add(Me.bdPasv)
        Me.pnlBD.Controls.Add(Me.bdAddr)
        Me.pnlBD.Controls.Add(Me.bdLAddr)
        Me.pnlBD.Controls.Add(Me.bdPass)
        Me.pnlBD.Controls.Add(Me.bdUser)
        Me.pnlBD.Controls.Add(Me.bdLPass)
        Me.pnlBD.Controls.Add(Me.bdLUser)
        Me.pnlBD.Controls.Add(Me.bdAuth)
        Me.pnlBD.Controls.Add(Me.bdType)
        Me.pnlBD.Controls.Add(Me.bdArc)
        Me.pnlBD.Controls.Add(Me.bdStmp)
        Me.pnlBD.Controls.Add(Me.bdZip)
        Me.pnlBD.Controls.Add(Me.bdFltr)
        Me.pnlBD.Controls.Add(Me.bdFldr)
        Me.pnlBD.Controls.Add(Me.bdFile)
        Me.pnlBD.Controls.Add(Me.bdSrc)
        Me.pnlBD.Controls.Add(Me.bdBrws)
        Me.pnlBD.Controls.Add(Me.bdDest)
        Me.pnlBD.Controls.Add(Me.bdLDest)
        Me.pnlBD.Controls.Add(Me.bdClr)
        Me.pnlBD.Controls.Add(Me.bdDel)
        Me.pnlBD.Location = New System.Drawing.Point(2, 4)
        Me.pnlBD.Name = "pnlBD"
        Me.pnlBD.Size = New System.Drawing.Size(348, 368)
        Me.pnlBD.TabIndex = 27
        '
        'bdFltrs
        '
        Me.bdFltrs.Enabled = False
        Me.bdFltrs.HorizontalScrollbar = True
        Me.bdFltrs.Location = New System.Drawing.Point(80, 296)
        Me.bdFltrs.Name = "bdFltrs"
        Me.bdFltrs.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.bdFltrs.Size = New System.Drawing.Size(248, 69)
        Me.bdFltrs.Sorted = True
        Me.bdFltrs.TabIndex = 11
        '
        'bdFRmv
        '
        Me.bdFRmv.Enabled = False
        Me.bdFRmv.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bdFRmv.Location = New System.Drawing.Point(16, 336)
        Me.bdFRmv.Name = "bdFRmv"
        Me.bdFRmv.Size = New System.Drawing.Size(56, 23)
        Me.bdFRmv.TabIndex = 10
        Me.bdFRmv.Text = "Remove"
        Me.ttpTask.SetToolTip(Me.bdFRmv, "Remove Selected Filters")
        '
        'bdFAdd
        '
        Me.bdFAdd.Enabled = False
        Me.bdFAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bdFAdd.Location = New System.Drawing.Point(16, 304)
        Me.bdFAdd.Name = "bdFAdd"
        Me.bdFAdd.Size = New System.Drawing.Size(56, 23)
        Me.bdFAdd.TabIndex = 9
        Me.bdFAdd.Text = "Add"
        Me.ttpTask.SetToolTip(Me.bdFAdd, "Add a New Filter")
        '
        'bdTArc
        '
        Me.bdTArc.Enabled = False
        Me.bdTArc.Location = New System.Drawing.Point(135, 434)
        Me.bdTArc.Maximum = New Decimal(New Integer() {9, 0, 0, 0})
        Me.bdTArc.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.bdTArc.Name = "bdTArc"
        Me.bdTArc.Size = New System.Drawing.Size(32, 20)
        Me.bdTArc.TabIndex = 16
        Me.bdTArc.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.bdTArc.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'bdZLvl
        '
        Me.bdZLvl.Enabled = False
        Me.bdZLvl.Location = New System.Drawing.Point(282, 402)
        Me.bdZLvl.Maximum = New Decimal(New Integer() {9, 0, 0, 0})
        Me.bdZLvl.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.bdZLvl.Name = "bdZLvl"
        Me.bdZLvl.Size = New System.Drawing.Size(32, 20)
        Me.bdZLvl.TabIndex = 14
        Me.bdZLvl.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.bdZLvl.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'bdLZLvl
        '
        Me.bdLZLvl.Enabled = False
        Me.bdLZLvl.Location = New System.Drawing.Point(184, 400)
        Me.bdLZLvl.Name = "bdLZLvl"
        Me.bdLZLvl.Size = New System.Drawing.Size(104, 24)
        Me.bdLZLvl.TabIndex = 37
        Me.bdLZLvl.Text = "Compression Level:"
        Me.bdLZLvl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(6, 6)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(80, 23)
        Me.Label11.TabIndex = 35
        Me.Label11.Text = "Function Type:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'bdPasv
        '
        Me.bdPasv.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bdPasv.Location = New System.Drawing.Point(48, 560)
        Me.bdPasv.Name = "bdPasv"
        Me.bdPasv.Size = New System.Drawing.Size(144, 24)
        Me.bdPasv.TabIndex = 21
        Me.bdPasv.Text = "Use Passive FTP Mode"
        '
        'bdAddr
        '
        Me.bdAddr.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.bdAddr.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.AllUrl
        Me.bdAddr.Location = New System.Drawing.Point(104, 488)
        Me.bdAddr.Name = "bdAddr"
        Me.bdAddr.Size = New System.Drawing.Size(224, 20)
        Me.bdAddr.TabIndex = 18
        '
        'bdLAddr
        '
        Me.bdLAddr.Location = New System.Drawing.Point(20, 488)
        Me.bdLAddr.Name = "bdLAddr"
        Me.bdLAddr.Size = New System.Drawing.Size(80, 24)
        Me.bdLAddr.TabIndex = 30
        Me.bdLAddr.Text = "FTP Address:"
        Me.bdLAddr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'bdPass
        '
        Me.bdPass.Location = New System.Drawing.Point(104, 536)
        Me.bdPass.Name = "bdPass"
        Me.bdPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.bdPass.Size = New System.Drawing.Size(176, 20)
        Me.bdPass.TabIndex = 20
        '
        'bdUser
        '
        Me.bdUser.Location = New System.Drawing.Point(104, 512)
        Me.bdUser.Name = "bdUser"
        Me.bdUser.Size = New System.Drawing.Size(176, 20)
        Me.bdUser.TabIndex = 19
        '
        'bdLPass
        '
        Me.bdLPass.Location = New System.Drawing.Point(28, 536)
        Me.bdLPass.Name = "bdLPass"
        Me.bdLPass.Size = New System.Drawing.Size(72, 23)
        Me.bdLPass.TabIndex = 34
        Me.bdLPass.Text = "Password:"
        Me.bdLPass.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'bdLUser
        '
        Me.bdLUser.Location = New System.Drawing.Point(28, 512)
        Me.bdLUser.Name = "bdLUser"
        Me.bdLUser.Size = New System.Drawing.Size(72, 23)
        Me.bdLUser.TabIndex = 32
        Me.bdLUser.Text = "Username:"
        Me.bdLUser.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'bdAuth
        '
        Me.bdAuth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bdAuth.Location = New System.Drawing.Point(16, 464)
        Me.bdAuth.Name = "bdAuth"
        Me.bdAuth.Size = New System.Drawing.Size(184, 24)
        Me.bdAuth.TabIndex = 17
        Me.bdAuth.Text = "Use Default FTP Authentication"
        '
        'bdType
        '
        Me.bdType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.bdType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bdType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bdType.Items.AddRange(New Object() {"Local Backup", "FTP Backup", "Local Delete", "FTP Delete", "Web Download", "FTP Download"})
        Me.bdType.Location = New System.Drawing.Point(86, 6)
        Me.bdType.Name = "bdType"
        Me.bdType.Size = New System.Drawing.Size(104, 21)
        Me.bdType.TabIndex = 0
        '
        'bdArc
        '
        Me.bdArc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bdArc.Location = New System.Drawing.Point(16, 432)
        Me.bdArc.Name = "bdArc"
        Me.bdArc.Size = New System.Drawing.Size(303, 24)
        Me.bdArc.TabIndex = 15
        Me.bdArc.Text = "Archive the previous             version(s) of backed up files."
        '
        'bdStmp
        '
        Me.bdStmp.Enabled = False
        Me.bdStmp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bdStmp.Location = New System.Drawing.Point(32, 400)
        Me.bdStmp.Name = "bdStmp"
        Me.bdStmp.Size = New System.Drawing.Size(160, 24)
        Me.bdStmp.TabIndex = 13
        Me.bdStmp.Text = "Add Date-Stamp to zip file."
        '
        'bdZip
        '
        Me.bdZip.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bdZip.Location = New System.Drawing.Point(16, 376)
        Me.bdZip.Name = "bdZip"
        Me.bdZip.Size = New System.Drawing.Size(232, 24)
        Me.bdZip.TabIndex = 12
        Me.bdZip.Text = "Compress backup files into a zip file."
        '
        'bdFltr
        '
        Me.bdFltr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bdFltr.Location = New System.Drawing.Point(16, 272)
        Me.bdFltr.Name = "bdFltr"
        Me.bdFltr.Size = New System.Drawing.Size(224, 24)
        Me.bdFltr.TabIndex = 8
        Me.bdFltr.Text = "Apply a filter to the Backup..."
        '
        'bdFldr
        '
        Me.bdFldr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bdFldr.Location = New System.Drawing.Point(269, 4)
        Me.bdFldr.Name = "bdFldr"
        Me.bdFldr.Size = New System.Drawing.Size(26, 26)
        Me.bdFldr.TabIndex = 2
        Me.ttpTask.SetToolTip(Me.bdFldr, "Add Folder")
        '
        'bdFile
        '
        Me.bdFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bdFile.Location = New System.Drawing.Point(237, 4)
        Me.bdFile.Name = "bdFile"
        Me.bdFile.Size = New System.Drawing.Size(26, 26)
        Me.bdFile.TabIndex = 1
        Me.ttpTask.SetToolTip(Me.bdFile, "Add File")
        '
        'bdSrc
        '
        Me.bdSrc.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.hdrSrc, Me.hdrType})
        Me.bdSrc.ContextMenu = Me.ctmSrc
        Me.bdSrc.FullRowSelect = True
        Me.bdSrc.HideSelection = False
        Me.bdSrc.Location = New System.Drawing.Point(4, 32)
        Me.bdSrc.Name = "bdSrc"
        Me.bdSrc.ShowItemToolTips = True
        Me.bdSrc.Size = New System.Drawing.Size(324, 184)
        Me.bdSrc.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.bdSrc.TabIndex = 4
        Me.bdSrc.UseCompatibleStateImageBehavior = False
        Me.bdSrc.View = System.Windows.Forms.View.Details
        '
        'hdrSrc
        '
        Me.hdrSrc.Text = "Source File/Folder"
        Me.hdrSrc.Width = 277
        '
        'hdrType
        '
        Me.hdrType.Text = "Type"
        Me.hdrType.Width = 43
        '
        'ctmSrc
        '
        Me.ctmSrc.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuFldr, Me.mnuDel, Me.MenuItem4, Me.mnuChg})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.Text = "&Add File"
        '
        'mnuFldr
        '
        Me.mnuFldr.Index = 1
        Me.mnuFldr.Text = "Add &Folder"
        '
        'mnuDel
        '
        Me.mnuDel.Index = 2
        Me.mnuDel.Text = "&Delete"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 3
        Me.MenuItem4.Text = "-"
        '
        'mnuChg
        '
        Me.mnuChg.Index = 4
        Me.mnuChg.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCFld, Me.mnuCFull})
        Me.mnuChg.Text = "&Change Type"
        '
        'mnuCFld
        '
        Me.mnuCFld.Index = 0
        Me.mnuCFld.Text = "&Single Folder Only"
        '
        'mnuCFull
        '
        Me.mnuCFull.Index = 1
        Me.mnuCFull.Text = "&Full (incl. Subfolders)"
        '
        'bdBrws
        '
        Me.bdBrws.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bdBrws.Location = New System.Drawing.Point(258, 222)
        Me.bdBrws.Name = "bdBrws"
        Me.bdBrws.Size = New System.Drawing.Size(68, 23)
        Me.bdBrws.TabIndex = 6
        Me.bdBrws.Text = "Browse"
        '
        'bdDest
        '
        Me.bdDest.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.bdDest.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystemDirectories
        Me.bdDest.Location = New System.Drawing.Point(58, 224)
        Me.bdDest.Name = "bdDest"
        Me.bdDest.Size = New System.Drawing.Size(194, 20)
        Me.bdDest.TabIndex = 5
        '
        'bdLDest
        '
        Me.bdLDest.Location = New System.Drawing.Point(8, 224)
        Me.bdLDest.Name = "bdLDest"
        Me.bdLDest.Size = New System.Drawing.Size(56, 23)
        Me.bdLDest.TabIndex = 36
        Me.bdLDest.Text = "Copy To:"
        Me.bdLDest.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'bdClr
        '
        Me.bdClr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bdClr.Location = New System.Drawing.Point(16, 248)
        Me.bdClr.Name = "bdClr"
        Me.bdClr.Size = New System.Drawing.Size(312, 24)
        Me.bdClr.TabIndex = 7
        Me.bdClr.Text = "Empty Destination Folder before copying files."
        '
        'bdDel
        '
        Me.bdDel.Enabled = False
        Me.bdDel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bdDel.Location = New System.Drawing.Point(301, 4)
        Me.bdDel.Name = "bdDel"
        Me.bdDel.Size = New System.Drawing.Size(26, 26)
        Me.bdDel.TabIndex = 3
        Me.ttpTask.SetToolTip(Me.bdDel, "Delete Item")
        '
        'tabAdv
        '
        Me.tabAdv.Controls.Add(Me.grpOth)
        Me.tabAdv.Controls.Add(Me.grpNtfy)
        Me.tabAdv.Location = New System.Drawing.Point(4, 22)
        Me.tabAdv.Name = "tabAdv"
        Me.tabAdv.Size = New System.Drawing.Size(352, 374)
        Me.tabAdv.TabIndex = 1
        Me.tabAdv.Text = "Advanced"
        '
        'grpOth
        '
        Me.grpOth.Controls.Add(Me.cboPri)
        Me.grpOth.Controls.Add(Me.Label28)
        Me.grpOth.Controls.Add(Me.chkHide)
        Me.grpOth.Controls.Add(Me.chkWait)
        Me.grpOth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpOth.Location = New System.Drawing.Point(8, 273)
        Me.grpOth.Name = "grpOth"
        Me.grpOth.Size = New System.Drawing.Size(336, 94)
        Me.grpOth.TabIndex = 1
        Me.grpOth.TabStop = False
        Me.grpOth.Text = "Other"
        '
        'cboPri
        '
        Me.cboPri.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboPri.Items.AddRange(New Object() {"Low", "Normal", "High"})
        Me.cboPri.Location = New System.Drawing.Point(79, 66)
        Me.cboPri.Name = "cboPri"
        Me.cboPri.Size = New System.Drawing.Size(56, 21)
        Me.cboPri.TabIndex = 2
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(13, 66)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(272, 23)
        Me.Label28.TabIndex = 29
        Me.Label28.Text = "Task Priority                      (determines CPU usage)"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkHide
        '
        Me.chkHide.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkHide.Location = New System.Drawing.Point(16, 42)
        Me.chkHide.Name = "chkHide"
        Me.chkHide.Size = New System.Drawing.Size(280, 24)
        Me.chkHide.TabIndex = 1
        Me.chkHide.Text = "Run Task hidden in the background (if applicable)."
        '
        'chkWait
        '
        Me.chkWait.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkWait.Location = New System.Drawing.Point(16, 18)
        Me.chkWait.Name = "chkWait"
        Me.chkWait.Size = New System.Drawing.Size(312, 24)
        Me.chkWait.TabIndex = 0
        Me.chkWait.Text = "Wait for Task to complete before running the next Task."
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Source File/Folder"
        Me.ColumnHeader1.Width = 281
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Type"
        Me.ColumnHeader2.Width = 43
        '
        'imgTsk
        '
        Me.imgTsk.ImageStream = CType(resources.GetObject("imgTsk.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgTsk.TransparentColor = System.Drawing.Color.Transparent
        Me.imgTsk.Images.SetKeyName(0, "")
        Me.imgTsk.Images.SetKeyName(1, "")
        Me.imgTsk.Images.SetKeyName(2, "")
        Me.imgTsk.Images.SetKeyName(3, "")
        Me.imgTsk.Images.SetKeyName(4, "")
        Me.imgTsk.Images.SetKeyName(5, "")
        Me.imgTsk.Images.SetKeyName(6, "")
        Me.imgTsk.Images.SetKeyName(7, "")
        Me.imgTsk.Images.SetKeyName(8, "")
        Me.imgTsk.Images.SetKeyName(9, "")
        Me.imgTsk.Images.SetKeyName(10, "")
        Me.imgTsk.Images.SetKeyName(11, "")
        Me.imgTsk.Images.SetKeyName(12, "notes.ico")
        '
        'chkOver
        '
        Me.chkOver.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkOver.Location = New System.Drawing.Point(16, 202)
        Me.chkOver.Name = "chkOver"
        Me.chkOver.Size = New System.Drawing.Size(304, 24)
        Me.chkOver.TabIndex = 14
        Me.chkOver.Text = "Email me if this Task runs for more than                    minutes."
        '
        'nudOver
        '
        Me.nudOver.Enabled = False
        Me.nudOver.Location = New System.Drawing.Point(223, 203)
        Me.nudOver.Maximum = New Decimal(New Integer() {1440, 0, 0, 0})
        Me.nudOver.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudOver.Name = "nudOver"
        Me.nudOver.Size = New System.Drawing.Size(50, 20)
        Me.nudOver.TabIndex = 15
        Me.nudOver.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudOver.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'txtOEml
        '
        Me.txtOEml.Enabled = False
        Me.txtOEml.Location = New System.Drawing.Point(65, 229)
        Me.txtOEml.Name = "txtOEml"
        Me.txtOEml.Size = New System.Drawing.Size(263, 20)
        Me.txtOEml.TabIndex = 16
        Me.ttpTask.SetToolTip(Me.txtOEml, "Separate multiple email addresses using a semicolon (;)")
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(27, 227)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(39, 23)
        Me.Label35.TabIndex = 17
        Me.Label35.Text = "Email:"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmTask
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(378, 447)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTask"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add New Scheduled Task"
        Me.grpTsk.ResumeLayout(False)
        Me.grpTsk.PerformLayout()
        Me.pnlNotes.ResumeLayout(False)
        Me.pnlNotes.PerformLayout()
        Me.grpDaily.ResumeLayout(False)
        Me.grpDaily.PerformLayout()
        CType(Me.nudDMTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDMFrm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDDTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDDFrm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpWkly.ResumeLayout(False)
        CType(Me.nudWMTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudWMFrm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudWDTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudWDFrm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMthly.ResumeLayout(False)
        CType(Me.nudMMTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMMFrm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpNtfy.ResumeLayout(False)
        Me.grpNtfy.PerformLayout()
        Me.tabMain.ResumeLayout(False)
        Me.tabGen.ResumeLayout(False)
        Me.tabOpt.ResumeLayout(False)
        Me.pnlPM.ResumeLayout(False)
        Me.pnlPM.PerformLayout()
        Me.pmNmPnl.ResumeLayout(False)
        Me.pmNmPnl.PerformLayout()
        Me.pnlSC.ResumeLayout(False)
        Me.pnlSC.PerformLayout()
        Me.pnlPI.ResumeLayout(False)
        Me.pnlPI.PerformLayout()
        CType(Me.piByte, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRN.ResumeLayout(False)
        Me.pnlRN.PerformLayout()
        Me.pnlSE.ResumeLayout(False)
        Me.pnlSE.PerformLayout()
        Me.pnlDflt.ResumeLayout(False)
        Me.pnlRO.ResumeLayout(False)
        Me.pnlRO.PerformLayout()
        Me.pnlBD.ResumeLayout(False)
        Me.pnlBD.PerformLayout()
        CType(Me.bdTArc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bdZLvl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAdv.ResumeLayout(False)
        Me.grpOth.ResumeLayout(False)
        CType(Me.nudOver, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
