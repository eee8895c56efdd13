' Keeps the application's settings in one object that a property grid can edit and that is stored
' in two places. ReadSetting first fills the two alarm DataTables and the access-right flags from
' the database through OleDbCon, then loads the remaining values from the INI file named at
' construction. When that file is absent, MakeIniFile creates it from the DEFAULT_ constants.
' WriteSetting saves modified alarm rows and the rights in one transaction and, after commit,
' rewrites the INI file through WriteIniFile. Public setters clamp or reject input and most raise
' ValueChanged, while the nested attribute and converter classes supply localized grid labels and
' drop-down lists.
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Microsoft.Win32
Imports CalibrationStation.General

Public Class Setting
    ''' <summary>
    ''' Raised by most public setters after the field is stored, so a listener such as an editing
    ''' form can react to a change. The constructor, ReadSetting and MakeIniFile assign fields
    ''' directly and do not raise it. The setters of IniFileName, IsModify, Password, the frmLog_
    ''' flags and the LogList values do not raise it either.
    ''' </summary>
    Public Event ValueChanged()
    ''' <summary>
    ''' Forwards the ColumnChanged event of the DefaultAlarmSetting table with its original sender
    ''' and arguments, so callers need not subscribe to the table themselves. Because the table
    ''' field is declared WithEvents, the forwarding follows whichever table is currently assigned
    ''' to it.
    ''' </summary>
    Public Event DefaultAlarmSettingValueChanged(ByVal sender As Object, _
        ByVal e As System.Data.DataColumnChangeEventArgs)
    Public Const THRESHOLD_MIN As Integer = 20
    Public Const THRESHOLD_MAX As Integer = 50

#Region "Properties"
#Region "Declare"
    ''' <summary>
    ''' Path of the INI file. Every INI read and write in this class passes it, and the existence
    ''' check in ReadSetting uses it to choose between loading the file and creating it.
    ''' </summary>
    Protected m_IniFileName As String
    Protected m_IsModify As Boolean
    Protected m_Port As String
    ''' <summary>
    ''' The Baudrate property exposes this as Object so the grid's Integer drop-down values can be
    ''' assigned; the setter converts with CInt.
    ''' </summary>
    Protected m_Baudrate As Integer
    Protected m_Parity As String
    Protected m_DataBits As Short
    Protected m_StopBits As Short
    ''' <summary>
    ''' Stored as Single so fractional values survive. The TimeOutA setter keeps it positive with
    ''' 0.1 as the floor, while TimeOutB is a whole-number Short.
    ''' </summary>
    Protected m_TimeOutA As Single
    Protected m_TimeOutB As Short
    ''' <summary>
    ''' The DEFAULT_ constants serve two purposes. MakeIniFile copies them into the fields when no
    ''' INI file exists, and the DefaultValue attributes on the properties quote them, which lets
    ''' the property grid show non-default values in bold and offer Reset.
    ''' </summary>
    Private Const DEFAULT_PORT As String = "COM1"
    Private Const DEFAULT_BAUDRATE As Integer = 115200
    Private Const DEFAULT_PARITY As String = "EVEN"
    Private Const DEFAULT_DATABITS As Short = 8
    Private Const DEFAULT_STOPBITS As Short = 1
    Private Const DEFAULT_TIMEOUT_A As Single = 10
    Private Const DEFAULT_TIMEOUT_B As Short = 3

    ''' <summary>
    ''' Path read from the INI file. The DataLocation setter accepts only names ending in .MDB, but
    ''' ReadSetting and MakeIniFile assign this field directly and skip that check.
    ''' </summary>
    Protected m_DataLocation As String
    Protected m_CalibrationInterval As Short
    Protected m_BumpTestInterval As Short
    Protected m_DownLoadInterval As Short
    Private Const DEFAULT_CALIBRATION_INTERVAL As Short = 90
    Private Const DEFAULT_BUMP_TEST_INTERVAL As Short = 30
    Private Const DEFAULT_DOWNLOAD_INTERVAL As Short = 1

    ''' <summary>
    ''' Rebuilt from the FontName and FontSize INI keys. WriteIniFile reads its Name and Size, so it
    ''' must be set before any write.
    ''' </summary>
    Protected m_Font As System.Drawing.Font
    Protected m_CylinderWillExpireNotice As Short
    Protected m_ReCalibrationNotice As Short
    ''' <summary>
    ''' Persisted as ARGB integers through ToArgb and Color.FromArgb, so a named colour comes back
    ''' as an equivalent unnamed one. For example, Blue is written as -16776961 and read back as
    ''' that same ARGB value.
    ''' </summary>
    Protected m_TrendColor1 As System.Drawing.Color
    Protected m_TrendColor2 As System.Drawing.Color
    Protected m_TrendColor3 As System.Drawing.Color
    Protected m_TrendColor4 As System.Drawing.Color
    Protected m_Printer As String
    Private Const DEFAULT_CYLINDER_WILL_EXPIRE_NOTICE As Short = 10
    Private Const DEFAULT_RECALIBRATION_NOTICE As Short = 10
    Private Const DEFAULT_TRENDCOLOR1_STRING As String = "Blue"
    Private Const DEFAULT_TRENDCOLOR2_STRING As String = "Green"
    Private Const DEFAULT_TRENDCOLOR3_STRING As String = "Violet"
    Private Const DEFAULT_TRENDCOLOR4_STRING As String = "Orange"

    ''' <summary>
    ''' ReadSetting fills both tables from the database, using the column layouts defined in the
    ''' constructor. WithEvents lets the ColumnChanged handler near the end of the class attach to
    ''' DefaultAlarmSetting and follow it when the property assigns a new table.
    ''' </summary>
    Protected WithEvents m_DefaultAlarmSetting As New DataTable
    Protected WithEvents m_AlarmRefference As New DataTable

    Protected m_AutoCalibration As Boolean
    Protected m_AutoBumpTest As Boolean
    Protected m_CalibrationAfterTestFailure As Boolean
    Protected m_WaitingTimeForAutoProcess As Short
    Protected m_ClearLogAfterStored As Boolean
    Protected m_InquiryInterval As Short
    Protected m_WaitingTimeForAutoPowerOff As Short
    Protected m_MaxRetry As Short
    Protected m_MustReadLogs As Boolean
    Protected m_FlowCheckStartTime As Short
    Protected m_ValveOpenTimeAir As Short
    Protected m_ValveOpenTimeCalibration As Short
    Protected m_ValveOpenTimeBumpTest As Short
    Protected m_ViewEventInAlarmTrend As Boolean
    Protected m_VisibleManagementCode As Boolean
    ''' <summary>
    ''' Paired with the system menu font's name when MakeIniFile builds the default font.
    ''' </summary>
    Private Const DEFAULT_FONT_SIZE As Single = 11.25
    Private Const DEFAULT_AUTO_CALIBRATION As Boolean = False
    Private Const DEFAULT_AUTO_BUMP_TEST As Boolean = False
    Private Const DEFAULT_CALIBRATION_AFTER_TEST_FAILURE As Boolean = True
    Private Const DEFAULT_CLEAR_LOG_AFTER_STORED As Boolean = False
    Private Const DEFAULT_WAITING_TIME_FOR_AUTO_PROCESS As Short = 60
    Private Const DEFAULT_INQUIRY_INTERVAL As Short = 10
    Private Const DEFAULT_WAITING_TIME_FOR_AUTO_POWER_OFF As Short = 3600
    Private Const DEFAULT_MAX_RETRY As Short = 5
    Private Const DEFAULT_MUST_READ_LOGS As Boolean = False
    Private Const DEFAULT_FLOW_CHECK_START_TIME As Short = 20
    Private Const DEFAULT_VALVE_OPEN_TIME_AIR As Short = 45
    Private Const DEFAULT_VALVE_OPEN_TIME_CALIBRATION As Short = 90
    Private Const DEFAULT_VALVE_OPEN_TIME_BUMP_TEST As Short = 30
    Private Const DEFAULT_VIEW_EVENT_IN_ALARAM_TREND As Boolean = False
    Private Const DEFAULT_VISIBLE_MANAGEMENT_CODE As Boolean = False
    Protected m_CradleTimeOutA As Short
    Protected m_CradleTimeOutB As Short
    ''' <summary>
    ''' Becomes a ten-character string of 0 and 1 flags once it passes through the AssignedCradles
    ''' setter; the default sets all ten to 1.
    ''' </summary>
    Protected m_AssignedCradles As String
    Private Const DEFAULT_CRADLE_TIMEOUT_A As Short = 1
    Private Const DEFAULT_CRADLE_TIMEOUT_B As Short = 3
    Private Const DEFAULT_ASSIGNED_CRADLES As String = "1111111111"
    ''' <summary>
    ''' Loaded from the M_RIGHTUSE row whose OBJECT is Password and written back there by
    ''' WriteSetting. WriteIniFile does not include it.
    ''' </summary>
    Protected m_Password As String
    ''' <summary>
    ''' These flags come from the ADMIN column of M_RIGHTUSE, where the text -1 means True.
    ''' WriteSetting stores CInt of the Boolean, which is -1 for True and 0 for False, so a value
    ''' round-trips. The setters tie Solenoid to Cylinder and DeviceParameter to DeviceSensor in
    ''' pairs.
    ''' </summary>
    Protected m_CanSolenoidSetting As Boolean
    Protected m_CanCylinderSetting As Boolean
    Protected m_CanDeviceParameterSetting As Boolean
    Protected m_CanDeviceSensorSetting As Boolean
    Protected m_CanCalibration As Boolean
    Protected m_CanBumpTest As Boolean
    Protected m_VisiblePowerEvent As Boolean
    Protected m_CanDeviceSensorChoice As Boolean
    Private Const DEFAULT_CAN_SOLENOID_SETTING As Boolean = True
    Private Const DEFAULT_CAN_CYLINDER_SETTING As Boolean = True
    Private Const DEFAULT_CAN_DEVICE_PARAMETER_SETTING As Boolean = True
    Private Const DEFAULT_CAN_DEVICE_SENSOR_SETTING As Boolean = True
    Private Const DEFAULT_CAN_CALIBRATION As Boolean = True
    Private Const DEFAULT_CAN_BUMP_TEST As Boolean = True
    Private Const DEFAULT_VISIBLE_POWER_EVENT As Boolean = False
    Private Const DEFAULT_CAN_DEVICE_SENSOR_CHOICE As Boolean = False

    ''' <summary>
    ''' Read from M_RIGHTUSE like the rights flags and copied by Clone. Their properties are hidden
    ''' from the grid and raise no ValueChanged.
    ''' </summary>
    Protected m_frmLog_chkSerialNo As Boolean
    Protected m_frmLog_chkStationID As Boolean
    Protected m_frmLog_chkUserID As Boolean
    Protected m_frmLog_rdbType As Boolean
    Private Const DEFAULT_FRMLOG_CHKSERIALNO As Boolean = True
    Private Const DEFAULT_FRMLOG_CHKSTATIONID As Boolean = False
    Private Const DEFAULT_FRMLOG_CHKUSERID As Boolean = False
    Private Const DEFAULT_FRMLOG_RDBTYPE As Boolean = False

    ''' <summary>
    ''' ReadSetting converts these with CShort even though the fields are Integer, so the INI text
    ''' must fit in a Short; 1000 rows, for example, fits.
    ''' </summary>
    Protected m_LogListMode As Integer
    Protected m_LogListRows As Integer
    Protected m_LogListSaveFile As Boolean
    Private Const DEFAULT_LOGLISTMODE As Integer = 1
    Private Const DEFAULT_LOGLISTROWS_SETTING As Integer = 1000
    Private Const DEFAULT_LOGLISTSAVEFILE As Boolean = True

#End Region
#End Region

