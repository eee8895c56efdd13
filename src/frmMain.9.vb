' Handles the main form's cradle reset command, the device list's right-click menu and column
' sorting, and the start of manual, repeated and automatic calibration runs. Menu and button
' handlers run on the UI thread: they confirm with the user, stop polling, copy the selected list
' rows into the shared m_selectedDeviceIDAry, and start a background worker on m_CommandThread.
' The workers act on station 1 through g_Stations.ItemFromAddress(1). In their Finally blocks they
' restore the menus and command buttons and set m_Polling back to True. Calibration runs go
' through StartCalibrationProcess, which holds m_LockBGProcess so two runs cannot overlap, and it
' sends UI changes back through Invoke to BackProcess_ui.
Imports System.Threading
Imports CalibrationStation.General


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows 窗體設計工具產生的程式碼 "

#End Region

#Region "Private m_EnableAutoProcess, m_LockBGProcess"
#End Region

#Region "Reset"

    ''' <summary>
    ''' Asks for confirmation, then stops polling while a waiting form is shown. It then turns the
    ''' selected rows into one-based cradle IDs and hands them to ExecReset on a background thread.
    ''' </summary>
    Private Sub mniReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniReset.Click
        Try

            Dim strTmp As String = g_ClsAppMessage.GetMessage("Message585")
            If MessageBox.Show(strTmp, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
                Exit Sub
            End If

            Dim CWating As New frmWaiting
            Me.AddOwnedForm(CWating)
            CWating.Show()
            ' PollingEnable(False) is retried every 10 ms until it returns 0. DoEvents keeps the
            ' waiting form painted and the UI responsive during the wait.
            While PollingEnable(False) <> 0
                Thread.Sleep(10)
                Application.DoEvents()
            End While
            CWating.Dispose()

            m_selectedDeviceIDAry.Clear()
            For Each linL As ListViewItem In lvwDevice.SelectedItems
                ' Rows whose cradle channel column reads "N" have no cradle and are skipped. The
                ' channel text is zero-based and is stored plus one, so channel "2" becomes device
                ' ID 3. ExecReset passes that ID to DMResetWrite and subtracts one again for
                ' messages and for the CradleStatus index.
                If linL.SubItems(chdCradleChannel.Index).Text <> "N" Then
                    m_selectedDeviceIDAry.Add(CInt(linL.SubItems(chdCradleChannel.Index).Text) + 1)
                End If
            Next
            m_CommandThread = New Thread(AddressOf ExecReset)
            m_CommandThread.Name = "ExecReset"
            ' A background thread does not keep the process alive when the form closes.
            m_CommandThread.IsBackground = True
            m_CommandThread.Start()
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim strTmp As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strTmp, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Works in two phases. First it sends a reset to each selected cradle and counts the accepted
    ''' ones in shtRetTmp. Then it repeatedly polls every cradle still in STS_RESET until that
    ''' counter falls back to zero.
    ''' </summary>
    Private Sub ExecReset()

        Try
            ' Menus and command buttons stay disabled for the whole reset; the Finally block
            ' re-enables them even after an exception or an abort.
            EnableMenu(False)
            CommandEnable(-1)

            Status = EnumStatus.RESET

            Dim i, j, ret, intTmp As Integer
            Dim strTmp As String
            Dim shtRetTmp As Short
            Dim blnTmp As Boolean
            Dim DeviceID As Integer

            shtRetTmp = 0

            For i = 0 To m_selectedDeviceIDAry.Count - 1
                DeviceID = CInt(m_selectedDeviceIDAry.Item(i))
                strTmp = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message582"), (DeviceID - 1).ToString, "", "")
                WriteLogList(1, strTmp)
                ' DMResetWrite's Integer result is tested as a Boolean. A nonzero result logs the
                ' Message583 text and the cradle is not tracked. A zero result marks the cradle
                ' STS_RESET and adds one to the pending count.
                ret = g_Stations.ItemFromAddress(1).DMResetWrite(DeviceID)
                If ret Then
                    strTmp = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message583"), (DeviceID - 1).ToString, "", "")
                    WriteLogList(1, strTmp)
                Else
                    g_Stations.ItemFromAddress(1).CradleStatus(DeviceID - 1) = BaseStation.EnumStatus.STS_RESET
                    shtRetTmp += 1
                End If
            Next

            While True
                ' Every cradle of the station is scanned, not only the selected ones, and only
                ' those currently in STS_RESET are checked.
                For DeviceID = 1 To g_Stations.ItemFromAddress(1).CradleCount
                    If g_Stations.ItemFromAddress(1).CradleStatus(DeviceID - 1) = BaseStation.EnumStatus.STS_RESET Then
                        ' CheckComplete with "RS" reports whether the reset has finished, and the
                        ' station's Check.Ret holds the result code of that check.
                        blnTmp = g_Stations.ItemFromAddress(1).CheckComplete(DeviceID, "RS")
                        ' Any code other than 0 or -5 is treated as an error and the cradle moves
                        ' to STS_ERROR. The count is lowered here only when the check did not also
                        ' report completion, so a cradle is never subtracted twice in one pass.
                        ' With -5 and no completion, the cradle stays in STS_RESET and is polled
                        ' again on the next pass.
                        If g_Stations.ItemFromAddress(1).Check.Ret <> 0 And g_Stations.ItemFromAddress(1).Check.Ret <> -5 Then
                            strTmp = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message583"), (DeviceID - 1).ToString, "", "")
                            WriteLogList(1, strTmp)
                            g_Stations.ItemFromAddress(1).CradleStatus(DeviceID - 1) = BaseStation.EnumStatus.STS_ERROR
                            If Not blnTmp Then
                                shtRetTmp -= 1
                            End If
                        End If
                        ' On completion the cradle's LED is switched off and the pending count
                        ' drops. The cradle returns to STS_NORMAL, and the device at that channel,
                        ' if any, goes back to Standby.
                        If blnTmp Then
                            ret = g_Stations.ItemFromAddress(1).CradleLEDWrite(DeviceID, BaseStation.EnumLED.OFF)
                            ' A nonzero LED write result only logs the Message573 text; the
                            ' completion handling continues regardless.
                            If ret Then
                                strTmp = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), (DeviceID - 1).ToString, "", "")
                                WriteLogList(1, strTmp)
                            End If
                            shtRetTmp -= 1
                            g_Stations.ItemFromAddress(1).CradleStatus(DeviceID - 1) = BaseStation.EnumStatus.STS_NORMAL
                            intTmp = g_Stations.ItemFromAddress(1).Devices.GetIndexByCradleChannel(DeviceID)
                            ' A negative index means no device record sits on that channel, so
                            ' there is no device status to update.
                            If intTmp >= 0 Then
                                g_Stations.ItemFromAddress(1).Devices.Item(intTmp).Status = BaseDevice.EnumStatus.Standby
                            End If

                            strTmp = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message584"), (DeviceID - 1).ToString, "", "")
                            WriteLogList(1, strTmp)
                        End If
                        ' There is a one-second pause after each cradle still in reset, so a pass
                        ' over three such cradles takes about three seconds.
                        Thread.Sleep(1000)
                    End If
                Next
                ' shtRetTmp is decremented when a cradle completes or fails, so the loop ends only
                ' once every cradle that accepted the reset has reported completion or an error.
                If shtRetTmp = 0 Then
                    ' Returning from inside Try still runs the Finally block, which restores the
                    ' UI and polling.
                    Return
                End If
            End While


        Catch thEx As ThreadAbortException
            Return
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim strTmp As String = g_ClsAppMessage.GetMessage("Message000")
            WriteLogList(1, strTmp)
            Return

        Finally
            ' Re-evaluates the program status, re-enables menus and commands, and sets m_Polling
            ' to True so the polling stopped in mniReset_Click resumes.
            ReviewProgramStatus()
            EnableMenu(True)
            CommandEnable(0)
            m_Polling = True
        End Try


    End Sub

#End Region

#Region "Right-Click Menu Popup"
    ''' <summary>
    ''' Builds the enabled state of the context menu from the current selection. All device commands
    ''' start disabled, one pass enables them, later passes and checks only disable, and a final
    ''' override can re-enable Reset.
    ''' </summary>
    Private Sub mnuMain_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMain.Popup
        Dim DeviceID As Integer
        Dim OneDevice As BaseDevice
        Dim blnFindErrorDevice As Boolean = False
        Dim blnResetEnable As Boolean = False
        blnFindErrorDevice = False
        Dim strMsg, SerialNo As String
        Dim i As Integer

        Try

            mniOpen.Enabled = False
            mniReset.Enabled = False
            mniPowerOff.Enabled = False
            mniDownload.Enabled = False
            mniClearLogs.Enabled = False
            mniDischarge.Enabled = False

            ' Rows are walked from last to first, so later assignments come from earlier rows.
            ' Discharge therefore follows the model of selected row 0. For example, a GX-2009 at
            ' index 0 with another model at index 1 ends with Discharge enabled.
            For i = lvwDevice.SelectedItems.Count - 1 To 0 Step -1
                If lvwDevice.SelectedItems(i).SubItems(chdCradleChannel.Index).Text <> "N" Then
                    DeviceID = CInt(lvwDevice.SelectedItems(i).SubItems(chdCradleChannel.Index).Text)
                Else
                    DeviceID = -1
                End If
                ' Any non-cradle row enables Open. With a cradle channel it also enables Download,
                ' Clear Logs and Power Off.
                If lvwDevice.SelectedItems(i).SubItems(chdModel.Index).Text <> "CRADLE" Then
                    mniOpen.Enabled = True
                    If DeviceID <> -1 Then
                        mniDownload.Enabled = True
                        mniClearLogs.Enabled = True
                        mniPowerOff.Enabled = True

                        If lvwDevice.SelectedItems(i).SubItems(chdModel.Index).Text = "GX-2009" Then
                            mniDischarge.Enabled = True
                        Else
                            mniDischarge.Enabled = False
                        End If

                    End If
                End If
                ' Any row with a cradle channel enables Reset, including rows whose model is
                ' "CRADLE".
                If DeviceID <> -1 Then
                    mniReset.Enabled = True
                End If
            Next

            ' If any selected row's device, found by serial number, is busy downloading, clearing
            ' logs, discharging, bump testing or calibrating, every device command is disabled.
            ' Rows with no matching device record are ignored.
            For i = lvwDevice.SelectedItems.Count - 1 To 0 Step -1
                If lvwDevice.SelectedItems(i).SubItems(chdCradleChannel.Index).Text <> "N" Then
                    DeviceID = CInt(lvwDevice.SelectedItems(i).SubItems(chdCradleChannel.Index).Text)
                Else
                    DeviceID = -1
                End If
                SerialNo = lvwDevice.SelectedItems(i).SubItems(chdSerialNo.Index).Text
                OneDevice = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(SerialNo)
                If Not OneDevice Is Nothing Then
                    If OneDevice.Status = BaseDevice.EnumStatus.Download Or _
                       OneDevice.Status = BaseDevice.EnumStatus.ClearLogs Or _
                       OneDevice.Status = BaseDevice.EnumStatus.Discharge Or _
                       OneDevice.Status = BaseDevice.EnumStatus.Bump Or _
                       OneDevice.Status = BaseDevice.EnumStatus.Calibration Then
                        mniOpen.Enabled = False
                        mniEdit.Enabled = False

                        mniReset.Enabled = False
                        mniPowerOff.Enabled = False
                        mniDownload.Enabled = False
                        mniClearLogs.Enabled = False
                        mniDischarge.Enabled = False
                        ' The channel text is used directly as the zero-based CradleStatus index.
                        ' AndAlso keeps -1 from ever being used as an index.
                        If DeviceID <> -1 AndAlso g_Stations.ItemFromAddress(1).CradleStatus(DeviceID) = BaseStation.EnumStatus.STS_ERROR Then
                            blnFindErrorDevice = True
                        End If
                    End If
                End If
            Next


            ' Edit is enabled only for a single selected row that has a device record and is not
            ' busy.
            mniEdit.Enabled = False
            If lvwDevice.SelectedItems.Count = 1 Then
                If lvwDevice.SelectedItems(0).SubItems(chdCradleChannel.Index).Text <> "N" Then
                    DeviceID = CInt(lvwDevice.SelectedItems(0).SubItems(chdCradleChannel.Index).Text)
                Else
                    DeviceID = -1
                End If
                SerialNo = lvwDevice.SelectedItems(0).SubItems(chdSerialNo.Index).Text
                OneDevice = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(SerialNo)
                If Not OneDevice Is Nothing Then
                    mniEdit.Enabled = True

                    If OneDevice.Status = BaseDevice.EnumStatus.Download Or _
                       OneDevice.Status = BaseDevice.EnumStatus.ClearLogs Or _
                       OneDevice.Status = BaseDevice.EnumStatus.Discharge Or _
                       OneDevice.Status = BaseDevice.EnumStatus.Bump Or _
                       OneDevice.Status = BaseDevice.EnumStatus.Calibration Then
                        mniEdit.Enabled = False

                        mniReset.Enabled = False
                        mniPowerOff.Enabled = False
                        mniDownload.Enabled = False
                        mniClearLogs.Enabled = False
                        mniDischarge.Enabled = False
                        If DeviceID <> -1 AndAlso g_Stations.ItemFromAddress(1).CradleStatus(DeviceID) = BaseStation.EnumStatus.STS_ERROR Then
                            blnFindErrorDevice = True
                        End If
                    End If
                Else
                    ' With no device record for the single selected row, Edit and Discharge both
                    ' stay off.
                    mniEdit.Enabled = False
                    mniDischarge.Enabled = False
                End If
            End If

            ' A disabled Config button disables every command except Open. When Config is enabled,
            ' Edit also depends on CanDeviceParameterSetting.
            If btnConfig.Enabled = False Then
                mniEdit.Enabled = False
                mniDownload.Enabled = False
                mniClearLogs.Enabled = False
                mniReset.Enabled = False
                mniPowerOff.Enabled = False
                mniDischarge.Enabled = False
            Else
                If g_Setting.CanDeviceParameterSetting = False Then
                    mniEdit.Enabled = False
                End If
            End If

            ' This runs after the Config check, so a busy device whose cradle is in STS_ERROR
            ' always leaves Reset enabled.
            If blnFindErrorDevice Then
                mniReset.Enabled = True
            End If

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub mniAutoScroll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniAutoScroll.Click
        ' Only flips the menu item's check mark.
        mniAutoScroll.Checked = Not mniAutoScroll.Checked
    End Sub
#End Region

#Region "Device List Column Click"

    ''' <summary>
    ''' Toggles the sort order of the clicked column. The current sorter is cast to Comparer and
    ''' indexed by column to read that column's current order. Not then inverts the order and the
    ''' result is cast back to Comparer.SortOrder, so repeated clicks on one column alternate
    ''' between the two orders.
    ''' </summary>
    Private Sub lvwDevice_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwDevice.ColumnClick
        Try
            ' sender is typed as Object, so these calls are late-bound. BeginUpdate and EndUpdate
            ' suppress redrawing while the items are re-sorted.
            sender.BeginUpdate()
            sender.ListViewItemSorter = m_Comp.Sorter(e.Column, CType(Not CType(sender.ListViewItemSorter, Comparer)(e.Column), Comparer.SortOrder))
            sender.Sort()
            sender.EndUpdate()
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim strTmp As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strTmp, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

#Region "Manual Calibration, btnCalibration_Click and ExecuteManualCalibration method"
    Private Sub btnCalibration_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCalibration.Click
        Try
            ' Any exception from ManualCalibration is logged and reported with the generic
            ' Message000 text.
            ManualCalibration()

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim strTmp As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strTmp, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the selection and refuses to start while any device is in bump or calibration,
    ''' whether waiting or running. It marks the selected devices CalibrationStandby and asks for
    ''' confirmation. On Cancel it restores them; on OK it stops polling and starts a worker thread.
    ''' </summary>
    Private Sub ManualCalibration()
        Dim i, intLvwItemCnt As Integer
        Dim Device As BaseDevice
        Dim lvwItem As ListViewItem
        Dim strTmp As String
        Dim blnFindDevice As Boolean

        If lvwDevice.SelectedItems.Count = 0 Then
            strTmp = g_ClsAppMessage.GetMessage("Message044")
            MessageBox.Show(strTmp, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        '檢查有無設備正在進行測試
        For Each Device In g_Stations.ItemFromAddress(1).Devices
            If Device.Status = BaseDevice.EnumStatus.BumpStandby Or _
               Device.Status = BaseDevice.EnumStatus.Bump Or _
               Device.Status = BaseDevice.EnumStatus.CalibrationStandby Or _
               Device.Status = BaseDevice.EnumStatus.Calibration Then
                strTmp = g_ClsAppMessage.GetMessage("Message052")
                MessageBox.Show(strTmp, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Next

        intLvwItemCnt = 0
        blnFindDevice = False
        '將已選到的設備進行(Calibration)的狀態
        For Each lvwItem In lvwDevice.SelectedItems()
            ' The device is looked up by the serial number in SubItems(1).
            Device = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(lvwItem.SubItems(1).Text)
            If Not Device Is Nothing Then
                ' Devices that are downloading are deselected, so the Cancel loop and the serial
                ' list built later both skip them.
                If Device.Status <> BaseDevice.EnumStatus.Download Then
                    ' m_EnableAutoProcess is cleared here and set back to True only on the Cancel
                    ' path.
                    m_EnableAutoProcess = False
                    ' intTmp keeps the previous status so that Cancel can put it back.
                    Device.intTmp = Device.Status
                    Device.Status = BaseDevice.EnumStatus.CalibrationStandby
                    blnFindDevice = True
                Else
                    lvwItem.Selected = False
                End If
            End If
        Next

        If blnFindDevice = False Then
            strTmp = g_ClsAppMessage.GetMessage("Message076")
            MessageBox.Show(strTmp, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        strTmp = g_ClsAppMessage.GetMessage("Message032")
        If MessageBox.Show(strTmp, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
            For Each lvwItem In lvwDevice.SelectedItems()
                Device = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(lvwItem.SubItems(1).Text)
                If Not Device Is Nothing Then
                    ' Only devices still in CalibrationStandby are restored.
                    If Device.Status = BaseDevice.EnumStatus.CalibrationStandby Then
                        Device.Status = Device.intTmp
                    End If
                End If
            Next
            RefreshDeviceListStatus()
            m_EnableAutoProcess = True
        Else
            ' PollingEnable(False) is called once here, and its return value is not waited on.
            PollingEnable(False)
            m_selectedDeviceIDAry.Clear()
            For i = 0 To lvwDevice.SelectedIndices.Count - 1
                ' m_selectedDeviceIDAry now holds serial number strings rather than the cradle IDs
                ' the reset path stores in the same list.
                m_selectedDeviceIDAry.Add(lvwDevice.SelectedItems.Item(i).SubItems(1).Text)
            Next
            ' A positive load-test interval combined with the alternating flag selects
            ' ExecuteAlternately. Every other combination runs ExecuteManualCalibration.
            If g_LoadTestInterval > 0 And g_LoadTestAlternately Then
                m_CommandThread = New Thread(AddressOf ExecuteAlternately)
                m_CommandThread.Name = "ExecuteAlternatelyFromCal"
                m_CommandThread.IsBackground = True
                m_CommandThread.Start()
            Else
                m_CommandThread = New Thread(AddressOf ExecuteManualCalibration)
                m_CommandThread.Name = "ExecuteManualCalibration"
                m_CommandThread.IsBackground = True
                m_CommandThread.Start()
            End If
        End If


    End Sub
    ''' <summary>
    ''' Runs StartCalibrationProcess whenever the clock passes dtNow and schedules the next run
    ''' g_LoadTestInterval seconds later. After each run the selected devices are marked
    ''' CalibrationStandby again so the next cycle picks them up. For example, with 60 the worker
    ''' checks once a second and calibrates every 60 seconds. With 0 it recalibrates on every
    ''' one-second tick.
    ''' </summary>
    Private Sub ExecuteManualCalibration()

        Dim dtNow As DateTime
        dtNow = Now
        Dim strTmp As String
        Dim blnFirst As Boolean
        Dim DeviceL As BaseDevice
        blnFirst = True

        Try
            ' Until False is never satisfied, so only the exits inside the loop end it.
            Do Until False
                If Now >= dtNow Then
                    blnFirst = True
                    StartCalibrationProcess() '檢查設備是否會Calibration
                    dtNow = Now.AddSeconds(g_LoadTestInterval)
                End If

                ' A negative interval makes this a single run: the loop exits right after the
                ' first calibration.
                If g_LoadTestInterval < 0 Then
                    Exit Do
                End If

                If blnFirst Then
                    blnFirst = False

                    ' List rows are matched to the stored serial numbers through SubItems(1); the
                    ' first match for a row ends the inner search.
                    For Each lvwitemL As ListViewItem In lvwDevice.Items
                        For IndexM As Integer = 1 To m_selectedDeviceIDAry.Count
                            If m_selectedDeviceIDAry.Item(IndexM - 1) = lvwitemL.SubItems(1).Text Then
                                DeviceL = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(lvwitemL.SubItems(1).Text)
                                If Not DeviceL Is Nothing Then
                                    DeviceL.Status = BaseDevice.EnumStatus.CalibrationStandby
                                End If
                                Exit For
                            End If
                        Next
                    Next
                    RefreshDeviceListStatus()
                End If

                Thread.Sleep(1000)

                ' StartCalibrationProcess sets m_Polling to True in its Finally, so this exit only
                ' happens when something else clears the flag during the sleep.
                If m_Polling = False Then
                    Exit Sub
                End If
            Loop

            Exit Sub

        Catch thEx As ThreadAbortException
            Exit Sub
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            strTmp = g_ClsAppMessage.GetMessage("Message000")
            WriteLogList(1, strTmp)
            MessageBox.Show(strTmp, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Finally
            m_Polling = True
        End Try
    End Sub


#End Region

#Region "Auto Calibration"
    ''' <summary>
    ''' Performs a single calibration run; errors go to the log list, not a message box.
    ''' </summary>
    Private Sub ExecuteAutoCalibration()
        Dim strMsg As String

        Try
            StartCalibrationProcess()
        Catch thEx As ThreadAbortException
            Return
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            WriteLogList(1, strMsg)

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Holds m_LockBGProcess for the whole run. It sets Status to CALIBRATION, disables the UI
    ''' through BackProcess_ui and runs ExecuteCalibration. On a nonzero result, devices still
    ''' calibrating become CalibrationError and every device's AutoPowerOffTime moves
    ''' WaitingTimeForAutoPowerOff seconds ahead.
    ''' </summary>
    Private Sub StartCalibrationProcess()
        Dim shtTmp As Short
        Dim intRet As Integer
        Dim OneDevice As BaseDevice
        Dim strTmp As String
        SyncLock m_LockBGProcess
            Try
                Status = EnumStatus.CALIBRATION
                shtTmp = 1
                ' Invoke blocks this worker until the UI thread has run BackProcess_ui. Because
                ' Status is no longer STANDBY, the value 1 sent here is ignored there.
                Invoke(New DelegateShort(AddressOf BackProcess_ui), shtTmp)
                StatusButtonText(1)
                intRet = ExecuteCalibration()

                If intRet Then
                    For Each OneDevice In g_Stations.ItemFromAddress(1).Devices
                        If OneDevice.Status = BaseDevice.EnumStatus.Calibration Then
                            OneDevice.Status = BaseDevice.EnumStatus.CalibrationError
                        End If
                        OneDevice.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                    Next
                End If
                StatusButtonText(0)

            Catch thEx As ThreadAbortException
                intRet = -2
            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                strTmp = g_ClsAppMessage.GetMessage("Message000")
                WriteLogList(1, strTmp)
            Finally
                ' Status returns to STANDBY before the UI is updated. A result of -2, whether from
                ' an abort or returned by ExecuteCalibration, sends 0 to CommandEnable; any other
                ' result sends -1.
                Status = EnumStatus.STANDBY
                If intRet = -2 Then
                    shtTmp = 0
                Else
                    shtTmp = -1
                End If
                Invoke(New DelegateShort(AddressOf BackProcess_ui), shtTmp)
                m_Polling = True
            End Try
        End SyncLock
    End Sub

#Region "slot back"
    ''' <summary>
    ''' Runs on the UI thread. While Status is not STANDBY, type is ignored and commands stay
    ''' locked; in STANDBY, type is passed to CommandEnable and the device list is rebuilt.
    ''' </summary>
    Private Sub BackProcess_ui(ByVal type As Short)
        If Status <> EnumStatus.STANDBY Then
            CommandEnable(1)
            EnableMenu(False)
        Else
            CommandEnable(type)
            EnableMenu(True)
            rdoDetails.Checked = True
            RefreshDeviceList()
        End If
    End Sub
#End Region

End Class
