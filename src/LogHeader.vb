' A user control that shows a log's header fields and a sensor list view. A click on the list
' switches the readings between %LEL and vol%, using each gas's LEL value from the database. To
' print, the visible contents are first written as comma-separated text into an in-memory stream
' by MakeLogStream. The print-page handler and DrawReportHeader then read that stream line by line
' in the order it was written, so writer and reader must stay in step. m_LEL records the displayed
' unit and decides which way the next click converts.
Option Strict On
Option Explicit On 

Imports CalibrationStation.General
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing.Printing
Public Class LogHeader
    Inherits System.Windows.Forms.UserControl

#Region " 変数宣言 "
    ''' <summary>
    ''' True means the rows show %LEL. It is changed only when LelVolChange actually converts a row,
    ''' and the click handler reads it to choose the target unit.
    ''' </summary>
    Private m_LEL As Boolean = True
    ''' <summary>
    ''' Reader over the stream built by MakeLogStream. btnPrint_Click creates it before Print, and
    ''' the print handlers consume it line by line.
    ''' </summary>
    Private m_SRforPrint As StreamReader
    ''' <summary>
    ''' 0 selects the String512 title in MakeLogStream; any other value selects String511.
    ''' </summary>
    Private m_LogType As Integer
    ''' <summary>
    ''' Passed as the second argument to g_ClsOther.DigitToFormat when values are converted to vol%.
    ''' </summary>
    Private m_VolDigit As Single = 1
    ''' <summary>
    ''' Same role for conversions to %LEL; it has no property, so it stays 1.
    ''' </summary>
    Private m_LELDigit As Single = 1
#End Region

    Public Sub New()
        MyBase.New()

        'このコンポーネント デザイナをサポートするために必要です。
        InitializeComponent()
    End Sub

#Region " プロパティ定義 "
    ''' <summary>
    ''' Setting this does not convert any rows; it only changes the direction the next click will
    ''' convert.
    ''' </summary>
    Public Property LEL() As Boolean
        Get
            Return m_LEL
        End Get
        Set(ByVal Value As Boolean)
            m_LEL = Value
        End Set
    End Property

    Public Property VolDigit() As Single
       Get
          Return m_VolDigit
       End Get
       Set(ByVal Value As Single)
          m_VolDigit = Value
       End Set
    End Property
    Public Property LogType() As Integer
       Get
          Return m_LogType
       End Get
       Set(ByVal Value As Integer)
          m_LogType = Value
       End Set
    End Property
#End Region

#Region " LEL VOL 変換 "
    ''' <summary>
    ''' typ is the target unit, "(vol%)" or "(%LEL)". Each row's text is split into a gas symbol and
    ''' a unit: "CH4(%LEL)" gives "CH4" and "(%LEL)". The gas's LEL value is looked up, and only
    ''' rows whose unit differs from typ and whose gas has a positive LEL are converted. Non-numeric
    ''' cells are left unchanged.
    ''' </summary>
    Public Sub LelVolChange(ByVal typ As String)
        Dim dbCon As OleDbCon = Nothing
        Try
            Dim oleRd As System.Data.OleDb.OleDbDataReader
            Dim sql As String
            Dim col As Short
            Dim cnt As Short
            Dim item As ListViewItem
            Dim gas_Symbol As String
            Dim rangeNow As String
            Dim unit As String
            Dim Val As Single

            lvwSensor.BeginUpdate()
            ' One connection serves every row. The Finally block disconnects it even if a
            ' conversion throws.
            dbCon = New OleDbCon(g_SysDataLocation, "<db-password>", 1000, 10)
            For cnt = 0 To CShort(lvwSensor.Items.Count - 1)
                item = lvwSensor.Items(cnt)
                rangeNow = item.Text
                ' The row text must contain "(". Otherwise InStr returns 0 and Mid receives a
                ' negative length and throws.
                gas_Symbol = Mid(rangeNow, 1, InStr(rangeNow, "(") - 1)
                unit = Mid(rangeNow, InStr(rangeNow, "("))
                ' Doubling apostrophes keeps the symbol a literal inside the quoted SQL value.
                sql = "SELECT DISTINCT SYMBOL, LEL FROM M_GAS WHERE LEL > 0 AND SYMBOL ='" & gas_Symbol.Replace("'", "''") & "'"
                oleRd = dbCon.SelectSql(sql)
                Do While oleRd.Read()
                    If typ = "(vol%)" And unit = "(%LEL)" Then
                        ' The column-1 header text decides whether three or four value columns are
                        ' converted.
                        If lvwSensor.Columns(1).Text = g_ClsAppMessage.GetMessage("String082") Then
                            For col = 1 To 3
                                If IsNumeric(item.SubItems(col).Text) Then
                                    Val = CType(item.SubItems(col).Text, Single)
                                    item.SubItems(col).Text = g_ClsOther.DigitToFormat(g_ClsConvertUnit.LEL2VOL(Val, CType(oleRd.GetValue(1), Single)), m_VolDigit)
                                End If
                            Next
                        Else
                            For col = 1 To 4
                                If IsNumeric(item.SubItems(col).Text) Then
                                    Val = CType(item.SubItems(col).Text, Single)
                                    item.SubItems(col).Text = g_ClsOther.DigitToFormat(g_ClsConvertUnit.LEL2VOL(Val, CType(oleRd.GetValue(1), Single)), m_VolDigit)
                                End If
                            Next
                        End If
                        ' Relabelling the row lets a later call see its new unit. If no row
                        ' converts, m_LEL keeps its old value.
                        item.Text = gas_Symbol & "(vol%)"
                        m_LEL = False
                    ElseIf typ = "(%LEL)" And unit = "(vol%)" Then
                        If lvwSensor.Columns(1).Text = g_ClsAppMessage.GetMessage("String082") Then
                            For col = 1 To 3
                                If IsNumeric(item.SubItems(col).Text) Then
                                    Val = CType(item.SubItems(col).Text, Single)
                                    item.SubItems(col).Text = g_ClsOther.DigitToFormat(g_ClsConvertUnit.VOL2LEL(Val, CType(oleRd.GetValue(1), Single)), m_LELDigit)
                                End If
                            Next
                        Else
                            For col = 1 To 4
                                If IsNumeric(item.SubItems(col).Text) Then
                                    Val = CType(item.SubItems(col).Text, Single)
                                    item.SubItems(col).Text = g_ClsOther.DigitToFormat(g_ClsConvertUnit.VOL2LEL(Val, CType(oleRd.GetValue(1), Single)), m_LELDigit)
                                End If
                            Next
                        End If
                        item.Text = gas_Symbol & "(%LEL)"
                        m_LEL = True
                    End If
                Loop
                oleRd.Close()
            Next
            ' A width of -2 makes each ListView column size itself to fit its header text.
            For col = 0 To CShort(lvwSensor.Columns.Count - 1)
                lvwSensor.Columns(col).Width = -2
            Next col
            lvwSensor.EndUpdate()
            lvwSensor.Refresh()
        Finally
            If (Not dbCon Is Nothing) Then
                dbCon.Disconnect()
                dbCon = Nothing
            End If
        End Try

    End Sub
#End Region

#Region " ヘッダー部クリック時 "
    Private Sub lvwSensor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwSensor.Click
        ' With only one column there are no value cells to convert.
        If lvwSensor.Columns.Count = 1 Then
            Exit Sub
        End If

        If m_LEL Then
            LelVolChange("(vol%)")
        Else
            LelVolChange("(%LEL)")
        End If
        ' Clears the selection the click produced; this expects at least one item to be selected.
        lvwSensor.SelectedItems(0).Selected = False
    End Sub
#End Region

#Region " 印刷処理 "
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim msgTxt As String
        Dim stream As System.IO.MemoryStream
        Try
            ' 印刷実行メッセージ出力
            msgTxt = g_ClsAppMessage.GetMessage("Message037")
            If MessageBox.Show(msgTxt, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
                Exit Sub
            End If

            ' プリンタ存在確認
            Dim printer As String
            ' If the configured printer is not found, the name is left empty so PrintDocument
            ' keeps the default printer.
            If g_ClsOther.ExistPrinter(g_Setting.Printer) Then
                printer = g_Setting.Printer
            Else
                printer = ""
            End If

            ' Logデータ取得
            stream = MakeLogStream(",")
            'Log Data セット
            m_SRforPrint = New StreamReader(stream)

            Dim pdcList As New PrintDocument()
            ' プリンタ設定
            If printer <> "" Then pdcList.PrinterSettings.PrinterName = printer

            ' 余白を設定
            pdcList.DefaultPageSettings.Margins.Left = 10
            ' PrintDocument margins are in hundredths of an inch, so 40 is 0.4 inch.
            pdcList.DefaultPageSettings.Margins.Right = 40
            pdcList.DefaultPageSettings.Margins.Top = 40
            pdcList.DefaultPageSettings.Margins.Bottom = 80

            ' 印刷の向き設定
            pdcList.DefaultPageSettings.Landscape = False

            ' 文書名設定
            pdcList.DocumentName = Application.ProductName
            ' 印刷イベントとイベントハンドラ関連付け
            AddHandler pdcList.PrintPage, AddressOf pdcList_Print
            ' 印刷実行
            Try
                ' Print raises PrintPage, which runs pdcList_Print. A Win32Exception is only
                ' written to debug output; other exceptions reach the outer Catch and show an
                ' error message.
                pdcList.Print()
            Catch ex As Win32Exception
                Debug.WriteLine(ex.ErrorCode)
            End Try

        Catch ex As Exception
            ' ログ出力
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            ' エラーメッセージの表示（システムエラーが発生しました。）
            msgTxt = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msgTxt, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Line order: title, caption pair (String141, String142), then date, serial, station and user
    ''' as label/value lines, then column headers, one line per list item, and a closing blank line.
    ''' The writer is left open so the stream stays usable, and the stream is rewound before being
    ''' returned.
    ''' </summary>
    Private Function MakeLogStream(ByVal sep As String) As IO.MemoryStream
        Dim msCSV As New IO.MemoryStream()
        Dim swCSV As New StreamWriter(msCSV)
        Dim logTitle As String

        If m_LogType = 0 Then
            logTitle = g_ClsAppMessage.GetMessage("String512")
        Else
            logTitle = g_ClsAppMessage.GetMessage("String511")
        End If
        swCSV.Write(logTitle)
        swCSV.Write(vbCrLf)

        swCSV.Write(g_ClsAppMessage.GetMessage("String141"))
        swCSV.Write(sep)
        swCSV.Write(g_ClsAppMessage.GetMessage("String142"))
        swCSV.Write(vbCrLf)
        swCSV.Write(lblDateTime.Text)
        swCSV.Write(sep)
        swCSV.Write(txtDateTime.Text)
        swCSV.Write(vbCrLf)

        swCSV.Write(lblSerialNo.Text)
        swCSV.Write(sep)
        swCSV.Write(txtSerialNo.Text)
        swCSV.Write(vbCrLf)

        swCSV.Write(lblStationID.Text)
        swCSV.Write(sep)
        swCSV.Write(txtStationID.Text)
        swCSV.Write(vbCrLf)

        swCSV.Write(lblUserID.Text)
        swCSV.Write(sep)
        swCSV.Write(txtUserID.Text)
        swCSV.Write(vbCrLf)

        ' colCap is empty before the first field, so separators fall only between fields: "A,B,C".
        Dim colCap As String = ""
        For Each ch As ColumnHeader In lvwSensor.Columns
            swCSV.Write(colCap)
            swCSV.Write(ch.Text)
            colCap = sep
        Next
        swCSV.Write(vbCrLf)

        For Each item As ListViewItem In lvwSensor.Items
            colCap = ""
            ' Loops by column count, so every item needs a sub-item for each column.
            For i As Integer = 0 To lvwSensor.Columns.Count - 1
                swCSV.Write(colCap)
                swCSV.Write(item.SubItems(i).Text)
                colCap = sep
            Next
            swCSV.Write(vbCrLf)
        Next
        ' This blank line ends the row loop in DrawReportHeader.
        swCSV.Write(vbCrLf)
        swCSV.Flush()
        ' Rewinding lets the StreamReader start at the title line.
        msCSV.Seek(0, SeekOrigin.Begin)

        Return msCSV
    End Function

    ''' <summary>
    ''' HasMorePages is never set, so the job prints as a single page.
    ''' </summary>
    Private Sub pdcList_Print(ByVal sender As Object, ByVal e As PrintPageEventArgs)

        Dim cnt_r As Integer = 0

        Dim fntTitle As New Font(SystemInformation.MenuFont.Name, 14, FontStyle.Bold)
        Dim fntHead1 As New Font(SystemInformation.MenuFont.Name, 11, FontStyle.Bold)
        Dim fntHead As New Font(SystemInformation.MenuFont.Name, 11, FontStyle.Regular)
        Dim brush As New SolidBrush(Color.Black)
        Dim title As String
        Dim dateStr As String
        Dim format As New StringFormat
        format.Alignment = StringAlignment.Near
        Dim formatFar As New StringFormat
        formatFar.Alignment = StringAlignment.Far
