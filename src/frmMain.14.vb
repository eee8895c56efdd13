Option Strict Off
Option Explicit On 
Imports CalibrationStation.General
Imports CalibrationStation.[Module]
Imports System.Data.OleDb
Imports System.Threading

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Air Calibration"
#Region "Function: AirCal"
   ''' <summary>
   ''' Runs a timed flow-monitoring window on the station at address 1 and, for CalFlag 0 only, then
   ''' starts and polls a zero calibration on each eligible device. Only station-level write
   ''' failures return -2. Per-device failures go into device.err: -4 for flow out of range, -5 for
   ''' device I/O, -6 for a failed or timed-out zero cal, -9 for other exceptions. The function
   ''' still returns 0 in those cases, so callers must read each device's err afterwards.
   ''' </summary>
   Private Function AirCal(ByVal CalFlag As Short, ByVal OpenSec As Integer, ByVal gasBitNum As Integer) As Integer
      '==================================================================
      '功能：進行Air Cal With fix flow device
      'CalFlag=0,空氣 Calibration 或 bump
      'CalFlag=1,Zerospan with multiple gas with fix flow device
      'CalFlag=2,Zerospan with multiple gas with mass flow controller and with fix flow device
      'CalFlag=3,Zerospan with multiple gas with fix flow device
      'openSec:開啟幫浦秒數
      '返回值：O:成功
      '-2：一般錯誤
      '==================================================================
      Dim device As BaseDevice = Nothing
      Dim CalEndTime As Date
      Dim errCode As Integer
      Dim tempStr As String
      Dim CradleCheck As Short
      Dim sensorNo As Integer

        SolenoidSignal("sigSolenoid1", Signal.EnumSignal.GREEN)

        tempStr = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message086"), "", "", "")
        WriteLogList(1, tempStr)
        'open all cradles

        tempStr = "1000000000"
        ' The valve pattern is written to the station at address 1; a nonzero result aborts the
        ' whole run with -2 before any device state is touched.
        errCode = g_Stations.ItemFromAddress(1).ElectromagneticValveControlWrite(tempStr)
        If errCode <> 0 Then
            tempStr = g_ClsAppMessage.GetMessage("Message061")
            WriteLogList(1, tempStr)
            Return -2
        End If

        'clear all Cradle time
        For Each device In g_Stations.ItemFromAddress(1).Devices
            ' CradleErrorCount is indexed by CradleChannel - 1 (zero-based). It is reset here so
            ' strikes from an earlier run cannot push a device past TimeOutB.
            g_Stations.ItemFromAddress(1).CradleErrorCount(device.CradleChannel - 1) = 0
        Next

        'start
        '檢測物件以第一台　CRADLE為主
        CalEndTime = Now.AddSeconds(OpenSec)
        ' CalEndTime is already fixed, so for flags 0 and 1 this FlowCheckStartTime delay is taken
        ' out of the OpenSec window; e.g. OpenSec 30 with a 10 s start time leaves about 20 s of
        ' flow checks.
        If CalFlag < 2 Then
            System.Threading.Thread.Sleep(g_Setting.FlowCheckStartTime * 1000)
        End If
        ' Each pass takes about 1 s plus 100 ms per checked device, so the number of flow readings
        ' per device depends on timing, not on a fixed count.
        While CalEndTime > Now
            If CalFlag < 2 Then
                For Each device In g_Stations.ItemFromAddress(1).Devices
                    Try
                        ' Only devices in Calibration or Bump status with err still 0 are checked;
                        ' once a device has failed it is skipped for the rest of the run.
                        If device.Status = BaseDevice.EnumStatus.Calibration Or device.Status = BaseDevice.EnumStatus.Bump Then
                            If device.err = 0 Then
                                ' With CalFlag 1 a device is checked only if its sensor bits
                                ' overlap the requested gases; e.g. SensorBitNum 6 (110) and
                                ' gasBitNum 2 (010) give 2 > 0, so it is checked, while
                                ' SensorBitNum 1 would be skipped.
                                If CalFlag = 0 OrElse _
                                    (CalFlag = 1 And (device.SensorBitNum And gasBitNum) > 0) Then

                                    ' The read refreshes device.ADValue, which the Ch7 test below
                                    ' uses; on failure the raise jumps to the Catch and skips that
                                    ' test.
                                    errCode = device.ADValueRead
                                    If errCode <> 0 Then
                                        tempStr = g_ClsAppMessage.GetMessage("Message061")
                                        WriteLogList(1, tempStr)
                                        device.err = -5
                                        Err.Raise(vbObjectError + 513,  , tempStr)
                                    End If

                                    ' A Ch7 reading outside MiniFlow..MaxFlow counts one strike
                                    ' against the device's cradle.
                                    If device.MiniFlow > device.ADValue.Read.Ch7 Or device.MaxFlow < device.ADValue.Read.Ch7 Then
                                        CradleCheck = g_Stations.ItemFromAddress(1).CradleErrorCount(device.CradleChannel - 1)
                                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, _
                                        "Low Flow (" & device.SerialNo & ") [" & CStr(CradleCheck) & "] " & device.MiniFlow & ">" & device.ADValue.Read.Ch7)

                                        ' Within this function, strikes are only reset at the
                                        ' start, not by a later good reading. A device therefore
                                        ' fails with -4 once strikes exceed TimeOutB; e.g.
                                        ' TimeOutB 3 fails on the fourth out-of-range reading.
                                        g_Stations.ItemFromAddress(1).CradleErrorCount(device.CradleChannel - 1) += 1
                                        If g_Stations.ItemFromAddress(1).CradleErrorCount(device.CradleChannel - 1) > g_Setting.TimeOutB Then
                                            tempStr = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message050"), device.SerialNo, "", "")
                                            WriteLogList(1, tempStr)
                                            device.err = -4
                                            Err.Raise(vbObjectError + 513,  , tempStr)
                                        End If
                                    End If
                                    Thread.Sleep(100)
                                End If
                            End If
                        End If
                    Catch exp As ThreadAbortException
                    Catch ex As Exception
                        ' Errors raised with vbObjectError + 513 have already set device.err, so
                        ' only other exceptions are mapped to -9 with a description. A
                        ' ThreadAbortException is caught without recording anything.
                        If Err.Number <> vbObjectError + 513 Then device.err = -9 : device.ErrDescription = "5642:AirCal() " & ex.Message
                    End Try
                Next
            Else
                ' For CalFlag 2 and above, no flow reading is made; the cradle timeout values are
                ' rewritten about once per second for the whole window. A failed write returns -2
                ' immediately.
                errCode = g_Stations.ItemFromAddress(1).CradleTimeoutAControlWrite(g_Setting.CradleTimeOutA, g_Setting.CradleTimeOutB)
                If errCode <> 0 Then
                    tempStr = g_ClsAppMessage.GetMessage("Message061")
                    WriteLogList(1, tempStr)
                    Return -2
                End If
            End If
            System.Threading.Thread.Sleep(1000)
        End While

        ' Only CalFlag 0 runs the zero calibration; every other flag returns 0 right after the
        ' flow window.
        If CalFlag = 0 Then
            ' numOfCradle counts the devices whose ZeroCalibrationWrite succeeded, and booleanTmp
            ' marks exactly those devices for the polling loop below.
            Dim numOfCradle As Integer = 0
            For Each device In g_Stations.ItemFromAddress(1).Devices
                Try
                    ' booleanTmp is cleared first for every device, so a flag left from an earlier
                    ' run cannot bring an ineligible device into the polling loop.
                    device.booleanTmp = False
                    If device.Status = BaseDevice.EnumStatus.Calibration Or device.Status = BaseDevice.EnumStatus.Bump Then
                        If device.err = 0 Then
                            tempStr = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message085"), device.SerialNo, "", "")
                            WriteLogList(1, tempStr)

                            ' If the write fails, err is set to -5 and the raise skips both the
                            ' marking and the count, so that device is never polled.
                            errCode = device.ZeroCalibrationWrite
                            If errCode <> 0 Then
                                tempStr = g_ClsAppMessage.GetMessage("Message061")
                                WriteLogList(1, tempStr)
                                device.err = -5
                                Err.Raise(vbObjectError + 513,  , tempStr)

                            End If
                            device.booleanTmp = True
                            numOfCradle += 1
                        End If
                    End If
                Catch exp As ThreadAbortException
                Catch ex As Exception
                    If Err.Number <> vbObjectError + 513 Then device.err = -9 : device.ErrDescription = "5684:AirCal() " & ex.Message
                End Try
            Next
            ' counter is shared by all devices and all passes, so the limit of 60 one-second waits
            ' is a total budget, not a per-device one.
            Dim counter As Integer = 0
            While numOfCradle <> 0
                For Each device In g_Stations.ItemFromAddress(1).Devices
                    Try
                        If (device.Status = BaseDevice.EnumStatus.Calibration Or device.Status = BaseDevice.EnumStatus.Bump) _
                        And device.err = 0 And device.booleanTmp Then
                            ' A result of -5 is treated as "not finished yet": the device is
                            ' retried on a later pass after a 1 s wait. Any other nonzero result
                            ' is a failure.
                            errCode = device.ZeroCalibrationCheck
                            If errCode <> -5 Then
                                If errCode <> 0 Then
                                    tempStr = g_ClsAppMessage.GetMessage("Message061")
                                    WriteLogList(1, tempStr)
                                    device.err = -5
                                    Err.Raise(vbObjectError + 513,  , tempStr)
                                End If

                                ' Sensor slots are zero-based while sensorNo runs from 1 to
                                ' SensorCount. Only slots with a non-empty name are checked, and
                                ' the first slot that is not OK sets -6 and stops checking this
                                ' device.
                                For sensorNo = 1 To device.SensorCount
                                    If device.Sensor(sensorNo - 1) <> "" Then
                                        If Not device.ZeroCalibration.Write.SensorIsOK(sensorNo - 1) Then
                                            WriteLogList(2, "Zero Calibration failed")
                                            tempStr = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message581"), device.SerialNo, "", "")
                                            WriteLogList(1, tempStr)
                                            device.err = -6
                                            Err.Raise(vbObjectError + 513,  , tempStr)
                                        End If
                                    End If
                                Next
                                ' A finished device is unmarked so it is counted down exactly once
                                ' and not checked again.
                                device.booleanTmp = False
                                numOfCradle -= 1
                            Else
                                ' Once counter passes 60, whichever device is still pending fails
                                ' with -6. Because counter stays above 60, every other pending
                                ' device also fails on its next visit.
                                If counter > 60 Then
                                    WriteLogList(2, "Zero Calibration Timeout")
                                    tempStr = g_ClsAppMessage.GetMessage("Message061")
                                    WriteLogList(1, tempStr)
                                    device.err = -6
                                    Err.Raise(vbObjectError + 513,  , tempStr)
                                End If
                                counter += 1
                                System.Threading.Thread.Sleep(1000)
                            End If
                        End If
                    Catch ae As ThreadAbortException
                        'Bug: sensorStatus時發生thread abort
                    Catch ex As Exception
                        If Err.Number <> vbObjectError + 513 Then device.err = -9 : device.ErrDescription = "5743:AirCal() " & ex.Message
                        ' Every exception, including the failures raised above, removes the device
                        ' from the pending count; because its err is now nonzero, it is not polled
                        ' again, which lets the While loop end.
                        numOfCradle -= 1
                    End Try
                Next
            End While
        End If
        Return 0
    End Function
#End Region

#Region "Function: GetSolenoidBitNum"
    ''' <summary>
    ''' Builds a table with one row per solenoid and one column per known gas, then tests every
    ''' combination of solenoids and picks the one covering the most gases the selected devices
    ''' need. Returns -1 if no combination covers any needed gas; otherwise solenoidAry is filled
    ''' with the chosen solenoids. It returns -2 if some needed gas is not supplied by any solenoid
    ''' at all, and 0 otherwise.
    ''' </summary>
    Private Function GetSolenoidBitNum(ByVal serialNoStr As String,ByRef solenoidAry() As StructureSolenoidInfo, ByVal IsCalibration As Boolean) As Integer
        '功能：取得所要Calibration的solenoidBitNum
        '返回值：
        '=-1一樣
        '=0成功
        '<0失敗
        '參數：serialNoStr：所選的SerialNo字串
        Dim jdr As System.Data.OleDb.OleDbDataReader
        ' The four fixed columns added below occupy indexes 0 to 3, so gas columns start at index
        ' 4, and gas column yj maps to bit yj - 4.
        Dim lastKey4BitNum As Integer = 4
        Dim curKey4Str As String
        Dim gasNum As Integer
        Dim gasBitNum As Integer
        Dim cnt As Integer
        Dim rowCnt As Integer
        ' An empty array makes GetUpperBound return -1, so the needed-gas loop is skipped when no
        ' device sensors match.
        Dim gasKey4Str() As String = New String() {}
        Dim dr As DataRow = Nothing
        Dim rowItem As DataRow = Nothing
        Dim yj As Integer
        Dim ti As Integer
        Dim existFlag As Boolean
        Dim symbolUnit As String
        Dim concentration As Single
        Dim dt As DataTable
        Dim dc As DataColumn = Nothing
        Dim strTmp As String
        Dim jdbConnectionLOCAL As OleDbCon = Nothing

        '==================================================================
        cnt = 0

        '加入dataTable的欄位
        dt = New DataTable
        dt.TableName = "SolenoidAndGas"
        dt.Columns.Add("SolenoidNo", System.Type.GetType("System.Int16"))
        dt.Columns.Add("GasBitNum", System.Type.GetType("System.Int16"))
        dt.Columns.Add("GasCount", System.Type.GetType("System.Int16"))
        dt.Columns.Add("Experation", System.Type.GetType("System.DateTime"))

        Try
            '複製Connection
            jdbConnectionLOCAL = New OleDbCon(g_Setting.DataLocation, "YOUR_DB_PASSWORD", 1000, 10)

            '取得gas 分析器的variable,將其加入到dataTable
            strTmp = "SELECT SENSOR, UNIT, FULLSCALE"
            strTmp += " FROM M_SENSOR AS MS"
            jdr = jdbConnectionLOCAL.SelectSql(strTmp)
            Dim srcKey As String = ""
            'gasName= jdr.GetValue(0), unit  = jdr.GetValue(1), fullScale = jdr.GetValue(2), 

            While jdr.Read()
                ' Column names are SENSOR(UNIT)FULLSCALE, e.g. "X(Y)100". A default of -1 means
                ' the solenoid does not supply that gas, and cnt counts the gas columns so it can
                ' size each concentration array later.
                srcKey = jdr.GetValue(0) & "(" & jdr.GetValue(1) & ")" & jdr.GetValue(2)
                dc = dt.Columns.Add(srcKey, System.Type.GetType("System.Single"))
                dc.DefaultValue = -1  '加入欄位並設定預設值
                cnt += 1
            End While

            '取得所要calibraiton 的sensorNo
            jdr.Close()
            strTmp = "SELECT DISTINCT QS.SENSOR, QS.UNIT, QS.FULLSCALE "
            ' serialNoStr is inserted directly into the IN list, so it must already be a
            ' comma-separated list of SQL literals.
            strTmp += " FROM Q_SENSOR AS QS INNER JOIN Q_DEVICE2 AS QD ON (QD.ID = QS.ID AND QD.SERIAL_NO IN (" & serialNoStr & "))"
            jdr = jdbConnectionLOCAL.SelectSql(strTmp)
            Dim sensorCnt As Integer = 0
            While jdr.Read
                ReDim Preserve gasKey4Str(sensorCnt)
                ' Keys use the same format as the column names so they can be matched by plain
                ' string equality further down.
                gasKey4Str(sensorCnt) = jdr.GetValue(0) & "(" & jdr.GetValue(1) & ")" & jdr.GetValue(2)
                sensorCnt += 1
            End While

            jdr.Close()

        Finally
            ' Disconnecting in the Finally releases the connection even if a query throws; the
            ' system database is then opened with a separate connection.
            If Not jdbConnectionLOCAL Is Nothing Then jdbConnectionLOCAL.Disconnect() : jdbConnectionLOCAL = Nothing
        End Try
        Dim jdbConnectionLOCALSYS As OleDbCon = Nothing
        Try
            jdbConnectionLOCALSYS = New OleDbCon(g_SysDataLocation, "YOUR_DB_PASSWORD", 1000, 10)

            ' Rows come one per gas of each cylinder flagged for calibration, or for bump when
            ' IsCalibration is False, sorted by solenoid.
            strTmp = "SELECT TS.SOLENOIDNO, MG.SYMBOL, MG.UNIT, TC.EXPERATION, RG.CONCENTRATION, MG.LEL"
            strTmp += " FROM T_SOLENOID AS TS, T_CYLINDER AS TC, R_GAS AS RG, M_GAS AS MG"
            If IsCalibration Then
                strTmp += " WHERE TC.CALIBRATION = True"
            Else
                strTmp += " WHERE TC.BUMP = True"
            End If
            strTmp += " AND TS.CYLINDERNO = TC.CYLINDERNO"
            strTmp += " AND TC.CYLINDERNO = RG.CYLINDERNO"
            strTmp += " AND RG.SYMBOL = MG.SYMBOL"
            strTmp += " AND RG.UNIT = MG.UNIT"
            strTmp += " ORDER BY TS.SOLENOIDNO, MG.SYMBOL"
            jdr = jdbConnectionLOCALSYS.SelectSql(strTmp)
            'solenoidNo = jdr.GetValue(0), symbol = jdr.GetValue(1), unit = jdr.GetValue(2), experation = jdr.GetValue(3), concentration = jdr.GetValue(4), lel = jdr.GetValue(5)

            While jdr.Read
                ' Exit For leaves dr on the existing row for this solenoid, so the gas values
                ' below go into that row. A new row is added only for a solenoid not seen yet, and
                ' its Experation comes from the first row read for it.
                existFlag = True
                For Each dr In dt.Rows
                    If dr("SolenoidNo") = jdr.GetValue(0) Then
                        existFlag = False
                        Exit For
                    End If
                Next
                If existFlag Then
                    dr = dt.NewRow  '增加新的一列資料
                    dr("SolenoidNo") = jdr.GetValue(0)
                    dr("Experation") = jdr.GetValue(3)
                    dt.Rows.Add(dr)
                End If

                ' Every write below goes to dr, so the outer loop over rowItem only repeats the
                ' same scan of the table's columns.
                symbolUnit = jdr.GetValue(1) & "(" & jdr.GetValue(2) & ")"
                For Each rowItem In dt.Rows
                    Debug.WriteLine("SolenoidNo = " & dr("SolenoidNo"))
                    For ti = lastKey4BitNum To dt.Columns.Count - 1
                        If InStr(rowItem.Table.Columns(ti).ColumnName, symbolUnit) Then
                            Debug.WriteLine(rowItem.Table.Columns(ti).ColumnName & " - " & ti)
                            ' The full scale is read from the column name after the SYMBOL(UNIT)
                            ' part; e.g. "X(Y)100" with "X(Y)" gives 100. The cylinder
                            ' concentration is stored only if it does not exceed that value.
                            concentration = Mid(rowItem.Table.Columns(ti).ColumnName, Len(symbolUnit) + 1)
                            If jdr.GetValue(4) <= concentration Then
                                '將標準值寫入
                                dr(rowItem.Table.Columns(ti).ColumnName) = jdr.GetValue(4)
                                ' The first gas column and the one nine places after it (index 13)
                                ' are paired: a value written to either also fills the other,
                                ' converted through LEL2VOL or VOL2LEL using the gas's LEL.
                                If ti = lastKey4BitNum Then
                                    dr(rowItem.Table.Columns(lastKey4BitNum + 10 - 1).ColumnName) = g_ClsConvertUnit.LEL2VOL(jdr.GetValue(4), jdr.GetValue(5))
                                End If
                                If ti = lastKey4BitNum + 10 - 1 Then
                                    dr(rowItem.Table.Columns(lastKey4BitNum).ColumnName) = g_ClsConvertUnit.VOL2LEL(jdr.GetValue(4), jdr.GetValue(5))
                                End If
                            End If
                        End If
                    Next
                    Debug.WriteLine("----")
                Next
                gasNum += 1
            End While

            jdr.Close()
        Finally
            If Not jdbConnectionLOCALSYS Is Nothing Then jdbConnectionLOCALSYS.Disconnect() : jdbConnectionLOCALSYS = Nothing
        End Try
        '將BitNum寫入
        For Each dr In dt.Rows
            ' GasCount is the number of gases this solenoid supplies (values above -1); it is used
            ' later as a tie-break score.
            rowCnt = 0
            For ti = lastKey4BitNum To dt.Columns.Count - 1
                If dr(ti) > -1 Then rowCnt += 1
            Next
            dr("GasCount") = rowCnt    '先加入gasCount,給下面計算用的,不計入gasCount
        Next

        ' The digit for each gas column is prepended, so the first gas column becomes bit 0; e.g.
        ' values in columns 4 and 6 only give "101" = 5.
        For Each dr In dt.Rows
            curKey4Str = ""
            rowCnt = 0
            For ti = lastKey4BitNum To dt.Columns.Count - 1
                If dr(ti) > -1 Then
                    curKey4Str = "1" & curKey4Str
                    rowCnt += 1
                Else
                    curKey4Str = "0" & curKey4Str
                End If
            Next
            dr("GasBitNum") = g_ClsOther.Bin2Dec(curKey4Str)
        Next
        '計算要CAL的GAS

        gasBitNum = 0
        ' Each needed key that matches a column sets bit yj - 4, since "1" padded to yj - 4 + 1
        ' digits is 2^(yj-4); e.g. column 6 gives "100" = 4. A key with no matching column adds
        ' nothing.
        For ti = 0 To gasKey4Str.GetUpperBound(0)
            For yj = lastKey4BitNum To dt.Columns.Count - 1
                If gasKey4Str(ti) = dt.Columns(yj).ColumnName Then
                    curKey4Str = "1".PadRight(yj - lastKey4BitNum + 1, "0")
                    gasBitNum = gasBitNum Or g_ClsOther.Bin2Dec(curKey4Str)
                    GoTo NEXTTI
                End If
            Next
