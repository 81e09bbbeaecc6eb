' Declares the fields of frmTask, a Windows Forms form, as one part of a partial class, so every
' part of the class shares them. Most fields are controls for a schedule choice, time and date
' pickers, day, week and month group boxes, a set of notification options, and a context menu with
' its items. Each control field is Friend WithEvents, so any part of the class can handle its
' events with a Handles clause, and code elsewhere in the assembly can reach the control. The
' private and public fields at the end hold per-form state.
Imports System.Security.Cryptography
Imports System.ServiceProcess

Partial Public Class frmTask
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' This field is Private and not WithEvents, unlike the control fields below, so only this
    ''' class can use it and it raises no handled events.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cboSch As System.Windows.Forms.ComboBox
    Friend WithEvents dtpTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents grpDaily As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents grpWkly As System.Windows.Forms.GroupBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents grpMthly As System.Windows.Forms.GroupBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    ''' <summary>
    ''' rdoDay and rdoWeek are RadioButtons, so if they share one container, Windows Forms lets only
    ''' one of them be checked at a time.
    ''' </summary>
    Friend WithEvents rdoDay As System.Windows.Forms.RadioButton
    Friend WithEvents rdoWeek As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents cboDOM As System.Windows.Forms.ComboBox
    Friend WithEvents cboWOM As System.Windows.Forms.ComboBox
    Friend WithEvents cboMthly As System.Windows.Forms.ComboBox
    Friend WithEvents cboWkly As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents grpNtfy As System.Windows.Forms.GroupBox
    Friend WithEvents chkFail As System.Windows.Forms.CheckBox
    Friend WithEvents chkCplt As System.Windows.Forms.CheckBox
    Friend WithEvents cboAct As System.Windows.Forms.ComboBox
    Friend WithEvents cboDType As System.Windows.Forms.ComboBox
    Friend WithEvents txtDaily As System.Windows.Forms.TextBox
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tabAdv As System.Windows.Forms.TabPage
    Friend WithEvents tabGen As System.Windows.Forms.TabPage
    Friend WithEvents grpTsk As System.Windows.Forms.GroupBox
    Friend WithEvents grpOth As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' ctmSrc is a ContextMenu, so its entries are declared as MenuItem fields rather than
    ''' ToolStripMenuItem fields.
    ''' </summary>
    Friend WithEvents ctmSrc As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFldr As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDel As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChg As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCFld As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCFull As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The notification fields come in mirrored sets with C and F prefixes: an Eml text box and
    ''' checkbox, a Pop checkbox, and a Wav text box, checkbox and button for each prefix.
    ''' </summary>
    Friend WithEvents txtCEml As System.Windows.Forms.TextBox
    Friend WithEvents txtFEml As System.Windows.Forms.TextBox
    Friend WithEvents chkHide As System.Windows.Forms.CheckBox
    Friend WithEvents chkWait As System.Windows.Forms.CheckBox
    Friend WithEvents chkCPop As System.Windows.Forms.CheckBox
    Friend WithEvents txtCWav As System.Windows.Forms.TextBox
    Friend WithEvents chkCWav As System.Windows.Forms.CheckBox
    Friend WithEvents btnCWav As System.Windows.Forms.Button
    Friend WithEvents chkFPop As System.Windows.Forms.CheckBox
    Friend WithEvents txtFWav As System.Windows.Forms.TextBox
    Friend WithEvents chkFWav As System.Windows.Forms.CheckBox
    Friend WithEvents btnFWav As System.Windows.Forms.Button
    Friend WithEvents chkFEml As System.Windows.Forms.CheckBox
    Friend WithEvents chkCEml As System.Windows.Forms.CheckBox
    Friend WithEvents imgTsk As System.Windows.Forms.ImageList
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents chkSU As System.Windows.Forms.CheckBox
    Friend WithEvents chkSD As System.Windows.Forms.CheckBox
    Friend WithEvents dtpOnce As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtSS As System.Windows.Forms.TextBox
    Friend WithEvents lblSS As System.Windows.Forms.Label
    ''' <summary>
    ''' The chkD fields are numbered from 0 to 6, seven checkboxes in all, while the chkW fields use
    ''' the numbers 0 and 2 to 6.
    ''' </summary>
    Friend WithEvents chkD6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkD5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkD4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkD3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkD2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkD1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkD0 As System.Windows.Forms.CheckBox
    Friend WithEvents chkW6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkW5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkW4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkW3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkW2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkW0 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' These three fields use NumericUpDwn from TRUtils.Forms instead of the standard NumericUpDown
    ''' control.
    ''' </summary>
    Friend WithEvents nudDMTo As TRUtils.Forms.NumericUpDwn
    Friend WithEvents nudDMFrm As TRUtils.Forms.NumericUpDwn
    Friend WithEvents nudDDTo As TRUtils.Forms.NumericUpDwn
#End Region
    ''' <summary>
    ''' Both strings hold Nothing rather than an empty string until assigned, so any check on them
    ''' must allow for Nothing.
    ''' </summary>
    Private sCurTsk As String
    Private sClone As String
    ''' <summary>
    ''' myBrws and sLastPath are Public fields, so any code holding a frmTask reference can read or
    ''' assign them directly, with no property logic in between.
    ''' </summary>
    Public myBrws As frmBrws
    Public sLastPath As String
    ''' <summary>
    ''' bRest is False until assigned, as every VB Boolean field starts, and like sCurTsk and sClone
    ''' it is visible only inside frmTask.
    ''' </summary>
    Private bRest As Boolean

End Class
