' Runs the timed steps of a gas calibration for the devices on the station at address 1 and keeps
' the calibration rows in T_CALLOG in step with them. setTmpTime picks a clock time for each
' device of one model by stepping back past hours already logged in T_CALLOG, then writes that
' time to the device. doCal handles one solenoid entry in three phases: it watches flow and
' density while the gas is open, sends calibration values and flags, then polls for results. Both
' methods mark devices through booleanTmp and err, and doCal acts only on devices whose err is
' still 0, so a device failed by one step is skipped by later ones. Errors raised with
' vbObjectError + 513 have already been logged and given an err code, so the catch blocks record
' only other exceptions, as err -9.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports CalibrationStation.General

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Method since 4384"
    ''' <summary>
    ''' booleanTmp ends True only for a device whose time was chosen and written without error.
    ''' Devices that are not handled get False. A failed write leaves booleanTmp as it was and sets
    ''' err -5.
    ''' </summary>
    Private Sub setTmpTime(ByVal logOleDB As OleDbCon)

        Dim tmpTime As Date
        Dim tmpDate As New Date(3155378112000000000)
        Dim tmpTimeSpan As TimeSpan
        Dim baseTime As Date
        baseTime = Now()

        For Each l_Device As BaseDevice In g_Stations.ItemFromAddress(1).Devices
            Try
                If l_Device.Status = BaseDevice.EnumStatus.Calibration And l_Device.Model = "GX-2001" Then
                    Dim res As Integer
                    Dim rsTmp As OleDbDataReader
                    Dim SQL As String
                    'KEY LOG
                    SQL = "SELECT CAL_DATE FROM T_CALLOG"
                    SQL &= " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(l_Device.SerialNo)
                    SQL &= " AND CAL_NO = 0"
                    SQL &= " ORDER BY CAL_DATE DESC"
                    rsTmp = logOleDB.SelectSql(SQL)
                    ' Removes the minutes but keeps the seconds, so 14:25:10 becomes 14:00:10.
                    ' This start of the hour is the first candidate slot.
                    tmpTime = DateAdd(Microsoft.VisualBasic.DateInterval.Minute, -1 * baseTime.Minute, baseTime)
                    Try
                        While rsTmp.Read()
                            tmpTimeSpan = tmpTime.Subtract(rsTmp.GetValue(0))
                            ' Rows come newest first, so each entry inside the current candidate
                            ' hour pushes the candidate back one hour, and the next older entry is
                            ' tested against the new slot. Example: from 14:00:10, entries at
                            ' 13:40 and 12:30 give spans of about 0.34 h and then 0.5 h. This
                            ' moves the candidate to 13:00:10 and then 12:00:10. An entry later
                            ' than the candidate gives a negative span and changes nothing.
                            If tmpTimeSpan.TotalHours >= 0 And tmpTimeSpan.TotalHours < 1 Then tmpTime = DateAdd(Microsoft.VisualBasic.DateInterval.Hour, -1, tmpTime)
                        End While
                    Finally
                        ' Closing in Finally frees the reader even when a row's value cannot be
                        ' subtracted from a Date, before the outer catch handles the exception.
                        rsTmp.Close()
                    End Try
                    ' The device gets the middle of the free hour; in the example above the
                    ' written time is 12:30:10.
                    tmpTime = DateAdd(Microsoft.VisualBasic.DateInterval.Minute, 30, tmpTime)

                    res = l_Device.DateTimeWrite(tmpTime)
                    ' datetimeTmp keeps the chosen time whether or not the write succeeded.
                    l_Device.datetimeTmp = tmpTime
                    If res <> 0 Then
                        Dim message As String = g_ClsAppMessage.GetMessage("Message061")
                        WriteLogList(1, message)
                        l_Device.err = -5
                        Err.Raise(vbObjectError + 513, , message)
                    End If
                    l_Device.booleanTmp = True
                Else
                    l_Device.booleanTmp = False
                End If

            Catch ex As Exception
                If Err.Number <> vbObjectError + 513 Then
                    l_Device.err = -9
                    l_Device.ErrDescription = "4450:ExecuteCalibration() " & ex.Message
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                End If


            End Try

        Next

    End Sub
    ''' <summary>
    ''' idx selects the solenoid entry whose gasBitNum, open time in seconds and per-gas
    ''' concentrations drive the run. A device takes part when it is in Calibration status, its err
    ''' is 0 and its SensorBitNum shares a bit with gasBitNum.
    ''' </summary>
    Private Sub doCal(ByVal idx As Integer, ByRef solenoidAry() As StructureSolenoidInfo, ByVal logOleDB As OleDbCon)
        Dim countDoneCalibrationNumber As Integer = 0

        Dim binGas As String
        Dim msg As String
        Dim res As Integer
        Dim SQL As String
        Dim currentCal As Integer
        Dim bitnum As Integer
        bitnum = solenoidAry(idx).gasBitNum
        Dim sTime As Integer = solenoidAry(idx).open
        Dim endTime As Date
        ' endTime is fixed before the start delay, so the delay uses up part of the open time. If
        ' FlowCheckStartTime is at least the open time, the watch loop does not run.
        endTime = Now.AddSeconds(sTime)
        System.Threading.Thread.Sleep(g_Setting.FlowCheckStartTime * 1000)  '秒換成毫秒
        While Now < endTime
            For Each l_Device As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                Try
                    If l_Device.Status = BaseDevice.EnumStatus.Calibration And (l_Device.SensorBitNum And bitnum) > 0 And l_Device.err = 0 Then
                        Dim i As Short
                        '再多讀一次

                        res = l_Device.ADValueRead()
                        If res <> 0 Then
                            msg = g_ClsAppMessage.GetMessage("Message061")
                            WriteLogList(1, msg)
                            l_Device.err = -5
                            Err.Raise(vbObjectError + 513, , msg)
                        End If

                        ' A channel 7 reading outside MiniFlow..MaxFlow counts against the
                        ' device's cradle. The log line shows MiniFlow and the reading.
                        If l_Device.MiniFlow > l_Device.ADValue.Read.Ch7 Or l_Device.MaxFlow < l_Device.ADValue.Read.Ch7 Then
                            Dim Cradle As Short = g_Stations.ItemFromAddress(1).CradleErrorCount(l_Device.CradleChannel - 1)
                            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "Low Flow (" & l_Device.SerialNo & ") [" & Cradle & "] " & l_Device.MiniFlow & ">" & l_Device.ADValue.Read.Ch7)
                            ' The count is kept per cradle on the station, indexed from a 1-based
                            ' CradleChannel, and this method never resets it, so errors add up
                            ' over passes. With TimeOutB 3, the fourth out-of-range reading fails
                            ' the device with err -4.
                            g_Stations.ItemFromAddress(1).CradleErrorCount(l_Device.CradleChannel - 1) += 1
                            If g_Stations.ItemFromAddress(1).CradleErrorCount(l_Device.CradleChannel - 1) > g_Setting.TimeOutB Then
                                msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message050"), l_Device.SerialNo, "", "")
                                WriteLogList(1, msg)
                                l_Device.err = -4
                                Err.Raise(vbObjectError + 513, , msg)
                            End If
                        End If

                        res = l_Device.NowDensityValueRead()
                        If res <> 0 Then
                            msg = g_ClsAppMessage.GetMessage("Message061")
                            WriteLogList(1, msg)
                            l_Device.err = -5
                            Err.Raise(vbObjectError + 513, , msg)
                        Else
                            Dim csd As String = ""
                            For i = 0 To (l_Device.NowDensityValue.Read.SensorValue.Length - 1)
                                csd &= l_Device.NowDensityValue.Read.SensorValue(i) & " "
                            Next
                            WriteLogList(2, "DN " & csd)
                        End If
                        ' Each matching device adds one second per pass, so a pass over n devices
                        ' takes at least n seconds and the last pass can run past endTime.
                        System.Threading.Thread.Sleep(1000)
                    End If

                Catch ex As Exception
                    If Err.Number <> vbObjectError + 513 Then
                        l_Device.err = -9
                        l_Device.ErrDescription = "4667:ExecuteCalibration() " & ex.Message
                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                    End If
                End Try
            Next


        End While

        binGas = g_ClsOther.Dec2Bin(bitnum)
        countDoneCalibrationNumber = 0

        Me.CommandEnable(-2)
        For Each l_Device As BaseDevice In g_Stations.ItemFromAddress(1).Devices
            ' Cleared first so that only devices whose values were all sent end this loop with
            ' booleanTmp True. The result loop polls only those devices.
            l_Device.booleanTmp = False
            Try
                If l_Device.Status = BaseDevice.EnumStatus.Calibration And (l_Device.SensorBitNum And bitnum) > 0 And l_Device.err = 0 Then
                    ' The arrays hold one slot per sensor command. For devices that use
                    ' AutoCALDensity, unselected sensors keep their current density values; for
                    ' other devices they keep -1.
                    Dim beforeValue(l_Device.SensorCmdCount - 1) As Single
                    Dim beforeCalibrationCmd(l_Device.SensorCmdCount - 1) As Boolean
                    For idxSensor As Integer = 1 To l_Device.SensorCmdCount
                        If l_Device.Model = "GX-2009" Then
                            beforeValue(idxSensor - 1) = l_Device.AutoCALDensity.Read.SensorValue(idxSensor - 1)
                        Else
                            beforeValue(idxSensor - 1) = -1
                        End If
                        beforeCalibrationCmd(idxSensor - 1) = False
                    Next
                    ' binGas is read from its right end, so position idxBit stands for
                    ' 2^(idxBit-1). Example: bitnum 5 gives "101", so idxBit 1 and 3 test the
                    ' values 1 and 4. With SensorBitNum 4, only idxBit 3 passes, so one sensor
                    ' receives concentration(2) and a True flag.
                    For idxBit As Integer = 1 To binGas.Length
                        If binGas.Substring(binGas.Length - idxBit, 1) = "1" Then
                            If (l_Device.SensorBitNum And (bitnum And 2 ^ (idxBit - 1))) > 0 Then 'idx~1 2~10 4~100 8~1000
                                '要校正
                                currentCal = getSensorCmdIdx(idxBit, l_Device)
                                ' A result of -1 from getSensorCmdIdx means the gas has no sensor
                                ' slot on this device, and the gas is skipped.
                                If currentCal <> -1 Then
                                    beforeValue(currentCal) = solenoidAry(idx).concentration(idxBit - 1)
                                    beforeCalibrationCmd(currentCal) = True

                                    ' Stamps every CAL_NO 0 row of this sensor with the fixed date
                                    ' built from ticks. When ExecuteSql returns 0, a new row is
                                    ' inserted instead. That row has the same date in both date
                                    ' columns, -1 as its before and after values, and JUDGE True.
                                    SQL = "UPDATE T_CALLOG"
                                    SQL = SQL & " SET"
                                    SQL = SQL & " CAL_DATE_PC = " & logOleDB.Val2SqlStr(New Date(3155378112000000000))
                                    SQL = SQL & " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(l_Device.SerialNo)
                                    SQL = SQL & " AND SENSOR_NO = " & logOleDB.Val2SqlStr(currentCal + 1)
                                    SQL = SQL & " AND CAL_NO = 0"
                                    If logOleDB.ExecuteSql(SQL) = 0 Then
                                        SQL = "INSERT INTO T_CALLOG ("
                                        SQL = SQL & " ID, SERIAL_NO, SENSOR_NO, CAL_NO, CAL_DATE, CAL_DATE_PC,"
                                        SQL = SQL & " BEFORE_CAL, AFTER_CAL, JUDGE, SEND_NO"
                                        SQL = SQL & " ) VALUES ("
                                        SQL = SQL & " " & logOleDB.Val2SqlStr(l_Device.ID)
                                        SQL = SQL & " ," & logOleDB.Val2SqlStr(l_Device.SerialNo)
                                        SQL = SQL & " ," & logOleDB.Val2SqlStr(currentCal + 1)
                                        SQL = SQL & " ,0"
                                        SQL = SQL & " ," & logOleDB.Val2SqlStr(New Date(3155378112000000000))
                                        SQL = SQL & " ," & logOleDB.Val2SqlStr(New Date(3155378112000000000))
                                        SQL = SQL & " ," & logOleDB.Val2SqlStr(-1)
                                        SQL = SQL & " ," & logOleDB.Val2SqlStr(-1)
                                        SQL = SQL & " ," & logOleDB.Val2SqlStr(True)
                                        SQL = SQL & " ,0"
                                        SQL = SQL & ")"
                                        logOleDB.ExecuteSql(SQL)

                                    End If
                                End If
                            End If
                        End If
                    Next

                    msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message064"), l_Device.SerialNo, "", "")
                    WriteLogList(1, msg)

                    ' For this model the order is: write the concentrations, send the per-sensor
                    ' flags, then write back the values held in AutoCALDensity.Read. Any non-zero
                    ' result stops the sequence at that step with err -5.
                    If l_Device.Model = "GX-2009" Then
                        res = l_Device.AutoCALDensityWrite(beforeValue)
                        If res <> 0 Then
                            msg = g_ClsAppMessage.GetMessage("Message061")
                            WriteLogList(1, msg)
                            l_Device.err = -5
                            Err.Raise(vbObjectError + 513, , msg)
                        End If

                        res = l_Device.GasCalibrationWrite(beforeCalibrationCmd)
                        If res <> 0 Then
                            msg = g_ClsAppMessage.GetMessage("Message061")
                            WriteLogList(1, msg)
                            l_Device.err = -5
                            Err.Raise(vbObjectError + 513, , msg)
                        End If

                        res = l_Device.AutoCALDensityWrite(l_Device.AutoCALDensity.Read.SensorValue)
                        If res <> 0 Then
                            msg = g_ClsAppMessage.GetMessage("Message061")
                            WriteLogList(1, msg)
                            l_Device.err = -5
                            Err.Raise(vbObjectError + 513, , msg)
                        End If
                    Else

                        ' Other models get the values alone in one call, with -1 left in the slots
                        ' of sensors that were not selected.
                        res = l_Device.GasCalibrationWrite2(beforeValue)
                        If res <> 0 Then
                            msg = g_ClsAppMessage.GetMessage("Message061")
                            WriteLogList(1, msg)
                            l_Device.err = -5
                            Err.Raise(vbObjectError + 513, , msg)
                        End If
                    End If
                    l_Device.booleanTmp = True
                    ' countDoneCalibrationNumber is the number of devices the result loop must
                    ' settle before it can end.
                    countDoneCalibrationNumber += 1
                End If
            Catch ex As Exception
                If Err.Number <> vbObjectError + 513 Then
                    l_Device.err = -9
                    l_Device.ErrDescription = "4755:ExecuteCalibration() " & ex.Message
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                End If
                ' On any failure, the PC calibration date of all this device's CAL_NO 0 rows is
                ' set to NULL, including rows stamped earlier in this loop.
                SQL = "UPDATE T_CALLOG SET CAL_DATE_PC = NULL "
                SQL = SQL & " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(l_Device.SerialNo)
                SQL = SQL & " AND CAL_NO = 0"
                logOleDB.ExecuteSql(SQL)
            End Try
        Next

        '校正完讀取結果
        Dim counter As Integer = 0
        ' Each pass visits the devices still flagged with booleanTmp. Every settled device,
        ' success or failure, takes one off the count, and the loop ends when the count reaches 0.
        While countDoneCalibrationNumber <> 0
            For Each l_Device As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                Try
                    If l_Device.Status = BaseDevice.EnumStatus.Calibration And (l_Device.SensorBitNum And bitnum) > 0 And l_Device.booleanTmp And l_Device.err = 0 Then
                        If l_Device.Model = "GX-2009" Then
                            l_Device.booleanTmp = False 'calibration check 時忽略
                            countDoneCalibrationNumber -= 1 '2009不需做檢查 所以扣掉
                            Continue For
                        Else
                            ' Any result other than 0 or -5 fails the device with err -5.
                            res = l_Device.GasCalibrationCheck2
                            If res <> -5 Then
                                If res <> 0 Then
                                    msg = g_ClsAppMessage.GetMessage("Message061")
                                    WriteLogList(1, msg)
                                    l_Device.err = -5
                                    Err.Raise(vbObjectError + 513, , msg)
                                End If
                                Dim idxBit As Integer
                                For idxBit = 1 To binGas.Length
                                    If binGas.Substring(binGas.Length - idxBit, 1) = "1" Then
                                        If (l_Device.SensorBitNum And (bitnum And 2 ^ (idxBit - 1))) > 0 Then 'idx~1 2~10 4~100 8~1000
                                            '要校正
                                            If l_Device.GasCalibration.Write.SensorIsOK(getSensorCmdIdx(idxBit, l_Device)) = False Then
                                                ' This method only ever sets CalibrationIsFail to
                                                ' True, never back to False, so a single failed
                                                ' sensor marks the whole device.
                                                l_Device.CalibrationIsFail = True
                                            End If
                                        End If
                                    End If
                                Next
                                l_Device.booleanTmp = False 'calibration check 完掰Fix True的就不要再做
                                countDoneCalibrationNumber -= 1
                            Else
                                ' -5 here means the result is not ready yet. booleanTmp stays
                                ' True, so the device is polled again on the next pass, up to 60
                                ' times in all, as for the zero calibration.
                                If counter > 60 Then
                                    msg = g_ClsAppMessage.GetMessage("Message061")
                                    WriteLogList(1, msg)
                                    l_Device.err = -5
                                    Err.Raise(vbObjectError + 513, , msg)
                                End If
                                ' counter is one total for the whole method, not one per device,
                                ' so waits by several devices use up the same allowance. Once it
                                ' passes 60, the next device found not ready fails with err -5.
                                counter += 1
                                System.Threading.Thread.Sleep(1000) '校正結果還沒好 
                                '第一次使用機器檢查程式所以再等等
                            End If
                        End If
                    End If
                Catch ex As Exception
                    If Err.Number <> vbObjectError + 513 Then
                        l_Device.err = -9
                        l_Device.ErrDescription = "4812:ExecuteCalibration() " & ex.Message
                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                    End If
                    SQL = "UPDATE T_CALLOG SET CAL_DATE_PC = NULL "
                    SQL = SQL & " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(l_Device.SerialNo)
                    SQL = SQL & " AND CAL_NO = 0"
                    logOleDB.ExecuteSql(SQL)
                    ' Counting the failure stops the while loop from waiting on this device. Its
                    ' booleanTmp stays True, but its non-zero err now makes later passes skip it.
                    countDoneCalibrationNumber -= 1
                End Try

            Next
        End While

    End Sub
#End Region

End Class