#Region "New"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="iniFileName">保存するINIファイル名</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal iniFileName As String)
        ' Records only the INI path and builds empty table schemas. Every other field stays at its
        ' type default (0, False or Nothing) until ReadSetting, MakeIniFile or a setter assigns
        ' it, so WriteIniFile must not run before one of those has set m_Font.
        m_IniFileName = iniFileName

        ' DefaultAlarmSetting carries the alarm levels as formatted strings plus numeric
        ' Threshold, Threshold2 and Digit columns. ReadSetting and WriteSetting both use the
        ' column names given here as keys, so renaming one breaks both.
        Me.m_DefaultAlarmSetting.TableName = "DefaultAlarmSetting"
        Me.m_DefaultAlarmSetting.Clear()
        Me.m_DefaultAlarmSetting.Columns.Add("ID", Type.GetType("System.Int16"))
        Me.m_DefaultAlarmSetting.Columns.Add("Sensor", Type.GetType("System.String"))
        Me.m_DefaultAlarmSetting.Columns.Add("FullScale", Type.GetType("System.String"))
        Me.m_DefaultAlarmSetting.Columns.Add("Unit", Type.GetType("System.String"))
        ' The alarm columns are String because ReadSetting stores DigitToFormat output in them, or
        ' DBNull when the database holds -1. WriteSetting parses them back with CSng.
        Me.m_DefaultAlarmSetting.Columns.Add("1stAlarm", Type.GetType("System.String"))
        Me.m_DefaultAlarmSetting.Columns.Add("2ndAlarm", Type.GetType("System.String"))
        Me.m_DefaultAlarmSetting.Columns.Add("TWAAlarm", Type.GetType("System.String"))
        Me.m_DefaultAlarmSetting.Columns.Add("STELAlarm", Type.GetType("System.String"))
        Me.m_DefaultAlarmSetting.Columns.Add("Concentration", Type.GetType("System.String"))
        Me.m_DefaultAlarmSetting.Columns.Add("Threshold", Type.GetType("System.Single"))
        Me.m_DefaultAlarmSetting.Columns.Add("Threshold2", Type.GetType("System.Single"))
        Me.m_DefaultAlarmSetting.Columns.Add("ZeroChase", Type.GetType("System.Boolean"))
        Me.m_DefaultAlarmSetting.Columns.Add("Digit", Type.GetType("System.Single"))

        ' AlarmRefference has the same alarm columns but no Threshold, Threshold2 or Digit. Its
        ' FullScale and number format come from the matching M_ALARMDEF row.
        Me.m_AlarmRefference.TableName = "AlarmRefference"
        Me.m_AlarmRefference.Clear()
        Me.m_AlarmRefference.Columns.Add("ID", Type.GetType("System.Int16"))
        Me.m_AlarmRefference.Columns.Add("Sensor", Type.GetType("System.String"))
        Me.m_AlarmRefference.Columns.Add("FullScale", Type.GetType("System.String"))
        Me.m_AlarmRefference.Columns.Add("Unit", Type.GetType("System.String"))
        Me.m_AlarmRefference.Columns.Add("1stAlarm", Type.GetType("System.String"))
        Me.m_AlarmRefference.Columns.Add("2ndAlarm", Type.GetType("System.String"))
        Me.m_AlarmRefference.Columns.Add("TWAAlarm", Type.GetType("System.String"))
        Me.m_AlarmRefference.Columns.Add("STELAlarm", Type.GetType("System.String"))
        Me.m_AlarmRefference.Columns.Add("Concentration", Type.GetType("System.String"))
        Me.m_AlarmRefference.Columns.Add("ZeroChase", Type.GetType("System.Boolean"))
    End Sub
#End Region

