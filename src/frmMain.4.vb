' Runs the main form's startup, background polling, shutdown prompt, clock timer, automatic
' power-off and two settings-screen buttons. Load prepares icons and the two device image lists,
' deletes T_DEVICE rows whose SEND_NO is -1, resets the cradle counters of station address 1 and
' starts the Polling thread last. Polling calls CradleCheck every InquiryInterval seconds and,
' while m_EnableAutoProcess is set, may start an automatic bump or calibration. Closing asks for
' confirmation and then aborts the polling and command threads. The solenoid and cylinder buttons
' open their screens only after PollingEnable(False) returns 0.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports CalibrationStation.General

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Form Event"
    ''' <summary>
    ''' The order of steps matters here: a Station2003 is added to g_Stations before the cradle loop
    ''' and RefreshDeviceList read g_Stations.ItemFromAddress(1), and the polling thread starts only
    ''' after settings, the list sorter and Status are in place.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim conn As General.OleDbCon
        Dim Signal As Integer
        Dim m_Station As Station2003

        Dim formSize As New Size
        Cursor.Current = Cursors.WaitCursor

        formSize.Width = Me.Width
        formSize.Height = Me.Height
        ' The minimum size is the size the form has when it loads, so the user can enlarge the
        ' window but never shrink it below that.
        MinimumSize = formSize

        Icon = New System.Drawing.Icon(Application.StartupPath & "\bmp\CStation.ico")
        Me.Font = g_Setting.Font

        Me.Text = Application.ProductName & " (P.No.04033 )"
        btnSolenoids.Image = New Bitmap((Application.StartupPath & "\bmp\MainSolenoid.gif").Replace("\", "/"))
        btnCylinders.Image = New Bitmap((Application.StartupPath & "\bmp\MainCylinder.gif").Replace("\", "/"))
        btnConfig.Image = New Bitmap((Application.StartupPath & "\bmp\MainConfig.gif").Replace("\", "/"))
        btnViewLogs.Image = New Bitmap((Application.StartupPath & "\bmp\MainLog.gif").Replace("\", "/"))
        btnExit.Image = New Bitmap((Application.StartupPath & "\bmp\MainExit.gif").Replace("\", "/"))
        btnPrint.Image = New Bitmap((Application.StartupPath & "\bmp\btnPrint.gif").Replace("\", "/"))
        btnSave.Image = New Bitmap((Application.StartupPath & "\bmp\btnSave.gif").Replace("\", "/"))
        btnClipBoard.Image = New Bitmap((Application.StartupPath & "\bmp\btnClipBoard.gif").Replace("\", "/"))

        m_Station = New Station2003
        g_Stations.Add(m_Station)

        rdoLargeIcon.Checked = True
        ' Both lists are cleared first, so the appends below always start at index 0 and a second
        ' load does not stack a second set of pictures.
        Me.ilsDeviceSmall.Images.Clear()
        Me.ilsDeviceLarge.Images.Clear()

        ' If each call appends one picture, indexes in ilsDeviceSmall follow call order: 0
        ' GX2001_0, 1 GX2001_1, 2 GX2003_0, 3 GX2003_1, 4 Cradle, 5 GX2001_E, 6 GX2003_E, 7
        ' Cradle_E, 8 GX2001_F, 9 GX2003_F, 10 GX2009_0, 11 GX2009_1, 12 GX2009_F, 13 GX2009_E.
        ' For GX2009, F comes before E, unlike the other models, so code that maps a status to an
        ' index must keep that order.
        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceSmall, _
                Application.StartupPath & "\bmp\DeviceGX2001_0.gif")

        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceSmall, _
                Application.StartupPath & "\bmp\DeviceGX2001_1.gif")

        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceSmall, _
                Application.StartupPath & "\bmp\DeviceGX2003_0.gif")

        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceSmall, _
                Application.StartupPath & "\bmp\DeviceGX2003_1.gif")

        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceSmall, _
                Application.StartupPath & "\bmp\Cradle.gif")

        ''#############Error
        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceSmall, _
                Application.StartupPath & "\bmp\DeviceGX2001_E.gif")

        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceSmall, _
                Application.StartupPath & "\bmp\DeviceGX2003_E.gif")

        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceSmall, _
                Application.StartupPath & "\bmp\Cradle_E.gif")

        ''#############Fail
        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceSmall, _
                Application.StartupPath & "\bmp\DeviceGX2001_F.gif")

        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceSmall, _
                Application.StartupPath & "\bmp\DeviceGX2003_F.gif")

        ''############GX2009
        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceSmall, _
                Application.StartupPath & "\bmp\DeviceGX2009_0.gif")

        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceSmall, _
                Application.StartupPath & "\bmp\DeviceGX2009_1.gif")

        ''#############Fail
        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceSmall, _
                Application.StartupPath & "\bmp\DeviceGX2009_F.gif")

        ''#############Error
        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceSmall, _
                Application.StartupPath & "\bmp\DeviceGX2009_E.gif")

        ' Large
        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceLarge, _
                Application.StartupPath & "\bmp\DeviceGX2001_0.gif")

        ' The large list is filled in exactly the same order as the small one, so an item's image
        ' index points to the same picture whichever list the view uses.
        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceLarge, _
                Application.StartupPath & "\bmp\DeviceGX2001_1.gif")

        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceLarge, _
                Application.StartupPath & "\bmp\DeviceGX2003_0.gif")

        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceLarge, _
                Application.StartupPath & "\bmp\DeviceGX2003_1.gif")

        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceLarge, _
                Application.StartupPath & "\bmp\Cradle.gif")

        ''#############Error
        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceLarge, _
                Application.StartupPath & "\bmp\DeviceGX2001_E.gif")

        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceLarge, _
                Application.StartupPath & "\bmp\DeviceGX2003_E.gif")

        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceLarge, _
                Application.StartupPath & "\bmp\Cradle_E.gif")

        ''#############Fail
        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceLarge, _
                Application.StartupPath & "\bmp\DeviceGX2001_F.gif")

        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceLarge, _
                Application.StartupPath & "\bmp\DeviceGX2003_F.gif")

        ''############GX2009
        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceLarge, _
                Application.StartupPath & "\bmp\DeviceGX2009_0.gif")

        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceLarge, _
                Application.StartupPath & "\bmp\DeviceGX2009_1.gif")

        ''#############Fail
        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceLarge, _
                Application.StartupPath & "\bmp\DeviceGX2009_F.gif")

        ''#############Error
        g_ClsOther.AddBmpToImageList( _
                Me.ilsDeviceLarge, _
                Application.StartupPath & "\bmp\DeviceGX2009_E.gif")

        ' lvwDevice sorts its items through this comparer; the instance is kept in m_Comp so other
        ' code can reach the same sorter.
        m_Comp = New General.Comparer()
        Me.lvwDevice.ListViewItemSorter = m_Comp

        ' On every start, rows with SEND_NO = -1 are removed inside a transaction, and the
        ' connection is closed before the device list is refreshed.
        conn = New General.OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
        conn.BeginTrans()
        conn.ExecuteSql("DELETE FROM T_DEVICE WHERE SEND_NO = -1 ")
        conn.CommitTrans()

        conn.Disconnect()
        conn = Nothing

        ' The cradle arrays are indexed from 0, so the loop runs 1 To CradleCount and uses Signal
        ' - 1. For example, CradleCount 4 resets indexes 0 to 3, and CradleCount 0 resets nothing.
        For Signal = 1 To g_Stations.ItemFromAddress(1).CradleCount
            g_Stations.ItemFromAddress(1).CradleErrorCount(Signal - 1) = 0
            g_Stations.ItemFromAddress(1).CradleStatus(Signal - 1) = BaseStation.EnumStatus.STS_NORMAL
        Next

        RefreshDeviceList()

        Status = EnumStatus.STANDBY
        lblPort.Text = g_Setting.Port
        SetPortSignal = False

        ' Each button follows its own setting, but chkAuto needs both bump and calibration. For
        ' example, CanBumpTest True and CanCalibration False gives Not True Or Not False = True,
        ' so the box is disabled and also unchecked.
        g_MainForm.btnSolenoids.Enabled = g_Setting.CanSolenoidSetting
        g_MainForm.btnCylinders.Enabled = g_Setting.CanCylinderSetting
        g_MainForm.btnBump.Enabled = g_Setting.CanBumpTest
        g_MainForm.btnCalibration.Enabled = g_Setting.CanCalibration
        If Not g_Setting.CanBumpTest Or Not g_Setting.CanCalibration Then
            g_MainForm.chkAuto.Enabled = False
            g_MainForm.chkAuto.Checked = False
        Else
            g_MainForm.chkAuto.Enabled = True
        End If

        Me.tmrStatusTime.Enabled = True
        ' m_Polling is set before Start, so the thread's first pass already sees it True.
        Me.m_Polling = True
        Me.m_PollingThread = New System.Threading.Thread(AddressOf Me.Polling)
        ' As a background thread, the polling loop does not keep the process running once the
        ' foreground threads end.
        Me.m_PollingThread.IsBackground = True
        Me.m_PollingThread.Name = "Polling"
        Me.m_PollingThread.Start()
    End Sub

    ''' <summary>
    ''' After a 3-second delay, the first CradleCheck runs at once because time starts at Now. Each
    ''' check then sets the next due time InquiryInterval seconds ahead. The loop wakes once a
    ''' second, so with an interval of 10 a check falls due 10 seconds later and runs on the first
    ''' pass at or after that moment. m_PollingThreadCommand records which step the thread has just
    ''' entered.
    ''' </summary>
    Private Sub Polling()
        System.Threading.Thread.Sleep(3000)
        Dim time As Date = Now
        Dim fHaveStandby As Boolean
        Dim fHaveBump As Boolean
        Dim fHaveCalibration As Boolean
        Do While True
            Try
                If Me.m_Polling And Now >= time Then
                    Me.m_PollingThreadCommand = "CradleCheck"
                    Me.CradleCheck()
                    time = Now.AddSeconds(g_Setting.InquiryInterval)
                End If

                ' Every device of station address 1 is scanned, and only the flags set here decide
                ' whether an automatic run starts.
                If Me.m_Polling And Me.m_EnableAutoProcess Then
                    fHaveStandby = False
                    fHaveBump = False
                    fHaveCalibration = False

                    Dim deviceTemp As BaseDevice

                    For Each deviceTemp In g_Stations.ItemFromAddress(1).Devices
                        Select Case deviceTemp.Status
                            Case BaseDevice.EnumStatus.Standby
                                fHaveStandby = True
                                Exit Select
                            Case BaseDevice.EnumStatus.BumpFail
                                fHaveStandby = True
                                Exit Select
                            Case BaseDevice.EnumStatus.CalibrationFail
                                fHaveStandby = True
                                Exit Select
                            Case BaseDevice.EnumStatus.BumpStandby
                                fHaveBump = True
                                Exit Select
                            Case BaseDevice.EnumStatus.CalibrationStandby
                                fHaveCalibration = True
                                Exit Select
                        End Select
                    Next

                    ' The automatic run starts only when three things hold: no device is in
                    ' Standby, BumpFail or CalibrationFail; at least one is BumpStandby or
                    ' CalibrationStandby (set when due, CheckBumpAndCalibrationDate); and
                    ' m_AutoProcessTime has passed. Any other status does
                    ' not block it.
                    If Not (fHaveStandby OrElse (Not fHaveBump AndAlso Not fHaveCalibration) OrElse m_AutoProcessTime > Now) Then
                        ' The flag is cleared before the run starts, so later passes skip this
                        ' whole branch until something sets m_EnableAutoProcess True again.
                        Me.m_EnableAutoProcess = False
                        ' Bump takes priority. Calibration runs only when no device is in
                        ' BumpStandby.
                        If fHaveBump Then
                            Me.Status = EnumStatus.BUMP
                            Me.m_PollingThreadCommand = "ExecuteAutoBump"
                            Me.ExecuteAutoBump()
                        ElseIf fHaveCalibration Then
                            Me.Status = EnumStatus.CALIBRATION
                            Me.m_PollingThreadCommand = "ExecuteAutoCalibration"
                            Me.ExecuteAutoCalibration()
                        End If
                    End If

                End If

            Catch abortEx As ThreadAbortException

            Catch ex As Exception
                ' Any other failure is logged with its stack trace and reported in the log list,
                ' and the loop goes on. A ThreadAbortException caught above is raised again by the
                ' runtime at the end of its Catch, so an abort still ends the thread.
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                Dim message As String = g_ClsAppMessage.GetMessage("Message000")
                g_MainForm.WriteLogList(1, message)
            End Try
            ' Clearing m_Polling pauses the checks; only an abort ends the loop.
            System.Threading.Thread.Sleep(1000)
        Loop
    End Sub

    ''' <summary>
    ''' The prompt depends on whether the polling thread is still alive: Message031 with a warning
    ''' icon if it is, Message013 with a question icon if not. Cancel keeps the form open. OK aborts
    ''' the polling thread and the command thread, skipping any that are Nothing or already stopped.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim msgIcon As MessageBoxIcon
        Dim message As String
        Dim act_res As Integer

        Try
            If Not Me.m_PollingThread Is Nothing AndAlso Not Me.m_PollingThread.ThreadState = ThreadState.Stopped Then
                message = g_ClsAppMessage.GetMessage("Message031")
                msgIcon = MessageBoxIcon.Exclamation
            Else
                message = g_ClsAppMessage.GetMessage("Message013")
                msgIcon = MessageBoxIcon.Question
            End If
            act_res = MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OKCancel, msgIcon)
            ' act_res holds the dialog result as an Integer, and MsgBoxResult.Cancel has the same
            ' value, 2, as DialogResult.Cancel, so the comparison works.
            If act_res = MsgBoxResult.Cancel Then
                e.Cancel = True
            Else
                If Not Me.m_PollingThread Is Nothing AndAlso Not Me.m_PollingThread.ThreadState = ThreadState.Stopped Then
                    Me.m_PollingThread.Abort()
                End If
                If Not Me.m_CommandThread Is Nothing AndAlso Not Me.m_CommandThread.ThreadState = ThreadState.Stopped Then
                    Me.m_CommandThread.Abort()
                End If
            End If
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            message = g_ClsAppMessage.GetMessage("Message000")
            WriteLogList(1, message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the current date and time in the general ("G") format on each tick and handles two
    ''' timed jobs. Errors go to the application log and the log list, so the timer keeps running.
    ''' </summary>
    Private Sub tmrStatusTime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStatusTime.Tick
        Dim str_Text As String
        Dim ret As Integer

        Try
            lblDateTime.Text = Format(Now, "G")

            ' Only the day of the month is compared. When it differs from m_Day, the solenoid
            ' signal and the device list are refreshed once and m_Day is updated, so the next tick
            ' on the same day does nothing.
            If DateAndTime.Day(Now) <> m_Day Then
                Call RefreshSolenoidSignal()

                m_Day = DateAndTime.Day(Now)
                Call RefreshDeviceList()
            End If

            ' #1/1/1900# marks g_LastSendTime as unset. Once a real time has passed, the cradle
            ' timeouts are written on every tick for as long as g_LastSendTime stays in the past,
            ' because this method never changes it; the return code is not checked.
            If g_LastSendTime <> #1/1/1900# Then
                If g_LastSendTime < Now Then
                    ret = g_Stations.ItemFromAddress(1).CradleTimeoutAControlWrite(g_Setting.CradleTimeOutA, g_Setting.CradleTimeOutB)
                    Debug.WriteLine("wake up")
                End If
            End If

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            str_Text = g_ClsAppMessage.GetMessage("Message000")
            WriteLogList(1, str_Text)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Powers off and removes devices that have IsAutoPowerOff set and are in one of seven settled
    ''' states: Standby, or success, fail or error after a bump or calibration. The SyncLock on
    ''' m_LockBGProcess keeps this from overlapping other code that locks the same object.
    ''' </summary>
    Private Sub PowerOffDevice()
        SyncLock m_LockBGProcess
            Dim str_Text As String
            Dim device As BaseDevice
            Dim fHasPowerOffDevice As Boolean
            Dim i As Integer
            Dim ret As Integer

            Try
                fHasPowerOffDevice = False
                ' The loop counts down because RemoveByID shrinks the collection during the loop.
                ' For example, with three devices, removing index 2 and then 1 leaves index 0
                ' still valid, whereas counting up would skip the item that moves into a removed
                ' slot.
                For i = g_Stations.ItemFromAddress(1).Devices.Count - 1 To 0 Step -1
                    device = g_Stations.ItemFromAddress(1).Devices(i)
                    If device.IsAutoPowerOff Then
                        If device.Status = BaseDevice.EnumStatus.Standby Or _
                                device.Status = BaseDevice.EnumStatus.BumpSuccess Or _
                                device.Status = BaseDevice.EnumStatus.BumpFail Or _
                                device.Status = BaseDevice.EnumStatus.BumpError Or _
                                device.Status = BaseDevice.EnumStatus.CalibrationSuccess Or _
                                device.Status = BaseDevice.EnumStatus.CalibrationFail Or _
                                device.Status = BaseDevice.EnumStatus.CalibrationError Then
                            ret = device.PowerOffWrite
                            ' A nonzero return means the power-off failed: Message061 is logged
                            ' and the device stays in the list. On success, Message569 is logged
                            ' with the serial number and the device is removed.
                            If ret <> 0 Then
                                str_Text = g_ClsAppMessage.GetMessage("Message061")
                                WriteLogList(1, str_Text)
                            Else
                                str_Text = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message569"), _
                                                    device.SerialNo, _
                                                    "", _
                                                    "")

                                WriteLogList(1, str_Text)

                                g_Stations.ItemFromAddress(1).Devices.RemoveByID(device.ID)
                                device = Nothing
                                fHasPowerOffDevice = True
                            End If
                        End If
                    End If
                Next

                ' The list is redrawn once after the loop, and only if at least one device was
                ' removed.
                If fHasPowerOffDevice Then
                    RefreshDeviceList()
                End If

            Catch abortEx As Threading.ThreadAbortException
            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                str_Text = g_ClsAppMessage.GetMessage("Message000")
                WriteLogList(1, str_Text)
            Finally

            End Try
        End SyncLock
    End Sub

