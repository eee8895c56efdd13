' Takes a snapshot of a docked detector and stores it in the database as one device row plus one
' row per recognised sensor. Device reads run first and in sequence; a failed read only raises a
' flag, so a partial record is still stored and then reported as a cradle failure. All database
' writes share one OleDb transaction on one connection. That connection is handed to the history
' readers, so their rows commit or roll back with the device row. After the connection closes,
' logs are downloaded only when the device's intTmp is 1.
#Region "Imports"

Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Threading
Imports CalibrationStation.General
Imports CalibrationStation.BaseCommunication
Imports CalibrationStation.BaseSetting


#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the docked detector's identity, settings, alarm levels and calibration data, then
    ''' stores one T_DEVICE row and one T_SENSOR row per recognised sensor in a single transaction.
    ''' Returns 0 when the method completes, -9 on thread abort, when the inner database block
    ''' throws or when the last calibration cannot be read, and -10 on any other exception. Any
    ''' other failed device read does not stop the method: it sets flgExpFail, the record is still
    ''' stored, and the failure is reported afterwards.
    ''' </summary>
    Private Function InsertDeviceLog(ByVal dev As BaseDevice) As Integer
        ' 0 insert ok
        '-9 thread suspend
        '-10 other

        Dim flgExpFail As Boolean = False
        Dim strMsg As String
        Dim datNOW As Date
        Dim intResult As Integer
        Dim dbcon As OleDbCon = Nothing
        Dim datNOW2 As Date
        Dim strSql As String
        Dim intMaxID As Integer
        Dim intSensorID As Integer
        Dim m_RSCheck As OleDb.OleDbDataReader
        Dim strCalibrationPeriod As String
        Dim strOperator As String
        ' Despite its name, this holds a calibration interval, not a record ID. It starts at the
        ' configured default and is replaced by the interval from the newest stored row for this
        ' serial.
        Dim intNewID As Short

        Try
            ' Gas data is read first because the names and units it returns fill dev.Sensor. Those
            ' entries later decide which T_SENSOR rows are written.
            intResult = dev.AllGasDataRead()
            If intResult <> 0 Then flgExpFail = True


            ' An empty gas name marks an unused slot. Its Sensor entry is blanked, and the
            ' sensor insert loop below skips blank entries.
            For intID As Integer = 0 To dev.SensorCount - 1
                With dev.AllGasData
                    If .Read.GasName(intID) <> "" Then
                        dev.Sensor(intID) = .Read.GasName(intID) & "(" & .Read.Unit(intID) & ")"
                    Else
                        dev.Sensor(intID) = ""
                    End If
                End With
            Next intID

            intResult = dev.RomNumberRead()
            If intResult <> 0 Then flgExpFail = True

            intResult = dev.SUMValueRead()
            If intResult <> 0 Then flgExpFail = True

            ' The flow thresholds are read from the station at address 1 for this cradle's
            ' channel. The model cases below use them to set MiniFlow and MaxFlow.
            intResult = g_Stations.ItemFromAddress(1).FlowValueThresholdRead(dev.CradleChannel)
            If intResult <> 0 Then flgExpFail = True

            intResult = dev.ADValueRead()
            If intResult <> 0 Then flgExpFail = True
            Select Case dev.Model
                Case "GX-2001"
                    ' For GX-2001 the minimum flow is the AD channel 7 reading plus the station
                    ' threshold. For the other two models it is the threshold alone.
                    dev.MiniFlow = dev.ADValue.Read.Ch7 + g_Stations.ItemFromAddress(1).FlowValueThreshold.Read
                    dev.MaxFlow = g_Stations.ItemFromAddress(1).FlowValueThreshold.OptRead
                Case "GX-2003"
                    dev.MiniFlow = g_Stations.ItemFromAddress(1).FlowValueThreshold.Read
                    dev.MaxFlow = g_Stations.ItemFromAddress(1).FlowValueThreshold.OptRead

                    ' Each GX-2003 setting read below fills a value that appears as a column of
                    ' the same name group in the T_DEVICE insert. A failed read only sets the
                    ' flag, so its previous value is stored.
                    intResult = dev.CalibrationPeriodRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.IntervalTrendCycleRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.FlammablePatternRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.AlarmPatternRead()
                    If intResult <> 0 Then flgExpFail = True


                    ' ROM numbers are compared as strings, so "02060" > "02056" holds. The same
                    ' two-part test guards the OXY_ALARM column and its value further down, which
                    ' keeps the column list and value list aligned.
                    If dev.RomNumber.Read > "02056" And dev.CradleRomNo.Read > "01991" Then

                        intResult = dev.OxyAlarmTypeRead()
                        If intResult <> 0 Then flgExpFail = True
                    End If

                    intResult = dev.CalibrationPeriodCheckMethodRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.CalibrationPeriodVisibleOnOffRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.IDVisibleOnOffRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.LaunchBreakOnOffRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.AlarmSilenceOnOffRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.ConfirmationBeepOnOffRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.DataLogOverwriteOnOffRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.LCDContrastRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.LCDBacklightTimeRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.FlowRegulateRead()
                    If intResult <> 0 Then flgExpFail = True
                ' GX-2009 reads its own setting set, including destination, zero modes and the
                ' user password. All of these feed the GX-2009 branch of the insert.
                Case "GX-2009"
                    dev.MiniFlow = g_Stations.ItemFromAddress(1).FlowValueThreshold.Read
                    dev.MaxFlow = g_Stations.ItemFromAddress(1).FlowValueThreshold.OptRead

                    intResult = dev.CalibrationPeriodRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.IntervalTrendCycleRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.AlarmPatternRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.OxyAlarmTypeRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.CalibrationPeriodCheckMethodRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.CalibrationPeriodVisibleOnOffRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.DataLogOverwriteOnOffRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.LCDBacklightTimeRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.DestinationRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.AutoZeroRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.DemandZeroRead()
                    If intResult <> 0 Then flgExpFail = True

                    intResult = dev.UserPasswordRead()
                    If intResult <> 0 Then flgExpFail = True

                    ' The four bump reads run only when the bump function read succeeds. Their own
                    ' results are overwritten in turn and never set the failure flag.
                    intResult = dev.BumpFunctionRead()
                    If intResult = 0 Then
                        intResult = dev.BumpRemainderRead()
                        intResult = dev.BumpLimitRead()
                        intResult = dev.BumpDueActRead()
                        intResult = dev.BumpCondRead()
                    End If


                ' Any other model reads no model-specific settings. It gets no extra columns in
                ' the insert either.
                Case Else

            End Select

            intResult = dev.DateTimeRead()
            If intResult <> 0 Then flgExpFail = True
            ' This PC time becomes LOAD_DATE. The next run uses it to pick the newest row for this
            ' serial.
            datNOW = Now

            intResult = dev.FirstAlarmRead()
            If intResult <> 0 Then flgExpFail = True

            intResult = dev.SecondAlarmRead()
            If intResult <> 0 Then flgExpFail = True

            intResult = dev.STELAlarmRead()
            If intResult <> 0 Then flgExpFail = True

            intResult = dev.TWAAlarmRead()
            If intResult <> 0 Then flgExpFail = True

            intResult = dev.AutoCALDensityRead()
            If intResult <> 0 Then flgExpFail = True

            ' Zero chase, zero calibration and gas calibration values are only stored for GX-2003,
            ' in the extra T_SENSOR columns.
            If dev.Model = "GX-2003" Then
                intResult = dev.ZeroChaseRead()
                If intResult <> 0 Then flgExpFail = True

                intResult = dev.ZeroCalibrationRead()
                If intResult <> 0 Then flgExpFail = True

                intResult = dev.GasCalibrationRead()
                If intResult <> 0 Then flgExpFail = True
            End If

            intResult = dev.SerialNumberRead()
            If intResult <> 0 Then flgExpFail = True

            ' A serial number reported by the device that differs from the one already known for
            ' it counts as a failure. The record is still written under dev.SerialNo.
            If dev.SerialNo <> dev.SerialNumber.Read Then flgExpFail = True

            datNOW2 = Now
            ' The device clock is set to PC time only after its old value was read. DATE_TIME
            ' therefore stores the device's clock as it was before this sync.
            intResult = dev.DateTimeWrite(datNOW2)
            If intResult <> 0 Then flgExpFail = True

            dbcon = Nothing
            Try
                dbcon = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
                ' Every write from here to the commit happens inside this transaction, including
                ' the history rows written through dbcon by the device methods.
                dbcon.BeginTrans()

                Try

                    strOperator = ""
                    strCalibrationPeriod = ""
                    intNewID = g_Setting.CalibrationInterval

                    strSql = "SELECT ID, MEMO, CAL_INTERVAL, " _
                            & "OPERATOR"
                    strSql &= " FROM T_DEVICE "
                    strSql &= " WHERE SERIAL_NO = " & dbcon.Val2SqlStr(dev.SerialNo)
                    strSql &= " ORDER BY LOAD_DATE DESC "

                    ' The newest row for the serial carries forward its operator and calibration
                    ' interval. Only columns 2 and 3 of the result are used. When no row exists,
                    ' the defaults set just above remain.
                    m_RSCheck = dbcon.SelectSql(strSql)

                    If m_RSCheck.Read = True Then
                        If Not m_RSCheck.GetValue(3) Is DBNull.Value Then
                            strOperator = CStr(m_RSCheck.GetValue(3))
                        Else
                            strOperator = ""
                        End If
                        If Not m_RSCheck.GetValue(2) Is DBNull.Value Then
                            ' CShort throws if the stored interval does not fit in a Short. The
                            ' inner catch then rolls back and returns -9.
                            intNewID = CShort(m_RSCheck.GetValue(2))
                        Else
                            intNewID = g_Setting.CalibrationInterval
                        End If
                    End If

                    m_RSCheck.Close()

                    strSql = "SELECT MAX(ID)+1 AS NEW_ID"
                    strSql &= " FROM T_DEVICE"

                    ' MAX(ID)+1 is NULL on an empty table, so the first ID is 1. Otherwise IDs 1
                    ' to 41 give 42. The scalar query runs a second time to fetch the number.
                    If dbcon.SelectSqlScalar(strSql) Is DBNull.Value Then
                        intMaxID = 1
                    Else
                        intMaxID = CInt(dbcon.SelectSqlScalar(strSql))
                    End If

                    ' SEND_NO 0 marks the new row. The bump UPDATE matches on it, and the SEND_NO
                    ' = -1 delete below cannot touch it.
                    dev.SendNo = 0

                    ' The column list is built per model and has to match the value list below
                    ' item for item and in the same order. A column added to one list must be
                    ' added to the other under the same condition.
                    strSql = "INSERT INTO T_DEVICE"
                    strSql &= " (ID, SEND_NO, MODEL, SERIAL_NO, STATION, [USER], SNO, [SUM], CAL_INTERVAL, SAM_INTERVAL, ROM_NO, [MEMO], OPERATOR,"
                    strSql &= " CRADLE, CRADLE_ROM_NO, CRADLE_SUM,"
                    Select Case dev.Model
                        Case "GX-2001"


                        Case "GX-2003"
                            strSql &= " HC_PATTERN, AL_PATTERN, CAL_LIMIT_TYPE, CAL_LIMIT_DISP, ID_DISP,"
                            strSql &= " LUNCH_BREAK, ALARM_SILENCE, BEEP, LOG_OVERWRITE, CONTRAST, BACK_LIGHT_TIME,"
                            strSql &= " FLOW_VOLUME,"
                            If dev.RomNumber.Read > "02056" And dev.CradleRomNo.Read > "01991" Then
                                strSql &= " OXY_ALARM,"
                            End If
                        Case "GX-2009"
                            strSql &= " AL_PATTERN, CAL_LIMIT_TYPE, CAL_LIMIT_DISP,"
                            strSql &= " LOG_OVERWRITE, BACK_LIGHT_TIME,"
                            strSql &= " OXY_ALARM,"
                            strSql &= " DESTINATION, AUTOZERO, DEMANDZERO, USERPASSWD, PASSWD,"

                    End Select
                    strSql &= " LOAD_DATE, DATE_TIME)"
                    strSql &= " VALUES ("
                    strSql &= " " & intMaxID & ""
                    strSql &= " ," & dbcon.Val2SqlStr(dev.SendNo)
                    strSql &= " ," & dbcon.Val2SqlStr(dev.Model)
                    strSql &= " ," & dbcon.Val2SqlStr(dev.SerialNo)
                    strSql &= " ," & dbcon.Val2SqlStr(dev.StationID.Read)
                    strSql &= " ," & dbcon.Val2SqlStr(dev.UserID.Read)
                    strSql &= " ," & dbcon.Val2SqlStr(dev.TemporarySerialNumber.Read)
                    strSql &= " ," & dbcon.Val2SqlStr(dev.SUMValue.Read)
                    ' CAL_INTERVAL and SAM_INTERVAL come from the device for GX-2003 and GX-2009.
                    ' Other models store the carried-forward interval and a fixed 300.
                    If dev.Model = "GX-2003" Or dev.Model = "GX-2009" Then
                        strSql &= " ," & dbcon.Val2SqlStr(dev.CalibrationPeriod.Read)
                        strSql &= " ," & dbcon.Val2SqlStr(dev.IntervalTrendCycle.Read)
                    Else
                        strSql &= " ," & CStr(intNewID)
                        strSql &= " ," & CStr(300)
                    End If
                    strSql &= " ," & dbcon.Val2SqlStr(dev.RomNumber.Read)
                    strSql &= " ," & dbcon.Val2SqlStr(strCalibrationPeriod)
                    strSql &= " ," & dbcon.Val2SqlStr(strOperator)
                    strSql &= " ," & dbcon.Val2SqlStr(dev.CradleChannel)
                    strSql &= " ," & dbcon.Val2SqlStr(dev.CradleRomNo.Read)
                    strSql &= " ," & dbcon.Val2SqlStr(dev.CradleSUM.Read)
                    Select Case dev.Model
                        Case "GX-2001"

                        Case "GX-2003"
                            strSql &= " ," & dbcon.Val2SqlStr(dev.FlammablePattern.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.AlarmPattern.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.CalibrationPeriodCheckMethod.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.CalibrationPeriodVisibleOnOff.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.IDVisibleOnOff.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.LaunchBreakOnOff.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.AlarmSilenceOnOff.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.ConfirmationBeepOnOff.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.DataLogOverwriteOnOff.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.LCDContrast.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.LCDBacklightTime.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.FlowRegulate.Read)

                            If dev.RomNumber.Read > "02056" And dev.CradleRomNo.Read > "01991" Then
                                strSql &= " ," & dbcon.Val2SqlStr(dev.OxyAlarmType.Read)
                            End If
                        Case "GX-2009"
                            strSql &= " ," & dbcon.Val2SqlStr(dev.AlarmPattern.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.CalibrationPeriodCheckMethod.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.CalibrationPeriodVisibleOnOff.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.DataLogOverwriteOnOff.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.LCDBacklightTime.Read)


                            strSql &= " ," & dbcon.Val2SqlStr(dev.OxyAlarmType.Read)

                            strSql &= " ," & dbcon.Val2SqlStr(dev.Destination.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.AutoZero.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.DemandZero.Read)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.UserPassword.Read.Used)
                            strSql &= " ," & dbcon.Val2SqlStr(dev.UserPassword.Read.Passwd)
                    End Select
                    ' LOAD_DATE and DATE_TIME close every column list, so they are appended after
                    ' all model-specific values.
                    strSql &= " ," & dbcon.Val2SqlStr(datNOW)
                    strSql &= " ," & dbcon.Val2SqlStr(dev.DateTime.Read)
                    strSql &= ")"

                    dbcon.ExecuteSql(strSql)

                    ' Bump settings go in as a separate UPDATE of the row just inserted, keyed by
                    ' its ID and SEND_NO 0. This happens only for devices where BumpVer is set.
                    If dev.BumpVer = True Then
                        strSql = "UPDATE T_DEVICE"
                        strSql &= " SET BUMP_FUNCTION = " & dbcon.Val2SqlStr(dev.BumpFunction.Read) & ","
                        strSql &= "     BUMP_INTERVAL = " & dbcon.Val2SqlStr(dev.BumpLimit.Read) & ","
                        strSql &= "     BUMP_LIMIT_DISP = " & dbcon.Val2SqlStr(dev.BumpRemainder.Read) & ","
                        strSql &= "     BUMP_LIMIT_TYPE = " & dbcon.Val2SqlStr(dev.BumpDueAct.Read) & ","
                        strSql &= "     BUMP_TIME = " & dbcon.Val2SqlStr(dev.BumpCond.BumpTime) & ","
                        strSql &= "     BUMP_THRESHOLD = " & dbcon.Val2SqlStr(dev.BumpCond.threshold) & ","
                        strSql &= "     BUMP_AFTER_CAL = " & dbcon.Val2SqlStr(dev.BumpCond.BumpFailCal) & ","
                        strSql &= "     BUMP_AFTER_CAL_TIME = " & dbcon.Val2SqlStr(dev.BumpCond.BumpFailCalTime)
                        strSql &= " WHERE ID = " & intMaxID
                        strSql &= " AND SEND_NO = " & dev.SendNo
                        dbcon.ExecuteSql(strSql)
                    End If

                    ' Any rows for this serial with SEND_NO -1 are removed within the same
                    ' transaction. The new row survives because its SEND_NO is 0.
                    strSql = "DELETE FROM T_DEVICE "
                    strSql &= " WHERE "
                    strSql &= "     SEND_NO = -1 "
                    strSql &= " AND SERIAL_NO = " & dbcon.Val2SqlStr(dev.SerialNo)

                    dbcon.ExecuteSql(strSql)

                    If dev.Model = "GX-2003" Or dev.Model = "GX-2009" Then
                        dev.CalInterval = dev.CalibrationPeriod.Read
                    Else
                        dev.CalInterval = intNewID
                    End If

                    ' SensorBitNum is rebuilt from zero, with one bit per matched master sensor.
                    ' Sensors without a master match contribute nothing.
                    dev.SensorBitNum = 0
                    For intID As Integer = 1 To dev.SensorCount
                        If dev.Sensor(intID - 1) <> "" Then
                            strSql = "SELECT ID"
                            strSql &= " FROM M_SENSOR"
                            ' Each sensor is looked up in M_SENSOR by name, unit and full scale.
                            ' Single quotes are doubled so the names fit inside the SQL string
                            ' literals.
                            strSql &= " WHERE SENSOR = '" & Replace(dev.AllGasData.Read.GasName(intID - 1), "'", "''") & "'"
                            strSql &= " AND UNIT = '" & Replace(dev.AllGasData.Read.Unit(intID - 1), "'", "''") & "'"
                            strSql &= " AND FULLSCALE = " & CStr(dev.AllGasData.Read.FullScale(intID - 1))
                            ' If no master row is found and the scalar comes back as Nothing, CInt
                            ' gives 0. The sensor is then skipped with only a debug line.
                            intSensorID = CInt(dbcon.SelectSqlScalar(strSql))
                            If intSensorID > 0 Then
                                ' The mask text is a 1 followed by intSensorID minus one zeros,
                                ' for example ID 3 gives "100". Bin2Dec converts it, and the
                                ' result is ORed into SensorBitNum.
                                dev.SensorBitNum = dev.SensorBitNum Or g_ClsOther.Bin2Dec("1".PadRight(intSensorID, "0"))
                                strSql = "INSERT INTO T_SENSOR"
                                strSql &= " (ID, SEND_NO, SERIAL_NO, SENSOR_NO, SENSOR_ID,"
                                strSql &= " ENABLE, ALARM1, ALARM2, TWA, STEL,"
                                If dev.Model = "GX-2003" Then
                                    strSql &= " CAL_ZERO_VAL, CAL_FACTOR_VAL, ZERO_CHASE,"
                                End If
                                strSql &= " CONCENTRATION )"
                                strSql &= " VALUES ("
                                strSql &= " " & intMaxID & ""
                                strSql &= " ,0"
                                strSql &= " ," & dbcon.Val2SqlStr(dev.SerialNo)
                                ' SENSOR_NO is stored 1-based while the device arrays are indexed
                                ' 0-based, hence intID - 1 throughout the loop.
                                strSql &= " ," & dbcon.Val2SqlStr(intID)
                                strSql &= " ," & dbcon.Val2SqlStr(intSensorID)
                                strSql &= " , -1"
                                strSql &= " ," & dbcon.Val2SqlStr(dev.FirstAlarm.Read.SensorValue(intID - 1))
                                strSql &= " ," & dbcon.Val2SqlStr(dev.SecondAlarm.Read.SensorValue(intID - 1))
                                strSql &= " ," & dbcon.Val2SqlStr(dev.TWAAlarm.Read.SensorValue(intID - 1))
                                strSql &= " ," & dbcon.Val2SqlStr(dev.STELAlarm.Read.SensorValue(intID - 1))
                                If dev.Model = "GX-2003" Then
                                    strSql &= " ," & dbcon.Val2SqlStr(dev.ZeroCalibration.Read.SensorValue(intID - 1))
                                    strSql &= " ," & dbcon.Val2SqlStr(dev.GasCalibration.Read.SensorValue(intID - 1))
                                    strSql &= " ," & dbcon.Val2SqlStr(dev.ZeroChase.Read.Sensor(intID - 1))
                                End If
                                strSql &= " ," & dbcon.Val2SqlStr(dev.AutoCALDensity.Read.SensorValue(intID - 1))
                                strSql &= ")"

                                dbcon.ExecuteSql(strSql)
                            Else
                                Debug.WriteLine("Invalide m_sensormaster")
                            End If

                        End If
                    Next intID

                    ' Read failures are reported only after the rows are written. The cradle is
                    ' marked as failed and a message is logged, but the transaction still goes on
                    ' to commit.
                    If flgExpFail = True Then
                        g_Stations.ItemFromAddress(1).CradleStatus(dev.CradleChannel - 1) = BaseStation.EnumStatus.STS_FAILURE
                        strMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message598"), dev.SerialNo, "", "")
                        Call WriteLogList(1, strMsg)
                    End If

                    strMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message100"), dev.SerialNo, "", "")
                    Call WriteLogList(1, strMsg)

                    ' For GX-2003, calibration history is read for every named sensor into the
                    ' same transaction. A failed history read is logged but does not stop the run
                    ' or the commit.
                    If dev.Model = "GX-2003" Then
                        Dim datCalDate As Date
                        datCalDate = Nothing
                        For intId As Integer = 1 To dev.SensorCount
                            If dev.AllGasData.Read.GasName(intId - 1) <> "" Then
                                intResult = dev.CalibrationHistoryRead(intMaxID, intId, datCalDate, dbcon)
                                If intResult <> 0 Then
                                    strMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message574"), dev.SerialNo, "'" & g_ClsAppMessage.GetMessage("String063") & "'", "")
                                    Call WriteLogList(1, strMsg)
                                End If
                            End If
                        Next intId
                    End If

                    If dev.Model = "GX-2009" And dev.BumpVer = True Then

                        ' The result of the bump read is not checked here, because intResult is
                        ' reassigned by the next call.
                        intResult = dev.LastBumpRead(intMaxID, dbcon)

                    End If

                    intResult = dev.LastCalibrationHistoryRead(intMaxID, dbcon)

                    ' A failure here rolls back everything written in this transaction: the device
                    ' row, the sensor rows and the histories. Nothing from this run is stored, and
                    ' -9 tells the caller so.
                    If intResult <> 0 Then
                        dbcon.RollbackTrans()
                        Return -9
                    End If

                    dbcon.CommitTrans()

                    ' dev.ID is set only after a successful commit, so a rolled-back run leaves it
                    ' unchanged.
                    dev.ID = intMaxID

                Catch objExp As ThreadAbortException

                Catch objExp As Exception
                    ' Rolling back discards every row written so far in this run. The Finally
                    ' block still disconnects.
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, objExp.Message & ControlChars.CrLf & objExp.StackTrace)
                    dbcon.RollbackTrans()
                    strMsg = g_ClsAppMessage.GetMessage("Message568")
                    Call WriteLogList(1, strMsg)

                    Return -9
                End Try

            Finally
                ' The Finally block runs on every path, including the early Return -9 calls
                ' inside, so the connection is always released once it has been created.
                If Not dbcon Is Nothing Then
                    dbcon.Disconnect()
                    dbcon = Nothing
                End If
            End Try

            ' Log download runs after the connection is closed and only when intTmp is 1. Its
            ' result does not change the return value: the function ends without an explicit
            ' Return and so yields the Integer default 0.
            dev.Downloaded = False
            If dev.intTmp = 1 Then
                dev.datetimeTmp = Now
                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "S " & CStr(Now))
                intResult = Me.DownloadLogs(dev)
                Dim datSpent As TimeSpan = Now.Subtract(dev.datetimeTmp)
                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "E " & CStr(Now))

                ' Only the Minutes and Seconds parts of the span are printed. A 75-second download
                ' shows as 01:15, and hours are dropped, so 1:02:05 shows as 02:05.
                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Download DM->PC (" & dev.SerialNo & ") " & Format(datSpent.Minutes, "00") & ":" & Format(datSpent.Seconds, "00"))
            End If

        Catch objExp As ThreadAbortException
            ' An abort during the device reads or the log download ends here. An abort inside the
            ' database block is caught by the inner handler instead.
            strMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), g_ClsAppMessage.GetMessage("String171"), "", "")
            Call WriteLogList(1, strMsg)

            Return -9
        Catch objExp As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, objExp.Message & ControlChars.CrLf & objExp.StackTrace)
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            Call WriteLogList(1, strMsg)

            Return -10
        End Try

    End Function


End Class
