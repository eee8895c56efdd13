' The main window's button, view-option and log-list handlers for the calibration station. The
' configuration handler pauses the background polling, shows a waiting screen, asks for a password
' and opens the settings dialog. It then applies changed settings to the device list, the devices
' and the solenoid display, and turns polling back on. The log handler reuses one owned log
' window. RefreshDeviceList lets any thread update the device list by moving the work to the UI
' thread.
#Region " Imports "

Imports System.Windows.Forms
Imports System.Threading
Imports CalibrationStation.General
Imports CalibrationStation.Instruments
Imports CalibrationStation.Formula
Imports CalibrationStation.Station
Imports System.IO.Ports
#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Event "
    Private Sub btnConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfig.Click
        Try
            Dim strMsg As String

            '' If any form is still opened and owned by this form, then alert the current form cannot be closed
            If Me.OwnedForms.GetUpperBound(0) >= 0 Then
                ' For an empty OwnedForms array GetUpperBound(0) is -1, so the dialog opens only
                ' when this window owns no form at all.
                strMsg = g_ClsAppMessage.GetMessage("Message040")
                MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            Cursor.Current = Cursors.WaitCursor


            '' Check previous waiting screen was displayed or not
            Dim frmWaiting As Form
            Dim frm As Form
            frmWaiting = New frmWaiting
            ' When a form of the waiting screen's type is already owned, the new instance is
            ' thrown away and the existing one is brought forward. Nothing further runs, so
            ' polling is never paused on that path.
            frm = g_ClsOther.GetOwnedFormByType(Me, frmWaiting.GetType)
            If frm Is Nothing Then
                '' If not --> Display it
                Me.AddOwnedForm(frmWaiting)
                frmWaiting.Show()
            Else
                '' If yes --> Return
                frmWaiting.Dispose()
                frmWaiting = Nothing
                frm.Activate()
                Exit Sub
            End If


            ' Paints the main window and the waiting screen before the blocking loop below starts.
            Me.Refresh()

            '' To wait background job stop
            '' Polling Service
            While PollingEnable(False) <> 0
                ' PollingEnable(False) is called again until it returns 0. DoEvents keeps the UI,
                ' including the waiting screen, responsive while the background job winds down.
                Thread.Sleep(10)
                Application.DoEvents()
            End While

            frmWaiting.Dispose()
            frmWaiting = Nothing

            Dim frmPassword As frmPassword
            frmPassword = New frmPassword

            Dim dResult As DialogResult
            dResult = frmPassword.ShowDialog()

            ' Every exit after the polling loop calls PollingEnable(True): this cancel path, the
            ' normal end and the Catch block.
            If dResult = Windows.Forms.DialogResult.Cancel Then
                PollingEnable(True)
                Exit Sub
            End If

            Dim bCheck2ConfigReadOnly As Boolean
            ' A Yes result opens the configuration read-only. Any other result that is not Cancel,
            ' such as OK, opens it editable.
            If dResult = Windows.Forms.DialogResult.Yes Then
                bCheck2ConfigReadOnly = True
            Else
                bCheck2ConfigReadOnly = False
            End If

            frmPassword.Dispose()

            Dim current_Port As String = g_Setting.Port
            ' This snapshot lets the OK branch tell whether the auto power-off wait was changed in
            ' the dialog.
            Dim currentWaitingTimeForAutoPowerOff As Integer = g_Setting.WaitingTimeForAutoPowerOff

            Dim frmConfig As frmConfig
            frmConfig = New frmConfig(bCheck2ConfigReadOnly)
            Me.AddOwnedForm(frmConfig)

            If frmConfig.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Runs only on OK, so a cancelled configuration leaves the list, the devices and
                ' the solenoid display as they were.
                RefreshDeviceList()

                If currentWaitingTimeForAutoPowerOff <> g_Setting.WaitingTimeForAutoPowerOff Then
                    Dim bd As BaseDevice
                    For Each bd In g_Stations.ItemFromAddress(1).Devices
                        ' Resets each device of the station at address 1 to the new wait. For
                        ' example, a value of 300 gives every device a power-off time 300 seconds
                        ' from now.
                        bd.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                    Next
                End If

                Me.RefreshSolenoidSignal()
            End If

            frmConfig.Dispose()

            PollingEnable(True)

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            Dim strMsg As String
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            PollingEnable(True)
        End Try
    End Sub

    Private Sub btnViewLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewLogs.Click
        Try
            ''Display log 
            Cursor.Current = Cursors.WaitCursor

            Dim blnFound As Boolean = False
            Dim tForms() As Form = g_MainForm.OwnedForms
            Dim i As Integer
            ' An empty array has upper bound -1, so the loop is skipped and a new log form is
            ' created.
            For i = 0 To tForms.GetUpperBound(0)
                If TypeOf (tForms(i)) Is frmLog Then
                    blnFound = True
                    Exit For
                End If
            Next

            ''If the log screen is not opened
            ''Create log screen and displayes
            If blnFound = False Then
                Dim ofrmLog As New CalibrationStation.frmLog(frmLog.enumWhereFrom.MAIN, "")
                g_MainForm.AddOwnedForm(CType(ofrmLog, Form))
                ofrmLog.Show()
            Else
                ' Exit For leaves i on the index of the found log form.
                Dim p_ofrmLog As frmLog = CType(tForms(i), frmLog)
                p_ofrmLog.whereFrom = frmLog.enumWhereFrom.MAIN
                p_ofrmLog.SerialNo = ""
                ' Resets the reused form to the same state a new form gets from its constructor:
                ' opened from MAIN with an empty serial number.
                p_ofrmLog.initialView()
                p_ofrmLog.Visible = True
                'bring log form to front
                If p_ofrmLog.WindowState = FormWindowState.Minimized Then
                    p_ofrmLog.WindowState = FormWindowState.Normal
                Else
                    p_ofrmLog.Activate()
                End If
            End If
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            Dim strMsg As String
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub rdoLargeIcon_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoLargeIcon.CheckedChanged
        ' sender is late-bound here, so Checked is resolved at run time. Printing is only allowed
        ' in the details view.
        If sender.Checked = True Then
            lvwDevice.View = View.LargeIcon
            btnPrint.Enabled = False
        End If
    End Sub

    Private Sub rdoDetails_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoDetails.CheckedChanged
        If sender.Checked = True Then
            btnPrint.Enabled = True

            lvwDevice.BeginUpdate()

            lvwDevice.View = View.Details

            '' Set the first column width = 0
            lvwDevice.Columns(0).Width = 0

            Dim i As Short
            For i = 1 To lvwDevice.Columns.Count - 1
                ' A width of -2 sizes each column to fit its header text.
                lvwDevice.Columns(i).Width = -2
            Next

            Dim bHasOxyAlarm As Boolean = False
            For i = 0 To lvwDevice.Items.Count - 1
                ' The oxygen alarm column is hidden when every row shows "-". For example, three
                ' rows that all read "-" leave bHasOxyAlarm False and set the width to 0.
                If lvwDevice.Items(i).SubItems(chdOxyAlarm.Index).Text <> "-" Then
                    bHasOxyAlarm = True
                    Exit For
                End If
            Next

            If bHasOxyAlarm = False Then
                lvwDevice.Columns(chdOxyAlarm.Index).Width = 0
            End If

            ' BeginUpdate and EndUpdate wrap the width changes so the list redraws once.
            lvwDevice.EndUpdate()
        End If

    End Sub

    Private Sub chkConnectedDevice_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConnectedDevice.CheckedChanged
        ' Rebuilds the list so the checkbox's filter takes effect.
        RefreshDeviceList()
    End Sub

    Private Sub lstLog_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstLog.DoubleClick
        MessageBox.Show(CStr(lstLog.SelectedItem), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
#End Region

#Region " Method "

    Public Sub RefreshDeviceList()
        If Me.InvokeRequired = True Then

            ' Invoke runs RefreshDeviceList_ synchronously on the UI thread, so callers on other
            ' threads return only after the list is rebuilt.
            Me.Invoke(New DelegateNone(AddressOf RefreshDeviceList_))
        Else
            RefreshDeviceList_()
        End If
    End Sub

#If STUBS Then
    ''' <summary>
    ''' Mono adds a message box to the owned forms of the window it is shown over and leaves it
    ''' there once closed; on Windows a message box is never an owned form.
    ''' </summary>
    Public Shadows ReadOnly Property OwnedForms() As Form()
        Get
            ' Keeps owned forms that are visible or whose type is declared in this application's
            ' assembly. An invisible form from another assembly is left out, so it cannot block
            ' the configuration check.
            Return Array.FindAll(MyBase.OwnedForms, Function(f) f.Visible OrElse f.GetType().Assembly Is GetType(frmMain).Assembly)
        End Get
    End Property
#End If
#End Region

End Class