#End Region

#Region "Button Click"
    ''' <summary>
    ''' Asks for confirmation with Message572 and calls StopThread_ only when the user chooses OK.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim message As String = g_ClsAppMessage.GetMessage("Message572")
        Dim msgIcon As MessageBoxIcon = MessageBoxIcon.Exclamation
        Dim act_res As Integer = MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OKCancel, msgIcon)

        If act_res = MsgBoxResult.Cancel Then Exit Sub
        StopThread_()
    End Sub

    ''' <summary>
    ''' Opens the solenoid settings screen. At most one waiting form and one frmSolenoid are owned
    ''' by this form at a time: a second click while the waiting form exists just activates it, and
    ''' an existing frmSolenoid is shown again instead of a new one.
    ''' </summary>
    Private Sub btnSolenoids_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSolenoids.Click
        Dim new_form As Form
        Dim wait_form As Form
        Dim exist_form As Form
        Dim str_Text As String

        Try
            Cursor.Current = Cursors.WaitCursor

            wait_form = New frmWaiting
            exist_form = g_ClsOther.GetOwnedFormByType(Me, wait_form.GetType())
            If exist_form Is Nothing Then
                Call AddOwnedForm(wait_form)
                wait_form.Show()
            Else
                wait_form.Dispose()
                wait_form = Nothing
                exist_form.Activate()
                Exit Sub
            End If
            ' PollingEnable(False) is retried until it returns 0. Between tries, the 10 ms sleep
            ' plus DoEvents keeps the UI thread pumping messages so the waiting form stays
            ' responsive.
            While PollingEnable(False) <> 0
                System.Threading.Thread.Sleep(10)
                System.Windows.Forms.Application.DoEvents()
            End While
            wait_form.Dispose()
            wait_form = Nothing

            new_form = New frmSolenoid
            exist_form = g_ClsOther.GetOwnedFormByType(Me, new_form.GetType())
            If exist_form Is Nothing Then
                Call AddOwnedForm(new_form)
                new_form.Show()
            Else
                ' The new instance was only needed to get its type for the lookup, so it is
                ' disposed. A minimized window is restored, and any other window is activated.
                new_form.Dispose()
                new_form = Nothing
                exist_form.Visible = True
                If exist_form.WindowState = FormWindowState.Minimized Then
                    exist_form.WindowState = FormWindowState.Normal
                Else
                    exist_form.Activate()
                End If
            End If
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            str_Text = g_ClsAppMessage.GetMessage("Message000")
            Call MessageBox.Show(str_Text, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the cylinder settings screen with the same sequence as btnSolenoids_Click: a single
    ''' waiting form, waiting until PollingEnable(False) returns 0, then showing or reusing one
    ''' frmCylinder.
    ''' </summary>
    Private Sub btnCylinders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCylinders.Click
        Dim new_form As Form
        Dim wait_form As Form
        Dim exist_form As Form
        Dim str_Text As String

        Try
            Cursor.Current = Cursors.WaitCursor

            wait_form = New frmWaiting
            exist_form = g_ClsOther.GetOwnedFormByType(Me, wait_form.GetType())
            If exist_form Is Nothing Then
                Call AddOwnedForm(wait_form)
                wait_form.Show()
            Else
                wait_form.Dispose()
                wait_form = Nothing
                exist_form.Activate()
                Exit Sub
            End If
            ' The wait goes on until PollingEnable(False) returns 0, so the cylinder screen never
            ' opens while polling is still enabled.
            While PollingEnable(False) <> 0
                System.Threading.Thread.Sleep(10)
                System.Windows.Forms.Application.DoEvents()
            End While
            wait_form.Dispose()
            wait_form = Nothing

            new_form = New frmCylinder
            exist_form = g_ClsOther.GetOwnedFormByType(Me, new_form.GetType())
            If exist_form Is Nothing Then
                Call AddOwnedForm(new_form)
                new_form.Show()
            Else
                new_form.Dispose()
                new_form = Nothing
                exist_form.Visible = True
                If exist_form.WindowState = FormWindowState.Minimized Then
                    exist_form.WindowState = FormWindowState.Normal
                Else
                    exist_form.Activate()
                End If
            End If
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            str_Text = g_ClsAppMessage.GetMessage("Message000")
            Call MessageBox.Show(str_Text, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

#End Region

End Class