#Region "Public Function"
#Region "ReadSetting"
    ''' <summary>
    ''' 設定をDBとINIファイルから読み込み、(0:成功、-2:ファイル構造が不正)を返す
    ''' </summary>
    Public Function ReadSetting() As Integer

        'DB接続用
        Dim sqlDb As OleDbCon = Nothing
        ' Returns 0 on success and -2 as soon as a required INI key is missing, leaving earlier
        ' fields updated and later ones untouched. The database part runs first, so the alarm
        ' tables and rights are refreshed even when the INI part then fails. Exceptions from the
        ' database, or from CInt, CShort and CSng on non-numeric INI text, are not caught here and
        ' reach the caller.
        Dim sql As String
        Dim reader As OleDb.OleDbDataReader
        Dim row As DataRow
        Dim key As String
        ' This Try has no Catch, so any database error propagates to the caller, but Finally still
        ' disconnects first.
        Try
            'DB接続
            sqlDb = New OleDbCon(g_SysDataLocation, "<DB_PASSWORD>", 1000, 10)
            'GetSqlData
            Me.m_DefaultAlarmSetting.Clear()
            ' Column positions matter below: 3 to 6 are the four alarm levels, 7 is concentration,
            ' 8 and 9 are thresholds, 10 is full scale, 11 is the DIGIT value used to format the
            ' others, and 12 is the zero-chase flag.
            sql = "SELECT MD.ID, MD.SENSOR, MD.UNIT, MD.ALARM1, MD.ALARM2,"
            sql += " MD.TWA, MD.STEL, MD.CONCENTRATION, MD.THRESHOLD, MD.THRESHOLD2,"
            sql += " MD.FULLSCALE, MD.DIGIT, MD.ZERO_CHASE"
            sql += " FROM M_ALARMDEF AS MD"
            sql += " ORDER BY MD.ID"
            reader = sqlDb.SelectSql(sql)
            ' ORDER BY ID puts the table rows in ID order, which is the order WriteSetting later
            ' walks them.
            Do While reader.Read
                row = Me.m_DefaultAlarmSetting.NewRow
                row("ID") = reader.GetValue(0)
                row("Sensor") = reader.GetValue(1)
                row("Unit") = reader.GetValue(2)
                ' -1 in an alarm column marks an unset level. It becomes DBNull here, and
                ' WriteSetting turns DBNull back into -1, so an unset alarm stays unset through a
                ' save.
                If reader.GetValue(3) = -1 Then
                    row("1stAlarm") = DBNull.Value
                Else
                    ' The stored number and the row's DIGIT go through g_ClsOther.DigitToFormat,
                    ' and the returned text is kept. The table therefore holds display strings,
                    ' not numbers, for these columns.
                    row("1stAlarm") = g_ClsOther.DigitToFormat(CSng(reader.GetValue(3)), CSng(reader.GetValue(11)))
                End If
                If reader.GetValue(4) = -1 Then
                    row("2ndAlarm") = DBNull.Value
                Else
                    row("2ndAlarm") = g_ClsOther.DigitToFormat(CSng(reader.GetValue(4)), CSng(reader.GetValue(11)))
                End If
                If reader.GetValue(5) = -1 Then
                    row("TWAAlarm") = DBNull.Value
                Else
                    row("TWAAlarm") = g_ClsOther.DigitToFormat(CSng(reader.GetValue(5)), CSng(reader.GetValue(11)))
                End If
                If reader.GetValue(6) = -1 Then
                    row("STELAlarm") = DBNull.Value
                Else
                    row("STELAlarm") = g_ClsOther.DigitToFormat(CSng(reader.GetValue(6)), CSng(reader.GetValue(11)))
                End If
                row("Concentration") = g_ClsOther.DigitToFormat(CSng(reader.GetValue(7)), CSng(reader.GetValue(11)))
                ' Thresholds and Digit are copied unformatted into their Single columns.
                row("Threshold") = reader.GetValue(8)
                row("Threshold2") = reader.GetValue(9)
                row("FullScale") = g_ClsOther.DigitToFormat(CSng(reader.GetValue(10)), CSng(reader.GetValue(11)))
                row("Digit") = reader.GetValue(11)
                row("ZeroChase") = reader.GetValue(12)
                Me.m_DefaultAlarmSetting.Rows.Add(row)
            Loop
            reader.Close()
            ' AcceptChanges marks every loaded row Unchanged. WriteSetting writes only rows whose
            ' RowState is Modified, so it sees just the edits made after this load. Without this
            ' call the loaded rows would stay Added, edits would not change that state, and
            ' nothing would ever be written.
            Me.m_DefaultAlarmSetting.AcceptChanges()

            ' The comma join with WHERE MR.ID = MD.ID keeps only reference rows that have a
            ' definition row, and takes DIGIT and FULLSCALE from that definition.
            Me.m_AlarmRefference.Clear()
            sql = "SELECT MR.ID, MR.SENSOR, MR.UNIT, MR.ALARM1, MR.ALARM2,"
            sql += " MR.TWA, MR.STEL,"
            sql += " MR.CONCENTRATION, MD.DIGIT, MR.ZERO_CHASE, MD.FULLSCALE"
            sql += " FROM M_ALARMREF AS MR, M_ALARMDEF AS MD"
            sql += " WHERE MR.ID = MD.ID"
            sql += " ORDER BY MR.ID"
            reader = sqlDb.SelectSql(sql)
            Do While reader.Read
                row = Me.m_AlarmRefference.NewRow
                row("ID") = reader.GetValue(0)
                row("Sensor") = reader.GetValue(1)
                ' In this query DIGIT is column 8 and FULLSCALE column 10, which differs from the
                ' previous query because of this SELECT's order.
                row("FullScale") = g_ClsOther.DigitToFormat(CSng(reader.GetValue(10)), CSng(reader.GetValue(8)))
                row("Unit") = reader.GetValue(2)
                If reader.GetValue(3) = -1 Then
                    row("1stAlarm") = DBNull.Value
                Else
                    row("1stAlarm") = g_ClsOther.DigitToFormat(CSng(reader.GetValue(3)), CSng(reader.GetValue(8)))
                End If
                If reader.GetValue(4) = -1 Then
                    row("2ndAlarm") = DBNull.Value
                Else
                    row("2ndAlarm") = g_ClsOther.DigitToFormat(CSng(reader.GetValue(4)), CSng(reader.GetValue(8)))
                End If
                If reader.GetValue(5) = -1 Then
                    row("TWAAlarm") = DBNull.Value
                Else
                    row("TWAAlarm") = g_ClsOther.DigitToFormat(CSng(reader.GetValue(5)), CSng(reader.GetValue(8)))
                End If
                If reader.GetValue(6) = -1 Then
                    row("STELAlarm") = DBNull.Value
                Else
                    row("STELAlarm") = g_ClsOther.DigitToFormat(CSng(reader.GetValue(6)), CSng(reader.GetValue(8)))
                End If
                row("Concentration") = g_ClsOther.DigitToFormat(CSng(reader.GetValue(7)), CSng(reader.GetValue(8)))
                row("ZeroChase") = reader.GetValue(9)
                Me.m_AlarmRefference.Rows.Add(row)
            Loop
            reader.Close()
            ' Accepted like the defaults table. WriteSetting does not write this table, so its row
            ' states drive no update.
            Me.m_AlarmRefference.AcceptChanges()

            ' M_RIGHTUSE works as a key/value table: OBJECT names the setting and ADMIN holds its
            ' value. Keys not listed below are ignored, and a key with no row leaves its field as
            ' it was, which is False for a fresh instance.
            sql = "SELECT MR.OBJECT, MR.ADMIN"
            sql += " FROM M_RIGHTUSE AS MR"
            reader = sqlDb.SelectSql(sql)
            Do While reader.Read
                key = reader.GetValue(0)
                If key = "Password" Then
                    Me.m_Password = g_ClsStringHandler.DBNull2NullStr(reader.GetValue(1))
                ElseIf key = "CanSolenoidSetting" Then
                    ' Only an ADMIN value equal to -1 yields True; 0 or any other value yields
                    ' False. IIf evaluates both branches, which does no harm here because both are
                    ' constants.
                    Me.m_CanSolenoidSetting = IIf(reader.GetValue(1) = "-1", True, False)
                ElseIf key = "CanCylinderSetting" Then
                    Me.m_CanCylinderSetting = IIf(reader.GetValue(1) = "-1", True, False)
                ElseIf key = "CanDeviceParameterSetting" Then
                    Me.m_CanDeviceParameterSetting = IIf(reader.GetValue(1) = "-1", True, False)
                ElseIf key = "CanDeviceSensorChoice" Then
                    Me.m_CanDeviceSensorChoice = IIf(reader.GetValue(1) = "-1", True, False)
                ElseIf key = "CanDeviceSensorSetting" Then
                    Me.m_CanDeviceSensorSetting = IIf(reader.GetValue(1) = "-1", True, False)
                ElseIf key = "CanCalibration" Then
                    Me.m_CanCalibration = IIf(reader.GetValue(1) = "-1", True, False)
                ElseIf key = "CanBumpTest" Then
                    Me.m_CanBumpTest = IIf(reader.GetValue(1) = "-1", True, False)
                ElseIf key = "VisiblePowerEvent" Then
                    Me.m_VisiblePowerEvent = IIf(reader.GetValue(1) = "-1", True, False)
                ElseIf key = "frmLog_chkSerialNo" Then
                    Me.m_frmLog_chkSerialNo = IIf(reader.GetValue(1) = "-1", True, False)
                ElseIf key = "frmLog_chkStationID" Then
                    Me.m_frmLog_chkStationID = IIf(reader.GetValue(1) = "-1", True, False)
                ElseIf key = "frmLog_chkUserID" Then
                    Me.m_frmLog_chkUserID = IIf(reader.GetValue(1) = "-1", True, False)
                ElseIf key = "frmLog_rdbType" Then
                    Me.m_frmLog_rdbType = IIf(reader.GetValue(1) = "-1", True, False)
                End If
            Loop
            reader.Close()
        Finally
            ' Disconnect runs whether the reads finished or threw.
            If sqlDb IsNot Nothing Then
                sqlDb.Disconnect()
                sqlDb = Nothing
            End If
        End Try

        Dim ini As IniFile

        ' With no INI file, MakeIniFile fills the INI-backed fields with defaults and writes a new
        ' file, and the method reports success without parsing anything. The database values
        ' loaded above are kept.
        If System.IO.File.Exists(Me.m_IniFileName) = False Then
            MakeIniFile()
            Return 0
        End If

        ini = New IniFile

        'Communicationの値の読み込み
        Me.m_Port = ini.ReadValueFromIniFile("Communication", "Port", "", Me.m_IniFileName)
        ' Each required key is read with a fallback it can never legitimately hold, either an
        ' empty string or -1, so getting the fallback back means the key is missing and the method
        ' returns -2. For example, a file lacking Parity leaves Port and Baudrate updated, Parity
        ' empty, and DataBits onward unchanged.
        If Me.m_Port = "" Then Return -2
        ' CInt on text such as abc throws InvalidCastException instead of leading to -2.
        Me.m_Baudrate = CInt(ini.ReadValueFromIniFile("Communication", "Baudrate", "-1", Me.m_IniFileName))
        If Me.m_Baudrate = -1 Then Return -2
        Me.m_Parity = ini.ReadValueFromIniFile("Communication", "Parity", "", Me.m_IniFileName)
        If Me.m_Parity = "" Then Return -2
        Me.m_DataBits = CShort(ini.ReadValueFromIniFile("Communication", "DataBits", "-1", Me.m_IniFileName))
        If Me.m_DataBits = -1 Then Return -2
        Me.m_StopBits = CShort(ini.ReadValueFromIniFile("Communication", "StopBits", "-1", Me.m_IniFileName))
        If Me.m_StopBits = -1 Then Return -2
        ' TimeOutA is Single, so a value such as the setter's 0.1 floor, written with CStr, reads
        ' back unchanged under the same culture.
        Me.m_TimeOutA = CSng(ini.ReadValueFromIniFile("Communication", "TimeOutA", "-1", Me.m_IniFileName))
        If Me.m_TimeOutA = -1 Then Return -2
        Me.m_TimeOutB = CShort(ini.ReadValueFromIniFile("Communication", "TimeOutB", "-1", Me.m_IniFileName))
        If Me.m_TimeOutB = -1 Then Return -2

        'DatabaseLocationの値の読み込み
        Me.m_DataLocation = ini.ReadValueFromIniFile("DatabaseLocation", "DataLocation", "", Me.m_IniFileName)
        ' Assigned straight to the field, so the .MDB check in the DataLocation setter does not
        ' apply to values from the file.
        If Me.m_DataLocation = "" Then Return -2

        'IntervalSettingの値の読み込み
        Me.m_CalibrationInterval = CShort(ini.ReadValueFromIniFile("IntervalSetting", "CalibrationInterval", "-1", Me.m_IniFileName))
        If Me.m_CalibrationInterval = -1 Then Return -2
        Me.m_BumpTestInterval = CShort(ini.ReadValueFromIniFile("IntervalSetting", "BumpTestInterval", "-1", Me.m_IniFileName))
        If Me.m_BumpTestInterval = -1 Then Return -2
        Me.m_DownLoadInterval = CShort(ini.ReadValueFromIniFile("IntervalSetting", "DownLoadInterval", "-1", Me.m_IniFileName))
        If Me.m_DownLoadInterval = -1 Then Return -2

        'DisplaySettingの読み込み
        Dim argb As Integer
        Dim fontName As String
        Dim fontSize As Single

        fontName = ini.ReadValueFromIniFile("DisplaySetting", "FontName", "", Me.m_IniFileName)
        ' The font needs both a name and a size; New Font runs only after both keys pass. The
        ' style is not stored, so the result is a regular font.
        If fontName = "" Then Return -2
        fontSize = CSng(ini.ReadValueFromIniFile("DisplaySetting", "FontSize", "-1", Me.m_IniFileName))
        If fontSize = -1 Then Return -2
        Me.m_Font = New Font(fontName, fontSize)

        'CylinderWillExpireNotice
        Me.m_CylinderWillExpireNotice = CShort(ini.ReadValueFromIniFile("DisplaySetting", "CylinderWillExpireNotice", "-1", Me.m_IniFileName))
        If Me.m_CylinderWillExpireNotice = -1 Then Return -2
        'ReCalibrationNotice
        Me.m_ReCalibrationNotice = CShort(ini.ReadValueFromIniFile("DisplaySetting", "ReCalibrationNotice", "-1", Me.m_IniFileName))
        If Me.m_ReCalibrationNotice = -1 Then Return -2
        'TrendColor1
        argb = CInt(ini.ReadValueFromIniFile("DisplaySetting", "TrendColor1", "0", Me.m_IniFileName))
        ' 0 is the missing-key fallback for colours, so a stored ARGB of 0, fully transparent
        ' black, is also treated as missing.
        If argb = 0 Then Return -2
        Me.m_TrendColor1 = Color.FromArgb(argb)
        'TrendColor2
        argb = CInt(ini.ReadValueFromIniFile("DisplaySetting", "TrendColor2", "0", Me.m_IniFileName))
        If argb = 0 Then Return -2
        Me.m_TrendColor2 = Color.FromArgb(argb)
        'TrendColor3
        argb = CInt(ini.ReadValueFromIniFile("DisplaySetting", "TrendColor3", "0", Me.m_IniFileName))
        If argb = 0 Then Return -2
        Me.m_TrendColor3 = Color.FromArgb(argb)
        'TrendColor4
        argb = CInt(ini.ReadValueFromIniFile("DisplaySetting", "TrendColor4", "0", Me.m_IniFileName))
        If argb = 0 Then Return -2
        Me.m_TrendColor4 = Color.FromArgb(argb)
        'Printer
        Me.m_Printer = ini.ReadValueFromIniFile("DisplaySetting", "Printer", "", Me.m_IniFileName)


        'ParameterSettingの読み込み
        Dim dataString1, dataString2, dataString3 As String
        Dim dataString4, dataString5 As String

        dataString1 = ini.ReadValueFromIniFile("ParameterSetting", "AutoCalibration", "", Me.m_IniFileName)
        ' Flags accept TRUE or FALSE in any letter case, matching the True and False text that
        ' Boolean.ToString produces in WriteIniFile. An empty or any other value returns -2.
        If dataString1.ToUpper = "TRUE" Then
            Me.m_AutoCalibration = True
        ElseIf dataString1.ToUpper = "FALSE" Then
            Me.m_AutoCalibration = False
        Else
            Return -2
        End If
        dataString1 = ini.ReadValueFromIniFile("ParameterSetting", "AutoBumpTest", "", Me.m_IniFileName)
        If dataString1.ToUpper = "TRUE" Then
            Me.m_AutoBumpTest = True
        ElseIf dataString1.ToUpper = "FALSE" Then
            Me.m_AutoBumpTest = False
        Else
            Return -2
        End If
        dataString1 = ini.ReadValueFromIniFile("ParameterSetting", "CalibrationAfterTestFailure", "", Me.m_IniFileName)
        If dataString1.ToUpper = "TRUE" Then
            Me.m_CalibrationAfterTestFailure = True
        ElseIf dataString1.ToUpper = "FALSE" Then
            Me.m_CalibrationAfterTestFailure = False
        Else
            Return -2
        End If
        dataString1 = ini.ReadValueFromIniFile("ParameterSetting", "ClearLogAfterStored", "", Me.m_IniFileName)
        If dataString1.ToUpper = "TRUE" Then
            Me.m_ClearLogAfterStored = True
        ElseIf dataString1.ToUpper = "FALSE" Then
            Me.m_ClearLogAfterStored = False
        Else
            Return -2
        End If
        Me.m_WaitingTimeForAutoProcess = CShort(ini.ReadValueFromIniFile("ParameterSetting", "WaitingTimeForAutoProcess", "-1", Me.m_IniFileName))
        ' Read without the setter's Math.Abs, so a negative number in the file other than -1 is
        ' kept as it is. Only -1 itself counts as missing.
        If Me.m_WaitingTimeForAutoProcess = -1 Then Return -2
        Me.m_InquiryInterval = CShort(ini.ReadValueFromIniFile("ParameterSetting", "InquiryInterval", "-1", Me.m_IniFileName))
        If Me.m_InquiryInterval = -1 Then Return -2
        Me.m_WaitingTimeForAutoPowerOff = CShort(ini.ReadValueFromIniFile("ParameterSetting", "WaitingTimeForAutoPowerOff", "-1", Me.m_IniFileName))
        If Me.m_WaitingTimeForAutoPowerOff = -1 Then Return -2
        Me.m_MaxRetry = CShort(ini.ReadValueFromIniFile("ParameterSetting", "MaxRetry", "-1", Me.m_IniFileName))
        If Me.m_MaxRetry = -1 Then Return -2

        dataString1 = ini.ReadValueFromIniFile("ParameterSetting", "MustReadLogs", "", Me.m_IniFileName)
        If dataString1.ToUpper = "TRUE" Then
            Me.m_MustReadLogs = True
        ElseIf dataString1.ToUpper = "FALSE" Then
            Me.m_MustReadLogs = False
        Else
            Return -2
        End If
        ' These three keys fall back to the defaults 20, 45 and 30 instead of -1, so a file
        ' without them still loads. ValveOpenTimeCalibration stays required.
        Me.m_FlowCheckStartTime = CShort(ini.ReadValueFromIniFile("ParameterSetting", "FlowCheckStartTime", "20", Me.m_IniFileName))
        Me.m_ValveOpenTimeAir = CShort(ini.ReadValueFromIniFile("ParameterSetting", "ValveOpenTimeAir", "45", Me.m_IniFileName))
        Me.m_ValveOpenTimeCalibration = CShort(ini.ReadValueFromIniFile("ParameterSetting", "ValveOpenTimeCalibration", "-1", Me.m_IniFileName))
        If Me.m_ValveOpenTimeCalibration = -1 Then Return -2
        Me.m_ValveOpenTimeBumpTest = CShort(ini.ReadValueFromIniFile("ParameterSetting", "ValveOpenTimeBumpTest", "30", Me.m_IniFileName))
        dataString1 = ini.ReadValueFromIniFile("ParameterSetting", "ViewEventInAlarmTrend", "", Me.m_IniFileName)
        If dataString1.ToUpper = "TRUE" Then
            Me.m_ViewEventInAlarmTrend = True
        ElseIf dataString1.ToUpper = "FALSE" Then
            Me.m_ViewEventInAlarmTrend = False
        Else
            Return -2
        End If
        dataString1 = ini.ReadValueFromIniFile("ParameterSetting", "VisibleManagementCode", "", Me.m_IniFileName)
        If dataString1.ToUpper = "TRUE" Then
            Me.m_VisibleManagementCode = True
        ElseIf dataString1.ToUpper = "FALSE" Then
            Me.m_VisibleManagementCode = False
        Else
            Return -2
        End If

        'StationSettingの読み込み
        Me.m_CradleTimeOutA = CShort(CSng(ini.ReadValueFromIniFile("StationSetting", "CradleTimeOutA", "-1", Me.m_IniFileName)))
        ' The values above go through CSng before CShort, so text with a decimal point is accepted
        ' and rounded. CShort rounds halves to even, so 1.5 becomes 2 and 2.5 also becomes 2.
        If Me.m_CradleTimeOutA = -1 Then Return -2
        Me.m_CradleTimeOutB = CShort(CSng(ini.ReadValueFromIniFile("StationSetting", "CradleTimeOutB", "-1", Me.m_IniFileName)))
        If Me.m_CradleTimeOutB = -1 Then Return -2
        ' Stored raw, so a string the AssignedCradles setter would have normalized, such as one
        ' shorter than ten characters, keeps its form until it is set through the property.
        Me.m_AssignedCradles = ini.ReadValueFromIniFile("StationSetting", "AssignedCradles", "", Me.m_IniFileName)
        If Me.m_AssignedCradles = "" Then Return -2

        'LoListの読み込み
        Me.m_LogListMode = CShort(ini.ReadValueFromIniFile("LogList", "LogListMode", "-1", Me.m_IniFileName))
        If Me.m_LogListMode = -1 Then Return -2
        Me.m_LogListRows = CShort(ini.ReadValueFromIniFile("LogList", "LogListRows", "-1", Me.m_IniFileName))
        If Me.m_LogListRows = -1 Then Return -2
        ' Same TRUE or FALSE rule as the parameter flags.
        dataString5 = ini.ReadValueFromIniFile("LogList", "LogListSaveFile", "", Me.m_IniFileName)
        If dataString5.ToUpper = "TRUE" Then
            Me.m_LogListSaveFile = True
        ElseIf dataString5.ToUpper = "FALSE" Then
            Me.m_LogListSaveFile = False
        Else
            Return -2
        End If

        ' Reached only after every required key has parsed. Printer is the one value allowed to be
        ' empty.
        Return 0
    End Function
#End Region

#Region "WriteSetting"
    ''' <summary>
    ''' 設定をDBとINIファイルに書き込む
    ''' </summary>
    Public Function WriteSetting() As Integer

        'Cursorを砂時計にする
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        'DB接続用
        Dim sqlDb As OleDbCon = Nothing
        ' Returns -1 after rolling back and logging when any database statement fails. Otherwise
        ' it commits, rewrites the INI file and returns 0. The INI write happens only after a
        ' successful commit and lies outside the transaction, so an error there leaves the
        ' committed database changes in place. The wait cursor set above is not restored in this
        ' method.
        Dim iRec As Integer

        Dim sql As String
        Try     'DB接続が確立できていたらfinallyブロックを実行、したくなかったらtry~finallyは使わない
            'DB接続
            sqlDb = New OleDbCon(g_SysDataLocation, "<DB_PASSWORD>", 1000, 10)

            'トランザクション開始
            sqlDb.BeginTrans()

            Try 'DB伝搬は完璧にしたいので、今回はエラーが発生した時はDBをRollbackする
                'DefaultAlarmSettingの書き込み
                For Each dr As DataRow In Me.m_DefaultAlarmSetting.Rows
                    ' Only Modified rows produce an UPDATE; Added and Deleted rows are skipped. No
                    ' AcceptChanges follows, so rows stay Modified and a later call writes them
                    ' again.
                    If dr.RowState = DataRowState.Modified Then
                        sql = "UPDATE M_ALARMDEF"
                        sql += " SET"
                        ' DBNull goes back to the -1 value ReadSetting recognizes. A set value is
                        ' parsed from its formatted text with CSng, so the text must be numeric in
                        ' the current culture.
                        If dr("1stAlarm") IsNot DBNull.Value Then
                            sql += " ALARM1 = " & sqlDb.Val2SqlStr(CSng(dr("1stAlarm")))
                        Else
                            sql += " ALARM1 = " & sqlDb.Val2SqlStr(-1)
                        End If
                        If dr("2ndAlarm") IsNot DBNull.Value Then
                            sql += " ,ALARM2 = " & sqlDb.Val2SqlStr(CSng(dr("2ndAlarm")))
                        Else
                            sql += " ,ALARM2 = " & sqlDb.Val2SqlStr(-1)
                        End If
                        If dr("TWAAlarm") IsNot DBNull.Value Then
                            sql += " ,TWA = " & sqlDb.Val2SqlStr(CSng(dr("TWAAlarm")))
                        Else
                            sql += " ,TWA = " & sqlDb.Val2SqlStr(-1)
                        End If
                        If dr("STELAlarm") IsNot DBNull.Value Then
                            sql += " ,STEL = " & sqlDb.Val2SqlStr(CSng(dr("STELAlarm")))
                        Else
                            sql += " ,STEL = " & sqlDb.Val2SqlStr(-1)
                        End If
                        ' Concentration has no -1 value for unset, so a DBNull here makes CSng
                        ' throw, and the whole transaction rolls back.
                        sql += " ,CONCENTRATION = " & sqlDb.Val2SqlStr(CSng(dr("Concentration")))
                        sql += " ,THRESHOLD = " & sqlDb.Val2SqlStr(dr("Threshold"))
                        sql += " ,THRESHOLD2 = " & sqlDb.Val2SqlStr(dr("Threshold2"))
                        sql += " ,ZERO_CHASE = " & sqlDb.Val2SqlStr(dr("ZeroChase"))
                        ' The row is matched on ID. Sensor, Unit, FullScale and Digit are not part
                        ' of the update.
                        sql &= " WHERE ID = " & dr("ID")
                        sqlDb.ExecuteSql(sql)
                    End If
                Next
                'M_RIGHTUSEの書き込み
                sql = "UPDATE M_RIGHTUSE"
                sql += " SET"
                ' Each right is one UPDATE keyed by its OBJECT name. The affected-row count is not
                ' checked for these, so a missing row simply stays missing.
                sql += " ADMIN = " & sqlDb.Val2SqlStr(Me.m_Password)
                sql += " WHERE OBJECT = 'Password'"
                sqlDb.ExecuteSql(sql)

                sql = "UPDATE M_RIGHTUSE"
                sql += " SET"
                ' CInt of a Boolean is -1 for True and 0 for False, the same -1 that ReadSetting
                ' maps back to True.
                sql += " ADMIN = " & sqlDb.Val2SqlStr(CInt(Me.m_CanSolenoidSetting))
                sql += " WHERE OBJECT = 'CanSolenoidSetting'"
                sqlDb.ExecuteSql(sql)

                sql = "UPDATE M_RIGHTUSE"
                sql += " SET"
                sql += " ADMIN = " & sqlDb.Val2SqlStr(CInt(Me.m_CanCylinderSetting))
                sql += " WHERE OBJECT = 'CanCylinderSetting'"
                sqlDb.ExecuteSql(sql)


                sql = "UPDATE M_RIGHTUSE"
                sql += " SET"
                sql += " ADMIN = " & sqlDb.Val2SqlStr(CInt(Me.m_CanDeviceParameterSetting))
                sql += " WHERE OBJECT = 'CanDeviceParameterSetting'"
                sqlDb.ExecuteSql(sql)

                sql = "UPDATE M_RIGHTUSE"
                sql += " SET"
                sql += " ADMIN = " & sqlDb.Val2SqlStr(CInt(Me.m_CanDeviceSensorSetting))
                sql += " WHERE OBJECT = 'CanDeviceSensorSetting'"
                sqlDb.ExecuteSql(sql)

                sql = "UPDATE M_RIGHTUSE"
                sql += " SET"
                sql += " ADMIN = " & sqlDb.Val2SqlStr(CInt(Me.m_CanCalibration))
                sql += " WHERE OBJECT = 'CanCalibration'"
                sqlDb.ExecuteSql(sql)

                sql = "UPDATE M_RIGHTUSE"
                sql += " SET"
                sql += " ADMIN = " & sqlDb.Val2SqlStr(CInt(Me.m_CanBumpTest))
                sql += " WHERE OBJECT = 'CanBumpTest'"
                sqlDb.ExecuteSql(sql)

                sql = "UPDATE M_RIGHTUSE"
                sql += " SET"
                sql += " ADMIN = " & sqlDb.Val2SqlStr(CInt(Me.m_VisiblePowerEvent))
                sql += " WHERE OBJECT = 'VisiblePowerEvent'"
                sqlDb.ExecuteSql(sql)

                sql = "UPDATE M_RIGHTUSE"
                sql += " SET"
                sql += " ADMIN = " & sqlDb.Val2SqlStr(CInt(Me.m_CanDeviceSensorChoice))
                sql += " WHERE OBJECT = 'CanDeviceSensorChoice'"
                iRec = sqlDb.ExecuteSql(sql)
                ' The ExecuteSql result is treated as the number of affected rows. A result of 0
                ' means no CanDeviceSensorChoice row exists, so the INSERT below creates one and
                ' the flag persists.
                If iRec = 0 Then
                    ' OBJECT is bracketed in the column list; ADMIN gets the same -1 or 0 value
                    ' the update used.
                    sql = "INSERT INTO M_RIGHTUSE (ADMIN, [OBJECT]) VALUES "
                    sql += "(" & sqlDb.Val2SqlStr(CInt(Me.m_CanDeviceSensorChoice))
                    sql += " , 'CanDeviceSensorChoice')"
                    sqlDb.ExecuteSql(sql)
                End If

                ' Commit follows the last statement, so the alarm rows and rights are saved
                ' together or not at all.
                sqlDb.CommitTrans()
            Catch ex As Exception
                ' The message and stack trace go to the application log in RELEASE mode before the
                ' rollback.
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

                'ロールバック
                sqlDb.RollbackTrans()
                Return -1
            End Try
        Finally
            If sqlDb IsNot Nothing Then
                sqlDb.Disconnect()
            End If
        End Try

        Me.WriteIniFile()
        Return 0
    End Function