#If STUBS Then
        g_ClsOther.PrintInPoints(e.Graphics)
#End If
        '罫線の幅を計算する
        Dim rowHeight As Integer = CType(fntHead.GetHeight(e.Graphics) + 2, Integer)

        ' 見出し部　印刷
        title = m_SRforPrint.ReadLine
        ' Prints the current time in the culture's "G" general format, not the log's own time.
        dateStr = Strings.Format(Now, "G")
        Dim y As Integer = e.MarginBounds.Top + cnt_r * rowHeight
        e.Graphics.DrawString(title, fntTitle, brush, e.MarginBounds.Left, y, format)
        e.Graphics.DrawString(dateStr, fntHead1, brush, e.MarginBounds.Right, y, formatFar)
        ' The title takes four row heights. With rowHeight 20, the header starts at Top + 80.
        cnt_r += 4                                     '行カウント
        ' ヘッダ部　印刷
        DrawReportHeader(cnt_r, e)
        fntTitle.Dispose()
        fntHead1.Dispose()
        fntHead.Dispose()
        brush.Dispose()
        format.Dispose()
        formatFar.Dispose()

    End Sub

    ''' <summary>
    ''' cnt_r is ByRef so the row counter advances for the caller. Reading starts at the caption
    ''' line, since the title was already consumed.
    ''' </summary>
    Private Sub DrawReportHeader(ByRef cnt_r As Integer, ByVal e As PrintPageEventArgs)

        Dim brush As New SolidBrush(Color.Black)
        Dim head As String
        Dim val As String
        Dim rowHeight As Integer                        '罫線の幅を計算する
        Dim penTB As New Pen(Color.Black, 1)            '罫線の色太さを設定
        Dim penTB2 As New Pen(Color.Black, 2)            '罫線の色太さを設定
        Dim font As Font = Me.Font
        Dim col As Integer
        Dim y As Integer
        Dim format As New StringFormat
        format.Alignment = StringAlignment.Near
        Dim formatFar As New StringFormat
        formatFar.Alignment = StringAlignment.Far
        ' Row height comes from the control's font, not the print handler's fntHead, so the
        ' inherited cnt_r of 4 is measured in this height.
        rowHeight = CType(font.GetHeight(e.Graphics) + 2, Integer)

        ' ヘッダ部
        head = m_SRforPrint.ReadLine
        y = e.MarginBounds.Top + cnt_r * rowHeight
        ' Splits at the first comma: the left part goes at the margin and the rest at +300. A line
        ' without a comma makes Left get -1 and throw.
        val = Strings.Left(head, InStr(head, ",") - 1)
        e.Graphics.DrawString(val, font, brush, e.MarginBounds.Left, y, format)
        val = Mid(head, InStr(head, ",") + 1)
        e.Graphics.DrawString(val, font, brush, e.MarginBounds.Left + 300, y, format)
        cnt_r = cnt_r + 1
        y = CType(y + font.GetHeight(e.Graphics), Integer)
        ' Rule under the caption row.
        e.Graphics.DrawLine(penTB, e.MarginBounds.Left, y, e.MarginBounds.Right, y)

        ' The four label/value lines: date, serial, station and user.
        For col = 1 To 4
            head = m_SRforPrint.ReadLine
            y = e.MarginBounds.Top + cnt_r * rowHeight
            val = Strings.Left(head, InStr(head, ",") - 1)
            e.Graphics.DrawString(val, font, brush, e.MarginBounds.Left, y, format)
            val = Mid(head, InStr(head, ",") + 1)
            e.Graphics.DrawString(val, font, brush, e.MarginBounds.Left + 300, y, format)
            cnt_r = cnt_r + 1
        Next
        ' Skips one row as a gap before the table.
        cnt_r = cnt_r + 1
        Dim yLine As Boolean = True
        Dim tmp As String
        ' Each table line is split at its first three commas. The first field is left-aligned; the
        ' next two are right-aligned to end at +180 and +300; the remainder is right-aligned at
        ' +420. So "CH4(%LEL),0,50,100" prints in four places, but a fifth column would appear
        ' joined, as "d,e". ReadLine returning Nothing at stream end also equals "" in VB and ends
        ' the loop.
        Do
            head = m_SRforPrint.ReadLine
            If head = "" Then Exit Do
            y = e.MarginBounds.Top + cnt_r * rowHeight

            val = Strings.Left(head, InStr(head, ",") - 1)
            head = Mid(head, InStr(head, ",") + 1)
            e.Graphics.DrawString(val, font, brush, e.MarginBounds.Left, y, format)

            val = Strings.Left(head, InStr(head, ",") - 1)
            head = Mid(head, InStr(head, ",") + 1)
            e.Graphics.DrawString(val, font, brush, e.MarginBounds.Left + 180, y, formatFar)

            val = Strings.Left(head, InStr(head, ",") - 1)
            head = Mid(head, InStr(head, ",") + 1)
            e.Graphics.DrawString(val, font, brush, e.MarginBounds.Left + 300, y, formatFar)

            tmp = head
            e.Graphics.DrawString(tmp, font, brush, e.MarginBounds.Left + 420, y, formatFar)

            ' Only the first table line, the column headers, gets an underline.
            If yLine Then
                y = CType(y + font.GetHeight(e.Graphics), Integer)
                e.Graphics.DrawLine(penTB, e.MarginBounds.Left, y, e.MarginBounds.Right, y)
                yLine = False
            End If
            cnt_r = cnt_r + 1
        Loop
        ' A 2-pixel closing rule two text heights below the last row's top.
        y = CType(y + font.GetHeight(e.Graphics) * 2, Integer)
        e.Graphics.DrawLine(penTB2, e.MarginBounds.Left, y, e.MarginBounds.Right, y)
        cnt_r = cnt_r + 2
        brush.Dispose()
        penTB.Dispose()
        penTB2.Dispose()
        format.Dispose()
        formatFar.Dispose()

    End Sub
