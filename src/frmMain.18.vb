' Scans every cradle of the station at address 1 while holding m_LockBGProcess, and keeps the
' station's device list, cradle LEDs, cradle status and log output in step with what is physically
' seated. Before the scan it writes the cradle timeouts and the assigned-cradle string to the
' station. For each assigned cradle it works out whether a device was inserted, swapped, kept or
' removed. It builds a temporary device object by model, stores it in the list with ID -1, and
' either promotes it or removes it again. Per-cradle errors only count toward a timeout limit or
' trigger a rescan of that cradle, so one failing cradle does not stop the others. At the end
' ReviewProgramStatus decides whether the menu and commands are re-enabled.
Option Strict Off
Option Explicit On 

Imports System
Imports System.IO.Ports
Imports System.Threading
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Net.Sockets ' 0.4.0
Imports System.Net ' 0.4.0
Imports CalibrationStation.General ' 0.4.0
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The whole scan runs inside SyncLock m_LockBGProcess, so any other code that locks the same
    ''' object waits until every cradle has been visited or the scan exits early.
    ''' </summary>
    Private Sub CradleCheck()
        Dim strMessage As String
        Dim bolRet As Boolean
        ' objTmpGX is the freshly built device for the cradle being scanned, kept in the list
        ' under ID -1 while it is checked; objTmpGas is the list entry found by the serial just
        ' read; objTmpObj is the entry already listed for the cradle.
        Dim objTmpGX As BaseDevice
        Dim objTmpGas As BaseDevice
        Dim objTmpObj As BaseDevice
        Dim intCradle As Integer
        ' intDevice holds the cradle number of the current pass for status lookups, while
        ' intCradle may be rewound by the error handler.
        Dim intDevice As Integer
        Dim intIndex As Integer
        Dim intLastError As Integer
        ' Read mode handed to TemporarySerialNumberRead and saved in intTmp: 1 when a log download
        ' is due, otherwise 2.
        Dim shtReadMode As Short
        ' Holds the cradle's previous error marker, captured before the marker is reset to
        ' Standby, so a change can trigger a list refresh.
        Dim enmLastErrString As BaseStation.EnumErrString

        Dim strDeviceName As String
        Dim strSerial As String
        Dim strCurDevice As String
        Dim strLastCommand As String

        ' Response structures whose Read field is tested: memory-transmit confirmation in the
        ' download branch, connection confirmation in the error handler.
        Dim signadddevice As BaseCommunication.StructureCommandResponse17      ' 0.4.0
        Dim datetimenow As Date        ' 0.4.0
        Dim elapsedtime As TimeSpan                 ' 0.4.0
        Dim signconnect As BaseCommunication.StructureCommandResponse9             ' 0.8.0
        SyncLock m_LockBGProcess
            Try
                ' Clears the working references so no object from an earlier call leaks into the
                ' handlers' Nothing checks.
                objTmpObj = Nothing
                objTmpGX = Nothing
                objTmpGas = Nothing               ' 1.0.0
                ' The timeouts go out first, then the assignment string, and both are skipped when
                ' that string is exactly ten zeros. A nonzero result from either write ends the
                ' whole scan through Exit Sub, which also releases the lock.
                If g_Setting.AssignedCradles <> "0000000000" Then
                    intLastError = g_Stations.ItemFromAddress(1).CradleTimeoutAControlWrite(g_Setting.CradleTimeOutA, g_Setting.CradleTimeOutB)
                    If intLastError <> 0 Then
                        strMessage = g_ClsAppMessage.GetMessage("Message061")
                        WriteLogList(1, strMessage)
                        Exit Sub
                    End If
                    intLastError = g_Stations.ItemFromAddress(1).AssignedCradleControlWrite(g_Setting.AssignedCradles)
                    If intLastError <> 0 Then
                        strMessage = g_ClsAppMessage.GetMessage("Message061")
                        WriteLogList(1, strMessage)
                        Exit Sub
                    End If
                End If
                ' CradleCount is re-read on every pass. intCradle is advanced only in the Finally
                ' block, so every path moves on to the next cradle, including a raised error,
                ' unless the handler rewinds it.
                intCradle = 1
                Do While intCradle <= g_Stations.ItemFromAddress(1).CradleCount
                    ' ******************** MODIFY ********************
                    ' 修改：增加超時寫入紀錄的功能
                    ' ************************************************
                    intDevice = intCradle
                    ' Each cradle has its own Try. Err.Raise anywhere below abandons the rest of
                    ' this cradle's steps and lands in the handlers further down, and the loop
                    ' then carries on.
                    Try
                        ' Mid is 1-based, so cradle 3 tests the third character while the 0-based
                        ' per-cradle arrays use index intCradle - 1 = 2. Cradles without a "1"
                        ' skip device handling but still reach the STS_ERROR reset after it.
                        If Mid(g_Setting.AssignedCradles, intCradle, 1) = "1" Then
                            ' ******************** MODIFY ********************
                            ' 修改：加入檢查槽位的GX開機數到管理軟體裡
                            ' ************************************************
                            intIndex = g_Stations.ItemFromAddress(1).Devices.GetIndexByCradleChannel(intCradle)
                            ' A negative index means no device is listed for this cradle, so both
                            ' names are blank. A listed device keeps its model name only while in
                            ' Download, so in every other state the model is asked of the station
                            ' again.
                            If intIndex >= 0 Then
                                objTmpObj = g_Stations.ItemFromAddress(1).Devices.Item(intIndex)
                                strCurDevice = objTmpObj.SerialNo
                                If objTmpObj.Status = BaseDevice.EnumStatus.Download Then
                                    strDeviceName = objTmpObj.Model
                                Else
                                    strDeviceName = ""
                                End If
                            Else
                                objTmpObj = Nothing
                                strCurDevice = ""
                                strDeviceName = ""
                            End If
                            ' ******************** MODIFY ********************
                            enmLastErrString = g_Stations.ItemFromAddress(1).CradleErrString(intCradle - 1)
                            g_Stations.ItemFromAddress(1).CradleErrString(intCradle - 1) = BaseStation.EnumErrString.Standby
                            g_Stations.ItemFromAddress(1).CradleSerialNo(intCradle - 1) = ""
                            If enmLastErrString <> BaseStation.EnumErrString.Standby Then RefreshDeviceList() ' Refresh Device List
                            ' With no known model, the station is asked what sits in the cradle.
                            ' "NOTUSED" is treated as an empty cradle and leads to the eject or
                            ' not-used branch.
                            If strDeviceName = "" Then          ' If no Model
                                intLastError = g_Stations.ItemFromAddress(1).DeviceConnectionConfirmRead(intCradle)
                                If intLastError <> 0 Then
                                    strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), intCradle - 1, "", "")
                                    Err.Raise(vbObjectError + 513, , strMessage)
                                End If
                                strDeviceName = g_Stations.ItemFromAddress(1).DeviceConnectionConfirm.Read
                            End If
                            If strDeviceName <> "NOTUSED" Then  ' If Not Wrong Model
                                ' ******************** MODIFY ********************
                                ' 修改：每隻device不在變動了就發送X1指令
                                '       成功後才插入g_Devices
                                ' ************************************************
                                Select Case strDeviceName
                                    ' The model string picks the device class, built for this
                                    ' cradle number. Any other model raises an error for this
                                    ' cradle, and nothing is added to the list.
                                    Case "GX-2001"
                                        objTmpGX = New DeviceGX2001(intCradle)
                                    Case "GX-2003"
                                        objTmpGX = New DeviceGX2003(intCradle)
                                    Case "GX-2009"
                                        objTmpGX = New DeviceGX2009(intCradle)
                                    Case Else
                                        objTmpGX = Nothing
                                        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), intCradle - 1, "", "")
                                        Err.Raise(vbObjectError + 513, , strMessage)
                                End Select
                                ' The new object enters the list before its serial is known. ID -1
                                ' marks it as the temporary entry: the "same device" branch and
                                ' both error handlers remove it by that ID.
                                g_Stations.ItemFromAddress(1).Devices.Add(objTmpGX)
                                ' ******************** MODIFY ********************
                                objTmpGX.ID = -1
                                ' Stamped now and restamped once the temporary serial read
                                ' succeeds. The download branch later measures elapsed time from
                                ' that stamp.
                                objTmpGX.datetimeTmp = Now          ' 0.4.0
                                ' The serial is read from the device unless the listed device is
                                ' mid-download, in which case the listed serial is reused.
                                If objTmpObj Is Nothing OrElse objTmpObj.Status <> BaseDevice.EnumStatus.Download Then ' 0.4.0
                                    intLastError = objTmpGX.SerialNumberRead
                                    If intLastError <> 0 Then
                                        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), intCradle - 1, "", "")
                                        Err.Raise(vbObjectError + 513, , strMessage)
                                    End If
                                    objTmpGX.SerialNo = objTmpGX.SerialNumber.Read
                                    strSerial = objTmpGX.SerialNumber.Read
                                    ' Looks up the list by the serial just read. If the entry
                                    ' found sits on another cradle, the same serial is seated
                                    ' twice. The cradle is then marked DuplicateSerialNo with that
                                    ' serial, logged, refreshed, and abandoned through the error
                                    ' handler, which drops the temporary entry.
                                    objTmpGas = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(strSerial)
                                    If objTmpGas.CradleChannel <> intCradle Then
                                        g_Stations.ItemFromAddress(1).CradleErrString(intCradle - 1) = BaseStation.EnumErrString.DuplicateSerialNo
                                        g_Stations.ItemFromAddress(1).CradleSerialNo(intCradle - 1) = strSerial
                                        objTmpGas = Nothing
                                        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message580"), strSerial, "", "")
                                        WriteLogList(1, strMessage) ' 0.4.3 Insert Device Log Label 1
                                        RefreshDeviceList()                 ' 1.0.2
                                        Err.Raise(vbObjectError + 513, , strMessage)
                                    End If
                                Else
                                    objTmpGX.SerialNo = objTmpObj.SerialNo
                                    strSerial = objTmpObj.SerialNo ' 0.4.0
                                End If
                                ' Three cases follow: an empty cradle that now has a serial (new
                                ' device), a cradle whose listed serial differs from the one read
                                ' (swap), or an unchanged serial (same device). The new and swap
                                ' cases run the same read, LED, mode and pre-log sequence.
                                If strCurDevice = "" And strSerial <> "" Then
                                    WriteLogList(2, "Cradle #" & Format(intCradle, "00") & " New " & strSerial)
                                    ' Station and user IDs must both read successfully before the
                                    ' device is marked Download and its LED set to blinking
                                    ' orange. Any failure raises, so the device never reaches
                                    ' Download.
                                    intLastError = objTmpGX.StationIDRead
                                    If intLastError <> 0 Then
                                        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), intCradle - 1, "", "")
                                        Err.Raise(vbObjectError + 513, , strMessage)
                                    End If
                                    intLastError = objTmpGX.UserIDRead
                                    If intLastError <> 0 Then
                                        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), intCradle - 1, "", "")
                                        Err.Raise(vbObjectError + 513, , strMessage)
                                    End If
                                    objTmpGX.Status = BaseDevice.EnumStatus.Download
                                    intLastError = g_Stations.ItemFromAddress(1).CradleLEDWrite(intCradle, BaseStation.EnumLED.BLINK_ORANGE)
                                    If intLastError <> 0 Then
                                        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), intCradle - 1, "", "")
                                        Err.Raise(vbObjectError + 513, , strMessage)
                                    End If

                                    ' Example: last load 10 days ago with DownLoadInterval 7 gives
                                    ' a due date 3 days past, so mode 1; with an interval of 14
                                    ' the due date is still ahead, so mode 2. When MustReadLogs is
                                    ' off, the mode is always 2.
                                    If g_Setting.MustReadLogs Then
                                        If getLastLoadDate(objTmpGX.SerialNo).AddDays(g_Setting.DownLoadInterval) < Now Then  ' 0.4.0

                                            shtReadMode = 1
                                        Else
                                            shtReadMode = 2
                                        End If
                                    Else
                                        shtReadMode = 2
                                    End If

                                    ' Only a successful read restamps datetimeTmp and records the
                                    ' mode in intTmp. A failure raises, and the device stays
                                    ' listed in Download.
                                    intLastError = objTmpGX.TemporarySerialNumberRead(shtReadMode)
                                    If intLastError <> 0 Then
                                        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), intCradle - 1, "", "")
                                        Err.Raise(vbObjectError + 513, , strMessage)
                                    Else
                                        objTmpGX.datetimeTmp = Now
                                        objTmpGX.intTmp = shtReadMode
                                    End If
                                    ' Enables commands, switches the form into DOWNLOAD, and
                                    ' pre-inserts the device log. The cradle's status and error
                                    ' count are then reset, since the device answered every
                                    ' request.
                                    CommandEnable(-1)                     ' Enanble Command
                                    Status = EnumStatus.DOWNLOAD
                                    intLastError = PreInsertDeviceLog(objTmpGX)
                                    g_Stations.ItemFromAddress(1).CradleStatus(intCradle - 1) = BaseStation.EnumStatus.STS_NORMAL
                                    g_Stations.ItemFromAddress(1).CradleErrorCount(intCradle - 1) = 0
                                    RefreshDeviceList() ' 1.0.1 Message Report
                                    strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message068"), strSerial, intCradle - 1, "")
                                    WriteLogList(1, strMessage) ' 0.4.3 Insert Device Log Label 1
                                ElseIf strCurDevice <> "" And strSerial <> "" And strSerial <> strCurDevice Then
                                    WriteLogList(2, "Cradle #" & Format(intCradle, "00") & " Change " & strCurDevice & " -> " & strSerial)
                                    objTmpObj = g_Stations.ItemFromAddress(1).Devices.Item(intIndex)
                                    g_Stations.ItemFromAddress(1).Devices.Remove(intIndex)
                                    objTmpObj = Nothing
                                    CheckDeviceWin(strCurDevice)              ' Delete Window
                                    strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message069"), strCurDevice, intCradle - 1, "")
                                    WriteLogList(1, strMessage) ' 0.4.3 Insert Device Log Label 1

                                    ' Same reads as for a new device, but here the cradle status
                                    ' and error count are reset before the LED is written.
                                    intLastError = objTmpGX.StationIDRead
                                    If intLastError <> 0 Then
                                        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), intCradle - 1, "", "")
                                        Err.Raise(vbObjectError + 513, , strMessage)
                                    End If
                                    intLastError = objTmpGX.UserIDRead
                                    If intLastError <> 0 Then
                                        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), intCradle - 1, "", "")
                                        Err.Raise(vbObjectError + 513, , strMessage)
                                    End If
                                    g_Stations.ItemFromAddress(1).CradleStatus(intCradle - 1) = BaseStation.EnumStatus.STS_NORMAL
                                    g_Stations.ItemFromAddress(1).CradleErrorCount(intCradle - 1) = 0
                                    objTmpGX.Status = BaseDevice.EnumStatus.Download
                                    intLastError = g_Stations.ItemFromAddress(1).CradleLEDWrite(intCradle, BaseStation.EnumLED.BLINK_ORANGE)
                                    If intLastError <> 0 Then
                                        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), intCradle - 1, "", "")
                                        Err.Raise(vbObjectError + 513, , strMessage)
                                    End If

                                    ' Same due-date rule as above decides between read mode 1 and
                                    ' 2.
                                    If g_Setting.MustReadLogs Then
                                        If getLastLoadDate(objTmpGX.SerialNo).AddDays(g_Setting.DownLoadInterval) < Now Then  ' 0.4.0
                                            shtReadMode = 1
                                        Else
                                            shtReadMode = 2
                                        End If
                                    Else
                                        shtReadMode = 2
                                    End If

                                    intLastError = objTmpGX.TemporarySerialNumberRead(shtReadMode)
                                    If intLastError <> 0 Then
                                        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), intCradle - 1, "", "")
                                        Err.Raise(vbObjectError + 513, , strMessage)
                                    Else
                                        objTmpGX.datetimeTmp = Now
                                        objTmpGX.intTmp = shtReadMode
                                    End If
                                    CommandEnable(-1)                 ' Enanble Command
                                    Status = EnumStatus.DOWNLOAD
                                    intLastError = PreInsertDeviceLog(objTmpGX)
                                    RefreshDeviceList() ' 1.0.2
                                    strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message068"), strSerial, intCradle - 1, "")
                                    WriteLogList(1, strMessage) ' 0.4.3 Insert Device Log Label 1
                                ElseIf strCurDevice <> "" And strSerial <> "" And strSerial = strCurDevice Then
                                    ' Same serial as listed: the temporary object is dropped, and
                                    ' all further work uses the listed entry in objTmpObj.
                                    g_Stations.ItemFromAddress(1).Devices.RemoveByID(-1) ' 0.4.1
                                    objTmpGX = Nothing

                                    ' Only a device in Download is checked for transfer
                                    ' completion. Every other state goes to the keep branch below.
                                    If objTmpObj.Status = BaseDevice.EnumStatus.Download Then

                                        ' A result of 0 or -1 is accepted, and only other nonzero
                                        ' values raise. The transfer counts as finished only when
                                        ' the confirmation's Read is true; otherwise nothing
                                        ' happens this pass and the cradle is checked again next
                                        ' scan.
                                        intLastError = g_Stations.ItemFromAddress(1).DeviceMemoryTransmitConfirmRead(intCradle)
                                        If intLastError <> 0 And intLastError <> -1 Then
                                            strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), intCradle - 1, "", "")
                                            Err.Raise(vbObjectError + 513, , strMessage)
                                        End If
                                        signadddevice = g_Stations.ItemFromAddress(1).DeviceMemoryTransmitConfirm
                                        If signadddevice.Read Then '0.4.0
                                            datetimenow = Now
                                            ' Elapsed time since datetimeTmp is logged as minutes
                                            ' and seconds components. A transfer of 1 h 5 min 3 s
                                            ' is written as "05:03".
                                            elapsedtime = datetimenow.Subtract(objTmpObj.datetimeTmp)
                                            g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Download GX->DM (" & objTmpObj.SerialNo & ") " & Format(elapsedtime.Minutes, "00") & ":" & Format(elapsedtime.Seconds, "00"))
                                            ' The pump is switched off and the menu disabled
                                            ' before the log is stored. A storing failure raises
                                            ' with the device's serial in the message.
                                            intLastError = objTmpObj.ValvePumpWrite(False)
                                            If intLastError <> 0 Then
                                                strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), intCradle - 1, "", "")
                                                Err.Raise(vbObjectError + 513, , strMessage)
                                            End If
                                            ' *********************************************
                                            ' 0.5.5 Disable Menu
                                            ' *********************************************
                                            EnableMenu(False) ' 0.6.0
                                            intLastError = InsertDeviceLog(objTmpObj)
                                            If intLastError <> 0 Then
                                                strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message570"), strCurDevice, "", "")
                                                Err.Raise(vbObjectError + 513, , strMessage)
                                            Else
                                                ' The device log is cleared only when the device
                                                ' reports Downloaded and ClearLogAfterStored is set.
                                                ' A failed clear command is only logged and does not
                                                ' stop the rest of this branch.
                                                If objTmpObj.Downloaded And g_Setting.ClearLogAfterStored Then
                                                    strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message097"), strSerial, "", "")
                                                    WriteLogList(1, strMessage) ' 0.4.3 Insert Device Log Label 1
                                                    intLastError = objTmpObj.DataLogClearWrite
                                                    If intLastError <> 0 Then
                                                        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message578"), objTmpObj.SerialNo, "", "")
                                                        WriteLogList(1, strMessage) ' 0.4.3 Insert Device Log Label 1
                                                    Else
                                                        ' Polls the clear once per second. A Check.Ret of 0
                                                        ' or -5 keeps waiting, any other value logs a
                                                        ' failure and stops, and a true result from
                                                        ' CheckComplete logs success.
                                                        Do
                                                            bolRet = objTmpObj.CheckComplete("XC")
                                                            If objTmpObj.Check.Ret <> 0 And objTmpObj.Check.Ret <> -5 Then
                                                                strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message578"), objTmpObj.SerialNo, "", "")
                                                                WriteLogList(1, strMessage) ' 0.4.3 Insert Device Log Label 1
                                                                Exit Do
                                                            End If
                                                            If bolRet Then Exit Do
                                                            Thread.Sleep(1000)
                                                        Loop
                                                        If bolRet Then
                                                            strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message096"), objTmpObj.SerialNo, "", "")
                                                            WriteLogList(1, strMessage) ' 0.4.3 Insert Device Log Label 1
                                                        End If
                                                    End If
                                                End If
                                                ' 0.7.5
                                                CheckBumpAndCalibrationDate(objTmpObj)
                                                ' CheckBumpAndCalibrationDate runs first. Only a
                                                ' device still in Download is then set to Standby,
                                                ' and the power-off deadline is now plus
                                                ' WaitingTimeForAutoPowerOff seconds (300 gives five
                                                ' minutes).
                                                If objTmpObj.Status = BaseDevice.EnumStatus.Download Then objTmpObj.Status = BaseDevice.EnumStatus.Standby
                                                objTmpObj.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)  ' 0.7.4
                                                objTmpObj.IsAutoPowerOff = True  ' 0.7.4
                                                ' The solid orange LED is written only if the device
                                                ' ended up in Standby after those steps.
                                                If objTmpObj.Status = BaseDevice.EnumStatus.Standby Then
                                                    ' *********************************************
                                                    ' 0.7.2 Manage Exception Change LED to Red
                                                    ' *********************************************
                                                    intLastError = g_Stations.ItemFromAddress(1).CradleLEDWrite(intCradle, BaseStation.EnumLED.ORANGE)
                                                    If intLastError <> 0 Then
                                                        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), intCradle - 1, "", "")
                                                        Err.Raise(vbObjectError + 513, , strMessage)
                                                    End If
                                                End If
                                            End If
                                            ' The status is set back to normal unless the cradle
                                            ' is in STS_FAILURE. intDevice and intCradle are equal
                                            ' here, so both indexes point to the same cradle.
                                            If g_Stations.ItemFromAddress(1).CradleStatus(intDevice - 1) <> BaseStation.EnumStatus.STS_FAILURE Then g_Stations.ItemFromAddress(1).CradleStatus(intCradle - 1) = BaseStation.EnumStatus.STS_NORMAL
                                            g_Stations.ItemFromAddress(1).CradleErrorCount(intCradle - 1) = 0
                                            RefreshDeviceList()

                                            ' *********************************************
                                            ' 0.5.5 Enable Menu
                                            ' *********************************************
                                            EnableMenu(True)

                                        End If
                                    Else
                                        ' Same device, not downloading: a density reading is
                                        ' requested each pass, and its result is not checked.
                                        WriteLogList(2, "Cradle #" & Format(intCradle, "00") & " Keep " & strSerial)
                                        intLastError = objTmpObj.NowDensityValueRead
                                        ' Power-off needs three things: a positive waiting time,
                                        ' an armed deadline that has passed, and a device that is
                                        ' idle or done with a bump or calibration. A device in
                                        ' Download is never powered off here.
                                        If g_Setting.WaitingTimeForAutoPowerOff > 0 Then        ' 0.7.4
                                            If objTmpObj.IsAutoPowerOff AndAlso objTmpObj.AutoPowerOffTime <= Now() Then
                                                If objTmpObj.Status = BaseDevice.EnumStatus.Standby Or _
                                                objTmpObj.Status = BaseDevice.EnumStatus.BumpSuccess Or _
                                                objTmpObj.Status = BaseDevice.EnumStatus.BumpFail Or _
                                                objTmpObj.Status = BaseDevice.EnumStatus.BumpError Or _
                                                objTmpObj.Status = BaseDevice.EnumStatus.CalibrationSuccess Or _
                                                objTmpObj.Status = BaseDevice.EnumStatus.CalibrationFail Or _
                                                objTmpObj.Status = BaseDevice.EnumStatus.CalibrationError Then
                                                    WriteLogList(2, "GO PowerOff :" & objTmpObj.SerialNo)
                                                    intLastError = objTmpObj.PowerOffWrite()             ' Add 0.8.1
                                                    If intLastError <> 0 Then
                                                        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), intCradle - 1, "", "")
                                                        Err.Raise(vbObjectError + 513, , strMessage)
                                                    Else
                                                        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message569"), objTmpObj.SerialNo, "", "")
                                                        WriteLogList(1, strMessage)
                                                    End If

                                                End If           ' Mark 0.8.1
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' The cradle reports empty: a listed device is removed by its
                                ' start-of-pass index, its window closed, cradle state reset, the
                                ' removal logged, and that cradle's valve pump switched off.
                                If strCurDevice <> "" Then          ' If Device Exist
                                    WriteLogList(2, "Cradle #" & Format(intCradle, "00") & " Eject " & strCurDevice)
                                    objTmpObj = g_Stations.ItemFromAddress(1).Devices.Item(intIndex)
                                    g_Stations.ItemFromAddress(1).Devices.Remove(intIndex)
                                    objTmpObj = Nothing
                                    CheckDeviceWin(strCurDevice)              ' Delete Window
                                    ' *****************************************
                                    ' 0.7.2
                                    g_Stations.ItemFromAddress(1).CradleStatus(intCradle - 1) = BaseStation.EnumStatus.STS_NORMAL
                                    g_Stations.ItemFromAddress(1).CradleErrorCount(intCradle - 1) = 0
                                    ' *****************************************
                                    RefreshDeviceList() ' 1.0.2
                                    strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message069"), strCurDevice, intCradle - 1, "")
                                    WriteLogList(1, strMessage) ' 0.4.3 Insert Device Log Label 1
                                    intLastError = g_Stations.ItemFromAddress(1).ValvePumpWrite(intCradle, False)
                                    If intLastError <> 0 Then
                                        strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), intCradle - 1, "", "")
                                        Err.Raise(vbObjectError + 513, , strMessage)
                                    End If
                                Else
                                    WriteLogList(2, "Cradle #" & Format(intCradle, "00") & " Not Used")
                                End If
                                ' The LED state is read back. OFF_TIMEOUT is written as plain OFF,
                                ' and any other state is rewritten with the value last written.
                                intLastError = g_Stations.ItemFromAddress(1).CradleLEDRead(intCradle)
                                ' ******************** MODIFY ********************
                                ' 修改：如果已座上的GX，幾秒後沒有回應時，不啟動綠燈
                                ' ************************************************
                                If g_Stations.ItemFromAddress(1).CradleLED(intCradle).Read = BaseStation.EnumLED.OFF_TIMEOUT Then
                                    g_Stations.ItemFromAddress(1).CradleLEDWrite(intCradle, BaseStation.EnumLED.OFF)
                                Else
                                    g_Stations.ItemFromAddress(1).CradleLEDWrite(intCradle, g_Stations.ItemFromAddress(1).CradleLED(intCradle).Write)
                                End If
                                ' ******************** MODIFY ********************
                            End If

                        End If

                        ' Any pass that gets this far without an exception clears an STS_ERROR
                        ' state and its error count, including passes over unassigned cradles.
                        If g_Stations.ItemFromAddress(1).CradleStatus(intDevice - 1) = BaseStation.EnumStatus.STS_ERROR Then
                            g_Stations.ItemFromAddress(1).CradleStatus(intDevice - 1) = BaseStation.EnumStatus.STS_NORMAL
                            g_Stations.ItemFromAddress(1).CradleErrorCount(intCradle - 1) = 0 ' 0.7.5
                            RefreshDeviceList() ' 1.0.2
                        End If

                        ' Error Control
                    Catch xError As ThreadAbortException
                        ' Abort path: only the temporary ID -1 entry is removed and nothing is
                        ' logged. The runtime re-raises the abort after this handler, but the
                        ' Finally still advances the cradle.
                        If Not objTmpGX Is Nothing Then
                            g_Stations.ItemFromAddress(1).Devices.RemoveByID(-1)
                            objTmpGX = Nothing
                        End If
                    Catch xError As Exception
                        ' The temporary entry is dropped first so a failed cradle never leaves an
                        ' ID -1 object in the list.
                        If Not objTmpGX Is Nothing Then
                            g_Stations.ItemFromAddress(1).Devices.RemoveByID(-1)
                            objTmpGX = Nothing
                        End If
                        ' g_LastCommand is saved and restored around the connection re-read, so
                        ' whatever that read does to it, the value from before the re-read is what
                        ' remains.
                        strLastCommand = g_LastCommand
                        intLastError = g_Stations.ItemFromAddress(1).DeviceConnectionConfirmRead(intCradle)

                        ' 重新讀取一下裝置有無拿開，否則出錯
                        signconnect = g_Stations.ItemFromAddress(1).DeviceConnectionConfirm()
                        strDeviceName = signconnect.Read
                        g_LastCommand = strLastCommand
                        ' If a device is still seated, the failure counts toward the limit. With
                        ' TimeOutB = 3, counts 1 to 3 are silent, and the fourth and each later
                        ' consecutive failure logs the timeout and sets STS_ERROR.
                        If strDeviceName <> "NOTUSED" Then   ' 0.4.0 Add
                            ' If Not GX Then Timeout or Other Error then Report Timeout Error
                            g_Stations.ItemFromAddress(1).CradleErrorCount(intCradle - 1) += 1 '0.7.5
                            If g_Stations.ItemFromAddress(1).CradleErrorCount(intCradle - 1) > g_Setting.TimeOutB Then
                                strMessage = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), intCradle - 1, "", "")
                                WriteLogList(1, strMessage) ' 0.4.3 Insert Device Log Label 1
                                g_Stations.ItemFromAddress(1).CradleStatus(intCradle - 1) = BaseStation.EnumStatus.STS_ERROR
                                RefreshDeviceList() ' 1.0.2
                            End If
                        Else
                            ' The cradle is now empty: rewinding intCradle cancels the Finally
                            ' increment, so the same cradle is scanned again. That rescan takes
                            ' the eject path, with the entries set to Standby meanwhile.
                            intCradle -= 1
                            If objTmpObj IsNot Nothing Then
                                objTmpObj.Status = BaseDevice.EnumStatus.Standby
                            End If               ' 1.0.7 Add
                            If objTmpGX IsNot Nothing Then
                                objTmpGX.Status = BaseDevice.EnumStatus.Standby
                            End If               ' 1.0.7 Add
                        End If
                    Finally ' 0.4.0 Modify Begin
                        ' The only place the cradle counter advances, reached on success, on
                        ' raised errors and on aborts alike.
                        intCradle += 1
                    End Try ' 0.4.0 Modify Begin
                Loop
                ' After all cradles, the menu and commands are re-enabled only when
                ' ReviewProgramStatus returns true.
                bolRet = ReviewProgramStatus()
                If bolRet Then
                    ' *********************************************
                    ' 0.5.5 Enable Menu
                    ' *********************************************
                    EnableMenu(True)
                    CommandEnable(0)
                End If
            Catch xError As ThreadAbortException
            Catch xError As Exception ' Error Control
                ' Reached for failures outside the per-cradle Try, such as ReviewProgramStatus.
                ' The message and stack trace go to the application log and a general message to
                ' the on-screen list.
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, xError.Message & vbNewLine & xError.StackTrace) ' 0.4.0
                strMessage = g_ClsAppMessage.GetMessage("Message000")
                WriteLogList(1, strMessage)      ' 0.4.3 Insert Device Log Label 1
            End Try
        End SyncLock
    End Sub
End Class