NEXTTI:
        Next

        Dim solenoidAry2 As Integer
        ' solenoidAry2 is the union of the gases all solenoids can supply, and is used only for
        ' the -2 check at the end.
        For yj = 0 To dt.Rows.Count - 1
            solenoidAry2 = solenoidAry2 Or dt.Rows(yj)("GasBitNum")
        Next
        ' Every non-empty subset of rows is tried as a bitmask; e.g. with 3 rows maxBitNum is
        ' "111" = 7, so masks 1 to 7 are tested, and each added row doubles the work.
        Dim maxBitNum As Integer = g_ClsOther.Bin2Dec("".PadRight(dt.Rows.Count, "1"))
        Dim curSelSolenoidNo As Integer = 0
        Dim maxScore1 As Integer = 0
        Dim maxScore2 As Integer = 0
        Dim maxScore3 As Integer = 0
        Dim maxScore4 As Date
        Dim bitNum As Integer
        Dim selBitNum As Integer
        For curSolenoidNo As Integer = 1 To maxBitNum
            curKey4Str = g_ClsOther.Dec2Bin(curSolenoidNo)
            bitNum = 0
            Dim score1 As Integer = 0
            Dim score2 As Integer = 0
            Dim score4 As Date = New Date(1900, 1, 1)
            For ti = 1 To curKey4Str.Length
                ' Mask bits are read from the right, so bit ti-1 selects table row ti-1. For each
                ' subset, score1 counts the chosen solenoids, score2 sums their GasCount and
                ' score4 keeps their earliest Experation.
                If curKey4Str.Substring(curKey4Str.Length - ti, 1) = "1" Then
                    bitNum = bitNum Or dt.Rows(ti - 1)("GasBitNum")
                    score1 += 1
                    score2 += dt.Rows(ti - 1)("GasCount")
                    If score4 = New Date(1900, 1, 1) Or score4 > dt.Rows(ti - 1)("Experation") Then
                        score4 = dt.Rows(ti - 1)("Experation")
                    End If
                End If
            Next
            If  (gasBitNum And bitNum >0 )   Then
                Dim tmpScore3 As Integer
                ' tmpScore3 counts the needed gases this subset covers; e.g. gasBitNum 1011 and
                ' bitNum 0110 share 0010, giving 1.
                tmpScore3 = g_ClsOther.BitCnt(g_ClsOther.Dec2Bin(gasBitNum And bitNum))

                Dim newMax As Boolean = False
                ' A subset wins first by covering more needed gases, then by using fewer
                ' solenoids, then by fewer total gases, then by an earlier expiry. On a full tie
                ' the lower mask is kept. A subset covering no needed gas never wins, because
                ' score1 is at least 1 while maxScore1 starts at 0.
                If tmpScore3 >= maxScore3 Then
                    If tmpScore3 = maxScore3 Then
                        If maxScore1 > score1 Then
                            newMax = True
                        Else
                            If maxScore1 = score1 Then
                                If maxScore2 > score2 Then
                                    newMax = True
                                Else
                                    If maxScore2 = score2 Then
                                        If maxScore4 > score4 Then
                                            newMax = True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Else
                        newMax = True
                        maxScore3 = tmpScore3
                    End If
                End If
                If newMax Then
                    curSelSolenoidNo = curSolenoidNo
                    maxScore1 = score1
                    maxScore2 = score2
                    maxScore4 = score4
                    selBitNum = bitNum
                End If
            End If
        Next

        ' When no subset is chosen, solenoidAry is left unchanged.
        If curSelSolenoidNo = 0 Then Return -1

        ' One entry per chosen solenoid, in table row order.
        ReDim solenoidAry(maxScore1 - 1)
        Dim tmpCnt As Integer = 0, mm As Integer
        Dim tmpBitNum As Integer
        Dim usedBitNum As Integer = 0
        curKey4Str = g_ClsOther.Dec2Bin(curSelSolenoidNo)
        For ti = 1 To curKey4Str.Length
            If curKey4Str.Substring(curKey4Str.Length - ti, 1) = "1" Then
                solenoidAry(tmpCnt).solenoidNo = dt.Rows(ti - 1)("SolenoidNo")
                tmpBitNum = dt.Rows(ti - 1)("GasBitNum")
                ' Each entry keeps only gas bits not already given to an earlier entry; e.g. rows
                ' 011 then 110 give 011 and 100, so no gas is assigned twice.
                solenoidAry(tmpCnt).gasBitNum = tmpBitNum Xor (tmpBitNum And usedBitNum)
                usedBitNum = tmpBitNum Or usedBitNum
                ' Holds one value per gas column in column order, with -1 where this solenoid does
                ' not supply that gas.
                ReDim solenoidAry(tmpCnt).concentration(cnt - 1)
                For mm = 0 To cnt - 1
                    solenoidAry(tmpCnt).concentration(mm) = dt.Rows(ti - 1)(lastKey4BitNum + mm)
                Next
                tmpCnt += 1
            End If
        Next
        ' This check runs after solenoidAry is filled, so a -2 result still leaves the best
        ' partial selection in it.
        If (gasBitNum And solenoidAry2) <> gasBitNum Then Return -2
        Return 0
    End Function
#End Region
#End Region

End Class
