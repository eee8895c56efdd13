' Holds the main form's construction, disposal and field declarations. The constructor builds the
' controls through InitializeComponent, and Dispose tears them down. Every control is a WithEvents
' field, so handler methods marked Handles elsewhere in the partial class attach to it
' automatically. The remaining fields keep per-form state shared across that code: two polling and
' command Thread references, two distinct lock strings, an auto-process time and print-paging
' values.
Imports System.Threading
Imports System.ComponentModel
Imports System.Security.Principal
Imports CalibrationStation.General

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Controls exist only after InitializeComponent runs, so every WithEvents field is Nothing
    ''' until then, and any setup that touches a control must come after that call.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    'Form 은 Dispose 를 재정의하여 구성요소 목록을 정리합니다.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Owned components are released only when disposing is True. On the finalizer path (False)
        ' other managed objects may already be finalized. The Nothing check covers a form with no
        ' designer components.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' This call sits outside the If, so the base form releases its own handle and resources on
        ' both the disposing and finalizer paths.
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because the field is declared WithEvents, assigning it a new control detaches any
    ''' Handles-bound handlers from the old control and attaches them to the new one.
    ''' </summary>
    Friend WithEvents lvwDevice As System.Windows.Forms.ListView
    Friend WithEvents ilsDeviceLarge As System.Windows.Forms.ImageList
    Friend WithEvents ilsDeviceSmall As System.Windows.Forms.ImageList
    Friend WithEvents chdSerialNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdModel As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdDateTime As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' A System.Windows.Forms.Timer raises Tick on the UI thread, so its handler can touch controls
    ''' directly without marshalling.
    ''' </summary>
    Friend WithEvents tmrStatusTime As System.Windows.Forms.Timer
    Friend WithEvents lstLog As System.Windows.Forms.ListBox
    Friend WithEvents btnCalibration As System.Windows.Forms.Button
    Friend WithEvents btnBump As System.Windows.Forms.Button
    Friend WithEvents chkAuto As System.Windows.Forms.CheckBox
    Friend WithEvents chdHCPattern As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCalInterval As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdSamInterval As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdIDDisp As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCalLimitDisp As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCalLimitType As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdLunchBreak As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdAlarmSilence As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBeep As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdLogOverwrite As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBackLightTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdLoadDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblDateTime As System.Windows.Forms.Label
    Friend WithEvents chdStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents lblSolenoid1 As System.Windows.Forms.Label
    Friend WithEvents lblSolenoid2 As System.Windows.Forms.Label
    Friend WithEvents lblSolenoid3 As System.Windows.Forms.Label
    Friend WithEvents lblSolenoid4 As System.Windows.Forms.Label
    Friend WithEvents lblSolenoid5 As System.Windows.Forms.Label
    Friend WithEvents lblSolenoid6 As System.Windows.Forms.Label
    Friend WithEvents btnCylinders As System.Windows.Forms.Button
    Friend WithEvents btnViewLogs As System.Windows.Forms.Button
    Friend WithEvents btnSolenoids As System.Windows.Forms.Button
    Friend WithEvents btnConfig As System.Windows.Forms.Button
    Friend WithEvents chdStationID As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdUserID As System.Windows.Forms.ColumnHeader
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents rdoLargeIcon As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDetails As System.Windows.Forms.RadioButton
    Friend WithEvents chdNextCalDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlStatus As System.Windows.Forms.Panel
    Friend WithEvents pnlComSignal As System.Windows.Forms.Panel
    Friend WithEvents pnlSolenoidSignal As System.Windows.Forms.Panel
    Friend WithEvents pnlCommand As System.Windows.Forms.Panel
    Friend WithEvents pnlListType As System.Windows.Forms.Panel
    Friend WithEvents chkConnectedDevice As System.Windows.Forms.CheckBox
    Friend WithEvents mniOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMain As System.Windows.Forms.ContextMenu
    Friend WithEvents chdCradleChannel As System.Windows.Forms.ColumnHeader
    Friend WithEvents ttpMain As System.Windows.Forms.ToolTip
    Friend WithEvents mniEdit As System.Windows.Forms.MenuItem
    Friend WithEvents chdNextTestDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClipBoard As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents pnlBase As System.Windows.Forms.Panel
    Friend WithEvents mnuLogList As System.Windows.Forms.ContextMenu
    Friend WithEvents mniAutoScroll As System.Windows.Forms.MenuItem
    Friend WithEvents chdContrast As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdItem As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pnlCancel As System.Windows.Forms.Panel
    Friend WithEvents chdAlarmLatching As System.Windows.Forms.ColumnHeader
    Friend WithEvents mniDownload As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mniReset As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mniPowerOff As System.Windows.Forms.MenuItem
    Friend WithEvents mniClearLogs As System.Windows.Forms.MenuItem
    Friend WithEvents chdOxyAlarm As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' Six solenoid signals and one port signal share the custom CalibrationStation.Signal type
    ''' rather than a standard control.
    ''' </summary>
    Friend WithEvents sigSolenoid1 As CalibrationStation.Signal
    Friend WithEvents sigPort As CalibrationStation.Signal
    Friend WithEvents sigSolenoid2 As CalibrationStation.Signal
    Friend WithEvents sigSolenoid3 As CalibrationStation.Signal
    Friend WithEvents sigSolenoid4 As CalibrationStation.Signal
    Friend WithEvents sigSolenoid5 As CalibrationStation.Signal
    Friend WithEvents sigSolenoid6 As CalibrationStation.Signal
    Friend WithEvents chdDestination As System.Windows.Forms.ColumnHeader
    Friend WithEvents cndAutoZero As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdDemandZero As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdUserPasswd As System.Windows.Forms.ColumnHeader
    Friend WithEvents mniDischarge As System.Windows.Forms.MenuItem
#End Region

#Region " member Variables "
    ''' <summary>
    ''' Starts at 0 and stays 0 until some other code assigns it.
    ''' </summary>
    Private m_Day As Integer = 0
    Private m_EnableAutoProcess As Boolean = True
    ''' <summary>
    ''' #12/31/9999# is midnight on the last day a Date can hold, so a test such as Now &gt;=
    ''' m_AutoProcessTime stays False until a real time is assigned.
    ''' </summary>
    Private m_AutoProcessTime As Date = #12/31/9999#
    ''' <summary>
    ''' The two lock fields hold different string literals, so they are distinct objects. Code that
    ''' synchronizes on one does not block code that synchronizes on the other.
    ''' </summary>
    Private m_LockBGProcess As String = "LockBGProcess"
    Private m_LockRefresh As String = "LockRefresh"
    ''' <summary>
    ''' Thread references start as Nothing and m_Polling starts as False, so code must check for
    ''' Nothing before joining or aborting a thread.
    ''' </summary>
    Private m_PollingThread As Thread
    Private m_PollingThreadCommand As String
    Private m_Polling As Boolean
    Private m_CommandThread As Thread

    ''' <summary>
    ''' In a class body, Dim declares a Private field, so these are as private as the members above.
    ''' The reader and page counters start as Nothing and 0.
    ''' </summary>
    Dim m_SRforPrint As System.IO.StreamReader
    Dim m_CountPage As Integer
    Dim m_TotalPage As Integer
    Dim m_HeaderTitle As String = ""
    Dim m_HeaderDateTime As String = ""
    Dim m_LogColName As String = ""
    ''' <summary>
    ''' The array is Nothing until assigned, so code that reads its Length before filling it would
    ''' throw.
    ''' </summary>
    Dim m_PrintAttr As PrintAttr()
    Dim m_Comp As General.Comparer
    Dim m_Status As EnumStatus
    ''' <summary>
    ''' This is the only reference field here created with New, so it is an empty ArrayList rather
    ''' than Nothing from construction. Its entries are untyped Objects.
    ''' </summary>
    Dim m_selectedDeviceIDAry As New ArrayList
#End Region

End Class
