' Downloads a device's stored logs into the database, decides whether a docked device should be
' queued for a bump test or calibration, and exports the device list by printing, saving to a CSV
' file or copying to the clipboard. DownloadLogs opens one database connection and runs all of a
' device's log reads inside one transaction. For the GX-2009 it first dumps flash memory to a file
' and parses that file; other models are read directly. CheckBumpAndCalibrationDate may hand off
' to CheckCalibrationDate, and either one can set the shared m_AutoProcessTime and make the cradle
' LED blink. The three export handlers all call MakeDeviceListStream, which also fills
' m_PrintAttr; the print path reads that array and m_SRforPrint in pdcDeviceList_Print.
#Region " Imports "

Imports System.IO
Imports System.Threading
Imports CalibrationStation.General
Imports CalibrationStation.BaseStation
Imports System.Data.OleDb

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " Variables "

#End Region

#Region " Methods "

    ''' <summary>
    ''' Returns 0 or the result of the last read attempted. It returns the nonzero flash-dump code
    ''' when the dump fails, and -9 when any read throws. dev.Downloaded ends True only when every
    ''' step succeeded, and that flag alone decides whether the success message is logged.
    ''' </summary>
    Private Function DownloadLogs(ByVal dev As BaseDevice) As Integer
        Dim ret As Integer = 0
        Dim logfile As String = ""
        Dim OleDbCon As OleDbCon = Nothing
        Dim logMsg As String

        Try
            If dev.Model = "GX-2009" Then
                ' A device with serial A123 is dumped to StartupPath\log\A123_GX-2009.DAT, so each
                ' serial and model pair reuses and overwrites its own file.
                logfile = Application.StartupPath & "\log\" & dev.SerialNo & "_" & dev.Model & ".DAT"
                ret = dev.FlashMemoryDumpRead(logfile)
                ' A failed dump returns before any connection is opened. The Finally block then
                ' has nothing to disconnect.
                If ret <> 0 Then
                    dev.Downloaded = False
                    logMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message570"), dev.SerialNo, "", "")
                    WriteLogList(1, logMsg)
                    Return ret
                End If
            End If

            ' The connection opens only after any flash dump has succeeded, so the file reads run
            ' against the freshly written file.
            OleDbCon = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
            ' Exceptions from the dump or from opening the connection are not caught here. They
            ' propagate to the caller after Finally disconnects.
            If dev.Model = "GX-2009" Then
                Dim id As Integer = dev.ID
                Try
                    dev.Downloaded = True
                    OleDbCon.BeginTrans()
                    ' The return code of each file read is overwritten by the next one and never
                    ' tested. Only an exception rolls the batch back, and the function returns
                    ' whatever PowerOnOffEventFileRead returned.
                    ret = dev.IntervalTrendFileRead(id, OleDbCon, logfile)
                    ret = dev.AlarmTrendFileRead(id, OleDbCon, logfile)
                    ret = dev.AlarmEventFileRead(id, OleDbCon, logfile)
                    ret = dev.FailureEventFileRead(id, OleDbCon, logfile)
                    ' The second argument is passed as Nothing here, unlike the other file reads.
                    ret = dev.CalibrationHistoryFileRead(id, Nothing, OleDbCon, logfile)
                    ret = dev.PowerOnOffEventFileRead(id, OleDbCon, logfile)
                    OleDbCon.CommitTrans()
                    If dev.Downloaded = True Then
                        logMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message088"), dev.SerialNo, "", "")
                        WriteLogList(1, logMsg)
                    End If
                Catch ep As ThreadAbortException
                Catch ex As Exception
                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                    ' Rollback discards every section already written in this transaction, so a
                    ' partial download never reaches the database.
                    OleDbCon.RollbackTrans()
                    dev.Downloaded = False
                    logMsg = g_ClsAppMessage.GetMessage("Message568")
                    WriteLogList(1, logMsg)
                    ret = -9
                    Return ret
                End Try
            Else
                Try
                    Dim id As Integer = dev.ID
                    dev.Downloaded = True
                    OleDbCon.BeginTrans()
                    ' Each failing section only clears Downloaded and logs Message574 with that
                    ' section's name. Later sections still run, and the transaction is still
                    ' committed.
                    ret = dev.IntervalTrendDataRead(id, OleDbCon)
                    If ret <> 0 Then
                        dev.Downloaded = False
                        logMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message574"), dev.SerialNo, "'" & g_ClsAppMessage.GetMessage("String061") & "'", "")
                        WriteLogList(1, logMsg)
                    End If
                    ret = dev.AlarmTrendDataRead(id, OleDbCon)
                    If ret <> 0 Then
                        dev.Downloaded = False
                        logMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message574"), dev.SerialNo, "'" & g_ClsAppMessage.GetMessage("String062") & "'", "")
                        WriteLogList(1, logMsg)
                    End If
                    ' Only the GX-2003 has its alarm, failure and power events read. The three
                    ' event reads log the same String061-style label, String065.
                    If dev.Model = "GX-2003" Then
                        ret = dev.AlarmEventRead(id, OleDbCon)
                        If ret <> 0 Then
                            dev.Downloaded = False
                            logMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message574"), dev.SerialNo, "'" & g_ClsAppMessage.GetMessage("String065") & "'", "")
                            WriteLogList(1, logMsg)
                        End If

                        ret = dev.FailureEventRead(id, OleDbCon)
                        If ret <> 0 Then
                            dev.Downloaded = False
                            logMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message574"), dev.SerialNo, "'" & g_ClsAppMessage.GetMessage("String065") & "'", "")
                            WriteLogList(1, logMsg)
                        End If

                        ret = dev.PowerOnOffEventRead(id, OleDbCon)
                        If ret <> 0 Then
                            dev.Downloaded = False
                            logMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message574"), dev.SerialNo, "'" & g_ClsAppMessage.GetMessage("String065") & "'", "")
                            WriteLogList(1, logMsg)
                        End If
                    End If
                    ' For example, if IntervalTrendDataRead fails but AlarmTrendDataRead returns 0
                    ' on a non-GX-2003 device, the good data is committed and 0 is returned.
                    ' Downloaded stays False and Message088 is not logged.
                    OleDbCon.CommitTrans()
                    If dev.Downloaded = True Then
                        logMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message088"), dev.SerialNo, "", "")
                        WriteLogList(1, logMsg)
                    End If
                Catch ep As ThreadAbortException
                Catch ex As Exception
                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                    OleDbCon.RollbackTrans()
                    dev.Downloaded = False
                    logMsg = g_ClsAppMessage.GetMessage("Message568")
                    WriteLogList(1, logMsg)
                    ret = -9
                    Return ret
                End Try
            End If
        Finally
            If Not OleDbCon Is Nothing Then
                OleDbCon.Disconnect()
                OleDbCon = Nothing
            End If
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' A bump test is due when the oldest last-test date across all of the device's sensors is
    ''' older than BumpTestInterval days. If the device has no test log, its oldest calibration date
    ''' is compared against the bump interval instead. When no bump is queued, the calibration check
    ''' runs. Exceptions other than a thread abort propagate to the caller.
    ''' </summary>
    Private Sub CheckBumpAndCalibrationDate(ByVal dev As BaseDevice)

        Dim OleDbCon As OleDbCon = Nothing
        Dim ret As Integer
        Dim lastTestDate As Object
        Dim SQL As String

        Try
            OleDbCon = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
            SQL = "SELECT MIN(LAST_TEST_DATE) AS MIN_LAST_TEST_DATE"
            SQL &= " FROM Q_TESTLOG QT, Q_SENSOR QS, Q_DEVICE2 QD"
            ' Single quotes in the serial are doubled so the value stays one SQL string literal.
            SQL &= " WHERE QD.SERIAL_NO = '" & Replace(dev.SerialNo, "'", "''") & "'"
            SQL &= " AND QD.ID = QS.ID"
            SQL &= " AND QS.SERIAL_NO = QT.SERIAL_NO AND QS.SENSOR_NO = QT.SENSOR_NO"

            ' MIN over all joined sensor rows yields DBNull when no sensor of this device has a
            ' test log row, which selects the fallback branch.
            lastTestDate = OleDbCon.SelectSqlScalar(SQL)
            If Not lastTestDate Is DBNull.Value Then
                If g_Setting.AutoBumpTest = True _
                AndAlso Now > CDate(lastTestDate).AddDays(CDbl(g_Setting.BumpTestInterval)) Then
                    ' The auto process is scheduled WaitingTimeForAutoProcess seconds from now; a
                    ' setting of 10 means 10 seconds later.
                    m_AutoProcessTime = Now.AddSeconds(CDbl(g_Setting.WaitingTimeForAutoProcess))
                    dev.Status = BaseDevice.EnumStatus.BumpStandby
                    ' The LED is always written through the station at address 1, on the device's
                    ' own cradle channel. The returned code is not checked.
                    ret = g_Stations.ItemFromAddress(1).CradleLEDWrite(dev.CradleChannel, EnumLED.BLINK_ORANGE)
                Else
                    ' This runs while this method's connection is still open, so two connections
                    ' are held at once until CheckCalibrationDate returns.
                    CheckCalibrationDate(dev)
                End If
            Else
                ' The query uses calibration history as the reference point for the bump interval,
                ' aliased to the same column name as the test-date query.
                SQL = "SELECT MIN(LAST_CAL_DATE) AS MIN_LAST_TEST_DATE"
                SQL &= " FROM Q_CALLOG QC, Q_SENSOR QS, Q_DEVICE2 QD"
                SQL &= " WHERE QD.SERIAL_NO = '" & Replace(dev.SerialNo, "'", "''") & "'"
                SQL &= " AND QD.ID = QS.ID"
                SQL &= " AND QS.SERIAL_NO = QC.SERIAL_NO AND QS.SENSOR_NO = QC.SENSOR_NO"

                lastTestDate = OleDbCon.SelectSqlScalar(SQL)
                ' AndAlso keeps CDate from being evaluated when auto bump testing is off or there
                ' is no calibration record, so such a device goes straight to CheckCalibrationDate.
                If g_Setting.AutoBumpTest = True _
                AndAlso Not lastTestDate Is DBNull.Value _
                AndAlso Now > CDate(lastTestDate).AddDays(CDbl(g_Setting.BumpTestInterval)) Then
                    m_AutoProcessTime = Now.AddSeconds(CDbl(g_Setting.WaitingTimeForAutoProcess))
                    dev.Status = BaseDevice.EnumStatus.BumpStandby
                    ret = g_Stations.ItemFromAddress(1).CradleLEDWrite(dev.CradleChannel, EnumLED.BLINK_ORANGE)
                Else
                    CheckCalibrationDate(dev)
                End If
            End If

        Catch ep As ThreadAbortException
        Finally
            If Not OleDbCon Is Nothing Then
                OleDbCon.Disconnect()
                OleDbCon = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Calibration is due when the oldest last-calibration date among the device's sensors is older
    ''' than the device's own CalInterval in days, not a global setting. When there is no
    ''' calibration record, or auto calibration is off, the device's status is left unchanged.
    ''' </summary>
    Private Sub CheckCalibrationDate(ByVal dev As BaseDevice)

        Dim OleDbCon As OleDbCon = Nothing
        Dim ret As Integer
        Dim lastCalDate As Object
        Dim SQL As String

        Try
            OleDbCon = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
            SQL = "SELECT MIN(LAST_CAL_DATE) AS MIN_LAST_CAL_DATE"
            SQL &= " FROM Q_CALLOG QC, Q_SENSOR QS, Q_DEVICE2 QD"
            ' Unlike the bump query, this one filters on the calibration log's serial number and
            ' joins the device table through it.
            SQL &= " WHERE QC.SERIAL_NO = '" & Replace(dev.SerialNo, "'", "''") & "'"
            SQL &= " AND QD.SERIAL_NO = QC.SERIAL_NO"
            SQL &= " AND QC.SERIAL_NO = QS.SERIAL_NO AND QC.SENSOR_NO = QS.SENSOR_NO"

            lastCalDate = OleDbCon.SelectSqlScalar(SQL)
            If Not lastCalDate Is DBNull.Value Then
                If g_Setting.AutoCalibration = True _
                AndAlso Now > CDate(lastCalDate).AddDays(CDbl(dev.CalInterval)) Then
                    m_AutoProcessTime = Now.AddSeconds(CDbl(g_Setting.WaitingTimeForAutoProcess))
                    dev.Status = BaseDevice.EnumStatus.CalibrationStandby
                    ret = g_Stations.ItemFromAddress(1).CradleLEDWrite(dev.CradleChannel, EnumLED.BLINK_ORANGE)
                End If
            End If
        Catch ep As ThreadAbortException
        Finally
            If Not OleDbCon Is Nothing Then
                OleDbCon.Disconnect()
                OleDbCon = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Asks for confirmation, then prints the device list in landscape. Page rendering is left to
    ''' pdcDeviceList_Print, which reads the stream and layout prepared here.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As Global.System.EventArgs) Handles btnPrint.Click

        Dim msg As String                               'Message
        Dim ms As MemoryStream                          'Memory stream for making device list
        Dim pd As System.Drawing.Printing.PrintDocument 'Print Document
        Dim printer As String

        Try
            msg = g_ClsAppMessage.GetMessage("Message037")
            If MessageBox.Show(msg _
                , Application.ProductName _
                , MessageBoxButtons.OKCancel _
                , MessageBoxIcon.Question) = DialogResult.Cancel Then Exit Sub

            ' If the configured printer is not installed, the printer name is left unset and the
            ' system default printer is used.
            If g_ClsOther.ExistPrinter(g_Setting.Printer) = True Then
                printer = g_Setting.Printer
            Else
                printer = ""
            End If

            'Make stream to print as device list
            ms = MakeDeviceListStream(",")
            ' This reader is kept in a field because the PrintPage handler consumes it across
            ' pages.
            m_SRforPrint = New StreamReader(ms)

            pd = New System.Drawing.Printing.PrintDocument
            If printer <> "" Then pd.PrinterSettings.PrinterName = printer
            ' PrintDocument margins are in hundredths of an inch, so the left margin is 0.1 inch
            ' and the bottom margin is 0.8 inch.
            pd.DefaultPageSettings.Margins.Left = 10
            pd.DefaultPageSettings.Margins.Right = 40
            pd.DefaultPageSettings.Margins.Top = 40
            pd.DefaultPageSettings.Margins.Bottom = 80
            pd.DefaultPageSettings.Landscape = True
            ' The page counter is reset before each print job so numbering restarts at 1.
            m_CountPage = 1

            pd.DocumentName = Application.ProductName
            AddHandler pd.PrintPage, AddressOf pdcDeviceList_Print
            Try
                pd.Print()
            Catch ex As System.ComponentModel.Win32Exception
                ' A Win32Exception from Print is only written to debug output, and the user sees
                ' no error message.
                System.Diagnostics.Debug.WriteLine(ex.ErrorCode)
            End Try
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the comma-separated device list to a file the user chooses. FileMode.Create truncates
    ''' an existing file after the overwrite prompt.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim ms As MemoryStream
        Dim sr As StreamReader
        Dim datas As String
        Dim fs As FileStream
        Dim msg As String

        Try
            Dim sfdSample As New SaveFileDialog
            sfdSample.FileName = "Sample.csv"
            sfdSample.OverwritePrompt = True
            sfdSample.Filter = "Text files (*.csv)|*.csv|All files (*.*)|*.*"
            If sfdSample.ShowDialog = DialogResult.Cancel Then
                Exit Sub
            End If

            ms = MakeDeviceListStream(",")
            sr = New StreamReader(ms)
            datas = sr.ReadToEnd()
            ' Closing the reader also closes the memory stream, which is no longer needed once its
            ' text is in datas.
            sr.Close()
            fs = New FileStream(sfdSample.FileName, FileMode.Create)
            ' The text is written in the system's default ANSI code page. Disposing the writer
            ' also closes the underlying FileStream.
            Using sw As New StreamWriter(fs, System.Text.Encoding.Default)
                sw.Write(datas)
            End Using
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub btnClipBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClipBoard.Click
        Dim ms As MemoryStream
        Dim sr As StreamReader
        Dim datas As String
        Dim msg As String

        Try
            ' Tab separators let the text split into columns when it is pasted into a spreadsheet.
            ms = MakeDeviceListStream(vbTab)
            sr = New StreamReader(ms)
            datas = sr.ReadToEnd()
            sr.Close()
            ' Passing True keeps the data on the clipboard after the application exits.
            Clipboard.SetDataObject(datas, True)
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#Region " Auxiliary Process "

    ''' <summary>
    ''' Builds a title line from String191, then a header row, then one row per list item, each with
    ''' eight fields in a fixed order. Because each column is located with IndexOf on its header
    ''' object, the output order does not depend on the column positions in the list view. The
    ''' stream is returned positioned at its start and still open, and the caller must read and
    ''' dispose it.
    ''' </summary>
    Private Function MakeDeviceListStream(ByVal sep As String) As MemoryStream

        Dim itm As ListViewItem                     'Listview item
        Dim ms As MemoryStream                      'Memory stream
        Dim sw As StreamWriter                      'Stream writer
        Dim msg As String                           'Message
        Dim checkConnected As Boolean
        Dim sfSeibiki As StringFormat
        Dim sfNear As StringFormat

        sfNear = New StringFormat
        sfNear.Alignment = StringAlignment.Near
        sfSeibiki = New StringFormat
        sfSeibiki.Alignment = StringAlignment.Far

        checkConnected = Me.chkConnectedDevice.Checked
        ' The checkbox is cleared while the list is read. It is set back only if it was checked
        ' before, so an unchecked box stays unchecked.
        chkConnectedDevice.Checked = False

        ms = New MemoryStream
        sw = New StreamWriter(ms)
        msg = g_ClsAppMessage.GetMessage("String191")
        sw.Write(msg)
        sw.Write(ControlChars.CrLf)

        ' ReDim with 7 gives indices 0 through 7, one layout entry per exported column. These are
        ' reallocated on every call.
        ReDim m_PrintAttr(7)

        'From the Listview
        With lvwDevice.Columns
            sw.Write(.Item(.IndexOf(chdSerialNo)).Text)
            sw.Write(sep)
            sw.Write(.Item(.IndexOf(chdModel)).Text)
            sw.Write(sep)
            sw.Write(.Item(.IndexOf(chdStationID)).Text)
            sw.Write(sep)
            sw.Write(.Item(.IndexOf(chdUserID)).Text)
            sw.Write(sep)
            sw.Write(.Item(.IndexOf(chdNextTestDate)).Text)
            sw.Write(sep)
            sw.Write(.Item(.IndexOf(chdNextCalDate)).Text)
            sw.Write(sep)
            sw.Write(.Item(.IndexOf(chdCalInterval)).Text)
            sw.Write(sep)
            sw.Write(.Item(.IndexOf(chdSamInterval)).Text)
            sw.Write(ControlChars.CrLf)

            'Layout information for printing
            m_PrintAttr(0).Width = .Item(.IndexOf(chdSerialNo)).Width
            m_PrintAttr(1).Width = .Item(.IndexOf(chdModel)).Width
            m_PrintAttr(2).Width = .Item(.IndexOf(chdStationID)).Width
            m_PrintAttr(3).Width = .Item(.IndexOf(chdUserID)).Width
            m_PrintAttr(4).Width = .Item(.IndexOf(chdNextTestDate)).Width
            m_PrintAttr(5).Width = .Item(.IndexOf(chdNextCalDate)).Width
            m_PrintAttr(6).Width = .Item(.IndexOf(chdCalInterval)).Width
            m_PrintAttr(7).Width = .Item(.IndexOf(chdSamInterval)).Width

            m_PrintAttr(0).StrFormat = sfNear
            m_PrintAttr(1).StrFormat = sfNear
            m_PrintAttr(2).StrFormat = sfNear
            m_PrintAttr(3).StrFormat = sfNear
            m_PrintAttr(4).StrFormat = sfNear
            m_PrintAttr(5).StrFormat = sfNear
            ' The two interval columns are right-aligned when printed, and all other columns are
            ' left-aligned.
            m_PrintAttr(6).StrFormat = sfSeibiki
            m_PrintAttr(7).StrFormat = sfSeibiki
        End With

        For Each itm In lvwDevice.Items
            With lvwDevice.Columns
                ' Items whose model is CRADLE are excluded from every export.
                If itm.SubItems(.IndexOf(chdModel)).Text <> "CRADLE" Then
                    sw.Write(itm.SubItems(.IndexOf(chdSerialNo)).Text)
                    sw.Write(sep)
                    sw.Write(itm.SubItems(.IndexOf(chdModel)).Text)
                    sw.Write(sep)
                    sw.Write(itm.SubItems(.IndexOf(chdStationID)).Text)
                    sw.Write(sep)
                    sw.Write(itm.SubItems(.IndexOf(chdUserID)).Text)
                    sw.Write(sep)
                    sw.Write(itm.SubItems(.IndexOf(chdNextTestDate)).Text)
                    sw.Write(sep)
                    sw.Write(itm.SubItems(.IndexOf(chdNextCalDate)).Text)
                    sw.Write(sep)
                    sw.Write(itm.SubItems(.IndexOf(chdCalInterval)).Text)
                    sw.Write(sep)
                    sw.Write(itm.SubItems(.IndexOf(chdSamInterval)).Text)
                    sw.Write(ControlChars.CrLf)
                End If
            End With
        Next

        ' The writer buffers internally, so it must flush before the stream is rewound. Without
        ' this, readers would see missing or truncated text.
        sw.Flush()
        ' The stream is rewound so callers read from the first byte. The writer is not closed,
        ' because closing it would also close the stream being returned.
        ms.Seek(0, SeekOrigin.Begin)

        If checkConnected = True Then
            chkConnectedDevice.Checked = checkConnected
        End If

        Return ms

    End Function

#End Region

#End Region

End Class
