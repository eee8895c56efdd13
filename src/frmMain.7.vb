' Drives the download of logs from the selected devices in the cradles of the station at address
' 1, and prepares the clear-logs command from the device list. ExecDownload marks the selected
' devices, resets their cradles and sets their LEDs blinking. It then hands a shared count of
' pending devices to doDownload, which polls each cradle through a reset, copy and confirm
' sequence until that count reaches zero. If the running thread is aborted, ExecDownload calls
' doDownload again in cancel mode and returns the devices to standby. mniClearLogs_Click selects
' the eligible devices, waits for polling to stop and then starts ExecClearLogs on a background
' thread.
Imports System.Threading
Imports CalibrationStation.General
Imports CalibrationStation.Common
Imports JRO

Partial Public Class frmMain

    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

#End Region

#Region " Variables Class Member "

    ''' <summary>
    ''' Counts and prepares every selected device, then blocks in doDownload until each one has
    ''' finished or been dropped. Menus and commands are disabled for the whole run and are
    ''' restored, with polling re-enabled, in Finally on every exit path.
    ''' </summary>
    Private Sub ExecDownload()

        ' Cnt is declared outside the Try so the abort handler can pass the remaining count into
        ' the cancel pass. By then doDownload may already have reduced it through ByRef.
        Dim Cnt As Short = 0
        Dim sMsg As String

        Try

            Dim cc As BaseDevice
            Dim c1 As Integer

            Dim s As Short

            sMsg = g_ClsAppMessage.GetMessage("Message587")
            Call WriteLogList(1, sMsg)
            Call EnableMenu(False)
            CommandEnable(1)
            Status = EnumStatus.DOWNLOAD

            s = 0
            ' Index s is advanced before the selection test, so the loop moves on even when a
            ' device is skipped.
            Do While s < g_Stations.ItemFromAddress(1).Devices.Count
                cc = g_Stations.ItemFromAddress(1).Devices.Item(s)
                s += 1
                If cc.IsSelected = True Then
                    cc.Status = BaseDevice.EnumStatus.Download
                    ' Each selected device adds one to Cnt, and every later failure or completion
                    ' subtracts one. doDownload keeps looping until Cnt is zero.
                    Cnt += 1

                    ' Reset the channel before downloading (GX-2003 only).
                    If cc.Model = "GX-2003" Then
                        ' Only GX-2003 gets an explicit DM reset here. A non-zero return drops the
                        ' device from the batch and takes it back out of Cnt.
                        c1 = g_Stations.ItemFromAddress(1).DMResetWrite(cc.CradleChannel)
                        If c1 <> 0 Then
                            sMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message583"), CStr(cc.CradleChannel - 1), "", "")
                            Call WriteLogList(1, sMsg)
                            cc.IsSelected = False
                            Cnt -= 1
                        Else
                            ' CradleStatus is indexed by CradleChannel - 1, so channel 3 maps to
                            ' slot 2, and the logged channel number uses the same offset. intTmp =
                            ' 1 marks the device as not yet transferred; doDownload finishes a
                            ' device only once intTmp is back to 0.
                            g_Stations.ItemFromAddress(1).CradleStatus(cc.CradleChannel - 1) = BaseStation.EnumStatus.STS_RESET
                            cc.intTmp = 1
                        End If
                    Else
                        ' Other models skip the reset command but enter the same STS_RESET state,
                        ' so doDownload handles them through its reset-completion check.
                        g_Stations.ItemFromAddress(1).CradleStatus(cc.CradleChannel - 1) = BaseStation.EnumStatus.STS_RESET
                        cc.intTmp = 1
                    End If

                    ' The blinking-orange LED is written for every device that was selected at the
                    ' start of this iteration, including one just dropped by a failed reset. An
                    ' LED error is only logged and does not change Cnt.
                    c1 = g_Stations.ItemFromAddress(1).CradleLEDWrite(cc.CradleChannel, BaseStation.EnumLED.BLINK_ORANGE)
                    If c1 <> 0 Then
                        sMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(cc.CradleChannel - 1), "", "")
                        Call WriteLogList(1, sMsg)
                    End If
                End If
            Loop

            RefreshDeviceListStatus()
            ' With the cancel flag False, devices go through the full flow, including DownloadLogs
            ' to the PC.
            doDownload(False, Cnt)
        Catch ex As System.Threading.ThreadAbortException
            Dim cc As BaseDevice
            Dim sNo1 As String
            Dim s As Short

            sMsg = g_ClsAppMessage.GetMessage("Message591")
            Call WriteLogList(1, sMsg)

            Call doDownload(True, Cnt)

            sNo1 = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), g_ClsAppMessage.GetMessage("String171"), "", "")
            Call WriteLogList(1, sNo1)

            ' After the cancel pass, any device still selected goes back to Standby with a steady
            ' orange LED. The selection of every device is cleared, whatever its state.
            s = 0
            Do While s < g_Stations.ItemFromAddress(1).Devices.Count
                cc = g_Stations.ItemFromAddress(1).Devices.Item(s)
                If cc.IsSelected = True Then

                    cc.Status = BaseDevice.EnumStatus.Standby
                    Dim devErr As Integer
                    devErr = g_Stations.ItemFromAddress(1).CradleLEDWrite(cc.CradleChannel, BaseStation.EnumLED.ORANGE)
                    If devErr <> 0 Then
                        sMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(cc.CradleChannel - 1), "", "")
                        Call WriteLogList(1, sMsg)
                    End If
                End If
                s += 1
                cc.IsSelected = False

            Loop

            RefreshDeviceListStatus()
        Catch ex As Exception
            ' Any other error is written to the application log with its stack trace and reported
            ' in the on-screen log list. The Finally block still restores the UI.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            sMsg = g_ClsAppMessage.GetMessage("Message000")
            Call WriteLogList(1, sMsg)
        Finally
            Call ReviewProgramStatus()
            Call EnableMenu(True)
            Call CommandEnable(0)
            ' Turns polling back on once the command has ended, whichever path it took.
            m_Polling = True
        End Try

    End Sub

    ''' <summary>
    ''' Runs the per-device download state machine. Cnt is ByRef, so each decrement here is seen by
    ''' the caller. With CancelFlag True it first resets cradles that were mid-copy; on every pass
    ''' it then skips the PC download and may choose a different serial-number read mode.
    ''' </summary>
    Private Sub doDownload(ByVal CancelFlag As Boolean, ByRef Cnt As Short)

        Dim i As Short
        Dim s1 As Integer
        Dim sNo As String

        Dim withBase As Boolean
        Dim ck As Boolean

        If CancelFlag = True Then
            Dim cc As BaseDevice
            ' i is not assigned before this loop, so it starts at the default value 0.
            Do While i < g_Stations.ItemFromAddress(1).Devices.Count
                cc = g_Stations.ItemFromAddress(1).Devices.Item(i)
                i += 1
                If cc.IsSelected = True Then

                    cc.Status = BaseDevice.EnumStatus.Standby

                    ' On cancel, only devices whose cradle is already in STS_COPY need a DM reset.
                    ' Devices still in STS_RESET carry on through the reset-completion check
                    ' below.
                    If cc.IsSelected = True AndAlso g_Stations.ItemFromAddress(1).CradleStatus(cc.CradleChannel - 1) = BaseStation.EnumStatus.STS_COPY Then

                        ' Reset the DM right after the download is cancelled.
                        If cc.Model = "GX-2003" Or cc.Model = "GX-2009" Then
                            s1 = g_Stations.ItemFromAddress(1).DMResetWrite(cc.CradleChannel)
                            If s1 <> 0 Then
                                sNo = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message583"), CStr(cc.CradleChannel - 1), "", "")
                                Call WriteLogList(1, sNo)
                                cc.IsSelected = False
                                Cnt -= 1
                            Else
                                g_Stations.ItemFromAddress(1).CradleStatus(cc.CradleChannel - 1) = BaseStation.EnumStatus.STS_RESET
                                cc.intTmp = 1
                            End If
                        End If
                    End If
                End If
            Loop
        End If

        ' Each iteration makes one full pass over every device. The loop exits only when Cnt
        ' reaches zero, that is, when every counted device has either completed or been dropped.
        Do While Cnt > 0
            i = 0
            Do While i < g_Stations.ItemFromAddress(1).Devices.Count

                Dim d1 As BaseDevice
                d1 = g_Stations.ItemFromAddress(1).Devices.Item(i)
                i += 1

                Try

                    If d1.IsSelected = True Then

                        ' The state machine is keyed on CradleStatus. STS_RESET waits for the
                        ' reset to complete and then starts the copy; STS_COPY waits for the
                        ' transfer confirmation and then moves to STS_NORMAL.
                        If d1.Model = "GX-2003" Then
                            '' und DMGX antwort
                            If g_Stations.ItemFromAddress(1).CradleStatus(d1.CradleChannel - 1) = BaseStation.EnumStatus.STS_RESET Then
                                ' CheckComplete reports completion through ck and an error code
                                ' through Check.Ret. Both 0 and -5 count as not failed, so an
                                ' unfinished device stays in STS_RESET and is polled again on the
                                ' next pass.
                                ck = g_Stations.ItemFromAddress(1).CheckComplete(d1.CradleChannel, "RS")
                                If g_Stations.ItemFromAddress(1).Check.Ret <> 0 And g_Stations.ItemFromAddress(1).Check.Ret <> -5 Then
                                    sNo = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message583"), CStr(d1.CradleChannel - 1), "", "")
                                    Call WriteLogList(1, sNo)
                                    d1.IsSelected = False
                                    Cnt -= 1
                                End If
                                If ck = True Then

                                    g_Stations.ItemFromAddress(1).CradleStatus(d1.CradleChannel - 1) = BaseStation.EnumStatus.STS_COPY

                                    Dim vMode As Short
                                    Dim c1 As Integer

                                    ' On cancel, the read mode depends on when logs were last
                                    ' loaded. With DownLoadInterval 7 and a last load 10 days ago,
                                    ' the due date is 3 days past, giving mode 1; with a last load
                                    ' 2 days ago it is 5 days ahead, giving mode 2. Without
                                    ' MustReadLogs, cancel always uses mode 2, and a normal run
                                    ' always uses mode 1.
                                    If CancelFlag = True Then
                                        If g_Setting.MustReadLogs = True Then
                                            If getLastLoadDate(d1.SerialNo).AddDays(g_Setting.DownLoadInterval) < Now Then
                                                vMode = 1
                                            Else
                                                vMode = 2
                                            End If
                                        Else
                                            vMode = 2
                                        End If
                                        c1 = d1.TemporarySerialNumberRead(vMode)
                                    Else
                                        c1 = d1.TemporarySerialNumberRead(1)
                                    End If

                                    If c1 <> 0 Then
                                        sNo = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(d1.CradleChannel - 1), "", "")
                                        Call WriteLogList(1, sNo)
                                        d1.IsSelected = False
                                        Cnt -= 1
                                    Else
                                        ' datetimeTmp marks the start of the GX->DM copy and is
                                        ' used for the elapsed time logged when the confirmation
                                        ' arrives.
                                        d1.datetimeTmp = Now
                                    End If
                                End If
                            ElseIf g_Stations.ItemFromAddress(1).CradleStatus(d1.CradleChannel - 1) = BaseStation.EnumStatus.STS_COPY Then
                                Dim c1 As Integer
                                ' die seriennummer bestaetigung

                                c1 = g_Stations.ItemFromAddress(1).DeviceMemoryTransmitConfirmRead(d1.CradleChannel)

                                ' A return of -1 from the confirm read counts as still waiting,
                                ' not as a failure.
                                If c1 <> 0 And c1 <> -1 Then
                                    sNo = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(d1.CradleChannel - 1), "", "")
                                    Call WriteLogList(1, sNo)
                                    d1.IsSelected = False
                                    Cnt -= 1
                                End If

                                Dim tsp As TimeSpan
                                Dim tmp As Date

                                If g_Stations.ItemFromAddress(1).DeviceMemoryTransmitConfirm.Read = True Then
                                    tmp = Now
                                    tsp = tmp.Subtract(d1.datetimeTmp)
                                    ' Only the Minutes and Seconds components are formatted, so a
                                    ' copy of 1 h 2 min 5 s is logged as 02:05.
                                    g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Download GX->DM (" & d1.SerialNo & ") " & Format(tsp.Minutes, "00") & ":" & Format(tsp.Seconds, "00"))
                                    ' Setting intTmp to 0 lets the completion block below finish
                                    ' this device in the same pass.
                                    d1.intTmp = 0
                                    g_Stations.ItemFromAddress(1).CradleStatus(d1.CradleChannel - 1) = BaseStation.EnumStatus.STS_NORMAL


                                End If
                            Else

                            End If
                        Else

                            ' GX-2001 does not wait for a reset confirmation: STS_RESET moves
                            ' straight to STS_COPY.
                            If d1.Model = "GX-2001" Then
                                If g_Stations.ItemFromAddress(1).CradleStatus(d1.CradleChannel - 1) = BaseStation.EnumStatus.STS_RESET Then
                                    ' die seriennummer eintragung
                                    g_Stations.ItemFromAddress(1).CradleStatus(d1.CradleChannel - 1) = BaseStation.EnumStatus.STS_COPY
                                    If CancelFlag = False Then
                                        Dim c1 As Integer
                                        c1 = d1.TemporarySerialNumberRead(1)
                                        If c1 <> 0 Then
                                            sNo = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(d1.CradleChannel - 1), "", "")
                                            Call WriteLogList(1, sNo)
                                            d1.IsSelected = False
                                            Cnt -= 1
                                        Else
                                            d1.datetimeTmp = Now
                                        End If
                                        ' A fixed 5-second pause follows the serial-number read
                                        ' for this model, on top of the per-device pause at the
                                        ' end of the iteration.
                                        System.Threading.Thread.Sleep(5000)
                                    Else
                                        ' On cancel the copy is not started. intTmp = 0 sends the
                                        ' device straight to the completion block below, while its
                                        ' cradle stays in STS_COPY.
                                        d1.intTmp = 0
                                    End If
                                ElseIf g_Stations.ItemFromAddress(1).CradleStatus(d1.CradleChannel - 1) = BaseStation.EnumStatus.STS_COPY Then
                                    Dim c1 As Integer
                                    ' die seriennummer bestaetigung

                                    c1 = g_Stations.ItemFromAddress(1).DeviceMemoryTransmitConfirmRead(d1.CradleChannel)
                                    If c1 <> 0 And c1 <> -1 Then
                                        sNo = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(d1.CradleChannel - 1), "", "")
                                        Call WriteLogList(1, sNo)
                                        d1.IsSelected = False
                                        Cnt -= 1
                                    End If
                                    Dim tsp As TimeSpan
                                    Dim tmp As Date
                                    If g_Stations.ItemFromAddress(1).DeviceMemoryTransmitConfirm.Read = True Then
                                        tmp = Now
                                        tsp = tmp.Subtract(d1.datetimeTmp)
                                        g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Download GX->DM (" & d1.SerialNo & ") " & Format(tsp.Minutes, "00") & ":" & Format(tsp.Seconds, "00"))
                                        d1.intTmp = 0
                                        g_Stations.ItemFromAddress(1).CradleStatus(d1.CradleChannel - 1) = BaseStation.EnumStatus.STS_NORMAL
                                    End If
                                Else

                                End If
                            Else
                                ' All other models follow the same reset, copy and confirm
                                ' sequence as GX-2003.
                                If g_Stations.ItemFromAddress(1).CradleStatus(d1.CradleChannel - 1) = BaseStation.EnumStatus.STS_RESET Then
                                    ck = g_Stations.ItemFromAddress(1).CheckComplete(d1.CradleChannel, "RS")
                                    If g_Stations.ItemFromAddress(1).Check.Ret <> 0 And g_Stations.ItemFromAddress(1).Check.Ret <> -5 Then
                                        sNo = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message583"), CStr(d1.CradleChannel - 1), "", "")
                                        Call WriteLogList(1, sNo)
                                        d1.IsSelected = False
                                        Cnt -= 1
                                    End If
                                    If ck = True Then

                                        g_Stations.ItemFromAddress(1).CradleStatus(d1.CradleChannel - 1) = BaseStation.EnumStatus.STS_COPY

                                        Dim vMode As Short
                                        Dim c1 As Integer

                                        If CancelFlag = True Then
                                            If g_Setting.MustReadLogs = True Then
                                                If getLastLoadDate(d1.SerialNo).AddDays(g_Setting.DownLoadInterval) < Now Then
                                                    vMode = 1
                                                Else
                                                    vMode = 2
                                                End If
                                            Else
                                                vMode = 2
                                            End If
                                            c1 = d1.TemporarySerialNumberRead(vMode)
                                        Else
                                            c1 = d1.TemporarySerialNumberRead(1)
                                        End If

                                        If c1 <> 0 Then
                                            sNo = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(d1.CradleChannel - 1), "", "")
                                            Call WriteLogList(1, sNo)
                                            d1.IsSelected = False
                                            Cnt -= 1
                                        Else
                                            d1.datetimeTmp = Now
                                        End If
                                    End If
                                ElseIf g_Stations.ItemFromAddress(1).CradleStatus(d1.CradleChannel - 1) = BaseStation.EnumStatus.STS_COPY Then
                                    Dim c1 As Integer

                                    ' die seriennummer bestaetigung

                                    c1 = g_Stations.ItemFromAddress(1).DeviceMemoryTransmitConfirmRead(d1.CradleChannel)
                                    If c1 <> 0 And c1 <> -1 Then
                                        sNo = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(d1.CradleChannel - 1), "", "")
                                        Call WriteLogList(1, sNo)
                                        d1.IsSelected = False
                                        Cnt -= 1
                                    End If
                                    If g_Stations.ItemFromAddress(1).DeviceMemoryTransmitConfirm.Read = True Then
                                        Dim tsp As TimeSpan
                                        Dim tmp As Date
                                        tmp = Now
                                        tsp = tmp.Subtract(d1.datetimeTmp)
                                        g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Download GX->DM (" & d1.SerialNo & ") " & Format(tsp.Minutes, "00") & ":" & Format(tsp.Seconds, "00"))
                                        d1.intTmp = 0
                                        g_Stations.ItemFromAddress(1).CradleStatus(d1.CradleChannel - 1) = BaseStation.EnumStatus.STS_NORMAL
                                    End If
                                Else

                                End If
                            End If
                        End If

                        ' withBase takes the result of the comparison intTmp = 0. It is true once
                        ' the device's cradle transfer has been confirmed or skipped.
                        withBase = d1.intTmp = 0
                        If withBase = True Then

                            ' This local Status hides the form's Status member inside this block
                            ' and holds plain integer return codes.
                            Dim Status As Integer

                            Call CommandEnable(1)

                            If CancelFlag = False Then

                                '' Download D->PC
                                d1.datetimeTmp = Now
                                ' Logs are pulled to the PC only on a normal run. A non-zero
                                ' result is logged with the serial number, but the device is still
                                ' completed and counted off.
                                Status = DownloadLogs(d1)

                                If Status <> 0 Then
                                    sNo = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message570"), d1.SerialNo, "", "")
                                    Call WriteLogList(1, sNo)
                                Else
                                    Dim tsp As TimeSpan
                                    Dim tmp As Date
                                    tmp = Now
                                    tsp = tmp.Subtract(d1.datetimeTmp)
                                    g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Download DM->PC (" & d1.SerialNo & ") " & Format(tsp.Minutes, "00") & ":" & Format(tsp.Seconds, "00"))
                                End If

                            End If

                            ' On completion the device gets an auto power-off deadline
                            ' WaitingTimeForAutoPowerOff seconds from now. It then returns to
                            ' Standby with a steady orange LED and is deselected, which removes it
                            ' from Cnt.
                            d1.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                            d1.Status = BaseDevice.EnumStatus.Standby
                            RefreshDeviceListStatus()
                            Status = g_Stations.ItemFromAddress(1).CradleLEDWrite(d1.CradleChannel, BaseStation.EnumLED.ORANGE)

                            If Status <> 0 Then
                                sNo = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(d1.CradleChannel - 1), "", "")
                                Call WriteLogList(1, sNo)
                            End If

                            d1.IsSelected = False
                            Cnt -= 1

                        End If
                    End If


                    ' There is a one-second pause for each device in the list, selected or not, so
                    ' a pass over 6 devices takes at least 6 seconds.
                    System.Threading.Thread.Sleep(1000)

                Catch ex As System.Threading.ThreadAbortException
                    ' do nothing
                End Try


            Loop
        Loop

    End Sub


    ''' <summary>
    ''' Marks devices for clearing from the list-view selection and starts ExecClearLogs. Rows whose
    ''' device cannot be found, or is in bump standby, calibration standby or download, are
    ''' unselected. Devices on unselected rows have IsSelected cleared, so IsSelected matches the
    ''' eligible rows when the thread starts.
    ''' </summary>
    Private Sub mniClearLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniClearLogs.Click

        Dim Message As String

        Try

            Dim retval As Boolean = False
            For Each l As ListViewItem In lvwDevice.Items
                Dim c As BaseDevice
                ' The device is looked up by the text in the serial-number column; no match gives
                ' Nothing, which the checks below handle.
                c = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(l.SubItems.Item(chdSerialNo.Index).Text)

                If l.Selected = True Then
                    If c Is Nothing = False Then
                        If c.Status <> BaseDevice.EnumStatus.BumpStandby And c.Status <> BaseDevice.EnumStatus.CalibrationStandby And c.Status <> BaseDevice.EnumStatus.Download Then
                            retval = True
                            c.IsSelected = True
                        Else
                            l.Selected = False
                            c.IsSelected = False
                        End If
                    Else
                        l.Selected = False
                    End If
                Else
                    If c Is Nothing = False Then
                        c.IsSelected = False
                    End If
                End If
            Next
            ' If no device is eligible, the handler returns without asking the user or stopping
            ' polling.
            If retval = False Then Return
            Message = g_ClsAppMessage.GetMessage("Message590")
            If MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then Return
            Dim w1 As New frmWaiting
            AddOwnedForm(w1)
            w1.Show()
            ' PollingEnable(False) is retried every 10 ms until it returns 0, while DoEvents keeps
            ' the waiting form responsive. The command thread starts only after polling has
            ' stopped.
            Do While PollingEnable(False) <> 0
                System.Threading.Thread.Sleep(10)
                Application.DoEvents()
            Loop
            w1.Dispose()

            m_CommandThread = New Thread(AddressOf Me.ExecClearLogs)
            m_CommandThread.Name = "ExecClearLogs"
            ' A background thread does not keep the process alive on exit. The reference is kept
            ' in m_CommandThread.
            m_CommandThread.IsBackground = True
            m_CommandThread.Start()
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            Message = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

End Class
