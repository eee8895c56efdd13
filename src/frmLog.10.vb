' Fills the print list view lvwPrintTest with test-log results read over an OleDb connection and
' records, for each of its columns, the header text, width and alignment to print in m_PrintAttr.
' prtTestLog builds a two-part UNION query, filtered by the path of the selected history tree node
' and optionally by one month. It then walks the reader rows, which are sorted by serial number
' and test date. Consecutive rows with the same serial and date merge into one list row, and each
' sensor writes a before/after value pair into its own two columns. After the rows are loaded, the
' print attributes are sized and set from the list view's existing columns.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

    '==============================================================================
    '   機能　　：　印字するテスト結果の項目属性デファイン
	'   備考　　：　
'==============================================================================

	'//2009.06.03 (STEP1)-------------------------------------------------------------------------------
	'   機能 : プリンタへ出力する日本語フォントを１フォームに１器化
	'   備考 : 
	'//--------------------------------------------------------------------------------------------------

	'//2009.04.21 ---------------------------------------------------------------------------------


#Region "ログ一覧表示地の機能"

    ''' <summary>
    ''' dateGroup may be empty, which means no date filter; otherwise characters 0–3 are read as the
    ''' year and 5–6 as the month, so the character at index 4 is skipped. The rows kept run from
    ''' the first day of that month up to, but not including, the first day of the next, and
    ''' AddMonths carries December into January of the next year.
    ''' </summary>
    Private Sub prtTestLog(ByVal dateGroup As String)

        Dim conDB As General.OleDbCon = Nothing
        Dim strSql As String
        ' SelectedNode must be set before this runs, because FullPath is read here before the Try
        ' block starts.
        Dim strFullPath As String = tvwHistory.SelectedNode.FullPath
        Dim clm_sno As Integer
        Dim clm_station As Integer
        Dim clm_user As Integer
        Dim clm_model As Integer
        Dim clm_logDate As Integer
        Dim clm_judge As Integer
        Dim clm_CalB As Integer
        Dim clm_CalA As Integer
        Dim clm_sensNo As Integer
        Dim clm_sens As Integer
        Dim clm_unit As Integer
        Dim clm_dig As Integer
        Dim SQLReader As OleDbDataReader = Nothing
        Dim lvitm As ListViewItem
        Dim intCnt As Short
        Dim lSensorNo As Short
        Dim lCol As Integer
        Dim strClmWhere As String
        Dim i As Short
        Dim lCntSt As Short
        Dim strstd As StringFormat
        Dim strstf As StringFormat
        Dim strstc As StringFormat
        Dim sitmw As ListViewItem.ListViewSubItem
        Dim sitme As ListViewItem.ListViewSubItem
        Dim sitmr As ListViewItem.ListViewSubItem
        Dim sitmb As ListViewItem.ListViewSubItem
        Dim lvw As ListView = Nothing
        Dim lstrNo As String
        Dim ldatDate As Date
        Dim lblJudge As Boolean


        Try

            ' The connection opened here is released by Disconnect in the Finally block, whether
            ' loading succeeds or throws.
            conDB = New General.OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, LVM_HISTORY_LOGNO_COL) 'V1.3.2.3 2009-04-18

            'SQL文の作成
            strSql = ""
            ' Path segments are consumed left to right in a fixed order: serial, then station,
            ' then user, and each ticked checkbox takes the next segment. For example, the path
            ' "A1\ST2\U3" with only serial and user ticked filters on serial 'A1' and user 'ST2'.
            ' When the path runs out, strFullPath becomes empty and any later ticked filter
            ' compares with ''.
            strClmWhere = ""
            If chkSerialNo.Checked = True Then
                ' InStr is 1-based, so 0 means there is no backslash left and the whole remainder
                ' becomes the filter value.
                i = InStr(strFullPath, "\")
                If i = 0 Then
                    strClmWhere = strClmWhere & " AND TD.SERIAL_NO = '" & Replace(strFullPath.Substring(0), "'", "''") & "'"
                    strFullPath = ""
                Else
                    ' Single quotes are doubled so the value stays inside the SQL string literal.
                    ' For "A1\ST2", InStr gives 3, Substring(0, 2) gives "A1", and Mid from
                    ' position 4 leaves "ST2" for the next filter.
                    strClmWhere = strClmWhere & " AND TD.SERIAL_NO = '" & Replace(strFullPath.Substring(0, InStr(strFullPath, "\") - 1), "'", "''") & "'"
                    strFullPath = Mid(strFullPath, InStr(strFullPath, "\") + 1)
                End If
            End If
            If chkStationID.Checked = True Then
                i = InStr(strFullPath, "\")
                If i = 0 Then
                    strClmWhere = strClmWhere & " AND TD.STATION = '" & Replace(strFullPath.Substring(0), "'", "''") & "'"
                    strFullPath = ""
                Else
                    strClmWhere = strClmWhere & " AND TD.STATION = '" & Replace(strFullPath.Substring(0, InStr(strFullPath, "\") - 1), "'", "''") & "'"
                    strFullPath = Mid(strFullPath, InStr(strFullPath, "\") + 1)
                End If
            End If
            If chkUserID.Checked = True Then
                i = InStr(strFullPath, "\")
                If i = 0 Then
                    strClmWhere = strClmWhere & " AND TD.USER = '" & Replace(strFullPath.Substring(0), "'", "''") & "'"
                    strFullPath = ""
                Else
                    strClmWhere = strClmWhere & " AND TD.USER = '" & Replace(strFullPath.Substring(0, InStr(strFullPath, "\") - 1), "'", "''") & "'"
                    strFullPath = Mid(strFullPath, InStr(strFullPath, "\") + 1)
                End If
            End If


            ' The two SELECTs differ only in THRESHOLD IS NULL versus IS NOT NULL, and both
            ' receive the same date and path filters. Only test numbers above zero are read, and
            ' the sensor query is joined on ID, SEND_NO and SENSOR_NO.
            strSql = "SELECT"
			strSql = strSql & " TD.SERIAL_NO, TD.STATION, TD.USER, TD.MODEL, TT.TEST_DATE AS LOGDATE,"
			strSql = strSql & " TT.JUDGE, TT.CONCENTRATION AS BEFORE_CAL, TT.TEST_RESULT AS AFTER_CAL, TT.SENSOR_NO, QS.SENSOR, QS.UNIT, QS.DIGIT"
            strSql = strSql & " FROM T_DEVICE AS TD, T_TESTLOG AS TT, Q_SENSOR_L AS QS"
            strSql = strSql & " WHERE"
            strSql = strSql & " TT.ID = TD.ID"
            strSql = strSql & " AND TT.SEND_NO = TD.SEND_NO"
            strSql = strSql & " AND TT.ID = QS.ID"
            strSql = strSql & " AND TT.SEND_NO = QS.SEND_NO"
            strSql = strSql & " AND TT.SENSOR_NO = QS.SENSOR_NO"
            strSql = strSql & " AND TT.TEST_NO > 0 AND TT.THRESHOLD IS NULL"
            If dateGroup <> "" Then
                ' Format "s" yields the sortable yyyy-MM-ddTHH:mm:ss form, and the first ten
                ' characters keep only the date. That date goes inside the #...# date literal
                ' syntax.
                strSql = strSql & " AND TT.TEST_DATE >= #" & Format(New Date(CInt(dateGroup.Substring(0, 4)), CInt(dateGroup.Substring(5, 2)), 1), "s").Substring(0, 10) & "#"
                strSql = strSql & " AND TT.TEST_DATE < #" & Format(New Date(CInt(dateGroup.Substring(0, 4)), CInt(dateGroup.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
            End If
            If strClmWhere <> "" Then
                strSql = strSql & strClmWhere
            End If

            strSql = strSql & " UNION "

			strSql = strSql & " SELECT"
			strSql = strSql & " TD.SERIAL_NO, TD.STATION, TD.USER, TD.MODEL, TT.TEST_DATE AS LOGDATE,"
			strSql = strSql & " TT.JUDGE, TT.CONCENTRATION AS BEFORE_CAL, TT.TEST_RESULT AS AFTER_CAL, TT.SENSOR_NO, QS.SENSOR, QS.UNIT, QS.DIGIT"
			strSql = strSql & " FROM T_DEVICE AS TD, T_TESTLOG AS TT, Q_SENSOR_L AS QS"
            strSql = strSql & " WHERE"
            strSql = strSql & " TT.ID = TD.ID"
            strSql = strSql & " AND TT.SEND_NO = TD.SEND_NO"
            strSql = strSql & " AND TT.ID = QS.ID"
            strSql = strSql & " AND TT.SEND_NO = QS.SEND_NO"
            strSql = strSql & " AND TT.SENSOR_NO = QS.SENSOR_NO"
            strSql = strSql & " AND TT.TEST_NO > 0 AND TT.THRESHOLD IS NOT NULL"
            If dateGroup <> "" Then
                strSql = strSql & " AND TT.TEST_DATE >= #" & Format(New Date(CInt(dateGroup.Substring(0, 4)), CInt(dateGroup.Substring(5, 2)), 1), "s").Substring(0, 10) & "#"
                strSql = strSql & " AND TT.TEST_DATE < #" & Format(New Date(CInt(dateGroup.Substring(0, 4)), CInt(dateGroup.Substring(5, 2)), 1).AddMonths(1), "s").Substring(0, 10) & "#"
            End If
            If strClmWhere <> "" Then
                strSql = strSql & strClmWhere
            End If
            ' The merge loop below only groups consecutive rows, so this ordering by serial and
            ' then date is what keeps one test on one list row.
            strSql = strSql & " ORDER BY TD.SERIAL_NO, LOGDATE"


            '作成したSQL文を実行　レコードセットを取得する
            SQLReader = conDB.SelectSql(strSql)


            ' Ordinals are looked up once by alias so the loop can read columns by index.
            clm_sno = SQLReader.GetOrdinal("SERIAL_NO")
            clm_station = SQLReader.GetOrdinal("STATION")
            clm_user = SQLReader.GetOrdinal("USER")
            clm_model = SQLReader.GetOrdinal("MODEL")
            clm_logDate = SQLReader.GetOrdinal("LOGDATE")
            clm_judge = SQLReader.GetOrdinal("JUDGE")
            clm_CalB = SQLReader.GetOrdinal("BEFORE_CAL")
            clm_CalA = SQLReader.GetOrdinal("AFTER_CAL")
            clm_sensNo = SQLReader.GetOrdinal("SENSOR_NO")
            clm_sens = SQLReader.GetOrdinal("SENSOR")
            clm_unit = SQLReader.GetOrdinal("UNIT")
            clm_dig = SQLReader.GetOrdinal("DIGIT")


            'DBから読み出した内容をセットしていく
            lvitm = Nothing
            ' One "PASS & FAIL" subitem is created here and inserted into any row whose sensors
            ' disagree on their judgement.
            sitmw = New ListViewItem.ListViewSubItem
            sitmw.Text = "PASS & FAIL"
            ' The key of the current list row starts empty, so the first reader row always opens a
            ' new list row.
            lstrNo = Nothing
            ldatDate = Nothing
            lblJudge = False

            lvw = lvwPrintTest
            ' ReDim Preserve makes one print-attribute entry per list column and keeps entries
            ' that already exist.
            ReDim Preserve m_PrintAttr(lvw.Columns.Count - 1)

            ' Repainting is suspended while rows are added. lvw is set to Nothing after the normal
            ' EndUpdate so that the Finally block calls it only when an exception cut the load
            ' short.
            lvw.BeginUpdate()
            lvw.Items.Clear()

            Do While SQLReader.Read
                ' A change in either the serial number or the test date starts a new list row;
                ' otherwise this reader row adds to the current one.
                If SQLReader.GetValue(clm_sno) <> lstrNo Or SQLReader.GetValue(clm_logDate) <> ldatDate Then
                    lvitm = lvw.Items.Add(SQLReader.GetValue(clm_sno))
                    lvitm.SubItems.Add(SQLReader.GetValue(clm_station))
                    lvitm.SubItems.Add(SQLReader.GetValue(clm_user))
                    lvitm.SubItems.Add(SQLReader.GetValue(clm_model))
                    ' The fixed columns are 0 serial, 1 station, 2 user, 3 model, 4 date in
                    ' general format, and 5 judgement.
                    lvitm.SubItems.Add(Format(SQLReader.GetValue(clm_logDate), "G"))
                    lstrNo = CStr(SQLReader.GetValue(clm_sno))
                    ldatDate = CDate(SQLReader.GetValue(clm_logDate))

                    ' The judgement of the first reader row in a group sets the row text and
                    ' colour, with red for FAIL.
                    lblJudge = CBool(SQLReader.GetValue(clm_judge))
                    If lblJudge = True Then
                        lvitm.SubItems.Add("PASS")
                        lvitm.BackColor = System.Drawing.Color.Empty
                    Else
                        lvitm.SubItems.Add("FAIL")
                        lvitm.BackColor = System.Drawing.Color.Red
                    End If

                    ' Blank placeholders give the later RemoveAt/Insert pairs fixed indexes to
                    ' replace.
                    For intCnt = 1 To LVM_HISTORY_LOGNO_COL
                        lvitm.SubItems.Add("")
                    Next intCnt

                Else
                    ' lblJudge is not updated here, so every later reader row is compared with the
                    ' group's first judgement. Column 5 becomes "PASS & FAIL" only while it still
                    ' holds PASS or FAIL, not after a sensor-0 status has replaced it, and the row
                    ' turns orange either way.
                    If SQLReader.GetValue(clm_judge) <> lblJudge Then
                        If lvitm.SubItems.Item(5).Text = "PASS" OrElse lvitm.SubItems.Item(5).Text = "FAIL" Then
                            lvitm.SubItems.Remove(lvitm.SubItems.Item(5))
                            lvitm.SubItems.Insert(5, sitmw)
                        End If
                        lvitm.BackColor = System.Drawing.Color.Orange
                    End If

                End If

                ' Sensor 0 carries no value; its AFTER_CAL code overwrites column 5 with a status
                ' word, where -4 gives FLOW, -5 COMM ERROR, -6 ZERO and anything else SYS ERROR.
                lSensorNo = CShort(CInt(SQLReader.GetValue(clm_sensNo)))
                If lSensorNo = 0 Then    'V1.7.2.0 2.1
                    lCol = 5
                    lvitm.SubItems.RemoveAt(lCol)

                    sitme = New ListViewItem.ListViewSubItem
                    Select Case CInt(SQLReader.GetValue(clm_CalA))
                        Case -4
                            sitme.Text = "FLOW"
                        Case -5
                            sitme.Text = "COMM ERROR"
                        Case -6
                            sitme.Text = "ZERO"
                        Case Else
                            sitme.Text = "SYS ERROR"
                    End Select

                    lvitm.SubItems.Insert(lCol, sitme)
                Else
                    ' Sensor n fills columns 5+2n-1 (before) and 5+2n (after); for example, sensor
                    ' 1 uses 6 and 7, and sensor 3 uses 10 and 11. The print header "sensor(unit)"
                    ' is stored on the first column of the pair.
                    lCol = 5 + (lSensorNo * 2) - 1
                    '印刷する表示項目を設定
                    m_PrintAttr(lCol).ColumnName1 = SQLReader.GetValue(clm_sens) & "(" & SQLReader.GetValue(clm_unit) & ")"

                    sitmb = New ListViewItem.ListViewSubItem
                    sitmr = New ListViewItem.ListViewSubItem
                    ' An AFTER_CAL value below -3 is treated as a status code, so the before value
                    ' shows "---". Otherwise, -1 in either value shows "---", and any other
                    ' number, including -2 and -3, is formatted with the row's DIGIT value.
                    If SQLReader.GetValue(clm_CalA) < -3 Then
                        Select Case CInt(SQLReader.GetValue(clm_CalA))
                            Case -4
                                sitmr.Text = "FLOW"
                            Case -5
                                sitmr.Text = "COMM"
                            Case -6
                                sitmr.Text = "ZERO"
                            Case Else
                                sitmr.Text = "ERROR"
                        End Select
                        sitmb.Text = "---"
                    Else
                        If SQLReader.GetValue(clm_CalB) = -1 Then
                            sitmb.Text = "---"
                        Else
                            '+-符号、異常はそのまま表示
                            sitmb.Text = g_ClsOther.DigitToFormat2(CSng(SQLReader.GetValue(clm_CalB)), CSng(SQLReader.GetValue(clm_dig)))
                        End If
                        If SQLReader.GetValue(clm_CalA) = -1 Then
                            sitmr.Text = "---"
                        Else
                            '+-符号、異常はそのまま表示
                            sitmr.Text = g_ClsOther.DigitToFormat2(CSng(SQLReader.GetValue(clm_CalA)), CSng(SQLReader.GetValue(clm_dig)))
                        End If
                    End If
                    ' A failed judgement appends "*" to the after text, including status words
                    ' such as FLOW.
                    If SQLReader.GetValue(clm_judge) = False Then
                        sitmr.Text = sitmr.Text + "*"
                    End If
                    ' Each removal is paired with an insertion at the same index, so the subitem
                    ' count stays constant and the column positions never shift.
                    lvitm.SubItems.RemoveAt(lCol)
                    lvitm.SubItems.Insert(lCol, sitmb)
                    lvitm.SubItems.RemoveAt(lCol + 1)
                    lvitm.SubItems.Insert(lCol + 1, sitmr)
                End If
            Loop
            ' The reader is closed as soon as reading ends; the Finally block closes it again on
            ' every path.
            SQLReader.Close()


            '印字用フォーマット形式の作成
            strstc = New System.Drawing.StringFormat
            strstc.Alignment = StringAlignment.Near
            strstf = New System.Drawing.StringFormat
            strstf.Alignment = StringAlignment.Far
            strstd = New System.Drawing.StringFormat
            strstd.Alignment = StringAlignment.Center

			lvwPrintTest.Font = m_fntCalTest 'V1.7.2.9 2012.2.15

            ' Columns 0–5 get fixed widths of 110, 95, 95, 55, 115 and 75, and every sensor column
            ' gets 45. Sensor pairs start at an even index, so even columns (before values) get
            ' the String104 header and odd columns (after values) get String103.
            For lCntSt = 0 To lvw.Columns.Count - 1
                If lCntSt > 5 Then
                    m_PrintAttr(lCntSt).Width = 45
                    If lCntSt Mod 2 = 0 Then 'V1.1.6.0A 2007.07.18
                        lvw.Columns.Item(lCntSt).Text = g_ClsAppMessage.GetMessage("String104")
                    Else
                        lvw.Columns.Item(lCntSt).Text = g_ClsAppMessage.GetMessage("String103")
                    End If
                Else
                    If lCntSt = 0 Then
                        m_PrintAttr(lCntSt).Width = 110
                    ElseIf lCntSt = 1 Then
                        m_PrintAttr(lCntSt).Width = 95
                    ElseIf lCntSt = 2 Then
                        m_PrintAttr(lCntSt).Width = 95
                    ElseIf lCntSt = 3 Then
                        m_PrintAttr(lCntSt).Width = 55
                    ElseIf lCntSt = 4 Then
                        m_PrintAttr(lCntSt).Width = 115
                    ElseIf lCntSt = 5 Then
                        m_PrintAttr(lCntSt).Width = 75
                    End If
                End If
                ' Each column's TextAlign is copied into its print attribute as the matching
                ' StringFormat.
                Select Case lvw.Columns.Item(lCntSt).TextAlign
                    Case HorizontalAlignment.Center
                        m_PrintAttr(lCntSt).StrFormat = strstd
                    Case HorizontalAlignment.Left
                        m_PrintAttr(lCntSt).StrFormat = strstc
                    Case HorizontalAlignment.Right
                        m_PrintAttr(lCntSt).StrFormat = strstf
                End Select
            Next lCntSt

            lvw.EndUpdate()
            lvw = Nothing

        Finally
            ' This block runs on both success and failure, ending the list update only if it was
            ' left open and always releasing the reader and the connection.
            If Not lvw Is Nothing Then
                lvw.EndUpdate()
            End If
            If Not SQLReader Is Nothing Then
                SQLReader.Close()
            End If
            If Not conDB Is Nothing Then
				conDB.Disconnect()
            End If
        End Try

    End Sub
#End Region

#Region "コントロール定義"
#End Region

End Class
