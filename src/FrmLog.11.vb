' Prints calibration and test logs for the history node selected in the tree. btnReport_Click asks
' for confirmation, picks a printer and decides from the node's ImageIndex whether to build the
' calibration list, the test list or both. prtCalLog fills lvwPrint from the database and records
' per-column widths, alignment and sensor names in m_PrintAttr. MakeStream then turns both print
' list views into separator-delimited text in memory, which is kept in m_SRforPrint. After that a
' landscape PrintDocument is printed through the pdcCalTest_Print handler, with m_CountPage reset
' to 1 beforehand.
Imports System.IO
Imports System.Data.Oledb
Imports System.ComponentModel
Imports System.Drawing.Printing

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

#End Region

    '--------------------------------------------------------------------------------
    '機能：検定ログの印刷用リスト作成
    '
    '引数：
    '　  dateGroup　：グルービング単位
    'name'@名前              :PrtCalLog
    'date'@日付              :2010/03/08
    'version'@バージョン     :1.10
    '--------------------------------------------------------------------------------
    Private Sub prtCalLog(ByVal dateGroup As String)

        Dim Cnct As CalibrationStation.General.OleDbCon = Nothing
        ' The tree path is split on "\", the TreeView's default path separator, and each checked
        ' grouping option below consumes one leading segment in the fixed order serial, station,
        ' user.
        Dim LogPath As String = Me.tvwHistory.SelectedNode.FullPath
        Dim index_bef As Integer
        Dim index_aft As Integer
        Dim index_sensorNo As Integer
        Dim index_sensorName As Integer
        Dim index_unit As Integer
        Dim i_Digit As Integer

        Dim ctr As Int16
        Dim wDate As Date
        Dim toJudge As Boolean
        Dim judgeLvi As ListViewItem
        Dim strDuli As String
        Dim drOraSelect As OleDbDataReader
        Dim index_key As Int32
        Dim index_dateTime As Int32
        Dim index_station As Int32
        Dim index_user As Int32
        Dim index_model As Int32
        Dim index_passfail As Int32

        Dim sensorNo As Int16

        Dim ClmPrintIndex As Int16
        Dim strSql As String
        Dim strWhere As String
        Dim index_lvi As Int32

        Dim lvi As System.Windows.Forms.ListViewItem.ListViewSubItem
        Dim index_bStr As System.Windows.Forms.ListViewItem.ListViewSubItem
        Dim index_aStr As System.Windows.Forms.ListViewItem.ListViewSubItem

        Dim strRight As StringFormat
        Dim strLeft As StringFormat
        Dim strCenter As StringFormat
        Dim lvsi As System.Windows.Forms.ListViewItem.ListViewSubItem

        Dim lvPrint As ListView
        Try
            Cnct = New CalibrationStation.General.OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, LVM_HISTORY_LOGNO_COL)
            'PRINT用SQL作成
            strSql = ""
            strWhere = ""
            '-シリアルナンバーもグルーピングにあったら実行
            If chkSerialNo.Checked = True Then
                ' For FullPath "S1\ST2\U3" with all three options checked: serial takes "S1" and
                ' leaves "ST2\U3", station takes "ST2" and leaves "U3", and user finds no "\" and
                ' takes the rest. Single quotes are doubled so a value cannot end the SQL literal.
                ctr = CShort(InStr(LogPath, "\"))
                If ctr = CShort(0) Then
                    strWhere &= " AND TD.SERIAL_NO = '" & LogPath.Substring(0).Replace("'", "''") & "'"
                    LogPath = "" 'データパスを初期化
                Else
                    strWhere &= " AND TD.SERIAL_NO = '" & LogPath.Substring(0, InStr(LogPath, "\") - 1).Replace("'", "''") & "'"
                    LogPath = Mid(LogPath, InStr(LogPath, "\") + 1)
                End If
            End If

            '-ステーションIDもグルーピングにあったら実行
            If chkStationID.Checked = True Then
                ctr = CShort(InStr(LogPath, "\"))
                If ctr = CShort(0) Then
                    strWhere &= " AND TD.STATION = '" & LogPath.Substring(0).Replace("'", "''") & "'"
                    LogPath = "" 'データパスを初期化
                Else
                    strWhere &= " AND TD.STATION = '" & LogPath.Substring(0, InStr(LogPath, "\") - 1).Replace("'", "''") & "'"
                    LogPath = Mid(LogPath, InStr(LogPath, "\") + 1)
                End If
            End If

            '-作業者IDもグルーピングにあったら実行
            If chkUserID.Checked = True Then
                ctr = CShort(InStr(LogPath, "\"))
                If ctr = CShort(0) Then
                    strWhere &= " AND TD.USER = '" & LogPath.Substring(0).Replace("'", "''") & "'"
                    LogPath = "" 'データパスを初期化
                Else
                    strWhere &= " AND TD.USER = '" & LogPath.Substring(0, InStr(LogPath, "\") - 1).Replace("'", "''") & "'"
                    LogPath = Mid(LogPath, InStr(LogPath, "\") + 1)
                End If
            End If


            ' The first half of the UNION reads rows without a PC date and uses CAL_DATE as
            ' LOGDATE. The second half reads rows that have CAL_DATE_PC and uses it instead. Both
            ' halves take the same joins, CAL_NO > 0, month range and grouping filters, so each
            ' calibration row appears once.
            strSql = "SELECT"
            strSql &= " TD.SERIAL_NO, TD.STATION, TD.USER, TD.MODEL, TC.CAL_DATE AS LOGDATE,"
            strSql &= " TC.JUDGE, TC.BEFORE_CAL, TC.AFTER_CAL, TC.SENSOR_NO, QS.SENSOR, QS.UNIT, QS.DIGIT"
            strSql &= " FROM T_DEVICE AS TD, T_CALLOG AS TC, Q_SENSOR_L AS QS"
            strSql &= " WHERE "
            strSql &= " TD.ID = TC.ID"
            strSql &= " AND TD.SEND_NO = TC.SEND_NO"
            strSql &= " AND TC.ID = QS.ID"
            strSql &= " AND TC.SEND_NO = QS.SEND_NO"
            strSql &= " AND TC.SENSOR_NO = QS.SENSOR_NO"
            strSql &= " AND TC.CAL_DATE_PC IS NULL"
            strSql &= " AND TC.CAL_NO > 0"

            ' dateGroup gives the year in its first four characters and the month in characters
            ' six and seven. The range runs from the first of that month up to, but not including,
            ' the first of the next month, written as a sortable "s" timestamp cut to
            ' LVM_HISTORY_LOGNO_COL characters. An empty dateGroup applies no date limit.
            If dateGroup <> "" Then
                strSql &= " AND TC.CAL_DATE >= #" &
                    Format(CType(New DateTime(CType(dateGroup.Substring(0, 4), Integer), CType(dateGroup.Substring(5, 2), Integer), 1), DateTime), "s").Substring(0, LVM_HISTORY_LOGNO_COL) &
                    "# AND TC.CAL_DATE < #" &
                    Format(CType(New DateTime(CType(dateGroup.Substring(0, 4), Integer), CType(dateGroup.Substring(5, 2), Integer), 1), DateTime).AddMonths(1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) &
                    "#"
            End If
            If strWhere <> "" Then
                strSql &= strWhere
            End If

            strSql &= " UNION "

            strSql &= " SELECT "
            strSql &= " TD.SERIAL_NO, TD.STATION, TD.USER, TD.MODEL, TC.CAL_DATE_PC AS LOGDATE,"
            strSql &= " TC.JUDGE, TC.BEFORE_CAL, TC.AFTER_CAL, TC.SENSOR_NO, QS.SENSOR, QS.UNIT, QS.DIGIT"
            strSql &= " FROM T_DEVICE AS TD, T_CALLOG AS TC, Q_SENSOR_L AS QS"
            strSql &= " WHERE "
            strSql &= " TD.ID = TC.ID"
            strSql &= " AND TD.SEND_NO = TC.SEND_NO"
            strSql &= " AND TC.ID = QS.ID"
            strSql &= " AND TC.SEND_NO = QS.SEND_NO"
            strSql &= " AND TC.SENSOR_NO = QS.SENSOR_NO"
            strSql &= " AND TC.CAL_DATE_PC IS NOT NULL"
            strSql &= " AND TC.CAL_NO > 0"
            If dateGroup <> "" Then
                strSql &= " AND TC.CAL_DATE_PC >= #" &
                    Format(CType(New DateTime(CType(dateGroup.Substring(0, 4), Integer), CType(dateGroup.Substring(5, 2), Integer), 1), DateTime), "s").Substring(0, LVM_HISTORY_LOGNO_COL) &
                    "# AND TC.CAL_DATE_PC < #" &
                    Format(CType(New DateTime(CType(dateGroup.Substring(0, 4), Integer), CType(dateGroup.Substring(5, 2), Integer), 1), DateTime).AddMonths(1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) &
                    "#"
            End If
            If strWhere <> "" Then
                strSql &= strWhere
            End If

            ' Ordering by serial and then LOGDATE keeps every row of one calibration run together,
            ' which the grouping loop below depends on.
            strSql &= " ORDER BY TD.SERIAL_NO, LOGDATE"

            '問い合わせ実行
            drOraSelect = Cnct.SelectSql(strSql)


            ' Ordinals are looked up once so that each row read indexes columns by number instead
            ' of by name.
            index_key = drOraSelect.GetOrdinal("SERIAL_NO")
            index_station = drOraSelect.GetOrdinal("STATION")
            index_user = drOraSelect.GetOrdinal("USER")
            index_model = drOraSelect.GetOrdinal("MODEL")
            index_dateTime = drOraSelect.GetOrdinal("LOGDATE")
            index_passfail = drOraSelect.GetOrdinal("JUDGE")
            index_bef = drOraSelect.GetOrdinal("BEFORE_CAL")
            index_aft = drOraSelect.GetOrdinal("AFTER_CAL")
            index_sensorNo = drOraSelect.GetOrdinal("SENSOR_NO")
            index_sensorName = drOraSelect.GetOrdinal("SENSOR")
            index_unit = drOraSelect.GetOrdinal("UNIT")
            i_Digit = drOraSelect.GetOrdinal("DIGIT")

            'マルチリスト　コントロールの設定----------------------------------------
            judgeLvi = Nothing 'キーが代わるごとに、"PASS & FAIL"をいれる
            ' One shared subitem is created here and is inserted into every row whose sensor
            ' judgements disagree.
            lvsi = New System.Windows.Forms.ListViewItem.ListViewSubItem
            lvsi.Text = "PASS & FAIL"

            strDuli = Nothing
            wDate = Nothing 'カウント日付
            toJudge = False 'capassfail

            '--編集項目配列クリア
            lvPrint = Me.lvwPrint
            ' m_PrintAttr is sized to the column count, so every list view column has one print
            ' attribute entry, indexed the same as the subitems.
            ReDim Preserve m_PrintAttr(lvPrint.Columns.Count - 1)
            lvPrint.BeginUpdate()
            lvPrint.Items.Clear()
            '取得レコードをリストビューにセット開始
            While drOraSelect.Read()

                ' A new printed row starts whenever the serial or the log date changes. Every
                ' sensor row of one calibration run therefore fills a single list view line.
                If drOraSelect.GetValue(index_key) <> strDuli Or drOraSelect.GetValue(index_dateTime) <> wDate Then
                    'シリアルNOが変わったら---START
                    judgeLvi = lvPrint.Items.Add(drOraSelect.GetValue(index_key))
                    judgeLvi.SubItems.Add(drOraSelect.GetValue(index_station))
                    judgeLvi.SubItems.Add(drOraSelect.GetValue(index_user))
                    judgeLvi.SubItems.Add(drOraSelect.GetValue(index_model))
                    judgeLvi.SubItems.Add(Format(drOraSelect.GetValue(index_dateTime), "G"))
                    strDuli = CType(drOraSelect.GetValue(index_key), String)
                    wDate = drOraSelect.GetValue(index_dateTime)

                    ' toJudge keeps the first judgement of the run. Later rows of the same run are
                    ' compared against it.
                    toJudge = CType(drOraSelect.GetValue(index_passfail), Boolean)
                    If toJudge = True Then
                        judgeLvi.SubItems.Add("PASS")
                        judgeLvi.BackColor = Color.Empty
                    Else
                        judgeLvi.SubItems.Add("FAIL")
                        judgeLvi.BackColor = Color.Red
                    End If

                    '10個分、空白を埋める
                    For ctr = 1 To LVM_HISTORY_LOGNO_COL
                        judgeLvi.SubItems.Add("")
                    Next
                ElseIf drOraSelect.GetValue(index_passfail) <> toJudge Then
                    judgeLvi.SubItems.Remove(judgeLvi.SubItems(5))
                    judgeLvi.SubItems.Insert(5, lvsi)
                    judgeLvi.BackColor = Color.Orange
                End If
                sensorNo = CInt(drOraSelect.GetValue(index_sensorNo))

                ' Sensor 0 carries a whole-device status instead of readings. Its AFTER_CAL code
                ' replaces the judgement text in column 5: -4 FLOW, -5 COMM ERROR, -6 ZERO, and
                ' any other value SYS ERROR.
                If sensorNo = 0 Then
                    index_lvi = 5
                    judgeLvi.SubItems.RemoveAt(index_lvi)

                    lvi = New System.Windows.Forms.ListViewItem.ListViewSubItem
                    Select Case CType(drOraSelect.GetValue(index_aft), Int32)
                        Case -4
                            lvi.Text = "FLOW"
                        Case -5
                            lvi.Text = "COMM ERROR"
                        Case -6
                            lvi.Text = "ZERO"
                        Case Else
                            lvi.Text = "SYS ERROR"
                    End Select
                    judgeLvi.SubItems.Insert(index_lvi, lvi)
                Else
                    '－センサーNOが０以外なら "5+センサーNO*2-1" ～ "5+センサーNO*2"の中に値設定
                    index_lvi = 5 + sensorNo * 2 - 1
                    ' The "sensor(unit)" label is stored on the before column's print attribute.
                    ' The header text itself is set later to Before or After.
                    m_PrintAttr(index_lvi).ColumnName1 = CType(drOraSelect.GetValue(index_sensorName) & "(" & drOraSelect.GetValue(index_unit) & ")", String) 'ColumnName1セット

                    index_bStr = New System.Windows.Forms.ListViewItem.ListViewSubItem
                    index_aStr = New System.Windows.Forms.ListViewItem.ListViewSubItem

                    ' An AFTER_CAL below -3 is an error code and not a reading. The after cell
                    ' shows the error's short label and the before cell shows "---".
                    If drOraSelect.GetValue(index_aft) < -3 Then
                        Select Case CType(drOraSelect.GetValue(index_aft), Integer)
                            Case -4
                                index_aStr.Text = "FLOW"
                            Case -5
                                index_aStr.Text = "COMM"
                            Case -6
                                index_aStr.Text = "ZERO"
                            Case Else
                                index_aStr.Text = "ERROR"
                        End Select
                        index_bStr.Text = "---"
                    Else
                        ' A value of -1 means no reading and prints as "---". Other values are
                        ' formatted by DigitToFormat2 using the sensor's DIGIT setting.
                        If drOraSelect.GetValue(index_bef) = -1 Then
                            index_bStr.Text = "---"
                        Else
                            index_bStr.Text = g_ClsOther.DigitToFormat2(CType(drOraSelect.GetValue(index_bef), Single), CType(drOraSelect.GetValue(i_Digit), Single))
                        End If

                        If drOraSelect.GetValue(index_aft) = -1 Then
                            index_aStr.Text = "---"
                        Else
                            index_aStr.Text = g_ClsOther.DigitToFormat2(CType(drOraSelect.GetValue(index_aft), Single), CType(drOraSelect.GetValue(i_Digit), Single))
                        End If
                    End If
                    ' A failed sensor gets "*" appended to its after value, so it can be picked
                    ' out on the printed page.
                    If drOraSelect.GetValue(index_passfail) = False Then
                        index_aStr.Text += "*"
                    End If
                    ' Each cell is replaced by remove-then-insert at the same index. This keeps
                    ' the total subitem count, and therefore every later column position,
                    ' unchanged.
                    judgeLvi.SubItems.RemoveAt(index_lvi)

                    judgeLvi.SubItems.Insert(index_lvi, index_bStr)

                    judgeLvi.SubItems.RemoveAt(index_lvi + 1)
                    judgeLvi.SubItems.Insert(index_lvi + 1, index_aStr)
                End If
            End While

            drOraSelect.Close()

            '終了処理--------------------------
            strLeft = New StringFormat
            strLeft.Alignment = StringAlignment.Near
            strRight = New StringFormat
            strRight.Alignment = StringAlignment.Far
            strCenter = New StringFormat
            strCenter.Alignment = StringAlignment.Center
            Me.lvwPrint.Font = Me.m_fntCalTest
            ' Columns above 5 are sensor pairs, 45 wide each. Even indexes get the Before header
            ' and odd indexes the After header, which matches the 4+2N and 5+2N placement above.
            For ClmPrintIndex = 0 To CShort(lvPrint.Columns.Count - 1)

                If ClmPrintIndex > 5 Then
                    '-５カラム以降ならNEW/OLDの設定
                    m_PrintAttr(ClmPrintIndex).Width = 45 'CalTest用
                    '-列名の設定
                    If ClmPrintIndex Mod 2 = 0 Then
                        lvPrint.Columns(ClmPrintIndex).Text = g_ClsAppMessage.GetMessage("String092") 'Before
                    Else
                        lvPrint.Columns(ClmPrintIndex).Text = g_ClsAppMessage.GetMessage("String093") 'After
                    End If
                ElseIf ClmPrintIndex = 0 Then
                    '-列幅の設定
                    m_PrintAttr(ClmPrintIndex).Width = 110 'シリアルナンバー　
                ElseIf ClmPrintIndex = 1 Then
                    m_PrintAttr(ClmPrintIndex).Width = 95 'ステーションID
                ElseIf ClmPrintIndex = 2 Then
                    m_PrintAttr(ClmPrintIndex).Width = 95 'ユーザID
                ElseIf ClmPrintIndex = 3 Then
                    m_PrintAttr(ClmPrintIndex).Width = 55 '機器型式
                ElseIf ClmPrintIndex = 4 Then
                    m_PrintAttr(ClmPrintIndex).Width = 115 '日時
                ElseIf ClmPrintIndex = 5 Then
                    m_PrintAttr(ClmPrintIndex).Width = 75 '判定
                End If
                '-列ごとの配置設定
                Select Case lvPrint.Columns(ClmPrintIndex).TextAlign
                    Case HorizontalAlignment.Center
                        m_PrintAttr(ClmPrintIndex).StrFormat = strCenter
                    Case HorizontalAlignment.Left
                        m_PrintAttr(ClmPrintIndex).StrFormat = strLeft
                    Case HorizontalAlignment.Right
                        m_PrintAttr(ClmPrintIndex).StrFormat = strRight
                End Select
            Next

            lvPrint.EndUpdate()
            lvPrint = Nothing
        Finally
            ' The connection is closed whether the list was built or an exception left the loop
            ' early.
            If Cnct IsNot Nothing Then
                Cnct.Disconnect()
            End If
        End Try
    End Sub

    '--------------------------------------------------------------------------------
    '機能：レポートボタン押下処理
    '
    '引数：なし
    'name'@名前              :btnReport_Click
    'date'@日付              :2010/03/08
    'version'@バージョン     :1.10
    '--------------------------------------------------------------------------------
    Private Sub btnReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReport.Click
        Dim mMsg As String

        Dim isCal As Boolean
        Dim isTest As Boolean
        Dim titleText As String
        Dim subTitle As String
        Dim proccesParam As Integer

        Try
            mMsg = g_ClsAppMessage.GetMessage("Message037") '出力して宜しいですか？
            ' Choosing Cancel leaves before anything is queried or printed.
            If MessageBox.Show(mMsg, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
                Exit Sub
            End If

            Dim prnName As String
            ' An empty printer name leaves the PrintDocument's default printer in place.
            If g_ClsOther.ExistPrinter(g_Setting.Printer) Then
                prnName = g_Setting.Printer
            Else
                prnName = "" 'default printer
            End If

            titleText = ""
            subTitle = ""

            ' The node's ImageIndex picks what to print. Indexes 0 and 1 print calibration and
            ' test logs for all dates. Index 4 is a month node, and its Text becomes the dateGroup
            ' filter. Any other index leaves isCal and isTest False, so only the header lines are
            ' printed.
            proccesParam = Me.tvwHistory.SelectedNode.ImageIndex

            Select Case proccesParam
                Case 0, 1 'year or all
                    isCal = True
                    isTest = True
                    titleText = ""
                    subTitle = g_ClsAppMessage.GetMessage("String510")
                Case 4 'month
                    ' A month node with no parent prints both logs. Otherwise the parent's
                    ' ImageIndex selects calibration only (7), test only (8) or neither.
                    If Me.tvwHistory.SelectedNode.Parent Is Nothing Then
                        isCal = True
                        isTest = True
                        subTitle = g_ClsAppMessage.GetMessage("String510")
                    Else
                        Select Case Me.tvwHistory.SelectedNode.Parent.ImageIndex
                            Case 7 '検定画面選択時
                                isCal = True
                                isTest = False
                            Case 8 '試験画面選択時
                                isCal = False
                                isTest = True
                            Case Else
                                isCal = False
                                isTest = False
                        End Select
                    End If
                    titleText = Me.tvwHistory.SelectedNode.Text
            End Select
            If isCal Then
                prtCalLog(titleText)
            End If

            If isTest Then
                prtTestLog(titleText)
            End If

            ' MakeStream reads the list views filled above, so it must run after prtCalLog and
            ' prtTestLog.
            Dim strm As MemoryStream = MakeStream(",", subTitle, isCal, isTest)
            m_SRforPrint = New System.IO.StreamReader(strm)

            '-印刷オブジェクトの生成
            Dim pdcCalTest As PrintDocument = New PrintDocument()
            '-プリンタ名の設定
            If prnName <> "" Then
                pdcCalTest.PrinterSettings.PrinterName = prnName
            End If
            ' PrintDocument margins are in hundredths of an inch. Left is LVM_HISTORY_LOGNO_COL,
            ' right and top are 40, and bottom is 80.
            pdcCalTest.DefaultPageSettings.Margins.Left = LVM_HISTORY_LOGNO_COL
            pdcCalTest.DefaultPageSettings.Margins.Right = 40
            pdcCalTest.DefaultPageSettings.Margins.Top = 40
            pdcCalTest.DefaultPageSettings.Margins.Bottom = 80
            '-印刷の向きを設定
            pdcCalTest.DefaultPageSettings.Landscape = True 'true=横,false=縦
            ' The page counter is reset before each print job, because the PrintPage handler runs
            ' once per page.
            Me.m_CountPage = 1 '印刷明細行カウント用変数を初期化（ラインカウントすると複数ページプリントの場合に問題がある為）
            pdcCalTest.DocumentName = Application.ProductName '印刷用ドキュメント名設定
            '-印刷イベントの登録
            AddHandler pdcCalTest.PrintPage, AddressOf pdcCalTest_Print
            '-印刷の実行
            Try
                ' Print returns after the handler has rendered every page. A Win32Exception from
                ' the printer system is only written to debug output, and no error dialog is
                ' shown.
                pdcCalTest.Print()
            Catch ex As Win32Exception
                Debug.WriteLine(ex.ErrorCode)
            End Try

        Catch ex As Exception
            '例外発生ログ書込み
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            ' Any other failure is logged with its stack trace, and a generic error message is
            ' shown.
            mMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(mMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the print text in a fixed order. First comes a title line, then the lvwPrint headers,
    ''' then the lvwPrintTest headers. After those come "_CAL" data lines (when isCal) and "_TEST"
    ''' data lines (when isTest), each field preceded by sep.
    ''' </summary>
    Private Function MakeStream(ByVal sep As String, ByVal SubTitle As String, ByVal isCal As Boolean, ByVal isTest As Boolean) As MemoryStream
        Dim ctr As Int32
        Dim clmhed As ColumnHeader
        Dim lvid As ListViewItem
        Dim strm As MemoryStream
        Dim tn As TreeNode
        Dim hisTory As String = ""
        tn = Me.tvwHistory.SelectedNode
        Dim wk_sep As String = ""
        ' The loop walks from the selected node up to the root and prepends each text. With root
        ' "A" and selected child "B" it gives "A   B". Three spaces then separate the subtitle,
        ' giving "A   B   " plus SubTitle.
        Do While tn IsNot Nothing
            hisTory = tn.Text & wk_sep & hisTory
            wk_sep = "   "
            tn = tn.Parent
        Loop
        hisTory = hisTory & wk_sep & SubTitle
        strm = New MemoryStream()
        Dim sw As StreamWriter = New StreamWriter(strm)
        sw.Write(hisTory)
        sw.Write(vbNewLine)
        wk_sep = ""
        For Each clmhed In Me.lvwPrint.Columns
            sw.Write(wk_sep)
            sw.Write(clmhed.Text)
            wk_sep = sep
        Next
        sw.Write(vbNewLine)
        wk_sep = ""
        For Each clmhed In Me.lvwPrintTest.Columns
            sw.Write(wk_sep)
            sw.Write(clmhed.Text)
            wk_sep = sep
        Next
        sw.Write(vbNewLine)
        ' The row tag comes first, and the separator is written before every cell. A calibration
        ' line therefore reads "_CAL" + sep + cell0 + sep + cell1 and so on.
        If isCal Then
            For Each lvid In Me.lvwPrint.Items
                sw.Write("_CAL")
                wk_sep = sep
                For ctr = 0 To Me.lvwPrint.Columns.Count - 1
                    sw.Write(wk_sep)
                    sw.Write(lvid.SubItems(ctr).Text)
                    wk_sep = sep
                Next
                sw.Write(vbNewLine)
            Next
        End If
        If isTest Then
            ' wk_sep is not reset here and still holds the value left by the loops above.
            For Each lvid In Me.lvwPrintTest.Items
                sw.Write("_TEST")
                For ctr = 0 To Me.lvwPrintTest.Columns.Count - 1
                    sw.Write(wk_sep)
                    sw.Write(lvid.SubItems(ctr).Text)
                    wk_sep = sep
                Next
                sw.Write(vbNewLine)
            Next
        End If
        ' StreamWriter buffers its output, so Flush must run before the stream is read. Seeking to
        ' 0 lets the StreamReader built on it start at the title line. The writer is not closed,
        ' so the MemoryStream stays open for that reader.
        sw.Flush()
        strm.Seek(0, SeekOrigin.Begin)
        Return strm
    End Function

End Class
