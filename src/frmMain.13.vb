' Part of the main form that finishes a calibration run on the devices of station address 1 and
' records per-sensor correction values in T_CALLOG. getCalResult first flushes each calibrating
' device, writing the PC clock into GX-2001 units beforehand, and counts the successes for
' UpdateCheck. It then calls setProcErrorLog, which moves devices that already carry an error code
' to an error status, lights their cradle red and logs them as failed, so only the rest go on to
' the per-model result reading. Rows with CAL_NO 0 and CAL_DATE_PC equal to 9999-12-31 act as the
' source values; each is copied into a numbered row stamped with the PC calibration time, and the
' second pass then clears CAL_DATE_PC on every device's CAL_NO 0 rows. SolenoidSignal exchanges
' the state of a named signal control on the UI thread and returns its previous state.
Option Strict Off
Option Explicit On 
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	'************************************************************************************************
	'*  機能　：補正値の取得処理
	'*  関数名：getCalResult
	'*     引数：(In)     calDatePc
	'*　　　　　(In)     logOleDB
	'*　返り値：無し
	'*    機能：
	'************************************************************************************************
    Private Sub getCalResult(ByVal calDatePc As Date, ByVal logOleDB As General.OleDbCon)
        ' calDatePc is the PC-side time of the run and is written into CAL_DATE_PC of every row
        ' this method adds. Errors raised here use vbObjectError + 513 so the Catch blocks can
        ' tell an already logged communication failure from an unexpected exception. The raise
        ' after setProcErrorLog sits outside any Try and passes straight to the caller.
        Dim SqlStr As String
        Dim myObj As Object
        Dim myReader As OleDb.OleDbDataReader
        Dim CalNo As Integer
        Dim LogMsg As String
        Dim newCalNo As Integer
        Dim iRet As Integer
        Dim cal_date As Date
        Dim udpDatetime As Date
        Dim afterCal As Single
        Dim beforeCal As Single
        Dim updateFlag As Boolean
        Dim cnt As Integer = 0
        Dim tspan As TimeSpan
        Dim calList() As StructureCal
        ' Sentinel that selects the source rows: CAL_NO 0 and CAL_DATE_PC equal to this date.
        ' Setting CAL_DATE_PC to NULL later takes a row out of that set.
        Dim getFromCalBaseDate As Date = #12/31/9999#

        '更新件数チェック処理(calキャリブレーション完了の用機がある場合更新(update T_CALLOG))
        cnt = 0
        ' First pass. Only devices in Calibration status are flushed. booleanTmp becomes True only
        ' when every step succeeds for a calibrating device, and False for any device that is not
        ' calibrating. A calibrating device whose step fails keeps its earlier value and is not
        ' counted in cnt.
        For Each device As BaseDevice In g_Stations.ItemFromAddress(1).Devices
            Try
                If device.Status = BaseDevice.EnumStatus.Calibration Then
                    ' GX-2001 units get the current PC time written before the flush. If that
                    ' write fails, the flush and the count are skipped for the device.
                    If device.Model = "GX-2001" Then
                        'GX-2001の場合、calキャリブレーション完了時に補正値を取得する
                        iRet = device.DateTimeWrite(Now)
                        If iRet <> BaseDevice.EnumErrorCode.ERROR_SUCCESS Then
                            LogMsg = g_ClsAppMessage.GetMessage("Message061")
                            WriteLogList(1, LogMsg)
                            device.err = General.EnumResult.COMMUNICATION_ERROR
                            ' Raising jumps to the Catch below. That Catch recognises this number,
                            ' skips the generic logging because the message is already in the
                            ' list, and releases the device's source rows.
                            Err.Raise(vbObjectError + 513, , LogMsg)
                        End If

                    End If
                    'メモリデータ（残っていたら..）をEEPROMに書く
                    iRet = device.FlushMemoryDataUpdate
                    If iRet <> BaseDevice.EnumErrorCode.ERROR_SUCCESS Then
                        LogMsg = g_ClsAppMessage.GetMessage("Message061")
                        WriteLogList(1, LogMsg)
                        device.err = General.EnumResult.COMMUNICATION_ERROR
                        Err.Raise(vbObjectError + 513, , LogMsg)
                    End If

                    device.booleanTmp = True
                    cnt = cnt + 1

                    't_callogがCal_date_pcをキーにupdateするため、
                    'Calibration終了時にはCal_date_pcを消さないとならない。
                Else
                    device.booleanTmp = False
                End If
            Catch ex As Exception
                ' Only exceptions not raised above set err to -9 and write a stack trace to the
                ' application log. In every case the CAL_NO 0 rows of this serial get CAL_DATE_PC
                ' cleared, so the sentinel queries in the second pass no longer match them.
                If Err.Number <> vbObjectError + 513 Then
                    device.err = -9
                    device.ErrDescription = "4936:ExecuteCalibration() " & ex.Message()
                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                End If
                SqlStr = "UPDATE " & "T_CALLOG" & " SET" & _
                         " CAL_DATE_PC = NULL "
                SqlStr = SqlStr & " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(device.SerialNo)
                SqlStr = SqlStr & " AND CAL_NO = 0"
                logOleDB.ExecuteSql(SqlStr)
            End Try
        Next

        ' UpdateCheck receives the number of devices flushed successfully. Its failure is only
        ' logged as Message576 and does not stop the run.
        iRet = UpdateCheck(cnt)
        If iRet <> BaseDevice.EnumErrorCode.ERROR_SUCCESS Then
            LogMsg = g_ClsAppMessage.GetMessage("Message576")
            WriteLogList(1, LogMsg)
        End If

        ' setProcErrorLog turns each calibrating device with a nonzero err into CalibrationError
        ' and logs it, so the second pass only sees devices still in Calibration. It returns -1
        ' when none are left, and the raise then leaves this method before the second pass.
        iRet = setProcErrorLog(calDatePc, BaseDevice.EnumStatus.Calibration, logOleDB)
        If iRet <> BaseDevice.EnumErrorCode.ERROR_SUCCESS Then
            Err.Raise(vbObjectError + 513)
        End If

        ' calList is reset here and again for each GX-2001 device, so entries never carry over
        ' from one device to another.
        calList = Nothing

        ' Second pass: read results from each device still in Calibration. Every device in the
        ' collection, calibrating or not, reaches the Finally, which clears CAL_DATE_PC on its
        ' CAL_NO 0 rows after the model branch has copied them.
        For Each device As BaseDevice In g_Stations.ItemFromAddress(1).Devices
            Try
                If device.Status = BaseDevice.EnumStatus.Calibration Then
                    '----- 補正値の取得 -----
                    iRet = device.LastCalibrationHistoryRead(device.ID, logOleDB)
                    If iRet <> BaseDevice.EnumErrorCode.ERROR_SUCCESS Then
                        LogMsg = g_ClsAppMessage.GetMessage("Message061")
                        WriteLogList(1, LogMsg)
                        device.err = General.EnumResult.COMMUNICATION_ERROR
                        Err.Raise(vbObjectError + 513, , LogMsg)
                    End If

                    ' For GX-2003, each sensor slot with a non-empty name is handled separately.
                    ' CalNo counts slots from 1 while Sensor is indexed from 0, and CalNo is
                    ' stored as SENSOR_NO.
                    If device.Model = "GX-2003" Then
                        '-----　複数センサー且つ１台のチャージャーに差しているGX-2003の場合	----- 
                        For CalNo = 1 To device.SensorCount
                            If device.Sensor(CalNo - 1) <> "" Then

                                ' A failed read raises and abandons the remaining sensors of this
                                ' device. Rows already inserted for earlier sensors stay in the
                                ' table.
                                iRet = device.CalibrationHistoryRead(device.ID, CalNo, calDatePc, logOleDB)
                                If iRet <> BaseDevice.EnumErrorCode.ERROR_SUCCESS Then
                                    LogMsg = g_ClsAppMessage.GetMessage("Message061")
                                    WriteLogList(1, LogMsg)
                                    device.err = General.EnumResult.COMMUNICATION_ERROR
                                    Err.Raise(vbObjectError + 513, , LogMsg)
                                Else
                                    '２重登録されるのを防ぐためselectしてinsertを行う
                                    SqlStr = "SELECT COUNT(*) FROM T_CALLOG"
                                    SqlStr = SqlStr & " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(device.SerialNo)
                                    SqlStr = SqlStr & " AND ID = " & logOleDB.Val2SqlStr(device.ID)
                                    SqlStr = SqlStr & " AND CAL_NO <> 0"
                                    SqlStr = SqlStr & " AND CAL_DATE_PC = " & logOleDB.Val2SqlStr(calDatePc)
                                    SqlStr = SqlStr & " AND SENSOR_NO = " & logOleDB.Val2SqlStr(CalNo)
                                    myObj = logOleDB.SelectSqlScalar(SqlStr)
                                    ' A row for this serial, ID, sensor and calDatePc with a
                                    ' nonzero CAL_NO means this run is already stored, so nothing
                                    ' is added. Because Option Strict is Off, the Object count is
                                    ' compared with 0 by late binding.
                                    If myObj = 0 Then
                                        ' The new CAL_NO is one more than the largest in the whole
                                        ' table, not per device. On an empty table MAX gives NULL
                                        ' and numbering starts at 1. For example, a largest CAL_NO
                                        ' of 41 gives 42.
                                        SqlStr = "SELECT MAX(CAL_NO)+1 AS NEW_CAL_NO"
                                        SqlStr = SqlStr & " FROM T_CALLOG"
                                        myObj = logOleDB.SelectSqlScalar(SqlStr)
                                        If myObj Is System.DBNull.Value Then
                                            newCalNo = 1
                                        Else
                                            newCalNo = CInt(myObj)
                                        End If

                                        ' Reads the source row for this serial and sensor. If
                                        ' there is none, updateFlag stays False and nothing is
                                        ' inserted for the sensor.
                                        SqlStr = "SELECT CAL_DATE, BEFORE_CAL, AFTER_CAL FROM T_CALLOG"
                                        SqlStr = SqlStr & " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(device.SerialNo)
                                        SqlStr = SqlStr & " AND SENSOR_NO = " & logOleDB.Val2SqlStr(CalNo)
                                        SqlStr = SqlStr & " AND CAL_NO = 0"
                                        SqlStr = SqlStr & " AND CAL_DATE_PC = " & logOleDB.Val2SqlStr(getFromCalBaseDate)

                                        myReader = logOleDB.SelectSql(SqlStr)
                                        updateFlag = False
                                        If myReader.Read Then
                                            udpDatetime = myReader.GetValue(0)
                                            beforeCal = myReader.GetValue(1)
                                            afterCal = myReader.GetValue(2)
                                            updateFlag = True
                                        End If
                                        myReader.Close()
                                        If updateFlag = True Then
                                            ' A source CAL_DATE at or after calDatePc counts as a
                                            ' result of this run and is copied with JUDGE True. An
                                            ' earlier one gets calDatePc as CAL_DATE, -1 for both
                                            ' values and JUDGE False, and the device is flagged as
                                            ' failed. For example, with calDatePc 10:00, a
                                            ' CAL_DATE of 10:05 passes and 09:55 fails.
                                            If DateTime.Compare(udpDatetime, calDatePc) >= 0 Then
                                                SqlStr = "INSERT INTO " & "T_CALLOG" & " ("
                                                SqlStr = SqlStr & " ID, SERIAL_NO, SENSOR_NO, CAL_NO, CAL_DATE, CAL_DATE_PC,"
                                                SqlStr = SqlStr & " BEFORE_CAL, AFTER_CAL, JUDGE, SEND_NO"
                                                SqlStr = SqlStr & " ) VALUES ("
                                                SqlStr = SqlStr & " " & logOleDB.Val2SqlStr(device.ID)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(device.SerialNo)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(CalNo)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(newCalNo)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(udpDatetime)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(calDatePc)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(beforeCal)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(afterCal)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(True)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(device.SendNo)
                                                SqlStr = SqlStr & ")"
                                            Else
                                                SqlStr = "INSERT INTO " & "T_CALLOG" & " ("
                                                SqlStr = SqlStr & " ID, SERIAL_NO, SENSOR_NO, CAL_NO, CAL_DATE, CAL_DATE_PC,"
                                                SqlStr = SqlStr & " BEFORE_CAL, AFTER_CAL, JUDGE, SEND_NO"
                                                SqlStr = SqlStr & " ) VALUES ("
                                                SqlStr = SqlStr & " " & logOleDB.Val2SqlStr(device.ID)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(device.SerialNo)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(CalNo)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(newCalNo)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(calDatePc)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(calDatePc)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(-1)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(-1)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(False)
                                                SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(device.SendNo)
                                                SqlStr = SqlStr & ")"
                                                device.CalibrationIsFail = True
                                            End If
                                            logOleDB.ExecuteSql(SqlStr)

                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If

                    ' GX-2009 follows the GX-2003 rules but skips the per-sensor device read and
                    ' the duplicate COUNT check. Its values come only from the source rows already
                    ' in T_CALLOG.
                    If device.Model = "GX-2009" Then
                        For CalNo = 1 To device.SensorCount
                            If device.Sensor(CalNo - 1) <> "" Then
                                '-----　GX-2009のデッキにカセットをセットした場合	----- 

                                SqlStr = "SELECT MAX(CAL_NO)+1 AS NEW_CAL_NO"
                                SqlStr = SqlStr & " FROM T_CALLOG"
                                myObj = logOleDB.SelectSqlScalar(SqlStr)
                                If myObj Is System.DBNull.Value Then
                                    newCalNo = 1
                                Else
                                    newCalNo = CInt(myObj)
                                End If

                                SqlStr = "SELECT CAL_DATE, BEFORE_CAL, AFTER_CAL FROM T_CALLOG"
                                SqlStr = SqlStr & " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(device.SerialNo)
                                SqlStr = SqlStr & " AND SENSOR_NO = " & logOleDB.Val2SqlStr(CalNo)
                                SqlStr = SqlStr & " AND CAL_NO = 0"
                                SqlStr = SqlStr & " AND CAL_DATE_PC = " & logOleDB.Val2SqlStr(getFromCalBaseDate)

                                myReader = logOleDB.SelectSql(SqlStr)
                                updateFlag = False
                                If myReader.Read Then
                                    cal_date = myReader.GetValue(0)
                                    beforeCal = myReader.GetValue(1)
                                    afterCal = myReader.GetValue(2)
                                    updateFlag = True
                                End If
                                myReader.Close()
                                If updateFlag = True Then
                                    ' Same time rule as GX-2003: a source CAL_DATE before
                                    ' calDatePc is stored with -1 values and JUDGE False, and
                                    ' marks the device as failed.
                                    If DateTime.Compare(cal_date, calDatePc) >= 0 Then
                                        SqlStr = "INSERT INTO " & "T_CALLOG" & " ("
                                        SqlStr = SqlStr & " ID, SERIAL_NO, SENSOR_NO, CAL_NO, CAL_DATE, CAL_DATE_PC,"
                                        SqlStr = SqlStr & " BEFORE_CAL, AFTER_CAL, JUDGE, SEND_NO"
                                        SqlStr = SqlStr & " ) VALUES ("
                                        SqlStr = SqlStr & " " & logOleDB.Val2SqlStr(device.ID)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(device.SerialNo)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(CalNo)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(newCalNo)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(cal_date)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(calDatePc)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(beforeCal)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(afterCal)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(True)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(device.SendNo)
                                        SqlStr = SqlStr & ")"
                                    Else
                                        SqlStr = "INSERT INTO " & "T_CALLOG" & " ("
                                        SqlStr = SqlStr & " ID, SERIAL_NO, SENSOR_NO, CAL_NO, CAL_DATE, CAL_DATE_PC,"
                                        SqlStr = SqlStr & " BEFORE_CAL, AFTER_CAL, JUDGE, SEND_NO"
                                        SqlStr = SqlStr & " ) VALUES ("
                                        SqlStr = SqlStr & " " & logOleDB.Val2SqlStr(device.ID)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(device.SerialNo)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(CalNo)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(newCalNo)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(calDatePc)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(calDatePc)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(-1)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(-1)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(False)
                                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(device.SendNo)
                                        SqlStr = SqlStr & ")"
                                        device.CalibrationIsFail = True
                                    End If
                                    logOleDB.ExecuteSql(SqlStr)
                                End If
                            End If
                        Next
                    End If

                    ' GX-2001 has no per-sensor loop. All its source rows are read at once,
                    ' ordered by SENSOR_NO, into calList. Each row is judged against
                    ' device.datetimeTmp rather than calDatePc.
                    If device.Model = "GX-2001" Then
                        '-----　GX-2001のキャリブレーションの場合	----- 

                        SqlStr = "SELECT CAL_DATE, SENSOR_NO, BEFORE_CAL, AFTER_CAL FROM T_CALLOG"
                        SqlStr = SqlStr & " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(device.SerialNo)
                        SqlStr = SqlStr & " AND CAL_NO = 0"
                        SqlStr = SqlStr & " AND CAL_DATE_PC = " & logOleDB.Val2SqlStr(getFromCalBaseDate)

                        SqlStr = SqlStr & " ORDER BY SENSOR_NO"
                        myReader = logOleDB.SelectSql(SqlStr)

                        Dim ci As Short = 0
                        Dim nni As Short
                        calList = Nothing
                        While myReader.Read
                            ' ReDim Preserve grows calList by one entry per row, so after n rows
                            ' its upper bound is n-1. With no rows it stays Nothing.
                            ReDim Preserve calList(ci)
                            udpDatetime = myReader.GetValue(0)
                            ' calキャリブレーション時間とPC時間の差が1時間以上有った場合
                            tspan = device.datetimeTmp.Subtract(udpDatetime)        'get time前に複数のデバイス処理をすると、時間を取るのが遅れて取得出来ない為
                            ' A source time is accepted only when it lies at least 30 minutes but
                            ' less than one hour before device.datetimeTmp. For example, with
                            ' datetimeTmp at 10:45, a CAL_DATE of 10:00 gives 45 minutes and
                            ' passes. 10:30 gives 15 minutes and 09:40 gives 65, and both fail
                            ' with -1 values. A CAL_DATE after datetimeTmp gives a negative span
                            ' and also fails.
                            If tspan.TotalHours >= 1 Or tspan.TotalMinutes < 30 Then
                                device.CalibrationIsFail = True
                                calList(ci).judge = False
                                calList(ci).afterCal = -1
                                calList(ci).beforeCal = -1
                            Else
                                calList(ci).judge = True
                                ' Column 2 is BEFORE_CAL and goes into afterCal, and column 3 goes
                                ' into beforeCal. The insert below writes afterCal into BEFORE_CAL
                                ' and beforeCal into AFTER_CAL, so each stored column keeps its
                                ' source value.
                                calList(ci).afterCal = myReader.GetValue(2)
                                calList(ci).beforeCal = myReader.GetValue(3)
                            End If
                            ' CAL_DATE and SENSOR_NO are copied for rejected rows too, so the
                            ' stored row keeps the device time even when judged False.
                            calList(ci).cal_date = myReader.GetValue(0)
                            calList(ci).sensorNo = myReader.GetValue(1)
                            ci = ci + 1
                        End While
                        myReader.Close()

                        ' CAL_NO is fetched once and then increased for each inserted row, so this
                        ' device's sensors get consecutive numbers. For example, with a largest
                        ' CAL_NO of 41 and three source rows, they become 42, 43 and 44.
                        SqlStr = "SELECT MAX(CAL_NO)+1 AS NEW_CAL_NO"
                        SqlStr = SqlStr & " FROM T_CALLOG"
                        myObj = logOleDB.SelectSqlScalar(SqlStr)
                        If myObj Is System.DBNull.Value Then
                            newCalNo = 1
                        Else
                            newCalNo = CInt(myObj)
                        End If

                        myReader.Close()

                        ' If() maps a Nothing list to an upper bound of -1, so the loop runs zero
                        ' times when no source row was found.
                        For nni = 0 To If(calList Is Nothing, -1, calList.GetUpperBound(0))
                            SqlStr = "INSERT INTO " & "T_CALLOG" & " ("
                            SqlStr = SqlStr & " ID, SERIAL_NO, SENSOR_NO, CAL_NO, CAL_DATE, CAL_DATE_PC,"
                            SqlStr = SqlStr & " BEFORE_CAL, AFTER_CAL, JUDGE, SEND_NO"
                            SqlStr = SqlStr & " ) VALUES ("
                            SqlStr = SqlStr & " " & logOleDB.Val2SqlStr(device.ID)
                            SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(device.SerialNo)
                            SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(calList(nni).sensorNo)
                            SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(newCalNo)
                            SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(calList(nni).cal_date)
                            SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(calDatePc)
                            SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(calList(nni).afterCal)
                            SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(calList(nni).beforeCal)
                            SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(calList(nni).judge)
                            SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(device.SendNo)
                            SqlStr = SqlStr & ")"
                            logOleDB.ExecuteSql(SqlStr)

                            newCalNo = newCalNo + 1
                        Next
                    End If
                End If
            Catch ex As Exception
                ' As in the first pass, only unexpected exceptions overwrite err with -9 and are
                ' logged with their stack trace. Raised ones were logged where they occurred.
                If Err.Number <> vbObjectError + 513 Then
                    device.err = -9
                    device.ErrDescription = "5155:ExecuteCalibration() " & ex.Message()
                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                End If
            Finally
                ' Runs for every device in the loop, including those not calibrating and those
                ' that failed. After it, the sentinel queries no longer match these rows.
                SqlStr = "UPDATE " & "T_CALLOG" & " SET" & _
                         " CAL_DATE_PC = NULL "
                SqlStr = SqlStr & " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(device.SerialNo)
                SqlStr = SqlStr & " AND CAL_NO = 0"
                logOleDB.ExecuteSql(SqlStr)
            End Try
        Next
    End Sub


    '************************************************************************************************
    '*  機能　：処理完了確認
    '*  関数名：setProcErrorLog
    '*     引数：(In)     logDate (*)処理終わりの時刻（機器の処理終了時間ではない）
    '*　　　　　(In)     sts     処理の種別
    '*　　　　　(In)     logOleDB
    '*　返り値：処理中のデバイスが無い場合 -1
    '*    機能：処理が規程回数終わったかをチェック
    '*      　ログに処理終了データを残してLED点灯
    '************************************************************************************************
    Private Function setProcErrorLog(ByVal logDate As Date, ByVal sts As BaseDevice.EnumStatus, ByVal logOleDB As General.OleDbCon) As Integer

        ' Walks the same device collection as getCalResult and acts only on devices whose Status
        ' equals sts. It returns -1 when no device in that status has err 0, and ERROR_SUCCESS
        ' otherwise. The empty Finally adds no handling, so database or LED exceptions reach the
        ' caller.
        Dim SqlStr As String
        Dim myObj As Object
        Dim newTestNo As Integer
        Dim newCalNo As Integer
        Dim ret As Integer
        Dim flag As Boolean = False

        Try
            For Each device As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                ' Devices in sts with a nonzero err move to the matching error status, so a later
                ' check on sts no longer sees them, and their cradle LED is set red.
                If device.Status = sts And device.err <> 0 Then '点滅中のもの
                    If sts = BaseDevice.EnumStatus.Calibration Then
                        device.Status = BaseDevice.EnumStatus.CalibrationError
                        ret = g_Stations.ItemFromAddress(1).CradleLEDWrite(device.CradleChannel, BaseStation.EnumLED.RED)
                        ' The failure row uses SENSOR_NO 0, logDate for both dates, -1 for
                        ' BEFORE_CAL, the device's error code in AFTER_CAL and JUDGE False. CAL_NO
                        ' is MAX+1 over the table, starting at 1 when it is empty, so the row
                        ' never has the CAL_NO 0 of source rows.
                        SqlStr = "SELECT MAX(CAL_NO)+1 AS NEW_CAL_NO" _
                                & " FROM T_CALLOG"

                        myObj = logOleDB.SelectSqlScalar(SqlStr)
                        If myObj Is System.DBNull.Value Then
                            newCalNo = 1
                        Else
                            newCalNo = CInt(myObj)
                        End If

                        SqlStr = "INSERT INTO " & "T_CALLOG" & " ("
                        SqlStr = SqlStr & " ID, SERIAL_NO, SENSOR_NO, CAL_NO, CAL_DATE, CAL_DATE_PC,"
                        SqlStr = SqlStr & " BEFORE_CAL, AFTER_CAL, JUDGE, SEND_NO"
                        SqlStr = SqlStr & " ) VALUES ("
                        SqlStr = SqlStr & " " & logOleDB.Val2SqlStr(device.ID)
                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(device.SerialNo)
                        SqlStr = SqlStr & " ,0"
                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(newCalNo)
                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(logDate)
                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(logDate)
                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(-1)
                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(device.err)
                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(False)
                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(device.SendNo)
                        SqlStr = SqlStr & ")"
                        logOleDB.ExecuteSql(SqlStr)


                    ElseIf sts = BaseDevice.EnumStatus.Bump Then

                        ' Bump errors go to T_TESTLOG instead. TEST_NO is numbered the same way,
                        ' the error code goes into TEST_RESULT and -1 into CONCENTRATION.
                        device.Status = BaseDevice.EnumStatus.BumpError
                        ret = g_Stations.ItemFromAddress(1).CradleLEDWrite(device.CradleChannel, BaseStation.EnumLED.RED)
                        SqlStr = "SELECT MAX(TEST_NO)+1 AS NEW_CAL_NO" _
                                & " FROM T_TESTLOG"
                        myObj = logOleDB.SelectSqlScalar(SqlStr)
                        If myObj Is System.DBNull.Value Then
                            newTestNo = 1
                        Else
                            newTestNo = CInt(myObj)
                        End If

                        SqlStr = "INSERT INTO T_TESTLOG"
                        SqlStr = SqlStr & " (ID, SERIAL_NO, SENSOR_NO, TEST_NO, TEST_DATE, TEST_DATE_PC,"
                        SqlStr = SqlStr & " TEST_RESULT, CONCENTRATION, JUDGE, SEND_NO)"
                        SqlStr = SqlStr & " VALUES ("
                        SqlStr = SqlStr & " " & logOleDB.Val2SqlStr(device.ID)
                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(device.SerialNo)
                        SqlStr = SqlStr & " ,0"
                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(newTestNo)
                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(logDate)
                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(logDate)
                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(device.err)
                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(-1)
                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(False)
                        SqlStr = SqlStr & " ," & logOleDB.Val2SqlStr(device.SendNo)
                        SqlStr = SqlStr & ")"
                        logOleDB.ExecuteSql(SqlStr)
                    End If

                ElseIf device.Status = sts And device.err = 0 Then
                    ' Any device still in sts without an error makes the function return
                    ' ERROR_SUCCESS instead of -1.
                    flag = True     '処理中のデバイス有り
                End If
            Next
        Finally
        End Try

        If flag = False Then
            Return -1
        End If

        Return BaseDevice.EnumErrorCode.ERROR_SUCCESS

    End Function

    ''' <summary>
    ''' Callable from any thread. Off the UI thread it marshals the call through Invoke with
    ''' DelegateSolenoidSignal and waits for the result, since the signal controls belong to the
    ''' form.
    ''' </summary>
    Private Function SolenoidSignal(ByVal Name As String, ByVal sig As Signal.EnumSignal) As Signal.EnumSignal

        If Me.InvokeRequired Then
            Return CType(Me.Invoke(New DelegateSolenoidSignal(AddressOf SolenoidSignal_), Name, sig), Signal.EnumSignal)
        Else
            Return SolenoidSignal_(Name, sig)
        End If

    End Function

    ''' <summary>
    ''' Finds the control named Name among the children of pnlSolenoidSignal, sets its Status to sig
    ''' and returns the Status it had before, so each call works as an exchange.
    ''' </summary>
    Private Function SolenoidSignal_(ByVal Name As String, ByVal sig As Signal.EnumSignal) As Signal.EnumSignal
        Dim signal_ As Signal
        Dim ret As Signal.EnumSignal

        ' With Option Strict Off, the control returned by the lookup is converted to Signal at run
        ' time. Status is then read and written on that control.
        signal_ = g_ClsOther.GetControlByName(Me.pnlSolenoidSignal.Controls, Name)
        ret = signal_.Status
        signal_.Status = sig

        Return ret
    End Function


End Class
