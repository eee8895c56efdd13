' Rebuilds the history list view from the node selected in the history tree, whose path gives a
' month, a history kind and optional serial, station and user filters. The kind picks one of six
' SQL queries over the device, log head, calibration, test and event tables, each limited to that
' calendar month. The calibration and test queries each add a UNION ALL branch flagged PC = 1.
' Every query aliases its columns to SERIAL_NO, STATION, USER, MODEL, LOGDATE, ID and LOGNO, so
' one reader loop can look up column positions once by name. Calibration and test rows sharing a
' serial and time collapse into one item, and every item carries ID and LOGNO at subitems 9 and
' 10.
Partial Public Class frmLog
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Needs a selected node whose full path has at least two backslash-separated levels, because
    ''' the month and kind are cut from the last two segments.
    ''' </summary>
    Private Sub RefreshHistoryList()

        ' Title is later cut down from the left as the serial, station and user filter segments
        ' are used, so it must not be read again for the month or kind after that point.
        Dim Title As String = tvwHistory.SelectedNode.FullPath
        Dim strYear As String
        Dim strModel As String
        Dim History As Integer
        Dim OleDbCon As General.OleDbCon
        Dim sqlstr As String
        Dim strCriteria As String
        Dim rs As OleDb.OleDbDataReader

        Dim lastSN As String
        Dim lastLogDate As Date
        Dim lastJudge As Boolean
        Dim SNCount As Integer
        Dim ID As Integer

        Dim Item As ListViewItem

        Dim idxSN As Integer
        Dim idxModel As Integer
        Dim idxLogDate As Integer
        Dim idxJudge As Integer
        Dim idxPC As Integer
        Dim idxID As Integer
        Dim idxLogNo As Integer
        Dim idxRelaySum As Integer
        Dim idxSAMCount As Integer
        Dim idxMemo As Integer
        Dim idxStation As Integer

        Dim Subitem As ListViewItem.ListViewSubItem
        Dim tmpStr As String
        Dim idxUser As Integer
        Dim strTitle As String
        Dim idxSensor As Integer
        Dim idxUnit As Integer
        Dim idxEvent As Integer

        ' The tree has two layouts: with rdbType checked the path ends in kind\month, otherwise it
        ' ends in month\kind, so the two branches read the last two segments in opposite order.
        If rdbType.Checked = True Then

            ' Example: "SN1\Calibration\2023/04" gives strYear "2023/04" and strModel
            ' "Calibration". InStrRev is 1-based, so Substring(0, pos - 1) keeps everything before
            ' the last backslash.
            strYear = Mid(Title, InStrRev(Title, "\") + 1)
            strModel = Title.Substring(0, InStrRev(Title, "\") - 1)
            strModel = Mid(strModel, InStrRev(strModel, "\") + 1)


        Else
            ' Example: "SN1\2023/04\Calibration" gives strYear "2023/04". Substring(pos) with the
            ' 1-based position starts just after the last backslash, giving strModel
            ' "Calibration".
            strYear = Mid(Title, 1, InStrRev(Title, "\") - 1)
            strYear = Mid(strYear, InStrRev(strYear, "\") + 1)
            strModel = Title.Substring(InStrRev(Title, "\"))
        End If
        ' The detail panel is reset to full height on every refresh, and only the event kind below
        ' shrinks it to 25.
        pnlDetail.Height = 242

        ' The kind segment holds localized display text, so it is matched against the same message
        ' strings the tree was built from, and each match is turned into a numeric History code
        ' used everywhere below.
        Select Case strModel

            Case g_ClsAppMessage.GetMessage("String061")
                History = 4
            Case g_ClsAppMessage.GetMessage("String062")
                History = 1
            Case g_ClsAppMessage.GetMessage("String063")
                History = 2
            Case g_ClsAppMessage.GetMessage("String064")
                History = 6
            Case g_ClsAppMessage.GetMessage("String065")
                History = 3
                pnlDetail.Height = 25
            Case g_ClsAppMessage.GetMessage("String066")
                History = 5

        End Select

        ' Cleared before the Try so the Finally block can tell whether the constructor got as far
        ' as creating a connection.
        OleDbCon = Nothing
        Try

            OleDbCon = New General.OleDbCon(g_Setting.DataLocation, "YOUR_DB_PASSWORD", 1000, LVM_HISTORY_LOGNO_COL)
            '-- SQL‚Ì¶¬
            sqlstr = ""
            Select Case History
                Case 4
                    sqlstr = "SELECT DISTINCT"
                    sqlstr &= " TD.SERIAL_NO, TD.STATION, TD.USER, TD.MODEL, TH.SAM_DATE AS LOGDATE, TH.SAM_COUNT, '' AS OPT2, TH.ID, TH.SAM_ID AS LOGNO"
                    sqlstr &= " FROM T_LOG_HEAD AS TH, T_DEVICE AS TD"
                    ' The month is a half-open range: from the first of the month, inclusive, up
                    ' to the first of the next month, exclusive. strYear characters 0-3 are the
                    ' year and 5-6 the month. For "2023/12", AddMonths rolls over to 2024-01-01.
                    ' The "s" sortable format is cut to its first LVM_HISTORY_LOGNO_COL characters
                    ' and wrapped in # date delimiters.
                    sqlstr &= " WHERE TH.SAM_DATE >= #" & Format(New Date(CType(strYear.Substring(0, 4), Integer), CType(strYear.Substring(5, 2), Integer), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "# AND TH.SAM_DATE < #" & Format(New Date(CType(strYear.Substring(0, 4), Integer), CType(strYear.Substring(5, 2), Integer), 1).AddMonths(1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                    ' This case and the next are the same query apart from TH.TYPE ('0' here, '1'
                    ' there). Only device rows with SEND_NO = 0 are joined.
                    sqlstr &= " AND TH.TYPE = '0'"
                    sqlstr &= " AND TH.ID = TD.ID AND TD.SEND_NO = 0"
                Case 1
                    sqlstr = "SELECT DISTINCT"
                    sqlstr &= " TD.SERIAL_NO, TD.STATION, TD.USER, TD.MODEL, TH.SAM_DATE AS LOGDATE, TH.SAM_COUNT, '' AS OPT2, TH.ID, TH.SAM_ID AS LOGNO"
                    sqlstr &= " FROM T_LOG_HEAD AS TH, T_DEVICE AS TD"
                    sqlstr &= " WHERE TH.SAM_DATE >= #" & Format(New Date(CType(strYear.Substring(0, 4), Integer), CType(strYear.Substring(5, 2), Integer), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "# AND TH.SAM_DATE < #" & Format(New Date(CType(strYear.Substring(0, 4), Integer), CType(strYear.Substring(5, 2), Integer), 1).AddMonths(1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                    sqlstr &= " AND TH.TYPE = '1'"
                    sqlstr &= " AND TH.ID = TD.ID AND TD.SEND_NO = 0"
                Case 2
                    sqlstr = "SELECT DISTINCT"
                    ' This branch takes calibrations with no CAL_DATE_PC, dates them by CAL_DATE
                    ' and marks them PC = 0. The UNION branch below takes the rest.
                    sqlstr &= " TD.SERIAL_NO, TD.STATION, TD.USER, TD.MODEL, TC.CAL_DATE AS LOGDATE, TC.JUDGE, 0 AS PC, TC.ID, 0 AS LOGNO, TC.AFTER_CAL"
                    sqlstr &= " FROM T_CALLOG AS TC, T_DEVICE AS TD"
                    sqlstr &= " WHERE TC.CAL_DATE >= #" & Format(New Date(CType(strYear.Substring(0, 4), Integer), CType(strYear.Substring(5, 2), Integer), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "# AND TC.CAL_DATE < #" & Format(New Date(CType(strYear.Substring(0, 4), Integer), CType(strYear.Substring(5, 2), Integer), 1).AddMonths(1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                    sqlstr &= " AND TC.CAL_DATE_PC IS NULL"
                    sqlstr &= " AND TC.ID = TD.ID AND TC.SEND_NO = TD.SEND_NO AND CAL_NO > 0"
                Case 6
                    sqlstr = "SELECT DISTINCT"
                    sqlstr &= " TD.SERIAL_NO, TD.STATION, TD.USER, TD.MODEL, TT.TEST_DATE AS LOGDATE, TT.JUDGE, 0 AS PC, TT.ID, 0 AS LOGNO, TT.TEST_RESULT"
                    sqlstr &= " FROM T_TESTLOG AS TT, T_DEVICE AS TD"
                    sqlstr &= " WHERE TT.TEST_DATE >= #" & Format(New Date(CType(strYear.Substring(0, 4), Integer), CType(strYear.Substring(5, 2), Integer), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "# AND TT.TEST_DATE < #" & Format(New Date(CType(strYear.Substring(0, 4), Integer), CType(strYear.Substring(5, 2), Integer), 1).AddMonths(1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                    ' The UNION branch below takes rows with a THRESHOLD or with sensor 0 and
                    ' marks them PC = 1. This branch takes rows that have neither.
                    sqlstr &= " AND TT.THRESHOLD IS NULL AND TT.SENSOR_NO <> 0"
                    sqlstr &= " AND TT.ID = TD.ID AND TT.SEND_NO = TD.SEND_NO AND TEST_NO > 0"

                Case 3
                    sqlstr = "SELECT"
                    sqlstr &= " TD.SERIAL_NO, TD.STATION, TD.USER, TD.MODEL, TE.EVENT_DATE AS LOGDATE, QS.SENSOR, QS.UNIT, ME.EVENT, TE.ID, TE.EVENT_NO AS LOGNO"
                    ' The LEFT JOIN keeps events that match no sensor row, so SENSOR and UNIT can
                    ' be null. The INNER JOIN to M_EVENT drops events with no matching event ID.
                    sqlstr &= " FROM ((T_DEVICE AS TD INNER JOIN T_EVENTLOG AS TE ON (TD.ID = TE.ID AND TD.SEND_NO=0))"
                    sqlstr &= " LEFT JOIN Q_SENSOR_L AS QS ON (TE.SENSOR_NO = QS.SENSOR_NO AND QS.SEND_NO = 0 AND TE.ID = QS.ID))"
                    sqlstr &= " INNER JOIN M_EVENT AS ME ON TE.EVENT_ID = ME.ID"
                    sqlstr &= " WHERE TE.EVENT_DATE >= #" & Format(New Date(CType(strYear.Substring(0, 4), Integer), CType(strYear.Substring(5, 2), Integer), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "# AND TE.EVENT_DATE < #" & Format(New Date(CType(strYear.Substring(0, 4), Integer), CType(strYear.Substring(5, 2), Integer), 1).AddMonths(1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                    sqlstr &= " AND TE.TYPE = 1"
                    ' When the setting is off, the two power-related event IDs are left out of the
                    ' list.
                    If g_Setting.VisiblePowerEvent = False Then sqlstr &= " AND TE.EVENT_ID<>-11 AND TE.EVENT_ID<>-12"
                Case 5
                    sqlstr = "SELECT "
                    ' Only devices with a non-empty memo are listed, dated by LOAD_DATE. SEND_NO
                    ' is exposed as LOGNO.
                    sqlstr &= " TD.SERIAL_NO, TD.STATION, TD.USER, TD.MODEL, TD.LOAD_DATE AS LOGDATE, TD.MEMO AS [MEMO], TD.ID, TD.SEND_NO AS LOGNO"
                    sqlstr &= " FROM T_DEVICE AS TD"
                    sqlstr &= " WHERE TD.LOAD_DATE >= #" & Format(New Date(CType(strYear.Substring(0, 4), Integer), CType(strYear.Substring(5, 2), Integer), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "# AND TD.LOAD_DATE < #" & Format(New Date(CType(strYear.Substring(0, 4), Integer), CType(strYear.Substring(5, 2), Integer), 1).AddMonths(1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                    sqlstr &= " AND TD.MEMO <> '' "

            End Select

            ' The filter segments lead the path in a fixed order: serial, then station, then user.
            ' Each checked box takes the next segment and cuts it off Title. For example,
            ' "SN1\ST2\2023/04\Test" with serial and station checked gives SERIAL_NO = 'SN1' and
            ' STATION = 'ST2'.
            strCriteria = ""
            If chkSerialNo.Checked Then
                ' Single quotes are doubled so a quote in the segment stays inside the SQL string
                ' literal: O'Neil becomes 'O''Neil'.
                strCriteria &= " AND TD.SERIAL_NO = '" & Replace(Title.Substring(0, InStr(Title, "\") - 1), "'", "''") & "'"
                Title = Mid(Title, InStr(Title, "\") + 1)
            End If
            If chkStationID.Checked Then
                strCriteria &= " AND TD.STATION = '" & Replace(Title.Substring(0, InStr(Title, "\") - 1), "'", "''") & "'"
                Title = Mid(Title, InStr(Title, "\") + 1)
            End If
            If chkUserID.Checked Then
                strCriteria &= " AND TD.USER = '" & Replace(Title.Substring(0, InStr(Title, "\") - 1), "'", "''") & "'"
                Title = Mid(Title, InStr(Title, "\") + 1)
            End If
            ' In a UNION each SELECT has its own WHERE, so the criteria text is kept in
            ' strCriteria and appended to the second branch as well.
            sqlstr &= strCriteria

            ' Calibrations with a CAL_DATE_PC are dated by that column and marked PC = 1. The
            ' reader loop uses the flag to choose a different icon.
            If History = 2 Then
                sqlstr &= " UNION ALL"
                sqlstr &= " SELECT DISTINCT"
                sqlstr &= " TD.SERIAL_NO, TD.STATION, TD.USER, TD.MODEL, TC.CAL_DATE_PC AS LOGDATE, TC.JUDGE, 1 AS PC, TC.ID, 0 AS LOGNO, TC.AFTER_CAL"
                sqlstr &= " FROM T_CALLOG AS TC, T_DEVICE AS TD"
                sqlstr &= " WHERE TC.CAL_DATE_PC >= #" & Format(New Date(CType(strYear.Substring(0, 4), Integer), CType(strYear.Substring(5, 2), Integer), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "# AND TC.CAL_DATE_PC < #" & Format(New Date(CType(strYear.Substring(0, 4), Integer), CType(strYear.Substring(5, 2), Integer), 1).AddMonths(1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                sqlstr &= " AND TC.CAL_DATE_PC IS NOT NULL"
                sqlstr &= " AND TC.ID = TD.ID AND TC.SEND_NO = TD.SEND_NO AND CAL_NO > 0"
                sqlstr &= strCriteria

            ElseIf History = 6 Then
                sqlstr &= " UNION ALL"
                sqlstr &= " SELECT DISTINCT"
                sqlstr &= " TD.SERIAL_NO, TD.STATION, TD.USER, TD.MODEL, TT.TEST_DATE AS LOGDATE, TT.JUDGE, 1 AS PC, TT.ID, 0 AS LOGNO, TT.TEST_RESULT"
                sqlstr &= " FROM T_TESTLOG AS TT, T_DEVICE AS TD"
                sqlstr &= " WHERE TT.TEST_DATE >= #" & Format(New Date(CType(strYear.Substring(0, 4), Integer), CType(strYear.Substring(5, 2), Integer), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "# AND TT.TEST_DATE < #" & Format(New Date(CType(strYear.Substring(0, 4), Integer), CType(strYear.Substring(5, 2), Integer), 1).AddMonths(1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                ' The same split as the first test branch, from the other side. These rows carry
                ' PC = 1.
                sqlstr &= " AND (TT.THRESHOLD IS NOT NULL OR TT.SENSOR_NO = 0)"
                sqlstr &= " AND TT.ID = TD.ID AND TT.SEND_NO = TD.SEND_NO AND TEST_NO > 0"
                sqlstr &= strCriteria
            End If

            ' The ORDER BY at the end sorts the whole UNION result. Sorting by serial and then
            ' date puts rows with the same serial and time next to each other, which the grouping
            ' loop relies on.
            Select Case History
                Case 4, 1
                    sqlstr &= " ORDER BY TD.SERIAL_NO, SAM_DATE"
                Case 2
                    sqlstr &= " ORDER BY TD.SERIAL_NO, LOGDATE"
                Case 6
                    sqlstr &= " ORDER BY TD.SERIAL_NO, LOGDATE"
                Case 3
                    sqlstr &= " ORDER BY TD.SERIAL_NO, EVENT_DATE"
                Case 5
                    sqlstr &= " ORDER BY TD.SERIAL_NO, LOAD_DATE"
            End Select

            rs = OleDbCon.SelectSql(sqlstr)
            lvwHistory.BeginUpdate()
            ' Clear removes columns as well as items, so the headers are rebuilt below for the
            ' current kind.
            lvwHistory.Clear()

            ' These six headers match subitems 0-5: running number, serial, station, user, model
            ' and date, in the order filled by both loops.
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String121"), 100, HorizontalAlignment.Left)
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String072"), 100, HorizontalAlignment.Left)
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String073"), 100, HorizontalAlignment.Left)
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String074"), 100, HorizontalAlignment.Left)
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String075"), 100, HorizontalAlignment.Left)
            lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String076"), 200, HorizontalAlignment.Left)
            ' Each kind adds one more header, and events add two, for its own columns.
            Select Case History
                Case 4, 1
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String180"), 200, HorizontalAlignment.Right)
                Case 2, 6
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String105"), 200, HorizontalAlignment.Center)
                Case 3
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String077"), 80, HorizontalAlignment.Left)
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String078"), 200, HorizontalAlignment.Left)
                Case 5
                    lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String067"), 200, HorizontalAlignment.Left)
            End Select

            Item = Nothing
            ' This single subitem object is reused for every grouped item whose rows disagree on
            ' the judgment.
            Subitem = New ListViewItem.ListViewSubItem
            Subitem.Text = "PASS & FAIL"

            ID = Nothing
            ' Ordinals are looked up by alias once, before reading. The kind-specific ones are
            ' looked up only for the kinds whose query has those columns.
            idxSN = rs.GetOrdinal("SERIAL_NO")
            idxStation = rs.GetOrdinal("STATION")
            idxUser = rs.GetOrdinal("USER")
            idxModel = rs.GetOrdinal("MODEL")
            idxLogDate = rs.GetOrdinal("LOGDATE")

            ' These start values differ from any real row, so the first row always starts a new
            ' item.
            lastSN = Nothing
            lastLogDate = New Date
            lastJudge = False

            Select Case History
                Case 4, 1
                    idxSAMCount = rs.GetOrdinal("SAM_COUNT")
                Case 2
                    idxPC = rs.GetOrdinal("PC")
                    idxJudge = rs.GetOrdinal("JUDGE")
                    idxRelaySum = rs.GetOrdinal("AFTER_CAL")
                Case 6
                    idxPC = rs.GetOrdinal("PC")
                    idxJudge = rs.GetOrdinal("JUDGE")
                    idxRelaySum = rs.GetOrdinal("TEST_RESULT")
                Case 3
                    idxSensor = rs.GetOrdinal("SENSOR")
                    idxUnit = rs.GetOrdinal("UNIT")
                    idxEvent = rs.GetOrdinal("EVENT")
                Case 5
                    idxMemo = rs.GetOrdinal("MEMO")
            End Select

            idxID = rs.GetOrdinal("ID")
            idxLogNo = rs.GetOrdinal("LOGNO")
            ' Running number shown as the item text, padded by the "0000" format: 7 becomes
            ' "0007".
            SNCount = 1


            If History = 2 Or History = 6 Then
                While rs.Read


                    ' Consecutive rows with the same serial and date become one item. A new item
                    ' starts only when either value changes.
                    If rs.GetValue(idxSN) <> lastSN Or rs.GetValue(idxLogDate) <> lastLogDate Then

                        ' PC = 1 rows get a separate icon set per model. Models not listed get no
                        ' image.
                        If rs.GetValue(idxPC) = 1 Then

                            If rs.GetValue(idxModel) = "GX-2001" Then
                                Item = lvwHistory.Items.Add(Format(SNCount, "0000"), 13)
                            ElseIf rs.GetValue(idxModel) = "GX-2003" Then
                                Item = lvwHistory.Items.Add(Format(SNCount, "0000"), 14)
                            ElseIf rs.GetValue(idxModel) = "GX-2009" Then
                                Item = lvwHistory.Items.Add(Format(SNCount, "0000"), 19)
                            Else
                                Item = lvwHistory.Items.Add(Format(SNCount, "0000"))
                            End If

                        Else
                            If rs.GetValue(idxModel) = "GX-2001" Then
                                Item = lvwHistory.Items.Add(Format(SNCount, "0000"), 0)
                            ElseIf rs.GetValue(idxModel) = "GX-2003" Then
                                Item = lvwHistory.Items.Add(Format(SNCount, "0000"), 1)
                            ElseIf rs.GetValue(idxModel) = "GX-2009" Then
                                Item = lvwHistory.Items.Add(Format(SNCount, "0000"), 18)
                            Else
                                Item = lvwHistory.Items.Add(Format(SNCount, "0000"))
                            End If

                        End If

                        Item.SubItems.Add(rs.GetValue(idxSN))
                        Item.SubItems.Add(rs.GetValue(idxStation))
                        Item.SubItems.Add(rs.GetValue(idxUser))
                        Item.SubItems.Add(rs.GetValue(idxModel))
                        ' "G" gives the general short date plus long time.
                        Item.SubItems.Add(Format(rs.GetValue(idxLogDate), "G"))
                        lastSN = rs.GetValue(idxSN)
                        lastLogDate = rs.GetValue(idxLogDate)
                        ' The group's judgment comes from its first row. lastJudge is not updated
                        ' by later rows in the group.
                        lastJudge = rs.GetValue(idxJudge)

                        If lastJudge Then
                            Item.SubItems.Add("PASS")
                            Item.BackColor = Color.Empty

                        Else

                            ' On failure the result code picks the text: -4, -5, -6 and -9 have
                            ' their own messages, and any other value shows "FAIL". The row is
                            ' colored red.
                            Select Case CInt(rs.GetValue(idxRelaySum))
                                Case -4
                                    tmpStr = "INSUFFICIENT FLOW"
                                Case -5
                                    tmpStr = "COMMUNICATION ERROR"
                                Case -6
                                    tmpStr = "ZERO CALIBRATION FAIL"
                                Case -9
                                    tmpStr = "SYSTEM ERROR"
                                Case Else
                                    tmpStr = "FAIL"
                            End Select

                            Item.SubItems.Add(tmpStr)
                            Item.BackColor = Color.Red
                        End If

                        ' Two blank subitems keep ID and LOGNO at subitems 9 and 10, the same
                        ' positions the other loop uses.
                        Item.SubItems.Add("")
                        Item.SubItems.Add("")
                        Item.SubItems.Add(rs.GetValue(idxID))
                        Item.SubItems.Add(rs.GetValue(idxLogNo))
                        SNCount = SNCount + 1
                    ElseIf rs.GetValue(idxJudge) <> lastJudge Then

                        ' A later row in the group disagrees with the first row's judgment.
                        ' Subitem 6, the judgment column, is replaced by the shared "PASS & FAIL"
                        ' subitem and the row turns orange.
                        Item.SubItems.Remove(Item.SubItems(6))
                        Item.SubItems.Insert(6, Subitem)
                        Item.BackColor = Color.Orange

                    End If
                End While


                rs.Close()
            Else
                While rs.Read

                    ' Without grouping, every row becomes its own item. The icon depends only on
                    ' the history kind.
                    Select Case History
                        Case 4

                            Item = lvwHistory.Items.Add(Format(SNCount, "0000"), LVM_HISTORY_LOGNO_COL)

                        Case 1

                            Item = lvwHistory.Items.Add(Format(SNCount, "0000"), 11)

                        Case 3

                            Item = lvwHistory.Items.Add(Format(SNCount, "0000"), 15)

                        Case 5

                            Item = lvwHistory.Items.Add(Format(SNCount, "0000"), 17)

                        Case Else

                            Item = lvwHistory.Items.Add(Format(SNCount, "0000"), 12)

                    End Select

                    Item.SubItems.Add(rs.GetValue(idxSN))
                    Item.SubItems.Add(rs.GetValue(idxStation))
                    Item.SubItems.Add(rs.GetValue(idxUser))
                    Item.SubItems.Add(rs.GetValue(idxModel))
                    Item.SubItems.Add(Format(rs.GetValue(idxLogDate), "G"))

                    If History = 4 Or History = 1 Then

                        ' SAM_COUNT fills column 6, and two blanks pad to the ID position.
                        Item.SubItems.Add(rs.GetValue(idxSAMCount))
                        Item.SubItems.Add("")
                        Item.SubItems.Add("")

                    ElseIf History = 3 Then

                        ' Sensor and unit can be null because of the LEFT JOIN, so both go through
                        ' DBNull2NullStr. The unit is added only when there is a sensor, for
                        ' example "CO(ppm)".
                        tmpStr = g_ClsStringHandler.DBNull2NullStr(rs.GetValue(idxSensor))
                        If tmpStr <> "" Then
                            tmpStr = tmpStr & "(" & g_ClsStringHandler.DBNull2NullStr(rs.GetValue(idxUnit)) & ")"
                        End If
                        Item.SubItems.Add(tmpStr)
                        Item.SubItems.Add(rs.GetValue(idxEvent))
                        Item.SubItems.Add("")
                    ElseIf History = 5 Then

                        tmpStr = g_ClsStringHandler.DBNull2NullStr(rs.GetValue(idxMemo))
                        ' Memos longer than 30 characters are cut to 30 with "*" added: a
                        ' 45-character memo shows as 31 characters.
                        If Len(tmpStr) > 30 Then

                            tmpStr = Mid(tmpStr, 1, 30) & "*"

                        End If
                        Item.SubItems.Add(tmpStr)
                        Item.SubItems.Add("")
                        Item.SubItems.Add("")
                    End If
                    ' ID at subitem 9 and LOGNO at subitem 10, the same in every kind.
                    Item.SubItems.Add(rs.GetValue(idxID))
                    Item.SubItems.Add(rs.GetValue(idxLogNo))
                    SNCount = SNCount + 1

                End While

                rs.Close()
            End If
            Dim colIndex As Short
            For colIndex = 0 To lvwHistory.Columns.Count - 1
                ' A width of -2 asks the list view to autosize each column, taking its header into
                ' account.
                lvwHistory.Columns(colIndex).Width = -2

            Next

            lvwHistory.EndUpdate()
            ' Set to the item count, one past the last valid index, after the fill.
            m_lastSelectedIndex = lvwHistory.Items.Count

            ' The header control is shown for every kind except events.
            If History = 3 Then

                lhdHeader.Visible = False
            Else

                lhdHeader.Visible = True
            End If


        Finally

            ' Runs whether the query succeeds or throws, and only if the connection was created.
            If OleDbCon IsNot Nothing Then OleDbCon.Disconnect()

        End Try
    End Sub
End Class
