' Prints the trend graph with a text report header, and handles the form's scrolling, filtering
' and display-toggle events. Printing draws the graph through m_Graph on the page's Graphics, then
' reads header lines in order from the shared reader m_SRforPrint: one title line in
' pdcGraph_Print, then DrawReportHeader's label lines and table rows up to a blank line. The
' scroll bars shift m_Graph's X window or each captioned series' Y window and repaint picLogGraph.
' The check boxes and unit radio button either only repaint, or rebuild the list view from the
' graph data first, with m_DoNotExec suppressing the unit change.
Option Explicit On 

Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Data.OleDb

Imports CalibrationStation.General
Imports CalibrationStation.DataSet
Imports CalibrationStation.GUI

Partial Public Class frmTrend
    Inherits System.Windows.Forms.Form


#Region "Member Variable Declaration"

#End Region


#Region "Private procedure"

    '''<summary>
    '''Print graphics for LogGraph
    '''</summary>
    Private Sub pdcGraph_Print(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' The caller's top margin is saved so the Finally block can restore it after the
        ' print-only value of 500 (or 360) is used, even when drawing fails.
        Dim lblPrint As Integer = m_Graph.MarginTop
        Try
            Dim numOfLine As Integer
            Dim brushBlack As New System.Drawing.SolidBrush(System.Drawing.Color.Black)

            Dim fontStandard As System.Drawing.Font

            Dim fontHeader1 As New System.Drawing.Font(System.Windows.Forms.SystemInformation.MenuFont.Name, _
                                                        14, Drawing.FontStyle.Bold)

            Dim fontHeader2_bold As New System.Drawing.Font(System.Windows.Forms.SystemInformation.MenuFont.Name, _
                                                        11, Drawing.FontStyle.Bold)
            Dim fontHeader2 As New System.Drawing.Font(System.Windows.Forms.SystemInformation.MenuFont.Name, _
                                                        11, Drawing.FontStyle.Regular)

            Dim sfLeft As System.Drawing.StringFormat
            Dim sfRight As System.Drawing.StringFormat

            Dim lineHeigh As Integer
            Dim cnt_row As Integer                          '行数カウント

            Dim PosY As Integer

            m_Graph.Graphics = e.Graphics
            ' Size comes from the late-bound sender's default page settings, in hundredths of an
            ' inch, as paper size less both margins; e.g. width 850 with 100 left and 100 right
            ' margins gives 650.
            m_Graph.Height = CInt(sender.DefaultPageSettings.PaperSize.Height - (sender.DefaultPageSettings.Margins.Top + sender.DefaultPageSettings.Margins.Bottom))
            m_Graph.Width = CInt(sender.DefaultPageSettings.PaperSize.Width - (sender.DefaultPageSettings.Margins.Left + sender.DefaultPageSettings.Margins.Right))

            m_Graph.MarginTop = 500
#If STUBS Then
            ' Mono prints text at coordinates taken as points (see Other.PrintInPoints), and the
            ' graph resets any transform: it is drawn in points, the header below as PrintInPoints.
            e.Graphics.PageUnit = GraphicsUnit.Point
            ' 0.72 converts hundredths of an inch to points (72 per inch), so a width of 650
            ' becomes 468.
            m_Graph.Height = CInt(m_Graph.Height * 0.72)
            m_Graph.Width = CInt(m_Graph.Width * 0.72)
            m_Graph.MarginTop = 360
#End If

            ' The graph is drawn before any header text, and whatever transform it leaves is reset
            ' so the header is placed in plain page coordinates.
            DrawGraph(True)

            e.Graphics.ResetTransform()
#If STUBS Then
            g_ClsOther.PrintInPoints(e.Graphics)
#End If

            sfLeft = New System.Drawing.StringFormat

            sfLeft.Alignment = StringAlignment.Near
            sfRight = New System.Drawing.StringFormat

            sfRight.Alignment = StringAlignment.Far

            '２つ目のヘッダーの幅を指定
            lineHeigh = CInt(fontHeader2.GetHeight(e.Graphics) + 2)
            ' numOfLine counts text rows down from the top margin; title and date share row 0 and
            ' the report header starts at row 4.
            numOfLine = 0
            '<Head 1>

            'ReadLineでタイトルを取り込む
            m_HeaderTitle = m_SRforPrint.ReadLine

            'Nowでシステムタイムを取得
            m_HeaderDateTime = Format(Now, "G")

            '印刷物にタイトル、日付をセット
            '見出し
            PosY = e.MarginBounds.Top + numOfLine * lineHeigh
            e.Graphics.DrawString(m_HeaderTitle, fontHeader1, brushBlack, e.MarginBounds.Left, PosY, sfLeft)
            ' Far alignment makes the date end at the right margin while the title starts at the
            ' left margin on the same row.
            e.Graphics.DrawString(m_HeaderDateTime, fontHeader2_bold, brushBlack, e.MarginBounds.Right, PosY, sfRight)

            numOfLine += 4

            ' DrawReportHeader keeps reading the same reader right after the title, so the stream
            ' must hold title, one label line, six more label lines, then table rows ending with a
            ' blank line.
            DrawReportHeader(numOfLine, e)

            brushBlack.Dispose()
            fontHeader1.Dispose()
            fontHeader2_bold.Dispose()
            fontHeader2.Dispose()
            sfLeft.Dispose()
            sfRight.Dispose()


        Catch ex As Exception
            ' Any failure is logged with its stack trace and the user sees only the generic
            ' Message000 text.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            Dim msg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            m_Graph.MarginTop = lblPrint
        End Try
    End Sub

    ''' <summary>
    ''' cnt_r is the running row number from the top margin, passed ByRef so the caller sees it
    ''' advanced past the whole header block; each row is the form font's height plus 2 units.
    ''' </summary>
    Private Sub DrawReportHeader(ByRef cnt_r As Integer, ByVal e As PrintPageEventArgs)
        Dim br As New SolidBrush(Color.Black)
        Dim cnt_c As Integer
        Dim bTopLine As Boolean
        Dim Font As Font = Me.Font
        Dim theText As String
        Dim theItem As String
        Dim sfRight As StringFormat = New StringFormat
        Dim sfLeft As StringFormat = New StringFormat
        Dim lineHeigh As Integer
        Dim PosY As Integer

        Dim penThin As New Pen(Color.Black, 1)
        Dim penBold As New Pen(Color.Black, 2)

        Dim rtn As Boolean

        sfLeft.Alignment = StringAlignment.Near
        sfRight.Alignment = StringAlignment.Far

        lineHeigh = CInt(Font.GetHeight(e.Graphics) + 2)

        theText = m_SRforPrint.ReadLine
        PosY = e.MarginBounds.Top + (cnt_r * lineHeigh)
        ' Each label line is split at its first comma: text before it goes at the left margin, the
        ' rest 300 units to the right, so "Serial,1234" prints "Serial" and "1234".
        e.Graphics.DrawString(Microsoft.VisualBasic.Left(theText, InStr(theText, ",") - 1), Font, br, e.MarginBounds.Left, PosY, sfLeft)
        e.Graphics.DrawString(Mid(theText, InStr(theText, ",") + 1), Font, br, _
                                e.MarginBounds.Left + 300, PosY, sfLeft)

        cnt_r += 1

        PosY = CInt(PosY + Font.GetHeight(e.Graphics))
        ' The thin rule lies one font height below the first line's top, just under its text and
        ' inside the 2-unit gap before the next row.
        e.Graphics.DrawLine(penThin, e.MarginBounds.Left, PosY, e.MarginBounds.Right, PosY)

        For cnt_c = 1 To 6
            theText = m_SRforPrint.ReadLine
            PosY = e.MarginBounds.Top + (cnt_r * lineHeigh)
            e.Graphics.DrawString(Microsoft.VisualBasic.Left(theText, InStr(theText, ",") - 1), Font, br, e.MarginBounds.Left, PosY, sfLeft)
            e.Graphics.DrawString(Mid(theText, InStr(theText, ",") + 1), Font, br, _
                                    e.MarginBounds.Left + 300, PosY, sfLeft)
            cnt_r += 1
        Next cnt_c
        ' One empty row separates the label lines from the table.
        cnt_r += 1

        bTopLine = True

        Do

            theText = m_SRforPrint.ReadLine

            ' ReadLine returns Nothing at end of stream and VB compares Nothing equal to "", so
            ' the table ends at a blank line or at the end of the reader.
            If theText = "" Then Exit Do

            PosY = e.MarginBounds.Top + (cnt_r * lineHeigh)
            ' Row fields are taken one comma at a time: field 1 left-aligned at the margin, fields
            ' 2 to 4 right-aligned to end at 180, 300 and 420, field 5 left-aligned from 440,
            ' field 6 from 600.
            e.Graphics.DrawString(Microsoft.VisualBasic.Left(theText, InStr(theText, ",") - 1), Font, br, e.MarginBounds.Left, PosY, sfLeft)
            theText = Mid(theText, InStr(theText, ",") + 1)

            e.Graphics.DrawString(Microsoft.VisualBasic.Left(theText, InStr(theText, ",") - 1), Font, br, _
                                    e.MarginBounds.Left + 180, PosY, sfRight)
            theText = Mid(theText, InStr(theText, ",") + 1)

            e.Graphics.DrawString(Microsoft.VisualBasic.Left(theText, InStr(theText, ",") - 1), Font, br, _
                                    e.MarginBounds.Left + 300, PosY, sfRight)
            theText = Mid(theText, InStr(theText, ",") + 1)
            e.Graphics.DrawString(Microsoft.VisualBasic.Left(theText, InStr(theText, ",") - 1), Font, br, _
                                    e.MarginBounds.Left + 420, PosY, sfRight)
            theText = Mid(theText, InStr(theText, ",") + 1)

            ' When no comma remains, the whole remainder is field 5 and nothing is printed at 600.
            If InStr(theText, ",") = 0 Then
                theItem = theText
            Else
                theItem = Microsoft.VisualBasic.Left(theText, InStr(theText, ",") - 1)
            End If

            e.Graphics.DrawString(theItem, Font, br, _
                                    e.MarginBounds.Left + 440, PosY, sfLeft)

            'CH34がNO欄並んでいるので、コメントは無いので、出力コメントなし
            If Not InStr(theText, ",") = 0 Then
                theText = Mid(theText, InStr(theText, ",") + 1)
                e.Graphics.DrawString(theText, Font, br, _
                                        e.MarginBounds.Left + 600, PosY, sfLeft)
            End If

            ' Only the first table row gets a thin rule beneath it; bTopLine is cleared after
            ' that.
            If bTopLine = True Then
                PosY = CInt(PosY + Font.GetHeight(e.Graphics))
                e.Graphics.DrawLine(penThin, e.MarginBounds.Left, PosY, e.MarginBounds.Right, PosY)
                bTopLine = False
            End If
            cnt_r = cnt_r + 1
        Loop

        ' The bold closing rule lies two font heights below the last printed row, or below the
        ' last label line when the table had no rows.
        PosY = CInt(PosY + Font.GetHeight(e.Graphics) * 2)

        e.Graphics.DrawLine(penBold, e.MarginBounds.Left, PosY, e.MarginBounds.Right, PosY)

        cnt_r = cnt_r + 2

        br.Dispose()
        sfRight.Dispose()
        sfLeft.Dispose()
        penThin.Dispose()
        penBold.Dispose()

    End Sub

    Private Sub hsbLogGraph_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hsbLogGraph.Scroll


        ' A scroll event that does not change the value leaves the window untouched and skips the
        ' repaint.
        If sender.Value = e.NewValue Then Exit Sub

        Dim offsetX As Integer

        ' Both ends move by the same offset, so the visible X span is kept and MinX becomes the
        ' new value: MinX 100, MaxX 400, NewValue 150 gives 150 and 450.
        offsetX = e.NewValue - m_Graph.MinX
        m_Graph.MinX += offsetX
        m_Graph.MaxX += offsetX

        picLogGraph.Refresh()

    End Sub

    Private Sub vsbLogGraph_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles vsbLogGraph.Scroll
        Dim offsetY As Integer
        Dim tmpOffsetY As Integer
        Dim moveY As Integer


        If sender.Value = e.NewValue Then Exit Sub

        ' The position is inverted because the largest value a scroll bar reaches is Maximum -
        ' LargeChange + 1; e.g. Maximum 109, LargeChange 10, NewValue 0 gives 100, so the bar's
        ' top maps to the largest offset.
        tmpOffsetY = vsbLogGraph.Maximum - vsbLogGraph.LargeChange + 1 - e.NewValue


        For Each pd As General.Graph.PointData In m_Graph.PointDatas

            If pd.Caption <> "" Then


                ' The offset is rescaled from the first series' default range to this series'
                ' range: offset 100, first range 0..100, this range 0..50 gives 50.
                offsetY = (CInt(tmpOffsetY / (m_Graph.PointDatas(0).DefMaxY - m_Graph.PointDatas(0).DefMinY) _
                        * (pd.DefMaxY - pd.DefMinY)))

                moveY = offsetY - pd.MinY
                ' After both lines MinY equals offsetY + DefMinY and MaxY moves by the same
                ' amount, keeping the span; MinY 0, MaxY 50, DefMinY 0, offset 50 gives 50 and
                ' 100.
                pd.MinY += (moveY + pd.DefMinY)
                pd.MaxY += (moveY + pd.DefMinY)

            End If
        Next

        picLogGraph.Refresh()


    End Sub

    Private Sub lvwLogList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwLogList.SelectedIndexChanged
        ' A selection change only repaints the graph; the list is not rebuilt.
        picLogGraph.Refresh()
    End Sub

    Private Sub chkOnlyEvent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOnlyEvent.CheckedChanged
        Try

            ' Rebuilds the list view from the graph data; errors are logged and shown as
            ' Message000.
            CopyLogDataFromGraphClsToListView()

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            Dim msg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    'イベント名 => checkEvent.Click、checkEvent.CheckStateChanged、Private Sub checkEvent_CheckStateChanged()
    'つまりはStateが変わるイベント
    Private Sub chkEvent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEvent.CheckedChanged
        ' Unlike chkOnlyEvent, this only repaints and leaves the list view as it is.
        picLogGraph.Refresh()
    End Sub

    Private Sub btnHeader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHeader.Click
        ' Panel and splitter are flipped separately, so each keeps the opposite of its own current
        ' state.
        pnlHeader.Visible = Not pnlHeader.Visible
        splHeader.Visible = Not splHeader.Visible
    End Sub


    ''' <summary>
    ''' Only rdoLEL's event is handled, and it fires both when rdoLEL becomes checked and when it
    ''' becomes unchecked, so one handler covers both units.
    ''' </summary>
    Private Sub HC_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdoLEL.CheckedChanged

        Try

            ' While m_DoNotExec is True the unit change is ignored entirely: header, list, graph
            ' flag and picture stay as they are.
            If m_DoNotExec = False Then


                If rdoLEL.Checked Then
                    lhdHeader.LelVolChange("(%LEL)")

                Else
                    lhdHeader.LelVolChange("(vol%)")

                End If

                ' The list is rebuilt after the header label changes and before m_Graph.LEL takes
                ' the new unit, and the repaint comes last.
                CopyLogDataFromGraphClsToListView()

                m_Graph.LEL = rdoLEL.Checked

                picLogGraph.Refresh()

            End If

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            Dim msg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub frmTrend_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' The form is disposed as soon as it closes.
        Dispose()
    End Sub

#End Region

End Class