#End Region

    ''' <summary>
    ''' 既定値を設定してINIファイルを作成する
    ''' </summary>
    Private Sub MakeIniFile()
        'Communicationの初期化
        Me.m_Port = DEFAULT_PORT
        ' Resets the INI-backed fields to the DEFAULT_ constants and then writes the file. The
        ' alarm tables, password and rights loaded from the database are left as they are.
        ' ReadSetting calls this when the INI file does not exist.
        Me.m_Baudrate = DEFAULT_BAUDRATE
        Me.m_Parity = DEFAULT_PARITY
        Me.m_DataBits = DEFAULT_DATABITS
        Me.m_StopBits = DEFAULT_STOPBITS
        Me.m_TimeOutA = DEFAULT_TIMEOUT_A
        Me.m_TimeOutB = DEFAULT_TIMEOUT_B

        'DatabaseLocationの初期化
        Me.m_DataLocation = g_DefLogDataLocation

        'IntervalSettingの初期化
        Me.m_CalibrationInterval = DEFAULT_CALIBRATION_INTERVAL
        Me.m_BumpTestInterval = DEFAULT_BUMP_TEST_INTERVAL
        Me.m_DownLoadInterval = DEFAULT_DOWNLOAD_INTERVAL

        'DisplaySettingの初期化
        Me.m_Font = New Font(SystemInformation.MenuFont.Name, DEFAULT_FONT_SIZE)
        ' The font set above takes its name from the system menu font, so the default face depends
        ' on the machine, while the size is fixed at 11.25.
        Me.m_CylinderWillExpireNotice = DEFAULT_CYLINDER_WILL_EXPIRE_NOTICE
        Me.m_ReCalibrationNotice = DEFAULT_RECALIBRATION_NOTICE
        ' Colours are created by name here and turned into ARGB integers when WriteIniFile saves
        ' them.
        Me.m_TrendColor1 = Color.FromName(DEFAULT_TRENDCOLOR1_STRING)
        Me.m_TrendColor2 = Color.FromName(DEFAULT_TRENDCOLOR2_STRING)
        Me.m_TrendColor3 = Color.FromName(DEFAULT_TRENDCOLOR3_STRING)
        Me.m_TrendColor4 = Color.FromName(DEFAULT_TRENDCOLOR4_STRING)
        ' Printer starts empty, which ReadSetting accepts.
        Me.m_Printer = ""

        ' ParameterSettingの初期化
        Me.m_AutoCalibration = DEFAULT_AUTO_CALIBRATION
        Me.m_AutoBumpTest = DEFAULT_AUTO_BUMP_TEST
        Me.m_CalibrationAfterTestFailure = DEFAULT_CALIBRATION_AFTER_TEST_FAILURE
        Me.m_ClearLogAfterStored = DEFAULT_CLEAR_LOG_AFTER_STORED
        Me.m_WaitingTimeForAutoProcess = DEFAULT_WAITING_TIME_FOR_AUTO_PROCESS
        Me.m_InquiryInterval = DEFAULT_INQUIRY_INTERVAL
        Me.m_WaitingTimeForAutoPowerOff = DEFAULT_WAITING_TIME_FOR_AUTO_POWER_OFF
        Me.m_MaxRetry = DEFAULT_MAX_RETRY
        Me.m_MustReadLogs = DEFAULT_MUST_READ_LOGS
        Me.m_FlowCheckStartTime = DEFAULT_FLOW_CHECK_START_TIME
        Me.m_ValveOpenTimeAir = DEFAULT_VALVE_OPEN_TIME_AIR
        Me.m_ValveOpenTimeCalibration = DEFAULT_VALVE_OPEN_TIME_CALIBRATION
        Me.m_ValveOpenTimeBumpTest = DEFAULT_VALVE_OPEN_TIME_BUMP_TEST
        Me.m_ViewEventInAlarmTrend = DEFAULT_VIEW_EVENT_IN_ALARAM_TREND
        Me.m_VisibleManagementCode = DEFAULT_VISIBLE_MANAGEMENT_CODE

        ' StationSettingの初期化
        Me.m_CradleTimeOutA = DEFAULT_CRADLE_TIMEOUT_A
        Me.m_CradleTimeOutB = DEFAULT_CRADLE_TIMEOUT_B
        ' Ten ones, the same length the AssignedCradles setter produces.
        Me.m_AssignedCradles = DEFAULT_ASSIGNED_CRADLES

        'LoListの初期化
        Me.m_LogListMode = DEFAULT_LOGLISTMODE
        Me.m_LogListRows = DEFAULT_LOGLISTROWS_SETTING
        Me.m_LogListSaveFile = DEFAULT_LOGLISTSAVEFILE

        ' ファイルに書き出す
        Me.WriteIniFile()
    End Sub

    ''' <summary>
    ''' INIファイルに書き込む
    ''' </summary>
    Private Sub WriteIniFile()
        ' Writes every key ReadSetting requires, in the same sections, so a file produced here
        ' reads back with 0. Numbers go through CStr, which ReadSetting's CSng and CShort parse
        ' back under the same culture, and flags become True or False. m_Font must already be set,
        ' because its Name and Size are read.
        Dim ini As New IniFile

        ini.WriteValueToIniFile("Communication", "Port", Me.m_Port, Me.m_IniFileName)
        ini.WriteValueToIniFile("Communication", "Baudrate", CStr(Me.m_Baudrate), Me.m_IniFileName)
        ini.WriteValueToIniFile("Communication", "Parity", Me.m_Parity, Me.m_IniFileName)
        ini.WriteValueToIniFile("Communication", "DataBits", CStr(Me.m_DataBits), Me.m_IniFileName)
        ini.WriteValueToIniFile("Communication", "StopBits", CStr(Me.m_StopBits), Me.m_IniFileName)
        ini.WriteValueToIniFile("Communication", "TimeOutA", CStr(Me.m_TimeOutA), Me.m_IniFileName)
        ini.WriteValueToIniFile("Communication", "TimeOutB", CStr(Me.m_TimeOutB), Me.m_IniFileName)


        ini.WriteValueToIniFile("DatabaseLocation", "DataLocation", Me.m_DataLocation, Me.m_IniFileName)

        ini.WriteValueToIniFile("IntervalSetting", "CalibrationInterval", CStr(Me.m_CalibrationInterval), Me.m_IniFileName)
        ini.WriteValueToIniFile("IntervalSetting", "BumpTestInterval", CStr(Me.m_BumpTestInterval), Me.m_IniFileName)
        ini.WriteValueToIniFile("IntervalSetting", "DownLoadInterval", CStr(Me.m_DownLoadInterval), Me.m_IniFileName)

        ' The font is split into name and size only. Style is not saved, so a bold font reloads as
        ' regular.
        ini.WriteValueToIniFile("DisplaySetting", "FontName", Me.m_Font.Name, Me.m_IniFileName)
        ini.WriteValueToIniFile("DisplaySetting", "FontSize", CStr(Me.m_Font.Size), Me.m_IniFileName)
        ini.WriteValueToIniFile("DisplaySetting", "CylinderWillExpireNotice", CStr(Me.m_CylinderWillExpireNotice), Me.m_IniFileName)
        ini.WriteValueToIniFile("DisplaySetting", "ReCalibrationNotice", CStr(Me.m_ReCalibrationNotice), Me.m_IniFileName)
        ' ToArgb gives a signed integer that is nonzero for any opaque colour, so the value passes
        ' ReadSetting's 0 check.
        ini.WriteValueToIniFile("DisplaySetting", "TrendColor1", CStr(Me.m_TrendColor1.ToArgb), Me.m_IniFileName)
        ini.WriteValueToIniFile("DisplaySetting", "TrendColor2", CStr(Me.m_TrendColor2.ToArgb), Me.m_IniFileName)
        ini.WriteValueToIniFile("DisplaySetting", "TrendColor3", CStr(Me.m_TrendColor3.ToArgb), Me.m_IniFileName)
        ini.WriteValueToIniFile("DisplaySetting", "TrendColor4", CStr(Me.m_TrendColor4.ToArgb), Me.m_IniFileName)
        ini.WriteValueToIniFile("DisplaySetting", "Printer", Me.m_Printer, Me.m_IniFileName)

        ini.WriteValueToIniFile("ParameterSetting", "AutoCalibration", Me.m_AutoCalibration.ToString, Me.m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "AutoBumpTest", Me.m_AutoBumpTest.ToString, Me.m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "CalibrationAfterTestFailure", Me.m_CalibrationAfterTestFailure.ToString, Me.m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "ClearLogAfterStored", Me.m_ClearLogAfterStored.ToString, Me.m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "WaitingTimeForAutoProcess", CStr(Me.m_WaitingTimeForAutoProcess), Me.m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "InquiryInterval", CStr(Me.m_InquiryInterval), Me.m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "WaitingTimeForAutoPowerOff", CStr(Me.m_WaitingTimeForAutoPowerOff), Me.m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "MaxRetry", CStr(Me.m_MaxRetry), Me.m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "MustReadLogs", Me.m_MustReadLogs.ToString, Me.m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "FlowCheckStartTime", CStr(Me.m_FlowCheckStartTime), Me.m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "ValveOpenTimeAir", CStr(Me.m_ValveOpenTimeAir), Me.m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "ValveOpenTimeCalibration", CStr(Me.m_ValveOpenTimeCalibration), Me.m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "ValveOpenTimeBumpTest", CStr(Me.m_ValveOpenTimeBumpTest), Me.m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "ViewEventInAlarmTrend", Me.m_ViewEventInAlarmTrend.ToString, Me.m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "VisibleManagementCode", Me.m_VisibleManagementCode.ToString, Me.m_IniFileName)

        ini.WriteValueToIniFile("StationSetting", "CradleTimeOutA", CStr(Me.m_CradleTimeOutA), Me.m_IniFileName)
        ini.WriteValueToIniFile("StationSetting", "CradleTimeOutB", CStr(Me.m_CradleTimeOutB), Me.m_IniFileName)
        ini.WriteValueToIniFile("StationSetting", "AssignedCradles", Me.m_AssignedCradles, Me.m_IniFileName)

        ' The LogList values are written as Integer text but read back with CShort.
        ini.WriteValueToIniFile("LogList", "LogListMode", CStr(Me.m_LogListMode), Me.m_IniFileName)
        ini.WriteValueToIniFile("LogList", "LogListRows", CStr(Me.m_LogListRows), Me.m_IniFileName)
        ini.WriteValueToIniFile("LogList", "LogListSaveFile", Me.m_LogListSaveFile.ToString, Me.m_IniFileName)
    End Sub

