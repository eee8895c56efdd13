' Loads a trend graph's data by merging event-log rows from a database with fixed 24-byte sample
' records from a binary log file, ordered by time, into the form's m_Graph arrays. GetLogDataFile
' builds a per-point UNION ALL query over T_EVENTLOG and folds its rows into a temporary Graph. It
' then reads the file and interleaves both streams by date, storing each point's time offset,
' label, type and scaled Y values. m_Graph.PointDatas must already hold the points to plot, and
' m_LogType, m_LogID and m_LogSamID choose which events are read.
Option Strict Off
Option Explicit On

Imports System.IO
Imports VB = Microsoft.VisualBasic

Partial Public Class frmTrend
    Inherits System.Windows.Forms.Form

#Region "XbarR Graph"
    ''' <summary>
    ''' Returns True once at least one event or sample has been placed in m_Graph. Shows an error
    ''' message and returns False when the file at fpath is missing or nothing could be merged. On
    ''' success, DataDate, DataType, DataX, DataXLabel and each DataY are rebuilt from scratch.
    ''' </summary>
    Private Function GetLogDataFile(ByVal fpath As String) As Boolean
        Dim i, j, PrevPoint As Integer
        Dim PrevDate As Date
        Dim PrevType As Short
        Dim LogDataDate As Date
        Dim sizedata, ch As Integer
        Dim PrevTime As Int64 = 0
        Dim RecordCount As Integer
        Dim TmpIndex As Integer
        Dim rst As OleDb.OleDbDataReader
        Dim TmpGraph As CalibrationStation.General.Graph = New CalibrationStation.General.Graph

        Dim msg As String
        Dim value As String = ""
        Dim ivStart As Integer = 0
        Dim TmpCount As Integer = 0
        Dim dbCon As General.OleDbCon = Nothing

        Try
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            ' The connection is released in the outer Finally on every exit path, including the
            ' early False returns.
            dbCon = New General.OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)

            'Check view in Alarm Trend
            If Me.m_LogType = 1 And g_Setting.ViewEventInAlarmTrend = True Then
                ' Alarm logs with event viewing on use one SELECT per plotted point, each
                ' returning date, a constant TYPE of -1, EVENT_NO and then one column per point.
                ' Only the i-th of those columns holds EVENT_ID; for 3 points, the second SELECT
                ' yields -1, EVENT_ID, -1. Events are limited to the span between the first and
                ' last SAM_DATE of this sensor and sample in T_LOG.
                For i = 1 To Me.m_Graph.PointDatas.Count
                    If i > 1 Then
                        value = value & " UNION ALL ("
                    End If
                    value = value & " SELECT"
                    value = value & " TE.EVENT_DATE,"
                    value = value & dbCon.Val2SqlStr(-1)
                    value = value & " AS TYPE "
                    value = value & ",TE.EVENT_NO"
                    For j = 1 To i - 1
                        value = value & " ,-1"
                    Next
                    value = value & " ,TE.EVENT_ID"
                    For j = i + 1 To Me.m_Graph.PointDatas.Count
                        value = value & " ,-1"
                    Next
                    value = value & " FROM"
                    value = value & " T_EVENTLOG AS TE"
                    value = value & " WHERE"
                    ' SENSOR_NO = -1 matches events stored for no single sensor, so such events
                    ' appear in every point's SELECT.
                    value = value & " (TE.SENSOR_NO = " & Me.m_Graph.PointDatas(i - 1).SensorNo & " OR TE.SENSOR_NO = -1) "
                    value = value & " AND TE.ID = " & Me.m_LogID
                    value = value & " AND TE.TYPE = 0"
                    value = value & " AND TE.EVENT_DATE >= "
                    value = value & " (SELECT TOP 1 SAM_DATE FROM T_LOG"
                    value = value & " WHERE ID = " & Me.m_LogID
                    value = value & " AND SENSOR_NO = " & Me.m_Graph.PointDatas(i - 1).SensorNo
                    ' Single quotes are doubled so the sample ID stays inside its SQL string
                    ' literal.
                    value = value & " AND SAM_ID = '" & Replace(Me.m_LogSamID, "'", "''") & "'"
                    value = value & " ORDER BY SAM_DATE)"
                    value = value & " AND TE.EVENT_DATE <= "
                    value = value & " (SELECT TOP 1 SAM_DATE FROM T_LOG"
                    value = value & " WHERE ID = " & Me.m_LogID
                    value = value & " AND SENSOR_NO = " & Me.m_Graph.PointDatas(i - 1).SensorNo
                    value = value & " AND SAM_ID = '" & Replace(Me.m_LogSamID, "'", "''") & "'"
                    value = value & " ORDER BY SAM_DATE DESC)"
                    ' Closes the parenthesis opened after UNION ALL; the first SELECT has none.
                    If i > 1 Then
                        value = value & ")"
                    End If
                Next
                value = value & " ORDER BY EVENT_DATE, TYPE"

            ElseIf Me.m_LogType = 0 Then    'Auto Check

                ' Auto-check logs use the same column layout but pick events by SAM_ID with no
                ' date window, and also sort by EVENT_NO. Any other log type, or alarm logs with
                ' event viewing off, leave value empty so no events are read.
                For i = 1 To Me.m_Graph.PointDatas.Count
                    If i > 1 Then
                        value = value & " UNION ALL ("
                    End If
                    value = value & " SELECT"
                    value = value & " TE.EVENT_DATE,"
                    value = value & dbCon.Val2SqlStr(-1)
                    value = value & " AS TYPE "
                    value = value & ",TE.EVENT_NO"
                    For j = 1 To i - 1
                        value = value & " ,-1"
                    Next
                    value = value & " ,TE.EVENT_ID"
                    For j = i + 1 To Me.m_Graph.PointDatas.Count
                        value = value & " ,-1"
                    Next
                    value = value & " FROM"
                    value = value & " T_EVENTLOG AS TE"
                    value = value & " WHERE"
                    value = value & " (TE.SENSOR_NO = " & Me.m_Graph.PointDatas(i - 1).SensorNo & " OR TE.SENSOR_NO = -1) "
                    value = value & " AND TE.ID = " & Me.m_LogID
                    value = value & " AND SAM_ID = '" & Replace(Me.m_LogSamID, "'", "''") & "'"
                    If i > 1 Then
                        value = value & ")"
                    End If
                Next
                value = value & " ORDER BY EVENT_DATE, EVENT_NO, TYPE"

            End If
            TmpCount = 0
            If value <> "" Then
                ' TmpGraph gets one PointData per plotted point so its indices line up with
                ' m_Graph.PointDatas.
                For i = 1 To Me.m_Graph.PointDatas.Count
                    TmpGraph.PointDatas.Add(New CalibrationStation.General.Graph.PointData())
                Next
                ' PrevDate and PrevType hold the last row read so rows sharing a date and type can
                ' be folded together.
                PrevDate = Now
                PrevType = -1
                rst = dbCon.SelectSql(value)
                Do While rst.Read
                    ' Arrays grow in chunks of DATABUFF. Because ReDim takes an upper bound, a
                    ' chunk of 100 would give indices 0..100 at count 0 and 0..200 at count 100,
                    ' keeping a free slot ahead of TmpCount.
                    If TmpCount Mod DATABUFF = 0 Then
                        ReDim Preserve TmpGraph.DataDate(TmpCount + DATABUFF)
                        ReDim Preserve TmpGraph.DataType(TmpCount + DATABUFF)
                        ReDim Preserve TmpGraph.DataX(TmpCount + DATABUFF)
                        ReDim Preserve TmpGraph.DataXLabel(TmpCount + DATABUFF)
                        For i = 1 To TmpGraph.PointDatas.Count
                            ReDim Preserve TmpGraph.PointDatas(i - 1).DataY(TmpCount + DATABUFF)
                        Next
                    End If
                    ' A new entry starts when the date or type changes, or for type 0. Column 3
                    ' holds the first point and point i (1-based) reads column i + 2, all scaled
                    ' by DataMagnification.
                    If rst.GetValue(0) <> PrevDate Or rst.GetValue(1) <> PrevType Or rst.GetValue(1) = 0 Then
                        TmpGraph.DataDate(TmpCount) = rst.GetValue(0)
                        TmpGraph.DataType(TmpCount) = rst.GetValue(1)
                        TmpGraph.DataXLabel(TmpCount) = Format(rst.GetValue(0), "HH:mm:ss")
                        TmpGraph.PointDatas(0).DataY(TmpCount) = rst.GetValue(3) * m_Graph.DataMagnification
                        For i = 2 To TmpGraph.PointDatas.Count
                            TmpGraph.PointDatas(i - 1).DataY(TmpCount) = rst.GetValue(i + 2) * m_Graph.DataMagnification
                        Next
                        PrevPoint = TmpCount
                        TmpCount = TmpCount + 1
                    Else
                        ' For the same date and type, each column other than -1 is written into
                        ' the previous entry if that slot still holds -100. If any such slot is
                        ' already taken, the whole row is stored as a new entry instead.
                        Dim NotAddRecord As Boolean = False
                        For i = 0 To TmpGraph.PointDatas.Count - 1
                            If rst.GetValue(i + 3) <> -1 Then
                                If TmpGraph.PointDatas(i).DataY(PrevPoint) = -100 Then
                                    TmpGraph.PointDatas(i).DataY(PrevPoint) = rst.GetValue(i + 3) * m_Graph.DataMagnification
                                Else
                                    NotAddRecord = True
                                End If
                            End If
                        Next
                        If NotAddRecord = True Then
                            TmpGraph.DataDate(TmpCount) = rst.GetValue(0)
                            TmpGraph.DataType(TmpCount) = rst.GetValue(1)
                            TmpGraph.DataXLabel(TmpCount) = Format(rst.GetValue(0), "HH:mm:ss")
                            TmpGraph.PointDatas(0).DataY(TmpCount) = rst.GetValue(3) * m_Graph.DataMagnification
                            For i = 2 To TmpGraph.PointDatas.Count
                                TmpGraph.PointDatas(i - 1).DataY(TmpCount) = rst.GetValue(i + 2) * m_Graph.DataMagnification
                            Next
                            PrevPoint = TmpCount
                            TmpCount = TmpCount + 1
                        End If
                    End If
                    PrevDate = rst.GetValue(0)
                    PrevType = rst.GetValue(1)
                Loop
                rst.Close()
            End If

            ' TmpIndex walks the collected events during the merge below.
            TmpIndex = 0
            ' Sized to the event count here and resized again, without keeping contents, once the
            ' file's record count is known. These sizes stay in use when the file holds no whole
            ' record.
            If TmpCount > 0 Then
                ReDim Me.m_Graph.DataDate(TmpCount - 1)
                ReDim Me.m_Graph.DataType(TmpCount - 1)
                ReDim Me.m_Graph.DataX(TmpCount - 1)
                ReDim Me.m_Graph.DataXLabel(TmpCount - 1)
                For i = 1 To Me.m_Graph.PointDatas.Count
                    ReDim Me.m_Graph.PointDatas(i - 1).DataY(TmpCount - 1)
                Next
            End If

            'Try Open Log File
            If Dir(fpath, FileAttribute.Normal) = "" Then
                msg = g_ClsAppMessage.GetMessage("Message619")
                MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            Try
                ' FreeFile supplies an unused file number, and the inner Finally closes it
                ' whatever happens during the read.
                j = FreeFile()
                FileOpen(j, fpath, OpenMode.Binary, OpenAccess.Read)
                ' Each record is an 8-byte Date followed by four 4-byte Singles, one per channel.
                ' Integer division drops a trailing partial record, so a 100-byte file gives 4
                ' records.
                sizedata = LOF(j) \ 24
                If sizedata <> 0 Then
                    ' Leaves room for every event plus every file record, since the merge emits
                    ' each exactly once.
                    ReDim Me.m_Graph.DataDate(TmpCount + sizedata - 1)
                    ReDim Me.m_Graph.DataType(TmpCount + sizedata - 1)
                    ReDim Me.m_Graph.DataX(TmpCount + sizedata - 1)
                    ReDim Me.m_Graph.DataXLabel(TmpCount + sizedata - 1)
                    For i = 1 To Me.m_Graph.PointDatas.Count
                        ReDim Me.m_Graph.PointDatas(i - 1).DataY(TmpCount + sizedata - 1)
                    Next
                End If
                Dim TmpData(3) As Single
                RecordCount = 0
                ' While True, the next record must be read. While False, the loop keeps the held
                ' record and only emits events dated before it.
                Dim bNotSameTime As Boolean = True
                While RecordCount < sizedata
                    If bNotSameTime = True Then
                        ' Record number -1 reads at the current position, so records are consumed
                        ' in sequence.
                        FileGet(j, LogDataDate, -1)
                        For ch = 0 To 3
                            FileGet(j, TmpData(ch), -1)
                        Next ch
                        bNotSameTime = False

                        ' Raw values are remapped: 0 becomes -101 and -100 becomes 0, while other
                        ' values pass through.
                        For ch = 0 To 3
                            If TmpData(ch) = 0 Then
                                TmpData(ch) = -101
                            ElseIf TmpData(ch) = -100 Then
                                TmpData(ch) = 0
                            End If
                        Next

                    End If
                    ' An event dated at or before the held file record is emitted first, so on
                    ' equal times the event comes before the sample.
                    If TmpIndex < TmpCount Then
                        If DateTime.Compare(LogDataDate, TmpGraph.DataDate(TmpIndex)) >= 0 Then
                            If ivStart = 0 Then
                                ' DataX is the time since the first emitted point, in OA-date days
                                ' times 10^8. One second is about 1157 units, so a point 10 s
                                ' after the first gets about 11574. PrevTime keeps the first
                                ' point's scaled value as an Int64.
                                PrevTime = TmpGraph.DataDate(TmpIndex).ToOADate * (10 ^ 8)
                                Me.m_Graph.DataX(ivStart) = 0
                            Else
                                Me.m_Graph.DataX(ivStart) = TmpGraph.DataDate(TmpIndex).ToOADate * (10 ^ 8) - PrevTime
                            End If
                            Me.m_Graph.DataXLabel(ivStart) = Format(TmpGraph.DataDate(TmpIndex), "HH:mm:ss")
                            Me.m_Graph.DataDate(ivStart) = TmpGraph.DataDate(TmpIndex)
                            Me.m_Graph.DataType(ivStart) = TmpGraph.DataType(TmpIndex)
                            For ch = 0 To Me.m_Graph.PointDatas.Count - 1
                                Me.m_Graph.PointDatas(ch).DataY(ivStart) = TmpGraph.PointDatas(ch).DataY(TmpIndex)
                            Next
                            TmpIndex = TmpIndex + 1
                            ivStart = ivStart + 1
                        End If
                    End If
                    ' The file record is emitted when no events remain or the next event is not
                    ' earlier; otherwise the loop repeats with the same record. For events at
                    ' 10:00:05 and 10:00:09 and a record at 10:00:07, this emits 10:00:05, then
                    ' the record, then later 10:00:09.
                    If (TmpIndex < TmpCount AndAlso LogDataDate.CompareTo(TmpGraph.DataDate(TmpIndex)) <= 0) OrElse Not TmpIndex < TmpCount Then
                        If ivStart = 0 Then
                            PrevTime = LogDataDate.ToOADate * (10 ^ 8)
                            Me.m_Graph.DataX(ivStart) = 0
                        Else
                            Me.m_Graph.DataX(ivStart) = LogDataDate.ToOADate * (10 ^ 8) - PrevTime
                        End If
                        Me.m_Graph.DataXLabel(ivStart) = Format(LogDataDate, "HH:mm:ss")
                        Me.m_Graph.DataDate(ivStart) = LogDataDate
                        ' File samples are always typed 0.
                        Me.m_Graph.DataType(ivStart) = 0
                        For ch = 0 To Me.m_Graph.PointDatas.Count - 1
                            ' Each point takes the channel given by its SensorNo, so SensorNo must
                            ' be 1 to 4 to index TmpData.
                            Me.m_Graph.PointDatas(ch).DataY(ivStart) = TmpData(Me.m_Graph.PointDatas(ch).SensorNo - 1) * Me.m_Graph.DataMagnification
                        Next ch
                        bNotSameTime = True
                        RecordCount = RecordCount + 1
                        ivStart = ivStart + 1
                    End If
                End While
                ' Events dated after the last file record are appended in order.
                For i = TmpIndex To TmpCount - 1
                    If ivStart = 0 Then
                        PrevTime = TmpGraph.DataDate(i).ToOADate * (10 ^ 8)
                        Me.m_Graph.DataX(ivStart) = 0
                    Else
                        Me.m_Graph.DataX(ivStart) = TmpGraph.DataDate(i).ToOADate * (10 ^ 8) - PrevTime
                    End If
                    Me.m_Graph.DataXLabel(ivStart) = Format(TmpGraph.DataDate(i), "HH:mm:ss")
                    Me.m_Graph.DataDate(ivStart) = TmpGraph.DataDate(i)
                    Me.m_Graph.DataType(ivStart) = TmpGraph.DataType(i)
                    For ch = 0 To Me.m_Graph.PointDatas.Count - 1
                        Me.m_Graph.PointDatas(ch).DataY(ivStart) = TmpGraph.PointDatas(ch).DataY(i)
                    Next
                    ivStart = ivStart + 1
                Next
            Finally
                FileClose(j)
            End Try

            ' Nothing merged from either source counts as failure.
            If ivStart = 0 Then
                msg = g_ClsAppMessage.GetMessage("Message035")
                MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If


        Finally
            If Not dbCon Is Nothing Then
                dbCon.Disconnect()
            End If
        End Try
        Return True

    End Function

''' <summary>
''' Sequential layout keeps X then Y in declaration order, two 32-bit integers, for passing to
''' unmanaged code.
''' </summary>
<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
    Public Structure POINTAPI
        Dim X As Integer
        Dim Y As Integer
    End Structure

#End Region

End Class
