Partial Public Class frmDevice


    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDevice))
        Me.txtHeaderUserID = New System.Windows.Forms.TextBox
        Me.txtHeaderDateTime = New System.Windows.Forms.TextBox
        Me.tabInstrument = New System.Windows.Forms.TabControl
        Me.tpgParameterSetting = New System.Windows.Forms.TabPage
        Me.tabOptionGX2009 = New System.Windows.Forms.TabControl
        Me.tabOptionGX2009p1 = New System.Windows.Forms.TabPage
        Me.pnlOptionGX2009p1 = New System.Windows.Forms.Panel
        Me.pnlDestination = New System.Windows.Forms.Panel
        Me.rdoForeign = New System.Windows.Forms.RadioButton
        Me.rdoDomestic = New System.Windows.Forms.RadioButton
        Me.Label25 = New System.Windows.Forms.Label
        Me.pnlMente2009 = New System.Windows.Forms.Panel
        Me.nudBackLightTime2009 = New System.Windows.Forms.NumericUpDown
        Me.Label27 = New System.Windows.Forms.Label
        Me.pnlOxyAlarm2009 = New System.Windows.Forms.Panel
        Me.Label21 = New System.Windows.Forms.Label
        Me.rdoL_LL2009 = New System.Windows.Forms.RadioButton
        Me.rdoL_H2009 = New System.Windows.Forms.RadioButton
        Me.pnlCheck2009 = New System.Windows.Forms.Panel
        Me.txtUserPasswd = New System.Windows.Forms.TextBox
        Me.chkEnablePasswd = New System.Windows.Forms.CheckBox
        Me.chkDemanZero = New System.Windows.Forms.CheckBox
        Me.chkAutoZero = New System.Windows.Forms.CheckBox
        Me.chkAlarmLatching2009 = New System.Windows.Forms.CheckBox
        Me.chkCalLimitDisp2009 = New System.Windows.Forms.CheckBox
        Me.chkLogOverwirte2009 = New System.Windows.Forms.CheckBox
        Me.pnlCalLimit2009 = New System.Windows.Forms.Panel
        Me.rdoCalLimitTypeDisable2009 = New System.Windows.Forms.RadioButton
        Me.rdoCalLimitTypeEnable2009 = New System.Windows.Forms.RadioButton
        Me.rdoCalLimitTypeNone2009 = New System.Windows.Forms.RadioButton
        Me.Label24 = New System.Windows.Forms.Label
        Me.tabOptionGX2009p2 = New System.Windows.Forms.TabPage
        Me.pnlOptionGX2009p2 = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.nudCalAfterBump = New System.Windows.Forms.NumericUpDown
        Me.Label29 = New System.Windows.Forms.Label
        Me.chkCalAfterBump = New System.Windows.Forms.CheckBox
        Me.nudBumpThreshold = New System.Windows.Forms.NumericUpDown
        Me.Label30 = New System.Windows.Forms.Label
        Me.nudBumpTime = New System.Windows.Forms.NumericUpDown
        Me.Label28 = New System.Windows.Forms.Label
        Me.chkBumpFunction = New System.Windows.Forms.CheckBox
        Me.chkBumpRemainder = New System.Windows.Forms.CheckBox
        Me.nudBumpInterval = New System.Windows.Forms.NumericUpDown
        Me.Label26 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.rdoBumpLimitTypeDisable2009 = New System.Windows.Forms.RadioButton
        Me.rdoBumpLimitTypeEnable2009 = New System.Windows.Forms.RadioButton
        Me.rdoBumpLimitTypeNone2009 = New System.Windows.Forms.RadioButton
        Me.Label23 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.txtMemo = New System.Windows.Forms.TextBox
        Me.pnlParameterSetting2 = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.pnlROM = New System.Windows.Forms.Panel
        Me.txtRomNo = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.txtCradleRomNo = New System.Windows.Forms.TextBox
        Me.txtSUM = New System.Windows.Forms.TextBox
        Me.txtCradleSUM = New System.Windows.Forms.TextBox
        Me.txtHeaderSNO = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.txtOperator = New System.Windows.Forms.TextBox
        Me.pnlParameterSetting1 = New System.Windows.Forms.Panel
        Me.nudSamInterval = New System.Windows.Forms.NumericUpDown
        Me.nudCalInterval = New System.Windows.Forms.NumericUpDown
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtSerialNo = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtUserID = New System.Windows.Forms.TextBox
        Me.txtStationID = New System.Windows.Forms.TextBox
        Me.grpOptionGX2003 = New System.Windows.Forms.GroupBox
        Me.pnlOxyAlarm = New System.Windows.Forms.Panel
        Me.Label5 = New System.Windows.Forms.Label
        Me.rdoL_LL = New System.Windows.Forms.RadioButton
        Me.rdoL_H = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.pnlCheck = New System.Windows.Forms.Panel
        Me.chkBeep = New System.Windows.Forms.CheckBox
        Me.chkLunchBreak = New System.Windows.Forms.CheckBox
        Me.chkAlarmLatching = New System.Windows.Forms.CheckBox
        Me.chkCalLimitDisp = New System.Windows.Forms.CheckBox
        Me.chkLogOverwirte = New System.Windows.Forms.CheckBox
        Me.chkAlarmSilence = New System.Windows.Forms.CheckBox
        Me.chkIDDisp = New System.Windows.Forms.CheckBox
        Me.pnlMente = New System.Windows.Forms.Panel
        Me.Label10 = New System.Windows.Forms.Label
        Me.nudBackLightTime = New System.Windows.Forms.NumericUpDown
        Me.nudLCDContrast = New System.Windows.Forms.NumericUpDown
        Me.nudFlowVolume = New System.Windows.Forms.NumericUpDown
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.pnlHCPattern = New System.Windows.Forms.Panel
        Me.rdoHCPatternAuto = New System.Windows.Forms.RadioButton
        Me.rdoHCPatternVOL = New System.Windows.Forms.RadioButton
        Me.rdoHCPatternLEL = New System.Windows.Forms.RadioButton
        Me.Label20 = New System.Windows.Forms.Label
        Me.pnlCalLimit = New System.Windows.Forms.Panel
        Me.rdoCalLimitTypeDisable = New System.Windows.Forms.RadioButton
        Me.rdoCalLimitTypeEnable = New System.Windows.Forms.RadioButton
        Me.rdoCalLimitTypeNone = New System.Windows.Forms.RadioButton
        Me.Label18 = New System.Windows.Forms.Label
        Me.tpgSensorSetting = New System.Windows.Forms.TabPage
        Me.pnlGrid = New System.Windows.Forms.Panel
        Me.cboSensor = New System.Windows.Forms.ComboBox
        Me.dgdSensorSetting = New System.Windows.Forms.DataGrid
        Me.btnLoadFactoryDefaults = New System.Windows.Forms.Button
        Me.btnLoadUserDefaults = New System.Windows.Forms.Button
        Me.txtHeaderModel = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtHeaderSerialNo = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtHeaderStationID = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.txtHeaderLoadDate = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnViewLogs = New System.Windows.Forms.Button
        Me.tmrSave = New System.Windows.Forms.Timer(Me.components)
        Me.tabInstrument.SuspendLayout()
        Me.tpgParameterSetting.SuspendLayout()
        Me.tabOptionGX2009.SuspendLayout()
        Me.tabOptionGX2009p1.SuspendLayout()
        Me.pnlOptionGX2009p1.SuspendLayout()
        Me.pnlDestination.SuspendLayout()
        Me.pnlMente2009.SuspendLayout()
        CType(Me.nudBackLightTime2009, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlOxyAlarm2009.SuspendLayout()
        Me.pnlCheck2009.SuspendLayout()
        Me.pnlCalLimit2009.SuspendLayout()
        Me.tabOptionGX2009p2.SuspendLayout()
        Me.pnlOptionGX2009p2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.nudCalAfterBump, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBumpThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBumpTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBumpInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlParameterSetting2.SuspendLayout()
        Me.pnlROM.SuspendLayout()
        Me.pnlParameterSetting1.SuspendLayout()
        CType(Me.nudSamInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCalInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOptionGX2003.SuspendLayout()
        Me.pnlOxyAlarm.SuspendLayout()
        Me.pnlCheck.SuspendLayout()
        Me.pnlMente.SuspendLayout()
        CType(Me.nudBackLightTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLCDContrast, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudFlowVolume, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHCPattern.SuspendLayout()
        Me.pnlCalLimit.SuspendLayout()
        Me.tpgSensorSetting.SuspendLayout()
        Me.pnlGrid.SuspendLayout()
        CType(Me.dgdSensorSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtHeaderUserID
        '
        resources.ApplyResources(Me.txtHeaderUserID, "txtHeaderUserID")
        Me.txtHeaderUserID.Name = "txtHeaderUserID"
        Me.txtHeaderUserID.ReadOnly = True
        Me.txtHeaderUserID.TabStop = False
        '
        'txtHeaderDateTime
        '
        resources.ApplyResources(Me.txtHeaderDateTime, "txtHeaderDateTime")
        Me.txtHeaderDateTime.Name = "txtHeaderDateTime"
        Me.txtHeaderDateTime.ReadOnly = True
        Me.txtHeaderDateTime.TabStop = False
        '
        'tabInstrument
        '
        resources.ApplyResources(Me.tabInstrument, "tabInstrument")
        Me.tabInstrument.Controls.Add(Me.tpgParameterSetting)
        Me.tabInstrument.Controls.Add(Me.tpgSensorSetting)
        Me.tabInstrument.Name = "tabInstrument"
        Me.tabInstrument.SelectedIndex = 0
        '
        'tpgParameterSetting
        '
        Me.tpgParameterSetting.Controls.Add(Me.tabOptionGX2009)
        Me.tpgParameterSetting.Controls.Add(Me.Panel1)
        Me.tpgParameterSetting.Controls.Add(Me.pnlParameterSetting2)
        Me.tpgParameterSetting.Controls.Add(Me.pnlParameterSetting1)
        Me.tpgParameterSetting.Controls.Add(Me.grpOptionGX2003)
        resources.ApplyResources(Me.tpgParameterSetting, "tpgParameterSetting")
        Me.tpgParameterSetting.Name = "tpgParameterSetting"
        '
        'tabOptionGX2009
        '
        Me.tabOptionGX2009.Controls.Add(Me.tabOptionGX2009p1)
        Me.tabOptionGX2009.Controls.Add(Me.tabOptionGX2009p2)
        resources.ApplyResources(Me.tabOptionGX2009, "tabOptionGX2009")
        Me.tabOptionGX2009.Multiline = True
        Me.tabOptionGX2009.Name = "tabOptionGX2009"
        Me.tabOptionGX2009.SelectedIndex = 0
        '
        'tabOptionGX2009p1
        '
        Me.tabOptionGX2009p1.Controls.Add(Me.pnlOptionGX2009p1)
        resources.ApplyResources(Me.tabOptionGX2009p1, "tabOptionGX2009p1")
        Me.tabOptionGX2009p1.Name = "tabOptionGX2009p1"
        Me.tabOptionGX2009p1.UseVisualStyleBackColor = True
        '
        'pnlOptionGX2009p1
        '
        Me.pnlOptionGX2009p1.Controls.Add(Me.pnlDestination)
        Me.pnlOptionGX2009p1.Controls.Add(Me.pnlMente2009)
        Me.pnlOptionGX2009p1.Controls.Add(Me.pnlOxyAlarm2009)
        Me.pnlOptionGX2009p1.Controls.Add(Me.pnlCheck2009)
        Me.pnlOptionGX2009p1.Controls.Add(Me.pnlCalLimit2009)
        resources.ApplyResources(Me.pnlOptionGX2009p1, "pnlOptionGX2009p1")
        Me.pnlOptionGX2009p1.Name = "pnlOptionGX2009p1"
        '
        'pnlDestination
        '
        Me.pnlDestination.Controls.Add(Me.rdoForeign)
        Me.pnlDestination.Controls.Add(Me.rdoDomestic)
        Me.pnlDestination.Controls.Add(Me.Label25)
        resources.ApplyResources(Me.pnlDestination, "pnlDestination")
        Me.pnlDestination.Name = "pnlDestination"
        '
        'rdoForeign
        '
        resources.ApplyResources(Me.rdoForeign, "rdoForeign")
        Me.rdoForeign.Name = "rdoForeign"
        '
        'rdoDomestic
        '
        resources.ApplyResources(Me.rdoDomestic, "rdoDomestic")
        Me.rdoDomestic.Name = "rdoDomestic"
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        '
        'pnlMente2009
        '
        Me.pnlMente2009.Controls.Add(Me.nudBackLightTime2009)
        Me.pnlMente2009.Controls.Add(Me.Label27)
        resources.ApplyResources(Me.pnlMente2009, "pnlMente2009")
        Me.pnlMente2009.Name = "pnlMente2009"
        '
        'nudBackLightTime2009
        '
        resources.ApplyResources(Me.nudBackLightTime2009, "nudBackLightTime2009")
        Me.nudBackLightTime2009.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nudBackLightTime2009.Name = "nudBackLightTime2009"
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        '
        'pnlOxyAlarm2009
        '
        Me.pnlOxyAlarm2009.Controls.Add(Me.Label21)
        Me.pnlOxyAlarm2009.Controls.Add(Me.rdoL_LL2009)
        Me.pnlOxyAlarm2009.Controls.Add(Me.rdoL_H2009)
        resources.ApplyResources(Me.pnlOxyAlarm2009, "pnlOxyAlarm2009")
        Me.pnlOxyAlarm2009.Name = "pnlOxyAlarm2009"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'rdoL_LL2009
        '
        resources.ApplyResources(Me.rdoL_LL2009, "rdoL_LL2009")
        Me.rdoL_LL2009.Name = "rdoL_LL2009"
        '
        'rdoL_H2009
        '
        resources.ApplyResources(Me.rdoL_H2009, "rdoL_H2009")
        Me.rdoL_H2009.Name = "rdoL_H2009"
        '
        'pnlCheck2009
        '
        Me.pnlCheck2009.Controls.Add(Me.txtUserPasswd)
        Me.pnlCheck2009.Controls.Add(Me.chkEnablePasswd)
        Me.pnlCheck2009.Controls.Add(Me.chkDemanZero)
        Me.pnlCheck2009.Controls.Add(Me.chkAutoZero)
        Me.pnlCheck2009.Controls.Add(Me.chkAlarmLatching2009)
        Me.pnlCheck2009.Controls.Add(Me.chkCalLimitDisp2009)
        Me.pnlCheck2009.Controls.Add(Me.chkLogOverwirte2009)
        resources.ApplyResources(Me.pnlCheck2009, "pnlCheck2009")
        Me.pnlCheck2009.Name = "pnlCheck2009"
        '
        'txtUserPasswd
        '
        resources.ApplyResources(Me.txtUserPasswd, "txtUserPasswd")
        Me.txtUserPasswd.Name = "txtUserPasswd"
        '
        'chkEnablePasswd
        '
        resources.ApplyResources(Me.chkEnablePasswd, "chkEnablePasswd")
        Me.chkEnablePasswd.Name = "chkEnablePasswd"
        '
        'chkDemanZero
        '
        resources.ApplyResources(Me.chkDemanZero, "chkDemanZero")
        Me.chkDemanZero.Name = "chkDemanZero"
        '
        'chkAutoZero
        '
        resources.ApplyResources(Me.chkAutoZero, "chkAutoZero")
        Me.chkAutoZero.Name = "chkAutoZero"
        '
        'chkAlarmLatching2009
        '
        resources.ApplyResources(Me.chkAlarmLatching2009, "chkAlarmLatching2009")
        Me.chkAlarmLatching2009.Name = "chkAlarmLatching2009"
        '
        'chkCalLimitDisp2009
        '
        resources.ApplyResources(Me.chkCalLimitDisp2009, "chkCalLimitDisp2009")
        Me.chkCalLimitDisp2009.Name = "chkCalLimitDisp2009"
        '
        'chkLogOverwirte2009
        '
        resources.ApplyResources(Me.chkLogOverwirte2009, "chkLogOverwirte2009")
        Me.chkLogOverwirte2009.Name = "chkLogOverwirte2009"
        '
        'pnlCalLimit2009
        '
        Me.pnlCalLimit2009.Controls.Add(Me.rdoCalLimitTypeDisable2009)
        Me.pnlCalLimit2009.Controls.Add(Me.rdoCalLimitTypeEnable2009)
        Me.pnlCalLimit2009.Controls.Add(Me.rdoCalLimitTypeNone2009)
        Me.pnlCalLimit2009.Controls.Add(Me.Label24)
        resources.ApplyResources(Me.pnlCalLimit2009, "pnlCalLimit2009")
        Me.pnlCalLimit2009.Name = "pnlCalLimit2009"
        '
        'rdoCalLimitTypeDisable2009
        '
        resources.ApplyResources(Me.rdoCalLimitTypeDisable2009, "rdoCalLimitTypeDisable2009")
        Me.rdoCalLimitTypeDisable2009.Name = "rdoCalLimitTypeDisable2009"
        '
        'rdoCalLimitTypeEnable2009
        '
        resources.ApplyResources(Me.rdoCalLimitTypeEnable2009, "rdoCalLimitTypeEnable2009")
        Me.rdoCalLimitTypeEnable2009.Name = "rdoCalLimitTypeEnable2009"
        '
        'rdoCalLimitTypeNone2009
        '
        resources.ApplyResources(Me.rdoCalLimitTypeNone2009, "rdoCalLimitTypeNone2009")
        Me.rdoCalLimitTypeNone2009.Name = "rdoCalLimitTypeNone2009"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'tabOptionGX2009p2
        '
        Me.tabOptionGX2009p2.Controls.Add(Me.pnlOptionGX2009p2)
        resources.ApplyResources(Me.tabOptionGX2009p2, "tabOptionGX2009p2")
        Me.tabOptionGX2009p2.Name = "tabOptionGX2009p2"
        Me.tabOptionGX2009p2.UseVisualStyleBackColor = True
        '
        'pnlOptionGX2009p2
        '
        Me.pnlOptionGX2009p2.Controls.Add(Me.GroupBox2)
        Me.pnlOptionGX2009p2.Controls.Add(Me.chkBumpFunction)
        Me.pnlOptionGX2009p2.Controls.Add(Me.chkBumpRemainder)
        Me.pnlOptionGX2009p2.Controls.Add(Me.nudBumpInterval)
        Me.pnlOptionGX2009p2.Controls.Add(Me.Label26)
        Me.pnlOptionGX2009p2.Controls.Add(Me.Panel2)
        resources.ApplyResources(Me.pnlOptionGX2009p2, "pnlOptionGX2009p2")
        Me.pnlOptionGX2009p2.Name = "pnlOptionGX2009p2"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.nudCalAfterBump)
        Me.GroupBox2.Controls.Add(Me.Label29)
        Me.GroupBox2.Controls.Add(Me.chkCalAfterBump)
        Me.GroupBox2.Controls.Add(Me.nudBumpThreshold)
        Me.GroupBox2.Controls.Add(Me.Label30)
        Me.GroupBox2.Controls.Add(Me.nudBumpTime)
        Me.GroupBox2.Controls.Add(Me.Label28)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'nudCalAfterBump
        '
        Me.nudCalAfterBump.Increment = New Decimal(New Integer() {30, 0, 0, 0})
        resources.ApplyResources(Me.nudCalAfterBump, "nudCalAfterBump")
        Me.nudCalAfterBump.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.nudCalAfterBump.Minimum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.nudCalAfterBump.Name = "nudCalAfterBump"
        Me.nudCalAfterBump.Value = New Decimal(New Integer() {90, 0, 0, 0})
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        '
        'chkCalAfterBump
        '
        resources.ApplyResources(Me.chkCalAfterBump, "chkCalAfterBump")
        Me.chkCalAfterBump.Name = "chkCalAfterBump"
        '
        'nudBumpThreshold
        '
        Me.nudBumpThreshold.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        resources.ApplyResources(Me.nudBumpThreshold, "nudBumpThreshold")
        Me.nudBumpThreshold.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nudBumpThreshold.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudBumpThreshold.Name = "nudBumpThreshold"
        Me.nudBumpThreshold.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        '
        'nudBumpTime
        '
        Me.nudBumpTime.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        resources.ApplyResources(Me.nudBumpTime, "nudBumpTime")
        Me.nudBumpTime.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.nudBumpTime.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudBumpTime.Name = "nudBumpTime"
        Me.nudBumpTime.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        '
        'chkBumpFunction
        '
        resources.ApplyResources(Me.chkBumpFunction, "chkBumpFunction")
        Me.chkBumpFunction.Name = "chkBumpFunction"
        '
        'chkBumpRemainder
        '
        resources.ApplyResources(Me.chkBumpRemainder, "chkBumpRemainder")
        Me.chkBumpRemainder.Name = "chkBumpRemainder"
        '
        'nudBumpInterval
        '
        resources.ApplyResources(Me.nudBumpInterval, "nudBumpInterval")
        Me.nudBumpInterval.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudBumpInterval.Name = "nudBumpInterval"
        Me.nudBumpInterval.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.rdoBumpLimitTypeDisable2009)
        Me.Panel2.Controls.Add(Me.rdoBumpLimitTypeEnable2009)
        Me.Panel2.Controls.Add(Me.rdoBumpLimitTypeNone2009)
        Me.Panel2.Controls.Add(Me.Label23)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'rdoBumpLimitTypeDisable2009
        '
        resources.ApplyResources(Me.rdoBumpLimitTypeDisable2009, "rdoBumpLimitTypeDisable2009")
        Me.rdoBumpLimitTypeDisable2009.Name = "rdoBumpLimitTypeDisable2009"
        '
        'rdoBumpLimitTypeEnable2009
        '
        Me.rdoBumpLimitTypeEnable2009.Checked = True
        resources.ApplyResources(Me.rdoBumpLimitTypeEnable2009, "rdoBumpLimitTypeEnable2009")
        Me.rdoBumpLimitTypeEnable2009.Name = "rdoBumpLimitTypeEnable2009"
        Me.rdoBumpLimitTypeEnable2009.TabStop = True
        '
        'rdoBumpLimitTypeNone2009
        '
        resources.ApplyResources(Me.rdoBumpLimitTypeNone2009, "rdoBumpLimitTypeNone2009")
        Me.rdoBumpLimitTypeNone2009.Name = "rdoBumpLimitTypeNone2009"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtMemo)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'txtMemo
        '
        resources.ApplyResources(Me.txtMemo, "txtMemo")
        Me.txtMemo.Name = "txtMemo"
        Me.txtMemo.ReadOnly = True
        '
        'pnlParameterSetting2
        '
        Me.pnlParameterSetting2.Controls.Add(Me.Label8)
        Me.pnlParameterSetting2.Controls.Add(Me.pnlROM)
        Me.pnlParameterSetting2.Controls.Add(Me.Label22)
        Me.pnlParameterSetting2.Controls.Add(Me.txtOperator)
        resources.ApplyResources(Me.pnlParameterSetting2, "pnlParameterSetting2")
        Me.pnlParameterSetting2.Name = "pnlParameterSetting2"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'pnlROM
        '
        Me.pnlROM.Controls.Add(Me.txtRomNo)
        Me.pnlROM.Controls.Add(Me.Label7)
        Me.pnlROM.Controls.Add(Me.Label19)
        Me.pnlROM.Controls.Add(Me.txtCradleRomNo)
        Me.pnlROM.Controls.Add(Me.txtSUM)
        Me.pnlROM.Controls.Add(Me.txtCradleSUM)
        Me.pnlROM.Controls.Add(Me.txtHeaderSNO)
        resources.ApplyResources(Me.pnlROM, "pnlROM")
        Me.pnlROM.Name = "pnlROM"
        '
        'txtRomNo
        '
        resources.ApplyResources(Me.txtRomNo, "txtRomNo")
        Me.txtRomNo.Name = "txtRomNo"
        Me.txtRomNo.ReadOnly = True
        Me.txtRomNo.TabStop = False
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'txtCradleRomNo
        '
        resources.ApplyResources(Me.txtCradleRomNo, "txtCradleRomNo")
        Me.txtCradleRomNo.Name = "txtCradleRomNo"
        Me.txtCradleRomNo.ReadOnly = True
        Me.txtCradleRomNo.TabStop = False
        '
        'txtSUM
        '
        resources.ApplyResources(Me.txtSUM, "txtSUM")
        Me.txtSUM.Name = "txtSUM"
        Me.txtSUM.ReadOnly = True
        Me.txtSUM.TabStop = False
        '
        'txtCradleSUM
        '
        resources.ApplyResources(Me.txtCradleSUM, "txtCradleSUM")
        Me.txtCradleSUM.Name = "txtCradleSUM"
        Me.txtCradleSUM.ReadOnly = True
        Me.txtCradleSUM.TabStop = False
        '
        'txtHeaderSNO
        '
        resources.ApplyResources(Me.txtHeaderSNO, "txtHeaderSNO")
        Me.txtHeaderSNO.Name = "txtHeaderSNO"
        Me.txtHeaderSNO.ReadOnly = True
        Me.txtHeaderSNO.TabStop = False
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'txtOperator
        '
        resources.ApplyResources(Me.txtOperator, "txtOperator")
        Me.txtOperator.Name = "txtOperator"
        '
        'pnlParameterSetting1
        '
        Me.pnlParameterSetting1.Controls.Add(Me.nudSamInterval)
        Me.pnlParameterSetting1.Controls.Add(Me.nudCalInterval)
        Me.pnlParameterSetting1.Controls.Add(Me.Label11)
        Me.pnlParameterSetting1.Controls.Add(Me.Label12)
        Me.pnlParameterSetting1.Controls.Add(Me.Label14)
        Me.pnlParameterSetting1.Controls.Add(Me.txtSerialNo)
        Me.pnlParameterSetting1.Controls.Add(Me.Label6)
        Me.pnlParameterSetting1.Controls.Add(Me.Label15)
        Me.pnlParameterSetting1.Controls.Add(Me.txtUserID)
        Me.pnlParameterSetting1.Controls.Add(Me.txtStationID)
        resources.ApplyResources(Me.pnlParameterSetting1, "pnlParameterSetting1")
        Me.pnlParameterSetting1.Name = "pnlParameterSetting1"
        '
        'nudSamInterval
        '
        Me.nudSamInterval.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        resources.ApplyResources(Me.nudSamInterval, "nudSamInterval")
        Me.nudSamInterval.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.nudSamInterval.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudSamInterval.Name = "nudSamInterval"
        Me.nudSamInterval.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'nudCalInterval
        '
        resources.ApplyResources(Me.nudCalInterval, "nudCalInterval")
        Me.nudCalInterval.Maximum = New Decimal(New Integer() {365, 0, 0, 0})
        Me.nudCalInterval.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudCalInterval.Name = "nudCalInterval"
        Me.nudCalInterval.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'txtSerialNo
        '
        resources.ApplyResources(Me.txtSerialNo, "txtSerialNo")
        Me.txtSerialNo.Name = "txtSerialNo"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'txtUserID
        '
        resources.ApplyResources(Me.txtUserID, "txtUserID")
        Me.txtUserID.Name = "txtUserID"
        '
        'txtStationID
        '
        resources.ApplyResources(Me.txtStationID, "txtStationID")
        Me.txtStationID.Name = "txtStationID"
        '
        'grpOptionGX2003
        '
        resources.ApplyResources(Me.grpOptionGX2003, "grpOptionGX2003")
        Me.grpOptionGX2003.Controls.Add(Me.pnlOxyAlarm)
        Me.grpOptionGX2003.Controls.Add(Me.GroupBox1)
        Me.grpOptionGX2003.Controls.Add(Me.pnlCheck)
        Me.grpOptionGX2003.Controls.Add(Me.pnlMente)
        Me.grpOptionGX2003.Controls.Add(Me.pnlHCPattern)
        Me.grpOptionGX2003.Controls.Add(Me.pnlCalLimit)
        Me.grpOptionGX2003.Name = "grpOptionGX2003"
        Me.grpOptionGX2003.TabStop = False
        '
        'pnlOxyAlarm
        '
        Me.pnlOxyAlarm.Controls.Add(Me.Label5)
        Me.pnlOxyAlarm.Controls.Add(Me.rdoL_LL)
        Me.pnlOxyAlarm.Controls.Add(Me.rdoL_H)
        resources.ApplyResources(Me.pnlOxyAlarm, "pnlOxyAlarm")
        Me.pnlOxyAlarm.Name = "pnlOxyAlarm"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'rdoL_LL
        '
        resources.ApplyResources(Me.rdoL_LL, "rdoL_LL")
        Me.rdoL_LL.Name = "rdoL_LL"
        '
        'rdoL_H
        '
        resources.ApplyResources(Me.rdoL_H, "rdoL_H")
        Me.rdoL_H.Name = "rdoL_H"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'pnlCheck
        '
        Me.pnlCheck.Controls.Add(Me.chkBeep)
        Me.pnlCheck.Controls.Add(Me.chkLunchBreak)
        Me.pnlCheck.Controls.Add(Me.chkAlarmLatching)
        Me.pnlCheck.Controls.Add(Me.chkCalLimitDisp)
        Me.pnlCheck.Controls.Add(Me.chkLogOverwirte)
        Me.pnlCheck.Controls.Add(Me.chkAlarmSilence)
        Me.pnlCheck.Controls.Add(Me.chkIDDisp)
        resources.ApplyResources(Me.pnlCheck, "pnlCheck")
        Me.pnlCheck.Name = "pnlCheck"
        '
        'chkBeep
        '
        resources.ApplyResources(Me.chkBeep, "chkBeep")
        Me.chkBeep.Name = "chkBeep"
        '
        'chkLunchBreak
        '
        resources.ApplyResources(Me.chkLunchBreak, "chkLunchBreak")
        Me.chkLunchBreak.Name = "chkLunchBreak"
        '
        'chkAlarmLatching
        '
        resources.ApplyResources(Me.chkAlarmLatching, "chkAlarmLatching")
        Me.chkAlarmLatching.Name = "chkAlarmLatching"
        '
        'chkCalLimitDisp
        '
        resources.ApplyResources(Me.chkCalLimitDisp, "chkCalLimitDisp")
        Me.chkCalLimitDisp.Name = "chkCalLimitDisp"
        '
        'chkLogOverwirte
        '
        resources.ApplyResources(Me.chkLogOverwirte, "chkLogOverwirte")
        Me.chkLogOverwirte.Name = "chkLogOverwirte"
        '
        'chkAlarmSilence
        '
        resources.ApplyResources(Me.chkAlarmSilence, "chkAlarmSilence")
        Me.chkAlarmSilence.Name = "chkAlarmSilence"
        '
        'chkIDDisp
        '
        resources.ApplyResources(Me.chkIDDisp, "chkIDDisp")
        Me.chkIDDisp.Name = "chkIDDisp"
        '
        'pnlMente
        '
        Me.pnlMente.Controls.Add(Me.Label10)
        Me.pnlMente.Controls.Add(Me.nudBackLightTime)
        Me.pnlMente.Controls.Add(Me.nudLCDContrast)
        Me.pnlMente.Controls.Add(Me.nudFlowVolume)
        Me.pnlMente.Controls.Add(Me.Label16)
        Me.pnlMente.Controls.Add(Me.Label9)
        resources.ApplyResources(Me.pnlMente, "pnlMente")
        Me.pnlMente.Name = "pnlMente"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'nudBackLightTime
        '
        resources.ApplyResources(Me.nudBackLightTime, "nudBackLightTime")
        Me.nudBackLightTime.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudBackLightTime.Name = "nudBackLightTime"
        '
        'nudLCDContrast
        '
        resources.ApplyResources(Me.nudLCDContrast, "nudLCDContrast")
        Me.nudLCDContrast.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.nudLCDContrast.Name = "nudLCDContrast"
        '
        'nudFlowVolume
        '
        Me.nudFlowVolume.InterceptArrowKeys = False
        resources.ApplyResources(Me.nudFlowVolume, "nudFlowVolume")
        Me.nudFlowVolume.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudFlowVolume.Name = "nudFlowVolume"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'pnlHCPattern
        '
        Me.pnlHCPattern.Controls.Add(Me.rdoHCPatternAuto)
        Me.pnlHCPattern.Controls.Add(Me.rdoHCPatternVOL)
        Me.pnlHCPattern.Controls.Add(Me.rdoHCPatternLEL)
        Me.pnlHCPattern.Controls.Add(Me.Label20)
        resources.ApplyResources(Me.pnlHCPattern, "pnlHCPattern")
        Me.pnlHCPattern.Name = "pnlHCPattern"
        '
        'rdoHCPatternAuto
        '
        resources.ApplyResources(Me.rdoHCPatternAuto, "rdoHCPatternAuto")
        Me.rdoHCPatternAuto.Name = "rdoHCPatternAuto"
        '
        'rdoHCPatternVOL
        '
        resources.ApplyResources(Me.rdoHCPatternVOL, "rdoHCPatternVOL")
        Me.rdoHCPatternVOL.Name = "rdoHCPatternVOL"
        '
        'rdoHCPatternLEL
        '
        resources.ApplyResources(Me.rdoHCPatternLEL, "rdoHCPatternLEL")
        Me.rdoHCPatternLEL.Name = "rdoHCPatternLEL"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'pnlCalLimit
        '
        Me.pnlCalLimit.Controls.Add(Me.rdoCalLimitTypeDisable)
        Me.pnlCalLimit.Controls.Add(Me.rdoCalLimitTypeEnable)
        Me.pnlCalLimit.Controls.Add(Me.rdoCalLimitTypeNone)
        Me.pnlCalLimit.Controls.Add(Me.Label18)
        resources.ApplyResources(Me.pnlCalLimit, "pnlCalLimit")
        Me.pnlCalLimit.Name = "pnlCalLimit"
        '
        'rdoCalLimitTypeDisable
        '
        resources.ApplyResources(Me.rdoCalLimitTypeDisable, "rdoCalLimitTypeDisable")
        Me.rdoCalLimitTypeDisable.Name = "rdoCalLimitTypeDisable"
        '
        'rdoCalLimitTypeEnable
        '
        resources.ApplyResources(Me.rdoCalLimitTypeEnable, "rdoCalLimitTypeEnable")
        Me.rdoCalLimitTypeEnable.Name = "rdoCalLimitTypeEnable"
        '
        'rdoCalLimitTypeNone
        '
        resources.ApplyResources(Me.rdoCalLimitTypeNone, "rdoCalLimitTypeNone")
        Me.rdoCalLimitTypeNone.Name = "rdoCalLimitTypeNone"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'tpgSensorSetting
        '
        Me.tpgSensorSetting.Controls.Add(Me.pnlGrid)
        Me.tpgSensorSetting.Controls.Add(Me.btnLoadFactoryDefaults)
        Me.tpgSensorSetting.Controls.Add(Me.btnLoadUserDefaults)
        resources.ApplyResources(Me.tpgSensorSetting, "tpgSensorSetting")
        Me.tpgSensorSetting.Name = "tpgSensorSetting"
        '
        'pnlGrid
        '
        resources.ApplyResources(Me.pnlGrid, "pnlGrid")
        Me.pnlGrid.Controls.Add(Me.cboSensor)
        Me.pnlGrid.Controls.Add(Me.dgdSensorSetting)
        Me.pnlGrid.Name = "pnlGrid"
        '
        'cboSensor
        '
        Me.cboSensor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboSensor, "cboSensor")
        Me.cboSensor.Name = "cboSensor"
        Me.cboSensor.TabStop = False
        '
        'dgdSensorSetting
        '
        Me.dgdSensorSetting.CaptionVisible = False
        Me.dgdSensorSetting.DataMember = ""
        resources.ApplyResources(Me.dgdSensorSetting, "dgdSensorSetting")
        Me.dgdSensorSetting.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgdSensorSetting.Name = "dgdSensorSetting"
        '
        'btnLoadFactoryDefaults
        '
        resources.ApplyResources(Me.btnLoadFactoryDefaults, "btnLoadFactoryDefaults")
        Me.btnLoadFactoryDefaults.Name = "btnLoadFactoryDefaults"
        '
        'btnLoadUserDefaults
        '
        resources.ApplyResources(Me.btnLoadUserDefaults, "btnLoadUserDefaults")
        Me.btnLoadUserDefaults.Name = "btnLoadUserDefaults"
        '
        'txtHeaderModel
        '
        resources.ApplyResources(Me.txtHeaderModel, "txtHeaderModel")
        Me.txtHeaderModel.Name = "txtHeaderModel"
        Me.txtHeaderModel.ReadOnly = True
        Me.txtHeaderModel.TabStop = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'txtHeaderSerialNo
        '
        resources.ApplyResources(Me.txtHeaderSerialNo, "txtHeaderSerialNo")
        Me.txtHeaderSerialNo.Name = "txtHeaderSerialNo"
        Me.txtHeaderSerialNo.ReadOnly = True
        Me.txtHeaderSerialNo.TabStop = False
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'txtHeaderStationID
        '
        resources.ApplyResources(Me.txtHeaderStationID, "txtHeaderStationID")
        Me.txtHeaderStationID.Name = "txtHeaderStationID"
        Me.txtHeaderStationID.ReadOnly = True
        Me.txtHeaderStationID.TabStop = False
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        '
        'txtHeaderLoadDate
        '
        Me.txtHeaderLoadDate.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtHeaderLoadDate, "txtHeaderLoadDate")
        Me.txtHeaderLoadDate.Name = "txtHeaderLoadDate"
        Me.txtHeaderLoadDate.ReadOnly = True
        Me.txtHeaderLoadDate.TabStop = False
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        '
        'btnViewLogs
        '
        resources.ApplyResources(Me.btnViewLogs, "btnViewLogs")
        Me.btnViewLogs.Name = "btnViewLogs"
        '
        'frmDevice
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tabInstrument)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.txtHeaderLoadDate)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnViewLogs)
        Me.Controls.Add(Me.txtHeaderModel)
        Me.Controls.Add(Me.txtHeaderSerialNo)
        Me.Controls.Add(Me.txtHeaderUserID)
        Me.Controls.Add(Me.txtHeaderStationID)
        Me.Controls.Add(Me.txtHeaderDateTime)
        Me.KeyPreview = True
        Me.Name = "frmDevice"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.tabInstrument.ResumeLayout(False)
        Me.tpgParameterSetting.ResumeLayout(False)
        Me.tabOptionGX2009.ResumeLayout(False)
        Me.tabOptionGX2009p1.ResumeLayout(False)
        Me.pnlOptionGX2009p1.ResumeLayout(False)
        Me.pnlDestination.ResumeLayout(False)
        Me.pnlMente2009.ResumeLayout(False)
        CType(Me.nudBackLightTime2009, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlOxyAlarm2009.ResumeLayout(False)
        Me.pnlCheck2009.ResumeLayout(False)
        Me.pnlCheck2009.PerformLayout()
        Me.pnlCalLimit2009.ResumeLayout(False)
        Me.tabOptionGX2009p2.ResumeLayout(False)
        Me.pnlOptionGX2009p2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.nudCalAfterBump, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBumpThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBumpTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBumpInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlParameterSetting2.ResumeLayout(False)
        Me.pnlParameterSetting2.PerformLayout()
        Me.pnlROM.ResumeLayout(False)
        Me.pnlROM.PerformLayout()
        Me.pnlParameterSetting1.ResumeLayout(False)
        Me.pnlParameterSetting1.PerformLayout()
        CType(Me.nudSamInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCalInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOptionGX2003.ResumeLayout(False)
        Me.pnlOxyAlarm.ResumeLayout(False)
        Me.pnlCheck.ResumeLayout(False)
        Me.pnlMente.ResumeLayout(False)
        CType(Me.nudBackLightTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLCDContrast, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudFlowVolume, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHCPattern.ResumeLayout(False)
        Me.pnlCalLimit.ResumeLayout(False)
        Me.tpgSensorSetting.ResumeLayout(False)
        Me.pnlGrid.ResumeLayout(False)
        CType(Me.dgdSensorSetting, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


#End Region


End Class
