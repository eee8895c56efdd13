' Runs one full calibration session on the station at address 1: it picks the docked devices
' waiting for calibration, works out which gas cylinders (solenoids) their sensors need, and then
' drives the valves, pumps, indicator signals and cradle LEDs through each cylinder in turn.
' Cylinder names, expiry dates and session logs come from two OleDb connections. The second
' connection holds one transaction for the whole hardware sequence and is passed to the logging
' and calibration helpers. Device state moves from CalibrationStandby to Calibration, then to
' CalibrationSuccess, CalibrationFail or back to Standby, and the LED colour is updated at each
' step. Failures are funnelled through a raised error code so that cleanup always closes the
' valves and restores device settings.
Imports CalibrationStation.General
Imports CalibrationStation.mdlCalibrationStation
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.Threading


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns 0 on success, when no device is waiting, or after a thread abort. Returns -2 when
    ''' the solenoid lookup reports -1 or a cradle pump cannot be closed, and -1 when any other
    ''' error ends the session. A raised vbObjectError + 513 marks an error this method has already
    ''' handled; any other exception is also written to the application log with its stack trace.
    ''' </summary>
    Private Function ExecuteCalibration() As Integer

        ' A single timestamp shared by every setProcErrorLog call, so all log rows from this
        ' session can be matched to one run.
        Dim dtmTimeStamp As Date = Now
        Dim message As String
        Dim result As Integer

        Try

            ' Every device gets intTmp reset to -1 and err cleared, but only devices in
            ' CalibrationStandby join the session. Their fail flags are reset, their current
            ' flammable pattern is saved in intTmp so it can be written back afterwards, and their
            ' cradle LED blinks orange.
            For Each aDevice As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                aDevice.intTmp = -1
                aDevice.err = 0
                If aDevice.Status = BaseDevice.EnumStatus.CalibrationStandby Then
                    aDevice.Status = BaseDevice.EnumStatus.Calibration
                    aDevice.LastStatus = aDevice.Status
                    aDevice.BumpToCal = False
                    aDevice.BumpIsFail = False
                    aDevice.CalibrationIsFail = False
                    aDevice.intTmp = aDevice.FlammablePattern.Read
                    result = g_Stations.ItemFromAddress(1).CradleLEDWrite(aDevice.CradleChannel, BaseStation.EnumLED.BLINK_ORANGE)
                    aDevice.IsSelected = True
                Else
                    aDevice.IsSelected = False
                End If
            Next

            RefreshDeviceListStatus()
            ' Set only after the selection pass, so it is turned on even when no device was
            ' selected and the method returns 0 below.
            m_EnableAutoProcess = True

            Dim deviceList As String
            Dim deviceStr = ""
            Dim comma As String = ""
            deviceList = ""
            ' Builds a quoted, comma-separated serial list for GetSolenoidBitNum; for example, two
            ' devices give 'A1','B2'.
            For Each aDevice As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                If aDevice.Status = BaseDevice.EnumStatus.Calibration Then
                    deviceList = deviceList & comma & "'" & aDevice.SerialNo & "'"
                    comma = ","
                End If
            Next
            ' An empty list means no device was in CalibrationStandby. Nothing has been opened
            ' yet, so the method returns without touching the hardware.
            If deviceList = "" Then
                Return 0
            End If

            message = g_ClsAppMessage.GetMessage("Message062")
            WriteLogList(1, message)

            'get gasBitNum
            Dim aSolenoid As StructureSolenoidInfo() = Nothing
            result = GetSolenoidBitNum(deviceList, aSolenoid, True)
            If result < 0 Then
                ' A result of -1 undoes the selection: devices go back to Standby with a steady
                ' orange LED and the method returns -2. A result of -2 is only logged, and the
                ' session continues with aSolenoid as returned.
                Select Case result
                    Case -1
                        For Each aDevice As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                            If aDevice.Status = BaseDevice.EnumStatus.Calibration Then
                                aDevice.Status = BaseDevice.EnumStatus.Standby
                                result = g_Stations.ItemFromAddress(1).CradleLEDWrite(aDevice.CradleChannel, BaseStation.EnumLED.ORANGE)
                            End If
                        Next
                        message = g_ClsAppMessage.GetMessage("Message048")
                        WriteLogList(1, message)
                        Return -2
                    Case -2
                        message = g_ClsAppMessage.GetMessage("Message049")
                        WriteLogList(1, message)
                End Select
            End If

            ' ORs together the gas bits of all cylinders found. For example, cylinders with bits 1
            ' and 4 give 5.
            Dim calGasBitNum As Integer = 0
            For i As Integer = 0 To aSolenoid.GetUpperBound(0)
                calGasBitNum = calGasBitNum Or aSolenoid(i).gasBitNum
            Next

            ' Drops devices that no cylinder can serve. With calGasBitNum = 5, a device whose
            ' SensorBitNum is 2 gives 2 And 5 = 0, so it returns to Standby with an orange LED and
            ' a message naming its serial.
            For Each aDevice As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                If (aDevice.Status = BaseDevice.EnumStatus.Calibration) And _
                            (aDevice.SensorBitNum And calGasBitNum) = 0 Then
                    aDevice.Status = BaseDevice.EnumStatus.Standby
                    result = g_Stations.ItemFromAddress(1).CradleLEDWrite(aDevice.CradleChannel, BaseStation.EnumLED.ORANGE)
                    message = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message579"), aDevice.SerialNo, "", "")
                    WriteLogList(1, message)
                End If
            Next
            RefreshDeviceListStatus()

            deviceStr = ""
            comma = ""
            ' Builds the solenoid numbers as a plain list such as 1,3 for the SQL IN clause below.
            For i As Integer = 0 To aSolenoid.GetUpperBound(0)
                deviceStr = deviceStr & comma & CStr(aSolenoid(i).solenoidNo)
                comma = ","
            Next

            Dim ValveOpenTime As Integer

            Dim i1 As Integer
            Dim SQL As String
            Dim RS As OleDb.OleDbDataReader
            Dim OleDbCon As OleDbCon = Nothing
            Try
                OleDbCon = New OleDbCon(g_SysDataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)
                ' The RIGHT JOIN keeps every requested solenoid even if it has no cylinder row.
                ' ORDER BY returns rows in solenoid order.
                SQL = "SELECT TS.SOLENOIDNO, TC.NAME, TC.EXPERATION"
                SQL = SQL & " FROM T_CYLINDER AS TC RIGHT JOIN T_SOLENOID AS TS ON TC.CYLINDERNO = TS.CYLINDERNO"
                SQL = SQL & " WHERE TS.SOLENOIDNO IN (" & deviceStr & ")"
                SQL = SQL & " ORDER BY TS.SOLENOIDNO"
                RS = OleDbCon.SelectSql(SQL)
                While RS.Read
                    ' Each row is matched to its aSolenoid entry by solenoid number. Only matched
                    ' entries receive the calibration open time, cylinder name and expiry date.
                    For i1 = 0 To aSolenoid.GetUpperBound(0)
                        If aSolenoid(i1).solenoidNo = RS.GetValue(0) Then
                            aSolenoid(i1).open = g_Setting.ValveOpenTimeCalibration
                            aSolenoid(i1).name = RS.GetValue(1)
                            aSolenoid(i1).experation = RS.GetValue(2)
                        End If
                    Next
                End While
                RS.Close()
                ' The air open time goes to every AirCal call; the per-solenoid calibration time
                ' is stored in the aSolenoid entries.
                ValveOpenTime = g_Setting.ValveOpenTimeAir
            Finally
                ' This read-only connection is closed before the transactional one is opened, even
                ' if the query fails.
                If Not OleDbCon Is Nothing Then
                    OleDbCon.Disconnect()
                    OleDbCon = Nothing
                End If
            End Try

            Dim sqlDeviceBitNum As String = ""
            Dim OleDbCon1 As OleDbCon = Nothing
            Dim previousSolenoidNo As Integer = 0
            Dim currentSolenoidBitNum As Integer
            Dim OriginalSignal As Signal.EnumSignal
            Try
                ' A second connection, to g_Setting.DataLocation, holds one transaction. Every log
                ' write and doCal call in the session shares it, and it is committed in the
                ' Finally block whether the session succeeds or fails.
                OleDbCon1 = New OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)
                OleDbCon1.BeginTrans()
                Try
                    ' AssignedCradles is read one character per cradle, 1-based through Mid. For
                    ' example, with "1010" only cradles 1 and 3 have their station pump closed.
                    ' The cradle number minus one goes into the failure message.
                    For i As Short = 1 To g_Stations.ItemFromAddress(1).CradleCount
                        If Mid(g_Setting.AssignedCradles, i, 1) = "1" Then
                            result = g_Stations.ItemFromAddress(1).ValvePumpWrite(i, 0)
                            If result <> 0 Then
                                message = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message592"), CStr(i - 1), "", "")
                                WriteLogList(1, message)
                                message = g_ClsAppMessage.GetMessage("Message092")
                                WriteLogList(1, message)
                                Return -2
                            End If
                        End If
                    Next

                    ' Opens the pump of each device still in Calibration before the first air
                    ' step. The first failure raises the handled error and ends the session
                    ' through the inner Catch.
                    For Each aDevice As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                        If aDevice.Status = BaseDevice.EnumStatus.Calibration Then
                            result = aDevice.ValvePumpWrite(1)
                            If result <> 0 Then
                                message = g_ClsAppMessage.GetMessage("Message061")
                                WriteLogList(1, message)
                                aDevice.err = -5
                                Err.Raise(vbObjectError + 513, Nothing, message)
                            End If
                        End If
                    Next

                    ' AirCal is called with first argument 0 here before any cylinder, 1 between
                    ' cylinders with the previous cylinder's gas bits, and 2 after the last
                    ' cylinder. Any nonzero result aborts the session.
                    result = AirCal(0, ValveOpenTime, 0)
                    If result <> 0 Then
                        Err.Raise(vbObjectError + 513)
                    End If

                    ' The process log is written after each hardware phase, so a later failure
                    ' still leaves the earlier phases recorded in the transaction.
                    result = setProcErrorLog(dtmTimeStamp, BaseDevice.EnumStatus.Calibration, OleDbCon1)
                    If result <> 0 Then
                        Err.Raise(vbObjectError + 513)
                    End If
                    ' Closes the device pumps opened above before the per-cylinder loop opens them
                    ' again by gas type.
                    For Each aDevice As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                        If aDevice.Status = BaseDevice.EnumStatus.Calibration Then
                            result = aDevice.ValvePumpWrite(0)
                            If result <> 0 Then
                                message = g_ClsAppMessage.GetMessage("Message061")
                                WriteLogList(1, message)
                                aDevice.err = -5
                                Err.Raise(vbObjectError + 513, Nothing, message)
                            End If
                        End If
                    Next
                    setTmpTime(OleDbCon1)

                    result = setProcErrorLog(dtmTimeStamp, BaseDevice.EnumStatus.Calibration, OleDbCon1)
                    If result <> 0 Then
                        Err.Raise(vbObjectError + 513)
                    End If


                    Dim dtmCalDatePC As Date
                    Dim intAutoPowerOffTime As Integer
                    dtmCalDatePC = #12/31/9999#

                    intAutoPowerOffTime = 0
                    ' One pass per cylinder in aSolenoid order. Each pass after the first first
                    ' tears down the previous cylinder, then opens the next one and calibrates
                    ' with it.
                    For i As Integer = 0 To aSolenoid.GetUpperBound(0)

                        ' At this point previousSolenoidNo and currentSolenoidBitNum still hold
                        ' the previous cylinder's values, because they are only reassigned further
                        ' down. The teardown therefore affects the cylinder that was just used.
                        If i > 0 Then

                            ' Puts the previous solenoid's indicator back to the signal it had
                            ' before it was switched to GREEN.
                            SolenoidSignal("sigSolenoid" & previousSolenoidNo.ToString, OriginalSignal)

                            '================close air ==========================
                            result = AirCal(1, ValveOpenTime, aSolenoid(i - 1).gasBitNum)
                            If result <> 0 Then
                                Err.Raise(vbObjectError + 513)
                            End If
                            result = setProcErrorLog(dtmTimeStamp, BaseDevice.EnumStatus.Calibration, OleDbCon1)
                            If result <> 0 Then
                                Err.Raise(vbObjectError + 513)
                            End If

                            ' Closes the pumps of devices served by the previous cylinder and
                            ' writes the saved intTmp pattern back to the flagged model. Each
                            ' device has its own Try, so one device's failure is recorded on that
                            ' device and the loop moves on.
                            For Each aDevice As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                                Try
                                    If aDevice.Status = BaseDevice.EnumStatus.Calibration And (aDevice.SensorBitNum And currentSolenoidBitNum) > 0 Then
                                        result = aDevice.ValvePumpWrite(0)
                                        If result <> 0 Then
                                            message = g_ClsAppMessage.GetMessage("Message061")
                                            WriteLogList(1, message)
                                            aDevice.err = -5
                                            Err.Raise(vbObjectError + 513, Nothing, message)
                                        End If

                                        If aDevice.Model = "GX-2003" Then
                                            result = aDevice.FlammablePatternWrite(aDevice.intTmp)
                                            If result <> 0 Then
                                                message = g_ClsAppMessage.GetMessage("Message061")
                                                WriteLogList(1, message)
                                                aDevice.err = -5
                                                Err.Raise(vbObjectError + 513, Nothing, message)
                                            End If
                                        End If

                                    End If
                                Catch ex As Exception

                                    ' A raised handled error already set err to -5 and logged a
                                    ' message. Only other exceptions are marked -9 with a tagged
                                    ' description.
                                    If Err.Number <> vbObjectError + 513 Then
                                        aDevice.err = -9
                                        aDevice.ErrDescription = "4517:ExecuteCalibration() " & ex.Message
                                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                                    End If

                                End Try
                            Next
                        End If



                        previousSolenoidNo = aSolenoid(i).solenoidNo
                        currentSolenoidBitNum = aSolenoid(i).gasBitNum
                        Dim open As Integer = aSolenoid(i).open
                        'Open cylinder valves
                        For Each aDevice As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                            Try
                                ' A device joins this cylinder only if its sensor bits overlap the
                                ' cylinder's gas bits. For example, SensorBitNum 6 And gas bits 4
                                ' gives 4, so its pump opens; with gas bits 1 it gives 0 and the
                                ' device is skipped.
                                If aDevice.Status = BaseDevice.EnumStatus.Calibration And (aDevice.SensorBitNum And currentSolenoidBitNum) > 0 Then
                                    result = aDevice.ValvePumpWrite(1)
                                    If result <> 0 Then
                                        message = g_ClsAppMessage.GetMessage("Message061")
                                        WriteLogList(1, message)
                                        aDevice.err = -5
                                        Err.Raise(vbObjectError + 513, Nothing, message)
                                    End If

                                    'Add code for GX2003 pattern setting
                                    If (currentSolenoidBitNum And 1) = 1 Or (currentSolenoidBitNum And 16) = 16 Then
                                        If aDevice.Model = "GX-2003" Then
                                            Dim pattern As Integer
                                            ' Bit 1 wins when both bits are set. For example, gas
                                            ' bits 17 give pattern 1, 16 gives pattern 2, and 4
                                            ' sets no pattern.
                                            If (currentSolenoidBitNum And 1) = 1 Then
                                                pattern = 1
                                            Else
                                                pattern = 2
                                            End If
                                            result = aDevice.FlammablePatternWrite(pattern)
                                            If result <> 0 Then
                                                message = g_ClsAppMessage.GetMessage("Message061")
                                                WriteLogList(1, message)
                                                aDevice.err = -5
                                                Err.Raise(vbObjectError + 513, Nothing, message)
                                            End If
                                        End If
                                    End If
                                End If

                            Catch ex As Exception

                                If Err.Number <> vbObjectError + 513 Then
                                    aDevice.err = -9
                                    aDevice.ErrDescription = "4580:ExecuteCalibration() " & ex.Message
                                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                                End If

                            End Try
                        Next

                        ' SolenoidSignal returns the signal that was showing before the change.
                        ' That value is kept in OriginalSignal so the same indicator can be
                        ' restored when the cylinder is closed, at the end of the loop, or in
                        ' cleanup.
                        SolenoidSignal("sigSolenoid1", Signal.EnumSignal.YELLOW)
                        OriginalSignal = SolenoidSignal("sigSolenoid" & previousSolenoidNo.ToString, Signal.EnumSignal.GREEN)
                        ' Show warning message if cylinder has been expired
                        If aSolenoid(i).experation < Now Then
                            message = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message051"), CStr(aSolenoid(i).solenoidNo - 1), "", "")
                            WriteLogList(1, message)
                        End If

                        'Adding "Cal Now line for Cal per Cyl"
                        message = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message084"), CStr(aSolenoid(i).name), "", "")
                        WriteLogList(1, message)
                        'Turn on the current solenoid
                        sqlDeviceBitNum = "1"
                        ' Places a single "1" at the solenoid's position and pads with zeros to
                        ' the station's solenoid count. For example, solenoid 3 on an 8-solenoid
                        ' station gives "001" and then "00100000".
                        sqlDeviceBitNum = sqlDeviceBitNum.PadLeft(previousSolenoidNo, "0"c)
                        ' Ensure that the bit string matches the solenoid counts in the station
                        sqlDeviceBitNum = sqlDeviceBitNum.PadRight(g_Stations.ItemFromAddress(1).SolenoidCount, "0"c)



                        ' Unlike the per-device writes, a valve control failure is not caught
                        ' locally and ends the whole session.
                        result = g_Stations.ItemFromAddress(1).ElectromagneticValveControlWrite(sqlDeviceBitNum)
                        If result <> 0 Then
                            message = g_ClsAppMessage.GetMessage("Message061")
                            WriteLogList(1, message)
                            Err.Raise(vbObjectError + 513, Nothing, message)
                        End If

                        ' Uses the station's default indexer, which is 0-based, so each device's
                        ' 1-based cradle channel is reduced by one before its entry is set to 0
                        ' ahead of doCal.
                        For Each aDevice As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                            g_Stations.ItemFromAddress(1)(aDevice.CradleChannel - 1) = 0
                        Next

                        'Do calibration
                        doCal(i, aSolenoid, OleDbCon1)

                    Next
                    ' Restores the last cylinder's indicator; the in-loop teardown only handles
                    ' cylinders before the last.
                    SolenoidSignal("sigSolenoid" & previousSolenoidNo.ToString, OriginalSignal)

                    result = AirCal(2, ValveOpenTime, 0)
                    If result <> 0 Then
                        Err.Raise(vbObjectError + 513)
                    End If

                    For i As Short = 1 To g_Stations.ItemFromAddress(1).CradleCount
                        If Mid(g_Setting.AssignedCradles, i, 1) = "1" Then
                            result = g_Stations.ItemFromAddress(1).ValvePumpWrite(i, 0)
                            If result <> 0 Then
                                message = g_ClsAppMessage.GetMessage("Message061")
                                WriteLogList(1, message)
                                Err.Raise(vbObjectError + 513)
                            End If
                        End If
                    Next


                    ' Every device's pump is closed here, whatever its status. The pattern is
                    ' restored only for devices matching currentSolenoidBitNum, which now holds
                    ' the last cylinder's bits; devices on earlier cylinders were restored during
                    ' the cylinder switch.
                    For Each aDevice As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                        Try
                            result = aDevice.ValvePumpWrite(0)
                            If result <> 0 Then
                                message = g_ClsAppMessage.GetMessage("Message061")
                                WriteLogList(1, message)
                                aDevice.err = -5
                                Err.Raise(vbObjectError + 513, Nothing, message)

                            End If

                            If aDevice.Status = BaseDevice.EnumStatus.Calibration And (aDevice.SensorBitNum And currentSolenoidBitNum) > 0 Then

                                If aDevice.Model = "GX-2003" Then
                                    result = aDevice.FlammablePatternWrite(aDevice.intTmp)
                                    If result <> 0 Then
                                        message = g_ClsAppMessage.GetMessage("Message061")
                                        WriteLogList(1, message)
                                        aDevice.err = -5
                                        Err.Raise(vbObjectError + 513, Nothing, message)
                                    End If
                                End If

                            End If

                        Catch ex As Exception

                            ' Besides the usual error marking, a failing device has its lock row
                            ' in T_CALLOG (CAL_NO = 0) cleared so it is not left locked.
                            If Err.Number <> vbObjectError + 513 Then
                                aDevice.err = -9
                                aDevice.ErrDescription = "4882:ExecuteCalibration() " & ex.Message
                                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                            End If
                            'relese cal lock when session end
                            SQL = "UPDATE T_CALLOG SET CAL_DATE_PC = NULL "
                            ' Val2SqlStr is used here to turn the serial number into the SQL
                            ' literal.
                            SQL = SQL & " WHERE SERIAL_NO = " & OleDbCon1.Val2SqlStr(aDevice.SerialNo)
                            SQL = SQL & " AND CAL_NO = 0"
                            OleDbCon1.ExecuteSql(SQL)

                        End Try
                    Next
                    result = setProcErrorLog(dtmTimeStamp, BaseDevice.EnumStatus.Calibration, OleDbCon1)
                    If result <> 0 Then
                        Err.Raise(vbObjectError + 513)
                    End If


                    message = g_ClsAppMessage.GetMessage("Message577")
                    WriteLogList(1, message)
                    'get cal result
                    getCalResult(dtmTimeStamp, OleDbCon1)

                    ' The result of this final log write is not checked, so its failure does not
                    ' turn a finished session into an error.
                    result = setProcErrorLog(dtmTimeStamp, BaseDevice.EnumStatus.Calibration, OleDbCon1)
                Catch ex As Exception
                    ' Inner cleanup: it runs for any failure inside the transaction, returns the
                    ' hardware to a resting state, then rethrows to the outer handlers. Return
                    ' values are ignored here so one failed write does not stop the remaining
                    ' cleanup.
                    If Err.Number <> vbObjectError + 513 Then
                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                    End If

                    'Move air out from lines
                    message = g_ClsAppMessage.GetMessage("Message093")
                    WriteLogList(1, message)
                    CommandEnable(-1)

                    ' previousSolenoidNo still 0 means no cylinder was opened, so there is no
                    ' indicator to restore.
                    If previousSolenoidNo <> 0 Then
                        SolenoidSignal("sigSolenoid" & previousSolenoidNo.ToString, OriginalSignal)
                    End If
                    result = AirCal(2, ValveOpenTime, 0)

                    For i As Short = 1 To g_Stations.ItemFromAddress(1).CradleCount
                        If Mid(g_Setting.AssignedCradles, i, 1) = "1" Then
                            result = g_Stations.ItemFromAddress(1).ValvePumpWrite(i, 0)
                        End If
                    Next
                    ' Mirrors the normal shutdown: closes every device pump, restores saved
                    ' patterns and releases the calibration lock row for each device still in
                    ' Calibration.
                    For Each aDevice As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                        result = aDevice.ValvePumpWrite(0)
                        If aDevice.Status = BaseDevice.EnumStatus.Calibration Then
                            If aDevice.Model = "GX-2003" Then
                                result = aDevice.FlammablePatternWrite(aDevice.intTmp)
                            End If
                            'relese cal lock when session end
                            SQL = "UPDATE T_CALLOG SET CAL_DATE_PC = NULL "
                            SQL = SQL & " WHERE SERIAL_NO = " & OleDbCon1.Val2SqlStr(aDevice.SerialNo)
                            SQL = SQL & " AND CAL_NO = 0"
                            OleDbCon1.ExecuteSql(SQL)
                        End If
                    Next
                    Throw
                End Try
            Finally

                ' Runs on success, on the early -2 return and after the rethrow. The transaction
                ' is committed in each case before the connection is closed.
                If Not OleDbCon1 Is Nothing Then
                    OleDbCon1.CommitTrans()
                    OleDbCon1.Disconnect()
                    OleDbCon1 = Nothing
                End If
            End Try

            ' Settles each device left in Calibration. CalibrationIsFail was reset at the start,
            ' and a device still flagged afterwards ends red with CalibrationFail, otherwise green
            ' with CalibrationSuccess. Both outcomes start the auto power-off countdown of
            ' WaitingTimeForAutoPowerOff seconds.
            For Each aDevice As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                If aDevice.Status = BaseDevice.EnumStatus.Calibration Then
                    If aDevice.CalibrationIsFail Then
                        aDevice.Status = BaseDevice.EnumStatus.CalibrationFail
                        result = g_Stations.ItemFromAddress(1).CradleLEDWrite(aDevice.CradleChannel, BaseStation.EnumLED.RED)
                    Else
                        aDevice.Status = BaseDevice.EnumStatus.CalibrationSuccess
                        result = g_Stations.ItemFromAddress(1).CradleLEDWrite(aDevice.CradleChannel, BaseStation.EnumLED.GREEN)
                    End If
                    aDevice.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                ElseIf aDevice.Status = BaseDevice.EnumStatus.CalibrationError Then
                    If aDevice.err <> 0 Then
                        aDevice.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                    End If
                End If
                ' err is cleared for every device so the next session starts clean.
                aDevice.err = 0
            Next
            ShowResult(1)
            message = g_ClsAppMessage.GetMessage("Message063")
            WriteLogList(1, message)

        Catch tx As ThreadAbortException
            message = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), g_ClsAppMessage.GetMessage("String063"), "", "")
            WriteLogList(1, message)
            For Each aDevice As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                If aDevice.Status = BaseDevice.EnumStatus.Calibration Then
                    aDevice.Status = BaseDevice.EnumStatus.Standby
                    aDevice.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                    result = g_Stations.ItemFromAddress(1).CradleLEDWrite(aDevice.CradleChannel, BaseStation.EnumLED.ORANGE)
                End If
            Next

        Catch ex As Exception
            If Err.Number <> vbObjectError + 513 Then
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                message = g_ClsAppMessage.GetMessage("Message000")
                WriteLogList(1, message)
            End If
            ' Any device still in Calibration without its own error code is given -9 with a
            ' generic description, so the failure is visible in its result.
            Dim showResults As Boolean = False
            For Each aDevice As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                If aDevice.Status = BaseDevice.EnumStatus.Calibration Then
                    If aDevice.err = 0 Then
                        aDevice.err = -9
                        aDevice.ErrDescription = "5297:ExecuteCalibration() ?"
                        showResults = True
                    End If
                End If
            Next

            ' The session transaction is already committed and closed by this point, so a fresh
            ' connection and transaction are opened just to record the process log for those
            ' devices.
            If showResults = True Then
                '======================== set cal log and air log ==================================
                Dim OleDbCon1 As OleDbCon = Nothing
                OleDbCon1 = New OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)
                OleDbCon1.BeginTrans()

                result = setProcErrorLog(dtmTimeStamp, BaseDevice.EnumStatus.Calibration, OleDbCon1)

                OleDbCon1.CommitTrans()
                OleDbCon1.Disconnect()
                OleDbCon1 = Nothing

            End If

            ' Same countdown and err reset as on success, followed by the result display and the
            ' failure message before returning -1.
            For Each aDevice As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                If aDevice.Status = BaseDevice.EnumStatus.CalibrationError And aDevice.err <> 0 Then
                    aDevice.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                End If
                aDevice.err = 0
            Next
            ShowResult(1)
            message = g_ClsAppMessage.GetMessage("Message092")
            WriteLogList(1, message)
            Return -1

        Finally
        End Try

        ' Reached after a successful session and after the thread-abort handler; every other path
        ' returns earlier.
        Return 0

    End Function

End Class
