' Provides the trend form's output actions: stepping back to the previous graph view, and
' printing, saving or copying either the log list or the graph, depending on whether rdoList is
' checked. For list output, MakeLogStream renders the header panel, sensor table and log table
' into an in-memory delimited text, using a comma for printing and saving and a tab for the
' clipboard. Printing hands that text to m_SRforPrint, and pdcList_Print then consumes it page by
' page, using m_CountPage, m_TotalPage, m_HeaderTitle, m_HeaderDateTime and m_LogColName to carry
' state between pages. For graph output to a file or the clipboard, m_Graph is pointed at a
' bitmap's Graphics and redrawn through DrawGraph.
Option Strict Off
Option Explicit On 

Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.IO
Imports CalibrationStation.General

Partial Public Class frmTrend
    Inherits System.Windows.Forms.Form

#Region " m_Graph Variable Declaration "


#End Region

#Region " Graph Setting "

    ''' <summary>
    ''' Toggles between the current and the previous zoom by swapping each current value with its
    ''' stored Old value, so a second call restores the view the first call left.
    ''' </summary>
    Sub DrawPreviousGraph()

        Dim PointData As Graph.PointData
        Dim tmpMinY As Integer
        Dim tmpMaxY As Integer
        Dim tmpMinX As Integer
        Dim tmpMaxX As Integer
        Dim tmpValX As Integer
        Dim tmpValY As Integer

        ' Each series keeps its own Y range, so every PointData swaps its current and old Y
        ' limits.
        For Each PointData In m_Graph.PointDatas
            tmpMinY = PointData.MinY
            tmpMaxY = PointData.MaxY

            PointData.MinY = PointData.OldMinY
            PointData.MaxY = PointData.OldMaxY

            PointData.OldMinY = tmpMinY
            PointData.OldMaxY = tmpMaxY
        Next
        ' The X range is shared by all series and is swapped once on m_Graph.
        tmpMinX = m_Graph.MinX
        tmpMaxX = m_Graph.MaxX

        m_Graph.MinX = m_Graph.OldMinX
        m_Graph.MaxX = m_Graph.OldMaxX

        m_Graph.OldMinX = tmpMinX
        m_Graph.OldMaxX = tmpMaxX

        ' The scroll positions are swapped the same way, so the bars return to where they were for
        ' that zoom.
        tmpValX = hsbLogGraph.Value
        tmpValY = vsbLogGraph.Value

        hsbLogGraph.Value = m_Graph.OldValX
        vsbLogGraph.Value = m_Graph.OldValY

        m_Graph.OldValX = tmpValX
        m_Graph.OldValY = tmpValY

        ' A bar is enabled only while the view is narrower than the default range. For example,
        ' with DefMinX 0, DefMaxX 100 and a current range of 20 to 70, LargeChange becomes 50.
        If m_Graph.MinX > m_Graph.DefMinX Or m_Graph.MaxX < m_Graph.DefMaxX Then
            hsbLogGraph.LargeChange = m_Graph.MaxX - m_Graph.MinX
            ' With Option Strict Off, the division gives a Double that is rounded into the Integer
            ' property, so a span of 50 gives 5 and a span of 25 gives 2 (banker's rounding).
            hsbLogGraph.SmallChange = hsbLogGraph.LargeChange / 10
            hsbLogGraph.Enabled = True
        Else
            hsbLogGraph.Enabled = False
        End If

        ' Only the first series' Y limits decide the vertical bar, so PointDatas must hold at
        ' least one entry here.
        If m_Graph.PointDatas(0).MinY > m_Graph.PointDatas(0).DefMinY Or m_Graph.PointDatas(0).MaxY < m_Graph.PointDatas(0).DefMaxY Then
            vsbLogGraph.LargeChange = m_Graph.PointDatas(0).MaxY - m_Graph.PointDatas(0).MinY
            vsbLogGraph.SmallChange = vsbLogGraph.LargeChange / 10
            vsbLogGraph.Enabled = True
        Else
            vsbLogGraph.Enabled = False
        End If

        ' Refresh repaints picLogGraph immediately, so the swapped ranges appear without waiting
        ' for the next paint message.
        picLogGraph.Refresh()

    End Sub

