' Loads one logged session of several sensors from an OLE DB database into m_Graph's parallel
' arrays, shows those points in a ListView, and paints the graph. GetLogData must run first. It
' fills DataDate, DataType, DataX, DataXLabel and each point's DataY with the same length, and the
' list builder and the Paint handler both read those arrays. Rows with DataType 0 are samples;
' other rows carry event IDs in the sensor slots. Every DataY value is multiplied by
' m_Graph.DataMagnification, and the list divides that factor back out.
Option Strict Off
Option Explicit On 

Imports CalibrationStation.General

Partial Public Class frmTrend
    Inherits System.Windows.Forms.Form

#Region "private member variables"

#End Region

#Region "private"

    ''' <summary>
    ''' Returns False after showing Message035 when the query yields no rows. Other exceptions
    ''' propagate to the caller once the Finally block has disconnected. On success the arrays are
    ''' trimmed to exactly cnt entries.
    ''' </summary>
    Private Function GetLogData() As Boolean
        Dim i, HonepDataIndex, cnt, FirstTime, sensorIndex As Integer
        Dim iStartTime As Long = 0
        Dim jokVal As Integer
        Dim sql As String
        Dim objOleDBCon As OleDbCon = Nothing
        Dim rdrData As OleDb.OleDbDataReader
        Dim errMsg As String
        Dim currentDate As Date
        Dim perDate As Date = Now
        Dim perType As Short = -1
        Dim bEvent As Boolean
        Dim n As Integer

        Cursor.Current = Cursors.WaitCursor

        cnt = 0
        FirstTime = 0
        jokVal = 0
        Try
            ' The connection is opened here and released only in the Finally block, so every exit
            ' path disconnects it.
            objOleDBCon = New OleDbCon(g_Setting.DataLocation, "YOUR_DB_PASSWORD", 1000, 10)

            ' Column layout shared by every branch of the UNION: 0 date, 1 type, 2 event number,
            ' then one value column per point, so point k (zero-based) is always read at index k +
            ' 3.
            sql = "SELECT"
            sql &= " TL1.SAM_DATE,"
            sql &= " 0 AS TYPE,"
            sql &= " 0 AS EVENT_NO,"
            sql &= " TL1.VAL"
            For i = 2 To m_Graph.PointDatas.Count
                sql &= " ,TL" & CStr(i) & ".VAL"
            Next
            sql &= " FROM T_LOG AS TL1 "
            ' Each extra point adds a self-join alias of T_LOG, matched to TL1 on ID, SAM_ID and
            ' SAM_DATE. Only timestamps sampled for every sensor survive.
            For i = 2 To m_Graph.PointDatas.Count
                sql &= " ,T_LOG AS TL" & CStr(i)
            Next
            sql &= " WHERE TL1.ID = " & CStr(m_LogID)
            sql &= " AND TL1.SENSOR_NO = " & CStr(m_Graph.PointDatas(0).SensorNo)
            sql &= " AND TL1.SAM_ID = '" & Replace(m_LogSamID, "'", "''") & "'"
            For i = 2 To m_Graph.PointDatas.Count
                sql &= " AND TL" & CStr(i) & ".SENSOR_NO = " & CStr(m_Graph.PointDatas(i - 1).SensorNo)
                sql &= " AND TL1.ID = TL" & CStr(i) & ".ID"
                sql &= " AND TL1.SAM_ID = TL" & CStr(i) & ".SAM_ID"
                sql &= " AND TL1.SAM_DATE = TL" & CStr(i) & ".SAM_DATE"
            Next

            If m_LogType = 1 And g_Setting.ViewEventInAlarmTrend Then
                ' One event branch per point. Its EVENT_ID lands in that point's value column and
                ' the others get -1. With 3 points and i = 2 the tail is "-1, EVENT_ID, -1".
                For i = 1 To m_Graph.PointDatas.Count
                    sql &= " UNION ALL ("

                    sql &= " SELECT"
                    sql &= " TE.EVENT_DATE,"
                    sql &= objOleDBCon.Val2SqlStr(-1)
                    sql &= ",TE.EVENT_NO"
                    For n = 1 To i - 1
                        sql &= " ,-1"
                    Next
                    sql &= " ,TE.EVENT_ID"
                    For n = i + 1 To m_Graph.PointDatas.Count
                        sql &= " ,-1"
                    Next

                    sql &= " FROM"
                    sql &= " T_EVENTLOG AS TE"
                    sql &= " WHERE"
                    sql &= " (TE.SENSOR_NO = " & CStr(m_Graph.PointDatas(i - 1).SensorNo) & " OR TE.SENSOR_NO = -1) "
                    sql &= " AND TE.ID = " & CStr(m_LogID)
                    sql &= " AND TE.TYPE = 0"

                    ' Events are limited to the first and last sample time of this sensor in the
                    ' selected session. Events with SENSOR_NO -1 apply to every sensor.
                    sql &= " AND TE.EVENT_DATE >= "
                    sql &= " (SELECT TOP 1 SAM_DATE FROM T_LOG"
                    sql &= " WHERE ID = " & CStr(m_LogID)
                    sql &= " AND SENSOR_NO = " & CStr(m_Graph.PointDatas(i - 1).SensorNo)
                    sql &= " AND SAM_ID = '" & Replace(m_LogSamID, "'", "''") & "'"
                    sql &= " ORDER BY SAM_DATE)"
                    sql &= " AND TE.EVENT_DATE <= "
                    sql &= " (SELECT TOP 1 SAM_DATE FROM T_LOG"
                    sql &= " WHERE ID = " & CStr(m_LogID)
                    sql &= " AND SENSOR_NO = " & CStr(m_Graph.PointDatas(i - 1).SensorNo)
                    sql &= " AND SAM_ID = '" & Replace(m_LogSamID, "'", "''") & "'"
                    sql &= " ORDER BY SAM_DATE DESC)"
                    sql &= ")"
                Next
                ' In a UNION the ORDER BY names come from the first SELECT, so SAM_DATE also
                ' orders the EVENT_DATE rows. Sorting by TYPE as well keeps rows with equal time
                ' and type adjacent, which the merge step in the read loop relies on.
                sql &= " ORDER BY SAM_DATE, TYPE"

            ElseIf m_LogType = 0 Then
                ' Same event branches as above, but filtered by session ID instead of a date
                ' window. A third sort key, EVENT_NO, is added.
                For i = 1 To m_Graph.PointDatas.Count
                    sql &= " UNION ALL ("

                    sql &= " SELECT"
                    sql &= " TE.EVENT_DATE,"
                    sql &= objOleDBCon.Val2SqlStr(-1)
                    sql &= ",TE.EVENT_NO"
                    For n = 1 To i - 1
                        sql &= " ,-1"
                    Next
                    sql &= " ,TE.EVENT_ID"
                    For n = i + 1 To m_Graph.PointDatas.Count
                        sql &= " ,-1"
                    Next

                    sql &= " FROM"
                    sql &= " T_EVENTLOG AS TE"
                    sql &= " WHERE"
                    sql &= " (TE.SENSOR_NO = " & CStr(m_Graph.PointDatas(i - 1).SensorNo) & " OR TE.SENSOR_NO = -1) "
                    sql &= " AND TE.ID = " & CStr(m_LogID)
                    sql &= " AND SAM_ID = '" & Replace(m_LogSamID, "'", "''") & "'"

                    sql &= ")"
                Next
                sql &= " ORDER BY SAM_DATE, EVENT_NO, TYPE"
            Else
                ' No event rows are added for any other log type.
                sql &= " ORDER BY TL1.SAM_DATE"
            End If

            ' Arrays start with DATABUFF + 1 slots. The read loop extends them in steps of
            ' DATABUFF.
            ReDim m_Graph.DataDate(DATABUFF)
            ReDim m_Graph.DataType(DATABUFF)
            ReDim m_Graph.DataX(DATABUFF)
            ReDim m_Graph.DataXLabel(DATABUFF)

            For i = 1 To m_Graph.PointDatas.Count
                ReDim m_Graph.PointDatas(i - 1).DataY(DATABUFF)
            Next

            rdrData = objOleDBCon.SelectSql(sql)

            While rdrData.Read()
                ' Growth happens when cnt reaches a multiple of DATABUFF. With DATABUFF 100, the
                ' upper bound becomes 200 at cnt 100 and 300 at cnt 200. At cnt 0 it merely
                ' re-sizes to the initial size.
                If (cnt Mod DATABUFF) = 0 Then
                    ReDim Preserve m_Graph.DataDate(cnt + DATABUFF)
                    ReDim Preserve m_Graph.DataType(cnt + DATABUFF)
                    ReDim Preserve m_Graph.DataX(cnt + DATABUFF)
                    ReDim Preserve m_Graph.DataXLabel(cnt + DATABUFF)
                    For i = 1 To m_Graph.PointDatas.Count
                        ReDim Preserve m_Graph.PointDatas(i - 1).DataY(cnt + DATABUFF)
                    Next
                End If

                ' draw graph when data occured in one time.
                If rdrData.GetValue(0) <> perDate Or rdrData.GetValue(1) <> perType _
                   Or rdrData.GetValue(1) = 0 Then

                    ' A new point is added for every sample row and whenever date or type differs
                    ' from the previous row. The initial perDate = Now and perType = -1 make the
                    ' first row count as a change in practice.
                    m_Graph.DataDate(cnt) = CDate(rdrData.GetValue(0))
                    m_Graph.DataType(cnt) = CInt(rdrData.GetValue(1))

                    currentDate = CDate(rdrData.GetValue(0))
                    If cnt = 0 Then
                        ' X is measured in hundred-millionths of a day from the first row. One
                        ' second is about 1157 units, so a row 10 s later gets DataX about 11574.
                        ' A span beyond roughly 21.5 days exceeds Integer, and CInt throws.
                        iStartTime = CLng(currentDate.ToOADate * 100000000)
                        m_Graph.DataX(cnt) = 0
                    Else
                        m_Graph.DataX(cnt) = CInt(currentDate.ToOADate * 100000000 - iStartTime)
                    End If
                    m_Graph.DataXLabel(cnt) = Format(currentDate, "HH:mm:ss")

                    ' Point 0 reads column 3 and point i - 1 reads column i + 2, matching the
                    ' SELECT layout.
                    m_Graph.PointDatas(0).DataY(cnt) = CInt(rdrData.GetValue(3) * m_Graph.DataMagnification)

                    For i = 2 To m_Graph.PointDatas.Count
                        m_Graph.PointDatas(i - 1).DataY(cnt) = CInt(rdrData.GetValue(i + 2) * m_Graph.DataMagnification)
                    Next

                    ' Remembers the last stored point, so following event rows at the same time
                    ' can be merged into it.
                    HonepDataIndex = cnt

                    cnt += 1

                Else
                    ' This row repeats the previous date and type. Each non -1 column is written
                    ' into the last point if that slot still holds -100. If a slot is already
                    ' taken, the row becomes a point of its own instead.
                    bEvent = False
                    For sensorIndex = 0 To m_Graph.PointDatas.Count - 1
                        If rdrData.GetValue(sensorIndex + 3) <> -1 Then
                            If m_Graph.PointDatas(sensorIndex).DataY(HonepDataIndex) = -100 Then
                                m_Graph.PointDatas(sensorIndex).DataY(HonepDataIndex) = _
                                    CInt(rdrData.GetValue(sensorIndex + 3) * m_Graph.DataMagnification)
                            Else
                                bEvent = True
                            End If
                        End If
                    Next

                    ' Stores the whole row as a new point, exactly as in the first branch.
                    If bEvent Then
                        m_Graph.DataDate(cnt) = CDate(rdrData.GetValue(0))
                        m_Graph.DataType(cnt) = CInt(rdrData.GetValue(1))

                        currentDate = CDate(rdrData.GetValue(0))
                        If cnt = 0 Then
                            iStartTime = CLng(currentDate.ToOADate * 100000000)
                            m_Graph.DataX(cnt) = 0
                        Else
                            m_Graph.DataX(cnt) = CInt(currentDate.ToOADate * 100000000 - iStartTime)
                        End If
                        m_Graph.DataXLabel(cnt) = Format(currentDate, "HH:mm:ss")

                        m_Graph.PointDatas(0).DataY(cnt) = CInt(rdrData.GetValue(3) * m_Graph.DataMagnification)

                        For i = 2 To m_Graph.PointDatas.Count
                            m_Graph.PointDatas(i - 1).DataY(cnt) = CInt(rdrData.GetValue(i + 2) * m_Graph.DataMagnification)
                        Next
                        HonepDataIndex = cnt

                        cnt += 1
                    End If
                End If

                ' Tracked from every row read, merged or not, so the next comparison is against
                ' the immediately preceding row.
                perDate = CDate(rdrData.GetValue(0))
                perType = CShort(rdrData.GetValue(1))
            End While
            rdrData.Close()

            ' The Finally block still disconnects before this early return.
            If cnt = 0 Then
                errMsg = g_ClsAppMessage.GetMessage("Message035")
                MessageBox.Show(errMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        Finally
            ' Dispose OleDb object.
            If objOleDBCon IsNot Nothing Then
                objOleDBCon.Disconnect()
            End If
        End Try
        ' Trims the buffers to the cnt rows actually stored, so the last index of each array is
        ' cnt - 1.
        ReDim Preserve m_Graph.DataDate(cnt - 1)
        ReDim Preserve m_Graph.DataType(cnt - 1)
        ReDim Preserve m_Graph.DataX(cnt - 1)
        ReDim Preserve m_Graph.DataXLabel(cnt - 1)
        For i = 1 To m_Graph.PointDatas.Count
            ReDim Preserve m_Graph.PointDatas(i - 1).DataY(cnt - 1)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the list from m_Graph's arrays. The columns are the row number, the date, and one
    ''' per point; the value for point j goes in subitem j + 1. The connection is used only to look
    ''' up event names.
    ''' </summary>
    Private Sub CopyLogDataFromGraphClsToListView()
        Dim i, j, rowIndex As Integer
        Dim objOleDBCon As OleDbCon = Nothing
        Dim sql As String
        Dim value As Single
        Dim indexUBound As Integer
        Dim lviItem As ListViewItem
        Dim points As Graph.PointDataCollection
        Dim curBgColor As Integer = -1
        Dim subItem As ListViewItem.ListViewSubItem
        Dim lel As Single

        ' BeginUpdate suspends repainting while the columns and all rows are rebuilt.
        lvwLogList.BeginUpdate()
        lvwLogList.Columns.Clear()
        lvwLogList.Items.Clear()

        ' Add column to list.
        lvwLogList.Columns.Add(g_ClsAppMessage.GetMessage("String121"), 40, HorizontalAlignment.Right)
        lvwLogList.Columns.Add(g_ClsAppMessage.GetMessage("String122"), 160, HorizontalAlignment.Left)
        For i = 1 To m_Graph.PointDatas.Count
            lvwLogList.Columns.Add(m_Graph.PointDatas(i - 1).Caption & "(" & m_Graph.PointDatas(i - 1).Unit & ")", 80, _
                HorizontalAlignment.Right)
        Next

        Try
            objOleDBCon = New OleDbCon(g_Setting.DataLocation, "YOUR_DB_PASSWORD", 1000, 10)

            ' rowIndex numbers only the rows actually shown, so it can differ from the array index
            ' i when samples are hidden.
            points = m_Graph.PointDatas
            rowIndex = 1
            For i = 0 To m_Graph.DataUBound
                ' With chkOnlyEvent checked, sample rows (type 0) are skipped and only event rows
                ' are listed.
                If Not (chkOnlyEvent.Checked And m_Graph.DataType(i) = 0) Then
                    lviItem = lvwLogList.Items.Add(CStr(rowIndex))
                    lviItem.SubItems.Add(Format(m_Graph.DataDate(i), "G"))

                    ' Highlights the row whose time equals the header's date text. Only the last
                    ' match is kept for selection, stored as a zero-based list index.
                    If m_LogType = 1 And m_Graph.DataDate(i) = CDate(lhdHeader.txtDateTime.Text) Then
                        lviItem.BackColor = Drawing.Color.Red
                        curBgColor = rowIndex - 1
                    End If

                    For j = 1 To m_Graph.PointDatas.Count
                        ' convert graph cls data to show value.
                        value = CSng(points(j - 1).DataY(i) / m_Graph.DataMagnification)

                        ' ListView ignores subitem BackColor while UseItemStyleForSubItems is
                        ' True. The OVER, FAIL and event colours therefore show only when this is
                        ' cleared.
                        If m_LogType = 0 Then
                            lviItem.UseItemStyleForSubItems = False
                        End If

                        ' For samples, the negative codes listed below are shown as fixed text or
                        ' colour instead of a number. Any other value is formatted with the
                        ' point's digit count.
                        If m_Graph.DataType(i) = 0 Then
                            Select Case value
                                Case -1
                                    lviItem.SubItems.Add("-----")
                                Case -2
                                    subItem = lviItem.SubItems.Add("OVER")
                                    subItem.BackColor = Drawing.Color.OrangeRed
                                Case -3
                                    subItem = lviItem.SubItems.Add("FAIL")
                                    subItem.BackColor = Drawing.Color.Gray
                                Case -118
                                    subItem = lviItem.SubItems.Add("-----")
                                Case -121
                                    subItem = lviItem.SubItems.Add("*****")
                                Case -101
                                    subItem = lviItem.SubItems.Add("-----")
                                Case Else
                                    lviItem.SubItems.Add(g_ClsOther.DigitToFormat2(value, points(j - 1).Digit))

                                    ' over hc limit value
                                    If points(j - 1).DataY(i) >= m_Graph.PointDatas(j - 1).DefMaxY _
                                        AndAlso m_Graph.PointDatas(j - 1).LEL <> 0.0! Then
                                        ' The HC panel appears when a raw scaled value reaches
                                        ' DefMaxY on a point with a nonzero LEL. It is never
                                        ' hidden again here.
                                        pnlHC.Visible = True
                                    End If
                            End Select
                        Else
                            ' In event rows, -1 marks a sensor not involved in that event. Other
                            ' values are event IDs, because the query put EVENT_ID in the value
                            ' column.
                            If value = -1 Then
                                lviItem.SubItems.Add("-----")
                            Else
                                ' One scalar query per event cell fetches the event's text from
                                ' M_EVENT by its ID.
                                sql = "SELECT EVENT"
                                sql &= " FROM M_EVENT"
                                sql &= " WHERE ID = " & CStr(value)
                                subItem = lviItem.SubItems.Add(objOleDBCon.SelectSqlScalar(sql))
                                ' Colours are chosen by event ID. IDs not listed keep the default
                                ' background.
                                Select Case CShort(value)
                                    Case 0
                                        subItem.BackColor = Drawing.Color.MediumSeaGreen
                                    Case 1
                                        subItem.BackColor = Drawing.Color.Orange
                                    Case 2
                                        subItem.BackColor = Drawing.Color.Red
                                    Case 3
                                        subItem.BackColor = Drawing.Color.Salmon
                                    Case 4
                                        subItem.BackColor = Drawing.Color.MediumPurple
                                    Case 5, 12
                                        subItem.BackColor = Drawing.Color.OrangeRed
                                    Case 6
                                        subItem.BackColor = Drawing.Color.Blue
                                    Case 7, 8, 9, 10, 11
                                        subItem.BackColor = Drawing.Color.Gray
                                    Case 16, 17, 18, _
                                         32, 33, 35, _
                                         36, 37, 39
                                        subItem.BackColor = Drawing.Color.Gray
                                End Select
                            End If
                        End If
                    Next
                    ' add index of global data range
                    lviItem.SubItems.Add(CStr(i))
                    rowIndex += 1
                End If
            Next

            ' convert gas unit from lel to vol.
            If rdoVOL.Checked Then
                For i = 1 To m_Graph.PointDatas.Count
                    lel = m_Graph.PointDatas(i - 1).LEL
                    If lel <> 0 Then
                        ' Only points with a nonzero LEL and unit "%LEL" are converted. The header
                        ' at column i + 1 is renamed to vol%.
                        If m_Graph.PointDatas(i - 1).Unit = "%LEL" Then
                            lvwLogList.Columns(i + 1).Text = m_Graph.PointDatas(i - 1).Caption & "(vol%)"
                            For j = 0 To lvwLogList.Items.Count - 1
                                lviItem = lvwLogList.Items(j)
                                ' if the item is HC item and in real data
                                If m_Graph.DataType(CInt(lviItem.SubItems(2 + m_Graph.PointDatas.Count).Text)) = _
                                    0 Then
                                    ' The data index saved in the trailing subitem tells whether
                                    ' the row is a sample. Only numeric sample cells are
                                    ' converted, so text such as OVER or "-----" stays as it is.
                                    If IsNumeric(lviItem.SubItems(i + 1).Text) Then
                                        lviItem.SubItems(i + 1).Text = _
                                            CStr(g_ClsConvertUnit.LEL2VOL(CSng(lviItem.SubItems(i + 1).Text), lel))
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
                lvwLogList.EndUpdate()
            End If

            indexUBound = lvwLogList.Columns.Count - 1
            For i = 0 To indexUBound
                ' A width of -2 makes WinForms size each column to fit its header.
                lvwLogList.Columns(i).Width = -2
            Next
            lvwLogList.EndUpdate()

            ' Selects the highlighted row found during filling, if one matched.
            If curBgColor > -1 Then
                lvwLogList.Items(curBgColor).Selected = True
            End If
        Finally
            If objOleDBCon IsNot Nothing Then
                objOleDBCon.Disconnect()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each repaint hands the paint Graphics and the picture box size to m_Graph, then redraws.
    ''' </summary>
    Private Sub picLogGraph_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles picLogGraph.Paint
        Dim errMsg As String

        Try
            m_Graph.Graphics = e.Graphics
            ' Height and Width are read late-bound from sender, which Option Strict Off permits.
            m_Graph.Height = CInt(sender.Height)
            m_Graph.Width = CInt(sender.Width)

            Try
                DrawGraph(False)
            Catch exOthers As Exception
                ' If drawing fails, the graph is hidden for good. The list takes the full width,
                ' and the graph option and all four scroll buttons are disabled.
                pnlList.Width = pnlListAndGraph.Width
                pnlGraph.Visible = False
                rdoGraph.Enabled = False
                btnLeftRight.Enabled = False
                btnRightLeft.Enabled = False
                btnUpDown.Enabled = False
                btnDownUp.Enabled = False
            End Try
        Catch exOthers As Exception
            ' Errors outside DrawGraph are logged with their stack trace and reported through
            ' Message000.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exOthers.Message & ControlChars.CrLf & exOthers.StackTrace)
            errMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(errMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region


End Class
