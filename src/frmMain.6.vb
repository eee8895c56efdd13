' Keeps the main form's device list, solenoid signal lamps and device actions in step with the
' connected station and the database. Status refresh is marshalled onto the UI thread, then
' rebuilds each list row's caption from the live device or from the cradle state on station
' address 1. The solenoid lamps and the delete action read and write the database through
' OleDbCon, disconnecting in Finally. Opening, deleting and downloading all act on the list's
' selected rows. Delete and download must stop polling before touching devices; delete turns
' polling back on when it finishes, and download hands the work to a background thread.
Option Strict Off
Option Explicit On

Imports CalibrationStation.General
Imports System.Threading
Imports System.Runtime.InteropServices

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Control Definition"
#End Region

    Public Sub RefreshDeviceListStatus()
        ' Invoke is synchronous, so a worker thread that calls this waits until the UI thread has
        ' finished updating the list.
        If InvokeRequired Then
            Invoke(New DelegateNone(AddressOf RefreshDeviceListStatus_))
        Else
            RefreshDeviceListStatus_()
        End If
    End Sub
    ''' <summary>
    ''' For each row, the serial number is looked up among the devices of station 1. A connected
    ''' device supplies its own status; otherwise the cradle state for the row's board number is
    ''' shown.
    ''' </summary>
    Public Sub RefreshDeviceListStatus_()
        Try
            ' BeginUpdate stops repainting while rows change; the Catch block also calls EndUpdate
            ' so the list is not left frozen after an error.
            lvwDevice.BeginUpdate()

            Dim listItem As ListViewItem

            For Each listItem In lvwDevice.Items
                Dim strSN As String
                Dim strBoardNo As String
                Dim objDevice As BaseDevice
                Dim strStatusStr As String

                strSN = listItem.SubItems(chdSerialNo.Index).Text
                strBoardNo = listItem.SubItems(chdCradleChannel.Index).Text

                objDevice = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(strSN)
                If Not objDevice Is Nothing Then
                    strStatusStr = GetStatusStr(objDevice.Status)
                    listItem.SubItems(chdStatus.Index).Text = strStatusStr
                    ' The first column shows board, status and serial on two lines, e.g. board
                    ' "3", status "" and serial "ABC" give "[3] " then "ABC" on the next line.
                    listItem.SubItems(0).Text = "[" & strBoardNo & "] " & strStatusStr & "" & vbCrLf & strSN
                Else
                    ' Rows with no connected device and a non-numeric board text are left
                    ' unchanged, because the cradle lookups below take the board number.
                    If IsNumeric(strBoardNo) Then
                        strStatusStr = GetCradleStr(g_Stations.ItemFromAddress(1).CradleErrString(strBoardNo))
                        listItem.SubItems(chdStatus.Index).Text = strStatusStr

                        strSN = g_Stations.ItemFromAddress(1).CradleSerialNo(strBoardNo)
                        ' An empty cradle serial means nothing is reported in that slot, so only
                        ' the board and status are shown, without a second line.
                        If strSN = "" Then
                            listItem.SubItems(0).Text = "[" & strBoardNo & "] " & strStatusStr
                        Else
                            listItem.SubItems(0).Text = _
                                "[" & strBoardNo & "] " & strStatusStr & "" & vbCrLf & strSN
                        End If
                    End If
                End If
            Next

            ' A width of -2 makes the ListView size the column to fit both header and content, so
            ' longer status texts stay visible.
            lvwDevice.Columns(chdStatus.Index).Width = -2
            lvwDevice.EndUpdate()
            lvwDevice.Refresh()
        Catch ex As Exception
            lvwDevice.EndUpdate()
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim strMessage As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Maps a device status to its message text. Standby and any value not listed give "", so an
    ''' idle device shows no status text.
    ''' </summary>
    Private Function GetStatusStr(ByVal stsCode As BaseDevice.EnumStatus) As String
        Select Case stsCode
            Case BaseDevice.EnumStatus.Standby
                GetStatusStr = ""
            Case BaseDevice.EnumStatus.BumpStandby
                GetStatusStr = g_ClsAppMessage.GetMessage("String171")
            Case BaseDevice.EnumStatus.BumpProcess
                GetStatusStr = g_ClsAppMessage.GetMessage("String172")
            Case BaseDevice.EnumStatus.BumpEnd
                GetStatusStr = g_ClsAppMessage.GetMessage("String173")
            Case BaseDevice.EnumStatus.CalibrationStandby
                GetStatusStr = g_ClsAppMessage.GetMessage("String174")
            Case BaseDevice.EnumStatus.ClearLogs
                GetStatusStr = g_ClsAppMessage.GetMessage("String178")
            Case BaseDevice.EnumStatus.Timeout
                GetStatusStr = g_ClsAppMessage.GetMessage("String169")
            Case BaseDevice.EnumStatus.CalibrationProcess
                GetStatusStr = g_ClsAppMessage.GetMessage("String175")
            Case BaseDevice.EnumStatus.CalibrationInterrupt
                GetStatusStr = g_ClsAppMessage.GetMessage("String176")
            Case BaseDevice.EnumStatus.CalibrationEnd
                GetStatusStr = g_ClsAppMessage.GetMessage("String177")
            Case BaseDevice.EnumStatus.Download
                GetStatusStr = g_ClsAppMessage.GetMessage("String179")
            Case BaseDevice.EnumStatus.GasOn
                GetStatusStr = g_ClsAppMessage.GetMessage("String170")
            Case BaseDevice.EnumStatus.Bump
                GetStatusStr = g_ClsAppMessage.GetMessage("String168")
            Case BaseDevice.EnumStatus.Calibration
                GetStatusStr = g_ClsAppMessage.GetMessage("String166")
            Case BaseDevice.EnumStatus.CalibrationStandbyFail
                GetStatusStr = g_ClsAppMessage.GetMessage("String165")
            Case Else
                GetStatusStr = ""
        End Select
    End Function


    ''' <summary>
    ''' Only DuplicateSerialNo yields text. Every other value gives "".
    ''' </summary>
    Private Function GetCradleStr(ByVal stsCode As BaseStation.EnumErrString) As String
        Select Case stsCode
            Case BaseStation.EnumErrString.Standby
                GetCradleStr = ""
            Case BaseStation.EnumErrString.DuplicateSerialNo
                GetCradleStr = g_ClsAppMessage.GetMessage("String167")
            Case Else
                GetCradleStr = ""
        End Select
    End Function

    ''' <summary>
    ''' Each row joins a solenoid to the cylinder it is fitted with. The row sets the tooltip and
    ''' lamp colour of the matching signal control and label on pnlSolenoidSignal.
    ''' </summary>
    Public Sub RefreshSolenoidSignal()

        Dim objOleDbCon As OleDbCon = Nothing
        Dim strMessage As String

        Try
            ' This reads from g_SysDataLocation, while DeleteDevice uses g_Setting.DataLocation.
            objOleDbCon = New OleDbCon(g_SysDataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, _
                    10)

            Dim strSQL As String
            strSQL = "SELECT TS.SOLENOIDNO, TC.NAME, TC.EXPERATION"
            ' The RIGHT JOIN keeps every solenoid, even one with no cylinder; its cylinder columns
            ' then come back as DBNull.
            strSQL = strSQL + " FROM T_CYLINDER AS TC" & _
                                    " RIGHT JOIN T_SOLENOID AS TS" & _
                                    " ON TC.CYLINDERNO = TS.CYLINDERNO"
            strSQL = strSQL + " ORDER BY TS.SOLENOIDNO"

            Dim dtrDataReader As OleDb.OleDbDataReader = objOleDbCon.SelectSql(strSQL)
            Dim strGasName As String

            Dim objSig As Signal
            Dim objLbl As Label

            Do While dtrDataReader.Read()

                ' Column 1 is the cylinder name. An empty or null name is replaced by the
                ' "String161" text, which the branch below treats as "no cylinder".
                strGasName = g_ClsStringHandler.DBNull2NullStr(dtrDataReader.GetValue(1))
                If strGasName = "" Then
                    strGasName = g_ClsAppMessage.GetMessage("String161")
                End If
                ' Controls are found by name built from the solenoid number, e.g. solenoid 2 gives
                ' "sigSolenoid2" and "lblSolenoid2".
                objSig = g_ClsOther.GetControlByName(pnlSolenoidSignal.Controls, _
                                                     "sigSolenoid" & dtrDataReader.GetValue(0))
                g_MainForm.ttpMain.SetToolTip(objSig, strGasName)


                objLbl = g_ClsOther.GetControlByName(pnlSolenoidSignal.Controls, _
                                                     "lblSolenoid" & dtrDataReader.GetValue(0))
                g_MainForm.ttpMain.SetToolTip(objLbl, strGasName)


                ' The branches are checked in order, so expiry wins over the near-expiry warning.
                ' With a notice period of 30 days, a date 10 days ahead gives ORANGE, and one 40
                ' days ahead gives GREEN for solenoid 1 or YELLOW for any other. A past date gives
                ' RED and writes a log entry.
                If strGasName = g_ClsAppMessage.GetMessage("String161") Then 'Or not in DB
                    objSig.Status = Signal.EnumSignal.OFF
                ElseIf dtrDataReader.GetValue(2) < Now Then
                    objSig.Status = Signal.EnumSignal.RED
                    ' The message gets the solenoid number minus one as its first argument.
                    WriteLogList(1, g_ClsStringHandler.FormatMessage( _
                        g_ClsAppMessage.GetMessage("Message051"), CStr(dtrDataReader.GetValue(0) - 1), "", ""))
                ElseIf dtrDataReader.GetValue(2) < Now.AddDays(g_Setting.CylinderWillExpireNotice) Then
                    objSig.Status = Signal.EnumSignal.ORANGE
                ElseIf dtrDataReader.GetValue(0) = 1 Then ' Air cylinder
                    objSig.Status = Signal.EnumSignal.GREEN
                Else ' Not out of date gas
                    objSig.Status = Signal.EnumSignal.YELLOW
                End If

            Loop
            dtrDataReader.Close()

            ' Exit Sub inside Try still runs the Finally block, so the connection is closed on
            ' both the normal and the error path.
            Exit Sub

        Catch ex As Exception

            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            strMessage = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub

        Finally
            If Not objOleDbCon Is Nothing Then
                objOleDbCon.Disconnect()
                objOleDbCon = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Handles both a double-click on the list and the Open menu item, and opens the selected
    ''' devices read-only.
    ''' </summary>
    Private Sub lvwDevice_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwDevice.DoubleClick, mniOpen.Click
        Try
            ShowDeviceForm(True)

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            Dim strMessage As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

    End Sub

    Private Sub lvwDevice_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwDevice.KeyDown
        Try
            ' Only a plain Enter opens the selection; Alt+Enter is ignored here.
            If e.KeyCode = Keys.Enter Then
                If e.Alt = False Then
                    ShowDeviceForm(True)
                End If
            End If

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            Dim strMessage As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Opens or brings forward one frmDevice per selected row. When IsReadOnly is False, each form
    ''' is switched to edit mode.
    ''' </summary>
    Private Sub ShowDeviceForm(ByVal IsReadOnly As Boolean)
        Try
            If lvwDevice.SelectedItems.Count = 0 Then Exit Sub

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            Dim lviItem As ListViewItem

            ' Rows marked "CRADLE" in sub-item 4 are skipped. So is any row whose extra sub-item,
            ' one past the column count, holds -1.
            For Each lviItem In lvwDevice.SelectedItems
                If lviItem.SubItems.Item(4).Text = "CRADLE" OrElse _
                    CInt(lviItem.SubItems.Item(lvwDevice.Columns.Count + 1).Text) = -1 Then
                    Continue For
                End If

                Dim strSNtext As String = lviItem.SubItems(chdSerialNo.Index).Text
                Dim objDevice As BaseDevice = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(strSNtext)

                ' The double negation reads as "the device is connected and its status is
                ' Download, ClearLogs, Bump or Calibration"; such busy devices get no form.
                If Not objDevice Is Nothing AndAlso _
                    Not (objDevice.Status <> BaseDevice.EnumStatus.Download And _
                    objDevice.Status <> BaseDevice.EnumStatus.ClearLogs And _
                    objDevice.Status <> BaseDevice.EnumStatus.Bump And _
                    objDevice.Status <> BaseDevice.EnumStatus.Calibration) Then

                    Continue For
                End If

                ' The sub-item at index Columns.Count lies past the visible columns and holds the
                ' number passed to frmDevice and ReloadDevice.
                Dim intDID As Integer = CInt(lviItem.SubItems.Item(lvwDevice.Columns.Count).Text)

                ' Reusing an existing form relies on every device form being registered with
                ' AddOwnedForm, since the lookup searches only OwnedForms.
                Dim objDeviceForm As frmDevice = GetDeviceFormBySerialNo(strSNtext)
                If objDeviceForm Is Nothing Then
                    objDeviceForm = New frmDevice(intDID)
                    AddOwnedForm(objDeviceForm)
                    objDeviceForm.Show()
                    If Not IsReadOnly Then objDeviceForm.ToEditMode()
                Else
                    objDeviceForm.Visible = True
                    ' A minimised form is restored; otherwise it is brought to the front with
                    ' Activate.
                    If objDeviceForm.WindowState = FormWindowState.Minimized Then
                        objDeviceForm.WindowState = FormWindowState.Normal
                    Else
                        objDeviceForm.Activate()
                    End If
                    If Not IsReadOnly Then
                        objDeviceForm.ToEditMode()
                        ' An already open form is reloaded only when opened for editing, so a
                        ' read-only reopen keeps its current contents.
                        objDeviceForm.ReloadDevice(intDID)
                    End If
                End If
            Next

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            Dim strMessage As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first owned frmDevice whose header serial text equals serialNo exactly, or
    ''' Nothing when none matches.
    ''' </summary>
    Public Function GetDeviceFormBySerialNo(ByVal serialNo As String) As frmDevice
        For Each frmChild As Form In OwnedForms
            If TypeOf frmChild Is frmDevice AndAlso CType(frmChild, frmDevice).txtHeaderSerialNo.Text = serialNo Then
                Return frmChild
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Removes the stored records of the selected devices from every log and device table in one
    ''' transaction. It then deletes the trend files that getTrendFolder reports.
    ''' </summary>
    Private Sub DeleteDevice()
        ' These checks run before the Try. An early exit here therefore skips the Finally that
        ' re-enables polling, which is correct because polling was not stopped.
        If Status <> EnumStatus.STANDBY And Status <> EnumStatus.POLLING_STOPPED Then Exit Sub
        If checkStatus(BaseDevice.EnumStatus.Download) Then Exit Sub
        ' PollingEnable(False) must return 0 for polling to count as stopped; from here on, every
        ' exit path passes through Finally, which calls PollingEnable(True).
        If Not g_MainForm.PollingEnable(False) = 0 Then Exit Sub

        Dim strFolder() As String = Nothing
        Dim objOleDbCon As OleDbCon = Nothing

        Try
            Dim strMessage As String

            If lvwDevice.SelectedItems.Count = 0 Then
                strMessage = g_ClsAppMessage.GetMessage("Message044")
                MessageBox.Show(strMessage, Application.ProductName, _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Dim strSQL As String = ""
            Dim frmPassword As frmPassword
            Dim dlgResult As DialogResult
            Dim blnNeedPw As Boolean

            frmPassword = New frmPassword
            ' Cancel aborts the delete; Yes and any other result both continue.
            dlgResult = frmPassword.ShowDialog()
            If dlgResult = DialogResult.Cancel Then
                frmPassword.Dispose()
                Exit Sub
            ElseIf dlgResult = DialogResult.Yes Then
                blnNeedPw = True
            Else
                blnNeedPw = False
            End If
            frmPassword.Dispose()

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor


            objOleDbCon = New OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", _
                            1000, 10)


            Dim lviItem As ListViewItem
            Dim strSNtext As String
            Dim strDIDs As String = ""
            Dim strComma As String = ""

            For Each lviItem In lvwDevice.SelectedItems
                If Not lviItem.SubItems.Item(4).Text = "CRADLE" Then

                    strSNtext = lviItem.SubItems(chdSerialNo.Index).Text
                    ' A selected device that is still connected aborts the whole delete, even if
                    ' other selected rows would qualify.
                    If Not g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(strSNtext) Is Nothing Then
                        strMessage = g_ClsAppMessage.GetMessage("Message053")
                        MessageBox.Show(strMessage, Application.ProductName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If

                    ' Quotes in the serial are doubled before it goes into the SQL literal. Each
                    ' matching ID is appended to a comma list, e.g. IDs 3 and 7 give "3,7".
                    strSQL = "SELECT DISTINCT ID FROM T_DEVICE WHERE SERIAL_NO = '" & Replace(strSNtext, "'", "''") & "'"

                    Dim dtrDataReader As OleDb.OleDbDataReader = objOleDbCon.SelectSql(strSQL)

                    Do While dtrDataReader.Read()
                        strDIDs = strDIDs & strComma & dtrDataReader.GetValue(0)
                        strComma = ","
                    Loop
                    dtrDataReader.Close()

                End If
            Next


            ' No stored IDs means there is nothing to delete, so the user is not asked to confirm.
            If strDIDs = "" Then Exit Sub
            strMessage = g_ClsAppMessage.GetMessage("Message014")

            If MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) _
                    = DialogResult.Cancel Then Exit Sub


            ' All the deletes below run inside one transaction and are committed together at
            ' CommitTrans.
            objOleDbCon.BeginTrans()

            strSQL = "DELETE"
            strSQL = strSQL + " FROM T_DEVICE"
            strSQL = strSQL & " WHERE ID IN (" + strDIDs + ")"
            objOleDbCon.ExecuteSql(strSQL)

            strSQL = "DELETE"
            strSQL = strSQL + " FROM T_SENSOR"
            strSQL = strSQL & " WHERE ID IN (" + strDIDs + ")"
            objOleDbCon.ExecuteSql(strSQL)

            strSQL = "DELETE"
            strSQL = strSQL + " FROM T_CALLOG"
            strSQL = strSQL & " WHERE ID IN (" + strDIDs + ")"
            objOleDbCon.ExecuteSql(strSQL)

            strSQL = "DELETE"
            strSQL = strSQL + " FROM T_TESTLOG"
            strSQL = strSQL & " WHERE ID IN (" + strDIDs + ")"
            objOleDbCon.ExecuteSql(strSQL)

            strSQL = "DELETE"
            strSQL = strSQL + " FROM T_LOG_HEAD"
            strSQL = strSQL & " WHERE ID IN (" + strDIDs + ")"
            ' getTrendFolder gets the T_LOG_HEAD delete statement before that statement runs, and
            ' fills strFolder with the paths that are removed from disk after the commit.
            getTrendFolder(objOleDbCon, strSQL, strFolder)
            objOleDbCon.ExecuteSql(strSQL)


            strSQL = "DELETE"
            strSQL = strSQL + " FROM T_LOG"
            strSQL = strSQL & " WHERE ID IN (" + strDIDs + ")"
            objOleDbCon.ExecuteSql(strSQL)

            strSQL = "DELETE"
            strSQL = strSQL + " FROM T_EVENTLOG"
            strSQL = strSQL & " WHERE ID IN (" + strDIDs + ")"
            objOleDbCon.ExecuteSql(strSQL)

            objOleDbCon.CommitTrans()

            ' Files are deleted only after the commit succeeds. Each path is skipped when it is
            ' empty or when Dir cannot find it.
            If Not strFolder Is Nothing Then
                Dim intRow As Integer
                For intRow = 0 To strFolder.GetUpperBound(0)
                    If Not strFolder(intRow) = "" AndAlso _
                    Dir(strFolder(intRow)) <> "" Then Kill(strFolder(intRow))
                Next
            End If

            ' The list is rebuilt so the deleted devices disappear.
            RefreshDeviceList()

        Catch ex As Exception

            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            Dim strMessage As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub

        Finally

            If Not objOleDbCon Is Nothing Then
                objOleDbCon.Disconnect()
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            g_MainForm.PollingEnable(True)

        End Try

    End Sub

    ''' <summary>
    ''' Makes the ListView selection match each device's IsSelected flag, asks for confirmation,
    ''' stops polling, and then runs ExecDownload on a background thread.
    ''' </summary>
    Private Sub mniDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniDownload.Click
        Try
            Dim blnSelect As Boolean = False
            Dim item As ListViewItem
            Dim objDevice As BaseDevice
            For Each item In lvwDevice.Items
                objDevice = g_Stations.ItemFromAddress(1). _
                    Devices.ItemBySerialNo(item.SubItems(chdSerialNo.Index).Text)
                ' A selected row stays selected only if its device is connected and not in
                ' BumpStandby, CalibrationStandby or Download. Otherwise both the row and the
                ' device flag are cleared.
                If item.Selected Then
                    If Not objDevice Is Nothing Then
                        If objDevice.Status <> BaseDevice.EnumStatus.BumpStandby And _
                           objDevice.Status <> BaseDevice.EnumStatus.CalibrationStandby And _
                           objDevice.Status <> BaseDevice.EnumStatus.Download Then
                            blnSelect = True
                            objDevice.IsSelected = True
                        Else
                            item.Selected = False
                            objDevice.IsSelected = False
                        End If
                    Else
                        item.Selected = False
                    End If
                Else
                    If Not objDevice Is Nothing Then
                        objDevice.IsSelected = False
                    End If
                End If
            Next
            ' Nothing is done unless at least one selected device qualified.
            If blnSelect = False Then Exit Sub
            Dim strMessage As String = g_ClsAppMessage.GetMessage("Message586")
            If MessageBox.Show(strMessage, Application.ProductName, _
                       MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = _
                   DialogResult.Cancel Then
                Exit Sub
            End If
            Dim frmWait As frmWaiting = New frmWaiting()
            AddOwnedForm(frmWait)
            frmWait.Show()
            ' Waits until polling has stopped, sleeping 10 ms per try. DoEvents keeps the waiting
            ' form and the main window painting meanwhile.
            Do Until PollingEnable(False) = 0
                Thread.Sleep(10)
                Application.DoEvents()
            Loop
            frmWait.Dispose()
            m_CommandThread = New System.Threading.Thread(AddressOf ExecDownload)
            m_CommandThread.Name = "ExecDownload"
            ' As a background thread, ExecDownload does not keep the process alive when the
            ' application exits.
            m_CommandThread.IsBackground = True
            m_CommandThread.Start()

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            Dim strMessage As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

End Class
