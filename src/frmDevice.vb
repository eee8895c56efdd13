' Declares the controls and member state of a Windows Forms dialog. Most fields reference labels,
' check boxes, radio buttons, numeric spinners, text boxes, panels, tab pages and a grid, which
' InitializeComponent creates and lays out. The Dispose override releases the designer's component
' container before handing cleanup to the base Form. Both constructors build the controls first.
' Only the overload taking an integer keeps it in m_ID. The private fields below the controls hold
' a data table and view, a small array of tables, and several flags that start out False.
Imports System.Data.OleDb

Partial Public Class frmDevice
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only when Dispose is called explicitly rather than from the finalizer,
        ' so other managed objects are released only on that path.
        If disposing Then
            ' components stays Nothing when the designer created no non-visual components, so it
            ' is checked before being disposed.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths so the base Form can free its window handle and child controls;
        ' skipping it would leak them.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control field is declared WithEvents, so any handler written with a Handles clause
    ''' follows whatever instance is assigned to the field, and assigning a new instance moves the
    ''' handlers to it.
    ''' </summary>
    Friend WithEvents tabInstrument As System.Windows.Forms.TabControl
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tpgSensorSetting As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    ''' <summary>
    ''' These check boxes expose on/off settings through their Checked property, which is a plain
    ''' Boolean unless ThreeState is turned on.
    ''' </summary>
    Friend WithEvents chkCalLimitDisp As System.Windows.Forms.CheckBox
    Friend WithEvents chkIDDisp As System.Windows.Forms.CheckBox
    Friend WithEvents chkLunchBreak As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlarmSilence As System.Windows.Forms.CheckBox
    Friend WithEvents chkBeep As System.Windows.Forms.CheckBox
    Friend WithEvents chkLogOverwirte As System.Windows.Forms.CheckBox
    Friend WithEvents txtRomNo As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    ''' <summary>
    ''' A NumericUpDown holds its Value as a Decimal, kept within its Minimum and Maximum, so code
    ''' that reads it as an Integer has to convert it.
    ''' </summary>
    Friend WithEvents nudSamInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudCalInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents pnlCalLimit As System.Windows.Forms.Panel
    Friend WithEvents pnlHCPattern As System.Windows.Forms.Panel
    Friend WithEvents grpOptionGX2003 As System.Windows.Forms.GroupBox
    Friend WithEvents tpgParameterSetting As System.Windows.Forms.TabPage
    Friend WithEvents btnViewLogs As System.Windows.Forms.Button
    Friend WithEvents txtHeaderUserID As System.Windows.Forms.TextBox
    Friend WithEvents txtHeaderDateTime As System.Windows.Forms.TextBox
    Friend WithEvents nudBackLightTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtStationID As System.Windows.Forms.TextBox
    Friend WithEvents txtSerialNo As System.Windows.Forms.TextBox
    Friend WithEvents txtHeaderModel As System.Windows.Forms.TextBox
    Friend WithEvents txtHeaderSerialNo As System.Windows.Forms.TextBox
    Friend WithEvents txtHeaderStationID As System.Windows.Forms.TextBox
    Friend WithEvents txtHeaderLoadDate As System.Windows.Forms.TextBox
    Friend WithEvents txtUserID As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtHeaderSNO As System.Windows.Forms.TextBox
    Friend WithEvents rdoHCPatternAuto As System.Windows.Forms.RadioButton
    Friend WithEvents rdoHCPatternVOL As System.Windows.Forms.RadioButton
    Friend WithEvents rdoHCPatternLEL As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCalLimitTypeDisable As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCalLimitTypeEnable As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCalLimitTypeNone As System.Windows.Forms.RadioButton
    Friend WithEvents btnLoadUserDefaults As System.Windows.Forms.Button
    Friend WithEvents btnLoadFactoryDefaults As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents nudLCDContrast As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudFlowVolume As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, and only while Enabled is True, so its
    ''' handler can touch the controls directly.
    ''' </summary>
    Friend WithEvents tmrSave As System.Windows.Forms.Timer
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtOperator As System.Windows.Forms.TextBox
    Friend WithEvents txtMemo As System.Windows.Forms.TextBox
    Friend WithEvents pnlParameterSetting2 As System.Windows.Forms.Panel
    Friend WithEvents pnlParameterSetting1 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkAlarmLatching As System.Windows.Forms.CheckBox
    Friend WithEvents pnlMente As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlCheck As System.Windows.Forms.Panel
    Friend WithEvents pnlROM As System.Windows.Forms.Panel
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtCradleRomNo As System.Windows.Forms.TextBox
    Friend WithEvents txtSUM As System.Windows.Forms.TextBox
    Friend WithEvents txtCradleSUM As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents pnlOxyAlarm As System.Windows.Forms.Panel
    Friend WithEvents rdoL_LL As System.Windows.Forms.RadioButton
    Friend WithEvents rdoL_H As System.Windows.Forms.RadioButton
    Friend WithEvents pnlGrid As System.Windows.Forms.Panel
    Friend WithEvents cboSensor As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' From here the fields whose names end in 2009 pair with the earlier fields of the same base
    ''' name, such as pnlOxyAlarm, pnlCheck, pnlCalLimit and pnlMente.
    ''' </summary>
    Friend WithEvents pnlOxyAlarm2009 As System.Windows.Forms.Panel
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents rdoL_LL2009 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoL_H2009 As System.Windows.Forms.RadioButton
    Friend WithEvents pnlCheck2009 As System.Windows.Forms.Panel
    Friend WithEvents pnlCalLimit2009 As System.Windows.Forms.Panel
    Friend WithEvents rdoCalLimitTypeDisable2009 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCalLimitTypeEnable2009 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCalLimitTypeNone2009 As System.Windows.Forms.RadioButton
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents pnlMente2009 As System.Windows.Forms.Panel
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents nudBackLightTime2009 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAlarmLatching2009 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCalLimitDisp2009 As System.Windows.Forms.CheckBox
    Friend WithEvents chkLogOverwirte2009 As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoZero As System.Windows.Forms.CheckBox
    Friend WithEvents chkDemanZero As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnablePasswd As System.Windows.Forms.CheckBox
    Friend WithEvents txtUserPasswd As System.Windows.Forms.TextBox
    Friend WithEvents pnlDestination As System.Windows.Forms.Panel
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents rdoForeign As System.Windows.Forms.RadioButton
    Friend WithEvents tabOptionGX2009 As System.Windows.Forms.TabControl
    Friend WithEvents tabOptionGX2009p1 As System.Windows.Forms.TabPage
    Friend WithEvents tabOptionGX2009p2 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' This is the older Windows Forms DataGrid, not DataGridView; it shows rows through its
    ''' DataSource and reports the current row through CurrentRowIndex.
    ''' </summary>
    Friend WithEvents dgdSensorSetting As System.Windows.Forms.DataGrid
    Friend WithEvents pnlOptionGX2009p2 As System.Windows.Forms.Panel
    Friend WithEvents pnlOptionGX2009p1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents rdoBumpLimitTypeDisable2009 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoBumpLimitTypeEnable2009 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoBumpLimitTypeNone2009 As System.Windows.Forms.RadioButton
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents chkBumpRemainder As System.Windows.Forms.CheckBox
    Friend WithEvents nudBumpInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents nudCalAfterBump As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents chkCalAfterBump As System.Windows.Forms.CheckBox
    Friend WithEvents nudBumpThreshold As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents nudBumpTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents chkBumpFunction As System.Windows.Forms.CheckBox
    Friend WithEvents rdoDomestic As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' InitializeComponent has to run before anything touches a control field, because every one of
    ''' those fields is Nothing until it runs.
    ''' </summary>
    Public Sub New(ByVal id As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The id is stored after the controls exist, so nothing in InitializeComponent can see it.
        m_ID = id

    End Sub

    ''' <summary>
    ''' Calling this overload leaves m_ID at 0, the default for an Integer, so code that relies on a
    ''' real id needs the other constructor.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    '=================================================================
    ' メンバー変数
    '=================================================================
    Private m_ID As Integer
    ''' <summary>
    ''' Field initializers run when the object is built, before the constructor body, so this table
    ''' exists before InitializeComponent. Declaring it WithEvents lets handlers bind to its events,
    ''' such as ColumnChanged or RowChanged, through Handles clauses.
    ''' </summary>
    Private WithEvents m_DtbSensorSetting As New DataTable
    ''' <summary>
    ''' The view is created empty and is not connected to m_DtbSensorSetting here; its Table
    ''' property stays unset until some code assigns it.
    ''' </summary>
    Private m_DvwSensorSetting As New DataView
    ''' <summary>
    ''' In Visual Basic the bound 4 is the upper index, so the array has five slots, 0 to 4. Each
    ''' slot is Nothing until a table is stored in it.
    ''' </summary>
    Private m_DtbSensorNo(4) As DataTable
    ''' <summary>
    ''' Both modification flags start as False, so the form begins in the unmodified state.
    ''' </summary>
    Private m_IsModify As Boolean = False
    Private m_IsModifyComment As Boolean = False
    ''' <summary>
    ''' Stays Nothing until it is assigned, so comparing it against a text box's Text must allow for
    ''' Nothing.
    ''' </summary>
    Private m_OrgMemo As String
    ''' <summary>
    ''' Starts as False and is changed only by code that assigns it.
    ''' </summary>
    Private m_DoNotExec As Boolean = False
    ''' <summary>
    ''' Holds no waiting form until one is created and assigned, so any call on it must first check
    ''' for Nothing.
    ''' </summary>
    Private m_fmWaiting As frmWaiting
    ''' <summary>
    ''' Starts at 0, the first row index, until it is assigned.
    ''' </summary>
    Private m_dgdRow As Integer
    ''' <summary>
    ''' Starts as False, so code that branches on it takes the False path until it is set.
    ''' </summary>
    Private m_IsBumpVer As Boolean = False
End Class
