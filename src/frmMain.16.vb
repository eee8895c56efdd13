' Runs a bump test on every device waiting in the cradles of station 1, with an optional
' calibration of devices that fail. Waiting devices are marked as under test, the gas solenoids
' their sensors need are looked up and read from the system database, and each gas is opened in
' turn with air purges before and after. While a gas flows, flow and readings are sampled, and
' each device is then judged either by its own bump routine or by comparing readings here. Results
' and error logs go into one transaction on the data database, committed in a Finally block.
' Device fields err, Status, LastStatus, BumpIsFail and intTmp carry state between the phases, so
' their order matters.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports CalibrationStation.BaseCommunication
Imports CalibrationStation.DeviceComDll
Imports CalibrationStation.General
Imports CalibrationStation.Signal
Imports System.Net.Sockets
Imports System.Runtime.InteropServices.Marshal
Imports System.IO.Ports
Imports System.Windows.Forms

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region "Bump"

    ''' <summary>
    ''' Returns 0 when it finishes or no device is waiting, -2 when solenoid lookup or cradle pump
    ''' setup fails, and -1 when an exception reaches the outer handler. With forceCalibration set,
    ''' devices that fail a gas are calibrated on that same gas before the next one.
    ''' </summary>
    Private Function ExecuteBump(ByVal forceCalibration As Boolean) As Integer
        ' dtProcTime stamps every error log and host-judged result of this run. dtCalibTime starts
        ' equal to it and is passed to the calibration and result steps.
        Dim dtProcTime As DateTime = Now()
        Dim dtCalibTime As DateTime = dtProcTime
        Dim c As BaseDevice
        Dim hasCalibration As Boolean = False
        Dim result As Integer
        Dim msg As String
        Dim bAutoCalibration As Boolean = False
        Try

            ' Every device's per-run fields are reset first, so values left by an earlier run
            ' cannot leak in. Only devices in BumpStandby join the test. Their current flammable
            ' pattern is kept in intTmp so it can be written back after the gas loop.
            For Each c In g_Stations.ItemFromAddress(1).Devices
                c.intTmp = -1
                c.err = 0
                c.BumpToCal = False

                If c.Status = BaseDevice.EnumStatus.BumpStandby Then
                    c.Status = BaseDevice.EnumStatus.Bump
                    c.LastStatus = c.Status
                    c.BumpIsFail = False
                    c.CalibrationIsFail = False
                    c.intTmp = c.FlammablePattern.Read
                    result = g_Stations.ItemFromAddress(1).CradleLEDWrite(c.CradleChannel, BaseStation.EnumLED.BLINK_ORANGE)
                    c.IsSelected = True
                Else
                    c.IsSelected = False
                End If
            Next
            Call RefreshDeviceListStatus()
            m_EnableAutoProcess = True

            ' Builds a quoted, comma-separated list of serial numbers for the devices now in Bump.
            ' For two devices this gives 'A1','B2'. An empty list means nothing is waiting, so the
            ' function returns 0 before any hardware is touched.
            Dim b As String = ""
            Dim strSpliter As String = ""
            For Each c In g_Stations.ItemFromAddress(1).Devices
                If c.Status = BaseDevice.EnumStatus.Bump Then
                    b = _
                        b & strSpliter & _
                        "'" & c.SerialNo & "'"
                    strSpliter = ","
                End If
            Next
            If b = "" Then
                ExecuteBump = 0
                Exit Function
            End If

            msg = g_ClsAppMessage.GetMessage("Message065")
            Call WriteLogList(1, msg)

            Dim s() As StructureSolenoidInfo = Nothing
            ' GetSolenoidBitNum fills s with one entry per solenoid to use. On -1 the run is
            ' abandoned: devices go back to Standby with a steady orange LED and the function
            ' returns -2. On -2 only a message is logged and the run goes on with whatever s
            ' holds.
            result = GetSolenoidBitNum(b, s, False)
            If result < 0 Then
                Select Case result
                    Case -1
                        For Each c In g_Stations.ItemFromAddress(1).Devices
                            If c.Status = BaseDevice.EnumStatus.Bump Then
                                c.Status = c.Status.Standby
                                result = g_Stations.ItemFromAddress(1).CradleLEDWrite(c.CradleChannel, BaseStation.EnumLED.ORANGE)
                            End If
                        Next
                        msg = g_ClsAppMessage.GetMessage("Message048")
                        Call WriteLogList(1, msg)
                        ExecuteBump = -2
                        Exit Function
                    Case -2
                        msg = g_ClsAppMessage.GetMessage("Message049")
                        Call WriteLogList(1, msg)
                End Select
            End If

            ' ORs the gas bits of all chosen solenoids. With gasBitNum 1 and 4 the sum is 5, so a
            ' device with SensorBitNum 2 gets 2 And 5 = 0: no gas covers it, and it is returned to
            ' Standby with a logged message.
            Dim sensorBitSum, i As Integer
            For i = 0 To s.GetUpperBound(0)
                sensorBitSum = sensorBitSum Or s(i).gasBitNum
            Next
            For Each c In g_Stations.ItemFromAddress(1).Devices
                If c.Status = BaseDevice.EnumStatus.Bump And (c.SensorBitNum And sensorBitSum) = 0 Then
                    c.Status = BaseDevice.EnumStatus.Standby
                    result = g_Stations.ItemFromAddress(1).CradleLEDWrite(c.CradleChannel, BaseStation.EnumLED.ORANGE)

                    msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message579"), c.SerialNo, "", "")
                    Call WriteLogList(1, msg)
                End If
            Next
            Call RefreshDeviceListStatus()
            ' Joins the solenoid numbers for the SQL IN clause, for example "1,3".
            Dim SolenoidNos As String = ""
            Dim strComma As String = ""
            For i = 0 To s.GetUpperBound(0)
                SolenoidNos = _
                    SolenoidNos & strComma & _
                    s(i).solenoidNo
                strComma = ","
            Next
            Dim dbcon As OleDbCon = Nothing
            Dim rs As OleDb.OleDbDataReader
            Dim sql As String
            Dim k As Integer
            Dim Visible_flg As Boolean
            Dim CalTimeLength As Integer
            Try
                ' The right join keeps every listed solenoid row even when no cylinder is linked.
                ' Each matching s entry gets the bump-test open time plus the cylinder name and
                ' expiry date. The Finally disconnects even if a read or conversion throws.
                dbcon = New OleDbCon(g_SysDataLocation, "<database-password>", 1000, 10)
                sql = "SELECT TS.SOLENOIDNO, TC.NAME, TC.EXPERATION"
                sql = sql & " FROM T_CYLINDER AS TC RIGHT JOIN T_SOLENOID AS TS ON TC.CYLINDERNO = TS.CYLINDERNO"
                sql = sql & " WHERE TS.SOLENOIDNO IN (" & SolenoidNos & ")"
                sql = sql & " ORDER BY TS.SOLENOIDNO"
                rs = dbcon.SelectSql(sql)
                Do While rs.Read
                    For i = 0 To s.GetUpperBound(0)
                        ' Option Strict Off lets the database value be compared with the integer
                        ' solenoid number directly.
                        If s(i).solenoidNo = rs.GetValue(0) Then
                            s(i).open = g_Setting.ValveOpenTimeBumpTest
                            s(i).name = CStr(rs.GetValue(1))
                            s(i).experation = CDate(rs.GetValue(2))
                        End If
                    Next
                Loop
                rs.Close()
                ' The air-purge length comes from the air valve open time and is used for every
                ' AirCal call in this run.
                CalTimeLength = g_Setting.ValveOpenTimeAir
            Finally
                If Not dbcon Is Nothing Then dbcon.Disconnect() : dbcon = Nothing
            End Try
            Dim selectedSolenoid As Signal.EnumSignal
            Dim db As OleDbCon = Nothing
            Dim curSNo As Integer = 0
            Dim curFlow As Integer
            Dim curOpen As Integer
            Dim dtEndTime As DateTime
            Try
                ' All process logs and results of the run share this one transaction. It is
                ' committed in the Finally below, on success and failure alike.
                db = New OleDbCon(g_Setting.DataLocation, "<database-password>", 1000, 10)
                db.BeginTrans()
                Try
                    ' AssignedCradles holds one character per cradle, read 1-based with Mid. With
                    ' "1011", cradles 1, 3 and 4 get their station pump switched off before the
                    ' purge. Exit Function on failure still runs the Finally, so the transaction
                    ' is committed and closed.
                    For i = 1 To g_Stations.ItemFromAddress(1).CradleCount
                        If Mid(g_Setting.AssignedCradles, i, 1) = "1" Then
                            result = g_Stations.ItemFromAddress(1).ValvePumpWrite(i, 0)
                            If result <> 0 Then
                                msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message592"), i - 1, "", "")
                                Call WriteLogList(1, msg)

                                msg = g_ClsAppMessage.GetMessage("Message091")
                                Call WriteLogList(1, msg)
                                ExecuteBump = -2
                                Exit Function
                            End If
                        End If
                    Next
                    ' Pumps of the tested devices run only during the first air purge and are
                    ' stopped after it.
                    For Each c In g_Stations.ItemFromAddress(1).Devices
                        If c.Status = BaseDevice.EnumStatus.Bump Then
                            result = c.ValvePumpWrite(1)
                            If result <> 0 Then
                                msg = g_ClsAppMessage.GetMessage("Message061")
                                Call WriteLogList(1, msg)

                                c.err = -5
                                ' Raising vbObjectError + 513 marks a failure whose message is
                                ' already logged. Handlers compare Err.Number against it so they
                                ' skip a second log or overwrite of the device error.
                                Err.Raise(vbObjectError + 513, , msg)
                            End If
                        End If
                    Next
                    ' AirCal mode 0 is the purge before any gas. Mode 1 runs between gases and
                    ' mode 2 runs after the last gas and on the error path.
                    result = AirCal(0, CalTimeLength, 0)
                    If result <> 0 Then Err.Raise(vbObjectError + 513)

                    ' setProcErrorLog is called after every hardware phase so device errors found
                    ' so far are written with the same dtProcTime.
                    result = setProcErrorLog(dtProcTime, BaseDevice.EnumStatus.Bump, db)
                    If result <> 0 Then Err.Raise(vbObjectError + 513)

                    For Each c In g_Stations.ItemFromAddress(1).Devices
                        If c.Status = BaseDevice.EnumStatus.Bump Then
                            result = c.ValvePumpWrite(0)
                            If result <> 0 Then
                                msg = g_ClsAppMessage.GetMessage("Message061")
                                Call WriteLogList(1, msg)

                                c.err = -5
                                Err.Raise(vbObjectError + 513, , msg)
                            End If
                        End If
                    Next
                    ' Each pass of k runs one gas. Before opening gas k, the k > 0 branch closes
                    ' gas k-1: curSNo and curFlow still hold the previous solenoid's values
                    ' because they are reassigned only afterwards.
                    For k = 0 To s.GetUpperBound(0)
                        If k > 0 Then
                            ' Passes back the signal value kept when the previous solenoid was
                            ' turned green, then purges with the previous gas bits.
                            SolenoidSignal("sigSolenoid" & curSNo, selectedSolenoid)
                            result = AirCal(1, CalTimeLength, s(k - 1).gasBitNum)
                            If result <> 0 Then Err.Raise(vbObjectError + 513)

                            result = setProcErrorLog(dtProcTime, BaseDevice.EnumStatus.Bump, db)
                            If result <> 0 Then Err.Raise(vbObjectError + 513)
                            For Each c In g_Stations.ItemFromAddress(1).Devices
                                ' The per-device Try keeps one device's failure from stopping the
                                ' loop. The device keeps err -5 or -9, and later loops that test
                                ' c.err = 0 leave it out. A thread abort caught here is raised
                                ' again by the runtime when the catch ends, so it still reaches
                                ' the outer handler.
                                Try
                                    If c.Status = BaseDevice.EnumStatus.Bump And (c.SensorBitNum And curFlow) > 0 Then
                                        result = c.ValvePumpWrite(0)
                                        If result <> 0 Then
                                            msg = g_ClsAppMessage.GetMessage("Message061")
                                            Call WriteLogList(1, msg)

                                            c.err = -5
                                            Err.Raise(vbObjectError + 513, , msg)
                                        End If

                                        ' Devices of this model get back the flammable pattern
                                        ' saved in intTmp at the start of the run.
                                        If c.Model = "GX-2003" Then
                                            result = c.FlammablePatternWrite(c.intTmp)
                                            If result <> 0 Then
                                                msg = g_ClsAppMessage.GetMessage("Message061")
                                                Call WriteLogList(1, msg)

                                                c.err = -5
                                                Err.Raise(vbObjectError + 513, , msg)
                                            End If
                                        End If
                                    End If
                                Catch ee As ThreadAbortException
                                Catch ex As Exception
                                    If Err.Number <> vbObjectError + 513 Then
                                        c.err = -9
                                        c.ErrDescription = "6715:ExecuteBump() " & ex.Message
                                    End If
                                End Try
                            Next
                        End If
                        curSNo = s(k).solenoidNo
                        curFlow = s(k).gasBitNum
                        curOpen = s(k).open
                        For Each c In g_Stations.ItemFromAddress(1).Devices
                            Try
                                ' Pumps start only on devices in Bump whose sensor bits overlap
                                ' the current gas.
                                If c.Status = BaseDevice.EnumStatus.Bump And (c.SensorBitNum And curFlow) > 0 Then
                                    result = c.ValvePumpWrite(1)
                                    If result <> 0 Then
                                        msg = g_ClsAppMessage.GetMessage("Message061")
                                        Call WriteLogList(1, msg)

                                        c.err = -5
                                        Err.Raise(vbObjectError + 513, , msg)
                                    End If
                                    ' And binds tighter than Or, so this is (curFlow And 1) Or
                                    ' (curFlow And 16), true when either bit is set. Bit 1 selects
                                    ' pattern 1, and bit 16 without bit 1 selects pattern 2.
                                    If curFlow And 1 Or curFlow And 16 Then
                                        If c.Model = "GX-2003" Then
                                            If (curFlow And 1) = 1 Then
                                                result = c.FlammablePatternWrite(1)
                                            Else
                                                result = c.FlammablePatternWrite(2)
                                            End If
                                            If result <> 0 Then
                                                msg = g_ClsAppMessage.GetMessage("Message061")
                                                Call WriteLogList(1, msg)

                                                c.err = -5
                                                Err.Raise(vbObjectError + 513, , msg)
                                            End If
                                        End If
                                    End If

                                End If
                            Catch ee As System.Threading.ThreadAbortException
                            Catch ex As Exception
                                If Err.Number <> vbObjectError + 513 Then
                                    c.err = -9
                                    c.ErrDescription = "6778:ExecuteBump() " & ex.Message
                                End If
                            End Try
                        Next
                        ' Solenoid 1's signal is set yellow and the current solenoid green. The
                        ' value returned for the current one is kept in selectedSolenoid and
                        ' passed back when it is closed.
                        SolenoidSignal("sigSolenoid1", Signal.EnumSignal.YELLOW)
                        selectedSolenoid = SolenoidSignal("sigSolenoid" & curSNo, Signal.EnumSignal.GREEN)
                        ' An expired cylinder only adds a logged warning. The gas is still used.
                        If s(k).experation < Now() Then
                            msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message051"), s(k).solenoidNo - 1, "", "")
                            Call WriteLogList(1, msg)
                        End If
                        msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message084"), s(k).name, "", "")
                        Call WriteLogList(1, msg)

                        ' Builds the valve pattern with a single "1" at the current solenoid's
                        ' position. With curSNo 3 and SolenoidCount 6, PadLeft gives "001" and
                        ' PadRight gives "001000". With curSNo 1 the string stays "1" before right
                        ' padding.
                        sql = "1"
                        sql = sql.PadLeft(curSNo, "0")
                        sql = sql.PadRight(g_Stations.ItemFromAddress(1).SolenoidCount, "0")
                        result = g_Stations.ItemFromAddress(1).ElectromagneticValveControlWrite(sql)
                        If result <> 0 Then
                            msg = g_ClsAppMessage.GetMessage("Message061")
                            Call WriteLogList(1, msg)
                            Err.Raise(vbObjectError + 513, , msg)
                        End If
                        ' The station's indexer, taken by cradle channel minus one, holds each
                        ' cradle's out-of-range flow count. It is cleared for every device before
                        ' each gas.
                        For Each c In g_Stations.ItemFromAddress(1).Devices
                            g_Stations.ItemFromAddress(1)(c.CradleChannel - 1) = 0
                        Next
                        ' The end time is fixed before the flow-check delay, so the delay counts
                        ' toward the open time. With curOpen 60 and FlowCheckStartTime 10,
                        ' sampling runs for about 50 seconds.
                        dtEndTime = Now().AddSeconds(curOpen)
                        Thread.Sleep(g_Setting.FlowCheckStartTime * 1000)
                        Do While dtEndTime > Now
                            For Each c In g_Stations.ItemFromAddress(1).Devices
                                Try
                                    ' The c.err = 0 check drops a device from sampling once any
                                    ' earlier step has failed it.
                                    If c.Status = BaseDevice.EnumStatus.Bump And (c.SensorBitNum And curFlow) > 0 And c.err = 0 Then
                                        result = c.ADValueRead()
                                        If result <> 0 Then
                                            msg = g_ClsAppMessage.GetMessage("Message061")
                                            Call WriteLogList(1, msg)

                                            c.err = -5
                                            Err.Raise(vbObjectError + 513, , msg)
                                        End If
                                        ' Channel 7 of the AD read is taken as the flow and must
                                        ' lie within MiniFlow to MaxFlow. The count is not reset
                                        ' by in-range reads. With TimeOutB 3, the fourth
                                        ' out-of-range read pushes it to 4 and fails the device
                                        ' with err -4.
                                        If c.MiniFlow > c.ADValue.Read.Ch7 Or c.MaxFlow < c.ADValue.Read.Ch7 Then
                                            Dim lowFlowCount As Short = g_Stations.ItemFromAddress(1)(c.CradleChannel - 1)
                                            g_AppLog.WriteLine( _
                                                AppLog.EnumLogMode.RELEASE, _
                                                "Low Flow (" & c.SerialNo & ") [" & lowFlowCount & "] " & c.MiniFlow & ">" & c.ADValue.Read.Ch7)
                                            g_Stations.ItemFromAddress(1)(c.CradleChannel - 1) += 1
                                            If g_Stations.ItemFromAddress(1)(c.CradleChannel - 1) > g_Setting.TimeOutB Then
                                                msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message050"), c.SerialNo, "", "")
                                                Call WriteLogList(1, msg)

                                                c.err = -4
                                                Err.Raise(vbObjectError + 513, , msg)
                                            End If
                                        End If
                                        result = c.NowDensityValueRead()
                                        If result <> 0 Then
                                            msg = g_ClsAppMessage.GetMessage("Message061")
                                            Call WriteLogList(1, msg)

                                            c.err = -5
                                            Err.Raise(vbObjectError + 513, , msg)
                                        Else
                                            msg = ""
                                            ' The live readings go to log list 2 only as a trace.
                                            ' Judging uses a fresh read after the gas period.
                                            For sensorIdx As Short = 0 To c.SensorCmdCount - 1
                                                msg = msg & c.NowDensityValue.Read.SensorValue(sensorIdx) & " "
                                            Next
                                            Call WriteLogList(2, "DN " & msg)
                                        End If

                                        ' The one-second pause is taken per sampled device, so a
                                        ' pass over three active devices lasts about three
                                        ' seconds.
                                        System.Threading.Thread.Sleep(1000)
                                    End If
                                Catch ee As System.Threading.ThreadAbortException
                                Catch ex As Exception
                                    If Err.Number <> vbObjectError + 513 Then
                                        c.err = -9
                                        c.ErrDescription = "6865:ExecuteBump() " & ex.Message
                                    End If
                                End Try
                            Next
                            result = setProcErrorLog(dtProcTime, BaseDevice.EnumStatus.Bump, db)
                            If result <> 0 Then Err.Raise(vbObjectError + 513)
                        Loop

                        Dim n As Integer
                        Dim netSensorIndex As Integer
                        Dim stBumpResult As Boolean
                        Dim bpDensity, npDensity, npTmp As Single
                        ' sql is reused for the bit string of curFlow. Position n from the right
                        ' stands for bit 2^(n-1): for curFlow 5, "101" selects n = 1 and n = 3.
                        sql = g_ClsOther.Dec2Bin(curFlow)
                        ' These values are set again on every gas. nAlarmVal can only fall, so
                        ' among the sensors judged in this gas the lowest band wins, and it
                        ' carries over to later devices of the same gas.
                        Dim nAlarmVal As Single = 50
                        Dim dBumpAlarm As Single = 50
                        For Each c In g_Stations.ItemFromAddress(1).Devices
                            Try
                                If c.Status = BaseDevice.EnumStatus.Bump And (c.SensorBitNum And curFlow) > 0 And c.err = 0 Then
                                    msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message067"), c.SerialNo, "", "")
                                    Call WriteLogList(1, msg)
                                    ' Devices that can run their own bump test are judged on the
                                    ' device. All other devices go to the Else branch and are
                                    ' judged here from readings.
                                    If c.Model = "GX-2009" _
                                    AndAlso c.BumpVer AndAlso _
                                        c.BumpFunction.Read = 1 Then
                                        ' d starts as the device's current auto-calibration
                                        ' concentrations. Only sensors fed by this gas are
                                        ' overwritten with the cylinder concentration, so the rest
                                        ' keep their values when d is written back.
                                        Dim d As Single() = New Single(0 To c.SensorCmdCount - 1) {}
                                        dBumpAlarm = nAlarmVal
                                        For n = 1 To c.SensorCmdCount
                                            If c.Model = "GX-2009" Then
                                                d(n - 1) = c.AutoCALDensity.Read.SensorValue(n - 1)
                                            Else
                                                d(n - 1) = -1
                                            End If
                                        Next
                                        For n = 1 To sql.Length
                                            If sql.Substring(sql.Length - n, 1) = "1" Then
                                                If (c.SensorBitNum And (curFlow And CLng(2 ^ (n - 1)))) > 0 Then
                                                    netSensorIndex = getSensorCmdIdx(n, c)
                                                    If netSensorIndex <> -1 Then
                                                        d(netSensorIndex) = s(k).concentration(n - 1)

                                                        ' Maps the sensor's default alarm threshold to a
                                                        ' band: below 25 gives 20, below 35 gives 30, below
                                                        ' 45 gives 40, else 50. With nAlarmVal 50 and
                                                        ' threshold 30 the band becomes 30. A later sensor
                                                        ' with threshold 22 then lowers it to 20.
                                                        If nAlarmVal > g_Setting.DefaultAlarmSetting.Rows(n - 1)("Threshold") Then
                                                            Dim alarm As Integer = g_Setting.DefaultAlarmSetting.Rows(n - 1)("Threshold")
                                                            If alarm < 25 Then
                                                                dBumpAlarm = 20
                                                            ElseIf alarm < 35 Then
                                                                dBumpAlarm = 30
                                                            ElseIf alarm < 45 Then
                                                                dBumpAlarm = 40
                                                            Else
                                                                dBumpAlarm = 50
                                                            End If
                                                            nAlarmVal = dBumpAlarm
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                        ' The device's concentrations and bump threshold are
                                        ' changed only for this test. After BumpExec both are
                                        ' written back from the saved values, tmpThreshold and the
                                        ' AutoCALDensity read, and flushed again.
                                        result = c.AutoCALDensityWrite(d)
                                        If result <> 0 Then
                                            msg = g_ClsAppMessage.GetMessage("Message061")
                                            Call WriteLogList(1, msg)

                                            c.err = -5
                                            Err.Raise(vbObjectError + 513, , msg)
                                        End If
                                        Dim tmpThreshold As Integer = c.BumpCond.threshold
                                        result = c.BumpCondWrite( _
                                                                  c.BumpCond.BumpTime, _
                                                                  dBumpAlarm, _
                                                                  c.BumpCond.BumpFailCalTime, _
                                                                  c.BumpCond.BumpFailCal _
                                            )
                                        If result <> 0 Then
                                            ' A failed write marks only this device, so the other
                                            ' devices and the valve, pump, LED and status handling
                                            ' after the gas loop still run.
                                            msg = g_ClsAppMessage.GetMessage("Message061")
                                            Call WriteLogList(1, msg)

                                            c.err = -5
                                            Err.Raise(vbObjectError + 513, , msg)
                                        End If
                                        result = c.FlushMemoryDataUpdate()
                                        If result <> 0 Then
                                            msg = g_ClsAppMessage.GetMessage("Message061")
                                            Call WriteLogList(1, msg)

                                            c.err = -5
                                            Err.Raise(vbObjectError + 513, , msg)
                                        End If
                                        result = c.BumpExec()
                                        If result <> 0 Then
                                            msg = g_ClsAppMessage.GetMessage("Message061")
                                            Call WriteLogList(1, msg)

                                            c.err = -5
                                            Err.Raise(vbObjectError + 513, , msg)
                                        End If
                                        result = c.AutoCALDensityWrite(c.AutoCALDensity.Read.SensorValue)
                                        If result <> 0 Then
                                            msg = g_ClsAppMessage.GetMessage("Message061")
                                            Call WriteLogList(1, msg)

                                            c.err = -5
                                            Err.Raise(vbObjectError + 513, , msg)
                                        End If
                                        result = c.BumpCondWrite( _
                                                                  c.BumpCond.BumpTime, _
                                                                  tmpThreshold, _
                                                                  c.BumpCond.BumpFailCalTime, _
                                                                  c.BumpCond.BumpFailCal _
                                            )
                                        If result <> 0 Then
                                            msg = g_ClsAppMessage.GetMessage("Message061")
                                            Call WriteLogList(1, msg)

                                            c.err = -5
                                            Err.Raise(vbObjectError + 513, , msg)
                                        End If
                                        result = c.FlushMemoryDataUpdate()
                                        If result <> 0 Then
                                            msg = g_ClsAppMessage.GetMessage("Message061")
                                            Call WriteLogList(1, msg)

                                            c.err = -5
                                            Err.Raise(vbObjectError + 513, , msg)
                                        End If
                                        For n = 1 To sql.Length
                                            If sql.Substring(sql.Length - n, 1) = "1" Then
                                                If (c.SensorBitNum And (curFlow And CLng(2 ^ (n - 1)))) > 0 Then
                                                    netSensorIndex = getSensorCmdIdx(n, c)
                                                    ' A judge of 1 for a sensor counts as a failure. One
                                                    ' failed sensor marks the whole device BumpFail, and
                                                    ' every exposed sensor's result is still recorded
                                                    ' through Testrec.
                                                    stBumpResult = _
                                                        IIf( _
                                                            c.BumpResult.Read.judge(netSensorIndex) = 1, False, True _
                                                        )
                                                    If Not stBumpResult Then
                                                        c.BumpIsFail = True
                                                        c.LastStatus = BaseDevice.EnumStatus.BumpFail
                                                    End If
                                                    Testrec( _
                                                        dBumpAlarm, curOpen, stBumpResult, _
                                                        c.BumpResult.Read.result(netSensorIndex), _
                                                        c.BumpResult.Read.test(netSensorIndex), _
                                                        c.BumpResult.Read.execDate(netSensorIndex), _
                                                        dtCalibTime, _
                                                        netSensorIndex, _
                                                        db, c _
                                                        )
                                                End If
                                            End If
                                        Next
                                        If Not c.BumpIsFail Then
                                            c.LastStatus = BaseDevice.EnumStatus.BumpSuccess
                                        End If
                                        ' Done last, after all this gas's sensor results are
                                        ' recorded for the device.
                                        result = c.LastBumpRead(c.ID, db)

                                    Else
                                        result = c.NowDensityValueRead()
                                        If result <> 0 Then
                                            msg = g_ClsAppMessage.GetMessage("Message061")
                                            Call WriteLogList(1, msg)

                                            c.err = -5
                                            Err.Raise(vbObjectError + 513, , msg)
                                        End If

                                        For n = 1 To sql.Length
                                            If sql.Substring(sql.Length - n, 1) = "1" Then
                                                netSensorIndex = getSensorCmdIdx(n, c)
                                                ' Here the threshold is used unbanded as a
                                                ' percentage tolerance. npDensity is -1 for sensors
                                                ' this device lacks, and those skip Testrec through
                                                ' the noissue label. A reading of -3 fails the
                                                ' sensor outright.
                                                dBumpAlarm = g_Setting.DefaultAlarmSetting.Rows(n - 1)("Threshold")
                                                bpDensity = s(k).concentration(n - 1)
                                                If (c.SensorBitNum And (curFlow And CLng(2 ^ (n - 1)))) > 0 Then
                                                    npDensity = c.NowDensityValue.Read.SensorValue(netSensorIndex)
                                                Else
                                                    npDensity = -1
                                                End If
                                                If npDensity = -1 Then
                                                    GoTo noissue
                                                ElseIf npDensity = -3 Then
                                                    stBumpResult = False
                                                    c.BumpIsFail = True
                                                    c.LastStatus = BaseDevice.EnumStatus.BumpFail
                                                Else
                                                    ' For command index 1 the tolerance is measured from
                                                    ' 20.9 instead of from zero. With bpDensity 18 and
                                                    ' threshold 20, npTmp = 2.9 × 0.2 = 0.58, so 18.5
                                                    ' passes. Other sensors with bpDensity 50 and
                                                    ' threshold 50 allow ±25, so 30 passes.
                                                    If netSensorIndex <> 1 Then
                                                        npTmp = bpDensity * (dBumpAlarm / 100)

                                                    Else
                                                        npTmp = (20.9 - bpDensity) * (dBumpAlarm / 100)

                                                    End If
                                                    If Math.Abs(bpDensity - npDensity) <= npTmp Then
                                                        stBumpResult = True
                                                        ' A later passing sensor cannot undo an earlier
                                                        ' failure, because BumpIsFail is checked before
                                                        ' LastStatus is set to success.
                                                        If Not c.BumpIsFail Then
                                                            c.LastStatus = BaseDevice.EnumStatus.BumpSuccess
                                                        End If
                                                    Else
                                                        stBumpResult = False
                                                        c.BumpIsFail = True
                                                        c.LastStatus = BaseDevice.EnumStatus.BumpFail
                                                    End If
                                                End If

                                                Testrec( _
                                                    dBumpAlarm, curOpen, stBumpResult, _
                                                    npDensity, bpDensity, dtProcTime, dtCalibTime, netSensorIndex, db, c _
                                                    )
noissue:
                                            End If
                                        Next

                                    End If
                                End If

                            Catch ee As System.Threading.ThreadAbortException
                            Catch ex As Exception
                                If Err.Number <> vbObjectError + 513 Then
                                    c.err = -9
                                    c.ErrDescription = "6973:ExecuteBump() " & ex.Message
                                End If
                            End Try
                        Next
                        ' Visible_flg is true when the query finds any row for this solenoid's
                        ' cylinder. The CALIBRATION value is not examined.
                        If forceCalibration Then

                            dbcon = New OleDbCon(g_SysDataLocation, "<database-password>", 1000, 10)
                            Dim ck As String

                            ck = "SELECT TC.CALIBRATION "
                            ck = ck & " FROM T_SOLENOID AS TS, T_CYLINDER AS TC"
                            ck = ck & " WHERE TS.SOLENOIDNO = " & db.Val2SqlStr(s(k).solenoidNo)
                            ck = ck & " AND TS.CYLINDERNO = TC.CYLINDERNO"
                            rs = dbcon.SelectSql(ck)

                            Visible_flg = rs.Read
                            rs.Close()
                            dbcon.Disconnect() : dbcon = Nothing

                            ' Devices that failed on this gas switch to Calibration status, and
                            ' BumpToCal records that the switch came from a bump failure.
                            ' hasCalibration is never cleared, so it stays set for later gases and
                            ' for the result display at the end.
                            For Each c In g_Stations.ItemFromAddress(1).Devices
                                If c.Status = BaseDevice.EnumStatus.Bump And (c.SensorBitNum And curFlow) > 0 And c.err = 0 Then
                                    If c.BumpIsFail Then
                                        c.BumpToCal = True
                                        c.Status = BaseDevice.EnumStatus.Calibration
                                        hasCalibration = True
                                    End If
                                End If
                            Next
                            If hasCalibration And Visible_flg Then
                                msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message084"), s(k).name, "", "")
                                Call WriteLogList(1, msg)
                                ' The gas is already flowing, so calibration gets only the rest of
                                ' its configured time. With 120 for calibration and 60 already
                                ' spent, it runs 60 more. The bump open time is put back after
                                ' getCalResult.
                                s(k).open = g_Setting.ValveOpenTimeCalibration - curOpen
                                setTmpTime(db)
                                doCal(k, s, db)
                                result = setProcErrorLog(dtCalibTime, BaseDevice.EnumStatus.Calibration, db)
                                If result <> 0 Then Err.Raise(vbObjectError + 513)
                                getCalResult(dtCalibTime, db)
                                s(k).open = curOpen
                                ' Calibrated devices go back to Bump so the final status pass
                                ' handles them. A passed calibration clears BumpIsFail, which
                                ' gives a green LED at the end.
                                For Each c In g_Stations.ItemFromAddress(1).Devices
                                    If c.Status = BaseDevice.EnumStatus.Calibration And (c.SensorBitNum And curFlow) > 0 And c.err = 0 Then
                                        If c.CalibrationIsFail Then
                                            c.LastStatus = BaseDevice.EnumStatus.CalibrationFail
                                        Else
                                            c.LastStatus = BaseDevice.EnumStatus.CalibrationSuccess
                                            c.BumpIsFail = False
                                        End If
                                        c.Status = BaseDevice.EnumStatus.Bump
                                    End If
                                Next
                            End If
                        End If
                    Next

                    ' Closes the last solenoid's signal, since the loop only closes a gas when the
                    ' next one begins.
                    SolenoidSignal("sigSolenoid" & curSNo, selectedSolenoid)

                    result = AirCal(2, CalTimeLength, 0)
                    If result <> 0 Then Err.Raise(vbObjectError + 513)
                    For i = 1 To g_Stations.ItemFromAddress(1).CradleCount
                        If Mid(g_Setting.AssignedCradles, i, 1) = "1" Then
                            result = g_Stations.ItemFromAddress(1).ValvePumpWrite(i, 0)
                            If result <> 0 Then
                                msg = g_ClsAppMessage.GetMessage("Message061")
                                Call WriteLogList(1, msg)
                                Err.Raise(vbObjectError + 513)
                            End If
                        End If
                    Next
                    ' Every device's pump is stopped, not only those still in Bump. The saved
                    ' flammable pattern is restored only for devices in Bump that are covered by
                    ' the last gas.
                    For Each c In g_Stations.ItemFromAddress(1).Devices
                        Try
                            result = c.ValvePumpWrite(0)
                            If result <> 0 Then
                                msg = g_ClsAppMessage.GetMessage("Message061")
                                Call WriteLogList(1, msg)

                                c.err = -5
                                Err.Raise(vbObjectError + 513, , msg)
                            End If
                            If c.Status = BaseDevice.EnumStatus.Bump And (c.SensorBitNum And curFlow) > 0 Then
                                If c.Model = "GX-2003" Then
                                    result = c.FlammablePatternWrite(c.intTmp)
                                    If result <> 0 Then
                                        msg = g_ClsAppMessage.GetMessage("Message061")
                                        Call WriteLogList(1, msg)

                                        c.err = -5
                                        Err.Raise(vbObjectError + 513, , msg)
                                    End If
                                End If
                            End If
                        Catch ee As System.Threading.ThreadAbortException
                        Catch ex As Exception
                            If Err.Number <> vbObjectError + 513 Then
                                c.err = -9
                                c.ErrDescription = "7033:ExecuteBump() " & ex.Message
                            End If
                        End Try
                    Next
                    result = setProcErrorLog(dtProcTime, BaseDevice.EnumStatus.Bump, db)
                Catch ex As Exception
                    ' On any failure the hardware is brought back to rest with return codes
                    ' ignored. Throw passes the error to the outer handler after the Finally
                    ' commits. curSNo is nonzero only after a gas has been opened, so a signal is
                    ' restored only then.
                    If Err.Number <> vbObjectError + 513 Then g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

                    msg = g_ClsAppMessage.GetMessage("Message093")
                    Call WriteLogList(1, msg)

                    Call CommandEnable(-1)

                    If curSNo Then SolenoidSignal("sigSolenoid" & curSNo, selectedSolenoid)
                    result = AirCal(2, CalTimeLength, 0)
                    For i = 1 To g_Stations.ItemFromAddress(1).CradleCount
                        If Mid(g_Setting.AssignedCradles, i, 1) = "1" Then
                            result = g_Stations.ItemFromAddress(1).ValvePumpWrite(i, 0)
                        End If
                    Next
                    For Each c In g_Stations.ItemFromAddress(1).Devices
                        result = c.ValvePumpWrite(0)
                        If c.Status = BaseDevice.EnumStatus.Bump Then
                            If c.Model = "GX-2003" Then result = c.FlammablePatternWrite(c.intTmp)
                        End If
                    Next
                    Throw
                End Try
            Finally
                If Not db Is Nothing Then db.CommitTrans()
                If Not db Is Nothing Then db.Disconnect() : db = Nothing
            End Try

            ' Devices still in Bump take their LastStatus and show green for pass or red for fail.
            ' Devices in BumpError with an error also get a calibration date check and a new auto
            ' power-off time. Every err is cleared for the next run.
            For Each c In g_Stations.ItemFromAddress(1).Devices
                If c.Status = BaseDevice.EnumStatus.Bump Then
                    c.Status = c.LastStatus
                    If Not c.BumpIsFail Then
                        result = g_Stations.ItemFromAddress(1).CradleLEDWrite(c.CradleChannel, BaseStation.EnumLED.GREEN)
                    Else
                        result = g_Stations.ItemFromAddress(1).CradleLEDWrite(c.CradleChannel, BaseStation.EnumLED.RED)
                    End If
                    Call CheckCalibrationDate(c)
                    c.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                ElseIf c.Status = BaseDevice.EnumStatus.BumpError AndAlso c.err <> 0 Then
                    Call CheckCalibrationDate(c)
                    c.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                End If
                c.err = 0
            Next

            ' Result 0 is shown every time. Result 1 is added when any device was moved to
            ' calibration during the run.
            ShowResult(0)
            If hasCalibration Then ShowResult(1)
            msg = g_ClsAppMessage.GetMessage("Message066")
            Call WriteLogList(1, msg)

        Catch ex As ThreadAbortException
            msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), g_ClsAppMessage.GetMessage("String064"), "", "")
            Call WriteLogList(1, msg)

            ' After a thread abort, devices still in Bump are returned to Standby with a steady
            ' orange LED and a new auto power-off time.
            For Each c In g_Stations.ItemFromAddress(1).Devices
                If c.Status = BaseDevice.EnumStatus.Bump Then
                    c.Status = c.Status.Standby
                    c.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                    result = g_Stations.ItemFromAddress(1).CradleLEDWrite(c.CradleChannel, BaseStation.EnumLED.ORANGE)
                End If
            Next
        Catch ex As Exception
            If Err.Number <> vbObjectError + 513 Then
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                msg = g_ClsAppMessage.GetMessage("Message000")
                Call WriteLogList(1, msg)
            End If
            ' Devices still in Bump without a recorded error get err -9. The per-run transaction
            ' is already committed and closed by then, so their error log is written in a new
            ' short transaction.
            Dim bDbConAbort As Boolean = False
            For Each c In g_Stations.ItemFromAddress(1).Devices
                If c.Status = BaseDevice.EnumStatus.Bump Then
                    If c.err = 0 Then
                        c.err = -9
                        c.ErrDescription = "7180:ExecuteBump() ?"
                        bDbConAbort = True
                    End If
                End If
            Next

            If bDbConAbort Then
                Dim db As OleDbCon = Nothing
                db = New OleDbCon(g_Setting.DataLocation, "<database-password>", 1000, 10)
                db.BeginTrans()
                result = setProcErrorLog(dtProcTime, BaseDevice.EnumStatus.Bump, db)
                db.CommitTrans()
                db.Disconnect()
                db = Nothing
            End If

            For Each c In g_Stations.ItemFromAddress(1).Devices
                If c.Status = BaseDevice.EnumStatus.BumpError AndAlso c.err <> 0 Then
                    Call CheckCalibrationDate(c)
                    c.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                End If
                c.err = 0
            Next
            ShowResult(0)

            msg = g_ClsAppMessage.GetMessage("Message091")
            Call WriteLogList(1, msg)

            If bAutoCalibration Then Call StartCalibrationProcess()
            ' This path ends with the run's failure message and a return of -1.
            ExecuteBump = -1
            Exit Function
        Finally

        End Try
        ExecuteBump = 0
    End Function

#End Region


End Class