#Region "Clone"
    ''' <summary>
    ''' Builds a new instance for the same INI path from g_Setting, not from the object it is called
    ''' on, by going through the public setters. Each value is therefore clamped or rejected again,
    ''' and ValueChanged fires on the new object, which has no listeners yet. The Font and both
    ''' tables are duplicated, so edits to the copy do not reach g_Setting until they are copied
    ''' back.
    ''' </summary>
    Public Function Clone() As Setting
        Dim exSetting As New Setting(g_Setting.IniFileName)
        exSetting.Port = g_Setting.Port
        exSetting.Baudrate = g_Setting.Baudrate
        exSetting.Parity = g_Setting.Parity
        exSetting.DataBits = g_Setting.DataBits
        exSetting.StopBits = g_Setting.StopBits
        exSetting.TimeOutA = g_Setting.TimeOutA
        exSetting.TimeOutB = g_Setting.TimeOutB

        ' The DataLocation setter raises an error for names not ending in .MDB, so Clone throws if
        ' g_Setting holds such a path.
        exSetting.DataLocation = g_Setting.DataLocation

        exSetting.CalibrationInterval = g_Setting.CalibrationInterval
        exSetting.BumpTestInterval = g_Setting.BumpTestInterval
        exSetting.DownLoadInterval = g_Setting.DownLoadInterval

        ' Font.Clone gives a separate Font object, so the copy does not share the instance held by
        ' g_Setting.
        exSetting.Font = CType(g_Setting.Font.Clone(), System.Drawing.Font)
        exSetting.CylinderWillExpireNotice = g_Setting.CylinderWillExpireNotice
        exSetting.ReCalibrationNotice = g_Setting.ReCalibrationNotice
        exSetting.TrendColor1 = g_Setting.TrendColor1
        exSetting.TrendColor2 = g_Setting.TrendColor2
        exSetting.TrendColor3 = g_Setting.TrendColor3
        exSetting.TrendColor4 = g_Setting.TrendColor4
        exSetting.Printer = g_Setting.Printer

        ' DataTable.Copy duplicates schema, rows and row states, so rows already Modified in
        ' g_Setting stay Modified here. Assigning the copy also moves the WithEvents binding to
        ' it.
        exSetting.DefaultAlarmSetting = g_Setting.DefaultAlarmSetting.Copy
        exSetting.AlarmRefference = g_Setting.AlarmRefference.Copy

        exSetting.AutoCalibration = g_Setting.AutoCalibration
        exSetting.AutoBumpTest = g_Setting.AutoBumpTest
        exSetting.CalibrationAfterTestFailure = g_Setting.CalibrationAfterTestFailure
        exSetting.ClearLogAfterStored = g_Setting.ClearLogAfterStored
        exSetting.WaitingTimeForAutoProcess = g_Setting.WaitingTimeForAutoProcess
        exSetting.InquiryInterval = g_Setting.InquiryInterval
        exSetting.WaitingTimeForAutoPowerOff = g_Setting.WaitingTimeForAutoPowerOff
        exSetting.MaxRetry = g_Setting.MaxRetry
        exSetting.MustReadLogs = g_Setting.MustReadLogs
        exSetting.FlowCheckStartTime = g_Setting.FlowCheckStartTime
        exSetting.ValveOpenTimeAir = g_Setting.ValveOpenTimeAir
        ' The two valve setters here accept only 30 to 90 and ignore anything else, so for an
        ' out-of-range value the copy keeps its initial 0. ValveOpenTimeAir above likewise ignores
        ' values below 30.
        exSetting.ValveOpenTimeCalibration = g_Setting.ValveOpenTimeCalibration
        exSetting.ValveOpenTimeBumpTest = g_Setting.ValveOpenTimeBumpTest
        exSetting.ViewEventInAlarmTrend = g_Setting.ViewEventInAlarmTrend
        exSetting.VisibleManagementCode = g_Setting.VisibleManagementCode

        exSetting.Password = g_Setting.Password

        ' CanSolenoidSetting also sets CanCylinderSetting, and the next line then sets both again,
        ' so the copy ends with g_Setting's CanCylinderSetting in both; True and False there
        ' become False and False here. The CanDeviceParameterSetting and CanDeviceSensorSetting
        ' pair works the same way, with the sensor value ending in both.
        exSetting.CanSolenoidSetting = g_Setting.CanSolenoidSetting
        exSetting.CanCylinderSetting = g_Setting.CanCylinderSetting
        exSetting.CanDeviceParameterSetting = g_Setting.CanDeviceParameterSetting
        exSetting.CanDeviceSensorSetting = g_Setting.CanDeviceSensorSetting
        exSetting.CanCalibration = g_Setting.CanCalibration
        exSetting.CanBumpTest = g_Setting.CanBumpTest
        exSetting.VisiblePowerEvent = g_Setting.VisiblePowerEvent
        exSetting.CanDeviceSensorChoice = g_Setting.CanDeviceSensorChoice

        exSetting.frmLog_chkSerialNo = g_Setting.frmLog_chkSerialNo
        exSetting.frmLog_chkStationID = g_Setting.frmLog_chkStationID
        exSetting.frmLog_chkUserID = g_Setting.frmLog_chkUserID
        exSetting.frmLog_rdbType = g_Setting.frmLog_rdbType

        exSetting.CradleTimeOutA = g_Setting.CradleTimeOutA
        exSetting.CradleTimeOutB = g_Setting.CradleTimeOutB
        ' Passing through the setter normalizes the string to ten characters of 0 and 1.
        exSetting.AssignedCradles = g_Setting.AssignedCradles
        exSetting.LogListMode = g_Setting.LogListMode
        exSetting.LogListRows = g_Setting.LogListRows
        exSetting.LogListSaveFile = g_Setting.LogListSaveFile

        Return exSetting
    End Function
#End Region
#End Region

#Region "Accessor"
    ''' <summary>
    ''' Browsable(False) hides this from the property grid. The value is the path used by every INI
    ''' access and by the constructor call in Clone.
    ''' </summary>
    <Browsable(False)> _
     Public Property IniFileName() As String
        Get
            Return Me.m_IniFileName
        End Get
        Set(ByVal Value As String)
            Me.m_IniFileName = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property IsModify() As Boolean
        Get
            Return Me.m_IsModify
        End Get
        Set(ByVal Value As Boolean)
            Me.m_IsModify = Value
        End Set
    End Property
    ''' <summary>
    ''' The localized category and description come from the nested LocalCategory and
    ''' LocalDescription attributes, which look their keys up in g_ClsAppMessage. PortConverter
    ''' limits the grid to the serial ports listed in the registry.
    ''' </summary>
    <LocalCategory("String501") _
     , TypeConverter(GetType(PortConverter)) _
     , LocalDescription("Message501") _
     , DefaultValue(DEFAULT_PORT)> _
     Public Property Port() As String
        Get
            Return Me.m_Port
        End Get
        Set(ByVal Value As String)
            Me.m_Port = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Typed Object because BaudrateConverter offers Integer values. CInt in the setter accepts
    ''' either those numbers or their text.
    ''' </summary>
    <LocalCategory("String501") _
    , TypeConverter(GetType(BaudrateConverter)) _
    , LocalDescription("Message502") _
    , DefaultValue(DEFAULT_BAUDRATE)> _
    Public Property Baudrate() As Object
        Get
            Return Me.m_Baudrate
        End Get
        Set(ByVal Value As Object)
            Me.m_Baudrate = CInt(Value)
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' ParityConverter limits the grid to EVEN, ODD and NONE. The setter itself stores any text it
    ''' is given.
    ''' </summary>
    <LocalCategory("String501") _
    , TypeConverter(GetType(ParityConverter)) _
    , LocalDescription("Message503") _
    , DefaultValue(DEFAULT_PARITY)> _
    Public Property Parity() As String
        Get
            Return Me.m_Parity
        End Get
        Set(ByVal Value As String)
            Me.m_Parity = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Clamped to the range 7 to 8, so 6 is stored as 7 and 9 as 8.
    ''' </summary>
    <LocalCategory("String501") _
    , LocalDescription("Message504") _
    , DefaultValue(DEFAULT_DATABITS)> _
    Public Property DataBits() As Short
        Get
            Return Me.m_DataBits
        End Get
        Set(ByVal Value As Short)
            If Value < 7 Then
                Me.m_DataBits = 7
            ElseIf Value > 8 Then
                Me.m_DataBits = 8
            Else
                Me.m_DataBits = Value
            End If
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Clamped to the range 1 to 2, so 0 becomes 1 and 3 becomes 2.
    ''' </summary>
    <LocalCategory("String501") _
    , LocalDescription("Message505") _
    , DefaultValue(DEFAULT_STOPBITS)> _
    Public Property StopBits() As Short
        Get
            Return Me.m_StopBits
        End Get
        Set(ByVal Value As Short)
            If Value < 1 Then
                Me.m_StopBits = 1
            ElseIf Value > 2 Then
                Me.m_StopBits = 2
            Else
                Me.m_StopBits = Value
            End If
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Zero or negative input becomes 0.1, so this setter stores only positive values, and Math.Abs
    ''' changes nothing after that check. For example, -3 is stored as 0.1.
    ''' </summary>
    <LocalCategory("String501") _
    , LocalDescription("Message506") _
    , DefaultValue(DEFAULT_TIMEOUT_A)> _
    Public Property TimeOutA() As Single
        Get
            Return Me.m_TimeOutA
        End Get
        Set(ByVal Value As Single)
            If Value <= 0 Then Value = 0.1
            Me.m_TimeOutA = Math.Abs(Value)
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Values below 1 become 1, so 0 is stored as 1; there is no upper limit.
    ''' </summary>
    <LocalCategory("String501") _
    , LocalDescription("Message507") _
    , DefaultValue(DEFAULT_TIMEOUT_B)> _
    Public Property TimeOutB() As Short
        Get
            Return Me.m_TimeOutB
        End Get
        Set(ByVal Value As Short)
            If Value < 1 Then Value = 1
            Me.m_TimeOutB = Math.Abs(Value)
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Clamped to the range 1 to 4095, and Mod 4096 leaves any value in that range unchanged. So
    ''' 5000 is stored as 4095 and 0 as 1; CradleTimeOutB below follows the same rule.
    ''' </summary>
    <LocalCategory("String507") _
    , LocalDescription("Message560") _
    , DefaultValue(DEFAULT_CRADLE_TIMEOUT_A)> _
    Public Property CradleTimeOutA() As Short
        Get
            Return Me.m_CradleTimeOutA
        End Get
        Set(ByVal Value As Short)
            If Value < 1 Then
                Value = 1
            ElseIf Value > 4095 Then
                Value = 4095
            End If
            Value = Math.Abs(Value)
            Me.m_CradleTimeOutA = CShort(Value Mod 4096)
            RaiseEvent ValueChanged()
        End Set
    End Property
    <LocalCategory("String507") _
    , LocalDescription("Message561") _
    , DefaultValue(DEFAULT_CRADLE_TIMEOUT_B)> _
    Public Property CradleTimeOutB() As Short
        Get
            Return Me.m_CradleTimeOutB
        End Get
        Set(ByVal Value As Short)
            If Value < 1 Then
                Value = 1
            ElseIf Value > 4095 Then
                Value = 4095
            End If
            Value = Math.Abs(Value)
            Me.m_CradleTimeOutB = CShort(Value Mod 4096)
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' The setter normalizes to exactly ten characters. Any character other than 0 becomes 1, then
    ''' the string is padded with 0 and cut at ten. For example, 20x becomes 111 and then
    ''' 1110000000, and a twelve-character string keeps only its first ten.
    ''' </summary>
    <LocalCategory("String507") _
    , LocalDescription("Message562") _
    , DefaultValue(DEFAULT_ASSIGNED_CRADLES)> _
    Public Property AssignedCradles() As String
        Get
            Return Me.m_AssignedCradles
        End Get
        Set(ByVal Value As String)
            Dim i As Short
            i = 1
            ' Mid is one-based and the Mid statement overwrites a character in place, so the loop
            ' visits positions 1 to Len(Value) and keeps the length unchanged.
            Do
                If i > Len(Value) Then
                    Exit Do
                End If

                If Mid(Value, i, 1) <> "0" Then
                    Mid(Value, i, 1) = "1"
                End If

                i = i + 1
            Loop

            Me.m_AssignedCradles = Value.PadRight(10, "0"c).Substring(0, 10)
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Hidden from the grid; if it were shown, the FileNameEditor would open a file dialog for it.
    ''' </summary>
    <LocalCategory("String502") _
     , LocalDescription("Message511") _
     , Editor(GetType(System.Windows.Forms.Design.FileNameEditor), GetType(System.Drawing.Design.UITypeEditor)) _
     , Browsable(False)> _
     Public Property DataLocation() As String
        Get
            Return Me.m_DataLocation
        End Get
        Set(ByVal Value As String)
            Dim errStr As String

            ' A name not ending in .MDB, compared in any letter case, raises error vbObjectError +
            ' 513 with the localized Message000 text. The field and the event are left untouched,
            ' and a path shorter than four characters fails the same way.
            If Right(Value, 4).ToUpper <> ".MDB" Then
                errStr = g_ClsAppMessage.GetMessage("Message000")
                Err.Raise(vbObjectError + 513, , errStr)
            End If
            Me.m_DataLocation = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Clamped to the range 1 to 180, so 0 becomes 1 and 200 becomes 180.
    ''' </summary>
    <LocalCategory("String503") _
    , LocalDescription("Message521") _
    , DefaultValue(DEFAULT_CALIBRATION_INTERVAL)> _
    Public Property CalibrationInterval() As Short
        Get
            Return Me.m_CalibrationInterval
        End Get
        Set(ByVal Value As Short)
            If Value < 1 Then
                Value = 1
            ElseIf Value > 180 Then
                Value = 180
            End If
            Me.m_CalibrationInterval = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Same 1 to 180 clamp as CalibrationInterval.
    ''' </summary>
    <LocalCategory("String503") _
    , LocalDescription("Message522") _
    , DefaultValue(DEFAULT_BUMP_TEST_INTERVAL)> _
    Public Property BumpTestInterval() As Short
        Get
            Return Me.m_BumpTestInterval
        End Get
        Set(ByVal Value As Short)
            If Value < 1 Then
                Value = 1
            ElseIf Value > 180 Then
                Value = 180
            End If
            Me.m_BumpTestInterval = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Clamped to the range 0 to 60, so unlike the other intervals zero is allowed.
    ''' </summary>
    <LocalCategory("String503") _
    , LocalDescription("Message523") _
    , DefaultValue(DEFAULT_DOWNLOAD_INTERVAL)> _
    Public Property DownLoadInterval() As Short
        Get
            Return Me.m_DownLoadInterval
        End Get
        Set(ByVal Value As Short)
            If Value < 0 Then
                Value = 0
            ElseIf Value > 60 Then
                Value = 60
            End If
            Me.m_DownLoadInterval = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Nothing is ignored and raises no ValueChanged, so the font cannot be cleared through this
    ''' property.
    ''' </summary>
    <LocalCategory("String504") _
    , LocalDescription("Message531")> _
    Public Property Font() As System.Drawing.Font
        Get
            Return Me.m_Font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            If Value IsNot Nothing Then
                Me.m_Font = Value
                RaiseEvent ValueChanged()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Clamped to the range 1 to 180.
    ''' </summary>
    <LocalCategory("String504") _
    , LocalDescription("Message532") _
    , DefaultValue(DEFAULT_CYLINDER_WILL_EXPIRE_NOTICE)> _
    Public Property CylinderWillExpireNotice() As Short
        Get
            Return Me.m_CylinderWillExpireNotice
        End Get
        Set(ByVal Value As Short)
            If Value < 1 Then
                Value = 1
            ElseIf Value > 180 Then
                Value = 180
            End If
            Me.m_CylinderWillExpireNotice = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Only a lower bound of 1 applies; there is no upper clamp.
    ''' </summary>
    <LocalCategory("String504") _
    , LocalDescription("Message533") _
    , DefaultValue(DEFAULT_RECALIBRATION_NOTICE)> _
    Public Property ReCalibrationNotice() As Short
        Get
            Return Me.m_ReCalibrationNotice
        End Get
        Set(ByVal Value As Short)
            If Value < 1 Then Value = 1
            Me.m_ReCalibrationNotice = Math.Abs(Value)
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' PrinterConverter offers the installed printer names. The empty string that MakeIniFile sets
    ''' is also stored and saved as it is.
    ''' </summary>
    <LocalCategory("String504") _
    , LocalDescription("Message534") _
    , TypeConverter(GetType(PrinterConverter))> _
    Public Property Printer() As String
        Get
            Return Me.m_Printer
        End Get
        Set(ByVal Value As String)
            Me.m_Printer = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' This DefaultValue form converts the text Blue to a Color through Color's type converter,
    ''' matching the default MakeIniFile builds with Color.FromName.
    ''' </summary>
    <LocalCategory("String504") _
    , LocalDescription("Message535") _
    , DefaultValue(GetType(System.Drawing.Color), DEFAULT_TRENDCOLOR1_STRING)> _
    Public Property TrendColor1() As System.Drawing.Color
        Get
            Return Me.m_TrendColor1
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_TrendColor1 = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    <LocalCategory("String504") _
    , LocalDescription("Message536") _
    , DefaultValue(GetType(System.Drawing.Color), DEFAULT_TRENDCOLOR2_STRING)> _
    Public Property TrendColor2() As System.Drawing.Color
        Get
            Return Me.m_TrendColor2
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_TrendColor2 = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    <LocalCategory("String504") _
    , LocalDescription("Message537") _
    , DefaultValue(GetType(System.Drawing.Color), DEFAULT_TRENDCOLOR3_STRING)> _
    Public Property TrendColor3() As System.Drawing.Color
        Get
            Return Me.m_TrendColor3
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_TrendColor3 = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    <LocalCategory("String504") _
    , LocalDescription("Message538") _
    , DefaultValue(GetType(System.Drawing.Color), DEFAULT_TRENDCOLOR4_STRING)> _
    Public Property TrendColor4() As System.Drawing.Color
        Get
            Return Me.m_TrendColor4
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_TrendColor4 = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Replacing the table rebinds the WithEvents handler to the new table, so
    ''' DefaultAlarmSettingValueChanged then reports edits made to the new table only.
    ''' </summary>
    <Browsable(False)> _
    Public Property DefaultAlarmSetting() As DataTable
        Get
            Return Me.m_DefaultAlarmSetting
        End Get
        Set(ByVal Value As DataTable)
            Me.m_DefaultAlarmSetting = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Replaced as a whole, like DefaultAlarmSetting, but no column-change forwarding exists for
    ''' this table.
    ''' </summary>
    <Browsable(False)> _
    Public Property AlarmRefference() As DataTable
        Get
            Return Me.m_AlarmRefference
        End Get
        Set(ByVal Value As DataTable)
            Me.m_AlarmRefference = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    <LocalCategory("String505") _
    , LocalDescription("Message541") _
    , DefaultValue(DEFAULT_AUTO_CALIBRATION)> _
    Public Property AutoCalibration() As Boolean
        Get
            Return Me.m_AutoCalibration
        End Get
        Set(ByVal Value As Boolean)
            Me.m_AutoCalibration = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    <LocalCategory("String505") _
    , LocalDescription("Message542") _
    , DefaultValue(DEFAULT_AUTO_BUMP_TEST)> _
    Public Property AutoBumpTest() As Boolean
        Get
            Return Me.m_AutoBumpTest
        End Get
        Set(ByVal Value As Boolean)
            Me.m_AutoBumpTest = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    <LocalCategory("String505") _
    , LocalDescription("Message543") _
    , DefaultValue(DEFAULT_CALIBRATION_AFTER_TEST_FAILURE)> _
    Public Property CalibrationAfterTestFailure() As Boolean
        Get
            Return Me.m_CalibrationAfterTestFailure
        End Get
        Set(ByVal Value As Boolean)
            Me.m_CalibrationAfterTestFailure = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    <LocalCategory("String505") _
    , LocalDescription("Message613") _
    , DefaultValue(DEFAULT_CLEAR_LOG_AFTER_STORED)> _
    Public Property ClearLogAfterStored() As Boolean
        Get
            Return Me.m_ClearLogAfterStored
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ClearLogAfterStored = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Negative input is made positive. Math.Abs on Short.MinValue, -32768, throws
    ''' OverflowException.
    ''' </summary>
    <LocalCategory("String505") _
    , LocalDescription("Message544") _
    , DefaultValue(DEFAULT_WAITING_TIME_FOR_AUTO_PROCESS)> _
    Public Property WaitingTimeForAutoProcess() As Short
        Get
            Return Me.m_WaitingTimeForAutoProcess
        End Get
        Set(ByVal Value As Short)
            Me.m_WaitingTimeForAutoProcess = Math.Abs(Value)
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Values below 1 become 1, and there is no upper bound.
    ''' </summary>
    <LocalCategory("String505") _
    , LocalDescription("Message545") _
    , DefaultValue(DEFAULT_INQUIRY_INTERVAL)> _
    Public Property InquiryInterval() As Short
        Get
            Return Me.m_InquiryInterval
        End Get
        Set(ByVal Value As Short)
            If Value < 1 Then
                Me.m_InquiryInterval = 1
            Else
                Me.m_InquiryInterval = Value
            End If
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Clamped to the range 0 to 3600, so 0 is accepted and 4000 becomes 3600.
    ''' </summary>
    <LocalCategory("String505") _
    , LocalDescription("Message546") _
    , DefaultValue(DEFAULT_WAITING_TIME_FOR_AUTO_POWER_OFF)> _
    Public Property WaitingTimeForAutoPowerOff() As Short
        Get
            Return Me.m_WaitingTimeForAutoPowerOff
        End Get
        Set(ByVal Value As Short)
            If Value < 0 Then
                Value = 0
            ElseIf Value > 3600 Then
                Value = 3600
            End If
            Me.m_WaitingTimeForAutoPowerOff = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Values below 1 become 1; Math.Abs has no effect after that check.
    ''' </summary>
    <LocalCategory("String505") _
    , LocalDescription("Message547") _
    , DefaultValue(DEFAULT_MAX_RETRY)> _
    Public Property MaxRetry() As Short
        Get
            Return Me.m_MaxRetry
        End Get
        Set(ByVal Value As Short)
            If Value < 1 Then Value = 1
            Me.m_MaxRetry = Math.Abs(Value)
            RaiseEvent ValueChanged()
        End Set
    End Property
    <LocalCategory("String505") _
    , LocalDescription("Message548") _
    , DefaultValue(DEFAULT_MUST_READ_LOGS)> _
    Public Property MustReadLogs() As Boolean
        Get
            Return Me.m_MustReadLogs
        End Get
        Set(ByVal Value As Boolean)
            Me.m_MustReadLogs = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' The sign is dropped, so -20 is stored as 20; there is no range check.
    ''' </summary>
    <LocalCategory("String505") _
    , LocalDescription("Message563") _
    , DefaultValue(DEFAULT_FLOW_CHECK_START_TIME)> _
    Public Property FlowCheckStartTime() As Short
        Get
            Return Me.m_FlowCheckStartTime
        End Get
        Set(ByVal Value As Short)
            Me.m_FlowCheckStartTime = Math.Abs(Value)
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Values below 30 are ignored: the field keeps its old value and no event is raised. There is
    ''' no upper limit.
    ''' </summary>
    <LocalCategory("String505") _
    , LocalDescription("Message558") _
    , DefaultValue(DEFAULT_VALVE_OPEN_TIME_AIR)> _
    Public Property ValveOpenTimeAir() As Short
        Get
            Return Me.m_ValveOpenTimeAir
        End Get
        Set(ByVal Value As Short)
            If Value >= 30 Then
                Me.m_ValveOpenTimeAir = Math.Abs(Value)
                RaiseEvent ValueChanged()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only values from 30 to 90 are accepted; anything else is dropped without ValueChanged.
    ''' </summary>
    <LocalCategory("String505") _
    , LocalDescription("Message564") _
    , DefaultValue(DEFAULT_VALVE_OPEN_TIME_CALIBRATION)> _
    Public Property ValveOpenTimeCalibration() As Short
        Get
            Return Me.m_ValveOpenTimeCalibration
        End Get
        Set(ByVal Value As Short)
            If Value >= 30 And Value <= 90 Then
                Me.m_ValveOpenTimeCalibration = Math.Abs(Value)
                RaiseEvent ValueChanged()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same 30 to 90 acceptance rule as ValveOpenTimeCalibration.
    ''' </summary>
    <LocalCategory("String505") _
    , LocalDescription("Message565") _
    , DefaultValue(DEFAULT_VALVE_OPEN_TIME_BUMP_TEST)> _
    Public Property ValveOpenTimeBumpTest() As Short
        Get
            Return Me.m_ValveOpenTimeBumpTest
        End Get
        Set(ByVal Value As Short)
            If Value >= 30 And Value <= 90 Then
                Me.m_ValveOpenTimeBumpTest = Math.Abs(Value)
                RaiseEvent ValueChanged()
            End If
        End Set
    End Property
    <LocalCategory("String505") _
    , LocalDescription("Message549") _
    , DefaultValue(DEFAULT_VIEW_EVENT_IN_ALARAM_TREND)> _
    Public Property ViewEventInAlarmTrend() As Boolean
        Get
            Return Me.m_ViewEventInAlarmTrend
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ViewEventInAlarmTrend = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    <LocalCategory("String505") _
    , LocalDescription("Message550") _
    , DefaultValue(DEFAULT_VISIBLE_MANAGEMENT_CODE)> _
    Public Property VisibleManagementCode() As Boolean
        Get
            Return Me.m_VisibleManagementCode
        End Get
        Set(ByVal Value As Boolean)
            Me.m_VisibleManagementCode = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Hidden, and raises no ValueChanged; WriteSetting stores it in M_RIGHTUSE.
    ''' </summary>
    <Browsable(False)> _
    Public Property Password() As String
        Get
            Return Me.m_Password
        End Get
        Set(ByVal Value As String)
            Me.m_Password = Value
        End Set
    End Property
    ''' <summary>
    ''' Hidden from the grid. Setting it also sets CanCylinderSetting, so the visible
    ''' CanCylinderSetting effectively controls both.
    ''' </summary>
    <LocalCategory("String506") _
    , LocalDescription("Message551") _
    , DefaultValue(DEFAULT_CAN_SOLENOID_SETTING) _
    , Browsable(False)> _
    Public Property CanSolenoidSetting() As Boolean
        Get
            Return Me.m_CanSolenoidSetting
        End Get
        Set(ByVal Value As Boolean)
            Me.m_CanSolenoidSetting = Value
            Me.m_CanCylinderSetting = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Mirrors CanSolenoidSetting, so the two fields hold the same value after either setter runs.
    ''' </summary>
    <LocalCategory("String506") _
    , LocalDescription("Message552") _
    , DefaultValue(DEFAULT_CAN_CYLINDER_SETTING)> _
    Public Property CanCylinderSetting() As Boolean
        Get
            Return Me.m_CanCylinderSetting
        End Get
        Set(ByVal Value As Boolean)
            Me.m_CanCylinderSetting = Value
            Me.m_CanSolenoidSetting = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' A flag not tied to any other; WriteSetting inserts its M_RIGHTUSE row if none exists.
    ''' </summary>
    <LocalCategory("String506") _
    , LocalDescription("Message597") _
    , DefaultValue(DEFAULT_CAN_DEVICE_SENSOR_CHOICE)> _
    Public Property CanDeviceSensorChoice() As Boolean
        Get
            Return Me.m_CanDeviceSensorChoice
        End Get
        Set(ByVal Value As Boolean)
            Me.m_CanDeviceSensorChoice = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Visible partner of the hidden CanDeviceSensorSetting; both fields take the same value.
    ''' </summary>
    <LocalCategory("String506") _
    , LocalDescription("Message553") _
    , DefaultValue(DEFAULT_CAN_DEVICE_PARAMETER_SETTING)> _
    Public Property CanDeviceParameterSetting() As Boolean
        Get
            Return Me.m_CanDeviceParameterSetting
        End Get
        Set(ByVal Value As Boolean)
            Me.m_CanDeviceParameterSetting = Value
            Me.m_CanDeviceSensorSetting = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Hidden mirror of CanDeviceParameterSetting, setting both fields.
    ''' </summary>
    <LocalCategory("String506") _
    , LocalDescription("Message554") _
    , DefaultValue(DEFAULT_CAN_DEVICE_SENSOR_SETTING) _
    , Browsable(False)> _
    Public Property CanDeviceSensorSetting() As Boolean
        Get
            Return Me.m_CanDeviceSensorSetting
        End Get
        Set(ByVal Value As Boolean)
            Me.m_CanDeviceSensorSetting = Value
            Me.m_CanDeviceParameterSetting = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    <LocalCategory("String506") _
    , LocalDescription("Message555") _
    , DefaultValue(DEFAULT_CAN_CALIBRATION)> _
    Public Property CanCalibration() As Boolean
        Get
            Return Me.m_CanCalibration
        End Get
        Set(ByVal Value As Boolean)
            Me.m_CanCalibration = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    <LocalCategory("String506") _
    , LocalDescription("Message556") _
    , DefaultValue(DEFAULT_CAN_BUMP_TEST)> _
    Public Property CanBumpTest() As Boolean
        Get
            Return Me.m_CanBumpTest
        End Get
        Set(ByVal Value As Boolean)
            Me.m_CanBumpTest = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    <LocalCategory("String506") _
    , LocalDescription("Message557") _
    , DefaultValue(DEFAULT_VISIBLE_POWER_EVENT)> _
    Public Property VisiblePowerEvent() As Boolean
        Get
            Return Me.m_VisiblePowerEvent
        End Get
        Set(ByVal Value As Boolean)
            Me.m_VisiblePowerEvent = Value
            RaiseEvent ValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' The frmLog_ flags are hidden and raise no event; ReadSetting loads them from M_RIGHTUSE.
    ''' </summary>
    <Browsable(False)> _
    Public Property frmLog_chkSerialNo() As Boolean
        Get
            Return Me.m_frmLog_chkSerialNo
        End Get
        Set(ByVal Value As Boolean)
            Me.m_frmLog_chkSerialNo = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property frmLog_chkStationID() As Boolean
        Get
            Return Me.m_frmLog_chkStationID
        End Get
        Set(ByVal Value As Boolean)
            Me.m_frmLog_chkStationID = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property frmLog_chkUserID() As Boolean
        Get
            Return Me.m_frmLog_chkUserID
        End Get
        Set(ByVal Value As Boolean)
            Me.m_frmLog_chkUserID = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property frmLog_rdbType() As Boolean
        Get
            Return Me.m_frmLog_rdbType
        End Get
        Set(ByVal Value As Boolean)
            Me.m_frmLog_rdbType = Value
        End Set
    End Property
    ''' <summary>
    ''' The LogList values are plain stores with no range check. ReadSetting requires them in the
    ''' INI file and rejects -1.
    ''' </summary>
    <Browsable(False)> _
    Public Property LogListMode() As Integer
        Get
            Return Me.m_LogListMode
        End Get
        Set(ByVal Value As Integer)
            Me.m_LogListMode = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property LogListRows() As Integer
        Get
            Return Me.m_LogListRows
        End Get
        Set(ByVal Value As Integer)
            Me.m_LogListRows = Value
        End Set
    End Property
    <Browsable(False)> _
    Public Property LogListSaveFile() As Boolean
        Get
            Return Me.m_LogListSaveFile
        End Get
        Set(ByVal Value As Boolean)
            Me.m_LogListSaveFile = Value
        End Set
    End Property
