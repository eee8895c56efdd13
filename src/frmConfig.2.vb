Option Strict Off
Option Explicit On
Partial Public Class frmConfig
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.btnOK = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.tabOption = New System.Windows.Forms.TabControl
		Me.tpgProperty = New System.Windows.Forms.TabPage
		Me.pgdParameter = New System.Windows.Forms.PropertyGrid
		Me.mnuParameter = New System.Windows.Forms.ContextMenu
		Me.mniReset = New System.Windows.Forms.MenuItem
		Me.mniSep1 = New System.Windows.Forms.MenuItem
		Me.mniDescription = New System.Windows.Forms.MenuItem
		Me.tpgParameter = New System.Windows.Forms.TabPage
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.Label9 = New System.Windows.Forms.Label
		Me.cmbCom = New System.Windows.Forms.ComboBox
		Me.Label11 = New System.Windows.Forms.Label
		Me.Panel3 = New System.Windows.Forms.Panel
		Me.chk1 = New System.Windows.Forms.CheckBox
		Me.chk2 = New System.Windows.Forms.CheckBox
		Me.chk3 = New System.Windows.Forms.CheckBox
		Me.chk4 = New System.Windows.Forms.CheckBox
		Me.chk5 = New System.Windows.Forms.CheckBox
		Me.chk6 = New System.Windows.Forms.CheckBox
		Me.chk7 = New System.Windows.Forms.CheckBox
		Me.chk8 = New System.Windows.Forms.CheckBox
		Me.chk9 = New System.Windows.Forms.CheckBox
		Me.chk10 = New System.Windows.Forms.CheckBox
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.chkSetCylinder = New System.Windows.Forms.CheckBox
		Me.Label12 = New System.Windows.Forms.Label
		Me.nudExpireNotice = New System.Windows.Forms.NumericUpDown
		Me.Label13 = New System.Windows.Forms.Label
		Me.GroupBox4 = New System.Windows.Forms.GroupBox
		Me.chkChangePara = New System.Windows.Forms.CheckBox
		Me.Label14 = New System.Windows.Forms.Label
		Me.nudAutoOffTime = New System.Windows.Forms.NumericUpDown
		Me.Label15 = New System.Windows.Forms.Label
		Me.GroupBox5 = New System.Windows.Forms.GroupBox
		Me.chkDownLoad = New System.Windows.Forms.CheckBox
		Me.chkClaerLog = New System.Windows.Forms.CheckBox
		Me.Label16 = New System.Windows.Forms.Label
		Me.nudDownLoadInterval = New System.Windows.Forms.NumericUpDown
		Me.Label17 = New System.Windows.Forms.Label
		Me.GroupBox7 = New System.Windows.Forms.GroupBox
		Me.chkManualBump = New System.Windows.Forms.CheckBox
		Me.chkAutoBump = New System.Windows.Forms.CheckBox
		Me.Label18 = New System.Windows.Forms.Label
		Me.nudAutoBumpInterval = New System.Windows.Forms.NumericUpDown
		Me.Label19 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.nudAlarm = New System.Windows.Forms.NumericUpDown
		Me.Label30 = New System.Windows.Forms.Label
		Me.Label36 = New System.Windows.Forms.Label
		Me.Label20 = New System.Windows.Forms.Label
		Me.Label21 = New System.Windows.Forms.Label
		Me.pnlTheshold = New System.Windows.Forms.Panel
		Me.GroupBox8 = New System.Windows.Forms.GroupBox
		Me.chkManualCal = New System.Windows.Forms.CheckBox
		Me.chkAutoCal = New System.Windows.Forms.CheckBox
		Me.Label28 = New System.Windows.Forms.Label
		Me.nudAutoCalInterval = New System.Windows.Forms.NumericUpDown
		Me.Label29 = New System.Windows.Forms.Label
		Me.tpgSensor = New System.Windows.Forms.TabPage
		Me.pnlInitialAlarmRefference = New System.Windows.Forms.Panel
		Me.dgdAlarmRefference = New System.Windows.Forms.DataGrid
		Me.Label23 = New System.Windows.Forms.Label
		Me.Splitter1 = New System.Windows.Forms.Splitter
		Me.pnlDefaultAlarmSetting = New System.Windows.Forms.Panel
		Me.dgdDefaultAlarmSetting = New System.Windows.Forms.DataGrid
		Me.Label22 = New System.Windows.Forms.Label
		Me.tpgDatabase = New System.Windows.Forms.TabPage
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.Label8 = New System.Windows.Forms.Label
		Me.txtLocation = New System.Windows.Forms.TextBox
		Me.btnRef = New System.Windows.Forms.Button
		Me.btnCreate = New System.Windows.Forms.Button
		Me.Label25 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label26 = New System.Windows.Forms.Label
		Me.btnImport = New System.Windows.Forms.Button
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label27 = New System.Windows.Forms.Label
		Me.Label24 = New System.Windows.Forms.Label
		Me.lvwDevice = New System.Windows.Forms.ListView
		Me.chdSerialNo = New System.Windows.Forms.ColumnHeader
		Me.chdModel = New System.Windows.Forms.ColumnHeader
		Me.chdStationID = New System.Windows.Forms.ColumnHeader
		Me.chdUserID = New System.Windows.Forms.ColumnHeader
		Me.chdLoadDate = New System.Windows.Forms.ColumnHeader
		Me.chdMemo = New System.Windows.Forms.ColumnHeader
		Me.Label7 = New System.Windows.Forms.Label
		Me.rboMDB = New System.Windows.Forms.RadioButton
		Me.rboCSV = New System.Windows.Forms.RadioButton
		Me.chkRemove = New System.Windows.Forms.CheckBox
		Me.btnExport = New System.Windows.Forms.Button
		Me.tpgPassword = New System.Windows.Forms.TabPage
		Me.pnlPassword = New System.Windows.Forms.Panel
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.txtNewPassword = New System.Windows.Forms.TextBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.txtReNewPassword = New System.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.tmrWait = New System.Windows.Forms.Timer(Me.components)
		Me.tabOption.SuspendLayout()
		Me.tpgProperty.SuspendLayout()
		Me.tpgParameter.SuspendLayout()
		Me.Panel1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.Panel3.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		CType(Me.nudExpireNotice, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupBox4.SuspendLayout()
		CType(Me.nudAutoOffTime, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupBox5.SuspendLayout()
		CType(Me.nudDownLoadInterval, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupBox7.SuspendLayout()
		CType(Me.nudAutoBumpInterval, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.nudAlarm, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupBox8.SuspendLayout()
		CType(Me.nudAutoCalInterval, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.tpgSensor.SuspendLayout()
		Me.pnlInitialAlarmRefference.SuspendLayout()
		CType(Me.dgdAlarmRefference, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnlDefaultAlarmSetting.SuspendLayout()
		CType(Me.dgdDefaultAlarmSetting, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.tpgDatabase.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.tpgPassword.SuspendLayout()
		Me.pnlPassword.SuspendLayout()
		Me.SuspendLayout()
		'
		'btnOK
		'
		Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnOK.Location = New System.Drawing.Point(648, 540)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(100, 32)
		Me.btnOK.TabIndex = 1
		Me.btnOK.Text = "OK"
		'
		'btnCancel
		'
		Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnCancel.Location = New System.Drawing.Point(752, 540)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(100, 32)
		Me.btnCancel.TabIndex = 2
		Me.btnCancel.Text = "Cancel"
		'
		'tabOption
		'
		Me.tabOption.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.tabOption.Controls.AddRange(New System.Windows.Forms.Control() {Me.tpgProperty, Me.tpgParameter, Me.tpgSensor, Me.tpgDatabase, Me.tpgPassword})
		Me.tabOption.Location = New System.Drawing.Point(8, 8)
		Me.tabOption.Name = "tabOption"
		Me.tabOption.SelectedIndex = 0
		Me.tabOption.Size = New System.Drawing.Size(844, 524)
		Me.tabOption.TabIndex = 0
		'
		'tpgProperty
		'
		Me.tpgProperty.Controls.AddRange(New System.Windows.Forms.Control() {Me.pgdParameter})
		Me.tpgProperty.Location = New System.Drawing.Point(4, 27)
		Me.tpgProperty.Name = "tpgProperty"
		Me.tpgProperty.Size = New System.Drawing.Size(836, 493)
		Me.tpgProperty.TabIndex = 0
		Me.tpgProperty.Text = "Properties"
		'
		'pgdParameter
		'
		Me.pgdParameter.ContextMenu = Me.mnuParameter
		Me.pgdParameter.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pgdParameter.Name = "pgdParameter"
		Me.pgdParameter.Size = New System.Drawing.Size(836, 493)
		Me.pgdParameter.TabIndex = 0
		'
		'mnuParameter
		'
		Me.mnuParameter.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniReset, Me.mniSep1, Me.mniDescription})
		'
		'mniReset
		'
		Me.mniReset.Index = 0
		Me.mniReset.Text = "Reset"
		'
		'mniSep1
		'
		Me.mniSep1.Index = 1
		Me.mniSep1.Text = "-"
		'
		'mniDescription
		'
		Me.mniDescription.Index = 2
		Me.mniDescription.Text = "Description"
		'
		'tpgParameter
		'
		Me.tpgParameter.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel1})
		Me.tpgParameter.Location = New System.Drawing.Point(4, 27)
		Me.tpgParameter.Name = "tpgParameter"
		Me.tpgParameter.Size = New System.Drawing.Size(836, 493)
		Me.tpgParameter.TabIndex = 1
		Me.tpgParameter.Text = "Settings"
		'
		'Panel1
		'
		Me.Panel1.AutoScroll = True
		Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox2, Me.GroupBox3, Me.GroupBox4, Me.GroupBox5, Me.GroupBox7, Me.GroupBox8})
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(836, 493)
		Me.Panel1.TabIndex = 0
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label9, Me.cmbCom, Me.Label11, Me.Panel3})
		Me.GroupBox2.Location = New System.Drawing.Point(8, 8)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(380, 132)
		Me.GroupBox2.TabIndex = 0
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Station"
		'
		'Label9
		'
		Me.Label9.Location = New System.Drawing.Point(12, 28)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(96, 24)
		Me.Label9.TabIndex = 0
		Me.Label9.Text = "COM port:"
		'
		'cmbCom
		'
		Me.cmbCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
		Me.cmbCom.Location = New System.Drawing.Point(112, 26)
		Me.cmbCom.Name = "cmbCom"
		Me.cmbCom.Size = New System.Drawing.Size(160, 26)
		Me.cmbCom.TabIndex = 1
		'
		'Label11
		'
		Me.Label11.Location = New System.Drawing.Point(12, 64)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(96, 24)
		Me.Label11.TabIndex = 2
		Me.Label11.Text = "Cradles:"
		'
		'Panel3
		'
		Me.Panel3.Controls.AddRange(New System.Windows.Forms.Control() {Me.chk1, Me.chk2, Me.chk3, Me.chk4, Me.chk5, Me.chk6, Me.chk7, Me.chk8, Me.chk9, Me.chk10})
		Me.Panel3.Location = New System.Drawing.Point(112, 60)
		Me.Panel3.Name = "Panel3"
		Me.Panel3.Size = New System.Drawing.Size(260, 64)
		Me.Panel3.TabIndex = 3
		'
		'chk1
		'
		Me.chk1.Location = New System.Drawing.Point(0, 0)
		Me.chk1.Name = "chk1"
		Me.chk1.Size = New System.Drawing.Size(52, 28)
		Me.chk1.TabIndex = 0
		Me.chk1.Text = "1"
		'
		'chk2
		'
		Me.chk2.Location = New System.Drawing.Point(52, 0)
		Me.chk2.Name = "chk2"
		Me.chk2.Size = New System.Drawing.Size(52, 28)
		Me.chk2.TabIndex = 1
		Me.chk2.Text = "2"
		'
		'chk3
		'
		Me.chk3.Location = New System.Drawing.Point(104, 0)
		Me.chk3.Name = "chk3"
		Me.chk3.Size = New System.Drawing.Size(52, 28)
		Me.chk3.TabIndex = 2
		Me.chk3.Text = "3"
		'
		'chk4
		'
		Me.chk4.Location = New System.Drawing.Point(156, 0)
		Me.chk4.Name = "chk4"
		Me.chk4.Size = New System.Drawing.Size(52, 28)
		Me.chk4.TabIndex = 3
		Me.chk4.Text = "4"
		'
		'chk5
		'
		Me.chk5.Location = New System.Drawing.Point(208, 0)
		Me.chk5.Name = "chk5"
		Me.chk5.Size = New System.Drawing.Size(52, 28)
		Me.chk5.TabIndex = 4
		Me.chk5.Text = "5"
		'
		'chk6
		'
		Me.chk6.Location = New System.Drawing.Point(0, 32)
		Me.chk6.Name = "chk6"
		Me.chk6.Size = New System.Drawing.Size(52, 28)
		Me.chk6.TabIndex = 5
		Me.chk6.Text = "6"
		'
		'chk7
		'
		Me.chk7.Location = New System.Drawing.Point(52, 32)
		Me.chk7.Name = "chk7"
		Me.chk7.Size = New System.Drawing.Size(52, 28)
		Me.chk7.TabIndex = 6
		Me.chk7.Text = "7"
		'
		'chk8
		'
		Me.chk8.Location = New System.Drawing.Point(104, 32)
		Me.chk8.Name = "chk8"
		Me.chk8.Size = New System.Drawing.Size(52, 28)
		Me.chk8.TabIndex = 7
		Me.chk8.Text = "8"
		'
		'chk9
		'
		Me.chk9.Location = New System.Drawing.Point(156, 32)
		Me.chk9.Name = "chk9"
		Me.chk9.Size = New System.Drawing.Size(52, 28)
		Me.chk9.TabIndex = 8
		Me.chk9.Text = "9"
		'
		'chk10
		'
		Me.chk10.Location = New System.Drawing.Point(208, 32)
		Me.chk10.Name = "chk10"
		Me.chk10.Size = New System.Drawing.Size(52, 28)
		Me.chk10.TabIndex = 9
		Me.chk10.Text = "10"
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkSetCylinder, Me.Label12, Me.nudExpireNotice, Me.Label13})
		Me.GroupBox3.Location = New System.Drawing.Point(8, 148)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(380, 96)
		Me.GroupBox3.TabIndex = 1
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Text = "Cylinders"
		'
		'chkSetCylinder
		'
		Me.chkSetCylinder.Location = New System.Drawing.Point(12, 24)
		Me.chkSetCylinder.Name = "chkSetCylinder"
		Me.chkSetCylinder.Size = New System.Drawing.Size(356, 28)
		Me.chkSetCylinder.TabIndex = 0
		Me.chkSetCylinder.Text = "Allow cylinder and solenoid settings"
		'
		'Label12
		'
		Me.Label12.Location = New System.Drawing.Point(12, 62)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(160, 24)
		Me.Label12.TabIndex = 1
		Me.Label12.Text = "Expiry notice:"
		'
		'nudExpireNotice
		'
		Me.nudExpireNotice.Location = New System.Drawing.Point(176, 60)
		Me.nudExpireNotice.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
		Me.nudExpireNotice.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.nudExpireNotice.Name = "nudExpireNotice"
		Me.nudExpireNotice.Size = New System.Drawing.Size(80, 26)
		Me.nudExpireNotice.TabIndex = 2
		Me.nudExpireNotice.Value = New Decimal(New Integer() {1, 0, 0, 0})
		'
		'Label13
		'
		Me.Label13.Location = New System.Drawing.Point(264, 62)
		Me.Label13.Name = "Label13"
		Me.Label13.Size = New System.Drawing.Size(100, 24)
		Me.Label13.TabIndex = 3
		Me.Label13.Text = "days"
		'
		'GroupBox4
		'
		Me.GroupBox4.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkChangePara, Me.Label14, Me.nudAutoOffTime, Me.Label15})
		Me.GroupBox4.Location = New System.Drawing.Point(8, 252)
		Me.GroupBox4.Name = "GroupBox4"
		Me.GroupBox4.Size = New System.Drawing.Size(380, 96)
		Me.GroupBox4.TabIndex = 2
		Me.GroupBox4.TabStop = False
		Me.GroupBox4.Text = "Instruments"
		'
		'chkChangePara
		'
		Me.chkChangePara.Location = New System.Drawing.Point(12, 24)
		Me.chkChangePara.Name = "chkChangePara"
		Me.chkChangePara.Size = New System.Drawing.Size(356, 28)
		Me.chkChangePara.TabIndex = 0
		Me.chkChangePara.Text = "Allow changing instrument settings"
		'
		'Label14
		'
		Me.Label14.Location = New System.Drawing.Point(12, 62)
		Me.Label14.Name = "Label14"
		Me.Label14.Size = New System.Drawing.Size(160, 24)
		Me.Label14.TabIndex = 1
		Me.Label14.Text = "Auto power off after:"
		'
		'nudAutoOffTime
		'
		Me.nudAutoOffTime.Location = New System.Drawing.Point(176, 60)
		Me.nudAutoOffTime.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
		Me.nudAutoOffTime.Name = "nudAutoOffTime"
		Me.nudAutoOffTime.Size = New System.Drawing.Size(80, 26)
		Me.nudAutoOffTime.TabIndex = 2
		'
		'Label15
		'
		Me.Label15.Location = New System.Drawing.Point(264, 62)
		Me.Label15.Name = "Label15"
		Me.Label15.Size = New System.Drawing.Size(100, 24)
		Me.Label15.TabIndex = 3
		Me.Label15.Text = "s"
		'
		'GroupBox5
		'
		Me.GroupBox5.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkDownLoad, Me.chkClaerLog, Me.Label16, Me.nudDownLoadInterval, Me.Label17})
		Me.GroupBox5.Location = New System.Drawing.Point(8, 356)
		Me.GroupBox5.Name = "GroupBox5"
		Me.GroupBox5.Size = New System.Drawing.Size(380, 124)
		Me.GroupBox5.TabIndex = 3
		Me.GroupBox5.TabStop = False
		Me.GroupBox5.Text = "Data logs"
		'
		'chkDownLoad
		'
		Me.chkDownLoad.Location = New System.Drawing.Point(12, 24)
		Me.chkDownLoad.Name = "chkDownLoad"
		Me.chkDownLoad.Size = New System.Drawing.Size(356, 28)
		Me.chkDownLoad.TabIndex = 0
		Me.chkDownLoad.Text = "Download logs on docking"
		'
		'chkClaerLog
		'
		Me.chkClaerLog.Location = New System.Drawing.Point(12, 52)
		Me.chkClaerLog.Name = "chkClaerLog"
		Me.chkClaerLog.Size = New System.Drawing.Size(356, 28)
		Me.chkClaerLog.TabIndex = 1
		Me.chkClaerLog.Text = "Clear instrument logs after storing"
		'
		'Label16
		'
		Me.Label16.Location = New System.Drawing.Point(12, 90)
		Me.Label16.Name = "Label16"
		Me.Label16.Size = New System.Drawing.Size(160, 24)
		Me.Label16.TabIndex = 2
		Me.Label16.Text = "Download interval:"
		'
		'nudDownLoadInterval
		'
		Me.nudDownLoadInterval.Location = New System.Drawing.Point(176, 88)
		Me.nudDownLoadInterval.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
		Me.nudDownLoadInterval.Name = "nudDownLoadInterval"
		Me.nudDownLoadInterval.Size = New System.Drawing.Size(80, 26)
		Me.nudDownLoadInterval.TabIndex = 3
		'
		'Label17
		'
		Me.Label17.Location = New System.Drawing.Point(264, 90)
		Me.Label17.Name = "Label17"
		Me.Label17.Size = New System.Drawing.Size(100, 24)
		Me.Label17.TabIndex = 4
		Me.Label17.Text = "days"
		'
		'GroupBox7
		'
		Me.GroupBox7.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkManualBump, Me.chkAutoBump, Me.Label18, Me.nudAutoBumpInterval, Me.Label19, Me.Label10, Me.nudAlarm, Me.Label30, Me.Label36, Me.Label20, Me.Label21, Me.pnlTheshold})
		Me.GroupBox7.Location = New System.Drawing.Point(396, 8)
		Me.GroupBox7.Name = "GroupBox7"
		Me.GroupBox7.Size = New System.Drawing.Size(432, 344)
		Me.GroupBox7.TabIndex = 4
		Me.GroupBox7.TabStop = False
		Me.GroupBox7.Text = "Bump test"
		'
		'chkManualBump
		'
		Me.chkManualBump.Location = New System.Drawing.Point(12, 24)
		Me.chkManualBump.Name = "chkManualBump"
		Me.chkManualBump.Size = New System.Drawing.Size(408, 28)
		Me.chkManualBump.TabIndex = 0
		Me.chkManualBump.Text = "Allow manual bump test"
		'
		'chkAutoBump
		'
		Me.chkAutoBump.Location = New System.Drawing.Point(12, 52)
		Me.chkAutoBump.Name = "chkAutoBump"
		Me.chkAutoBump.Size = New System.Drawing.Size(408, 28)
		Me.chkAutoBump.TabIndex = 1
		Me.chkAutoBump.Text = "Automatic bump test"
		'
		'Label18
		'
		Me.Label18.Location = New System.Drawing.Point(12, 90)
		Me.Label18.Name = "Label18"
		Me.Label18.Size = New System.Drawing.Size(160, 24)
		Me.Label18.TabIndex = 2
		Me.Label18.Text = "Interval:"
		'
		'nudAutoBumpInterval
		'
		Me.nudAutoBumpInterval.Location = New System.Drawing.Point(176, 88)
		Me.nudAutoBumpInterval.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
		Me.nudAutoBumpInterval.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.nudAutoBumpInterval.Name = "nudAutoBumpInterval"
		Me.nudAutoBumpInterval.Size = New System.Drawing.Size(80, 26)
		Me.nudAutoBumpInterval.TabIndex = 3
		Me.nudAutoBumpInterval.Value = New Decimal(New Integer() {1, 0, 0, 0})
		'
		'Label19
		'
		Me.Label19.Location = New System.Drawing.Point(264, 90)
		Me.Label19.Name = "Label19"
		Me.Label19.Size = New System.Drawing.Size(100, 24)
		Me.Label19.TabIndex = 4
		Me.Label19.Text = "days"
		'
		'Label10
		'
		Me.Label10.Location = New System.Drawing.Point(12, 122)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(160, 24)
		Me.Label10.TabIndex = 5
		Me.Label10.Text = "Gas time:"
		'
		'nudAlarm
		'
		Me.nudAlarm.Location = New System.Drawing.Point(176, 120)
		Me.nudAlarm.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
		Me.nudAlarm.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
		Me.nudAlarm.Name = "nudAlarm"
		Me.nudAlarm.Size = New System.Drawing.Size(80, 26)
		Me.nudAlarm.TabIndex = 6
		Me.nudAlarm.Value = New Decimal(New Integer() {30, 0, 0, 0})
		'
		'Label30
		'
		Me.Label30.Location = New System.Drawing.Point(264, 122)
		Me.Label30.Name = "Label30"
		Me.Label30.Size = New System.Drawing.Size(100, 24)
		Me.Label30.TabIndex = 7
		Me.Label30.Text = "s"
		'
		'Label36
		'
		Me.Label36.Location = New System.Drawing.Point(12, 154)
		Me.Label36.Name = "Label36"
		Me.Label36.Size = New System.Drawing.Size(408, 24)
		Me.Label36.TabIndex = 8
		Me.Label36.Text = "Pass threshold:"
		'
		'Label20
		'
		Me.Label20.Location = New System.Drawing.Point(36, 178)
		Me.Label20.Name = "Label20"
		Me.Label20.Size = New System.Drawing.Size(158, 24)
		Me.Label20.TabIndex = 9
		Me.Label20.Text = "Sensor"
		Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomRight
		'
		'Label21
		'
		Me.Label21.Location = New System.Drawing.Point(200, 178)
		Me.Label21.Name = "Label21"
		Me.Label21.Size = New System.Drawing.Size(120, 24)
		Me.Label21.TabIndex = 10
		Me.Label21.Text = "Threshold"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.BottomLeft
		'
		'pnlTheshold
		'
		Me.pnlTheshold.AutoScroll = True
		Me.pnlTheshold.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.pnlTheshold.Location = New System.Drawing.Point(8, 202)
		Me.pnlTheshold.Name = "pnlTheshold"
		Me.pnlTheshold.Size = New System.Drawing.Size(340, 134)
		Me.pnlTheshold.TabIndex = 11
		'
		'GroupBox8
		'
		Me.GroupBox8.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkManualCal, Me.chkAutoCal, Me.Label28, Me.nudAutoCalInterval, Me.Label29})
		Me.GroupBox8.Location = New System.Drawing.Point(396, 360)
		Me.GroupBox8.Name = "GroupBox8"
		Me.GroupBox8.Size = New System.Drawing.Size(432, 120)
		Me.GroupBox8.TabIndex = 5
		Me.GroupBox8.TabStop = False
		Me.GroupBox8.Text = "Calibration"
		'
		'chkManualCal
		'
		Me.chkManualCal.Location = New System.Drawing.Point(12, 24)
		Me.chkManualCal.Name = "chkManualCal"
		Me.chkManualCal.Size = New System.Drawing.Size(408, 28)
		Me.chkManualCal.TabIndex = 0
		Me.chkManualCal.Text = "Allow manual calibration"
		'
		'chkAutoCal
		'
		Me.chkAutoCal.Location = New System.Drawing.Point(12, 52)
		Me.chkAutoCal.Name = "chkAutoCal"
		Me.chkAutoCal.Size = New System.Drawing.Size(408, 28)
		Me.chkAutoCal.TabIndex = 1
		Me.chkAutoCal.Text = "Automatic calibration"
		'
		'Label28
		'
		Me.Label28.Location = New System.Drawing.Point(12, 90)
		Me.Label28.Name = "Label28"
		Me.Label28.Size = New System.Drawing.Size(160, 24)
		Me.Label28.TabIndex = 2
		Me.Label28.Text = "Interval:"
		'
		'nudAutoCalInterval
		'
		Me.nudAutoCalInterval.Location = New System.Drawing.Point(176, 88)
		Me.nudAutoCalInterval.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
		Me.nudAutoCalInterval.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.nudAutoCalInterval.Name = "nudAutoCalInterval"
		Me.nudAutoCalInterval.Size = New System.Drawing.Size(80, 26)
		Me.nudAutoCalInterval.TabIndex = 3
		Me.nudAutoCalInterval.Value = New Decimal(New Integer() {1, 0, 0, 0})
		'
		'Label29
		'
		Me.Label29.Location = New System.Drawing.Point(264, 90)
		Me.Label29.Name = "Label29"
		Me.Label29.Size = New System.Drawing.Size(100, 24)
		Me.Label29.TabIndex = 4
		Me.Label29.Text = "days"
		'
		'tpgSensor
		'
		Me.tpgSensor.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlInitialAlarmRefference, Me.Splitter1, Me.pnlDefaultAlarmSetting})
		Me.tpgSensor.Location = New System.Drawing.Point(4, 27)
		Me.tpgSensor.Name = "tpgSensor"
		Me.tpgSensor.Size = New System.Drawing.Size(836, 493)
		Me.tpgSensor.TabIndex = 2
		Me.tpgSensor.Text = "Sensors"
		'
		'pnlInitialAlarmRefference
		'
		Me.pnlInitialAlarmRefference.Controls.AddRange(New System.Windows.Forms.Control() {Me.dgdAlarmRefference, Me.Label23})
		Me.pnlInitialAlarmRefference.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pnlInitialAlarmRefference.Location = New System.Drawing.Point(0, 244)
		Me.pnlInitialAlarmRefference.Name = "pnlInitialAlarmRefference"
		Me.pnlInitialAlarmRefference.Size = New System.Drawing.Size(836, 249)
		Me.pnlInitialAlarmRefference.TabIndex = 2
		'
		'dgdAlarmRefference
		'
		Me.dgdAlarmRefference.CaptionVisible = False
		Me.dgdAlarmRefference.DataMember = ""
		Me.dgdAlarmRefference.Dock = System.Windows.Forms.DockStyle.Fill
		Me.dgdAlarmRefference.HeaderForeColor = System.Drawing.SystemColors.ControlText
		Me.dgdAlarmRefference.Location = New System.Drawing.Point(0, 24)
		Me.dgdAlarmRefference.Name = "dgdAlarmRefference"
		Me.dgdAlarmRefference.Size = New System.Drawing.Size(836, 225)
		Me.dgdAlarmRefference.TabIndex = 1
		'
		'Label23
		'
		Me.Label23.Dock = System.Windows.Forms.DockStyle.Top
		Me.Label23.Name = "Label23"
		Me.Label23.Size = New System.Drawing.Size(836, 24)
		Me.Label23.TabIndex = 0
		Me.Label23.Text = "Initial alarm reference"
		Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Splitter1
		'
		Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
		Me.Splitter1.Location = New System.Drawing.Point(0, 240)
		Me.Splitter1.Name = "Splitter1"
		Me.Splitter1.Size = New System.Drawing.Size(836, 4)
		Me.Splitter1.TabIndex = 1
		Me.Splitter1.TabStop = False
		'
		'pnlDefaultAlarmSetting
		'
		Me.pnlDefaultAlarmSetting.Controls.AddRange(New System.Windows.Forms.Control() {Me.dgdDefaultAlarmSetting, Me.Label22})
		Me.pnlDefaultAlarmSetting.Dock = System.Windows.Forms.DockStyle.Top
		Me.pnlDefaultAlarmSetting.Name = "pnlDefaultAlarmSetting"
		Me.pnlDefaultAlarmSetting.Size = New System.Drawing.Size(836, 240)
		Me.pnlDefaultAlarmSetting.TabIndex = 0
		'
		'dgdDefaultAlarmSetting
		'
		Me.dgdDefaultAlarmSetting.CaptionVisible = False
		Me.dgdDefaultAlarmSetting.DataMember = ""
		Me.dgdDefaultAlarmSetting.Dock = System.Windows.Forms.DockStyle.Fill
		Me.dgdDefaultAlarmSetting.HeaderForeColor = System.Drawing.SystemColors.ControlText
		Me.dgdDefaultAlarmSetting.Location = New System.Drawing.Point(0, 24)
		Me.dgdDefaultAlarmSetting.Name = "dgdDefaultAlarmSetting"
		Me.dgdDefaultAlarmSetting.Size = New System.Drawing.Size(836, 216)
		Me.dgdDefaultAlarmSetting.TabIndex = 1
		'
		'Label22
		'
		Me.Label22.Dock = System.Windows.Forms.DockStyle.Top
		Me.Label22.Name = "Label22"
		Me.Label22.Size = New System.Drawing.Size(836, 24)
		Me.Label22.TabIndex = 0
		Me.Label22.Text = "Default alarm settings"
		Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'tpgDatabase
		'
		Me.tpgDatabase.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox1, Me.Label5, Me.Label26, Me.btnImport, Me.Label6, Me.Label27, Me.Label24, Me.lvwDevice, Me.Label7, Me.rboMDB, Me.rboCSV, Me.chkRemove, Me.btnExport})
		Me.tpgDatabase.Location = New System.Drawing.Point(4, 27)
		Me.tpgDatabase.Name = "tpgDatabase"
		Me.tpgDatabase.Size = New System.Drawing.Size(836, 493)
		Me.tpgDatabase.TabIndex = 3
		Me.tpgDatabase.Text = "Database"
		'
		'GroupBox1
		'
		Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label8, Me.txtLocation, Me.btnRef, Me.btnCreate, Me.Label25})
		Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(820, 100)
		Me.GroupBox1.TabIndex = 0
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Log database"
		'
		'Label8
		'
		Me.Label8.Location = New System.Drawing.Point(12, 30)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(96, 24)
		Me.Label8.TabIndex = 0
		Me.Label8.Text = "Location:"
		'
		'txtLocation
		'
		Me.txtLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtLocation.Location = New System.Drawing.Point(112, 28)
		Me.txtLocation.Name = "txtLocation"
		Me.txtLocation.Size = New System.Drawing.Size(480, 26)
		Me.txtLocation.TabIndex = 1
		'
		'btnRef
		'
		Me.btnRef.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnRef.Location = New System.Drawing.Point(600, 26)
		Me.btnRef.Name = "btnRef"
		Me.btnRef.Size = New System.Drawing.Size(100, 30)
		Me.btnRef.TabIndex = 2
		Me.btnRef.Text = "Browse..."
		'
		'btnCreate
		'
		Me.btnCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnCreate.Location = New System.Drawing.Point(708, 26)
		Me.btnCreate.Name = "btnCreate"
		Me.btnCreate.Size = New System.Drawing.Size(100, 30)
		Me.btnCreate.TabIndex = 3
		Me.btnCreate.Text = "New..."
		'
		'Label25
		'
		Me.Label25.Location = New System.Drawing.Point(112, 64)
		Me.Label25.Name = "Label25"
		Me.Label25.Size = New System.Drawing.Size(480, 24)
		Me.Label25.TabIndex = 4
		Me.Label25.Text = "A new location takes effect at the next start."
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(8, 124)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(96, 24)
		Me.Label5.TabIndex = 1
		Me.Label5.Text = "Import:"
		'
		'Label26
		'
		Me.Label26.Location = New System.Drawing.Point(112, 124)
		Me.Label26.Name = "Label26"
		Me.Label26.Size = New System.Drawing.Size(560, 24)
		Me.Label26.TabIndex = 2
		Me.Label26.Text = "Adds the data of another log database to this one."
		'
		'btnImport
		'
		Me.btnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnImport.Location = New System.Drawing.Point(716, 120)
		Me.btnImport.Name = "btnImport"
		Me.btnImport.Size = New System.Drawing.Size(100, 30)
		Me.btnImport.TabIndex = 3
		Me.btnImport.Text = "Import..."
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(8, 160)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(96, 24)
		Me.Label6.TabIndex = 4
		Me.Label6.Text = "Export:"
		'
		'Label27
		'
		Me.Label27.Location = New System.Drawing.Point(112, 160)
		Me.Label27.Name = "Label27"
		Me.Label27.Size = New System.Drawing.Size(560, 24)
		Me.Label27.TabIndex = 5
		Me.Label27.Text = "Writes the selected instruments to a new file."
		'
		'Label24
		'
		Me.Label24.Location = New System.Drawing.Point(8, 190)
		Me.Label24.Name = "Label24"
		Me.Label24.Size = New System.Drawing.Size(200, 24)
		Me.Label24.TabIndex = 6
		Me.Label24.Text = "Instruments:"
		'
		'lvwDevice
		'
		Me.lvwDevice.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lvwDevice.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdSerialNo, Me.chdModel, Me.chdStationID, Me.chdUserID, Me.chdLoadDate, Me.chdMemo})
		Me.lvwDevice.FullRowSelect = True
		Me.lvwDevice.HideSelection = False
		Me.lvwDevice.Location = New System.Drawing.Point(8, 216)
		Me.lvwDevice.MultiSelect = True
		Me.lvwDevice.Name = "lvwDevice"
		Me.lvwDevice.Size = New System.Drawing.Size(820, 176)
		Me.lvwDevice.TabIndex = 7
		Me.lvwDevice.View = System.Windows.Forms.View.Details
		'
		'chdSerialNo
		'
		Me.chdSerialNo.Text = "Serial No."
		Me.chdSerialNo.Width = 100
		'
		'chdModel
		'
		Me.chdModel.Text = "Model"
		Me.chdModel.Width = 80
		'
		'chdStationID
		'
		Me.chdStationID.Text = "Station ID"
		Me.chdStationID.Width = 80
		'
		'chdUserID
		'
		Me.chdUserID.Text = "User ID"
		Me.chdUserID.Width = 80
		'
		'chdLoadDate
		'
		Me.chdLoadDate.Text = "Load date"
		Me.chdLoadDate.Width = 140
		'
		'chdMemo
		'
		Me.chdMemo.Text = "Memo"
		Me.chdMemo.Width = 140
		'
		'Label7
		'
		Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.Label7.Location = New System.Drawing.Point(8, 408)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(96, 24)
		Me.Label7.TabIndex = 8
		Me.Label7.Text = "Format:"
		'
		'rboMDB
		'
		Me.rboMDB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.rboMDB.Checked = True
		Me.rboMDB.Location = New System.Drawing.Point(112, 404)
		Me.rboMDB.Name = "rboMDB"
		Me.rboMDB.Size = New System.Drawing.Size(240, 28)
		Me.rboMDB.TabIndex = 9
		Me.rboMDB.TabStop = True
		Me.rboMDB.Text = "Access database (*.mdb)"
		'
		'rboCSV
		'
		Me.rboCSV.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.rboCSV.Location = New System.Drawing.Point(360, 404)
		Me.rboCSV.Name = "rboCSV"
		Me.rboCSV.Size = New System.Drawing.Size(200, 28)
		Me.rboCSV.TabIndex = 10
		Me.rboCSV.Text = "CSV files (*.csv)"
		'
		'chkRemove
		'
		Me.chkRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.chkRemove.Location = New System.Drawing.Point(112, 436)
		Me.chkRemove.Name = "chkRemove"
		Me.chkRemove.Size = New System.Drawing.Size(480, 28)
		Me.chkRemove.TabIndex = 11
		Me.chkRemove.Text = "Remove the exported instruments from this database"
		'
		'btnExport
		'
		Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnExport.Location = New System.Drawing.Point(716, 434)
		Me.btnExport.Name = "btnExport"
		Me.btnExport.Size = New System.Drawing.Size(100, 30)
		Me.btnExport.TabIndex = 12
		Me.btnExport.Text = "Export..."
		'
		'tpgPassword
		'
		Me.tpgPassword.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlPassword})
		Me.tpgPassword.Location = New System.Drawing.Point(4, 27)
		Me.tpgPassword.Name = "tpgPassword"
		Me.tpgPassword.Size = New System.Drawing.Size(836, 493)
		Me.tpgPassword.TabIndex = 4
		Me.tpgPassword.Text = "Password"
		'
		'pnlPassword
		'
		Me.pnlPassword.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label4, Me.Label1, Me.txtNewPassword, Me.Label2, Me.txtReNewPassword, Me.Label3})
		Me.pnlPassword.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pnlPassword.Name = "pnlPassword"
		Me.pnlPassword.Size = New System.Drawing.Size(836, 493)
		Me.pnlPassword.TabIndex = 0
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(16, 16)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(400, 24)
		Me.Label4.TabIndex = 0
		Me.Label4.Text = "Administrator password"
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(16, 56)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(180, 24)
		Me.Label1.TabIndex = 1
		Me.Label1.Text = "New password:"
		'
		'txtNewPassword
		'
		Me.txtNewPassword.Location = New System.Drawing.Point(200, 54)
		Me.txtNewPassword.MaxLength = 12
		Me.txtNewPassword.Name = "txtNewPassword"
		Me.txtNewPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtNewPassword.Size = New System.Drawing.Size(200, 26)
		Me.txtNewPassword.TabIndex = 2
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(16, 92)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(180, 24)
		Me.Label2.TabIndex = 3
		Me.Label2.Text = "Re-enter password:"
		'
		'txtReNewPassword
		'
		Me.txtReNewPassword.Location = New System.Drawing.Point(200, 90)
		Me.txtReNewPassword.MaxLength = 12
		Me.txtReNewPassword.Name = "txtReNewPassword"
		Me.txtReNewPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtReNewPassword.Size = New System.Drawing.Size(200, 26)
		Me.txtReNewPassword.TabIndex = 4
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(200, 124)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(300, 24)
		Me.Label3.TabIndex = 5
		Me.Label3.Text = "5 to 12 characters."
		'
		'tmrWait
		'
		'
		'frmConfig
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(8, 18)
		Me.ClientSize = New System.Drawing.Size(860, 580)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.tabOption, Me.btnOK, Me.btnCancel})
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmConfig"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Settings"
		Me.tabOption.ResumeLayout(False)
		Me.tpgProperty.ResumeLayout(False)
		Me.tpgParameter.ResumeLayout(False)
		Me.Panel1.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.Panel3.ResumeLayout(False)
		Me.GroupBox3.ResumeLayout(False)
		CType(Me.nudExpireNotice, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupBox4.ResumeLayout(False)
		CType(Me.nudAutoOffTime, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupBox5.ResumeLayout(False)
		CType(Me.nudDownLoadInterval, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupBox7.ResumeLayout(False)
		CType(Me.nudAutoBumpInterval, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.nudAlarm, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupBox8.ResumeLayout(False)
		CType(Me.nudAutoCalInterval, System.ComponentModel.ISupportInitialize).EndInit()
		Me.tpgSensor.ResumeLayout(False)
		Me.pnlInitialAlarmRefference.ResumeLayout(False)
		CType(Me.dgdAlarmRefference, System.ComponentModel.ISupportInitialize).EndInit()
		Me.pnlDefaultAlarmSetting.ResumeLayout(False)
		CType(Me.dgdDefaultAlarmSetting, System.ComponentModel.ISupportInitialize).EndInit()
		Me.tpgDatabase.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		Me.tpgPassword.ResumeLayout(False)
		Me.pnlPassword.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