#End Region

    Private Sub LogHeader_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Scales against a 520-pixel design width. At width 650, wRate is 1.25 and w is 32: the
        ' text boxes become 160 wide and the date label moves to 256.
        Dim wRate As Single = CType((Me.Size.Width / 520), Single)
        Dim w As Integer = CType(((128 * wRate) - 128), Integer)
        Dim point As New System.Drawing.Point
        Dim size As New System.Drawing.Size

        size.Width = 128 + w
        size.Height = txtSerialNo.Size.Height
        txtSerialNo.Size = size
        size.Width = 128 + w
        size.Height = txtStationID.Size.Height
        txtStationID.Size = size
        size.Width = 128 + w
        size.Height = txtUserID.Size.Height
        txtUserID.Size = size
        point.X = 224 + w
        point.Y = lblDateTime.Location.Y
        lblDateTime.Location = point
        ' Under ja-JP the date text sits at 344 + w instead of 328 + w.
        If System.Threading.Thread.CurrentThread.CurrentUICulture.ToString = "ja-JP" Then
            point.X = 344 + w
        Else
            point.X = 328 + w
        End If
        point.Y = txtDateTime.Location.Y
        txtDateTime.Location = point
        point.X = 224 + w
        point.Y = pnlHistoryDetailTrend.Location.Y
        pnlHistoryDetailTrend.Location = point
        point.X = 224 + w
        point.Y = pnlOperator.Location.Y
        pnlOperator.Location = point
    End Sub

End Class