#End Region

#Region "Protected Member"

    ''' <summary>
    ''' Relays each column change, which ColumnChanged reports after the new value is in place,
    ''' through DefaultAlarmSettingValueChanged with the table as sender.
    ''' </summary>
    Private Sub m_DefaultAlarmSetting_ColumnChanged(ByVal sender As Object, _
        ByVal e As System.Data.DataColumnChangeEventArgs) _
        Handles m_DefaultAlarmSetting.ColumnChanged
        RaiseEvent DefaultAlarmSettingValueChanged(sender, e)
    End Sub
#End Region

#Region "Private Class"
    ''' <summary>
    ''' Grid category whose text is looked up by key. The framework calls GetLocalizedString with
    ''' the key given in the attribute, and the returned message becomes the category shown.
    ''' </summary>
    Private Class LocalCategoryAttribute
        Inherits CategoryAttribute

        Public Sub New(ByVal value As String)
            MyBase.New(value)
        End Sub

        ''' <summary>
        ''' The returned text replaces the key as the category name, so the keys such as String501
        ''' must exist in g_ClsAppMessage.
        ''' </summary>
        Protected Overrides Function GetLocalizedString _
        (ByVal value As String) As String
            'ローカル言語のテキストを返す
            Dim text As String = g_ClsAppMessage.GetMessage(value)
            Return text
        End Function
    End Class

    ''' <summary>
    ''' Description that is resolved from its key on every read through g_ClsAppMessage, so the text
    ''' shown follows the message table rather than the attribute argument.
    ''' </summary>
    Private Class LocalDescriptionAttribute
        Inherits DescriptionAttribute

        Public Sub New(ByVal value As String)
            MyBase.New(value)
        End Sub

        Public Overrides ReadOnly Property Description() As String
            Get
                'ローカル言語のテキストを返す
                Dim value As String = g_ClsAppMessage.GetMessage(DescriptionValue)
                Return value
            End Get
        End Property

        ''' <summary>
        ''' Returning False keeps the attribute from being treated as the empty default description.
        ''' </summary>
        Public Overrides Function IsDefaultAttribute() As Boolean
            Return False
        End Function
    End Class
#End Region

#Region "Private/Protected Class"
    ''' <summary>
    ''' Offers the port names found in the registry. Exclusive standard values make the grid show a
    ''' drop-down list without free typing.
    ''' </summary>
    Private Class PortConverter
        Inherits StringConverter

        Public Overrides Function GetStandardValuesSupported _
            (ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues _
            (ByVal context As ITypeDescriptorContext) _
            As TypeConverter.StandardValuesCollection
            Dim ports() As String = Nothing

            ' Each value under this key maps a device name to a port name, and the port names are
            ' what the list shows.
            Dim reg As RegistryKey = Registry.LocalMachine.OpenSubKey( _
                "HARDWARE\DEVICEMAP\SERIALCOMM")
            If reg IsNot Nothing Then
                Dim names() As String = reg.GetValueNames()
                ' With no values, GetUpperBound(0) is -1, ReDim gives an empty array and the loop
                ' does not run, so the list is empty.
                ReDim ports(names.GetUpperBound(0))
                Dim i As Integer
                For i = 0 To names.GetUpperBound(0)
                    ports(i) = CStr(reg.GetValue(names(i)))
                Next
                reg.Close()
            End If

            ' If the registry key is absent, ports is still Nothing when the collection is built.
            Return New TypeConverter.StandardValuesCollection(ports)
        End Function

        Public Overrides Function GetStandardValuesExclusive _
            (ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Fixed list of eight rates from 2400 to 128000. The values are Integers, which is why the
    ''' Baudrate property is typed Object.
    ''' </summary>
    Private Class BaudrateConverter
        Inherits StringConverter

        Public Overrides Function GetStandardValuesSupported _
            (ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues _
            (ByVal context As ITypeDescriptorContext) _
            As TypeConverter.StandardValuesCollection
            Dim bauds() As Integer = {2400, 4800, 9600, 19200, 38400, 57600, 115200, 128000}
            Return New TypeConverter.StandardValuesCollection(bauds)
        End Function

        Public Overrides Function GetStandardValuesExclusive _
            (ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' EVEN, ODD and NONE, spelled the same as DEFAULT_PARITY.
    ''' </summary>
    Private Class ParityConverter
        Inherits StringConverter

        Public Overrides Function GetStandardValuesSupported _
            (ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues _
            (ByVal context As ITypeDescriptorContext) _
            As TypeConverter.StandardValuesCollection
            Dim bauds() As String = {"EVEN", "ODD", "NONE"}
            Return New TypeConverter.StandardValuesCollection(bauds)
        End Function

        Public Overrides Function GetStandardValuesExclusive _
            (ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' The array's upper bound is Count - 1, so zero installed printers gives an empty list. The
    ''' InstalledPrinters indexer returns each printer's name.
    ''' </summary>
    Private Class PrinterConverter
        Inherits StringConverter

        Public Overrides Function GetStandardValuesSupported _
            (ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues _
            (ByVal context As ITypeDescriptorContext) _
            As TypeConverter.StandardValuesCollection
            Dim bauds(PrinterSettings.InstalledPrinters.Count - 1) As String
            Dim cnt As Integer
            For cnt = 0 To bauds.GetUpperBound(0)
                bauds(cnt) = PrinterSettings.InstalledPrinters(cnt)
            Next
            Return New TypeConverter.StandardValuesCollection(bauds)
        End Function

        Public Overrides Function GetStandardValuesExclusive _
            (ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Offers two fixed type names as an exclusive drop-down list.
    ''' </summary>
    Private Class BumpTestTypeConverter
        Inherits StringConverter

        Public Overrides Function GetStandardValuesSupported _
            (ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues _
            (ByVal context As ITypeDescriptorContext) _
            As TypeConverter.StandardValuesCollection
            Dim types() As String = {"Alaram Check", "Accuracy Check"}
            Return New TypeConverter.StandardValuesCollection(types)
        End Function

        Public Overrides Function GetStandardValuesExclusive _
            (ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

#End Region

End Class