#End Region

    ''' <summary>
    ''' Asks for confirmation, picks the printer, builds the comma-separated log text, and prints
    ''' either the list or the graph. Any failure, including a rethrown print error, is logged and
    ''' reported with the generic Message000 text.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        Dim The_Message As String

        Try
            'Print 하겠냐는 메세지
            The_Message = g_ClsAppMessage.GetMessage("Message037")

            ' Cancel ends the handler before any stream or print document is created.
            If MessageBox.Show(The_Message, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then Exit Sub

            Dim The_Printer As String
            '저장된 printer가 있으면 그프린터로 출력, 없으면 윈도우 디폴트 프린터로 출력
            If g_ClsOther.ExistPrinter(g_Setting.Printer) Then
                The_Printer = g_Setting.Printer
            Else
                ' An empty name leaves the PrintDocument on the Windows default printer, because
                ' the name is assigned only when it is not empty.
                The_Printer = ""
            End If

            Dim The_Stream As MemoryStream
            The_Stream = MakeLogStream(",")
            ' m_SRforPrint is the reader that the page handler consumes line by line; the comma
            ' separator matters because pdcList_Print splits fields on commas.
            m_SRforPrint = New StreamReader(The_Stream)

            ' In list mode, m_CountPage is reset to 1 before Print, and pdcList_Print treats page
            ' 1 as the signal to count pages and read the title and column lines.
            If rdoList.Checked Then
                '출력할 그림 설정
                Dim The_PDCList As New Printing.PrintDocument
                '프린터 설정
                If The_Printer <> "" Then
                    The_PDCList.PrinterSettings.PrinterName = The_Printer
                End If
                '마진 설정
                The_PDCList.DefaultPageSettings.Margins.Left = 10
                ' PrintDocument margins are in hundredths of an inch, so the list page has 0.1
                ' inch on the left and 0.8 inch at the bottom.
                The_PDCList.DefaultPageSettings.Margins.Right = 40
                The_PDCList.DefaultPageSettings.Margins.Top = 40
                The_PDCList.DefaultPageSettings.Margins.Bottom = 80
                '용지 방향 설정
                The_PDCList.DefaultPageSettings.Landscape = False

                'ForNumbers
                m_CountPage = 1
                'PrintDocument명 설정
                The_PDCList.DocumentName = Application.ProductName
                'Printing시 사용할 이벤트 핸들러 설정
                AddHandler The_PDCList.PrintPage, AddressOf pdcList_Print
                'Print 실행
                Try
                    ' A Win32Exception from Print is written to debug output and passed on to the
                    ' error message below.
                    The_PDCList.Print()
                Catch ex As System.ComponentModel.Win32Exception
                    Debug.WriteLine(ex.ErrorCode)
                    Throw
                End Try
            Else
                '출력할 그림 설정
                Dim The_PDCGraph As New Printing.PrintDocument
                '프린터 설정
                If The_Printer <> "" Then
                    The_PDCGraph.PrinterSettings.PrinterName = The_Printer
                End If

                '마진 설정
                The_PDCGraph.DefaultPageSettings.Margins.Left = 10
                ' The graph page uses the same margins as the list page.
                The_PDCGraph.DefaultPageSettings.Margins.Right = 40

                The_PDCGraph.DefaultPageSettings.Margins.Top = 40
                The_PDCGraph.DefaultPageSettings.Margins.Bottom = 80

                'Printing시 사용할 이벤트 핸들러 설정
                AddHandler The_PDCGraph.PrintPage, AddressOf pdcGraph_Print
                'Print 실행
                Try
                    The_PDCGraph.Print()
                Catch ex As System.ComponentModel.Win32Exception
                    Debug.WriteLine(ex.ErrorCode)
                    Throw
                End Try
            End If

        Catch tmpException As Exception

            ' The message and stack trace go to the release log before the user sees the generic
            ' error text.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, tmpException.Message & vbCrLf & tmpException.StackTrace)

            The_Message = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(The_Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the list as a CSV file or the graph as a BMP file. Cancelling the dialog exits
    ''' without writing anything.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim The_Message As String

        Try
            If rdoList.Checked Then
                Dim The_SaveFile As New SaveFileDialog
                'FileName 설정
                The_SaveFile.FileName = "Sample.csv"
                'FileName 중복시 경고 메시지 설정
                The_SaveFile.OverwritePrompt = True
                'Text file filtering 설정
                The_SaveFile.Filter = "Text files (*.csv)|*.csv|All files (*.*)|*.*"

                'Set OK, Cancel 결과 확인
                If The_SaveFile.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

                'write
                Dim The_Stream As MemoryStream = MakeLogStream(",")
                Dim The_Read As New StreamReader(The_Stream)

                ' The whole generated text is read into one string, so the file is written in a
                ' single call.
                Dim the_output As String = The_Read.ReadToEnd

                The_Read.Close()

                ' FileMode.Create truncates an existing file; the dialog's OverwritePrompt has
                ' already asked the user about replacing it.
                Dim The_FileStream As New FileStream(The_SaveFile.FileName, FileMode.Create)
                ' Encoding.Default writes in the system's ANSI code page rather than UTF-8.
                Dim The_StreamWriter As New StreamWriter(The_FileStream, System.Text.Encoding.Default)

                The_StreamWriter.Write(the_output)
                The_StreamWriter.Close()
            Else
                Dim The_SaveFile As New SaveFileDialog
                'FileName 설정
                The_SaveFile.FileName = "Sample.bmp"
                'FileName 중복시 경고 메시지 설정
                The_SaveFile.OverwritePrompt = True
                'Bitmap file filtering 설정
                The_SaveFile.Filter = "Bitmap files (*.bmp)|*.bmp|All files (*.*)|*.*"

                'Set OK, Cancel 결과 확인
                If The_SaveFile.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

                '파일 쓰기
                Dim The_Bitmap As New Bitmap(picLogGraph.Width, picLogGraph.Height)
                ' The graph is rendered off screen at the picture box's size, over its background
                ' colour, so the saved image matches the on-screen graph.
                Dim The_Graphics As Graphics
                The_Graphics = Graphics.FromImage(The_Bitmap)
                The_Graphics.Clear(picLogGraph.BackColor)

                ' Redirecting m_Graph's Graphics and size makes DrawGraph paint into the bitmap
                ' instead of the picture box.
                m_Graph.Graphics = The_Graphics
                m_Graph.Height = picLogGraph.Height
                m_Graph.Width = picLogGraph.Width

                ' The bitmap is saved only after DrawGraph has finished painting it.
                DrawGraph(False)
                'Save BMP file
                The_Bitmap.Save(The_SaveFile.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
                The_Graphics.Dispose()
                The_Bitmap.Dispose()
            End If

        Catch tmpException As Exception

            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, tmpException.Message & vbCrLf & tmpException.StackTrace)

            The_Message = g_ClsAppMessage.GetMessage("Message000")

            MessageBox.Show(The_Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Copies the list as tab-separated text or the graph as a bitmap to the clipboard, using the
    ''' same rendering paths as Save.
    ''' </summary>
    Private Sub btnClipBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClipBoard.Click

        Dim The_Message As String

        Try
            If rdoList.Checked Then
                'Clipboard setting summary
                Dim The_Stream As MemoryStream = MakeLogStream(vbTab)
                ' Tabs are used here instead of commas, so the pasted text splits into cells in
                ' spreadsheet programs.
                Dim The_Read As New StreamReader(The_Stream)

                Dim the_output As String = The_Read.ReadToEnd

                The_Read.Close()

                ' Passing True asks Windows to keep the data on the clipboard after the
                ' application exits.
                Clipboard.SetDataObject(the_output, True)
            Else
                Dim The_Bitmap As New Bitmap(picLogGraph.Width, picLogGraph.Height)
                Dim The_Graphics As Graphics
                The_Graphics = Graphics.FromImage(The_Bitmap)
                The_Graphics.Clear(picLogGraph.BackColor)

                m_Graph.Graphics = The_Graphics
                m_Graph.Height = picLogGraph.Height
                m_Graph.Width = picLogGraph.Width

                ' The bitmap is drawn exactly as in the save path before it is placed on the
                ' clipboard.
                DrawGraph(False)

                'Clipboard setting summary
                Clipboard.SetDataObject(The_Bitmap, True)
                ' The graphics and bitmap are disposed after SetDataObject, which was called with
                ' copy set to True.
                The_Graphics.Dispose()
                The_Bitmap.Dispose()
            End If
        Catch tmpException As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, tmpException.Message & vbCrLf & tmpException.StackTrace)

            The_Message = g_ClsAppMessage.GetMessage("Message000")

            MessageBox.Show(The_Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

#Region " Data Log Print "

    ''' <summary>
    ''' Builds the export text in this line order: the title, a caption pair, six label/value rows
    ''' from lhdHeader, the sensor column headers, the sensor rows, a blank line, the log column
    ''' headers, and the log rows. Each line ends with vbCrLf and its fields are joined with sep.
    ''' </summary>
    Private Function MakeLogStream(ByVal sep As String) As MemoryStream

        Dim The_Stream As New MemoryStream
        Dim The_StreamWriter As New StreamWriter(The_Stream)

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        ' Adding the header
        Dim The_Header As String

        ' A log type of 0 selects String131 as the title suffix; any other value selects
        ' String132.
        If m_LogType = 0 Then
            The_Header = g_ClsAppMessage.GetMessage("String131")
        Else
            The_Header = g_ClsAppMessage.GetMessage("String132")
        End If

        ' The title line is later read back by pdcList_Print as the page heading.
        The_StreamWriter.Write(m_LogModel & " " & The_Header)
        The_StreamWriter.Write(vbCrLf)

        The_StreamWriter.Write(g_ClsAppMessage.GetMessage("String141"))
        The_StreamWriter.Write(sep)
        The_StreamWriter.Write(g_ClsAppMessage.GetMessage("String142"))
        The_StreamWriter.Write(vbCrLf)

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Date Time 저장
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        The_StreamWriter.Write(lhdHeader.lblDateTime.Text)
        ' Each header row is its label text, the separator, then the value text, for example
        ' "Serial No,12345" with a comma.
        The_StreamWriter.Write(sep)
        The_StreamWriter.Write(lhdHeader.txtDateTime.Text)
        The_StreamWriter.Write(vbCrLf)

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        ' 센서 시리얼 번호 저장
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        The_StreamWriter.Write(lhdHeader.lblSerialNo.Text)
        The_StreamWriter.Write(sep)
        The_StreamWriter.Write(lhdHeader.txtSerialNo.Text)
        The_StreamWriter.Write(vbCrLf)

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Station ID 저장
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        The_StreamWriter.Write(lhdHeader.lblStationID.Text)
        The_StreamWriter.Write(sep)
        The_StreamWriter.Write(lhdHeader.txtStationID.Text)
        The_StreamWriter.Write(vbCrLf)

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'User ID 저장
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        The_StreamWriter.Write(lhdHeader.lblUserID.Text)
        The_StreamWriter.Write(sep)
        The_StreamWriter.Write(lhdHeader.txtUserID.Text)
        The_StreamWriter.Write(vbCrLf)

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Sample Count 저장
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        The_StreamWriter.Write(lhdHeader.lblSampleCount.Text)
        The_StreamWriter.Write(sep)
        The_StreamWriter.Write(lhdHeader.txtSampleCount.Text)
        The_StreamWriter.Write(vbCrLf)

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Sample Interval 저장
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        The_StreamWriter.Write(lhdHeader.lblSampleInterval.Text)
        The_StreamWriter.Write(sep)
        The_StreamWriter.Write(lhdHeader.txtSampleInterval.Text)
        The_StreamWriter.Write(vbCrLf)

        Dim The_String As String
        Dim tmpLvwColumnHeader As ColumnHeader

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Sensor's Column Header 저장
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        The_String = ""

        ' The_String is empty before the first column and sep afterwards, so separators fall only
        ' between fields. For example, columns A, B and C give "A,B,C" with no leading comma.
        For Each tmpLvwColumnHeader In lhdHeader.lvwSensor.Columns
            The_StreamWriter.Write(The_String)

            The_StreamWriter.Write(tmpLvwColumnHeader.Text)
            The_String = sep
        Next

        The_StreamWriter.Write(vbCrLf)

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'Sensor's List 저장
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim The_Item As ListViewItem
        Dim The_Col As Integer

        ' Each sensor row writes one field per column; every item must have a subitem for each
        ' column, or the SubItems index throws.
        For Each The_Item In lhdHeader.lvwSensor.Items

            The_String = ""

            For The_Col = 0 To lhdHeader.lvwSensor.Columns.Count - 1
                The_StreamWriter.Write(The_String)

                The_StreamWriter.Write(The_Item.SubItems(The_Col).Text)
                The_String = sep
            Next
            The_StreamWriter.Write(vbCrLf)
        Next

        ' The extra vbCrLf leaves a blank line between the sensor table and the log table.
        The_StreamWriter.Write(vbCrLf)

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'List's Column Header 저장
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        The_String = ""

        ' The log column headers use the same between-fields separator logic as the sensor
        ' headers.
        For Each tmpLvwColumnHeader In lvwLogList.Columns
            The_StreamWriter.Write(The_String)

            The_StreamWriter.Write(tmpLvwColumnHeader.Text)
            The_String = sep
        Next
        The_StreamWriter.Write(vbCrLf)

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'List 저장
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        For Each The_Item In lvwLogList.Items

            ' The_String is reset for each row, so no row starts with a separator.
            The_String = ""

            For The_Col = 0 To lvwLogList.Columns.Count - 1
                The_StreamWriter.Write(The_String)

                The_StreamWriter.Write(The_Item.SubItems(The_Col).Text)
                The_String = sep
            Next

            The_StreamWriter.Write(vbCrLf)
        Next

        ' Flush pushes the buffered text into the memory stream. The writer is not closed, because
        ' closing it would also close the stream that callers read.
        The_StreamWriter.Flush()

        ' Rewinding lets the callers' StreamReader start at the title line.
        The_Stream.Seek(0, SeekOrigin.Begin)

        Return The_Stream
    End Function

    ''' <summary>
    ''' PrintPage handler for the list. Each call draws one page from m_SRforPrint and sets
    ''' HasMorePages. The first call also computes m_TotalPage and captures the title, print time
    ''' and column-header line that every page repeats.
    ''' </summary>
    Private Sub pdcList_Print(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim The_Message As String

        Try
            ' The font we are going to use for the header
            Dim The_FontHeader As New Font(SystemInformation.MenuFont.Name, 14, FontStyle.Bold)
            Dim The_FontHeader2 As New Font(SystemInformation.MenuFont.Name, 11, FontStyle.Bold)

            ' The brush we are going to draw things with
            Dim The_Brush As New SolidBrush(Color.Black)
            Dim The_Pen As New Pen(Color.Black, 1)
            Dim The_PenHeader As New Pen(Color.Black, 2)
            Dim The_Font As Font = Me.Font
#If STUBS Then
            ' This block is compiled only when the STUBS constant is defined.
            g_ClsOther.PrintInPoints(e.Graphics)
#End If

            ' Line height
            Dim The_LinesPerPage As Integer

            'sf1          : Left Alignment
            'sf2          : Right Alignment
            '              일단 Left Alignment로 출력후 Y좌표 증가
            Dim The_Sf1 As New StringFormat
            The_Sf1.Alignment = StringAlignment.Near

            Dim The_Sf2 As New StringFormat
            The_Sf2.Alignment = StringAlignment.Far

            ' The Single font height is rounded into an Integer, and 2 units of spacing are added
            ' per line.
            Dim The_LineHeight As Integer = The_Font.GetHeight(e.Graphics) + 2

            ' The y is the coordinate where I am going to draw something
            The_LinesPerPage = e.MarginBounds.Height / The_LineHeight

            ' For example, a 980-unit margin height with a line height of 15 gives 65 lines per
            ' page, because the division is rounded into an Integer.
            Dim The_TotalY As Integer = 0

            Dim The_Y As Integer
            Dim The_Line As String

            ' The page-count pass runs only on the first page; later pages reuse the stored
            ' m_TotalPage and header strings.
            If m_CountPage = 1 Then
                Dim The_TotalLine As Integer
                Dim The_SumTotalPage As Integer
                Dim The_LineCount As Integer

                ' The title line is read and not counted, because it is drawn in the page heading.
                The_Line = m_SRforPrint.ReadLine
                m_TotalPage = 1
                The_TotalLine = 0
                The_SumTotalPage = 0

                ' The net 5 is the number of non-data lines reserved on page 1 for the heading
                ' rows and the column header.
                The_SumTotalPage = The_SumTotalPage + 3
                The_SumTotalPage = The_SumTotalPage + 3
                The_SumTotalPage = The_SumTotalPage - 1

                The_LineCount = The_SumTotalPage

                'printing할 페이지 계산
                Do
                    The_Line = m_SRforPrint.ReadLine

                    If The_Line Is Nothing Then
                        Exit Do
                    End If

                    The_TotalLine = The_TotalLine + 1
                    The_LineCount = The_LineCount + 1

                    ' When a page fills and more lines remain, 4 heading lines are reserved for
                    ' the next page, and that page's line count starts at 5.
                    If The_LineCount > The_LinesPerPage - 1 And m_SRforPrint.Peek > -1 Then

                        The_SumTotalPage = The_SumTotalPage + 3
                        The_SumTotalPage = The_SumTotalPage + 1

                        The_LineCount = 5

                        m_TotalPage = m_TotalPage + 1

                    End If
                Loop

                ' The result is a ceiling of (data lines plus reserved lines) divided by lines per
                ' page, and it replaces the count from the loop. For example, 120 + 9 lines at 65
                ' per page gives 129/65 = 1.98, so 2 pages.
                m_TotalPage = -Int(-((The_TotalLine + The_SumTotalPage) / The_LinesPerPage))

                ' After counting, the reader is rewound so that the title can be read again and
                ' the pages print from the start.
                m_SRforPrint.BaseStream.Seek(0, SeekOrigin.Begin)
                m_HeaderTitle = m_SRforPrint.ReadLine

                ' The "G" format gives the short date with the long time, stamped once and
                ' repeated on every page.
                m_HeaderDateTime = Format(Now(), "G")
            End If

            ' Row 0 holds the title on the left and the print time on the right; row 1 holds the
            ' "page / total" text.
            The_Y = e.MarginBounds.Top + (The_TotalY * The_LineHeight)
            e.Graphics.DrawString(m_HeaderTitle, The_FontHeader, The_Brush, e.MarginBounds.Left, The_Y, The_Sf1)
            e.Graphics.DrawString(m_HeaderDateTime, The_FontHeader2, The_Brush, e.MarginBounds.Right, The_Y, The_Sf2)

            The_TotalY = The_TotalY + 1
            The_Y = e.MarginBounds.Top + (The_TotalY * The_LineHeight)
            e.Graphics.DrawString(m_CountPage & " / " & m_TotalPage, The_FontHeader2, The_Brush, e.MarginBounds.Right, The_Y, The_Sf2)


            ' Two rows are skipped, so the content starts at row 3.
            The_TotalY = The_TotalY + 2

            'Setup Print
            If m_CountPage = 1 Then
                ' Page 1 alone gets the report header, drawn from row The_TotalY.
                DrawReportHeader(The_TotalY, e)
            End If

            If m_CountPage = 1 Then
                ' The next unread line is kept as the log column header and redrawn at the top of
                ' every page.
                m_LogColName = m_SRforPrint.ReadLine
            End If

            Dim The_First As Integer

            The_Line = m_LogColName
            The_Y = e.MarginBounds.Top + (The_TotalY * The_LineHeight)

            'Draw the List Header
            Dim The_String As String
            ' Lines need at least three comma-separated fields: with a comma missing, InStr gives
            ' 0 and Strings.Left receives -1, which throws into the catch.
            The_String = Strings.Left(The_Line, InStr(The_Line, ",") - 1)
            The_Line = Mid(The_Line, InStr(The_Line, ",") + 1)

            e.Graphics.DrawString(The_String, The_Font, The_Brush, e.MarginBounds.Left + 60, The_Y, The_Sf2)

            The_String = Strings.Left(The_Line, InStr(The_Line, ",") - 1)
            The_Line = Mid(The_Line, InStr(The_Line, ",") + 1)

            ' The first field is right-aligned ending at Left+60, and the second is left-aligned
            ' from Left+80.
            e.Graphics.DrawString(The_String, The_Font, The_Brush, e.MarginBounds.Left + 80, The_Y, The_Sf1)

            The_First = 1
            Do

                If InStr(The_Line, ",") > 0 Then
                    The_String = Strings.Left(The_Line, InStr(The_Line, ",") - 1)
                    The_Line = Mid(The_Line, InStr(The_Line, ",") + 1)

                Else
                    If The_Line = "" Then
                        Exit Do
                    Else
                        The_String = The_Line
                        The_Line = ""
                    End If

                End If

                ' The remaining fields are right-aligned at 120-unit steps from Left+360, so
                ' "No,Time,T1,T2" places T1 ending at 360 and T2 ending at 480.
                e.Graphics.DrawString(The_String, The_Font, The_Brush, e.MarginBounds.Left + 240 + 120 * The_First, The_Y, The_Sf2)

                The_First = The_First + 1
            Loop

            'Draw the Header Underline
            The_TotalY = The_TotalY + 1
            ' The underline sits one header-font height below the column row, not one body line
            ' height below it.
            The_Y = The_Y + The_FontHeader.GetHeight(e.Graphics)

            e.Graphics.DrawLine(The_Pen, e.MarginBounds.Left, The_Y, e.MarginBounds.Right, The_Y)

            ' Data lines are drawn until the page's line budget is used or the reader runs out;
            ' each line is split with the same column layout as the header.
            While The_TotalY < The_LinesPerPage

                The_Line = m_SRforPrint.ReadLine

                If The_Line Is Nothing Then
                    Exit While
                End If

                The_Y = e.MarginBounds.Top + (The_TotalY * The_LineHeight)

                'Draw the Each line
                The_String = Strings.Left(The_Line, InStr(The_Line, ",") - 1)
                The_Line = Mid(The_Line, InStr(The_Line, ",") + 1)

                e.Graphics.DrawString(The_String, The_Font, The_Brush, e.MarginBounds.Left + 60, The_Y, The_Sf2)

                The_String = Strings.Left(The_Line, InStr(The_Line, ",") - 1)
                The_Line = Mid(The_Line, InStr(The_Line, ",") + 1)

                e.Graphics.DrawString(The_String, The_Font, The_Brush, e.MarginBounds.Left + 80, The_Y, The_Sf1)

                The_First = 1
                Do

                    If InStr(The_Line, ",") > 0 Then
                        The_String = Strings.Left(The_Line, InStr(The_Line, ",") - 1)
                        The_Line = Mid(The_Line, InStr(The_Line, ",") + 1)
                    Else
                        If The_Line = "" Then
                            Exit Do
                        Else
                            The_String = The_Line
                            The_Line = ""
                        End If
                    End If

                    e.Graphics.DrawString(The_String, The_Font, The_Brush, e.MarginBounds.Left + 240 + 120 * The_First, The_Y, The_Sf2)

                    The_First = The_First + 1
                Loop

                The_TotalY = The_TotalY + 1

            End While

            'Next Page 유무 설정
            m_CountPage = m_CountPage + 1
            ' More pages are requested only when the last read succeeded and Peek still finds
            ' unread data. On the last page the read returns Nothing, which ends the print job.
            If Not The_Line Is Nothing And m_SRforPrint.Peek > -1 Then
                e.HasMorePages = True
            Else
                e.HasMorePages = False
            End If

            ' The fonts, brush, pens and string formats are created for each page, so they are
            ' released at the end of each call.
            The_FontHeader.Dispose()
            The_FontHeader2.Dispose()
            The_Brush.Dispose()
            The_Pen.Dispose()
            The_PenHeader.Dispose()
            The_Sf1.Dispose()
            The_Sf2.Dispose()

        Catch tmpException As Exception
            ' A failure while drawing a page is logged and shown as the generic error, and the
            ' exception is not passed back to the print job.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, tmpException.Message & vbCrLf & tmpException.StackTrace)

            The_Message = g_ClsAppMessage.GetMessage("Message000")

            MessageBox.Show(The_Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


#End Region

End Class
