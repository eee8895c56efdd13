' Fills the history detail pane of the log form for the entry the user picked: it works out the
' kind of history from the selected tree node, reads the key fields of the selected row in
' lvwHistory, and runs two OLE DB queries. The first query fills the header text boxes and decides
' which extra panels of lhdHeader are shown. The second query, skipped for the device kind (Mode
' 5), rebuilds the columns and rows of lhdHeader.lvwSensor. Stored sentinel codes become display
' strings, and other readings are formatted with DigitToFormat2. The connection is opened once and
' closed in the Finally block, whatever happens in between.
Imports System.Data.OleDb
Imports CalibrationStation.General

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs a node selected in tvwHistory and at least one selected item in lvwHistory, because
    ''' both are read at once and neither is checked for Nothing. The Mode worked out at the start
    ''' picks the SQL text, the header panels, the list columns and the row formatting, so all four
    ''' Select Case blocks must keep the same set of Mode values.
    ''' </summary>
    Private Sub RefreshHistoryDetail()
        '------------------------------------------------------------------------------
        ' Fuction Name     : RefreshHistoryDetail
        ' Function         : Refresh History data on TreeView
        '                  : Refresh History detail list on ListView
        ' Parameter        : None
        ' Used Fuctions    : DigitToFormat2
        '                  : DBNull2NullStr
        '------------------------------------------------------------------------------
        Dim OleCn As CalibrationStation.General.OleDbCon

        ' One reader variable serves both queries in turn, and each reader is closed before the
        ' variable is given the next result set.
        Dim rsTemp As OleDbDataReader

        Dim i As Short      'Loop value
        Dim Mode As Integer
        Dim Number As Integer
        Dim GasStation As String
        Dim strSql As String
        Dim lngLoop As Integer
        Dim objItem As ListViewItem
        Dim strTemp As String
        Dim serial As String
        Dim itemname As String
        ' Turned on in the row loop when a %LEL sensor's maximum or value is above its SCALE. At
        ' the end it makes modes 1 and 4 call LelVolChange.
        Dim blnLEL As Boolean = False
        Dim sampleid As String
        Dim samdate As Date
        Dim modelx As String
        Dim memo As String
        ' These ordinals are looked up once, after the sensor query opens, so the row loop can
        ' read by index. Only the ones named in the current mode's SELECT list are set. The others
        ' stay 0 and that mode's branch never reads them.
        Dim nColIdxSensor As Integer
        Dim nColIdxUnit As Integer
        Dim nColIdxDigit As Integer
        Dim nColIdxAvg As Integer
        Dim nColIdxMax As Integer
        Dim nColIdxMin As Integer
        Dim nColIdxMaxDate As Integer
        Dim nColIdxMinDate As Integer
        Dim nColIdxScale As Integer
        Dim nColIdxBeforeCal As Integer
        Dim nColIdxAfterCal As Integer
        Dim nColIdxAlarm1 As Integer
        Dim nColIdxAlarm2 As Integer
        Dim nColIdxVal As Integer
        Dim nColIdxResult As Integer
        Dim nColIdxJudge As Integer
        Dim nColIdxConcentration As Integer
        Dim strColSensor As String
        Dim strColUnit As String

        ' Get History class
        strTemp = tvwHistory.SelectedNode.FullPath
        ' With rdbType checked, the class name is the parent node's text. For FullPath
        ' "Root\Cal\Item", InStrRev gives 9, Substring(0, 8) leaves "Root\Cal", InStrRev then
        ' gives 5, and Mid from 6 returns "Cal". This branch needs at least one backslash in the
        ' path, or Substring gets a length of -1.
        If rdbType.Checked Then
            strTemp = strTemp.Substring(0, InStrRev(strTemp, "\") - 1)
            strTemp = Mid(strTemp, InStrRev(strTemp, "\") + 1)
        Else
            ' InStrRev's 1-based position of the last backslash is also the 0-based index of the
            ' character after it. So "Root\Cal" gives 5, and Substring(5) returns "Cal", the
            ' selected node's own text.
            strTemp = strTemp.Substring(InStrRev(strTemp, "\"))
        End If
        ' The node text is compared with localized message strings, so the mapping follows the
        ' current message set. A text that matches none of them leaves Mode at 0, and Mode 0
        ' matches none of the later cases.
        Select Case strTemp
            Case g_ClsAppMessage.GetMessage("String061")
                Mode = 4
            Case g_ClsAppMessage.GetMessage("String062")
                Mode = 1
            Case g_ClsAppMessage.GetMessage("String063")
                Mode = 2
            Case g_ClsAppMessage.GetMessage("String064")
                Mode = 6
            Case g_ClsAppMessage.GetMessage("String065")
                ' This class returns before any database work, so the pane keeps whatever it
                ' showed before.
                Exit Sub
            Case g_ClsAppMessage.GetMessage("String066")
                Mode = 5
        End Select

        ' Pickup selected history number
        Number = lvwHistory.SelectedItems(0).SubItems(9).Text
        ' Every query below is keyed on Number, taken from column 9 of the selected row and
        ' converted implicitly to Integer. These fixed column positions must match the layout used
        ' when lvwHistory is filled.
        serial = lvwHistory.SelectedItems(0).SubItems(1).Text ' serial number
        sampleid = lvwHistory.SelectedItems(0).SubItems(LVM_HISTORY_LOGNO_COL).Text
        ' CDate parses the list text using the current culture. The date is later rewritten in "s"
        ' format, so queries compare it with stored times to the whole second.
        samdate = CDate(lvwHistory.SelectedItems(0).SubItems(5).Text)
        modelx = lvwHistory.SelectedItems(0).SubItems(4).Text

        ' Cleared before Try so the Finally block can tell whether the constructor got as far as
        ' creating a connection.
        OleCn = Nothing
        Try
            ' The one connection used by both queries. It stays open until Disconnect in Finally,
            ' which also runs when a query or a field read throws.
            OleCn = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, LVM_HISTORY_LOGNO_COL)
            ' Stays empty if Mode matches none of the cases below.
            strSql = ""
            Select Case Mode
                ' If history is sample log or deferred log
                Case 1, 4
                    strSql = "SELECT"
                    ' For GX-2009 the serial, station and user come from the log header row. For
                    ' other models they come from the device row.
                    If modelx = "GX-2009" Then
                        strSql = strSql & " TH.SERIAL_NO, TH.STATION, TH.USER, TH.SAM_DATE AS LOG_DATE,"
                    Else
                        strSql = strSql & " TD.SERIAL_NO, TD.STATION, TD.USER, TH.SAM_DATE AS LOG_DATE,"
                    End If
                    strSql = strSql & " TH.SAM_COUNT, TH.SAM_INTERVAL"
                    strSql = strSql & " FROM T_LOG_HEAD AS TH, T_DEVICE AS TD"
                    ' Number is a numeric ID and is concatenated as is. The sample ID goes inside
                    ' a quoted literal, so single quotes are doubled first, turning A'1 into A''1.
                    strSql = strSql & " WHERE TH.ID = " & Number
                    strSql = strSql & " AND TH.SAM_ID = '" & sampleid.Replace("'", "''") & "'"
                    ' SEND_NO = 0 limits the join to the one device row with that send number for
                    ' the ID.
                    strSql = strSql & " AND TH.ID = TD.ID AND TD.SEND_NO = 0"
                Case 2
                    strSql = "SELECT"
                    strSql = strSql & " TD.SERIAL_NO, TD.STATION, TD.USER, TC.CAL_DATE AS LOG_DATE"
                    strSql = strSql & " FROM T_CALLOG AS TC, T_DEVICE AS TD"
                    strSql = strSql & " WHERE TC.ID = " & Number
                    ' Format "s" gives yyyy-MM-ddTHH:mm:ss, and replacing T with a space gives the
                    ' yyyy-MM-dd HH:mm:ss form used between # marks as a date literal in the SQL.
                    ' Fractions of a second are dropped, so the stored value must match to the
                    ' second.
                    strSql = strSql & " AND TC.CAL_DATE = #" & Format(samdate, "s").Replace("T", " ") & "#"
                    strSql = strSql & " AND TC.ID = TD.ID AND TC.SEND_NO = TD.SEND_NO AND CAL_NO > 0"
                    ' The two halves differ only in which date column must equal the selected
                    ' time, CAL_DATE or CAL_DATE_PC. UNION returns rows matching either and merges
                    ' a row that matches both.
                    strSql = strSql & " UNION"
                    strSql = strSql & " SELECT"
                    strSql = strSql & " TD.SERIAL_NO, TD.STATION, TD.USER, TC.CAL_DATE_PC AS LOG_DATE"
                    strSql = strSql & " FROM T_CALLOG AS TC, T_DEVICE AS TD"
                    strSql = strSql & " WHERE TC.ID = " & Number
                    strSql = strSql & " AND TC.CAL_DATE_PC = #" & Format(samdate, "s").Replace("T", " ") & "#"
                    strSql = strSql & " AND TC.ID = TD.ID AND TC.SEND_NO = TD.SEND_NO AND CAL_NO > 0"
                Case 6
                    strSql = "SELECT"
                    strSql = strSql & " TD.SERIAL_NO, TD.STATION, TD.USER, TT.TEST_DATE AS LOG_DATE"
                    strSql = strSql & " FROM T_TESTLOG AS TT, T_DEVICE AS TD"
                    strSql = strSql & " WHERE TT.ID = " & Number
                    strSql = strSql & " AND TT.TEST_DATE = #" & Format(samdate, "s").Replace("T", " ") & "#"
                    strSql = strSql & " AND TT.ID = TD.ID AND TT.SEND_NO = TD.SEND_NO"
                Case 5
                    ' Change Datetime -> Other(for Operator & Memo)
                    strSql = "SELECT"
                    ' Device entries show LOAD_DATE as their date and also fetch MEMO and
                    ' OPERATOR, which only the Mode 5 branch below reads.
                    strSql = strSql & " TD.SERIAL_NO, TD.STATION, TD.USER, TD.LOAD_DATE AS LOG_DATE, TD.MEMO, TD.OPERATOR"
                    strSql = strSql & " FROM T_DEVICE AS TD"
                    strSql = strSql & " WHERE TD.ID = " & Number
                    ' The list's sample ID column holds the send number here. Val reads its
                    ' leading digits, so "12" gives 12, "3x" gives 3 and an empty string gives 0.
                    strSql = strSql & " AND TD.SEND_NO = " & Val(sampleid)
            End Select

            ' The caption beside the date box is chosen by Mode. Modes 2 and 6 share one caption,
            ' and Mode 5 falls into the last branch.
            If Mode = 1 Then
                lhdHeader.lblDateTime.Text = g_ClsAppMessage.GetMessage("String106")
            ElseIf Mode = 4 Then
                lhdHeader.lblDateTime.Text = g_ClsAppMessage.GetMessage("String107")
            ElseIf Mode = 2 Or Mode = 6 Then
                lhdHeader.lblDateTime.Text = g_ClsAppMessage.GetMessage("String108")
            Else
                lhdHeader.lblDateTime.Text = g_ClsAppMessage.GetMessage("String068")
            End If

            ' Only the first row is read, so the header shows one record even if the join returns
            ' more. The code expects at least one row, because GetValue is called without checking
            ' the result of Read.
            rsTemp = OleCn.SelectSql(strSql)
            rsTemp.Read()
            ' SERIAL_NO is assigned directly, while station and user go through DBNull2NullStr so
            ' a null column can still be shown.
            lhdHeader.txtSerialNo.Text = rsTemp.GetValue(rsTemp.GetOrdinal("SERIAL_NO"))
            lhdHeader.txtStationID.Text = g_ClsStringHandler.DBNull2NullStr(rsTemp.GetValue(rsTemp.GetOrdinal("STATION")))
            lhdHeader.txtUserID.Text = g_ClsStringHandler.DBNull2NullStr(rsTemp.GetValue(rsTemp.GetOrdinal("USER")))
            ' "G" shows the LOG_DATE alias, whichever source column it came from, as the culture's
            ' short date with long time.
            lhdHeader.txtDateTime.Text = Format(rsTemp.GetValue(rsTemp.GetOrdinal("LOG_DATE")), "G")

            ' Turn off detail extension panel of header pane
            Select Case Mode
                ' Modes 1 and 4 show the trend panel and the sample count and interval. These two
                ' columns are in only this mode's header SELECT, so reading them in another branch
                ' would fail.
                Case 1, 4
                    lhdHeader.pnlOperator.Visible = False
                    lhdHeader.pnlPrint.Visible = False
                    lhdHeader.pnlHistoryDetailTrend.Visible = True
                    lhdHeader.txtSampleCount.Text = rsTemp.GetValue(rsTemp.GetOrdinal("SAM_COUNT"))
                    lhdHeader.txtSampleInterval.Text = rsTemp.GetValue(rsTemp.GetOrdinal("SAM_INTERVAL"))
                    lhdHeader.txtMemo.Visible = False
                    lhdHeader.lvwSensor.Visible = True
                Case 2
                    lhdHeader.pnlOperator.Visible = False
                    lhdHeader.pnlHistoryDetailTrend.Visible = False
                    lhdHeader.pnlPrint.Visible = True
                    lhdHeader.btnPrint.Enabled = True
                    ' LogType is the only value that differs between Modes 2 and 6 here. Both show
                    ' the print panel with the button enabled.
                    lhdHeader.LogType = 0
                    lhdHeader.txtMemo.Visible = False
                    lhdHeader.lvwSensor.Visible = True
                Case 6
                    ' Change <Operator> -> <Tester>
                    lhdHeader.pnlOperator.Visible = False
                    lhdHeader.pnlHistoryDetailTrend.Visible = False
                    lhdHeader.pnlPrint.Visible = True
                    lhdHeader.btnPrint.Enabled = True
                    lhdHeader.LogType = 1
                    lhdHeader.txtMemo.Visible = False
                    lhdHeader.lvwSensor.Visible = True
                ' Mode 5 shows the operator panel and the memo text box in place of the sensor
                ' list, and it runs no second query.
                Case 5
                    lhdHeader.pnlPrint.Visible = False
                    lhdHeader.pnlHistoryDetailTrend.Visible = False
                    lhdHeader.pnlOperator.Visible = True
                    lhdHeader.txtOperator.Text = g_ClsStringHandler.DBNull2NullStr(rsTemp.GetValue(rsTemp.GetOrdinal("OPERATOR")))
                    memo = g_ClsStringHandler.DBNull2NullStr(rsTemp.GetValue(rsTemp.GetOrdinal("MEMO")))
                    ' The memo is copied into a local before the reader closes, and it is put into
                    ' txtMemo only after the list has been reset.
                    rsTemp.Close()
                    lhdHeader.lvwSensor.Clear()
                    ' The sensor list is cleared and given one wide column even though it is
                    ' hidden just below. The final width pass still runs over this column.
                    lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String067"), 500, HorizontalAlignment.Center)
                    lhdHeader.txtMemo.Visible = True
                    lhdHeader.lvwSensor.Visible = False
                    lhdHeader.txtMemo.Text = memo
            End Select
            ' Closes the header reader on every mode before rsTemp is reused for the sensor query.
            rsTemp.Close()

            ' Create SQL statement for sensor data
            If Mode <> 5 Then
                ' Each SELECT list below names the columns that the matching branch of the ordinal
                ' lookup asks for, so a column renamed or dropped here makes GetOrdinal throw.
                Select Case Mode
                    Case 4
                        strSql = "SELECT"
                        ' Mode 4 takes average, maximum, minimum and their times from T_LOG_HEAD,
                        ' one row per sensor number. It joins them to Q_SENSOR_L for name, unit
                        ' and digit count, limited to SEND_NO = 0.
                        strSql = strSql & " QS.SENSOR, QS.UNIT, TH.AVGVAL, TH.MAXVAL, TH.MAXDATE, TH.MINVAL, TH.MINDATE, QS.DIGIT, TH.SCALE"
                        strSql = strSql & " FROM T_LOG_HEAD AS TH, Q_SENSOR_L AS QS"
                        strSql = strSql & " WHERE TH.ID = " & Number
                        strSql = strSql & " AND TH.SAM_ID = '" & sampleid.Replace("'", "''") & "'"
                        strSql = strSql & " AND TH.ID = QS.ID AND TH.SENSOR_NO = QS.SENSOR_NO AND QS.SEND_NO = 0"
                        strSql = strSql & " ORDER BY QS.SENSOR_NO"
                    Case 1
                        ' If history is deferred log
                        Dim SampleCount, SampleInterval As Integer

                        SampleCount = lhdHeader.txtSampleCount.Text
                        SampleInterval = lhdHeader.txtSampleInterval.Text

                        ' The two branches differ only in where ALARM1 and ALARM2 come from: the
                        ' log header for GX-2009, the sensor query for other models.
                        If modelx = "GX-2009" Then '1.GX-2009
                            strSql = "SELECT"
                            strSql = strSql & " QS.SENSOR, QS.UNIT, TH.SCALE, TH.ALARM1, TH.ALARM2, QL.VAL, QS.DIGIT"
                            strSql = strSql & " FROM T_LOG_HEAD AS TH, Q_SENSOR_L AS QS,"
                            ' The derived table QL takes VAL from T_LOG for this ID and sample ID
                            ' at exactly the selected sample time. It is joined to the header by
                            ' SENSOR_NO so a value lines up with the sensor of the same number.
                            strSql = strSql & " (SELECT TOP 1 SENSOR_NO, VAL FROM T_LOG"
                            strSql = strSql & " WHERE ID = " & Number
                            strSql = strSql & " AND SAM_ID = '" & sampleid.Replace("'", "''") & "'"
                            strSql = strSql & " AND SAM_DATE = #" & Format(samdate, "s").Replace("T", " ") & "#"
                            strSql = strSql & " ORDER BY SAM_DATE) AS QL"
                            strSql = strSql & " WHERE TH.ID = " & Number
                            strSql = strSql & " AND TH.SAM_ID = '" & sampleid.Replace("'", "''") & "'"
                            strSql = strSql & " AND TH.ID = QS.ID AND TH.SENSOR_NO = QS.SENSOR_NO AND QS.SEND_NO = 0"
                            strSql = strSql & " AND TH.SENSOR_NO = QL.SENSOR_NO"
                            strSql = strSql & " ORDER BY QS.SENSOR_NO"
                        Else                       '2.other
                            strSql = "SELECT"
                            strSql = strSql & " QS.SENSOR, QS.UNIT, TH.SCALE, QS.ALARM1, QS.ALARM2, QL.VAL, QS.DIGIT"
                            strSql = strSql & " FROM T_LOG_HEAD AS TH, Q_SENSOR_L AS QS,"
                            strSql = strSql & " (SELECT TOP 1 SENSOR_NO, VAL FROM T_LOG"
                            strSql = strSql & " WHERE ID = " & Number
                            strSql = strSql & " AND SAM_ID = '" & sampleid.Replace("'", "''") & "'"
                            strSql = strSql & " AND SAM_DATE = #" & Format(samdate, "s").Replace("T", " ") & "#"
                            strSql = strSql & " ORDER BY SAM_DATE) AS QL"
                            strSql = strSql & " WHERE TH.ID = " & Number
                            strSql = strSql & " AND TH.SAM_ID = '" & sampleid.Replace("'", "''") & "'"
                            strSql = strSql & " AND TH.ID = QS.ID AND TH.SENSOR_NO = QS.SENSOR_NO AND QS.SEND_NO = 0"
                            strSql = strSql & " AND TH.SENSOR_NO = QL.SENSOR_NO"
                            strSql = strSql & " ORDER BY QS.SENSOR_NO"
                        End If
                    Case 2
                        strSql = "SELECT"
                        strSql = strSql & " QS.SENSOR, QS.UNIT, TC.BEFORE_CAL, TC.AFTER_CAL, TC.JUDGE, QS.DIGIT, QS.SENSOR_NO"
                        strSql = strSql & " FROM T_CALLOG AS TC, Q_SENSOR_L AS QS"
                        strSql = strSql & " WHERE TC.ID = " & Number
                        strSql = strSql & " AND TC.CAL_DATE = #" & Format(samdate, "s").Replace("T", " ") & "#"
                        ' The same two date columns are tried as in the header query, and each
                        ' half also joins on SEND_NO and SENSOR_NO so readings pair with the
                        ' sensor settings of the same send.
                        strSql = strSql & " AND TC.ID = QS.ID AND TC.SEND_NO = QS.SEND_NO AND TC.SENSOR_NO = QS.SENSOR_NO AND CAL_NO > 0"
                        strSql = strSql & " ORDER BY QS.SENSOR_NO"
                        strSql = strSql & " UNION"
                        strSql = strSql & " SELECT"
                        strSql = strSql & " QS.SENSOR, QS.UNIT, TC.BEFORE_CAL, TC.AFTER_CAL, TC.JUDGE, QS.DIGIT, QS.SENSOR_NO"
                        strSql = strSql & " FROM T_CALLOG AS TC, Q_SENSOR_L AS QS"
                        strSql = strSql & " WHERE TC.ID = " & Number
                        strSql = strSql & " AND TC.CAL_DATE_PC = #" & Format(samdate, "s").Replace("T", " ") & "#"
                        strSql = strSql & " AND TC.ID = QS.ID AND TC.SEND_NO = QS.SEND_NO AND TC.SENSOR_NO = QS.SENSOR_NO AND CAL_NO > 0"
                        strSql = strSql & " ORDER BY QS.SENSOR_NO"
                    Case 6
                        strSql = "SELECT"
                        ' Test logs return TEST_RESULT and CONCENTRATION per sensor, joined on ID,
                        ' SEND_NO and SENSOR_NO like the calibration query.
                        strSql = strSql & " QS.SENSOR, QS.UNIT, TT.TEST_RESULT, TT.CONCENTRATION, TT.JUDGE, QS.DIGIT"
                        strSql = strSql & " FROM T_TESTLOG AS TT, Q_SENSOR_L AS QS"
                        strSql = strSql & " WHERE TT.ID = " & Number
                        strSql = strSql & " AND TT.TEST_DATE = #" & Format(samdate, "s").Replace("T", " ") & "#"
                        strSql = strSql & " AND TT.ID = QS.ID AND TT.SEND_NO = QS.SEND_NO AND TT.SENSOR_NO = QS.SENSOR_NO"
                        strSql = strSql & " ORDER BY QS.SENSOR_NO"
                End Select

                ' Add colunm to listview control
                rsTemp = OleCn.SelectSql(strSql)
                ' Clear removes both items and columns, so the columns are rebuilt on every call
                ' and can differ from the previous mode. The LEL flag is reset here and set again
                ' by any %LEL row below.
                lhdHeader.lvwSensor.Clear()
                lhdHeader.LEL = False

                ' SENSOR, UNIT and DIGIT are in every sensor query, so their ordinals are looked
                ' up before the mode split.
                nColIdxSensor = rsTemp.GetOrdinal("SENSOR")
                nColIdxUnit = rsTemp.GetOrdinal("UNIT")
                nColIdxDigit = rsTemp.GetOrdinal("DIGIT")

                ' If history is autolog
                Select Case Mode
                    ' Six columns: the sensor label, then average, minimum and maximum, then the
                    ' minimum and maximum times. The row loop adds subitems in this same order.
                    Case 4
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String081"), 80, HorizontalAlignment.Left)
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String082"), 60, HorizontalAlignment.Right)
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String083"), 60, HorizontalAlignment.Right)
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String084"), 60, HorizontalAlignment.Right)
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String085"), 190, HorizontalAlignment.Left)
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String086"), 190, HorizontalAlignment.Left)
                        nColIdxAvg = rsTemp.GetOrdinal("AVGVAL")
                        nColIdxMin = rsTemp.GetOrdinal("MINVAL")
                        nColIdxMax = rsTemp.GetOrdinal("MAXVAL")
                        nColIdxMinDate = rsTemp.GetOrdinal("MINDATE")
                        nColIdxMaxDate = rsTemp.GetOrdinal("MAXDATE")
                        nColIdxScale = rsTemp.GetOrdinal("SCALE")
                    Case 1
                        ' If history is deferred log
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String181"), 80, HorizontalAlignment.Left)
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String182"), 80, HorizontalAlignment.Right)
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String183"), 80, HorizontalAlignment.Right)
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String184"), 80, HorizontalAlignment.Right)
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String185"), 100, HorizontalAlignment.Right)
                        nColIdxScale = rsTemp.GetOrdinal("SCALE")
                        nColIdxAlarm1 = rsTemp.GetOrdinal("ALARM1")
                        nColIdxAlarm2 = rsTemp.GetOrdinal("ALARM2")
                        nColIdxVal = rsTemp.GetOrdinal("VAL")
                    Case 2
                        ' Four columns: sensor label, the value before calibration, the value
                        ' after it and the pass or fail result.
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String091"), 80, HorizontalAlignment.Left)
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String092"), 100, HorizontalAlignment.Right)
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String093"), 100, HorizontalAlignment.Right)
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String098"), 60, HorizontalAlignment.Center)
                        nColIdxBeforeCal = rsTemp.GetOrdinal("BEFORE_CAL")
                        nColIdxAfterCal = rsTemp.GetOrdinal("AFTER_CAL")
                        nColIdxJudge = rsTemp.GetOrdinal("JUDGE")
                    Case 6
                        ' Four columns: sensor label, test result, concentration and pass or fail,
                        ' in the order the Mode 6 branch adds them.
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String101"), 80, HorizontalAlignment.Left)
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String103"), 100, HorizontalAlignment.Right)
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String104"), 80, HorizontalAlignment.Right)
                        lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String105"), 60, HorizontalAlignment.Center)
                        nColIdxResult = rsTemp.GetOrdinal("TEST_RESULT")
                        nColIdxConcentration = rsTemp.GetOrdinal("CONCENTRATION")
                        nColIdxJudge = rsTemp.GetOrdinal("JUDGE")
                End Select

                ' Add item to listview control
                Do While rsTemp.Read()
                    ' Any %LEL row sets the LEL flag and VolDigit 1. Later rows can overwrite
                    ' VolDigit, so the last matching row decides its final value.
                    If rsTemp.GetValue(nColIdxUnit) = "%LEL" Then
                        lhdHeader.LEL = True
                        lhdHeader.VolDigit = 1
                    End If
                    ' When isHC returns 2 for this sensor and unit, VolDigit takes the row's
                    ' DIGIT. Because this runs after the %LEL test, it wins when both apply to the
                    ' same row.
                    If g_ClsConvertUnit.isHC(rsTemp.GetValue(nColIdxSensor), rsTemp.GetValue(nColIdxUnit)) = 2 Then
                        lhdHeader.VolDigit = rsTemp.GetValue(nColIdxDigit)
                    End If

                    ' If history is autolog
                    Select Case Mode
                        Case 4
                            ' Each row's label is the sensor name followed by its unit in
                            ' brackets, e.g. "CH4(%LEL)".
                            objItem = lhdHeader.lvwSensor.Items.Add(rsTemp.GetValue(nColIdxSensor) & "(" & rsTemp.GetValue(nColIdxUnit) & ")")
                            ' Sentinel codes are tested after CInt rounding: -1 shows "---", -2
                            ' "OVER", -3 "FAIL" and -121 "*****". Any other value, such as 12.5,
                            ' is formatted by DigitToFormat2 with the row's DIGIT.
                            Select Case CInt(rsTemp.GetValue(nColIdxAvg))
                                Case -1
                                    objItem.SubItems.Add("---")
                                Case -2
                                    objItem.SubItems.Add("OVER")
                                Case -3
                                    objItem.SubItems.Add("FAIL")
                                Case -121 ' ADD 100307
                                    objItem.SubItems.Add("*****")
                                Case Else
                                    ' DigitToFormat2 gets the raw value and the sensor's DIGIT, so
                                    ' the shown precision can differ between sensors in one list.
                                    strTemp = g_ClsOther.DigitToFormat2(rsTemp.GetValue(nColIdxAvg), rsTemp.GetValue(nColIdxDigit))
                                    objItem.SubItems.Add(strTemp)
                            End Select
                            Select Case CInt(rsTemp.GetValue(nColIdxMin))
                                Case -1
                                    objItem.SubItems.Add("---")
                                Case -2
                                    objItem.SubItems.Add("OVER")
                                Case -3
                                    objItem.SubItems.Add("FAIL")
                                Case -121 ' ADD 100307
                                    objItem.SubItems.Add("*****")
                                Case Else
                                    strTemp = g_ClsOther.DigitToFormat2(rsTemp.GetValue(nColIdxMin), rsTemp.GetValue(nColIdxDigit))
                                    objItem.SubItems.Add(strTemp)
                            End Select
                            Select Case CInt(rsTemp.GetValue(nColIdxMax))
                                Case -1
                                    objItem.SubItems.Add("---")
                                Case -2
                                    objItem.SubItems.Add("OVER")
                                Case -3
                                    objItem.SubItems.Add("FAIL")
                                Case -121 ' ADD 100307
                                    objItem.SubItems.Add("*****")
                                Case Else
                                    strTemp = g_ClsOther.DigitToFormat2(rsTemp.GetValue(nColIdxMax), rsTemp.GetValue(nColIdxDigit))
                                    objItem.SubItems.Add(strTemp)
                                    ' Only a real maximum reaching this branch can set the flag.
                                    ' It must be above SCALE on a %LEL sensor, so a maximum equal
                                    ' to SCALE does not count.
                                    If rsTemp.GetValue(nColIdxUnit) = "%LEL" _
                                            AndAlso rsTemp.GetValue(nColIdxMax) > rsTemp.GetValue(nColIdxScale) Then
                                        blnLEL = True
                                    End If
                            End Select
                            ' The DBNull test comes first so the date comparison never gets a
                            ' null. A stored 1/1/1900 shows "*****", and any other time is shown
                            ' in "G" format.
                            If rsTemp.GetValue(nColIdxMinDate) Is DBNull.Value Then
                                objItem.SubItems.Add("---")
                            ElseIf rsTemp.GetValue(nColIdxMinDate) = #1/1/1900# Then
                                objItem.SubItems.Add("*****")
                            Else
                                objItem.SubItems.Add(Format(rsTemp.GetValue(nColIdxMinDate), "G"))
                            End If
                            If rsTemp.GetValue(nColIdxMaxDate) Is DBNull.Value Then
                                objItem.SubItems.Add("---")
                            ElseIf rsTemp.GetValue(nColIdxMaxDate) = #1/1/1900# Then
                                objItem.SubItems.Add("*****")
                            Else
                                objItem.SubItems.Add(Format(rsTemp.GetValue(nColIdxMaxDate), "G"))
                            End If
                        Case 1
                            ' If history is deferred log
                            objItem = lhdHeader.lvwSensor.Items.Add(rsTemp.GetValue(nColIdxSensor) _
                                                & "(" & rsTemp.GetValue(nColIdxUnit) & ")")

                            ' Scale has only one sentinel, -1. Any other number, negatives
                            ' included, is formatted as a reading.
                            If rsTemp.GetValue(nColIdxScale) = -1 Then
                                objItem.SubItems.Add("---")
                            Else
                                strTemp = g_ClsOther.DigitToFormat2(rsTemp.GetValue(nColIdxScale), rsTemp.GetValue(nColIdxDigit))
                                objItem.SubItems.Add(strTemp)
                            End If

                            ' Alarm levels accept only the -1 and -121 sentinels. The OVER and
                            ' FAIL codes, -2 and -3, would be formatted as numbers here.
                            Select Case CInt(rsTemp.GetValue(nColIdxAlarm1))
                                Case -1
                                    objItem.SubItems.Add("---")
                                Case -121
                                    objItem.SubItems.Add("*****")
                                Case Else
                                    strTemp = g_ClsOther.DigitToFormat2(rsTemp.GetValue(nColIdxAlarm1), rsTemp.GetValue(nColIdxDigit))
                                    objItem.SubItems.Add(strTemp)
                            End Select
                            Select Case CInt(rsTemp.GetValue(nColIdxAlarm2))
                                Case -1
                                    objItem.SubItems.Add("---")
                                Case -121
                                    objItem.SubItems.Add("*****")
                                Case Else
                                    strTemp = g_ClsOther.DigitToFormat2(rsTemp.GetValue(nColIdxAlarm2), rsTemp.GetValue(nColIdxDigit))
                                    objItem.SubItems.Add(strTemp)
                            End Select
                            ' The logged value uses the full sentinel set, and like the Mode 4
                            ' maximum it sets the LEL flag when above SCALE on a %LEL sensor.
                            Select Case CInt(rsTemp.GetValue(nColIdxVal))
                                Case -1
                                    objItem.SubItems.Add("---")
                                Case -2
                                    objItem.SubItems.Add("OVER")
                                Case -3
                                    objItem.SubItems.Add("FAIL")
                                Case -121
                                    objItem.SubItems.Add("*****")
                                Case Else
                                    strTemp = g_ClsOther.DigitToFormat2(rsTemp.GetValue(nColIdxVal), rsTemp.GetValue(nColIdxDigit))
                                    objItem.SubItems.Add(strTemp)
                                    If rsTemp.GetValue(nColIdxUnit) = "%LEL" _
                                        AndAlso rsTemp.GetValue(nColIdxVal) > rsTemp.GetValue(nColIdxScale) Then
                                        blnLEL = True
                                    End If
                            End Select
                        Case 2
                            ' An after-calibration value below -3 marks a failed step, not a
                            ' reading. Such a row gets "---" for both values and an error text in
                            ' the result column, and a missing sensor name shows as "---".
                            If rsTemp.GetValue(nColIdxAfterCal) < -3 Then
                                If g_ClsStringHandler.DBNull2NullStr(rsTemp.GetValue(nColIdxSensor)) = "" Then
                                    objItem = lhdHeader.lvwSensor.Items.Add("---")
                                Else
                                    objItem = lhdHeader.lvwSensor.Items.Add(rsTemp.GetValue(nColIdxSensor) _
                                                    & "(" & rsTemp.GetValue(nColIdxUnit) & ")")
                                End If
                                objItem.SubItems.Add("---")
                                objItem.SubItems.Add("---")
                                ' Error codes start below -3: -4 is insufficient flow, -5
                                ' communication error, -6 zero calibration fail and -7 timeout.
                                ' Any other value below -3, such as -9, shows "SYSTEM ERROR".
                                Select Case CInt(rsTemp.GetValue(nColIdxAfterCal))
                                    Case -3 - 1
                                        objItem.SubItems.Add("INSUFFICIENT FLOW")
                                    Case -3 - 2
                                        objItem.SubItems.Add("COMMUNICATION ERROR")
                                    Case -3 - 3
                                        objItem.SubItems.Add("ZERO CALIBRATION FAIL")
                                    Case -3 - 4
                                        objItem.SubItems.Add("TIMEOUT")
                                    Case Else
                                        objItem.SubItems.Add("SYSTEM ERROR")
                                End Select
                            Else
                                objItem = lhdHeader.lvwSensor.Items.Add(rsTemp.GetValue(nColIdxSensor) _
                                                    & "(" & rsTemp.GetValue(nColIdxUnit) & ")")
                                ' For a normal calibration row, -1 in either value shows "---".
                                ' Other values, including -2 and -3, are formatted as numbers.
                                If rsTemp.GetValue(nColIdxBeforeCal) = -1 Then
                                    objItem.SubItems.Add("---")
                                Else
                                    strTemp = g_ClsOther.DigitToFormat2(rsTemp.GetValue(nColIdxBeforeCal), rsTemp.GetValue(nColIdxDigit))
                                    objItem.SubItems.Add(strTemp)
                                End If
                                If rsTemp.GetValue(nColIdxAfterCal) = -1 Then
                                    objItem.SubItems.Add("---")
                                Else
                                    strTemp = g_ClsOther.DigitToFormat2(rsTemp.GetValue(nColIdxAfterCal), rsTemp.GetValue(nColIdxDigit))
                                    objItem.SubItems.Add(strTemp)
                                End If
                                ' JUDGE is compared with True, so False and any other value show
                                ' "FAIL".
                                If rsTemp.GetValue(nColIdxJudge) = True Then
                                    objItem.SubItems.Add("PASS")
                                Else
                                    objItem.SubItems.Add("FAIL")
                                End If
                            End If
                        Case 6
                            ' Test rows use the same error code scheme as calibration rows, keyed
                            ' on TEST_RESULT instead of AFTER_CAL.
                            If rsTemp.GetValue(nColIdxResult) < -3 Then
                                If g_ClsStringHandler.DBNull2NullStr(rsTemp.GetValue(nColIdxSensor)) = "" Then
                                    objItem = lhdHeader.lvwSensor.Items.Add("---")
                                Else
                                    objItem = lhdHeader.lvwSensor.Items.Add(rsTemp.GetValue(nColIdxSensor) _
                                                    & "(" & rsTemp.GetValue(nColIdxUnit) & ")")
                                End If
                                objItem.SubItems.Add("---")
                                objItem.SubItems.Add("---")
                                Select Case CInt(rsTemp.GetValue(nColIdxResult))
                                    Case -3 - 1
                                        objItem.SubItems.Add("INSUFFICIENT FLOW")
                                    Case -3 - 2
                                        objItem.SubItems.Add("COMMUNICATION ERROR")
                                    Case -3 - 3
                                        objItem.SubItems.Add("ZERO CALIBRATION FAIL")
                                    Case -3 - 4
                                        objItem.SubItems.Add("TIMEOUT")
                                    Case Else
                                        objItem.SubItems.Add("SYSTEM ERROR")
                                End Select
                            Else
                                objItem = lhdHeader.lvwSensor.Items.Add(rsTemp.GetValue(nColIdxSensor) _
                                                    & "(" & rsTemp.GetValue(nColIdxUnit) & ")")
                                ' On a normal test row, result and concentration are always
                                ' formatted, with no -1 check as in the calibration branch.
                                strTemp = g_ClsOther.DigitToFormat2(rsTemp.GetValue(nColIdxResult), rsTemp.GetValue(nColIdxDigit))
                                objItem.SubItems.Add(strTemp)
                                strTemp = g_ClsOther.DigitToFormat2(rsTemp.GetValue(nColIdxConcentration), rsTemp.GetValue(nColIdxDigit))
                                objItem.SubItems.Add(strTemp)
                                If rsTemp.GetValue(nColIdxJudge) = True Then
                                    objItem.SubItems.Add("PASS")
                                Else
                                    objItem.SubItems.Add("FAIL")
                                End If
                            End If
                    End Select
                Loop
                rsTemp.Close()
            End If

            ' Current is LEL mode & volume% exist ?
            If Mode = 4 Or Mode = 1 Then
                ' The sensor list stays enabled for modes 1, 4 and 5. A %LEL reading above scale
                ' also makes LelVolChange run with "(vol%)".
                lhdHeader.lvwSensor.Enabled = True
                If blnLEL Then
                    lhdHeader.LelVolChange("(vol%)")
                End If
            ElseIf Mode = 5 Then
                lhdHeader.lvwSensor.Enabled = True
            Else
                ' Calibration and test results, modes 2 and 6, leave the list disabled.
                lhdHeader.lvwSensor.Enabled = False
            End If

            ' A width of -2 makes the ListView size each column to fit its header and contents.
            ' This runs after rows are added so the contents are taken into account.
            For i = 0 To lhdHeader.lvwSensor.Columns.Count - 1
                lhdHeader.lvwSensor.Columns(i).Width = -2
            Next i

        Finally
            ' Runs after a normal end and after an exception. OleCn is Nothing only if the
            ' constructor did not complete, and then there is nothing to disconnect.
            If OleCn IsNot Nothing Then
                OleCn.Disconnect()
            End If
        End Try
    End Sub

End Class
