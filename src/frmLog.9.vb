' Runs the history screen, which pairs a tree of history nodes with a list view of history rows
' and offers sorting, printing, saving and copying of those rows. Callers open it through
' initialView, SelectDevice or SelectCalTestLog. These set the serial, station and user check
' boxes and choose tree nodes, and m_whereFrom decides which saved settings apply. Save, clipboard
' and print all use MakeHistoryStream, which puts a title built from the selected node's path
' ahead of the list contents. Printing is split between btnPrint_Click, which fills m_PrintAttr,
' m_SRforPrint and m_CountPage, and pdcHistory_Print, which uses that shared state page by page,
' so the handler only works after that setup has run.
Option Explicit On 

Imports System.Diagnostics.Debug
Imports System.ComponentModel
Imports System.Drawing.Printing.PrinterSettings
Imports CalibrationStation.General.Unit
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Drawing.Printing

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region "定数/変数宣言部"

    '定数

    '変数

    'For Print

    'ソーター

#End Region

#Region "Public Property(関数型)"
#End Region

#Region "Public Property(戻り無し)"
#End Region

#Region "Public関数"

    '------------------------------------------------------------------------------------------
    ' Purpose: 履歴画面のデバイス選択
    ' Inputs : ・デバイス番号(文字列）
    '		   ・デバイスリスト再表示フラグ
    ' Output : なし
    '------------------------------------------------------------------------------------------
    Public Sub SelectDevice(ByVal sno As String, ByVal refresh As Boolean)
        Dim tndnNode As TreeNode
        ' Only the serial-number filter is left on before the tree is searched for sno; these
        ' check box changes happen before m_DoNotExec is raised.
        Me.chkSerialNo.Checked = True
        Me.chkStationID.Checked = False
        Me.chkUserID.Checked = False

        If refresh = True Then
            ' m_DoNotExec is held True only for the duration of the tree rebuild.
            m_DoNotExec = True
            Call RefreshHistoryTree()
            m_DoNotExec = False
        End If

        ' Only top-level nodes are compared, and the loop does not stop at a match. If several
        ' nodes carry the same text, each one is expanded and the last stays selected. With no
        ' match, the selection is left as it was.
        For Each tndnNode In Me.tvwHistory.Nodes
            If tndnNode.Text = sno Then            'シリアル番号一致
                Me.tvwHistory.SelectedNode = tndnNode
                tndnNode.Expand()
            End If
        Next
    End Sub

    '------------------------------------------------------------------------------------------
    ' Purpose: 画面イニシャル
    ' Inputs : なし
    ' Output : なし
    '------------------------------------------------------------------------------------------
    Public Sub initialView()

        ' The flag stays True through all the check box and radio button changes and the tree
        ' rebuild, and is cleared only at the end.
        m_DoNotExec = True

        ' m_whereFrom must be set first. From the main screen the saved check box state is
        ' restored, from the device screen only the serial filter is on, and from the result
        ' screen all three are off. Any other value leaves the boxes as they were.
        If m_whereFrom = enumWhereFrom.MAIN Then                                'メイン画面からの時
            chkSerialNo.Checked = g_Setting.frmLog_chkSerialNo
            chkStationID.Checked = g_Setting.frmLog_chkStationID
            chkUserID.Checked = g_Setting.frmLog_chkUserID
        ElseIf m_whereFrom = enumWhereFrom.DEVICE Then                          'デバイス画面からの時
            chkSerialNo.Checked = True
            chkStationID.Checked = False
            chkUserID.Checked = False
        ElseIf m_whereFrom = enumWhereFrom.RESULT Then                          'デバイスの測定結果画面からの時
            chkSerialNo.Checked = False
            chkStationID.Checked = False
            chkUserID.Checked = False
        End If

        ' With no filter checked, the base-node group is shown and defaults to date, and a
        ' main-screen caller then has its saved rdbType value applied over that default. Example:
        ' opened from the result screen, all three boxes are off, so grpBase shows with rdbDate
        ' checked.
        If chkSerialNo.Checked = False And _
           chkStationID.Checked = False And _
           chkUserID.Checked = False Then                                       'No Item(ベースノード表示)
            grpBase.Visible = True
            rdbDate.Checked = True
            If m_whereFrom = enumWhereFrom.MAIN Then
                rdbType.Checked = g_Setting.frmLog_rdbType
            End If
        Else
            ' With any filter on, the base group is hidden and type grouping is forced.
            grpBase.Visible = False
            rdbType.Checked = True
        End If

        RefreshHistoryTree()                                            '履歴ツリー表示

        m_DoNotExec = False
    End Sub

    '------------------------------------------------------------------------------------------
    ' Purpose: 履歴画面の履歴選択
    ' Inputs : ・シリアル番号
    '		   ・デバイス名または校正名
    ' Output : なし
    '------------------------------------------------------------------------------------------
    Public Sub SelectCalTestLog(ByVal serialNo As String, ByVal nodeName As String, ByVal dt As Date)
        Dim Node As TreeNode
        Dim chdNode As TreeNode
        Dim itmLvw As ListViewItem
        Dim yyyymm As String

        ' Month child nodes are matched by a four-digit year, a slash and a two-digit month built
        ' from dt; the slash in a .NET date format is the current culture's date separator.
        yyyymm = Format(dt, "yyyy/MM")

        ' All filters are cleared and type grouping is chosen before the top-level nodes are
        ' searched for nodeName.
        chkSerialNo.Checked = False
        chkStationID.Checked = False
        chkUserID.Checked = False
        rdbType.Checked = True

        '指定されたデバイス(校正)のノードを選択
        For Each Node In tvwHistory.Nodes
            ' The top-level node is selected first and then replaced by its month child when one
            ' matches. Without a month match the top-level node stays selected, and without a name
            ' match the selection is unchanged.
            If Node.Text = nodeName Then
                tvwHistory.SelectedNode = Node

                '指定された年/月のノードを選択
                For Each chdNode In Node.Nodes
                    If chdNode.Text = yyyymm Then
                        tvwHistory.SelectedNode = chdNode
                        Exit For
                    End If
                Next
                Exit For
            End If
        Next

        With lvwHistory
            .BeginUpdate()							'Voidは描画しない

            ' Sorts newest first on column 5 as date-time. This also leaves a General.Comparer in
            ' ListViewItemSorter, which lvwHistory_ColumnClick depends on.
            .ListViewItemSorter = m_Comp.Sorter(5, General.Comparer.SortOrder.Descending, General.Comparer.SortType.ByDateTime)

            .Sort()								'ソート実行
            .EndUpdate()							'描画
        End With

        ' Every row whose column 1 equals serialNo and whose column 5 parses to exactly dt is
        ' selected. Existing selections are not cleared, and CDate throws if the column 5 text is
        ' not a date.
        For Each itmLvw In lvwHistory.Items
            If itmLvw.SubItems(1).Text = serialNo And _
               CDate(itmLvw.SubItems(5).Text) = dt Then
                itmLvw.Selected = True
            End If
        Next
    End Sub

