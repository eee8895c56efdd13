' Prints a calibration log page by page from a shared stream reader, provides setters that update
' the main form's controls from any thread, stops and restarts the worker threads, and maps
' keyboard shortcuts to maintenance and debug actions. Printing keeps its position between pages
' in form fields: the first page counts the pages, rewinds the stream, and reads the title and
' column header, then each later call picks up at the next data line. Most public setters and
' methods follow one pattern: check InvokeRequired and, if needed, marshal with Invoke to a
' private method whose name ends in an underscore, which then touches the controls on the UI
' thread. WriteLogList posts with BeginInvoke instead, so it does not wait for the UI thread.
Imports System.Text
Imports System.Threading
Imports System.IO
Imports CalibrationStation.General

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

#End Region

#Region "Variable"

#End Region

#Region "Calibration Data Print"

    ''' <summary>
    ''' Page handler for printing. It draws one page per call and depends on state kept between
    ''' calls: m_SRforPrint must be at the start of the data and m_CountPage must be 1 for the first
    ''' page. Each page has the title and date on row 0, the page number on row 1, a blank row 2,
    ''' column headers on row 3 and data rows from row 4 on.
    ''' </summary>
    Private Sub pdcDeviceList_Print(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim msgStr As String
        Dim brsPrint As SolidBrush

        Dim fntHead As Font
        Dim fntCol As Font
        Dim fntData As Font
        Dim strPrint As String
        Dim headerStr As String

        Dim lngLineHeight As Integer
        Dim lngPrintLineCount As Integer
        Dim plusPosition As Short
        Dim penLine As Pen
        Dim penBox As Pen
        Dim penFooter As Pen
        Dim sfFar As StringFormat
        Dim sfNear As StringFormat
        Dim MyStr As String
        Dim i As Integer
        Dim ret As Integer
        Dim intRows As Integer
        Dim intIndex As Integer
        Dim intCount As Integer

        Try

            ' ******************************************************************************
            '   Initial Setting
            ' ******************************************************************************

            fntHead = New Font(SystemInformation.MenuFont.Name, 14, FontStyle.Bold)
            fntCol = New Font(SystemInformation.MenuFont.Name, 11, FontStyle.Bold)

            brsPrint = New SolidBrush(Color.Black)

            penLine = New Pen(Color.Black, 1)
            penBox = New Pen(Color.Black, 2)
            penFooter = New Pen(Color.Black, 0.5)

#If STUBS Then
            ' Compiled only when the STUBS symbol is defined.
            g_ClsOther.PrintInPoints(e.Graphics)
#End If

            ' Data Font Define
            fntData = Me.Font

            ' Header String define
            sfNear = New StringFormat()
            sfNear.Alignment = StringAlignment.Near

            sfFar = New StringFormat()
            sfFar.Alignment = StringAlignment.Far

            ' Print Line Count
            lngLineHeight = (fntData.GetHeight(e.Graphics) + 2)
            ' Integer assignment rounds the results. For example, a font height of 15.6 plus 2
            ' gives a line height of 18, and a 900-unit margin height divided by 18 gives 50
            ' printable rows.
            lngPrintLineCount = e.MarginBounds.Height / lngLineHeight

            i = 0
            ' Half the data font height is added to every column width as spacing between columns.
            plusPosition = fntData.Height / 2

            ' First page only: scan the whole stream once to work out the total page count shown
            ' in the "n / total" text.
            If m_CountPage = 1 Then
                headerStr = m_SRforPrint.ReadLine()
                ' The first two lines are the title and the column header, so they are skipped
                ' before the data rows are counted.
                headerStr = m_SRforPrint.ReadLine()
                ' ret collects rows that each page uses for something other than data. It starts
                ' at 4 for the first page, and intRows starts there too.
                m_TotalPage = 1
                intIndex = 0
                ret = 0
'                Top Margin + DateTimeLine + PageLine + ColName + First Line
                ret += 3
                ' Upper Header  + Footer
                ret += 1
                intRows = ret
                Do
                    headerStr = m_SRforPrint.ReadLine()
                    If headerStr Is Nothing Then
                        Exit Do
                    End If

                    ' intIndex counts data rows and intRows counts rows used on the current page.
                    intIndex += 1
                    intRows += 1
                    ' A page break is counted only while more rows remain. Each later page
                    ' reserves another 4 lines and starts its row count at 4.
                    If (intRows > (lngPrintLineCount - 1)) And m_SRforPrint.Peek() > -1 Then
                        '                Top Margin + DateTimeLine + PageLine + ColName + Last Line
                        ret += 3
                        ' Upper Header( Title  + Date  + Blank Line ) + Footer
                        ret += 1
                        intRows = 4
                        m_TotalPage += 1
                    End If
                Loop

                ' -Int(-x) rounds up, and the result replaces the count kept in the loop. For
                ' example, 100 data rows plus 8 reserved rows at 45 rows per page gives 108 / 45 =
                ' 2.4, which rounds up to 3 pages.
                m_TotalPage = -Int(-((intIndex + ret) / lngPrintLineCount))
                ' Rewinds the underlying stream so the title and header can be read again for
                ' printing.
                m_SRforPrint.BaseStream.Seek(0, SeekOrigin.Begin)

                m_HeaderTitle = m_SRforPrint.ReadLine()
                ' The timestamp is taken once here, so every page of the job shows the same print
                ' time.
                m_HeaderDateTime = Format(Now, "G")

            End If

            ' Row 0 holds the title, aligned to the left margin, and the date-time, right-aligned
            ' to the right margin by sfFar.
            intCount = e.MarginBounds.Top + (i * lngLineHeight)
            e.Graphics.DrawString(m_HeaderTitle, fntHead, brsPrint, e.MarginBounds.Left, intCount, sfNear)
            e.Graphics.DrawString(m_HeaderDateTime, fntCol, brsPrint, e.MarginBounds.Right, intCount, sfFar)

            i += 1
            intCount = e.MarginBounds.Top + (i * lngLineHeight)
            ' Row 1 holds the page number as "current / total".
            e.Graphics.DrawString(m_CountPage & " / " & m_TotalPage, fntCol, brsPrint, e.MarginBounds.Right, intCount, sfFar)

            ' Column Header
            i += 2
            If m_CountPage = 1 Then
                ' The column header line is read once and kept in m_LogColName, so every page can
                ' repeat it.
                m_LogColName = m_SRforPrint.ReadLine()
            End If
            strPrint = m_LogColName

            intCount = e.MarginBounds.Top + (i * lngLineHeight)
            ' intIndex is the 1-based column number, used as intIndex - 1 into m_PrintAttr, and
            ' ret is the running x offset from the left margin.
            intIndex = 1
            ret = 0
            Do
                ' Takes the text before the first comma and keeps the rest. For example, "A,B,C"
                ' gives "A", then "B", then "C" with strPrint set to "", and the next pass exits.
                ' An empty field between commas still takes up a column, but a trailing empty
                ' field is not drawn.
                If InStr(strPrint, ",") > 0 Then
                    MyStr = Strings.Left(strPrint, (InStr(strPrint, ",") - 1))
                    strPrint = Mid(strPrint, InStr(strPrint, ",") + 1)
                ElseIf strPrint = "" Then
                    Exit Do
                Else
                    MyStr = strPrint
                    strPrint = ""
                End If

                ' Each cell is clipped to its column width plus spacing and aligned by that
                ' column's StringFormat. A line with more fields than m_PrintAttr has entries
                ' throws, and the Catch handles it.
                e.Graphics.DrawString(MyStr, fntData, brsPrint, New RectangleF(e.MarginBounds.Left + ret, intCount, m_PrintAttr(intIndex - 1).Width + plusPosition, fntData.GetHeight(e.Graphics)), m_PrintAttr(intIndex - 1).StrFormat)
                ret += m_PrintAttr(intIndex - 1).Width + plusPosition
                intIndex += 1
            Loop

            i += 1
            ' The rule under the headers is placed one heading-font height below the header row,
            ' not one data-line height.
            intCount += fntHead.GetHeight(e.Graphics)
            e.Graphics.DrawLine(penLine, e.MarginBounds.Left, intCount, e.MarginBounds.Right, intCount)

            ' Data rows continue from row 4 until the page's row count is reached. Each ReadLine
            ' uses up one record, and Nothing means the end of the data.
            Do While (i < lngPrintLineCount)
                strPrint = m_SRforPrint.ReadLine()
                If strPrint Is Nothing Then
                    Exit Do
                End If

                intCount = e.MarginBounds.Top + (i * lngLineHeight)

                intIndex = 1
                ret = 0

                Do
                    If InStr(strPrint, ",") > 0 Then
                        MyStr = Strings.Left(strPrint, (InStr(strPrint, ",") - 1))
                        strPrint = Mid(strPrint, InStr(strPrint, ",") + 1)
                    ElseIf strPrint = "" Then
                        Exit Do
                    Else
                        MyStr = strPrint
                        strPrint = ""
                    End If

                    e.Graphics.DrawString(MyStr, fntData, brsPrint, New RectangleF(e.MarginBounds.Left + ret, intCount, m_PrintAttr(intIndex - 1).Width + plusPosition, fntData.GetHeight(e.Graphics)), m_PrintAttr(intIndex - 1).StrFormat)
                    ret += m_PrintAttr(intIndex - 1).Width + plusPosition
                    intIndex += 1
                Loop
                i += 1
            Loop

            ' The page counter advances after every page, including the last one.
            m_CountPage += 1

            ' After a page that fills up, strPrint is "" rather than Nothing because the
            ' field-splitting loop empties it. Another page is asked for only if the reader still
            ' has characters; if ReadLine returned Nothing, printing ends.
            If strPrint Is Nothing = False And m_SRforPrint.Peek > -1 Then
                e.HasMorePages = True
            Else
                e.HasMorePages = False
            End If

        Catch exCom As Exception
            ' On any error, the details go to the application log and a generic message is shown.
            ' HasMorePages keeps its default of False, so the print job stops.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exCom.Message & vbNewLine & exCom.StackTrace)
            msgStr = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msgStr, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Only the GDI objects created in this method are disposed. fntData is the form's own
            ' font and is left alone.
            If Not fntHead Is Nothing Then fntHead.Dispose()
            If Not fntCol Is Nothing Then fntCol.Dispose()
            If Not brsPrint Is Nothing Then brsPrint.Dispose()
            If Not penLine Is Nothing Then penLine.Dispose()
            If Not penBox Is Nothing Then penBox.Dispose()
            If Not penFooter Is Nothing Then penFooter.Dispose()
            If Not sfNear Is Nothing Then sfNear.Dispose()
            If Not sfFar Is Nothing Then sfFar.Dispose()
        End Try

    End Sub

#End Region

#Region "Port Signal Property"

    ''' <summary>
    ''' Write-only setter for the port signal lamp. It is marshalled to the UI thread with a
    ''' blocking Invoke.
    ''' </summary>
    Public WriteOnly Property SetPortSignal() As Boolean
        Set(ByVal Value As Boolean)
            If Me.InvokeRequired Then
                Dim d As New DelegateBoolean(AddressOf SetPortSignal_)
                Me.Invoke(d, New Object() {Value})
            Else
                SetPortSignal_(Value)
            End If
        End Set
    End Property

    Private Sub SetPortSignal_(ByVal isOn As Boolean)
        If isOn Then
            ' True lights the signal green; False turns it off.
            sigPort.Status = Signal.EnumSignal.GREEN
        Else
            sigPort.Status = Signal.EnumSignal.OFF
        End If
    End Sub

#End Region

#Region "Station Status Property"

    ''' <summary>
    ''' Stores the station state and shows the matching message in the status label.
    ''' </summary>
    Public Property Status() As EnumStatus
        Get
            Return m_Status
        End Get
        Set(ByVal Value As EnumStatus)
            ' m_Status is set before marshalling, so the getter returns the new value at once on
            ' any thread. The shortcut loops that wait for STANDBY depend on this.
            m_Status = Value

            Dim msgStr As String
            Select Case m_Status
                Case frmMain.EnumStatus.CANCEL
                    msgStr = g_ClsAppMessage.GetMessage("Message101")
                Case frmMain.EnumStatus.COMMAND
                    msgStr = g_ClsAppMessage.GetMessage("Message102")
                Case frmMain.EnumStatus.COMMAND_SNO
                    msgStr = g_ClsAppMessage.GetMessage("Message103")
                Case frmMain.EnumStatus.COMMUNICATION
                    msgStr = g_ClsAppMessage.GetMessage("Message104")
                Case frmMain.EnumStatus.DOWNLOAD
                    msgStr = g_ClsAppMessage.GetMessage("Message105")
                Case frmMain.EnumStatus.STANDBY
                    msgStr = g_ClsAppMessage.GetMessage("Message106")
                Case frmMain.EnumStatus.POLLING_STOPPED
                    msgStr = g_ClsAppMessage.GetMessage("Message107")
                Case frmMain.EnumStatus.RESET
                    msgStr = g_ClsAppMessage.GetMessage("Message108")
                Case frmMain.EnumStatus.FIRMWARE_UPDATE
                    msgStr = g_ClsAppMessage.GetMessage("Message109")
                Case frmMain.EnumStatus.INITIALIZE
                    msgStr = g_ClsAppMessage.GetMessage("Message110")
                ' A value with no mapped message clears the label.
                Case Else
                    msgStr = ""
            End Select

            If Me.InvokeRequired Then
                Dim d As New DelegateStr(AddressOf SetStatus_)
                Me.Invoke(d, New Object() {msgStr})
            Else
                SetStatus_(msgStr)
            End If
        End Set
    End Property

    Private Sub SetStatus_(ByVal msgStr As String)
        lblStatus.Text = msgStr
    End Sub

#End Region

#Region "Enable Setting Menu"

    ''' <summary>
    ''' Enables or disables the settings buttons, and is safe to call from any thread.
    ''' </summary>
    Public Sub EnableMenu(ByVal isEnable As Boolean)
        If Me.InvokeRequired Then
            Dim d As New DelegateBoolean(AddressOf EnableMenu_)
            Me.Invoke(d, New Object() {isEnable})
        Else
            EnableMenu_(isEnable)
        End If
    End Sub

    Private Sub EnableMenu_(ByVal isEnable As Boolean)
        If isEnable = True Then
            ' When enabling, the solenoid and cylinder buttons follow the permission flags in the
            ' settings, not isEnable; btnConfig always follows isEnable.
            g_MainForm.btnSolenoids.Enabled = g_Setting.CanSolenoidSetting
            g_MainForm.btnCylinders.Enabled = g_Setting.CanCylinderSetting
        Else
            btnSolenoids.Enabled = False
            btnCylinders.Enabled = False
        End If
        btnConfig.Enabled = isEnable
    End Sub

#End Region

#Region "Write Log List"

    ''' <summary>
    ''' Adds a timestamped entry to the on-screen log and, if configured, to a daily log file. The
    ''' text is indented by (logMode - 1) * 2 spaces, so mode 3 gives 4 spaces.
    ''' </summary>
    Public Sub WriteLogList(ByVal logMode As Short, ByVal logText As String)
        ' Makes concurrent callers wait for each other, so list posts and file appends from
        ' different threads do not interleave.
        SyncLock "WriteLogList"
            Try
                ' Debug-level entries are dropped while the list is in release mode.
                If logMode = AppLog.EnumLogMode.DEBUG And g_Setting.LogListMode = AppLog.EnumLogMode.RELEASE Then Exit Sub

                Dim str As String
                str = Format(Now, "G")

                Dim errStr As String
                errStr = ""

                Dim writeStr As String
                writeStr = str & " " & "".PadRight((logMode - 1) * 2) & logText
                ' BeginInvoke posts the entry without waiting, so worker threads are not held up
                ' by the UI thread.
                BeginInvoke(New DelegateStr(AddressOf WriteLogList_), New Object() {writeStr})

                ' Write Windows Driver Error
                If g_LoadTestInterval > 0 And Err.Number <> 0 And Err.Number <> vbObjectError + 513 Then
                    errStr = Err.Description & ":" & Err.Erl
                    Err.Clear()
                    writeStr = "".PadRight(str.Length) & " " & "".PadRight((logMode - 1) * 2) & errStr
                    BeginInvoke(New DelegateStr(AddressOf WriteLogList_), New Object() {writeStr})
                    writeStr = "".PadRight(str.Length) & " " & "".PadRight((logMode - 1) * 2) & g_LastCommand
                    BeginInvoke(New DelegateStr(AddressOf WriteLogList_), New Object() {writeStr})
                End If

                If g_Setting.LogListSaveFile Then
                    ' Write Log File
                    Dim strFile As String
                    ' The file name is "CStation" plus eight date digits, taken from the first 10
                    ' characters of the sortable "s" format with the hyphens removed, in the log
                    ' folder under the startup path.
                    strFile = Application.StartupPath & "\log\CStation" & Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"

                    ' FileMode.Append creates the file if it does not exist. Errors such as a
                    ' missing folder end up in the empty Catch, so the on-screen entry is still
                    ' posted.
                    Dim strm As New FileStream(strFile, FileMode.Append)
                    Dim sw As New StreamWriter(strm, Encoding.Default)
                    ' File lines use the timestamp and text without the indent that the list adds.
                    sw.WriteLine(str & " " & logText)
                    If errStr <> "" Then
                        sw.WriteLine("".PadRight(str.Length) & " " & errStr)
                        sw.WriteLine("".PadRight(str.Length) & " " & g_LastCommand)
                    End If
                    sw.Close()
                End If


            Catch ex As ThreadAbortException
            Catch ex As Exception
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. BeginUpdate and EndUpdate stop the list from redrawing while it is
    ''' changed.
    ''' </summary>
    Private Sub WriteLogList_(ByVal logText As String)
        lstLog.BeginUpdate()
        Dim index As Integer
        index = lstLog.Items.Add(logText)

        If mniAutoScroll.Checked Then
            ' With auto-scroll checked, selecting the new item scrolls it into view.
            lstLog.SelectedIndex = index
        End If

        ' At most one oldest item is removed per add, which keeps the list at LogListRows once it
        ' is full.
        If lstLog.Items.Count > g_Setting.LogListRows Then
            lstLog.Items.RemoveAt(0)
        End If
        lstLog.EndUpdate()
    End Sub

#End Region

#Region "Stop Thread"

    ''' <summary>
    ''' Stops the worker threads and restarts polling from a known state. It can be called from any
    ''' thread.
    ''' </summary>
    Public Sub StopThread()
        If Me.InvokeRequired Then
            Me.Invoke(New DelegateNone(AddressOf StopThread_))
        Else
            StopThread_()
        End If
    End Sub

    ''' <summary>
    ''' Aborts any running polling and command threads, resets the panels and the port signal, sets
    ''' the status to CANCEL, and then always starts a new polling thread.
    ''' </summary>
    Private Sub StopThread_()
        Dim isCommand As Boolean = False
        If Not (m_PollingThread Is Nothing) AndAlso Not m_PollingThread.ThreadState = ThreadState.Stopped Then
            m_PollingThread.Abort()
        End If

        If Not (m_CommandThread Is Nothing) AndAlso Not m_CommandThread.ThreadState = ThreadState.Stopped Then
            m_CommandThread.Abort()
            isCommand = True
        End If

        ' -1 turns off load-test mode, which also stops WriteLogList adding error detail lines.
        g_LoadTestInterval = -1
        pnlCommand.BackColor = SystemColors.Control
        pnlCancel.BackColor = SystemColors.Control
        SetPortSignal = False
        ' Only an interrupted command disables polling and leaves the command panel visible but
        ' disabled.
        If isCommand Then
            m_Polling = False
            CommandEnable(-1)
        End If

        Status = frmMain.EnumStatus.CANCEL

        m_PollingThread = New Thread(AddressOf Polling)
        m_PollingThread.Name = "Polling"
        ' A background thread does not keep the process alive when the form closes.
        m_PollingThread.IsBackground = True
        m_PollingThread.Start()
    End Sub

#End Region

#Region "Command Enable"
    Private Sub CommandEnable(ByVal type As Short)
        If Me.InvokeRequired Then
            Dim d As New DelegateShort(AddressOf CommandEnable_)
            Me.Invoke(d, New Object() {type})
        Else
            CommandEnable_(type)
        End If
    End Sub

    ''' <summary>
    ''' Panel modes: 0 shows an enabled command panel, 1 shows an enabled cancel panel, -1 shows a
    ''' disabled command panel, and -2 shows a disabled cancel panel. Any other value leaves both
    ''' panels as they are.
    ''' </summary>
    Private Sub CommandEnable_(ByVal type As Short)
        If type = 0 Then   ' Stop
            pnlCancel.Visible = False
            pnlCancel.Enabled = False
            pnlCommand.Visible = True
            pnlCommand.Enabled = True
        ElseIf type = 1 Then  'Execute
            pnlCancel.Visible = True
            pnlCancel.Enabled = True
            pnlCommand.Visible = False
            pnlCommand.Enabled = False
        ElseIf type = -1 Then
            pnlCancel.Visible = False
            pnlCancel.Enabled = False
            pnlCommand.Visible = True
            pnlCommand.Enabled = False
        ElseIf type = -2 Then
            pnlCancel.Visible = True
            pnlCancel.Enabled = False
            pnlCommand.Visible = False
            pnlCommand.Enabled = False
        End If
    End Sub
#End Region

#Region "CommandStatus Form Button Text"

    Private Sub StatusButtonText(ByVal type As Short)
        If Me.InvokeRequired Then
            Dim d As New DelegateShort(AddressOf StatusButtonText_)
            Me.Invoke(d, New Object() {type})
        Else
            StatusButtonText_(type)
        End If
    End Sub

    ''' <summary>
    ''' A temporary frmStatus is created only to get its type and is disposed on both paths. If no
    ''' status form is open, nothing changes.
    ''' </summary>
    Private Sub StatusButtonText_(ByVal type As Short)
        Dim frmStatus As New frmStatus
        Dim firstForm As frmStatus = CType(g_ClsOther.GetOwnedFormByType(Me, frmStatus.GetType), frmStatus)
        Dim msgStr As String

        If Not firstForm Is Nothing Then
            frmStatus.Dispose()
            frmStatus = Nothing

            ' Type 1 uses String100, type 2 uses String102, and any other value uses String099 for
            ' the OK button text.
            If type = 1 Then
                msgStr = g_ClsAppMessage.GetMessage("String100")
            ElseIf type = 2 Then
                msgStr = g_ClsAppMessage.GetMessage("String102")
            Else
                msgStr = g_ClsAppMessage.GetMessage("String099")
            End If
            firstForm.btnOK.Text = msgStr
            firstForm.Refresh()
        Else
            frmStatus.Dispose()
        End If
    End Sub
#End Region

#Region "Show Command Filnish Result"

    Private Sub ShowResult(ByVal Value As Short)
        If Me.InvokeRequired Then
            Dim d As New DelegateShort(AddressOf ShowResult_)
            Me.Invoke(d, New Object() {Value})
        Else
            ShowResult_(Value)
        End If

    End Sub

    ''' <summary>
    ''' Reuses an open status form, restoring it if it is minimized, or opens a new owned one, then
    ''' shows the result code on it.
    ''' </summary>
    Private Sub ShowResult_(ByVal Value As Short)
        Dim frmStatus As New frmStatus
        Dim firstForm As frmStatus = CType(g_ClsOther.GetOwnedFormByType(Me, frmStatus.GetType), frmStatus)

        If firstForm Is Nothing Then
            Me.AddOwnedForm(frmStatus)
            frmStatus.Show()
            frmStatus.RefreshResult(Value)
        Else
            frmStatus.Dispose()
            frmStatus = Nothing
            firstForm.Visible = True

            If firstForm.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                firstForm.WindowState = System.Windows.Forms.FormWindowState.Normal
            End If

            firstForm.Show()
            firstForm.RefreshResult(Value)
        End If

        ' After a result is shown, the command panel is disabled and the settings buttons are
        ' turned off until EnableMenu(True) turns them on again.
        CommandEnable(-1)
        Me.MinimizeBox = False
        btnSolenoids.Enabled = False
        btnCylinders.Enabled = False

    End Sub

#End Region

#Region "Key Menu"
    ''' <summary>
    ''' Keyboard shortcuts: F5 refreshes, Delete removes a device, F12 compacts the database, Alt
    ''' combinations repeat menu commands, and Ctrl+Shift combinations run debug and maintenance
    ''' actions.
    ''' </summary>
    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F5 Then
            RefreshDeviceList()
        ElseIf e.KeyCode = Keys.Delete Then
            DeleteDevice()
        ElseIf e.KeyCode = Keys.F12 Then
            ' The database is compacted only in STANDBY or POLLING_STOPPED, when no device is
            ' downloading, and after polling has paused (PollingEnable returns 0). Polling is
            ' turned back on afterwards.
            If Not (Status = EnumStatus.STANDBY Or Status = EnumStatus.POLLING_STOPPED) Then Exit Sub
            If checkStatus(BaseDevice.EnumStatus.Download) Then Exit Sub
            If PollingEnable(False) <> 0 Then Exit Sub

            Cursor.Current = Cursors.WaitCursor

            g_ClsOther.CompactMDB(g_Setting.DataLocation, "<DATABASE_PASSWORD>")

            Cursor.Current = Cursors.Default
            PollingEnable(True)
        ElseIf e.Alt = True And e.KeyCode = Keys.O Then
            ShowDeviceForm(True)
        ElseIf e.Alt = True And e.KeyCode = Keys.E Then
            mniEdit_Click(sender, e)
        ElseIf e.Alt = True And e.KeyCode = Keys.D Then
            mniDownload_Click(sender, e)
        ElseIf e.Alt = True And e.KeyCode = Keys.C Then
            mniClearLogs_Click(sender, e)
        ElseIf e.Alt = True And e.KeyCode = Keys.R Then
            mniReset_Click(sender, e)
        ElseIf e.Alt = True And e.KeyCode = Keys.P Then
            mniPowerOff_Click(sender, e)
        ElseIf e.Shift = True And e.Control = True And e.KeyCode = Keys.A Then
            ' Waits until Status becomes STANDBY. DoEvents lets queued Invoke calls from worker
            ' threads, such as the Status setter's, run on the UI thread while this loop waits;
            ' without it they could not run.
            StopThread()
            Do While g_MainForm.Status <> EnumStatus.STANDBY
                Thread.Sleep(100)
                Application.DoEvents()
            Loop
            m_Polling = True
        ElseIf e.Shift = True And e.Control = True And e.KeyCode = Keys.D Then
            ' Switches both the application log and the on-screen list to debug level.
            g_AppLog.Mode = AppLog.EnumLogMode.DEBUG
            g_Setting.LogListMode = AppLog.EnumLogMode.DEBUG
            WriteLogList(AppLog.EnumLogMode.DEBUG, "Debug Mode")
        ElseIf e.Shift = True And e.Control = True And e.KeyCode = Keys.Q Then
            StopThread()
            Do While g_MainForm.Status <> EnumStatus.STANDBY
                Thread.Sleep(100)
                Application.DoEvents()
            Loop

            Dim i As Integer = 1
            ' Goes through cradle channels 1 to CradleCount of the station at address 1 and checks
            ' only channels marked "1" at the same position in AssignedCradles.
            Do While i <= g_Stations.ItemFromAddress(1).CradleCount
                Try
                    If Mid(g_Setting.AssignedCradles, i, 1) = "1" Then
                        Dim index As Integer = g_Stations.ItemFromAddress(1).Devices.GetIndexByCradleChannel(i)
                        If index >= 0 Then
                            WriteLogList(AppLog.EnumLogMode.DEBUG, "Force DN Check")
                            Dim dev As BaseDevice = g_Stations.ItemFromAddress(1).Devices(index)

                            Dim DNValue As Integer = dev.NowDensityValueRead
                            Dim DNValueStr As String = ""
                            Dim Cnt As Short
                            For Cnt = 0 To dev.SensorCmdCount - 1
                                ' Joins each sensor reading with a trailing space, so three
                                ' sensors give "v0 v1 v2 ".
                                DNValueStr &= dev.NowDensityValue.Read.SensorValue(Cnt) & " "
                            Next

                            WriteLogList(AppLog.EnumLogMode.DEBUG, "DN " & DNValueStr)
                        End If
                    End If
                Finally
                    ' The channel counter advances in Finally, so it moves on even when the body
                    ' throws.
                    i += 1
                End Try
            Loop
            m_Polling = True
        ElseIf e.Shift = True And e.Control = True And e.KeyCode = Keys.R Then
            lstLog.Items.Clear()
            ' The entry is written while the list is still in debug mode; after the switch below,
            ' a DEBUG-level entry would be dropped.
            WriteLogList(AppLog.EnumLogMode.DEBUG, "Release Mode")
            g_AppLog.Mode = AppLog.EnumLogMode.RELEASE
            g_Setting.LogListMode = AppLog.EnumLogMode.RELEASE
        ElseIf e.Shift = True And e.Control = True And e.KeyCode = Keys.P Then
            ' Ctrl+Shift+P and Ctrl+Shift+S change the polling flag only while in debug mode.
            If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then
                m_Polling = True
                WriteLogList(AppLog.EnumLogMode.DEBUG, "Polling Enabled")
            End If
        ElseIf e.Shift = True And e.Control = True And e.KeyCode = Keys.S Then
            If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then
                m_Polling = False
                WriteLogList(AppLog.EnumLogMode.DEBUG, "Polling Disabled")
            End If
        ElseIf e.Shift = True And e.Control = True And e.KeyCode = Keys.C Then
            ' Shows the result form with code 1, and Ctrl+Shift+T below with code 0, without
            ' running a command.
            ShowResult(1)
        ElseIf e.Shift = True And e.Control = True And e.KeyCode = Keys.T Then
            ShowResult(0)
        ElseIf e.Shift = True And e.Control = True And e.KeyCode = Keys.L Then
#Region "Line Resistance Check"
            ' Line resistance check: shows a waiting form, pauses polling, then opens or brings
            ' back the debug form. If a waiting form is already open, it is brought to the front
            ' and nothing else happens.
            Try
                ' ******************************************************************************
                '   Start
                ' ******************************************************************************

                Cursor.Current = Cursors.WaitCursor

                Dim frmWaiting As New frmWaiting
                Dim firstFormCalibrationForm As frmWaiting = CType(g_ClsOther.GetOwnedFormByType(Me, frmWaiting.GetType), frmWaiting)

                If firstFormCalibrationForm Is Nothing Then
                    Me.AddOwnedForm(frmWaiting)
                    frmWaiting.Show()
                Else
                    frmWaiting.Dispose()
                    frmWaiting = Nothing
                    firstFormCalibrationForm.Activate()
                    Exit Sub
                End If

                ' Retries every 10 ms, pumping messages so worker threads can finish their UI
                ' calls, until polling reports it has paused.
                Do Until PollingEnable(False) = 0
                    Thread.Sleep(10)
                    Application.DoEvents()
                Loop

                frmWaiting.Dispose()
                frmWaiting = Nothing

                Dim frmDebug As New frmDebug
                Dim firstFormDebug As frmDebug = CType(g_ClsOther.GetOwnedFormByType(Me, frmDebug.GetType), frmDebug)

                If firstFormDebug Is Nothing Then
                    Me.AddOwnedForm(frmDebug)
                    frmDebug.Show()
                Else
                    frmDebug.Dispose()
                    frmDebug = Nothing
                    firstFormDebug.Visible = True

                    ' A minimized debug form is restored; otherwise it is brought to the front.
                    If firstFormDebug.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                        firstFormDebug.WindowState = System.Windows.Forms.FormWindowState.Normal
                    Else
                        firstFormDebug.Activate()
                    End If
                End If
            Catch exCom As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exCom.Message & vbNewLine & exCom.StackTrace)
                Dim msgStr As String
                msgStr = g_ClsAppMessage.GetMessage("Message000")
                MessageBox.Show(msgStr, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
#End Region
        End If

    End Sub
#End Region

End Class
