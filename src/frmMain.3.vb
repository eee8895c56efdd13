Option Strict Off
Option Explicit On 
Imports System.Text
Imports System.Threading
Imports Microsoft.Win32

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
		Me.btnCylinders = New System.Windows.Forms.Button
		Me.btnConfig = New System.Windows.Forms.Button
		Me.btnExit = New System.Windows.Forms.Button
		Me.btnViewLogs = New System.Windows.Forms.Button
		Me.lvwDevice = New System.Windows.Forms.ListView
		Me.chdItem = New System.Windows.Forms.ColumnHeader
		Me.chdSerialNo = New System.Windows.Forms.ColumnHeader
		Me.chdCradleChannel = New System.Windows.Forms.ColumnHeader
		Me.chdStatus = New System.Windows.Forms.ColumnHeader
		Me.chdModel = New System.Windows.Forms.ColumnHeader
		Me.chdStationID = New System.Windows.Forms.ColumnHeader
		Me.chdUserID = New System.Windows.Forms.ColumnHeader
		Me.chdDateTime = New System.Windows.Forms.ColumnHeader
		Me.chdNextTestDate = New System.Windows.Forms.ColumnHeader
		Me.chdNextCalDate = New System.Windows.Forms.ColumnHeader
		Me.chdOxyAlarm = New System.Windows.Forms.ColumnHeader
		Me.chdHCPattern = New System.Windows.Forms.ColumnHeader
		Me.chdAlarmLatching = New System.Windows.Forms.ColumnHeader
		Me.chdCalInterval = New System.Windows.Forms.ColumnHeader
		Me.chdSamInterval = New System.Windows.Forms.ColumnHeader
		Me.chdIDDisp = New System.Windows.Forms.ColumnHeader
		Me.chdCalLimitDisp = New System.Windows.Forms.ColumnHeader
		Me.chdCalLimitType = New System.Windows.Forms.ColumnHeader
		Me.chdLunchBreak = New System.Windows.Forms.ColumnHeader
		Me.chdAlarmSilence = New System.Windows.Forms.ColumnHeader
		Me.chdBeep = New System.Windows.Forms.ColumnHeader
		Me.chdLogOverwrite = New System.Windows.Forms.ColumnHeader
		Me.chdContrast = New System.Windows.Forms.ColumnHeader
		Me.chdBackLightTime = New System.Windows.Forms.ColumnHeader
		Me.chdDestination = New System.Windows.Forms.ColumnHeader
		Me.cndAutoZero = New System.Windows.Forms.ColumnHeader
		Me.chdDemandZero = New System.Windows.Forms.ColumnHeader
		Me.chdUserPasswd = New System.Windows.Forms.ColumnHeader
		Me.chdLoadDate = New System.Windows.Forms.ColumnHeader
		Me.mnuMain = New System.Windows.Forms.ContextMenu
		Me.mniOpen = New System.Windows.Forms.MenuItem
		Me.mniEdit = New System.Windows.Forms.MenuItem
		Me.MenuItem1 = New System.Windows.Forms.MenuItem
		Me.mniDownload = New System.Windows.Forms.MenuItem
		Me.mniClearLogs = New System.Windows.Forms.MenuItem
		Me.MenuItem2 = New System.Windows.Forms.MenuItem
		Me.mniReset = New System.Windows.Forms.MenuItem
		Me.mniPowerOff = New System.Windows.Forms.MenuItem
		Me.mniDischarge = New System.Windows.Forms.MenuItem
		Me.ilsDeviceLarge = New System.Windows.Forms.ImageList(Me.components)
		Me.ilsDeviceSmall = New System.Windows.Forms.ImageList(Me.components)
		Me.btnSolenoids = New System.Windows.Forms.Button
		Me.picLogo = New System.Windows.Forms.PictureBox
		Me.tmrStatusTime = New System.Windows.Forms.Timer(Me.components)
		Me.pnlCommand = New System.Windows.Forms.Panel
		Me.chkAuto = New System.Windows.Forms.CheckBox
		Me.btnBump = New System.Windows.Forms.Button
		Me.btnCalibration = New System.Windows.Forms.Button
		Me.pnlCancel = New System.Windows.Forms.Panel
		Me.btnCancel = New System.Windows.Forms.Button
		Me.lstLog = New System.Windows.Forms.ListBox
		Me.mnuLogList = New System.Windows.Forms.ContextMenu
		Me.mniAutoScroll = New System.Windows.Forms.MenuItem
		Me.pnlStatus = New System.Windows.Forms.Panel
		Me.lblStatus = New System.Windows.Forms.Label
		Me.pnlComSignal = New System.Windows.Forms.Panel
		Me.sigPort = New CalibrationStation.Signal
		Me.lblPort = New System.Windows.Forms.Label
		Me.lblDateTime = New System.Windows.Forms.Label
		Me.pnlSolenoidSignal = New System.Windows.Forms.Panel
		Me.sigSolenoid6 = New CalibrationStation.Signal
		Me.sigSolenoid5 = New CalibrationStation.Signal
		Me.sigSolenoid4 = New CalibrationStation.Signal
		Me.sigSolenoid3 = New CalibrationStation.Signal
		Me.sigSolenoid2 = New CalibrationStation.Signal
		Me.sigSolenoid1 = New CalibrationStation.Signal
		Me.lblSolenoid1 = New System.Windows.Forms.Label
		Me.lblSolenoid2 = New System.Windows.Forms.Label
		Me.lblSolenoid3 = New System.Windows.Forms.Label
		Me.lblSolenoid4 = New System.Windows.Forms.Label
		Me.lblSolenoid5 = New System.Windows.Forms.Label
		Me.lblSolenoid6 = New System.Windows.Forms.Label
		Me.pnlListType = New System.Windows.Forms.Panel
		Me.rdoLargeIcon = New System.Windows.Forms.RadioButton
		Me.rdoDetails = New System.Windows.Forms.RadioButton
		Me.chkConnectedDevice = New System.Windows.Forms.CheckBox
		Me.btnSave = New System.Windows.Forms.Button
		Me.btnClipBoard = New System.Windows.Forms.Button
		Me.btnPrint = New System.Windows.Forms.Button
		Me.pnlBase = New System.Windows.Forms.Panel
		Me.ttpMain = New System.Windows.Forms.ToolTip(Me.components)
		CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnlCommand.SuspendLayout()
		Me.pnlCancel.SuspendLayout()
		Me.pnlStatus.SuspendLayout()
		Me.pnlComSignal.SuspendLayout()
		Me.pnlSolenoidSignal.SuspendLayout()
		Me.pnlListType.SuspendLayout()
		Me.pnlBase.SuspendLayout()
		Me.SuspendLayout()
		'
		'btnCylinders
		'
		Me.btnCylinders.AccessibleDescription = Nothing
		Me.btnCylinders.AccessibleName = Nothing
		resources.ApplyResources(Me.btnCylinders, "btnCylinders")
		Me.btnCylinders.BackgroundImage = Nothing
		Me.btnCylinders.Font = Nothing
		Me.btnCylinders.Name = "btnCylinders"
		Me.ttpMain.SetToolTip(Me.btnCylinders, resources.GetString("btnCylinders.ToolTip"))
		'
		'btnConfig
		'
		Me.btnConfig.AccessibleDescription = Nothing
		Me.btnConfig.AccessibleName = Nothing
		resources.ApplyResources(Me.btnConfig, "btnConfig")
		Me.btnConfig.BackgroundImage = Nothing
		Me.btnConfig.Font = Nothing
		Me.btnConfig.Name = "btnConfig"
		Me.ttpMain.SetToolTip(Me.btnConfig, resources.GetString("btnConfig.ToolTip"))
		'
		'btnExit
		'
		Me.btnExit.AccessibleDescription = Nothing
		Me.btnExit.AccessibleName = Nothing
		resources.ApplyResources(Me.btnExit, "btnExit")
		Me.btnExit.BackgroundImage = Nothing
		Me.btnExit.Font = Nothing
		Me.btnExit.Name = "btnExit"
		Me.ttpMain.SetToolTip(Me.btnExit, resources.GetString("btnExit.ToolTip"))
		'
		'btnViewLogs
		'
		Me.btnViewLogs.AccessibleDescription = Nothing
		Me.btnViewLogs.AccessibleName = Nothing
		resources.ApplyResources(Me.btnViewLogs, "btnViewLogs")
		Me.btnViewLogs.BackgroundImage = Nothing
		Me.btnViewLogs.Font = Nothing
		Me.btnViewLogs.Name = "btnViewLogs"
		Me.ttpMain.SetToolTip(Me.btnViewLogs, resources.GetString("btnViewLogs.ToolTip"))
		'
		'lvwDevice
		'
		Me.lvwDevice.AccessibleDescription = Nothing
		Me.lvwDevice.AccessibleName = Nothing
		resources.ApplyResources(Me.lvwDevice, "lvwDevice")
		Me.lvwDevice.BackgroundImage = Nothing
		Me.lvwDevice.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdItem, Me.chdSerialNo, Me.chdCradleChannel, Me.chdStatus, Me.chdModel, Me.chdStationID, Me.chdUserID, Me.chdDateTime, Me.chdNextTestDate, Me.chdNextCalDate, Me.chdOxyAlarm, Me.chdHCPattern, Me.chdAlarmLatching, Me.chdCalInterval, Me.chdSamInterval, Me.chdIDDisp, Me.chdCalLimitDisp, Me.chdCalLimitType, Me.chdLunchBreak, Me.chdAlarmSilence, Me.chdBeep, Me.chdLogOverwrite, Me.chdContrast, Me.chdBackLightTime, Me.chdDestination, Me.cndAutoZero, Me.chdDemandZero, Me.chdUserPasswd, Me.chdLoadDate})
		Me.lvwDevice.ContextMenu = Me.mnuMain
		Me.lvwDevice.Font = Nothing
		Me.lvwDevice.FullRowSelect = True
		Me.lvwDevice.GridLines = True
		Me.lvwDevice.HideSelection = False
		Me.lvwDevice.LargeImageList = Me.ilsDeviceLarge
		Me.lvwDevice.Name = "lvwDevice"
		Me.lvwDevice.SmallImageList = Me.ilsDeviceSmall
		Me.ttpMain.SetToolTip(Me.lvwDevice, resources.GetString("lvwDevice.ToolTip"))
		Me.lvwDevice.UseCompatibleStateImageBehavior = False
		'
		'chdItem
		'
		resources.ApplyResources(Me.chdItem, "chdItem")
		'
		'chdSerialNo
		'
		resources.ApplyResources(Me.chdSerialNo, "chdSerialNo")
		'
		'chdCradleChannel
		'
		resources.ApplyResources(Me.chdCradleChannel, "chdCradleChannel")
		'
		'chdStatus
		'
		resources.ApplyResources(Me.chdStatus, "chdStatus")
		'
		'chdModel
		'
		resources.ApplyResources(Me.chdModel, "chdModel")
		'
		'chdStationID
		'
		resources.ApplyResources(Me.chdStationID, "chdStationID")
		'
		'chdUserID
		'
		resources.ApplyResources(Me.chdUserID, "chdUserID")
		'
		'chdDateTime
		'
		resources.ApplyResources(Me.chdDateTime, "chdDateTime")
		'
		'chdNextTestDate
		'
		resources.ApplyResources(Me.chdNextTestDate, "chdNextTestDate")
		'
		'chdNextCalDate
		'
		resources.ApplyResources(Me.chdNextCalDate, "chdNextCalDate")
		'
		'chdOxyAlarm
		'
		resources.ApplyResources(Me.chdOxyAlarm, "chdOxyAlarm")
		'
		'chdHCPattern
		'
		resources.ApplyResources(Me.chdHCPattern, "chdHCPattern")
		'
		'chdAlarmLatching
		'
		resources.ApplyResources(Me.chdAlarmLatching, "chdAlarmLatching")
		'
		'chdCalInterval
		'
		resources.ApplyResources(Me.chdCalInterval, "chdCalInterval")
		'
		'chdSamInterval
		'
		resources.ApplyResources(Me.chdSamInterval, "chdSamInterval")
		'
		'chdIDDisp
		'
		resources.ApplyResources(Me.chdIDDisp, "chdIDDisp")
		'
		'chdCalLimitDisp
		'
		resources.ApplyResources(Me.chdCalLimitDisp, "chdCalLimitDisp")
		'
		'chdCalLimitType
		'
		resources.ApplyResources(Me.chdCalLimitType, "chdCalLimitType")
		'
		'chdLunchBreak
		'
		resources.ApplyResources(Me.chdLunchBreak, "chdLunchBreak")
		'
		'chdAlarmSilence
		'
		resources.ApplyResources(Me.chdAlarmSilence, "chdAlarmSilence")
		'
		'chdBeep
		'
		resources.ApplyResources(Me.chdBeep, "chdBeep")
		'
		'chdLogOverwrite
		'
		resources.ApplyResources(Me.chdLogOverwrite, "chdLogOverwrite")
		'
		'chdContrast
		'
		resources.ApplyResources(Me.chdContrast, "chdContrast")
		'
		'chdBackLightTime
		'
		resources.ApplyResources(Me.chdBackLightTime, "chdBackLightTime")
		'
		'chdDestination
		'
		resources.ApplyResources(Me.chdDestination, "chdDestination")
		'
		'cndAutoZero
		'
		resources.ApplyResources(Me.cndAutoZero, "cndAutoZero")
		'
		'chdDemandZero
		'
		resources.ApplyResources(Me.chdDemandZero, "chdDemandZero")
		'
		'chdUserPasswd
		'
		resources.ApplyResources(Me.chdUserPasswd, "chdUserPasswd")
		'
		'chdLoadDate
		'
		resources.ApplyResources(Me.chdLoadDate, "chdLoadDate")
		'
		'mnuMain
		'
		Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniOpen, Me.mniEdit, Me.MenuItem1, Me.mniDownload, Me.mniClearLogs, Me.MenuItem2, Me.mniReset, Me.mniPowerOff, Me.mniDischarge})
		resources.ApplyResources(Me.mnuMain, "mnuMain")
		'
		'mniOpen
		'
		resources.ApplyResources(Me.mniOpen, "mniOpen")
		Me.mniOpen.Index = 0
		'
		'mniEdit
		'
		resources.ApplyResources(Me.mniEdit, "mniEdit")
		Me.mniEdit.Index = 1
		'
		'MenuItem1
		'
		resources.ApplyResources(Me.MenuItem1, "MenuItem1")
		Me.MenuItem1.Index = 2
		'
		'mniDownload
		'
		resources.ApplyResources(Me.mniDownload, "mniDownload")
		Me.mniDownload.Index = 3
		'
		'mniClearLogs
		'
		resources.ApplyResources(Me.mniClearLogs, "mniClearLogs")
		Me.mniClearLogs.Index = 4
		'
		'MenuItem2
		'
		resources.ApplyResources(Me.MenuItem2, "MenuItem2")
		Me.MenuItem2.Index = 5
		'
		'mniReset
		'
		resources.ApplyResources(Me.mniReset, "mniReset")
		Me.mniReset.Index = 6
		'
		'mniPowerOff
		'
		resources.ApplyResources(Me.mniPowerOff, "mniPowerOff")
		Me.mniPowerOff.Index = 7
		'
		'mniDischarge
		'
		resources.ApplyResources(Me.mniDischarge, "mniDischarge")
		Me.mniDischarge.Index = 8
		'
		'ilsDeviceLarge
		'
		Me.ilsDeviceLarge.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
		resources.ApplyResources(Me.ilsDeviceLarge, "ilsDeviceLarge")
		Me.ilsDeviceLarge.TransparentColor = System.Drawing.Color.Transparent
		'
		'ilsDeviceSmall
		'
		Me.ilsDeviceSmall.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
		resources.ApplyResources(Me.ilsDeviceSmall, "ilsDeviceSmall")
		Me.ilsDeviceSmall.TransparentColor = System.Drawing.Color.Transparent
		'
		'btnSolenoids
		'
		Me.btnSolenoids.AccessibleDescription = Nothing
		Me.btnSolenoids.AccessibleName = Nothing
		resources.ApplyResources(Me.btnSolenoids, "btnSolenoids")
		Me.btnSolenoids.BackgroundImage = Nothing
		Me.btnSolenoids.Font = Nothing
		Me.btnSolenoids.Name = "btnSolenoids"
		Me.ttpMain.SetToolTip(Me.btnSolenoids, resources.GetString("btnSolenoids.ToolTip"))
		'
		'picLogo
		'
		Me.picLogo.AccessibleDescription = Nothing
		Me.picLogo.AccessibleName = Nothing
		resources.ApplyResources(Me.picLogo, "picLogo")
		Me.picLogo.BackgroundImage = Nothing
		Me.picLogo.Font = Nothing
		Me.picLogo.ImageLocation = Nothing
		Me.picLogo.Name = "picLogo"
		Me.picLogo.TabStop = False
		Me.ttpMain.SetToolTip(Me.picLogo, resources.GetString("picLogo.ToolTip"))
		'
		'tmrStatusTime
		'
		Me.tmrStatusTime.Interval = 1000
		'
		'pnlCommand
		'
		Me.pnlCommand.AccessibleDescription = Nothing
		Me.pnlCommand.AccessibleName = Nothing
		resources.ApplyResources(Me.pnlCommand, "pnlCommand")
		Me.pnlCommand.BackColor = System.Drawing.SystemColors.Control
		Me.pnlCommand.BackgroundImage = Nothing
		Me.pnlCommand.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.pnlCommand.Controls.Add(Me.chkAuto)
		Me.pnlCommand.Controls.Add(Me.btnBump)
		Me.pnlCommand.Controls.Add(Me.btnCalibration)
		Me.pnlCommand.Font = Nothing
		Me.pnlCommand.Name = "pnlCommand"
		Me.ttpMain.SetToolTip(Me.pnlCommand, resources.GetString("pnlCommand.ToolTip"))
		'
		'chkAuto
		'
		Me.chkAuto.AccessibleDescription = Nothing
		Me.chkAuto.AccessibleName = Nothing
		resources.ApplyResources(Me.chkAuto, "chkAuto")
		Me.chkAuto.BackgroundImage = Nothing
		Me.chkAuto.Font = Nothing
		Me.chkAuto.Name = "chkAuto"
		Me.ttpMain.SetToolTip(Me.chkAuto, resources.GetString("chkAuto.ToolTip"))
		'
		'btnBump
		'
		Me.btnBump.AccessibleDescription = Nothing
		Me.btnBump.AccessibleName = Nothing
		resources.ApplyResources(Me.btnBump, "btnBump")
		Me.btnBump.BackgroundImage = Nothing
		Me.btnBump.Font = Nothing
		Me.btnBump.Name = "btnBump"
		Me.ttpMain.SetToolTip(Me.btnBump, resources.GetString("btnBump.ToolTip"))
		'
		'btnCalibration
		'
		Me.btnCalibration.AccessibleDescription = Nothing
		Me.btnCalibration.AccessibleName = Nothing
		resources.ApplyResources(Me.btnCalibration, "btnCalibration")
		Me.btnCalibration.BackgroundImage = Nothing
		Me.btnCalibration.Font = Nothing
		Me.btnCalibration.Name = "btnCalibration"
		Me.ttpMain.SetToolTip(Me.btnCalibration, resources.GetString("btnCalibration.ToolTip"))
		'
		'pnlCancel
		'
		Me.pnlCancel.AccessibleDescription = Nothing
		Me.pnlCancel.AccessibleName = Nothing
		resources.ApplyResources(Me.pnlCancel, "pnlCancel")
		Me.pnlCancel.BackgroundImage = Nothing
		Me.pnlCancel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.pnlCancel.Controls.Add(Me.btnCancel)
		Me.pnlCancel.Font = Nothing
		Me.pnlCancel.Name = "pnlCancel"
		Me.ttpMain.SetToolTip(Me.pnlCancel, resources.GetString("pnlCancel.ToolTip"))
		'
		'btnCancel
		'
		Me.btnCancel.AccessibleDescription = Nothing
		Me.btnCancel.AccessibleName = Nothing
		resources.ApplyResources(Me.btnCancel, "btnCancel")
		Me.btnCancel.BackgroundImage = Nothing
		Me.btnCancel.Font = Nothing
		Me.btnCancel.Name = "btnCancel"
		Me.ttpMain.SetToolTip(Me.btnCancel, resources.GetString("btnCancel.ToolTip"))
		'
		'lstLog
		'
		Me.lstLog.AccessibleDescription = Nothing
		Me.lstLog.AccessibleName = Nothing
		resources.ApplyResources(Me.lstLog, "lstLog")
		Me.lstLog.BackgroundImage = Nothing
		Me.lstLog.ContextMenu = Me.mnuLogList
		Me.lstLog.Font = Nothing
		Me.lstLog.Name = "lstLog"
		Me.ttpMain.SetToolTip(Me.lstLog, resources.GetString("lstLog.ToolTip"))
		'
		'mnuLogList
		'
		Me.mnuLogList.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniAutoScroll})
		resources.ApplyResources(Me.mnuLogList, "mnuLogList")
		'
		'mniAutoScroll
		'
		Me.mniAutoScroll.Checked = True
		resources.ApplyResources(Me.mniAutoScroll, "mniAutoScroll")
		Me.mniAutoScroll.Index = 0
		'
		'pnlStatus
		'
		Me.pnlStatus.AccessibleDescription = Nothing
		Me.pnlStatus.AccessibleName = Nothing
		resources.ApplyResources(Me.pnlStatus, "pnlStatus")
		Me.pnlStatus.BackgroundImage = Nothing
		Me.pnlStatus.Controls.Add(Me.lblStatus)
		Me.pnlStatus.Controls.Add(Me.pnlComSignal)
		Me.pnlStatus.Controls.Add(Me.lblDateTime)
		Me.pnlStatus.Controls.Add(Me.pnlSolenoidSignal)
		Me.pnlStatus.Font = Nothing
		Me.pnlStatus.Name = "pnlStatus"
		Me.ttpMain.SetToolTip(Me.pnlStatus, resources.GetString("pnlStatus.ToolTip"))
		'
		'lblStatus
		'
		Me.lblStatus.AccessibleDescription = Nothing
		Me.lblStatus.AccessibleName = Nothing
		resources.ApplyResources(Me.lblStatus, "lblStatus")
		Me.lblStatus.BackColor = System.Drawing.Color.Black
		Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblStatus.Font = Nothing
		Me.lblStatus.ForeColor = System.Drawing.Color.Yellow
		Me.lblStatus.Name = "lblStatus"
		Me.ttpMain.SetToolTip(Me.lblStatus, resources.GetString("lblStatus.ToolTip"))
		'
		'pnlComSignal
		'
		Me.pnlComSignal.AccessibleDescription = Nothing
		Me.pnlComSignal.AccessibleName = Nothing
		resources.ApplyResources(Me.pnlComSignal, "pnlComSignal")
		Me.pnlComSignal.BackgroundImage = Nothing
		Me.pnlComSignal.Controls.Add(Me.sigPort)
		Me.pnlComSignal.Controls.Add(Me.lblPort)
		Me.pnlComSignal.Font = Nothing
		Me.pnlComSignal.Name = "pnlComSignal"
		Me.ttpMain.SetToolTip(Me.pnlComSignal, resources.GetString("pnlComSignal.ToolTip"))
		'
		'sigPort
		'
		Me.sigPort.AccessibleDescription = Nothing
		Me.sigPort.AccessibleName = Nothing
		resources.ApplyResources(Me.sigPort, "sigPort")
		Me.sigPort.BackgroundImage = Nothing
		Me.sigPort.Font = Nothing
		Me.sigPort.FrameWidth = 1
		Me.sigPort.Name = "sigPort"
		Me.sigPort.Status = CalibrationStation.Signal.EnumSignal.OFF
		Me.ttpMain.SetToolTip(Me.sigPort, resources.GetString("sigPort.ToolTip"))
		'
		'lblPort
		'
		Me.lblPort.AccessibleDescription = Nothing
		Me.lblPort.AccessibleName = Nothing
		resources.ApplyResources(Me.lblPort, "lblPort")
		Me.lblPort.Font = Nothing
		Me.lblPort.Name = "lblPort"
		Me.ttpMain.SetToolTip(Me.lblPort, resources.GetString("lblPort.ToolTip"))
		'
		'lblDateTime
		'
		Me.lblDateTime.AccessibleDescription = Nothing
		Me.lblDateTime.AccessibleName = Nothing
		resources.ApplyResources(Me.lblDateTime, "lblDateTime")
		Me.lblDateTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblDateTime.Font = Nothing
		Me.lblDateTime.Name = "lblDateTime"
		Me.ttpMain.SetToolTip(Me.lblDateTime, resources.GetString("lblDateTime.ToolTip"))
		'
		'pnlSolenoidSignal
		'
		Me.pnlSolenoidSignal.AccessibleDescription = Nothing
		Me.pnlSolenoidSignal.AccessibleName = Nothing
		resources.ApplyResources(Me.pnlSolenoidSignal, "pnlSolenoidSignal")
		Me.pnlSolenoidSignal.BackgroundImage = Nothing
		Me.pnlSolenoidSignal.Controls.Add(Me.sigSolenoid6)
		Me.pnlSolenoidSignal.Controls.Add(Me.sigSolenoid5)
		Me.pnlSolenoidSignal.Controls.Add(Me.sigSolenoid4)
		Me.pnlSolenoidSignal.Controls.Add(Me.sigSolenoid3)
		Me.pnlSolenoidSignal.Controls.Add(Me.sigSolenoid2)
		Me.pnlSolenoidSignal.Controls.Add(Me.sigSolenoid1)
		Me.pnlSolenoidSignal.Controls.Add(Me.lblSolenoid1)
		Me.pnlSolenoidSignal.Controls.Add(Me.lblSolenoid2)
		Me.pnlSolenoidSignal.Controls.Add(Me.lblSolenoid3)
		Me.pnlSolenoidSignal.Controls.Add(Me.lblSolenoid4)
		Me.pnlSolenoidSignal.Controls.Add(Me.lblSolenoid5)
		Me.pnlSolenoidSignal.Controls.Add(Me.lblSolenoid6)
		Me.pnlSolenoidSignal.Font = Nothing
		Me.pnlSolenoidSignal.Name = "pnlSolenoidSignal"
		Me.ttpMain.SetToolTip(Me.pnlSolenoidSignal, resources.GetString("pnlSolenoidSignal.ToolTip"))
		'
		'sigSolenoid6
		'
		Me.sigSolenoid6.AccessibleDescription = Nothing
		Me.sigSolenoid6.AccessibleName = Nothing
		resources.ApplyResources(Me.sigSolenoid6, "sigSolenoid6")
		Me.sigSolenoid6.BackgroundImage = Nothing
		Me.sigSolenoid6.Font = Nothing
		Me.sigSolenoid6.FrameWidth = 1
		Me.sigSolenoid6.Name = "sigSolenoid6"
		Me.sigSolenoid6.Status = CalibrationStation.Signal.EnumSignal.OFF
		Me.ttpMain.SetToolTip(Me.sigSolenoid6, resources.GetString("sigSolenoid6.ToolTip"))
		'
		'sigSolenoid5
		'
		Me.sigSolenoid5.AccessibleDescription = Nothing
		Me.sigSolenoid5.AccessibleName = Nothing
		resources.ApplyResources(Me.sigSolenoid5, "sigSolenoid5")
		Me.sigSolenoid5.BackgroundImage = Nothing
		Me.sigSolenoid5.Font = Nothing
		Me.sigSolenoid5.FrameWidth = 1
		Me.sigSolenoid5.Name = "sigSolenoid5"
		Me.sigSolenoid5.Status = CalibrationStation.Signal.EnumSignal.OFF
		Me.ttpMain.SetToolTip(Me.sigSolenoid5, resources.GetString("sigSolenoid5.ToolTip"))
		'
		'sigSolenoid4
		'
		Me.sigSolenoid4.AccessibleDescription = Nothing
		Me.sigSolenoid4.AccessibleName = Nothing
		resources.ApplyResources(Me.sigSolenoid4, "sigSolenoid4")
		Me.sigSolenoid4.BackgroundImage = Nothing
		Me.sigSolenoid4.Font = Nothing
		Me.sigSolenoid4.FrameWidth = 1
		Me.sigSolenoid4.Name = "sigSolenoid4"
		Me.sigSolenoid4.Status = CalibrationStation.Signal.EnumSignal.OFF
		Me.ttpMain.SetToolTip(Me.sigSolenoid4, resources.GetString("sigSolenoid4.ToolTip"))
		'
		'sigSolenoid3
		'
		Me.sigSolenoid3.AccessibleDescription = Nothing
		Me.sigSolenoid3.AccessibleName = Nothing
		resources.ApplyResources(Me.sigSolenoid3, "sigSolenoid3")
		Me.sigSolenoid3.BackgroundImage = Nothing
		Me.sigSolenoid3.Font = Nothing
		Me.sigSolenoid3.FrameWidth = 1
		Me.sigSolenoid3.Name = "sigSolenoid3"
		Me.sigSolenoid3.Status = CalibrationStation.Signal.EnumSignal.OFF
		Me.ttpMain.SetToolTip(Me.sigSolenoid3, resources.GetString("sigSolenoid3.ToolTip"))
		'
		'sigSolenoid2
		'
		Me.sigSolenoid2.AccessibleDescription = Nothing
		Me.sigSolenoid2.AccessibleName = Nothing
		resources.ApplyResources(Me.sigSolenoid2, "sigSolenoid2")
		Me.sigSolenoid2.BackgroundImage = Nothing
		Me.sigSolenoid2.Font = Nothing
		Me.sigSolenoid2.FrameWidth = 1
		Me.sigSolenoid2.Name = "sigSolenoid2"
		Me.sigSolenoid2.Status = CalibrationStation.Signal.EnumSignal.OFF
		Me.ttpMain.SetToolTip(Me.sigSolenoid2, resources.GetString("sigSolenoid2.ToolTip"))
		'
		'sigSolenoid1
		'
		Me.sigSolenoid1.AccessibleDescription = Nothing
		Me.sigSolenoid1.AccessibleName = Nothing
		resources.ApplyResources(Me.sigSolenoid1, "sigSolenoid1")
		Me.sigSolenoid1.BackgroundImage = Nothing
		Me.sigSolenoid1.Font = Nothing
		Me.sigSolenoid1.FrameWidth = 1
		Me.sigSolenoid1.Name = "sigSolenoid1"
		Me.sigSolenoid1.Status = CalibrationStation.Signal.EnumSignal.OFF
		Me.ttpMain.SetToolTip(Me.sigSolenoid1, resources.GetString("sigSolenoid1.ToolTip"))
		'
		'lblSolenoid1
		'
		Me.lblSolenoid1.AccessibleDescription = Nothing
		Me.lblSolenoid1.AccessibleName = Nothing
		resources.ApplyResources(Me.lblSolenoid1, "lblSolenoid1")
		Me.lblSolenoid1.Font = Nothing
		Me.lblSolenoid1.Name = "lblSolenoid1"
		Me.ttpMain.SetToolTip(Me.lblSolenoid1, resources.GetString("lblSolenoid1.ToolTip"))
		'
		'lblSolenoid2
		'
		Me.lblSolenoid2.AccessibleDescription = Nothing
		Me.lblSolenoid2.AccessibleName = Nothing
		resources.ApplyResources(Me.lblSolenoid2, "lblSolenoid2")
		Me.lblSolenoid2.Font = Nothing
		Me.lblSolenoid2.Name = "lblSolenoid2"
		Me.ttpMain.SetToolTip(Me.lblSolenoid2, resources.GetString("lblSolenoid2.ToolTip"))
		'
		'lblSolenoid3
		'
		Me.lblSolenoid3.AccessibleDescription = Nothing
		Me.lblSolenoid3.AccessibleName = Nothing
		resources.ApplyResources(Me.lblSolenoid3, "lblSolenoid3")
		Me.lblSolenoid3.Font = Nothing
		Me.lblSolenoid3.Name = "lblSolenoid3"
		Me.ttpMain.SetToolTip(Me.lblSolenoid3, resources.GetString("lblSolenoid3.ToolTip"))
		'
		'lblSolenoid4
		'
		Me.lblSolenoid4.AccessibleDescription = Nothing
		Me.lblSolenoid4.AccessibleName = Nothing
		resources.ApplyResources(Me.lblSolenoid4, "lblSolenoid4")
		Me.lblSolenoid4.Font = Nothing
		Me.lblSolenoid4.Name = "lblSolenoid4"
		Me.ttpMain.SetToolTip(Me.lblSolenoid4, resources.GetString("lblSolenoid4.ToolTip"))
		'
		'lblSolenoid5
		'
		Me.lblSolenoid5.AccessibleDescription = Nothing
		Me.lblSolenoid5.AccessibleName = Nothing
		resources.ApplyResources(Me.lblSolenoid5, "lblSolenoid5")
		Me.lblSolenoid5.Font = Nothing
		Me.lblSolenoid5.Name = "lblSolenoid5"
		Me.ttpMain.SetToolTip(Me.lblSolenoid5, resources.GetString("lblSolenoid5.ToolTip"))
		'
		'lblSolenoid6
		'
		Me.lblSolenoid6.AccessibleDescription = Nothing
		Me.lblSolenoid6.AccessibleName = Nothing
		resources.ApplyResources(Me.lblSolenoid6, "lblSolenoid6")
		Me.lblSolenoid6.Font = Nothing
		Me.lblSolenoid6.Name = "lblSolenoid6"
		Me.ttpMain.SetToolTip(Me.lblSolenoid6, resources.GetString("lblSolenoid6.ToolTip"))
		'
		'pnlListType
		'
		Me.pnlListType.AccessibleDescription = Nothing
		Me.pnlListType.AccessibleName = Nothing
		resources.ApplyResources(Me.pnlListType, "pnlListType")
		Me.pnlListType.BackgroundImage = Nothing
		Me.pnlListType.Controls.Add(Me.rdoLargeIcon)
		Me.pnlListType.Controls.Add(Me.rdoDetails)
		Me.pnlListType.Font = Nothing
		Me.pnlListType.Name = "pnlListType"
		Me.ttpMain.SetToolTip(Me.pnlListType, resources.GetString("pnlListType.ToolTip"))
		'
		'rdoLargeIcon
		'
		Me.rdoLargeIcon.AccessibleDescription = Nothing
		Me.rdoLargeIcon.AccessibleName = Nothing
		resources.ApplyResources(Me.rdoLargeIcon, "rdoLargeIcon")
		Me.rdoLargeIcon.BackgroundImage = Nothing
		Me.rdoLargeIcon.Font = Nothing
		Me.rdoLargeIcon.Name = "rdoLargeIcon"
		Me.ttpMain.SetToolTip(Me.rdoLargeIcon, resources.GetString("rdoLargeIcon.ToolTip"))
		'
		'rdoDetails
		'
		Me.rdoDetails.AccessibleDescription = Nothing
		Me.rdoDetails.AccessibleName = Nothing
		resources.ApplyResources(Me.rdoDetails, "rdoDetails")
		Me.rdoDetails.BackgroundImage = Nothing
		Me.rdoDetails.Font = Nothing
		Me.rdoDetails.Name = "rdoDetails"
		Me.ttpMain.SetToolTip(Me.rdoDetails, resources.GetString("rdoDetails.ToolTip"))
		'
		'chkConnectedDevice
		'
		Me.chkConnectedDevice.AccessibleDescription = Nothing
		Me.chkConnectedDevice.AccessibleName = Nothing
		resources.ApplyResources(Me.chkConnectedDevice, "chkConnectedDevice")
		Me.chkConnectedDevice.BackgroundImage = Nothing
		Me.chkConnectedDevice.Font = Nothing
		Me.chkConnectedDevice.Name = "chkConnectedDevice"
		Me.ttpMain.SetToolTip(Me.chkConnectedDevice, resources.GetString("chkConnectedDevice.ToolTip"))
		'
		'btnSave
		'
		Me.btnSave.AccessibleDescription = Nothing
		Me.btnSave.AccessibleName = Nothing
		resources.ApplyResources(Me.btnSave, "btnSave")
		Me.btnSave.BackgroundImage = Nothing
		Me.btnSave.Font = Nothing
		Me.btnSave.Name = "btnSave"
		Me.ttpMain.SetToolTip(Me.btnSave, resources.GetString("btnSave.ToolTip"))
		'
		'btnClipBoard
		'
		Me.btnClipBoard.AccessibleDescription = Nothing
		Me.btnClipBoard.AccessibleName = Nothing
		resources.ApplyResources(Me.btnClipBoard, "btnClipBoard")
		Me.btnClipBoard.BackgroundImage = Nothing
		Me.btnClipBoard.Font = Nothing
		Me.btnClipBoard.Name = "btnClipBoard"
		Me.ttpMain.SetToolTip(Me.btnClipBoard, resources.GetString("btnClipBoard.ToolTip"))
		'
		'btnPrint
		'
		Me.btnPrint.AccessibleDescription = Nothing
		Me.btnPrint.AccessibleName = Nothing
		resources.ApplyResources(Me.btnPrint, "btnPrint")
		Me.btnPrint.BackgroundImage = Nothing
		Me.btnPrint.Font = Nothing
		Me.btnPrint.Name = "btnPrint"
		Me.ttpMain.SetToolTip(Me.btnPrint, resources.GetString("btnPrint.ToolTip"))
		'
		'pnlBase
		'
		Me.pnlBase.AccessibleDescription = Nothing
		Me.pnlBase.AccessibleName = Nothing
		resources.ApplyResources(Me.pnlBase, "pnlBase")
		Me.pnlBase.BackgroundImage = Nothing
		Me.pnlBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.pnlBase.Controls.Add(Me.btnClipBoard)
		Me.pnlBase.Controls.Add(Me.btnPrint)
		Me.pnlBase.Controls.Add(Me.chkConnectedDevice)
		Me.pnlBase.Controls.Add(Me.pnlListType)
		Me.pnlBase.Controls.Add(Me.lstLog)
		Me.pnlBase.Controls.Add(Me.lvwDevice)
		Me.pnlBase.Controls.Add(Me.btnSave)
		Me.pnlBase.Controls.Add(Me.pnlCommand)
		Me.pnlBase.Controls.Add(Me.pnlCancel)
		Me.pnlBase.Font = Nothing
		Me.pnlBase.Name = "pnlBase"
		Me.ttpMain.SetToolTip(Me.pnlBase, resources.GetString("pnlBase.ToolTip"))
		'
		'frmMain
		'
		Me.AccessibleDescription = Nothing
		Me.AccessibleName = Nothing
		resources.ApplyResources(Me, "$this")
		Me.BackgroundImage = Nothing
		Me.Controls.Add(Me.pnlBase)
		Me.Controls.Add(Me.pnlStatus)
		Me.Controls.Add(Me.btnCylinders)
		Me.Controls.Add(Me.btnConfig)
		Me.Controls.Add(Me.btnExit)
		Me.Controls.Add(Me.btnViewLogs)
		Me.Controls.Add(Me.btnSolenoids)
		Me.Controls.Add(Me.picLogo)
		Me.Icon = Nothing
		Me.KeyPreview = True
		Me.Name = "frmMain"
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.ttpMain.SetToolTip(Me, resources.GetString("$this.ToolTip"))
		CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
		Me.pnlCommand.ResumeLayout(False)
		Me.pnlCancel.ResumeLayout(False)
		Me.pnlStatus.ResumeLayout(False)
		Me.pnlComSignal.ResumeLayout(False)
		Me.pnlSolenoidSignal.ResumeLayout(False)
		Me.pnlListType.ResumeLayout(False)
		Me.pnlBase.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

#End Region
End Class
