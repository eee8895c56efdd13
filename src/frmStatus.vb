' Shows the outcome of the most recent bump test or calibration run for station 1 and lets the
' operator close the run. RefreshResult queries the log database for the latest run, merges
' failing sensor rows per cradle into lvwBump or lvwCal, and colors a status label red or green.
' tmrInverse then makes those labels blink. Each cradle that appears in the results is flagged in
' m_cradle. btnOK_Click later uses these flags to turn the cradle LEDs off, after it has stopped
' the run, waited for standby and paused polling. Activating a result row opens the log form on
' that device and date, and clicking a column header re-sorts the list.
Imports System.IO.Directory

Public Class frmStatus
    ''' <summary>
    ''' Comparer used by the sort handler. After Load it refers to the instance installed on lvwCal,
    ''' and its Sorter method builds the comparer for a clicked column.
    ''' </summary>
    Private m_Comp As CalibrationStation.General.Comparer = New CalibrationStation.General.Comparer
    ''' <summary>
    ''' One flag per cradle of station 1, indexed from zero. A flag is set when its cradle appears
    ''' in any result row, so btnOK_Click knows which cradle LEDs to switch off.
    ''' </summary>
    Private m_cradle() As Boolean

    Private Sub frmStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = g_Setting.Font
        Dim sz As Size

        ' Freezing the designed size as the minimum keeps the user from shrinking the window below
        ' its layout.
        sz.Width = Me.Width
        sz.Height = Me.Height
        Me.MinimumSize = sz

        ' Each list gets its own comparer, so their sort orders toggle independently. m_Comp ends
        ' up holding the one given to lvwCal.
        m_Comp = New CalibrationStation.General.Comparer
        Me.lvwBump.ListViewItemSorter = m_Comp

        m_Comp = New CalibrationStation.General.Comparer
        Me.lvwCal.ListViewItemSorter = m_Comp

        ' Each 800 ms tick runs tmrInverse_Tick, which swaps the label colors so the result labels
        ' blink.
        tmrInverse.Interval = 800
        tmrInverse.Enabled = True

        '선택되어 있는 Cradle을 구한다.
        ReDim m_cradle(g_Stations.ItemFromAddress(1).CradleCount - 1)
        ' Flags start cleared and only RefreshResult sets them.
        For i As Short = 1 To g_Stations.ItemFromAddress(1).CradleCount
            m_cradle(i - 1) = False
        Next
    End Sub

    ''' <summary>
    ''' Fills one result panel: ResultType 0 shows bump results and any other value shows
    ''' calibration results. Every call adds to m_cradle without clearing it. Errors are logged and
    ''' leave the list as far as it was filled.
    ''' </summary>
    Public Sub RefreshResult(ByVal ResultType As Short)
        '1. Calibration LogData에서 결과 List를 구성한다.
        '2. Bump LogData에서 결과 List를 구성한다.
        Dim Cradle As Short
        Dim ClsODBC As CalibrationStation.General.OleDbCon = Nothing
        Dim dR As OleDb.OleDbDataReader
        Dim SQL As String
        Dim item As ListViewItem = Nothing
        Dim TestDate As DateTime
        Dim Judge As Boolean
        Dim Result As String
        Dim UnitNo As String
        Dim UserID As String
        Dim Unit As String
        Dim strResult As String
        Dim strUnit As String

        Try
            ClsODBC = New CalibrationStation.General.OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)
            If ResultType = 0 Then      '[0. Bump Result]
                'JUDGE <> 1 인것만 조회한다.
                Me.pnlBump.Visible = True
                Me.lvwBump.BeginUpdate()
                ' The first SELECT returns per-sensor rows of the newest test (largest
                ' TEST_DATE_PC), joined to the sensor list for name and unit. The UNION adds
                ' device-level rows with SENSOR_NO 0, where TEST_RESULT fills the sensor column
                ' and the unit is empty.
                SQL = "SELECT"
                SQL &= " D.CRADLE, T.SERIAL_NO, D.USER, S.SENSOR, S.UNIT, T.JUDGE, T.TEST_DATE"
                SQL &= " FROM T_TESTLOG AS T, Q_SENSOR_L AS S, T_DEVICE AS D"
                SQL &= " WHERE T.TEST_DATE_PC = (SELECT MAX(TEST_DATE_PC) FROM T_TESTLOG) "
                SQL &= " AND T.SENSOR_NO = S.SENSOR_NO"
                SQL &= " AND T.ID = S.ID"
                SQL &= " AND T.SEND_NO = S.SEND_NO"
                SQL &= " AND T.ID = D.ID"
                SQL &= " AND T.SEND_NO = D.SEND_NO"
                SQL &= " UNION"
                SQL &= " SELECT "
                SQL &= " D.CRADLE, T.SERIAL_NO, D.USER, T.TEST_RESULT, '', T.JUDGE, T.TEST_DATE"
                SQL &= " FROM T_TESTLOG AS T, T_DEVICE AS D"
                SQL &= " WHERE T.TEST_DATE_PC = (SELECT MAX(TEST_DATE_PC) FROM T_TESTLOG) "
                SQL &= " AND T.SENSOR_NO = 0"
                SQL &= " AND T.ID = D.ID"
                SQL &= " AND T.SEND_NO = D.SEND_NO"
                ' Ordering by serial keeps the rows of one device adjacent. The cradle-change
                ' check below relies on this to merge them into one list item.
                SQL &= " ORDER BY T.SERIAL_NO, T.JUDGE DESC"
                dR = ClsODBC.SelectSql(SQL)
                Cradle = -1
                Do Until dR.Read() = False
                    Dim i As Short
                    ' Cradle numbers in the database start at 1. i is the zero-based index used
                    ' for m_cradle and shown in the first column. A cradle value outside the array
                    ' throws and ends the fill through the Catch.
                    i = CType(dR.GetValue(0) - 1, Short)
                    m_cradle(i) = True
                    UnitNo = CType(dR.GetValue(1), String)
                    UserID = CType(dR.GetValue(2), String)
                    Result = CType(dR.GetValue(3), String)
                    Unit = CType(dR.GetValue(4), String)
                    Judge = CType(dR.GetValue(5), Boolean)
                    TestDate = CType(dR.GetValue(6), DateTime)

                    ' An empty unit marks a device-level row: its result code is compared as text
                    ' with the EnumResult values to pick a message, and unknown codes read SYSTEM
                    ' ERROR. A sensor row shows as sensor(unit), e.g. CO and ppm give CO(ppm).
                    If g_ClsStringHandler.DBNull2NullStr(Unit) = "" Then
                        strResult = Result
                        Select Case strResult
                            Case CStr(General.EnumResult.INSUFFICIENT_FLOW)
                                strUnit = "INSUFFICIENT FLOW"
                            Case CStr(General.EnumResult.COMMUNICATION_ERROR)
                                strUnit = "COMMUNICATION ERROR"
                            Case CStr(General.EnumResult.ZERO_CALIBRATION_FAIL)
                                strUnit = "ZERO CALIBRATION FAIL"
                            Case Else
                                strUnit = "SYSTEM ERROR"
                        End Select
                    Else
                        strUnit = Result & "(" & Unit & ")"
                    End If

                    ' A new cradle starts a fresh item. Any rows already listed for that cradle
                    ' index, e.g. from an earlier refresh, are removed first, and a row is added
                    ' only for a failing judgement.
                    If i <> Cradle Then    'Add new Item
                        Dim x As Short = 0
                        ' x advances only when nothing is removed, because RemoveAt shifts the
                        ' following items down into slot x.
                        Do Until x > Me.lvwBump.Items.Count - 1
                            If CDbl(Me.lvwBump.Items(x).SubItems(0).Text) = i Then
                                Me.lvwBump.Items.RemoveAt(x)
                            Else
                                x += 1S
                            End If
                        Loop
                        If Judge = False Then
                            item = Me.lvwBump.Items.Add(CStr(i))
                            item.SubItems.Add(UnitNo)
                            item.SubItems.Add(UserID)
                            ' The date goes in at index 3 for now. The failure text inserted at 3
                            ' below pushes it to index 4, where lvw_ItemActivate reads it.
                            item.SubItems.Add(CType(TestDate, String))
                        End If
                    Else
                        ' A further failing row for the same cradle appends its text to the
                        ' existing failure text, e.g. CO(ppm) then H2S(ppm) become "CO(ppm),
                        ' H2S(ppm)". The old subitem is removed so that the insert below takes its
                        ' place.
                        If Judge = False Then
                            strUnit = item.SubItems(3).Text & ", " & strUnit
                            item.SubItems.Remove(item.SubItems(3))
                        End If
                    End If
                    If Judge = False Then
                        Dim subItm As ListViewItem.ListViewSubItem
                        subItm = New ListViewItem.ListViewSubItem
                        subItm.Text = strUnit
                        item.SubItems.Insert(3, subItm)
                    End If
                    ' Remembered so the next row can tell whether it continues this cradle.
                    Cradle = i
                Loop
                dR.Close()
                Me.lvwBump.EndUpdate()
                ' Width -2 sizes each column to fit both its header and its content.
                For i As Short = 0 To Me.lvwBump.Columns.Count - 1
                    Me.lvwBump.Columns(i).Width = -2
                Next
                ' A selected device whose status is a bump error or failure also turns the label
                ' red, even when no failing row was listed.
                Dim flag As Boolean = False
                For Each dev As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                    If dev.IsSelected = True Then
                        If dev.Status = BaseDevice.EnumStatus.BumpError Or dev.Status = BaseDevice.EnumStatus.BumpFail Then
                            flag = True
                        End If
                    End If
                Next
                ' When anything failed, the label is red with the failure message and the list is
                ' visible. Otherwise the label is green and the list is hidden.
                If Me.lvwBump.Items.Count > 0 Or flag = True Then
                    With Me.lblBump
                        .Text = g_ClsAppMessage.GetMessage("String178").ToUpper()
                        .ForeColor = SystemColors.HighlightText
                        .BackColor = Color.Red
                    End With
                    Me.lvwBump.Visible = True
                Else
                    With Me.lblBump
                        .Text = g_ClsAppMessage.GetMessage("String169").ToUpper()
                        .ForeColor = SystemColors.HighlightText
                        .BackColor = Color.LawnGreen
                    End With
                    Me.lvwBump.Visible = False
                End If
                ' The calibration hint belongs to lvwCal, so it is hidden while that list is not
                ' shown.
                If Me.lvwCal.Visible = False Then
                    Me.lblHintCal.Visible = False
                End If
            Else                        '[1. Calibration Result]
                'JUDGE <> 1 인것만 조회한다.
                Me.pnlCal.Visible = True
                Me.lvwCal.BeginUpdate()
                ' Same shape as the bump query but on T_CALLOG. The newest calibration is the
                ' largest CAL_DATE_PC among rows with a non-zero CAL_NO and a date other than the
                ' fixed literal, and AFTER_CAL fills the sensor column for device rows.
                SQL = "SELECT"
                SQL &= " D.CRADLE, C.SERIAL_NO, D.USER, S.SENSOR, S.UNIT, C.JUDGE, C.CAL_DATE_PC"
                SQL &= " FROM T_CALLOG AS C, Q_SENSOR_L AS S, T_DEVICE AS D"
                SQL &= " WHERE C.CAL_DATE_PC = (SELECT MAX(CAL_DATE_PC) FROM T_CALLOG WHERE CAL_NO <> 0 AND CAL_DATE_PC <> " & ClsODBC.Val2SqlStr(#12/31/9999#) & " ) "
                SQL &= " AND C.SENSOR_NO = S.SENSOR_NO"
                SQL &= " AND C.ID = S.ID"
                SQL &= " AND C.SEND_NO = S.SEND_NO"
                SQL &= " AND C.ID = D.ID"
                SQL &= " AND C.SEND_NO = D.SEND_NO"
                SQL &= " UNION"
                SQL &= " SELECT"
                SQL &= " D.CRADLE, C.SERIAL_NO, D.USER, C.AFTER_CAL, '', C.JUDGE, C.CAL_DATE_PC"
                SQL &= " FROM T_CALLOG AS C, T_DEVICE AS D"
                SQL &= " WHERE C.CAL_DATE_PC = (SELECT MAX(CAL_DATE_PC) FROM T_CALLOG WHERE CAL_NO <> 0 AND CAL_DATE_PC <> " & ClsODBC.Val2SqlStr(#12/31/9999#) & " ) "
                SQL &= " AND C.SENSOR_NO = 0"
                SQL &= " AND C.ID = D.ID"
                SQL &= " AND C.SEND_NO = D.SEND_NO"
                SQL &= " ORDER BY C.SERIAL_NO, C.JUDGE DESC"

                dR = ClsODBC.SelectSql(SQL)
                Cradle = -1
                Do Until dR.Read() = False
                    Dim i As Short
                    i = CType(dR.GetValue(0) - 1, Short)
                    m_cradle(i) = True
                    UnitNo = CType(dR.GetValue(1), String)
                    UserID = CType(dR.GetValue(2), String)
                    Result = CType(dR.GetValue(3), String)
                    Unit = CType(dR.GetValue(4), String)
                    Judge = CType(dR.GetValue(5), Boolean)
                    TestDate = CType(dR.GetValue(6), DateTime)

                    If g_ClsStringHandler.DBNull2NullStr(Unit) = "" Then
                        strResult = Result
                        Select Case strResult
                            Case CStr(General.EnumResult.INSUFFICIENT_FLOW)
                                strUnit = "INSUFFICIENT FLOW"
                            Case CStr(General.EnumResult.COMMUNICATION_ERROR)
                                strUnit = "COMMUNICATION ERROR"
                            Case CStr(General.EnumResult.ZERO_CALIBRATION_FAIL)
                                strUnit = "ZERO CALIBRATION FAIL"
                            Case Else
                                strUnit = "SYSTEM ERROR"
                        End Select
                    Else
                        strUnit = Result & "(" & Unit & ")"
                    End If
                    ' Same grouping as the bump branch: rows merge into one item per cradle, and
                    ' only failing rows add text.
                    If i <> Cradle Then    'Add new Item
                        Dim x As Short = 0
                        Do Until x > Me.lvwCal.Items.Count - 1
                            If CDbl(Me.lvwCal.Items(x).SubItems(0).Text) = i Then
                                Me.lvwCal.Items.RemoveAt(x)
                            Else
                                x += 1S
                            End If
                        Loop
                        If Judge = False Then
                            item = Me.lvwCal.Items.Add(CStr(i))
                            item.SubItems.Add(UnitNo)
                            item.SubItems.Add(UserID)
                            item.SubItems.Add(CType(TestDate, String))
                        End If
                    Else
                        If Judge = False Then
                            strUnit = item.SubItems(3).Text & ", " & strUnit
                            item.SubItems.Remove(item.SubItems(3))
                        End If
                    End If
                    If Judge = False Then
                        Dim subItm As ListViewItem.ListViewSubItem
                        subItm = New ListViewItem.ListViewSubItem
                        subItm.Text = strUnit
                        item.SubItems.Insert(3, subItm)
                    End If
                    Cradle = i
                Loop
                dR.Close()
                Me.lvwCal.EndUpdate()
                For i As Short = 0 To Me.lvwCal.Columns.Count - 1
                    Me.lvwCal.Columns(i).Width = -2
                Next

                Dim flag As Boolean = False
                For Each dev As BaseDevice In g_Stations.ItemFromAddress(1).Devices
                    If dev.IsSelected = True Then
                        If dev.Status = BaseDevice.EnumStatus.CalibrationError Or dev.Status = BaseDevice.EnumStatus.CalibrationFail Then
                            flag = True
                        End If
                    End If
                Next
                ' Unlike the bump branch, lblHintCal is shown or hidden together with lvwCal.
                If Me.lvwCal.Items.Count > 0 Or flag = True Then
                    With Me.lblCal
                        .Text = g_ClsAppMessage.GetMessage("String179").ToUpper()
                        .ForeColor = SystemColors.HighlightText
                        .BackColor = Color.Red
                    End With
                    Me.lvwCal.Visible = True
                    Me.lblHintCal.Visible = True
                Else
                    With Me.lblCal
                        .Text = g_ClsAppMessage.GetMessage("String170").ToUpper()
                        .ForeColor = SystemColors.HighlightText
                        .BackColor = Color.LawnGreen
                    End With
                    Me.lvwCal.Visible = False
                    Me.lblHintCal.Visible = False
                End If
            End If
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            ' EndUpdate on a list that is not being updated does nothing.
            Me.lvwBump.EndUpdate()
            Me.lvwCal.EndUpdate()
        Finally
            ' Runs on success and failure alike. ClsODBC stays Nothing if the constructor threw.
            If Not ClsODBC Is Nothing Then ClsODBC.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Late binding on Object lets the same swap work for any control with ForeColor and BackColor.
    ''' Calling it twice restores the original colors.
    ''' </summary>
    Private Sub inverse(ByVal obj As Object)
        Dim clr As Color
        clr = obj.ForeColor
        obj.ForeColor = obj.BackColor
        obj.BackColor = clr
    End Sub

    ''' <summary>
    ''' Both labels swap on every tick, so each blinks between its two colors at the timer interval.
    ''' </summary>
    Private Sub tmrInverse_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrInverse.Tick
        inverse(Me.lblCal)
        inverse(Me.lblBump)
    End Sub

    ''' <summary>
    ''' Ends the result view in order. It stops a running bump or calibration after confirmation,
    ''' waits for the main form to settle, switches off the LEDs of cradles seen in the results,
    ''' resets devices left waiting, restores the main form and closes this form. Cancelling the
    ''' confirmation leaves everything unchanged.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strMsg As String
        Dim Nak As Integer
        Dim objDevice As BaseDevice
        Dim ownerFrm As Form
        Dim waitFrm As Form


        Try
            If g_MainForm.Status = frmMain.EnumStatus.BUMP Or g_MainForm.Status = frmMain.EnumStatus.CALIBRATION Then
                '1. 2007-02-07, 2.7.3 TEST의 UpDate를 위함
                strMsg = g_ClsAppMessage.GetMessage("Message572")
                If MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
                g_MainForm.StopThread()
            End If

            Cursor.Current = Cursors.WaitCursor
            waitFrm = New frmWaiting()
            ' An owned waiting form means an earlier click is still in progress. The new one is
            ' then discarded and the existing one brought forward, so the sequence does not start
            ' twice.
            ownerFrm = g_ClsOther.GetOwnedFormByType(Me, waitFrm.GetType())
            If ownerFrm Is Nothing Then
                Me.AddOwnedForm(waitFrm)
                waitFrm.Show()
            Else
                waitFrm.Dispose()
                waitFrm = Nothing
                ownerFrm.Activate()
                Exit Sub
            End If
            ' Both loops check every 100 ms and pump messages with DoEvents so the UI keeps
            ' responding. The second keeps calling PollingEnable(False) until it returns 0.
            ' Neither loop has a timeout.
            Do Until g_MainForm.Status = frmMain.EnumStatus.STANDBY
                Threading.Thread.Sleep(100)
                Application.DoEvents()
            Loop
            Do Until g_MainForm.PollingEnable(False) = 0
                Threading.Thread.Sleep(100)
                Application.DoEvents()
            Loop


            waitFrm.Dispose()
            waitFrm = Nothing

            '마지막 CradleLED의 OFF
            For i As Short = 1 To g_Stations.ItemFromAddress(1).CradleCount
                ' Only cradles flagged by RefreshResult are switched off, and the returned code
                ' goes into Nak.
                If m_cradle(i - 1) = True Then
                    Nak = g_Stations.ItemFromAddress(1).CradleLEDWrite(i, BaseStation.EnumLED.OFF)
                End If
            Next

            ' When g_LoadTestInterval is positive, selected devices still in calibration or bump
            ' standby go back to Standby. Devices are matched by the serial in the second column
            ' of the main list.
            If g_LoadTestInterval > 0 Then  '1. 2007-01-19
                'Calibration, Bump, Remove Test가 취소로 인해 Devie가 Test되지 않았을때의 처리
                For Each itm As ListViewItem In g_MainForm.lvwDevice.SelectedItems
                    objDevice = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(itm.SubItems(1).Text)
                    If Not objDevice Is Nothing Then
                        If objDevice.Status = BaseDevice.EnumStatus.CalibrationStandby Or objDevice.Status = BaseDevice.EnumStatus.BumpStandby Then
                            objDevice.Status = BaseDevice.EnumStatus.Standby
                        End If
                    End If
                Next
                g_MainForm.RefreshDeviceListStatus()
            End If
            ' Setting -1 skips the block above on later closes until a positive interval is set
            ' again.
            g_LoadTestInterval = -1
            g_MainForm.pnlCommand.BackColor = System.Drawing.SystemColors.Control
            g_MainForm.BackColor = System.Drawing.SystemColors.Control
            ' Polling is re-enabled only after the LEDs and statuses are updated.
            g_MainForm.PollingEnable(True)
            ' frmStatus_Closed runs during Close and detaches this form from its owner. Dispose
            ' follows once the main form's controls are restored.
            Me.Close()
            g_MainForm.MinimizeBox = True
            g_MainForm.btnSolenoids.Enabled = g_Setting.CanSolenoidSetting
            g_MainForm.btnCylinders.Enabled = g_Setting.CanCylinderSetting
            Me.Dispose()
        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both lists. The sender's current comparer, indexed by the clicked column, gives
    ''' that column's order flag. m_Comp.Sorter builds a comparer with the flag inverted, so each
    ''' click reverses that column's order.
    ''' </summary>
    Private Sub lvwCal_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwCal.ColumnClick, lvwBump.ColumnClick
        '1. ListView의 항목중 Click된 Column Index를 구한다.
        '2. 해당 Column의 정렬 순서를 toggle한 Sorter를 ListView에 대입한다.
        '3. listview의 Sort Method를 실행한다.
        Dim strMsg As String

        Try
            sender.BeginUpdate()
            sender.ListViewItemSorter = m_Comp.Sorter(e.Column, Not CType(sender.ListViewItemSorter, CalibrationStation.General.Comparer)(e.Column))
            sender.Sort()
            sender.EndUpdate()
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both lists. It reuses a log form already owned by the main form, or creates one,
    ''' then asks it for the log of the activated row. When a form is found, Exit For leaves i at
    ''' its index, which the Else branch uses.
    ''' </summary>
    Private Sub lvw_ItemActivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwCal.ItemActivate, lvwBump.ItemActivate
        Dim strMsg As String
        Dim frm As frmLog
        Dim objForms As Form()
        Dim i As Integer
        Dim bFind As Boolean
        Dim caldate As DateTime
        Dim serialNo As String
        Dim strKind As String

        Try
            bFind = False
            objForms = g_MainForm.OwnedForms
            For i = 0 To objForms.GetUpperBound(0)
                If TypeOf objForms(i) Is frmLog Then
                    bFind = True
                    Exit For
                End If
            Next
            If bFind = False Then
                frm = New frmLog(CType(2, frmLog.enumWhereFrom), "")
                g_MainForm.AddOwnedForm(frm)
                frm.Show()
            Else
                frm = CType(objForms(i), frmLog)
                frm.whereFrom = frmLog.enumWhereFrom.RESULT
                frm.SerialNo = ""
                frm.Visible = True
                If frm.WindowState = FormWindowState.Minimized Then
                    frm.WindowState = FormWindowState.Normal
                Else
                    frm.Activate()
                End If
            End If
            ' The serial sits in column 1 and the date in column 4, the positions RefreshResult
            ' gives them once the failure text is inserted at 3.
            serialNo = CStr(sender.SelectedItems(0).SubItems(1).Text)
            caldate = CDate(sender.SelectedItems(0).SubItems(4).Text)
            ' The list's Name picks the log kind, so renaming lvwBump would make bump rows open as
            ' calibration logs.
            If sender.Name = "lvwBump" Then
                strKind = g_ClsAppMessage.GetMessage("String064")
            Else
                strKind = g_ClsAppMessage.GetMessage("String063")
            End If
            frm.SelectCalTestLog(serialNo, strKind, caldate)
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub frmStatus_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Removes this form from its owner's OwnedForms. Owner is Nothing unless the form was
        ' shown with an owner, and then this line throws.
        Me.Owner.RemoveOwnedForm(Me)
    End Sub
End Class
