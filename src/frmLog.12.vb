' Prints a comma-separated log from the form's stream reader as a multi-page report, saves four of
' the form's option settings to the M_RIGHTUSE table, and controls deleting nodes from the history
' tree. pdcCalTest_Print draws one page per call and keeps its progress in form fields shared
' between calls: m_CountPage, m_TotalPage, the header strings, the column-name lines and the
' reader's position. The first call (m_CountPage = 1) pre-scans the whole stream to count pages,
' rewinds it, and reads the title and the two column-name lines; later pages continue from where
' the reader stopped. Section headings come from prtColumnName, which advances the caller's row
' counter by reference. The tree's context menu enables deletion only in certain states, and the
' click handler repeats part of those checks, pauses polling, and asks for a password and a
' confirmation before deleting.
Option Strict Off
Option Explicit On
Imports CalibrationStation.General
Imports System.Windows.Forms
Imports System.IO
Imports JRO


Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region "Initialize parameter for print"

#End Region

#Region "Initialize variable"

#End Region

#Region "Const"
    'Const
#End Region

#Region "Control"
    ''' <summary>
    ''' Expects the stream to hold a title line, the calibration column-name line and the test
    ''' column-name line, followed by data rows in which a "_CAL" or "_TEST" field switches the
    ''' section. m_CountPage must be 1 on the first page, and m_PrintAttr must have an entry for
    ''' every column.
    ''' </summary>
    Private Sub pdcCalTest_Print(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Try
            Dim prtFontTitle As System.Drawing.Font = New System.Drawing.Font(SystemInformation.MenuFont.Name, 14, FontStyle.Bold)
            Dim fnt As System.Drawing.Font = New System.Drawing.Font(SystemInformation.MenuFont.Name, 11, FontStyle.Bold)
            Dim sb As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
            Dim p1 As New Pen(System.Drawing.Color.Black, 1)
            Dim p2 As New Pen(System.Drawing.Color.Black, 2)

            ' This is the form's shared font, not one created here, so it is left out of the
            ' disposal at the end; prtColumnName and later pages use it too.
            Dim prtFont As System.Drawing.Font = m_fntCalTest

#If STUBS Then
            ' Compiled only when the STUBS symbol is defined.
            g_ClsOther.PrintInPoints(e.Graphics)
#End If

            'StringFormat
            Dim headerFormatLeft As StringFormat = New StringFormat
            Dim headerFormatRight As StringFormat = New StringFormat
            Dim tcenter As StringFormat = New StringFormat

            headerFormatLeft.Alignment = StringAlignment.Near
            headerFormatRight.Alignment = StringAlignment.Far
            tcenter.Alignment = StringAlignment.Center


            Dim counter As Integer
            ' Row height is the font's line spacing plus 2, converted to a whole number.
            ' linesPerPage rounds the margin height divided by it: for example, a 1010-unit margin
            ' with 20-unit rows gives 50.5, which converts to 50.
            Dim lineheight As Integer = prtFont.GetHeight(e.Graphics) + 2
            Dim linesPerPage As Integer = e.MarginBounds.Height / lineheight
            Dim strData As String = ""
            Dim lineCount As Integer = 0

            ' The gap added after every column is half the font height.
            Dim SplitCharSpace As Short = prtFont.Height / 2
            Dim tmpstr As String = ""
            Dim beforeData As String = ""
            Dim beforeDataCount As String = ""
            Dim countData As String
            ' First page only: the whole stream is pre-scanned to work out the total shown in the
            ' "n / total" label.
            If m_CountPage = 1 Then
                ' Skips the title and the two column-name lines so that only data rows are
                ' counted.
                countData = m_SRforPrint.ReadLine
                countData = m_SRforPrint.ReadLine
                countData = m_SRforPrint.ReadLine

                m_TotalPage = 1

                Dim CntBody As Integer = 0
                Dim cntLine As Integer
                cntLine = 0
                cntLine += 3 ' Header +splitline +ColumnName
                lineCount = cntLine

                Do
                    countData = m_SRforPrint.ReadLine
                    If countData Is Nothing Then Exit Do

                    ' A section marker in the first field costs three extra rows (heading, column
                    ' names and rule) whenever it differs from the previous marker, which is what
                    ' prtColumnName consumes.
                    If InStr(countData, ",") > 0 Then
                        tmpstr = Microsoft.VisualBasic.Left(countData, InStr(countData, ",") - 1)
                        If tmpstr = "_CAL" Or tmpstr = "_TEST" Then
                            If tmpstr <> beforeDataCount Then
                                cntLine += 3
                                beforeDataCount = tmpstr
                                lineCount += 3
                            End If

                        End If
                    End If
                    CntBody += 1
                    lineCount += 1

                    ' When the simulated page is full and data remains, six more overhead rows are
                    ' added and the row count restarts at 7.
                    If lineCount > linesPerPage - 1 And m_SRforPrint.Peek > -1 Then
                        cntLine += 3
                        cntLine += 3
                        lineCount = 7
                        m_TotalPage += 1

                    End If
                Loop
                ' Takes the ceiling of total rows over rows per page using -Int(-x). For example,
                ' 100 body rows plus 9 overhead rows on 50-row pages gives 109 / 50 = 2.18, which
                ' becomes 3 pages.
                m_TotalPage = -Int(-((CntBody + cntLine) / linesPerPage))
                ' Rewinds so that the title can be read and printing starts from the top. The date
                ' is stamped once, so every page shows the same time.
                m_SRforPrint.BaseStream.Seek(0, SeekOrigin.Begin)
                m_HeaderTitle = m_SRforPrint.ReadLine
                m_HeaderDateTime = Format(Now, "G")

            End If

            ' Print title
            Dim y As Integer = e.MarginBounds.Top + (counter * lineheight)
            e.Graphics.DrawString(m_HeaderTitle, prtFontTitle, sb, e.MarginBounds.Left, y, headerFormatLeft)


            e.Graphics.DrawString(m_HeaderDateTime, fnt, sb, e.MarginBounds.Right, y, headerFormatRight)

            counter += 1
            y = e.MarginBounds.Top + (counter * lineheight)
            e.Graphics.DrawString(m_CountPage & " / " & m_TotalPage, fnt, sb, e.MarginBounds.Right, y, headerFormatRight)

            counter += 2
            ' The column-name lines follow the title, so they are read only on the first page and
            ' kept in fields for later pages.
            If m_CountPage = 1 Then
                m_LogColName = m_SRforPrint.ReadLine
                m_LogColNameTest = m_SRforPrint.ReadLine
            End If

            ' Fills rows up to the page limit. Both Nothing at the end of the stream and an empty
            ' line compare equal to "" and stop the page.
            Do While counter < linesPerPage
                strData = m_SRforPrint.ReadLine
                If strData = "" Then
                    Exit Do
                End If
                Dim i As Integer = 1
                Dim sumWidth As Integer = 0
                ' Splits the row on commas one field at a time. A trailing comma leaves an empty
                ' remainder, so an empty last field is dropped, while empty middle fields still
                ' take up a column.
                Do

                    If InStr(strData, ",") > 0 Then
                        tmpstr = Microsoft.VisualBasic.Left(strData, InStr(strData, ",") - 1)
                        strData = Mid(strData, InStr(strData, ",") + 1)
                    ElseIf strData = "" Then
                        Exit Do
                    Else
                        tmpstr = strData
                        strData = ""
                    End If
                    ' Markers do not take a column, because i is not advanced. A heading block is
                    ' drawn and counter advances by three when the marker changes, and also for
                    ' the first marker on each page, since beforeData starts empty on every call.
                    If tmpstr = "_CAL" Or tmpstr = "_TEST" Then
                        If tmpstr <> beforeData Then
                            beforeData = tmpstr
                            If beforeData = "_CAL" Then
                                tmpstr = g_ClsAppMessage.GetMessage("String512")
                                Call prtColumnName(m_LogColName, counter, tmpstr, SplitCharSpace, e)
                            Else
                                tmpstr = g_ClsAppMessage.GetMessage("String511")
                                Call prtColumnName(m_LogColNameTest, counter, tmpstr, SplitCharSpace, e)
                            End If
                        End If

                    Else
                        ' i is 1-based over data columns and indexes m_PrintAttr(i - 1) for width
                        ' and alignment, so a row must not have more fields than m_PrintAttr has
                        ' entries.
                        y = e.MarginBounds.Top + (counter * lineheight)
                        ' From the seventh column on, a trailing "*" is split off. The value is
                        ' drawn in its cell and the star is centered at the start of the next
                        ' cell, so "12.5*" prints 12.5 followed by a separate star.
                        If tmpstr <> "" AndAlso Mid(tmpstr, Len(tmpstr)) = "*" AndAlso i > 6 Then
                            e.Graphics.DrawString((Mid(tmpstr, 1, Len(tmpstr) - 1)), prtFont, sb, New RectangleF(e.MarginBounds.Left + sumWidth, y, m_PrintAttr(i - 1).Width + SplitCharSpace, prtFont.GetHeight(e.Graphics)), m_PrintAttr(i - 1).StrFormat)
                            e.Graphics.DrawString("*", prtFont, sb, e.MarginBounds.Left + sumWidth + m_PrintAttr(i - 1).Width + SplitCharSpace, y, tcenter)
                        Else
                            e.Graphics.DrawString((tmpstr), prtFont, sb, New RectangleF(e.MarginBounds.Left + sumWidth, y, m_PrintAttr(i - 1).Width + SplitCharSpace, prtFont.GetHeight(e.Graphics)), m_PrintAttr(i - 1).StrFormat)

                        End If

                        ' Moves x past the cell width plus the gap, ready for the next field.
                        sumWidth += m_PrintAttr(i - 1).Width + SplitCharSpace
                        i += 1
                    End If
                Loop
                counter = counter + 1
            Loop

            ' The page number advances even when the job ends, so m_CountPage must be set back to
            ' 1 before printing again.
            m_CountPage += 1
            ' Another page is requested only if the page was filled and the stream still has
            ' data.
            If counter >= linesPerPage And m_SRforPrint.Peek > -1 Then
                e.HasMorePages = True
            Else
                e.HasMorePages = False
            End If

            prtFontTitle.Dispose()
            fnt.Dispose()
            sb.Dispose()
            p1.Dispose()
            p2.Dispose()

        Catch Ex As Exception
            ' An error raised before HasMorePages is set leaves it at its default of False, which
            ' ends the job after this page.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, Ex.Message & vbCrLf & Ex.StackTrace)
            Dim Msg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(Msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Draws a section heading block and leaves cnt_r three rows further on. Row +1 holds TypeStr
    ''' and the group headings, the column names sit one font height lower, and a rule is drawn two
    ''' font heights below the heading row. For example, entering with cnt_r = 3 draws at row 4 and
    ''' returns 6.
    ''' </summary>
    Private Sub prtColumnName(ByVal line As String, ByRef cnt_r As Integer, ByVal TypeStr As String, ByVal ofs As Short, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim sb As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim lineheight As Integer
        Dim tmpstr As String
        Dim fnt As System.Drawing.Font
        Dim p1 As New Pen(System.Drawing.Color.Black, 1)

        ' Print Column Name
        Dim prtFontTitle As System.Drawing.Font = New System.Drawing.Font(SystemInformation.MenuFont.Name, 3.75, FontStyle.Regular)
        fnt = m_fntCalTest
        lineheight = fnt.GetHeight(e.Graphics) + 2

        ' StringFormat
        Dim headerFormatLeft As StringFormat = New StringFormat
        Dim headerFormatRight As StringFormat = New StringFormat
        Dim tcenter As StringFormat = New StringFormat

        headerFormatLeft.Alignment = StringAlignment.Near
        headerFormatRight.Alignment = StringAlignment.Far
        tcenter.Alignment = StringAlignment.Center


        cnt_r = cnt_r + 1
        Dim y As Integer = e.MarginBounds.Top + (cnt_r * lineheight)
        e.Graphics.DrawString(TypeStr, fnt, sb, e.MarginBounds.Left, y, headerFormatLeft)

        Dim Backfontheight As Single = 0
        Dim i As Integer = 1
        Dim sumWidth As Integer = 0
        ' Uses the same comma split as the data rows, so heading field i lines up with data column
        ' i through m_PrintAttr(i - 1).
        Do
            If InStr(line, ",") > 0 Then
                tmpstr = Microsoft.VisualBasic.Left(line, InStr(line, ",") - 1)
                line = Mid(line, InStr(line, ",") + 1)
            ElseIf line = "" Then
                Exit Do
            Else
                tmpstr = line
                line = ""
            End If

            ' A non-empty ColumnName1 is centered across this column and the next, so
            ' m_PrintAttr(i) must exist. For example, widths of 60 and 40 with a gap of 5 put the
            ' centre (60 + 40 + 10) / 2 = 55 units in.
            If m_PrintAttr(i - 1).ColumnName1 <> "" Then
                fnt = m_fntCalTest
                e.Graphics.DrawString(m_PrintAttr(i - 1).ColumnName1, fnt, sb, e.MarginBounds.Left + sumWidth + (m_PrintAttr(i - 1).Width + m_PrintAttr(i).Width + ofs * 2) / 2, y, tcenter)
                ' fnt and Backfontheight are not reset for later columns, so after the first group
                ' heading every following name uses the small font and is lowered by half its
                ' height.
                fnt = prtFontTitle

                Backfontheight = prtFontTitle.GetHeight(e.Graphics) / 2
            End If

            ' Column names are placed one shared-font height below the heading row, plus the
            ' offset described above.
            e.Graphics.DrawString(tmpstr, fnt, sb, New RectangleF(e.MarginBounds.Left + sumWidth, y + m_fntCalTest.GetHeight(e.Graphics) + Backfontheight, m_PrintAttr(i - 1).Width + ofs, fnt.GetHeight(e.Graphics)), m_PrintAttr(i - 1).StrFormat)
            sumWidth += m_PrintAttr(i - 1).Width + ofs
            i = i + 1
        Loop

        ' Each heading consumes three rows in all, which the page pre-scan also assumes.
        cnt_r = cnt_r + 2
        y = y + m_fntCalTest.GetHeight(e.Graphics) * 2
        e.Graphics.DrawLine(p1, e.MarginBounds.Left, y, e.MarginBounds.Right, y)
        sb.Dispose()
        p1.Dispose()
        prtFontTitle.Dispose()
    End Sub


#End Region

    ''' <summary>
    ''' Writes four form settings into M_RIGHTUSE in one transaction, each keyed by its OBJECT name:
    ''' an UPDATE runs first, and an INSERT follows when ExecuteSql returns 0.
    ''' </summary>
    Private Sub WriteCurrentValue()
        Cursor.Current = Cursors.WaitCursor
        Dim cn As OleDbCon = Nothing
        Dim tmpint As Short
        Dim strSQL As String
        Try
            ' Failures while opening the connection are not caught here; with cn still Nothing,
            ' the Finally skips Disconnect and the exception goes to the caller.
            cn = New OleDbCon(g_SysDataLocation, "YOUR_DB_PASSWORD", 1000, LVM_HISTORY_LOGNO_COL)

            cn.BeginTrans()

            Try

                strSQL = "UPDATE M_RIGHTUSE"
                strSQL = strSQL & " SET"
                ' CInt turns the setting into the numeric ADMIN value before Val2SqlStr formats it
                ' into the SQL text.
                strSQL = strSQL & " ADMIN = " & cn.Val2SqlStr(CInt(g_Setting.frmLog_chkSerialNo))
                strSQL = strSQL & " WHERE OBJECT = 'frmLog_chkSerialNo'"
                tmpint = cn.ExecuteSql(strSQL)
                ' When no row was updated, the key does not exist yet, so it is inserted.
                If tmpint = 0 Then
                    strSQL = "INSERT INTO M_RIGHTUSE"
                    strSQL = strSQL & " ([OBJECT], ADMIN)"
                    strSQL = strSQL & " VALUES"
                    strSQL = strSQL & " ('frmLog_chkSerialNo', " & cn.Val2SqlStr(CInt(g_Setting.frmLog_chkSerialNo)) & ")"
                    cn.ExecuteSql(strSQL)
                End If

                strSQL = "UPDATE M_RIGHTUSE"
                strSQL = strSQL & " SET"
                strSQL = strSQL & " ADMIN = " & cn.Val2SqlStr(CInt(g_Setting.frmLog_chkStationID))
                strSQL = strSQL & " WHERE OBJECT = 'frmLog_chkStationID'"
                tmpint = cn.ExecuteSql(strSQL)
                If tmpint = 0 Then
                    strSQL = "INSERT INTO M_RIGHTUSE"
                    strSQL = strSQL & " ([OBJECT], ADMIN)"
                    strSQL = strSQL & " VALUES"
                    strSQL = strSQL & " ('frmLog_chkStationID', " & cn.Val2SqlStr(CInt(g_Setting.frmLog_chkStationID)) & ")"
                    cn.ExecuteSql(strSQL)
                End If

                strSQL = "UPDATE M_RIGHTUSE"
                strSQL = strSQL & " SET"
                strSQL = strSQL & " ADMIN = " & cn.Val2SqlStr(CInt(g_Setting.frmLog_chkUserID))
                strSQL = strSQL & " WHERE OBJECT = 'frmLog_chkUserID'"
                tmpint = cn.ExecuteSql(strSQL)
                If tmpint = 0 Then
                    strSQL = "INSERT INTO M_RIGHTUSE"
                    strSQL = strSQL & " ([OBJECT], ADMIN)"
                    strSQL = strSQL & " VALUES"
                    strSQL = strSQL & " ('frmLog_chkUserID', " & cn.Val2SqlStr(CInt(g_Setting.frmLog_chkUserID)) & ")"
                    cn.ExecuteSql(strSQL)
                End If

                strSQL = "UPDATE M_RIGHTUSE"
                strSQL = strSQL & " SET"
                strSQL = strSQL & " ADMIN = " & cn.Val2SqlStr(CInt(g_Setting.frmLog_rdbType))
                strSQL = strSQL & " WHERE OBJECT = 'frmLog_rdbType'"
                tmpint = cn.ExecuteSql(strSQL)
                If tmpint = 0 Then
                    strSQL = "INSERT INTO M_RIGHTUSE"
                    strSQL = strSQL & " ([OBJECT], ADMIN)"
                    strSQL = strSQL & " VALUES"
                    strSQL = strSQL & " ('frmLog_rdbType', " & cn.Val2SqlStr(CInt(g_Setting.frmLog_rdbType)) & ")"
                    cn.ExecuteSql(strSQL)
                End If

                ' Commits only after all four settings succeed. Any failure rolls all of them back
                ' and is only logged, not shown to the user.
                cn.CommitTrans()
            Catch Ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, Ex.Message & vbCrLf & Ex.StackTrace)
                cn.RollbackTrans()
            End Try
        Finally
            ' Runs after a commit, after a rollback, and after a failure in BeginTrans.
            If cn IsNot Nothing Then
                cn.Disconnect()
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Deletion is offered only when the right-clicked node is the selected node, the main form is
    ''' in STANDBY or POLLING_STOPPED, no device is downloading, and neither the node nor its parent
    ''' has image index 16.
    ''' </summary>
    Private Sub mnuTree_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTree.Popup
        If m_lastSelectedTree IsNot m_lastClickTreeNode Then
            mniDeleteTree.Enabled = False
        ElseIf g_MainForm.Status <> frmMain.EnumStatus.STANDBY And g_MainForm.Status <> frmMain.EnumStatus.POLLING_STOPPED Then
            mniDeleteTree.Enabled = False
        ElseIf g_MainForm.checkStatus(BaseDevice.EnumStatus.Download) Then
            mniDeleteTree.Enabled = False
        ElseIf tvwHistory.SelectedNode Is Nothing Then
            mniDeleteTree.Enabled = False
        ElseIf tvwHistory.SelectedNode.ImageIndex = 16 Then
            mniDeleteTree.Enabled = False
        Else
            Dim parentTreeNode As TreeNode

            parentTreeNode = tvwHistory.SelectedNode.Parent

            If parentTreeNode Is Nothing Then
                mniDeleteTree.Enabled = True
            ElseIf parentTreeNode.ImageIndex = 16 Then
                mniDeleteTree.Enabled = False
            Else
                mniDeleteTree.Enabled = True
            End If

            ' A node with image index 4 whose single child carries the String066 message text also
            ' cannot be deleted.
            If tvwHistory.SelectedNode.ImageIndex = 4 And tvwHistory.SelectedNode.Nodes.Count = 1 Then
                If tvwHistory.SelectedNode.Nodes(0).Text = g_ClsAppMessage.GetMessage("String066") Then
                    mniDeleteTree.Enabled = False
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Pauses polling, repeats the selection checks, and asks for a password and then a
    ''' confirmation before calling deleteHistoryTree.
    ''' </summary>
    Private Sub mniDeleteTree_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniDeleteTree.Click
        Dim tmpstr As String
        Dim parentTreeNode As TreeNode
        Dim result As DialogResult
        Dim adm As Boolean

        ' If polling cannot be paused, the handler returns before the Try, so the Finally that
        ' re-enables polling does not run.
        If g_MainForm.PollingEnable(False) <> 0 Then Exit Sub

        Try
            ' Every Exit Sub inside the Try still passes through the Finally, so polling is
            ' re-enabled on all of these paths.
            If tvwHistory.SelectedNode Is Nothing Then
                Exit Sub
            ElseIf tvwHistory.SelectedNode.ImageIndex = 16 Then
                Exit Sub
            End If

            parentTreeNode = tvwHistory.SelectedNode.Parent

            If parentTreeNode IsNot Nothing Then
                If parentTreeNode.ImageIndex = 16 Then
                    Exit Sub
                End If
            End If


            Try
                Dim frmPass As frmPassword
                frmPass = New frmPassword()

                ' Cancel ends the handler; any other dialog result lets the deletion go ahead.
                result = frmPass.ShowDialog()
                If result = DialogResult.Cancel Then
                    frmPass.Dispose()
                    Exit Sub
                ElseIf result = DialogResult.Yes Then
                    adm = True
                Else
                    adm = False
                End If

                frmPass.Dispose()

                tmpstr = g_ClsAppMessage.GetMessage("Message014")
                ' Compares a DialogResult with MsgBoxResult.Cancel. Both Cancel values are 2, and
                ' Option Strict Off allows the mixed comparison.
                If MessageBox.Show(tmpstr, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = MsgBoxResult.Cancel Then
                    Exit Sub
                End If

                deleteHistoryTree()

            Catch Ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, Ex.Message & vbCrLf & Ex.StackTrace)
                tmpstr = g_ClsAppMessage.GetMessage("Message000")
                MessageBox.Show(tmpstr, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Finally
            g_MainForm.PollingEnable(True)
        End Try

    End Sub

End Class
