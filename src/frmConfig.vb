' Declares the configuration form's constructors, its disposal, its control fields and its private
' state. Both constructors run the base Form constructor and then InitializeComponent to build the
' controls. Only the Boolean overload then stores its argument in m_IsAltevio. Dispose releases
' the designer's component container before passing disposal on to the Form base class. The
' private fields after the control list get their starting values when the object is created,
' before either constructor body runs.
Imports CStationUtil.BasicFunction
Imports CalibrationStation.Utilities
Imports CalibrationStation.CalibrationTable
Imports CalibrationStation.GeneralSysInfo
Imports CalibrationStation.Execute

Partial Public Class frmConfig
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Field initializers, including m_IsAltevio = False, run after MyBase.New and before this
    ''' body, so the flag is set here after InitializeComponent and keeps the caller's value.
    ''' </summary>
    Public Sub New(ByVal isAltevio As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Anything InitializeComponent does runs before this assignment and sees m_IsAltevio as
        ' False.
        Me.m_IsAltevio = isAltevio

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The Windows Forms designer needs a parameterless constructor. Forms built this way always
    ''' have m_IsAltevio False.
    ''' </summary>
    Public Sub New()
        ' Runs the same steps as the Boolean overload except the flag assignment, so any change to
        ' the initialization order has to be made in both constructors.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only when Dispose is called explicitly. On the finalizer path it is
        ' False, and other managed objects may already be finalized, so the container is left
        ' alone.
        If disposing Then
            ' components stays Nothing unless the designer's InitializeComponent created a
            ' container, so this check avoids a NullReferenceException on forms that have no
            ' container.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths, so the base Form always releases its window handle and its child
        ' controls, even when the container was skipped.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses attach to these controls. Assigning a new
    ''' instance to one of these fields moves those handlers to the new control. Friend leaves the
    ''' controls reachable from other code in the same assembly.
    ''' </summary>
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents tabOption As System.Windows.Forms.TabControl
    ''' <summary>
    ''' The grids use the older System.Windows.Forms.DataGrid rather than DataGridView, so any
    ''' binding code must use the DataGrid API.
    ''' </summary>
    Friend WithEvents dgdDefaultAlarmSetting As System.Windows.Forms.DataGrid
    Friend WithEvents tpgPassword As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtNewPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtReNewPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pnlInitialAlarmRefference As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pgdParameter As System.Windows.Forms.PropertyGrid
    Friend WithEvents pnlDefaultAlarmSetting As System.Windows.Forms.Panel
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents dgdAlarmRefference As System.Windows.Forms.DataGrid
    Friend WithEvents pnlPassword As System.Windows.Forms.Panel
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents chkRemove As System.Windows.Forms.CheckBox
    Friend WithEvents lvwDevice As System.Windows.Forms.ListView
    Friend WithEvents chdSerialNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdModel As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdStationID As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdUserID As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdLoadDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents rboMDB As System.Windows.Forms.RadioButton
    Friend WithEvents rboCSV As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' The menus are built on the older ContextMenu and MenuItem classes rather than
    ''' ContextMenuStrip, so code that adds or changes items must use that API.
    ''' </summary>
    Friend WithEvents mnuParameter As System.Windows.Forms.ContextMenu
    Friend WithEvents mniReset As System.Windows.Forms.MenuItem
    Friend WithEvents mniSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mniDescription As System.Windows.Forms.MenuItem
    Friend WithEvents chdMemo As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents tpgParameter As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtLocation As System.Windows.Forms.TextBox
    Friend WithEvents btnRef As System.Windows.Forms.Button
    Friend WithEvents cmbCom As System.Windows.Forms.ComboBox
    Friend WithEvents nudAutoBumpInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAutoBump As System.Windows.Forms.CheckBox
    Friend WithEvents chkManualBump As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoCal As System.Windows.Forms.CheckBox
    Friend WithEvents chkManualCal As System.Windows.Forms.CheckBox
    Friend WithEvents nudDownLoadInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkClaerLog As System.Windows.Forms.CheckBox
    Friend WithEvents chkDownLoad As System.Windows.Forms.CheckBox
    Friend WithEvents nudAutoOffTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkChangePara As System.Windows.Forms.CheckBox
    Friend WithEvents nudExpireNotice As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkSetCylinder As System.Windows.Forms.CheckBox
    Friend WithEvents chk10 As System.Windows.Forms.CheckBox
    Friend WithEvents chk9 As System.Windows.Forms.CheckBox
    Friend WithEvents chk8 As System.Windows.Forms.CheckBox
    Friend WithEvents chk7 As System.Windows.Forms.CheckBox
    Friend WithEvents chk6 As System.Windows.Forms.CheckBox
    Friend WithEvents chk4 As System.Windows.Forms.CheckBox
    Friend WithEvents chk3 As System.Windows.Forms.CheckBox
    Friend WithEvents chk2 As System.Windows.Forms.CheckBox
    Friend WithEvents chk1 As System.Windows.Forms.CheckBox
    Friend WithEvents tpgProperty As System.Windows.Forms.TabPage
    Friend WithEvents chk5 As System.Windows.Forms.CheckBox
    Friend WithEvents nudAutoCalInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents tpgDatabase As System.Windows.Forms.TabPage
    Friend WithEvents tpgSensor As System.Windows.Forms.TabPage
    Friend WithEvents pnlTheshold As System.Windows.Forms.Panel
    Friend WithEvents Label36 As System.Windows.Forms.Label
    ''' <summary>
    ''' A System.Windows.Forms.Timer raises Tick on the UI thread, so its handler can touch these
    ''' controls directly but blocks the form while it runs.
    ''' </summary>
    Friend WithEvents tmrWait As System.Windows.Forms.Timer
    Friend WithEvents nudAlarm As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
#End Region

    ''' <summary>
    ''' Only the Boolean constructor changes this flag. Any code that reads it before that
    ''' assignment, or on a form built with New(), sees False.
    ''' </summary>
    Private m_IsAltevio As Boolean = False
    ''' <summary>
    ''' Both views are created with the form, so they are never Nothing. Each has no underlying
    ''' table until one is assigned, and it exposes no rows until then.
    ''' </summary>
    Private m_DvwDefaultAlarmSetting As DataView = New DataView
    Private m_DvwAlarmRefference As DataView = New DataView
    ''' <summary>
    ''' Starts False for every new form and changes only when code assigns it.
    ''' </summary>
    Private m_IsModify As Boolean = False
    Private m_DoNotExec As Boolean = False
    ''' <summary>
    ''' Starts True, the opposite of m_DoNotExec, so code that checks the two flags sees different
    ''' values at first.
    ''' </summary>
    Private m_DoNotExec2 As Boolean = True
    ''' <summary>
    ''' Stays Nothing until a waiting form is assigned, so any access must come after that
    ''' assignment.
    ''' </summary>
    Private m_fmWaiting As frmWaiting
    ''' <summary>
    ''' Has no initializer, so it holds Nothing, not an empty string, until it is assigned.
    ''' </summary>
    Private m_fileName As String
    ''' <summary>
    ''' Has no initializer, so it defaults to False like the other Boolean fields.
    ''' </summary>
    Private m_import As Boolean
End Class
