' Runs operator-chosen bulk actions on the devices of station address 1: clearing data logs,
' discharging, powering off, and opening one device for editing. Each menu handler marks the
' wanted devices through IsSelected and asks for confirmation. It then calls PollingEnable(False)
' until it succeeds and starts a background thread on m_CommandThread. Each worker locks the
' menus, sets the form Status and writes to each selected device in list order. Next it re-sweeps
' the list once a second until a pending count reaches zero, clearing IsSelected as each device
' finishes or fails. Finally blocks re-enable the menus and set m_Polling back to True, whichever
' way the worker ends.
Option Strict Off
Option Explicit On

Imports CalibrationStation.General

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on m_CommandThread and clears the data log of every selected device, then waits for
    ''' each one to report completion before it returns devices to Standby.
    ''' </summary>
    Private Sub ExecClearLogs()
        Dim buf As String
        Dim Dev As BaseDevice
        Dim ErrNo As Integer
        Try
            ' Passing -1 to CommandEnable here differs from the 1 that ExecDischarge passes; the
            ' Finally block always restores it with 0.
            Call EnableMenu(False)
            Call CommandEnable(-1)

            Status = EnumStatus.CLEARLOG

            ' AbortFlag counts the devices still waiting for their clear to complete; each failure
            ' or completion below subtracts one, and the wait loop runs while it is above zero.
            Dim AbortFlag As Short = 0
            Dim i As Short = 0
            While i < g_Stations.ItemFromAddress(1).Devices.Count
                Dev = g_Stations.ItemFromAddress(1).Devices.Item(i)
                i += 1
                'ソートも無しでインデクスアクセス

                If Dev.IsSelected Then
                    Dev.Status = BaseDevice.EnumStatus.ClearLogs
                    AbortFlag += 1
                    ' A blinking orange cradle LED marks a device whose clear is in progress; the
                    ' solid ORANGE set later marks it as finished. The message argument is
                    ' CradleChannel - 1, so channel 3 is logged as 2.
                    ErrNo = g_Stations.ItemFromAddress(1).CradleLEDWrite(Dev.CradleChannel, BaseStation.EnumLED.BLINK_ORANGE)
                    If ErrNo <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS Then
                        buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Dev.CradleChannel - 1), "", "")
                        WriteLogList(AppLog.EnumLogMode.RELEASE, buf)
                        Dev.Status = BaseDevice.EnumStatus.Standby
                        Dev.IsSelected = False
                        AbortFlag -= 1
                    End If

                    buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message097"), Dev.SerialNo, "", "")
                    WriteLogList(AppLog.EnumLogMode.RELEASE, buf)

                    ' The clear command is sent even if the LED write failed just above.
                    ErrNo = Dev.DataLogClearWrite()
                    If ErrNo <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS Then
                        buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message578"), Dev.SerialNo, "", "")
                        WriteLogList(AppLog.EnumLogMode.RELEASE, buf)
                        Dev.Status = BaseDevice.EnumStatus.Standby
                        Dev.IsSelected = False
                        AbortFlag -= 1
                    End If

                End If
            End While

            Call RefreshDeviceListStatus()

            ' Every pass sweeps the whole device list again, because devices finish in any order.
            ' A device stays in the sweep only while IsSelected is still True.
            While AbortFlag > 0
                i = 0
                While i < g_Stations.ItemFromAddress(1).Devices.Count

                    Dev = g_Stations.ItemFromAddress(1).Devices.Item(i)
                    i += 1
                    'ソートも無しでインデクスアクセス

                    Try
                        If Dev.IsSelected Then
                            ' CheckComplete("XC") returns True once the device reports the clear
                            ' as done. Its Check.Ret is read next to tell a hard error from a
                            ' plain wait.
                            Dim Result As Boolean = Dev.CheckComplete("XC")

                            ' ERROR_TIMEOUT only means no answer yet, so the device stays pending
                            ' for the next pass; any other non-success code drops it from the wait
                            ' and logs Message578.
                            If (Dev.Check.Ret <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS) And (Dev.Check.Ret <> BaseCommunication.EnumErrorCode.ERROR_TIMEOUT) Then
                                buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message578"), Dev.SerialNo, "", "")
                                WriteLogList(AppLog.EnumLogMode.RELEASE, buf)
                                Dev.Status = BaseDevice.EnumStatus.Standby
                                Dev.IsSelected = False
                                AbortFlag -= 1
                            End If

                            If Result = True Then
                                buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message096"), Dev.SerialNo, "", "")
                                WriteLogList(AppLog.EnumLogMode.RELEASE, buf)
                                ' The automatic power-off deadline is restarted from now; with
                                ' WaitingTimeForAutoPowerOff = 300 it falls five minutes after the
                                ' clear finished.
                                Dev.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                                Dev.Status = BaseDevice.EnumStatus.Standby
                                Call RefreshDeviceListStatus()

                                ErrNo = g_Stations.ItemFromAddress(1).CradleLEDWrite(Dev.CradleChannel, BaseStation.EnumLED.ORANGE)
                                If ErrNo <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS Then
                                    buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Dev.CradleChannel - 1), "", "")
                                    WriteLogList(AppLog.EnumLogMode.RELEASE, buf)
                                End If

                                Dev.IsSelected = False
                                AbortFlag -= 1

                            End If
                        End If
                        ' The one-second pause comes after every device visited, selected or not,
                        ' so a sweep over eight devices takes about eight seconds.
                        Threading.Thread.Sleep(1000)
                    Catch ex As Threading.ThreadAbortException
                        '無視する
                    Catch ex As Exception

                    End Try
                End While
            End While

            ' Exit Sub still runs the Finally block, so the menus and polling are restored on the
            ' normal path too.
            Exit Sub

        Catch ex As Threading.ThreadAbortException
            buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), g_ClsAppMessage.GetMessage("String171"), "", "")
            WriteLogList(AppLog.EnumLogMode.RELEASE, buf)

            Dim i As Short = 0
            While i < g_Stations.ItemFromAddress(1).Devices.Count
                Dev = g_Stations.ItemFromAddress(1).Devices.Item(i)
                'ソートも無しでインデクスアクセス

                If Dev.IsSelected Then
                    Dev.Status = BaseDevice.EnumStatus.Standby
                    ErrNo = g_Stations.ItemFromAddress(1).CradleLEDWrite(Dev.CradleChannel, BaseStation.EnumLED.ORANGE)
                    If ErrNo <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS Then
                        buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Dev.CradleChannel - 1), "", "")
                        WriteLogList(AppLog.EnumLogMode.RELEASE, buf)
                    End If
                End If
                i += 1
                Dev.IsSelected = False
            End While
            Call RefreshDeviceListStatus()
            Exit Sub

        Catch ex As Exception
            ' The full exception goes to the application log, while the on-screen log list only
            ' gets the generic Message000.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            buf = g_ClsAppMessage.GetMessage("Message000")
            WriteLogList(AppLog.EnumLogMode.RELEASE, buf)

        Finally
            Call ReviewProgramStatus()
            Call EnableMenu(True)
            Call CommandEnable(0)
            m_Polling = True
        End Try
    End Sub

    ''' <summary>
    ''' Marks the highlighted list rows as discharge targets and starts ExecDischarge on a
    ''' background thread. Devices already in BumpStandby, CalibrationStandby, Discharge or Download
    ''' are refused and their rows are unselected.
    ''' </summary>
    Private Sub mniDischarge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniDischarge.Click
        Dim buf As String
        Try
            Dim Dev As BaseDevice
            Dim SelectFlag As Boolean = False

            For Each Item As ListViewItem In lvwDevice.Items
                ' The serial number in each row is looked up in the station's device list; a row
                ' whose device is no longer there yields Nothing.
                Dev = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(Item.SubItems(chdSerialNo.Index).Text)
                If Item.Selected Then
                    ' A selected row without a device is unselected and skipped; GoTo Continue_For
                    ' jumps to the end of the For Each body.
                    If Dev Is Nothing Then Item.Selected = False : GoTo Continue_For
                    If (Dev.Status <> BaseDevice.EnumStatus.BumpStandby) And _
                              (Dev.Status <> BaseDevice.EnumStatus.CalibrationStandby) And _
                              (Dev.Status <> BaseDevice.EnumStatus.Discharge) And _
                              (Dev.Status <> BaseDevice.EnumStatus.Download) Then
                        SelectFlag = True
                        Dev.IsSelected = True
                    Else
                        'ダメダメ
                        Item.Selected = False
                        Dev.IsSelected = False
                    End If
                Else
                    ' Rows that are not highlighted also clear IsSelected, so flags left from an
                    ' earlier command cannot carry over into this one.
                    If Dev IsNot Nothing Then Dev.IsSelected = False
                End If
Continue_For:
            Next

            ' With no acceptable selection the handler returns quietly, with no confirmation
            ' dialog and no thread.
            If SelectFlag = False Then Exit Sub

            buf = g_ClsAppMessage.GetMessage("Message614")
            If MessageBox.Show(buf, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            Dim frmWait As New frmWaiting
            Me.AddOwnedForm(frmWait)
            frmWait.Show()

            ' PollingEnable(False) is retried every 10 ms until it returns ERROR_SUCCESS. DoEvents
            ' keeps the waiting form painted during the retries. The worker's Finally sets
            ' m_Polling back to True.
            While PollingEnable(False) <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS
                System.Threading.Thread.Sleep(10)
                Application.DoEvents()
            End While

            frmWait.Dispose()

            ' The thread is a background thread, so it does not keep the process alive when the
            ' main form closes.
            m_CommandThread = New Threading.Thread(AddressOf ExecDischarge)
            m_CommandThread.Name = "ExecDischarge"
            m_CommandThread.IsBackground = True
            m_CommandThread.Start()

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            buf = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(buf, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a discharge on each selected device of the one model matched below, then hands the
    ''' wait to doDischarge. Cnt is the number of devices still discharging.
    ''' </summary>
    Private Sub ExecDischarge()
        Dim Cnt As Short = 0
        Dim buf As String
        Dim Dev As BaseDevice
        Dim ErrNo As Integer
        Try
            Dim i As Int16

            buf = g_ClsAppMessage.GetMessage("Message618")
            WriteLogList(AppLog.EnumLogMode.RELEASE, buf)

            EnableMenu(False)
            CommandEnable(1)

            Status = EnumStatus.DISCHARGE
            i = 0
            While i < g_Stations.ItemFromAddress(1).Devices.Count
                Dev = g_Stations.ItemFromAddress(1).Devices.Item(i)
                i += 1
                'ソートも無しでインデクスアクセス

                If Dev.IsSelected Then
                    Select Case Dev.Model
                        ' Only this model string is handled; selected devices of any other model
                        ' get no command and are not counted in Cnt.
                        Case "GX-2009"
                            Dev.Status = BaseDevice.EnumStatus.Discharge
                            Cnt += 1
                            ' DischargeWrite(1) starts the discharge, and doDischarge sends
                            ' DischargeWrite(0) when cancelling. A failed start unselects the
                            ' device and takes it back out of Cnt.
                            ErrNo = Dev.DischargeWrite(1)
                            If ErrNo <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS Then
                                buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message615"), CStr(Dev.CradleChannel - 1), "", "")
                                WriteLogList(AppLog.EnumLogMode.RELEASE, buf)
                                Dev.IsSelected = False
                                Cnt -= 1
                            End If
                            ErrNo = g_Stations.ItemFromAddress(1).CradleLEDWrite(Dev.CradleChannel, BaseStation.EnumLED.BLINK_ORANGE)
                            If ErrNo <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS Then
                                buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Dev.CradleChannel - 1), "", "")
                                WriteLogList(AppLog.EnumLogMode.RELEASE, buf)
                            End If
                    End Select
                End If
            End While

            Call RefreshDeviceListStatus()

            ' Cnt is passed ByRef, so doDischarge decrements this same counter as devices finish.
            Call doDischarge(False, Cnt)

        Catch ex As Threading.ThreadAbortException '中止時
            buf = g_ClsAppMessage.GetMessage("Message591") 'DISCHARGE中止
            WriteLogList(AppLog.EnumLogMode.RELEASE, buf)

            ' On abort the same wait is run in cancel mode: discharge is stopped on every selected
            ' device, and the method waits for each one to confirm before the cleanup below.
            Call doDischarge(True, Cnt)

            buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), g_ClsAppMessage.GetMessage("String192"), "", "")
            WriteLogList(AppLog.EnumLogMode.RELEASE, buf)

            ' Cleanup matches ExecClearLogs: any device still selected goes back to Standby with a
            ' solid orange LED, and every device ends with IsSelected cleared.
            Dim i As Short = 0
            While i < g_Stations.ItemFromAddress(1).Devices.Count
                Dev = g_Stations.ItemFromAddress(1).Devices.Item(i)
                'ソートも無しでインデクスアクセス

                If Dev.IsSelected Then
                    Dev.Status = BaseDevice.EnumStatus.Standby
                    ErrNo = g_Stations.ItemFromAddress(1).CradleLEDWrite(Dev.CradleChannel, BaseStation.EnumLED.ORANGE)
                    If ErrNo <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS Then
                        buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Dev.CradleChannel - 1), "", "")
                        WriteLogList(AppLog.EnumLogMode.RELEASE, buf)
                    End If
                End If
                i += 1
                Dev.IsSelected = False
            End While
            Call RefreshDeviceListStatus()
            Exit Sub

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            buf = g_ClsAppMessage.GetMessage("Message000")
            WriteLogList(AppLog.EnumLogMode.RELEASE, buf)

        Finally
            Call ReviewProgramStatus()
            Call EnableMenu(True)
            Call CommandEnable(0)
            m_Polling = True
        End Try
    End Sub

    ''' <summary>
    ''' Waits until Cnt devices have finished. With CancelFlag False a device counts as finished
    ''' once its cradle reads NOTUSED. With CancelFlag True it counts once the station confirms "JB"
    ''' for it. Cnt comes in ByRef from ExecDischarge.
    ''' </summary>
    Private Sub doDischarge(ByVal CancelFlag As Boolean, ByRef Cnt As Short)
        Dim Ch As Short
        Dim Result As Boolean
        Dim buf As String
        Dim Dev As BaseDevice
        Dim ErrNo As Integer
        Dim i As Short

        ' i is not assigned before this loop, so it starts at the Short default of 0.
        If CancelFlag = True Then
            While i < g_Stations.ItemFromAddress(1).Devices.Count
                Dev = g_Stations.ItemFromAddress(1).Devices.Item(i)
                i += 1
                'ソートも無しでインデクスアクセス

                If Dev.IsSelected Then
                    Select Case Dev.Model
                        Case "GX-2009"
                            ' DischargeWrite(0) stops the discharge; if the write fails the device
                            ' is dropped from the wait and Cnt falls by one.
                            ErrNo = Dev.DischargeWrite(0)
                            If ErrNo <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS Then
                                buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message616"), CStr(Dev.CradleChannel - 1), "", "")
                                WriteLogList(AppLog.EnumLogMode.RELEASE, buf)
                                Dev.IsSelected = False
                                Cnt -= 1
                            End If
                    End Select
                End If
            End While
        End If

        While Cnt > 0
            i = 0
            While i < g_Stations.ItemFromAddress(1).Devices.Count
                Dev = g_Stations.ItemFromAddress(1).Devices.Item(i)
                i += 1
                'ソートも無しでインデクスアクセス

                Try
                    If Dev.IsSelected Then
                        Select Case Dev.Model
                            Case "GX-2009"
                                If CancelFlag = True Then
                                    ' In cancel mode only devices whose status is still Discharge
                                    ' are polled; a selected device in any other status is passed
                                    ' over on every sweep.
                                    If Dev.Status = BaseDevice.EnumStatus.Discharge Then   '2010/02/02
                                        ' This completion check goes through the station with the
                                        ' cradle channel, unlike the device-level CheckComplete
                                        ' used for log clearing. Timeout means try again next
                                        ' sweep, success returns the device to Standby, and any
                                        ' other code drops it with Message617.
                                        Result = g_Stations.ItemFromAddress(1).CheckComplete(Dev.CradleChannel, "JB")
                                        If g_Stations.ItemFromAddress(1).Check.Ret <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS And _
                                           g_Stations.ItemFromAddress(1).Check.Ret <> BaseCommunication.EnumErrorCode.ERROR_TIMEOUT Then
                                            buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message617"), CStr(Dev.CradleChannel - 1), "", "")
                                            WriteLogList(AppLog.EnumLogMode.RELEASE, buf)
                                            Dev.IsSelected = False
                                            Cnt -= 1
                                        ElseIf g_Stations.ItemFromAddress(1).Check.Ret = BaseCommunication.EnumErrorCode.ERROR_SUCCESS Then
                                            Dev.Status = BaseDevice.EnumStatus.Standby
                                            Dev.IsSelected = False
                                            Cnt -= 1
                                        End If
                                    End If
                                Else
                                    Ch = Dev.CradleChannel
                                    Dim SelfNo As String = Dev.SerialNo
                                    ' Reads the cradle's connection state; a failed read raises an
                                    ' error. The Try here only catches ThreadAbortException, so
                                    ' the error leaves doDischarge and reaches ExecDischarge's
                                    ' general handler.
                                    ErrNo = g_Stations.ItemFromAddress(1).DeviceConnectionConfirmRead(Ch)
                                    If ErrNo <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS Then
                                        buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Ch - 1), "", "")
                                        Err.Raise(vbObjectError + 513, , buf)
                                    End If
                                    Dim ConfirmReadStr As String = g_Stations.ItemFromAddress(1).DeviceConnectionConfirm.Read
                                    ' NOTUSED from the cradle is what ends a normal discharge for
                                    ' this device. It is logged at DEBUG as an eject, and the
                                    ' device is taken out of the station's list.
                                    If ConfirmReadStr = "NOTUSED" Then
                                        WriteLogList(AppLog.EnumLogMode.DEBUG, "Cradle #" & Format(Ch, "00") & " Eject " & SelfNo)
                                        ' i was already incremented, so i - 1 is the index of the
                                        ' device read at the top of this pass.
                                        Dim Dev9999 As BaseDevice = g_Stations.ItemFromAddress(1).Devices.Item(i - 1)
                                        g_Stations.ItemFromAddress(1).Devices.Remove(i - 1)
                                        Dev9999 = Nothing
                                        ' The cradle status and error-count arrays are zero-based
                                        ' while CradleChannel is one-based, hence the - 1; channel
                                        ' 1 resets element 0.
                                        g_Stations.ItemFromAddress(1).CradleStatus(Dev.CradleChannel - 1) = BaseStation.EnumStatus.STS_NORMAL
                                        g_Stations.ItemFromAddress(1).CradleErrorCount(Dev.CradleChannel - 1) = 0
                                        RefreshDeviceList()
                                        buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message069"), SelfNo, CStr(Ch - 1), "")
                                        WriteLogList(AppLog.EnumLogMode.RELEASE, buf)
                                        ' ValvePumpWrite(Ch, 0) is sent to the cradle after the
                                        ' device entry is removed; if it fails an error is raised
                                        ' as above.
                                        ErrNo = g_Stations.ItemFromAddress(1).ValvePumpWrite(Ch, 0)
                                        If ErrNo <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS Then
                                            buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Ch - 1), "", "")
                                            Err.Raise(vbObjectError + 513, , buf)
                                        End If
                                        ' Dev still refers to the removed device object, so the
                                        ' Status and IsSelected changes below apply to that
                                        ' object, not to a list entry.
                                        Dev.Status = BaseDevice.EnumStatus.Standby
                                        Call RefreshDeviceListStatus()
                                        ErrNo = g_Stations.ItemFromAddress(1).CradleLEDWrite(Ch, BaseStation.EnumLED.ORANGE)
                                        If ErrNo <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS Then
                                            buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(Ch - 1), "", "")
                                            WriteLogList(AppLog.EnumLogMode.RELEASE, buf)
                                        End If
                                        Dev.IsSelected = False
                                        Cnt -= 1
                                    End If
                                End If
                        End Select
                    End If
                    ' Each visited device adds one second to the sweep. ThreadAbortException is
                    ' caught per device, but the runtime raises it again at the end of the
                    ' handler.
                    Threading.Thread.Sleep(1000)
                Catch ex As System.Threading.ThreadAbortException
                End Try
            End While
        End While
    End Sub

    ''' <summary>
    ''' Opens the device form for the first highlighted row, after polling has been stopped. If no
    ''' row is highlighted, SelectedItems(0) throws and the general handler shows Message000.
    ''' </summary>
    Private Sub mniEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniEdit.Click
        Dim buf As String
        Try
            Dim strSerialNo As String
            Dim Dev As BaseDevice

            ' The serial number is read from sub-item 1 here, while the other handlers use
            ' chdSerialNo.Index.
            strSerialNo = lvwDevice.SelectedItems(0).SubItems(1).Text
            Dev = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(strSerialNo)
            ' A row whose device has left the station list shows Message070 and returns before
            ' polling is touched.
            If Dev Is Nothing Then
                buf = g_ClsAppMessage.GetMessage("Message070")
                MessageBox.Show(buf, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Dim frmWait As New frmWaiting
            Me.AddOwnedForm(frmWait)
            frmWait.Show()

            While PollingEnable(False) <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS
                System.Threading.Thread.Sleep(10)
                Application.DoEvents()
            End While

            frmWait.Dispose()

            ' ShowDeviceForm(False) runs on the UI thread with no worker thread.
            Call ShowDeviceForm(False)

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            buf = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(buf, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Marks each highlighted row whose device still exists and, after confirmation, starts
    ''' ExecPowerOff. Unlike discharge, devices in any status are accepted.
    ''' </summary>
    Private Sub mniPowerOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniPowerOff.Click
        Dim buf As String
        Try
            Dim Dev As BaseDevice
            Dim SelectFlag As Boolean = False

            For Each Item As ListViewItem In lvwDevice.Items
                Dev = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(Item.SubItems(chdSerialNo.Index).Text)
                If Item.Selected Then
                    ' The colon joins two statements on the If line, so both set SelectFlag and
                    ' mark the device only when Dev is not Nothing.
                    If Dev IsNot Nothing Then SelectFlag = True : Dev.IsSelected = True
                Else
                    If Dev IsNot Nothing Then Dev.IsSelected = False
                End If
            Next

            If SelectFlag = False Then Exit Sub

            buf = g_ClsAppMessage.GetMessage("Message588")
            If MessageBox.Show(buf, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            Dim frmWait As New frmWaiting
            Me.AddOwnedForm(frmWait)
            frmWait.Show()

            While PollingEnable(False) <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS
                System.Threading.Thread.Sleep(10)
                Application.DoEvents()
            End While

            frmWait.Dispose()

            m_CommandThread = New Threading.Thread(AddressOf ExecPowerOff)
            m_CommandThread.Name = "ExecPowerOff"
            m_CommandThread.IsBackground = True
            m_CommandThread.Start()

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            buf = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(buf, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a power-off command to each selected device in a single pass. It does not wait for
    ''' completion or change device status, LEDs or IsSelected.
    ''' </summary>
    Private Sub ExecPowerOff()
        Dim buf As String
        Try
            Dim Dev As BaseDevice
            Dim ErrNo As Integer

            Call Me.EnableMenu(False)
            Call Me.CommandEnable(-1)

            Status = EnumStatus.POWER_OFF

            Dim i As Short = 0
            While i < g_Stations.ItemFromAddress(1).Devices.Count
                Dev = g_Stations.ItemFromAddress(1).Devices.Item(i)
                'ソートも無しでインデクスアクセス

                If Dev.IsSelected Then
                    ' A failure logs the generic Message061 without the serial number; success
                    ' logs Message589 with it. Either way the loop goes on to the next device.
                    ErrNo = Dev.PowerOffWrite()
                    If ErrNo <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS Then
                        buf = g_ClsAppMessage.GetMessage("Message061")
                        WriteLogList(AppLog.EnumLogMode.RELEASE, buf)
                    Else
                        buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message589"), Dev.SerialNo, "", "")
                        WriteLogList(AppLog.EnumLogMode.RELEASE, buf)
                    End If
                End If
                i += 1
            End While

        Catch ex As Threading.ThreadAbortException
            buf = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), g_ClsAppMessage.GetMessage("Message107"), "", "")
            WriteLogList(AppLog.EnumLogMode.RELEASE, buf)
            ' Exit Sub inside the abort handler still runs the Finally block, so the menus and
            ' polling are restored.
            Exit Sub

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            buf = g_ClsAppMessage.GetMessage("Message000")
            WriteLogList(AppLog.EnumLogMode.RELEASE, buf)

        Finally
            Call ReviewProgramStatus()
            Call EnableMenu(True)
            Call CommandEnable(0)
            m_Polling = True
        End Try
    End Sub

End Class
