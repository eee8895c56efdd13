' Draws the trend graph for the selected log and lets the user zoom it by dragging a rectangle
' over the plot, or pick the nearest log-list row by clicking. DrawGraph paints onto m_Graph in
' layers: grid, axis labels, frame, series lines, header and footer text, the cursor for the
' selected row, and event labels read from the database. The three mouse handlers share m_P1, m_P2
' and m_IsPaint. MouseDown must arm m_IsPaint before MouseMove draws the rubber band and MouseUp
' applies the zoom or selection. The other handlers rearrange the list and graph panels, reset the
' zoom, or trigger a repaint.
Imports CalibrationStation.General

Partial Public Class frmTrend
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Each step sets the pen or brush state that the following m_Graph call reads, so moving a
    ''' call changes its colour, dash or width. forPrint only chooses black rather than gray grid
    ''' lines. The series check boxes are read on every call, so a refresh is enough to show or hide
    ''' a series.
    ''' </summary>
    Private Sub DrawGraph(ByVal forPrint As Boolean)
        Dim i As Int32
        Dim index As Int32
        Dim EventSerial As Int32
        Dim EventName As String
        Dim FooterText As String
        Dim HeaderText As String
        Dim sysEventSerial As Int32
        Dim columnIndex As Int32

        If forPrint = True Then
            m_Graph.Pen.Color = Color.Black
        Else
            m_Graph.Pen.Color = Color.Gray
        End If

        m_Graph.Pen.DashStyle = Drawing2D.DashStyle.Dot
        m_Graph.DrawGraphYGraduation()
        m_Graph.Pen.DashStyle = Drawing2D.DashStyle.Solid

        If chkData0.Checked = True Then
            m_Graph.Brush.Color = g_Setting.TrendColor1
            m_Graph.DrawGraphYLabel(0)
        End If
        If chkData1.Checked = True Then
            m_Graph.Brush.Color = g_Setting.TrendColor2
            m_Graph.DrawGraphYLabel(1)
        End If
        If chkData2.Checked = True Then
            m_Graph.Brush.Color = g_Setting.TrendColor3
            m_Graph.DrawGraphYLabel(2)
        End If
        If chkData3.Checked = True Then
            m_Graph.Brush.Color = g_Setting.TrendColor4
            m_Graph.DrawGraphYLabel(3)
        End If

        m_Graph.Brush.Color = Color.Black
        If forPrint = True Then
            m_Graph.Pen.Color = Color.Black
        Else
            m_Graph.Pen.Color = Color.Gray
        End If
        m_Graph.Pen.DashStyle = Drawing2D.DashStyle.Dot
        m_Graph.DrawGraphXLabel()
        m_Graph.Pen.DashStyle = Drawing2D.DashStyle.Solid

        m_Graph.DrawGraphFrameLine()

        ' Both branches give the same width, so series lines are 2 wide on screen and on paper.
        If forPrint = True Then
            m_Graph.Pen.Width = 2
        Else
            m_Graph.Pen.Width = 2
        End If

        If chkData0.Checked = True Then
            m_Graph.Pen.Color = g_Setting.TrendColor1
            m_Graph.DrawGraphLine(0)
        End If
        If chkData1.Checked = True Then
            m_Graph.Pen.Color = g_Setting.TrendColor2
            m_Graph.DrawGraphLine(1)
        End If
        If chkData2.Checked = True Then
            m_Graph.Pen.Color = g_Setting.TrendColor3
            m_Graph.DrawGraphLine(2)
        End If
        If chkData3.Checked = True Then
            m_Graph.Pen.Color = g_Setting.TrendColor4
            m_Graph.DrawGraphLine(3)
        End If

        ' The width goes back to 0 so that the cursor drawn below does not use the series width.
        m_Graph.Pen.Width = 0

        ' The header is the message String151, the log serial in parentheses, then String152 when
        ' m_LogType is 0 and String153 for any other type.
        HeaderText = g_ClsAppMessage.GetMessage("String151")
        HeaderText += " (" & m_LogSerialNo & ")"
        HeaderText += " - "
        If m_LogType = 0 Then
            HeaderText += g_ClsAppMessage.GetMessage("String152")
        Else
            HeaderText += g_ClsAppMessage.GetMessage("String153")
        End If
        m_Graph.DrawGraphHeader(HeaderText)

        ' The footer spans the first and last DataDate entries, both shown in the general "G"
        ' date-and-time format.
        FooterText = g_ClsAppMessage.GetMessage("String154")
        FooterText += Format(m_Graph.DataDate(0), "G")
        FooterText += " " & g_ClsAppMessage.GetMessage("String155") & " "
        FooterText += Format(m_Graph.DataDate(m_Graph.DataDate.GetUpperBound(0)), "G")
        m_Graph.DrawGraphFooter(FooterText)

        ' Only a row whose Tag is 0 gets a cursor. The serial is read from the subitem at index
        ' Columns.Count, one past the last visible column, so each row must carry that extra
        ' subitem.
        If lvwLogList.SelectedItems.Count > 0 AndAlso lvwLogList.SelectedItems.Item(0).Tag = 0 Then
            columnIndex = lvwLogList.Columns.Count
            sysEventSerial = CType(lvwLogList.SelectedItems.Item(0).SubItems.Item(columnIndex).Text, Int32)
            m_Graph.Pen.Color = Color.Red
            m_Graph.DrawCursor(sysEventSerial)
        End If

        ' A single connection serves every lookup in the loop, and the Finally disconnects it even
        ' when a query throws midway.
        If chkEvent.Checked = True Then
            Dim conOleDbCon As OleDbCon = Nothing

            Try
                conOleDbCon = New OleDbCon(g_Setting.DataLocation, "DB_PASSWORD", 1000, 10)

                For i = 0 To m_Graph.DataUBound
                    ' Only samples with a nonzero DataType carry events. For those, each checked
                    ' series stores a scaled event ID in its Y value instead of a measurement.
                    If m_Graph.DataType(i) <> 0 Then
                        If chkData0.Checked = True Then
                            index = 1
                            ' The ID is undone by dividing by DataMagnification: with a
                            ' magnification of 10, a DataY of 50 gives ID 5. The quotient is
                            ' rounded into Int32, and -1 marks no event.
                            EventSerial = m_Graph.PointDatas(index - 1).DataY(i) / m_Graph.DataMagnification
                            If EventSerial <> -1 Then
                                m_Graph.Brush.Color = g_Setting.TrendColor1
                                EventName = "SELECT EVENT"
                                EventName += " FROM M_EVENT"
                                EventName += " WHERE ID = " & EventSerial
                                ' The scalar result of the M_EVENT query becomes the label, drawn
                                ' at the sample's X in the series colour set just above.
                                m_Graph.DrawEvent(m_Graph.DataX(i), 4, 6, conOleDbCon.SelectSqlScalar(EventName), 0)
                            End If
                        End If
                        If chkData1.Checked = True Then
                            index = 2
                            EventSerial = m_Graph.PointDatas(index - 1).DataY(i) / m_Graph.DataMagnification
                            If EventSerial <> -1 Then
                                m_Graph.Brush.Color = g_Setting.TrendColor2
                                EventName = "SELECT EVENT"
                                EventName += " FROM M_EVENT"
                                EventName += " WHERE ID = " & EventSerial
                                m_Graph.DrawEvent(m_Graph.DataX(i), 4, 6, conOleDbCon.SelectSqlScalar(EventName), 0)
                            End If
                        End If
                        If chkData2.Checked = True Then
                            index = 3
                            EventSerial = m_Graph.PointDatas(index - 1).DataY(i) / m_Graph.DataMagnification
                            If EventSerial <> -1 Then
                                m_Graph.Brush.Color = g_Setting.TrendColor3
                                EventName = "SELECT EVENT"
                                EventName += " FROM M_EVENT"
                                EventName += " WHERE ID = " & EventSerial
                                m_Graph.DrawEvent(m_Graph.DataX(i), 4, 6, conOleDbCon.SelectSqlScalar(EventName), 0)
                            End If
                        End If
                        If chkData3.Checked = True Then
                            index = 4
                            EventSerial = m_Graph.PointDatas(index - 1).DataY(i) / m_Graph.DataMagnification
                            If EventSerial <> -1 Then
                                m_Graph.Brush.Color = g_Setting.TrendColor4
                                EventName = "SELECT EVENT"
                                EventName += " FROM M_EVENT"
                                EventName += " WHERE ID = " & EventSerial
                                m_Graph.DrawEvent(m_Graph.DataX(i), 4, 6, conOleDbCon.SelectSqlScalar(EventName), 0)
                            End If
                        End If
                    End If
                Next
            Finally
                If conOleDbCon IsNot Nothing Then
                    conOleDbCon.Disconnect()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Presses outside the plot area, which is the control minus the four margins, are ignored and
    ''' leave m_IsPaint False, so MouseMove and MouseUp do nothing afterwards. Both corners start at
    ''' the press point. MouseUp later compares m_P1 with the release point to tell a click from a
    ''' drag.
    ''' </summary>
    Private Sub picLogGraph_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picLogGraph.MouseDown
        Try
            If e.Button = MouseButtons.Left Then
                ' sender is declared as Object, so Width and height are resolved late-bound on the
                ' picture box.
                If e.X < m_Graph.MarginLeft Or e.X > sender.Width - m_Graph.MarginRight Or e.Y < m_Graph.MarginTop Or e.Y > sender.height - m_Graph.MarginBottom Then Exit Sub
                m_P1.X = e.X
                m_P1.Y = e.Y
                m_P2.X = e.X
                m_P2.Y = e.Y
                m_IsPaint = True
            End If
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim message As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only while the left button is held after a valid MouseDown. It clamps the current point
    ''' to the plot area so the rectangle never leaves it.
    ''' </summary>
    Private Sub picLogGraph_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picLogGraph.MouseMove
        Try
            If e.Button = MouseButtons.Left Then
                If m_IsPaint = True Then
                    Dim p2 As Point
                    If e.X < m_Graph.MarginLeft Then
                        p2.X = m_Graph.MarginLeft
                    ElseIf e.X > sender.Width - m_Graph.MarginRight Then
                        p2.X = sender.Width - m_Graph.MarginRight
                    Else
                        p2.X = e.X
                    End If
                    If e.Y < m_Graph.MarginTop Then
                        p2.Y = m_Graph.MarginTop
                    ElseIf e.Y > sender.height - m_Graph.MarginBottom Then
                        p2.Y = sender.height - m_Graph.MarginBottom
                    Else
                        p2.Y = e.Y
                    End If

                    Dim hdc As IntPtr
                    Dim g As Graphics

                    ' The rectangle is drawn with raw GDI on a device context borrowed from a
                    ' temporary Graphics. The inner Finally returns the context before the outer
                    ' one disposes the Graphics, and both run even if a GDI call throws.
                    g = sender.CreateGraphics
                    Try
                        hdc = g.GetHdc()
                        Try

                    SetROP2(hdc, 7)
                    SelectObject(hdc, GetStockObject(3))

                    ' The first call redraws the rectangle from the previous move using the mix
                    ' mode and stock object selected above. The second draws the rectangle up to
                    ' the new clamped point.
                    Rectangle(hdc, m_P1.X, m_P1.Y, m_P2.X, m_P2.Y)
                    Rectangle(hdc, m_P1.X, m_P1.Y, p2.X, p2.Y)

                    SelectObject(hdc, GetStockObject(4))
                        Finally
                            g.ReleaseHdc(hdc)
                        End Try
                    Finally
                        g.Dispose()
                    End Try

                    ' m_P2 is stored only after drawing, so the next move redraws this exact
                    ' rectangle first.
                    m_P2.X = p2.X
                    m_P2.Y = p2.Y
                End If
            End If
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim message As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Clears m_IsPaint on every left release after a valid press. A release at the press point
    ''' selects the nearest list row. Any other release is treated as a zoom rectangle.
    ''' </summary>
    Private Sub picLogGraph_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picLogGraph.MouseUp
        Dim i As Int32
        Dim message As String
        Dim P1 As Point, P2 As Point
        Dim p3 As Point

        Try
            If e.Button = MouseButtons.Left Then
                If m_IsPaint = True Then
                    m_IsPaint = False
                    If m_P1.X = e.X And m_P1.Y = e.Y Then
                        Dim lvwLogListIndex As Int32
                        lvwLogListIndex = 0
                        ' The scan starts at row 1 and stops at the first row whose X, found
                        ' through its serial in the extra subitem, is at or past the click. It
                        ' then steps back when the previous row is closer. Example: rows at X 10,
                        ' 20 and 30 with a click at 24 stop at row 2, and since 6 is more than 4,
                        ' row 1 is chosen.
                        If lvwLogList.Items.Count >= 2 Then
                            Dim pointX1 As Int32
                            Dim logSerial As Int32
                            pointX1 = m_Graph.TranslatePoint(m_P1, 0).X
                            pointX1 = Int(pointX1)

                            Dim columnsCount As Integer
                            columnsCount = lvwLogList.Columns.Count
                            For lvwLogListIndex = 1 To lvwLogList.Items.Count - 1
                                logSerial = lvwLogList.Items.Item(lvwLogListIndex).SubItems(columnsCount).Text
                                If m_Graph.DataX(logSerial) >= pointX1 Then
                                    Dim logSerialB As Int32
                                    logSerialB = lvwLogList.Items.Item(lvwLogListIndex - 1).SubItems(columnsCount).Text
                                    If Math.Abs(m_Graph.DataX(logSerial) - pointX1) > Math.Abs(m_Graph.DataX(logSerialB) - pointX1) Then lvwLogListIndex -= 1
                                    Exit For
                                End If
                            Next

                            ' When no row reaches the click, the For loop leaves the index at
                            ' Items.Count, so it is clamped to the last row. With fewer than two
                            ' rows the index stays 0.
                            If lvwLogListIndex > lvwLogList.Items.Count - 1 Then lvwLogListIndex = lvwLogList.Items.Count - 1
                        End If
                        If lvwLogList.Items.Count > 0 Then
                            lvwLogList.Items.Item(lvwLogListIndex).Selected = True
                            lvwLogList.EnsureVisible(lvwLogListIndex)
                        End If
                    Else
                        ' A drag that is flat in either direction would give an empty range, so it
                        ' is dropped without zooming.
                        If m_P1.X = e.X Or m_P1.Y = e.Y Then Exit Sub
                        If e.X < m_Graph.MarginLeft Then
                            P2.X = m_Graph.MarginLeft
                        ElseIf e.X > sender.Width - m_Graph.MarginRight Then
                            P2.X = sender.Width - m_Graph.MarginRight
                        Else
                            P2.X = e.X
                        End If
                        If e.Y < m_Graph.MarginTop Then
                            P2.Y = m_Graph.MarginTop
                        ElseIf e.Y > sender.height - m_Graph.MarginBottom Then
                            P2.Y = sender.height - m_Graph.MarginBottom
                        Else
                            P2.Y = e.Y
                        End If
                        i = 0
                        ' Every series with a caption must span at least one hundredth of its
                        ' DefMaxY. With DefMaxY 500, a height under 5 is rejected with Message036,
                        ' and the refresh removes the rubber band.
                        For Each pointData As Graph.PointData In m_Graph.PointDatas
                            If pointData.Caption <> "" Then
                                P1 = m_Graph.TranslatePoint(m_P1, i)
                                p3 = m_Graph.TranslatePoint(New Point(P2.X, P2.Y), i)
                                If Math.Abs(p3.Y - P1.Y) < (pointData.DefMaxY / 100) Then
                                    message = g_ClsAppMessage.GetMessage("Message036")
                                    MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    sender.Refresh()
                                    Exit Sub
                                End If
                            End If
                            i += 1
                        Next
                        ' The X check uses the P1 and p3 left by the last captioned series. A
                        ' width narrower than the gap between the first two samples is rejected.
                        If Math.Abs(p3.X - P1.X) < (m_Graph.DataX(1) - m_Graph.DataX(0)) Then
                            message = g_ClsAppMessage.GetMessage("Message036")
                            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            sender.Refresh()
                            Exit Sub
                        End If
                        i = 0
                        ' The previous ranges go into the Old fields before each captioned series
                        ' gets its new Y range. The two corners are ordered so that MinY never
                        ' exceeds MaxY.
                        For Each pointData As Graph.PointData In m_Graph.PointDatas
                            If m_Graph.PointDatas.Item(i).Caption <> "" Then
                                P1 = m_Graph.TranslatePoint(m_P1, i)
                                p3 = m_Graph.TranslatePoint(New Point(P2.X, P2.Y), i)
                                pointData.OldMinY = pointData.MinY
                                pointData.OldMaxY = pointData.MaxY
                                If P1.Y < p3.Y Then
                                    pointData.MinY = P1.Y
                                    pointData.MaxY = p3.Y
                                Else
                                    pointData.MinY = p3.Y
                                    pointData.MaxY = P1.Y
                                End If
                            End If
                            i += 1
                        Next

                        ' The current X range and both scrollbar positions are saved before MinX
                        ' and MaxX take the dragged span.
                        m_Graph.OldMinX = m_Graph.MinX
                        m_Graph.OldMaxX = m_Graph.MaxX
                        m_Graph.OldValX = hsbLogGraph.Value
                        m_Graph.OldValY = vsbLogGraph.Value
                        If P1.X < p3.X Then
                            m_Graph.MinX = P1.X
                            m_Graph.MaxX = p3.X
                        Else
                            m_Graph.MinX = p3.X
                            m_Graph.MaxX = P1.X
                        End If

                        ' The horizontal scrollbar is enabled only when the zoom is narrower than
                        ' the default range. Its thumb is the visible width, a small step is a
                        ' tenth of that, and Value is the left edge.
                        If m_Graph.MinX > m_Graph.DefMinX Or m_Graph.MaxX < m_Graph.DefMaxX Then
                            hsbLogGraph.LargeChange = m_Graph.MaxX - m_Graph.MinX
                            hsbLogGraph.SmallChange = hsbLogGraph.LargeChange / 10
                            hsbLogGraph.Minimum = m_Graph.DefMinX
                            hsbLogGraph.Maximum = m_Graph.DefMaxX
                            hsbLogGraph.Value = m_Graph.MinX
                            hsbLogGraph.Enabled = True
                        Else
                            hsbLogGraph.Enabled = False
                        End If

                        ' The vertical scrollbar follows series 0 only. Its value is inverted
                        ' because the bar grows downward while Y grows upward. Example: defaults 0
                        ' to 100, zoom 20 to 50 gives LargeChange 30 and Value 100-30+1-20+0 = 51.
                        ' The highest reachable value is 71, which maps to MinY 0.
                        If m_Graph.PointDatas.Item(0).MinY > m_Graph.PointDatas.Item(0).DefMinY Or m_Graph.PointDatas.Item(0).MaxY < m_Graph.PointDatas.Item(0).DefMaxY Then
                            vsbLogGraph.LargeChange = m_Graph.PointDatas.Item(0).MaxY - m_Graph.PointDatas.Item(0).MinY
                            vsbLogGraph.SmallChange = vsbLogGraph.LargeChange / 10
                            vsbLogGraph.Minimum = m_Graph.PointDatas.Item(0).DefMinY
                            vsbLogGraph.Maximum = m_Graph.PointDatas.Item(0).DefMaxY
                            vsbLogGraph.Value = vsbLogGraph.Maximum - vsbLogGraph.LargeChange + 1 - m_Graph.PointDatas.Item(0).MinY + m_Graph.PointDatas.Item(0).DefMinY
                            vsbLogGraph.Enabled = True
                        Else
                            vsbLogGraph.Enabled = False
                        End If
                        sender.Refresh()
                    End If
                End If
            End If
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            message = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshing on every layout pass redraws the graph at the picture box's new size.
    ''' </summary>
    Private Sub picLogGraph_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles picLogGraph.Layout
        sender.Refresh()
    End Sub

    ''' <summary>
    ''' The container stays hidden while the docking changes, so the intermediate arrangements are
    ''' never painted. Docking is applied from the back of the z-order, so the control sent to back
    ''' last takes the outer edge and the splitter sits between the two panels.
    ''' </summary>
    Private Sub btnLeftRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeftRight.Click
        pnlListAndGraph.Visible = False

        pnlList.Dock = DockStyle.Left
        ' Half the container width is rounded into an Integer. The splitter then lets the user
        ' move the boundary.
        pnlList.Width = pnlListAndGraph.Width / 2
        splGraph.Dock = DockStyle.Left
        pnlGraph.Dock = DockStyle.Fill

        splGraph.SendToBack()
        pnlList.SendToBack()

        pnlListAndGraph.Visible = True
    End Sub

    ''' <summary>
    ''' Mirrors btnLeftRight_Click with the graph panel on the left and the list filling the rest.
    ''' </summary>
    Private Sub btnRightLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRightLeft.Click
        pnlListAndGraph.Visible = False

        pnlGraph.Dock = DockStyle.Left
        pnlGraph.Width = pnlListAndGraph.Width / 2
        splGraph.Dock = DockStyle.Left
        pnlList.Dock = DockStyle.Fill

        splGraph.SendToBack()
        pnlGraph.SendToBack()

        pnlListAndGraph.Visible = True
    End Sub

    ''' <summary>
    ''' Stacks the list above the graph. The order of the SendToBack calls keeps the list outermost,
    ''' then the splitter, then the filling graph.
    ''' </summary>
    Private Sub btnUpDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpDown.Click
        pnlListAndGraph.Visible = False

        pnlList.Dock = DockStyle.Top
        pnlList.Height = pnlListAndGraph.Height / 2
        ' Mono keeps the splitter's height when it is docked Top; Windows gives it its thickness.
        Dim thickness As Integer = Math.Min(splGraph.Width, splGraph.Height)
        splGraph.Dock = DockStyle.Top
        splGraph.Height = thickness
        pnlGraph.Dock = DockStyle.Fill

        splGraph.SendToBack()
        pnlList.SendToBack()

        pnlListAndGraph.Visible = True
    End Sub

    ''' <summary>
    ''' Mirrors btnUpDown_Click with the graph on top. The splitter thickness is recorded before
    ''' re-docking, for the same reason given above.
    ''' </summary>
    Private Sub btnDownUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownUp.Click
        pnlListAndGraph.Visible = False

        pnlGraph.Dock = DockStyle.Top
        pnlGraph.Height = pnlListAndGraph.Height / 2
        Dim thickness As Integer = Math.Min(splGraph.Width, splGraph.Height)
        splGraph.Dock = DockStyle.Top
        splGraph.Height = thickness
        pnlList.Dock = DockStyle.Fill

        splGraph.SendToBack()
        pnlGraph.SendToBack()

        pnlListAndGraph.Visible = True
    End Sub

    ''' <summary>
    ''' All four series check boxes share this handler. The refresh lets DrawGraph read the new
    ''' states.
    ''' </summary>
    Private Sub chkData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkData1.CheckedChanged, chkData2.CheckedChanged, chkData3.CheckedChanged, chkData0.CheckedChanged
        picLogGraph.Refresh()
    End Sub

    ''' <summary>
    ''' Puts X and every series' Y back to their defaults and disables both scrollbars. The Old
    ''' fields saved by a zoom are left as they are.
    ''' </summary>
    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        Dim message As String

        Try
            m_Graph.MinX = m_Graph.DefMinX
            m_Graph.MaxX = m_Graph.DefMaxX
            For Each pointData As Graph.PointData In m_Graph.PointDatas
                pointData.MinY = pointData.DefMinY
                pointData.MaxY = pointData.DefMaxY
            Next
            hsbLogGraph.Enabled = False
            vsbLogGraph.Enabled = False
            picLogGraph.Refresh()
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            message = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Any exception from DrawPreviousGraph is logged with its stack trace and reported with
    ''' Message000, like the other handlers.
    ''' </summary>
    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            DrawPreviousGraph()
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim message As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