#End Region

#Region "Protected関数"
#End Region

#Region "Private関数"

    '==========================================================================================
    '
    ' 機能 : 履歴一覧表のクリックイベント処理
    '
    ' 関数名: Private Sub lvwHistory_ColumnClick
    ' 引数 : object sender   -    発生オブジェクト
    '		 ColumnClickEventArgs e - 列クリックイベント本体
    ' 戻値 : なし
    '
    '==========================================================================================
    Private Sub lvwHistory_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwHistory.ColumnClick
        Dim strMessage As String	'メッセージ
        Dim stSortType As General.Comparer.SortType	'ソートデータタイプ
        Try
            ' Members are reached late-bound through sender. When the first column header shows
            ' the String141 message text, the list is left unsorted.
            If sender.Columns(0).Text = g_ClsAppMessage.GetMessage("String141") Then
                Exit Sub
            End If
            ' データ表示モードをビュー表にする
            sender.BeginUpdate()							'Voidは描画しない
            ' Column 0 is sorted as a decimal only when the list has more than one column, column
            ' 5 as a date-time, and every other column as text. Example: clicking column 5 uses
            ' ByDateTime, while clicking column 0 of a single-column list uses ByString.
            If lvwHistory.Columns.Count > 1 AndAlso e.Column = 0 Then      'ログの数値でソートするとき
                stSortType = General.Comparer.SortType.ByDecimal
            ElseIf e.Column = 5 Then                                        'ログの日付列はソート
                stSortType = General.Comparer.SortType.ByDateTime
            Else
                stSortType = General.Comparer.SortType.ByString
            End If
            ' The new order is the negation of the current sorter's entry for the clicked column,
            ' so ListViewItemSorter must already be a General.Comparer. If it is Nothing, the
            ' indexing throws and the catch shows the generic error.
            sender.ListViewItemSorter = m_Comp.Sorter(e.Column, Not CType(sender.ListViewItemSorter, General.Comparer)(e.Column), stSortType)					'クリックされた項目でソート
            sender.Sort()									'ソート実行
            sender.EndUpdate()								'描画
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, _
                                  MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '==========================================================================================
    '
    ' 機能 : 閉じるボタンクリックイベントハンドル処理
    '
    ' 関数名: Private Sub btnClose_Click
    ' 引数 : object sender   -    発生オブジェクト
    '		 EventArgs 	 e     - イベント本体
    ' 戻値 : なし
    '
    '==========================================================================================
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Current values are written back only in the main-screen case, the same case in which
        ' initialView restores them from g_Setting.
        If (m_whereFrom = enumWhereFrom.MAIN) Then
            WriteCurrentValue()
        End If
        Me.Close()
    End Sub

    '==========================================================================================
    '
    ' 機能 : 履歴ダイアログクロースイベント処理
    '
    ' 関数名: Private Sub frmHistory_Closed
    ' 引数 : object sender   -    発生オブジェクト
    '		 EventArgs 	 e     - イベント本体
    ' 戻値 : なし
    '
    '==========================================================================================
    Private Sub frmHistory_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Requires an Owner. The form detaches from it and is disposed before the main form's
        ' device list is refreshed.
        Me.Owner.RemoveOwnedForm(Me)
        MyBase.Dispose()
        g_MainForm.RefreshDeviceList()
    End Sub

    '==========================================================================================
    '
    ' 機能 : 印刷ボタンの処理
    '
    ' 関数名: Private Sub btnPrint_Click
    ' 引数 : object sender   - 発生オブジェクト
    '		 EventArgs 		 e   - イベント本体
    ' 戻値 : なし
    '
    '==========================================================================================
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim strMessage As String	'メッセージ
        Dim rate As Single
        Dim x As Short
        Dim mstreamLstv As IO.MemoryStream
        Dim pdcHist As PrintDocument
        Dim PrinterName As String
        Dim sf, sfLeft, sfRight As StringFormat
        Try
            'ダイアログで確認
            strMessage = g_ClsAppMessage.GetMessage("Message037")
            ' Cancelling the confirmation ends the command before any print state is touched.
            If MessageBox.Show(strMessage, Application.ProductName, _
                                       MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = _
                                       DialogResult.Cancel Then Exit Sub

            ' The configured printer is used only if it exists. Otherwise PrinterName stays empty
            ' and the document keeps the system default printer.
            If g_ClsOther.ExistPrinter(g_Setting.Printer) Then PrinterName = g_Setting.Printer _
                                        Else PrinterName = ""
            sfLeft = New StringFormat
            sfLeft.Alignment = StringAlignment.Near
            sfRight = New StringFormat
            sfRight.Alignment = StringAlignment.Far
            sf = New StringFormat
            sf.Alignment = StringAlignment.Center

            ' Column widths are scaled from the on-screen font to the print font. Example: a form
            ' font of 9 and an m_fntNormalSize of 12 give a rate of about 1.333, so a column 90
            ' wide becomes 120 wide on paper.
            rate = m_fntNormalSize / Me.Font.Size

            ' m_PrintAttr gets one entry per list column, holding the scaled width and the
            ' StringFormat that matches the column's alignment. pdcHistory_Print indexes it by the
            ' field's position in each comma-separated line.
            ReDim m_PrintAttr(lvwHistory.Columns.Count - 1)
            For x = 0 To lvwHistory.Columns.Count - 1
                m_PrintAttr(x).Width = lvwHistory.Columns(x).Width * rate
                Select Case lvwHistory.Columns(x).TextAlign
                    Case HorizontalAlignment.Center
                        m_PrintAttr(x).StrFormat = sf
                    Case HorizontalAlignment.Left
                        m_PrintAttr(x).StrFormat = sfLeft
                    Case HorizontalAlignment.Right
                        m_PrintAttr(x).StrFormat = sfRight
                End Select
            Next x

            ' The print text is comma-separated because pdcHistory_Print splits lines on commas.
            ' The reader is kept in m_SRforPrint for the page handler.
            mstreamLstv = MakeHistoryStream(",")
            m_SRforPrint = New StreamReader(mstreamLstv)            'Structured Print用StreamReader

            pdcHist = New Printing.PrintDocument

            If PrinterName <> "" Then
                pdcHist.PrinterSettings.PrinterName = PrinterName
            End If
            ' Margins are in hundredths of an inch, and the left margin comes from
            ' LVM_HISTORY_LOGNO_COL.
            pdcHist.DefaultPageSettings.Margins.Left = LVM_HISTORY_LOGNO_COL
            pdcHist.DefaultPageSettings.Margins.Right = 40
            pdcHist.DefaultPageSettings.Margins.Top = 40
            pdcHist.DefaultPageSettings.Margins.Bottom = 80
            pdcHist.DefaultPageSettings.Landscape = False
            ' Resetting the page counter to 1 makes the first PrintPage call count the pages and
            ' read the title.
            m_CountPage = 1

            pdcHist.DocumentName = Application.ProductName

            ' Print raises PrintPage once per page until the handler sets HasMorePages to False. A
            ' Win32Exception has its error code written to debug output and is rethrown to the
            ' outer catch, which logs it and shows the generic error.
            AddHandler pdcHist.PrintPage, AddressOf pdcHistory_Print
            Try
                pdcHist.Print()
            Catch exptn As Win32Exception
                Debug.WriteLine(exptn.ErrorCode)
                Throw
            End Try
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, _
                                  MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '==========================================================================================
    '
    ' 機能 : 保存ボタンの処理
    '
    ' 関数名: Private Sub btnSave_Click
    ' 引数 : object sender   - 発生オブジェクト
    '		 EventArgs 		 e   - イベント本体
    ' 戻値 : なし
    '
    '==========================================================================================
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim strMessage As String                    'メッセージ
        Try
            Dim SaveFileDialog1 As New SaveFileDialog() 'ファイル保存ダイアログ
            Dim mstreamLstv As IO.MemoryStream
            Dim srLstv As StreamReader
            Dim s As String
            Dim fs As FileStream
            Dim strw As StreamWriter

            ' Save File Dialogでファイル名とパス指定
            SaveFileDialog1.FileName = "Sample.csv"
            ' OverwritePrompt asks before an existing file is replaced, and FileMode.Create then
            ' truncates it.
            SaveFileDialog1.OverwritePrompt = True
            SaveFileDialog1.Filter = "Text files (*.csv)|*.csv|All files (*.*)|*.*"

            ' キャンセルボタンがクリックされた場合
            If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then Exit Sub

            'MemoryStreamの読み込み
            mstreamLstv = MakeHistoryStream(",")
            ' The whole comma-separated text is read into memory and then written in a single
            ' call.
            srLstv = New StreamReader(mstreamLstv)      'MemoryStream読み込み
            s = srLstv.ReadToEnd()
            srLstv.Close()

            fs = New FileStream(SaveFileDialog1.FileName, FileMode.Create)
            ' The text is re-encoded with Encoding.Default on its way to disk. Closing the writer
            ' flushes it and closes fs.
            strw = New StreamWriter(fs, System.Text.Encoding.Default)
            strw.Write(s)
            strw.Close()
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, _
                                  MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '==========================================================================================
    '
    ' 機能 : クリップボード転送ボタンの処理
    '
    ' 関数名: Private Sub btnClipBoard_Click
    ' 引数 : object sender   - 発生オブジェクト
    '		 EventArgs 		 e   - イベント本体
    ' 戻値 : なし
    '
    '==========================================================================================
    Private Sub btnClipBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClipBoard.Click
        Dim strMessage As String    'メッセージ
        Try
            Dim mstreamLstv As IO.MemoryStream
            Dim srLstv As StreamReader
            Dim s As String

            ' Tab separators let the pasted text fall into separate cells column by column.
            mstreamLstv = MakeHistoryStream(vbTab)
            srLstv = New StreamReader(mstreamLstv)      'MemoryStream読み込み
            s = srLstv.ReadToEnd()
            srLstv.Close()

            ' Passing True keeps the text on the clipboard after the application exits.
            Clipboard.SetDataObject(s, True)
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, _
                                  MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '==========================================================================================
    '
    ' 機能 : ヒストリツリーより、Streamを作成
    '
    ' 関数名: Private Function MakeHistoryStream
    ' 引数 : String   sep   - 区切り文字
    ' 戻値 : Stream
    '
    '==========================================================================================
    Private Function MakeHistoryStream(ByVal sep As String) As MemoryStream
        Dim curNode As TreeNode
        Dim parText As String
        Dim strRet As String = ""

        ' Builds the title by walking from the selected node up to the root, putting each
        ' ancestor's text plus three spaces in front. Example: a node "B" under top-level node "A"
        ' yields "A   B". With nothing selected, the title is empty.
        curNode = tvwHistory.SelectedNode
        parText = ""

        Do While Not curNode Is Nothing
            strRet = curNode.Text & parText & strRet
            curNode = curNode.Parent
            parText = "   "
        Loop

        ' The title and separator are passed to ListView2Stream with the list view to produce the
        ' returned stream.
        Return g_ClsOther.ListView2Stream(lvwHistory, strRet, sep)

    End Function

    '==========================================================================================
    '
    ' 機能 : Printページイベント
    '
    ' 関数名: Private Sub pdcHistory_Print
    ' 引数 : object                     sender   -    発生オブジェクト
    '		 PrintPageEventArgs    e   - イベント本体
    ' 戻値 : なし
    '
    '==========================================================================================
    Private Sub pdcHistory_Print(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim strMessage As String	'メッセージ
        Dim brh As SolidBrush
        Dim y, x As Integer
        Dim fntHeaderTitle, fntHeaderDateTime, fntData As Font
        Dim strTmp As String
        Dim RowHeight As Integer
        Dim RowNumber As Integer
        Dim BlankOfColumn As Short
        Dim penThin, penThick As Pen
        Dim sfLeft, sfRight As StringFormat
        Dim strData As String, tmpData As String
        Dim xLeft As Integer, lineCount As Integer, y18 As Integer
        Dim DispPrtLine As String
        Dim yDraw As Integer
        Try
            ' New fonts, brushes and pens are created on every page and released in the Finally
            ' block.
            fntHeaderTitle = New Font(System.Windows.Forms.SystemInformation.MenuFont.Name, 14, FontStyle.Bold)
            fntHeaderDateTime = New Font(System.Windows.Forms.SystemInformation.MenuFont.Name, 11, FontStyle.Bold)
            fntData = New Font(Me.Font.Name, m_fntNormalSize, FontStyle.Regular)
            brh = New SolidBrush(Color.Black)                           'Solid Brush
            penThin = New Pen(Color.Black, 1)                           'Window分割線用線幅
            penThick = New Pen(Color.Black, 2)                          'Window分割線用線幅
            sfLeft = New StringFormat
            sfLeft.Alignment = StringAlignment.Near                     '左寄せ
            sfRight = New StringFormat
            sfRight.Alignment = StringAlignment.Far                     '右寄せ
#If STUBS Then
            g_ClsOther.PrintInPoints(e.Graphics)
#End If

            ' Every row is the font height plus 2. Example: a RowHeight of 20 in a margin height
            ' of 980 gives a RowNumber of 49, with the Integer assignment rounding the quotient.
            RowHeight = fntData.GetHeight(e.Graphics) + 2               'ROW幅(line feed + 2前後の間隔)
            RowNumber = e.MarginBounds.Height / RowHeight               'ROW数

            y = 0                                                       'Row Number
            BlankOfColumn = fntData.Height / 2                          'Column Space

            strData = ""

            ' Only the first page scans the stream to work out the page count. The first two lines
            ' are skipped, and y18 starts at 4, the rows each page spends before data: title, page
            ' number, a gap and column names.
            If m_CountPage = 1 Then                             'If 1st Page
                strTmp = m_SRforPrint.ReadLine()                'Temporary Title Read
                strTmp = m_SRforPrint.ReadLine()                'Read and Skip Blank Line.
                m_TotalPage = 1

                lineCount = 0
                y18 = 0
                y18 += 3
                y18 = y18 + 1
                x = y18
                Do
                    strTmp = m_SRforPrint.ReadLine
                    If strTmp Is Nothing Then Exit Do
                    lineCount = lineCount + 1
                    x = x + 1
                    ' Whenever the rows fill a page and more lines remain, another 4 header rows
                    ' are added to y18 and the row counter restarts.
                    If x > RowNumber - 1 And m_SRforPrint.Peek > -1 Then
                        y18 = y18 + 3
                        y18 = y18 + 1
                        x = 5
                        m_TotalPage = m_TotalPage + 1
                    End If
                Loop
                ' Taking Int of the negated quotient and negating it again gives a ceiling, and
                ' this replaces the count from the loop. Example: 100 lines with a RowNumber of 49
                ' reach y18 = 12, so (100 + 12) / 49 = 2.29 rounds up to 3 pages.
                m_TotalPage = Int((lineCount + y18) / RowNumber * -1) * -1
                ' Only the base stream is rewound. The counting loop has read to the end, so the
                ' reader's buffer is empty and the next ReadLine starts again at the first line,
                ' which is taken as the title.
                m_SRforPrint.BaseStream.Seek(0, SeekOrigin.Begin)
                m_HeaderTitle = m_SRforPrint.ReadLine()         'Real Title
                ' The title and the timestamp in general date/time format are fixed on page 1 and
                ' reused on later pages.
                m_HeaderDateTime = Format(Now, "G")
            End If

            ' Row 0 holds the title on the left and the time on the right, row 1 the page number,
            ' row 3 the column names, and data starts at row 4.
            yDraw = e.MarginBounds.Top + y * RowHeight             'ROW none

            e.Graphics.DrawString(m_HeaderTitle, fntHeaderTitle, brh, e.MarginBounds.Left, yDraw, sfLeft)   'Title
            e.Graphics.DrawString(m_HeaderDateTime, fntHeaderDateTime, brh, e.MarginBounds.Right, yDraw, sfRight)           'DateTime

            y = y + 1                                           'y = 1 ----------
            yDraw = e.MarginBounds.Top + y * RowHeight             'ROW none
            e.Graphics.DrawString(m_CountPage & " / " & m_TotalPage, fntHeaderDateTime, brh, e.MarginBounds.Right, yDraw, sfRight)           'Page Number

            y = y + 2                                           'y = 3 10% of ContainerName
            ' The column-name line is read once on page 1, right after the title, and repeated at
            ' the top of every page.
            If m_CountPage = 1 Then m_LogColName = m_SRforPrint.ReadLine
            DispPrtLine = m_LogColName
            yDraw = e.MarginBounds.Top + y * RowHeight             'ROW none
            x = 1                                               'Column Number
            xLeft = 0
            ' Each comma-separated field is drawn in a box as wide as its scaled column plus
            ' BlankOfColumn, aligned with that column's StringFormat, and xLeft moves right by the
            ' same amount. A trailing empty field ends the loop without being drawn.
            Do
                If InStr(DispPrtLine, ",") > 0 Then
                    strData = Strings.Left(DispPrtLine, InStr(DispPrtLine, ",") - 1)
                    DispPrtLine = Mid(DispPrtLine, InStr(DispPrtLine, ",") + 1)
                Else
                    If DispPrtLine = "" Then Exit Do
                    strData = DispPrtLine
                    DispPrtLine = ""
                End If
                e.Graphics.DrawString(strData, fntData, brh, New RectangleF(e.MarginBounds.Left + xLeft, yDraw, m_PrintAttr(x - 1).Width + BlankOfColumn, fntData.GetHeight(e.Graphics)), m_PrintAttr(x - 1).StrFormat)
                xLeft = xLeft + m_PrintAttr(x - 1).Width + BlankOfColumn
                x = x + 1
            Loop
            y = y + 1                                            'y = 3 10% of ContainerName
            ' The rule under the column names sits one font height below that row.
            yDraw = yDraw + fntData.GetHeight(e.Graphics)
            e.Graphics.DrawLine(penThin, e.MarginBounds.Left, yDraw, e.MarginBounds.Right, yDraw)   'Line

            'Data
            Do Until y >= RowNumber     'Print Area --> Actually. any section blank is included.
                DispPrtLine = m_SRforPrint.ReadLine
                If DispPrtLine Is Nothing Then Exit Do

                yDraw = e.MarginBounds.Top + y * RowHeight             'ROW none
                x = 1                               'Column Number
                xLeft = 0
                Do
                    If InStr(DispPrtLine, ",") > 0 Then
                        strData = Strings.Left(DispPrtLine, InStr(DispPrtLine, ",") - 1)
                        DispPrtLine = Mid(DispPrtLine, InStr(DispPrtLine, ",") + 1)
                    Else
                        If DispPrtLine = "" Then Exit Do
                        strData = DispPrtLine
                        DispPrtLine = ""
                    End If
                    e.Graphics.DrawString(strData, fntData, brh, New RectangleF(e.MarginBounds.Left + xLeft, yDraw, m_PrintAttr(x - 1).Width + BlankOfColumn, fntData.GetHeight(e.Graphics)), m_PrintAttr(x - 1).StrFormat)
                    xLeft = xLeft + m_PrintAttr(x - 1).Width + BlankOfColumn
                    x = x + 1
                Loop
                y = y + 1
            Loop

            ' Once the counter is past 1, later pages skip the counting and title setup.
            m_CountPage = m_CountPage + 1

            ' More pages are requested only when the last line read was not Nothing and the reader
            ' can still peek a character. After an exception, HasMorePages keeps its default
            ' False, so the job stops after the error message.
            If DispPrtLine IsNot Nothing And m_SRforPrint.Peek > -1 Then    'Print Page exists
                e.HasMorePages = True
            Else
                e.HasMorePages = False
            End If
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, _
                                  MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If fntHeaderTitle IsNot Nothing Then fntHeaderTitle.Dispose()
            If fntHeaderDateTime IsNot Nothing Then fntHeaderDateTime.Dispose()
            If fntData IsNot Nothing Then fntData.Dispose()
            If brh IsNot Nothing Then brh.Dispose()
            If penThin IsNot Nothing Then penThin.Dispose()
            If penThick IsNot Nothing Then penThick.Dispose()
        End Try
    End Sub

#End Region

End Class
