' Deletes the history records behind the node selected in the history tree, then removes related
' files and rebuilds the tree. The selected node's image index, and its parent's image index, pick
' one delete scope. The node's path supplies serial, station and user filters plus the year and
' month text. IDs matching those filters are read from T_DEVICE first, and every delete then runs
' in one transaction on one connection. Each T_LOG_HEAD delete is handed to getTrendFolder before
' it runs, and the file paths gathered that way are deleted only after commit. Finally the tree is
' rebuilt and the old path is re-selected as far as it still exists.
Option Strict Off
Option Explicit On 

Imports System.Data.OleDb
Imports CalibrationStation.General

Partial Public Class frmLog
	Inherits System.Windows.Forms.Form
	
    ''+
    ''--- Delete History Tree Nodes ---------------------------
    ''+
    Private Sub deleteHistoryTree()
        Dim b_Sql As Boolean
        Dim msg As String
        Dim Index As Integer
        Dim key As String
        Dim Level As Short
        Dim i As Integer
        Dim j As String
        Dim cnn As OleDbCon = Nothing
        Dim nNodes As TreeNodeCollection
        Dim sNode As String
        Dim NodePath As String
        Dim ParentNode As TreeNode
        Dim ImageIndex As Short
        Dim StartDate As Date
        Dim StopDate As Date
        Dim dr As OleDbDataReader
        Dim Prefix As String
        Dim TrendFolders() As String
        ' Holds the chosen delete scope: 1 deletes every table for the IDs, 2 deletes one category
        ' for the IDs, and 3 deletes one category for the IDs within one month. 4 deletes one
        ' category with no ID filter, 5 and 7 delete one category within one month with no ID
        ' filter, and 6 deletes every table within one month. It stays 0 when no case below
        ' matches, and then no delete branch runs.
        Dim DelFolder As Integer
        Dim NodeLevel As Integer
        Dim TrendFolder As String
        Dim TextNode As String
        Dim IDs As String
        Dim OpSql As String
        Dim MaxFld As Integer
        Dim IncludeSys As Boolean

        ' Starts as Nothing so that the file-removal loop after commit is skipped when no branch
        ' calls getTrendFolder.
        TrendFolders = Nothing

        ' The wait cursor is reset in the Finally block, so every early Exit Sub and every
        ' exception also restores it.
        Cursor.Current = Cursors.WaitCursor

        Try
            ' Requires a selected node. FullPath joins the node texts from the root with
            ' backslashes, and the later steps split this string on them.
            TrendFolder = tvwHistory.SelectedNode.FullPath
            ' The untouched full path is kept here, because TrendFolder is consumed segment by
            ' segment below and NodePath is needed to re-select the node after the refresh.
            NodePath = TrendFolder

            ImageIndex = tvwHistory.SelectedNode.ImageIndex
            ParentNode = tvwHistory.SelectedNode.Parent

            TextNode = ""

            ' TextNode must end up starting with the year and month. With rdbType checked it is
            ' the last path segment, or empty when there is no backslash. Otherwise it is
            ' everything before the last backslash, or the whole path at the root. For example,
            ' for path A\B\C it becomes C in the first case and A\B in the second.
            If rdbType.Checked = True Then
                If InStr(TrendFolder, "\") > 0 Then
                    TextNode = Mid(TrendFolder, InStrRev(TrendFolder, "\") + 1)
                End If
            Else
                If InStr(TrendFolder, "\") > 0 Then
                    TextNode = Mid(TrendFolder, 1, InStrRev(TrendFolder, "\") - 1)
                Else
                    TextNode = TrendFolder
                End If
            End If

            ' The scope comes from the node's own image index and, for some values, from its
            ' parent's. Image 16 reaches the category branches as ImageIndex - 5 = 11, and no
            ' inner Case handles 11, so no rows are deleted for it.
            Select Case ImageIndex
                Case 0, 1, 2, 3, 18
                    DelFolder = 1
                Case 4
                    If ParentNode Is Nothing Then
                        DelFolder = 6
                    Else
                        ' A month node (image 4) whose parent has image 5 to 9 or 16 gets scope 5
                        ' when that parent is a root node, and scope 3 when the parent sits deeper
                        ' in the tree. Any other parent image leaves DelFolder at 0.
                        Select Case ParentNode.ImageIndex - 5
                            Case 0, 1, 2, 3, 4, 11
                                If ParentNode.Parent Is Nothing Then
                                    DelFolder = 5
                                Else
                                    DelFolder = 3
                                End If
                        End Select
                    End If
                Case 5, 6, 7, 8, 9, 16
                    If ParentNode Is Nothing Then
                        DelFolder = 4
                    Else
                        ' A category node under a node with image 0 to 3 or 18 is filtered by the
                        ' IDs (scope 2). A category node under a month node (image 4) is filtered
                        ' by month only (scope 7).
                        Select Case ParentNode.ImageIndex
                            Case 0, 1, 2, 3, 18
                                DelFolder = 2
                            Case 4
                                DelFolder = 7
                        End Select
                    End If
            End Select

            ' b_Sql stays True while the path still has segments left for the next enabled filter.
            ' Once a filter consumes the last segment, the later filters are not added.
            b_Sql = True

            OpSql = ""
            ' Each enabled filter takes the next path segment in the fixed order serial, station,
            ' user. InStr is 1-based, so for S1\ST2\U3 it returns 3: Substring(0, 2) gives S1 and
            ' Mid(…, 4) leaves ST2\U3. Single quotes are doubled so the segment stays one SQL
            ' string literal.
            If chkSerialNo.Checked = True Then
                OpSql = "WHERE"

                If InStr(TrendFolder, "\") > 0 Then
                    OpSql = OpSql & " SERIAL_NO = '" & Replace(TrendFolder.Substring(0, InStr(TrendFolder, "\") - 1), "'", "''") & "'"
                    TrendFolder = Mid(TrendFolder, InStr(TrendFolder, "\") + 1)
                Else
                    OpSql = OpSql & " SERIAL_NO = '" & Replace(TrendFolder, "'", "''") & "'"
                    TrendFolder = ""
                    b_Sql = False
                End If
            End If

            ' Adds STATION only when its checkbox is set and a segment remains. It is joined with
            ' AND when an earlier filter exists, and opens the WHERE clause otherwise.
            If chkStationID.Checked = True And b_Sql = True Then
                If OpSql = "" Then
                    OpSql = "WHERE"
                Else
                    OpSql = OpSql & " AND"
                End If

                If InStr(TrendFolder, "\") > 0 Then
                    OpSql = OpSql & " STATION = '" & Replace(TrendFolder.Substring(0, InStr(TrendFolder, "\") - 1), "'", "''") & "'"
                    TrendFolder = Mid(TrendFolder, InStr(TrendFolder, "\") + 1)
                Else
                    OpSql = OpSql & " STATION = '" & Replace(TrendFolder, "'", "''") & "'"
                    TrendFolder = ""
                    b_Sql = False
                End If
            End If

            ' USER is the last possible filter, so consuming the final segment here does not need
            ' to clear b_Sql.
            If chkUserID.Checked = True And b_Sql = True Then
                If OpSql = "" Then
                    OpSql = "WHERE"
                Else
                    OpSql = OpSql & " AND"
                End If

                If InStr(TrendFolder, "\") > 0 Then
                    OpSql = OpSql & " USER = '" & Replace(TrendFolder.Substring(0, InStr(TrendFolder, "\") - 1), "'", "''") & "'"
                    TrendFolder = Mid(TrendFolder, InStr(TrendFolder, "\") + 1)
                Else
                    OpSql = OpSql & " USER = '" & Replace(TrendFolder, "'", "''") & "'"
                    TrendFolder = ""
                End If
            End If


            ' One connection serves the ID lookup, the transaction and every delete. The Finally
            ' block always disconnects it.
            cnn = New OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, LVM_HISTORY_LOGNO_COL)

            IDs = ""
            ' When no checkbox is set, OpSql is still empty, no lookup runs and IDs stays empty.
            If OpSql <> "" Then
                OpSql = "SELECT DISTINCT ID FROM T_DEVICE " & OpSql
                dr = cnn.SelectSql(OpSql)

                ' OpSql is reused as the list separator: it is empty before the first ID and a
                ' comma after it, so two rows 5 and 9 give IDs = 5,9. The values are inserted
                ' unquoted into the IN lists below.
                OpSql = ""
                Do While dr.Read
                    ' For scope 1 only, the delete is refused with an error when any matched ID is
                    ' found by g_Stations.ItemFromAddress(1).Devices.ItemByID. The check happens
                    ' before BeginTrans, so nothing has been changed when it exits. And does not
                    ' short-circuit, so ItemByID runs for every row even when the scope is not 1.
                    If Not g_Stations.ItemFromAddress(1).Devices.ItemByID(CStr(dr.GetValue(0))) Is Nothing And DelFolder = 1 Then
                        msg = g_ClsAppMessage.GetMessage("Message053")
                        MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                    IDs = IDs & OpSql & dr.GetValue(0)
                    OpSql = ","
                Loop

                dr.Close()
            End If

            ' Scopes 1 to 3 build ID IN (…) clauses, so an empty ID list stops the method here
            ' with a warning instead of producing an empty list. Scopes 4 to 7 never use IDs.
            If IDs = "" And (DelFolder = 1 Or DelFolder = 2 Or DelFolder = 3) Then
                msg = g_ClsAppMessage.GetMessage("Message594")
                MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' All the deletes of the chosen scope share this transaction and are committed
            ' together. The files are removed only after the commit.
            cnn.BeginTrans()
            ' Scope 1 deletes the IDs' rows from all seven tables. Unlike the category scopes, it
            ' does not keep T_CALLOG rows with CAL_NO = 0.
            If DelFolder = 1 Then

                OpSql = "DELETE"
                OpSql = OpSql & " FROM T_DEVICE"
                OpSql = OpSql & " WHERE ID IN (" & IDs & ")"
                cnn.ExecuteSql(OpSql)

                OpSql = "DELETE"
                OpSql = OpSql & " FROM T_SENSOR"
                OpSql = OpSql & " WHERE ID IN (" & IDs & ")"
                cnn.ExecuteSql(OpSql)

                OpSql = "DELETE"
                OpSql = OpSql & " FROM T_CALLOG"
                OpSql = OpSql & " WHERE ID IN (" & IDs & ")"
                cnn.ExecuteSql(OpSql)

                OpSql = "DELETE"
                OpSql = OpSql & " FROM T_TESTLOG"
                OpSql = OpSql & " WHERE ID IN (" & IDs & ")"
                cnn.ExecuteSql(OpSql)

                OpSql = "DELETE"
                OpSql = OpSql & " FROM T_LOG_HEAD"
                OpSql = OpSql & " WHERE ID IN (" & IDs & ")"
                ' getTrendFolder receives the exact DELETE text before it executes, while the
                ' matching T_LOG_HEAD rows still exist. It is the only code here that can fill
                ' TrendFolders.
                getTrendFolder(cnn, OpSql, TrendFolders)
                cnn.ExecuteSql(OpSql)

                OpSql = "DELETE"
                OpSql = OpSql & " FROM T_LOG"
                OpSql = OpSql & " WHERE ID IN (" & IDs & ")"
                cnn.ExecuteSql(OpSql)

                OpSql = "DELETE"
                OpSql = OpSql & " FROM T_EVENTLOG"
                OpSql = OpSql & " WHERE ID IN (" & IDs & ")"
                cnn.ExecuteSql(OpSql)
            ElseIf DelFolder = 2 Then

                ' The category is the selected node's own image index minus 5: 0 internal, 1
                ' alarm, 2 calibration, 3 test, 4 other. Alarm and internal rows are told apart by
                ' the AL or IV prefix of SAM_ID.
                Select Case ImageIndex - 5
                    Case 1 'alarm events
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_LOG_HEAD"
                        OpSql = OpSql & " WHERE ID IN (" & IDs & ") AND SAM_ID LIKE 'AL%'"
                        getTrendFolder(cnn, OpSql, TrendFolders)
                        cnn.ExecuteSql(OpSql)

                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_LOG"
                        OpSql = OpSql & " WHERE ID IN (" & IDs & ") AND SAM_ID LIKE 'AL%'"
                        cnn.ExecuteSql(OpSql)
                    Case 0 'internal events
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_LOG_HEAD"
                        OpSql = OpSql & " WHERE ID IN (" & IDs & ") AND SAM_ID LIKE 'IV%'"
                        getTrendFolder(cnn, OpSql, TrendFolders)
                        cnn.ExecuteSql(OpSql)

                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_LOG"
                        OpSql = OpSql & " WHERE ID IN (" & IDs & ") AND SAM_ID LIKE 'IV%'"
                        cnn.ExecuteSql(OpSql)
                    Case 2 'calibration
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_CALLOG"
                        ' Calibration deletes keep the rows whose CAL_NO is 0.
                        OpSql = OpSql & " WHERE ID IN (" & IDs & ") AND CAL_NO <> 0"
                        cnn.ExecuteSql(OpSql)
                    Case 3 'test events
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_TESTLOG"
                        OpSql = OpSql & " WHERE ID IN (" & IDs & ")"
                        cnn.ExecuteSql(OpSql)
                    Case 4 'other events
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_EVENTLOG"
                        OpSql = OpSql & " WHERE ID IN (" & IDs & ")"
                        cnn.ExecuteSql(OpSql)
                End Select
            ElseIf DelFolder = 3 Then

                ' For a month node the category comes from the parent's image index minus 5.
                ' TextNode supplies the month: characters 0 to 3 are read as the year and 5 to 6
                ' as the month, so the text must look like YYYY?MM…, or CInt or Substring throws.
                Select Case ParentNode.ImageIndex - 5
                    Case 1 'alarm events
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_LOG_HEAD"
                        OpSql = OpSql & " WHERE ID IN (" & IDs & ") AND SAM_ID LIKE 'AL%'"
                        ' The range is half-open, from the first day of the month up to the first
                        ' day of the next month. DateAdd rolls month 12 into January of the
                        ' following year. Format "s" gives the sortable yyyy-MM-ddTHH:mm:ss text,
                        ' which is cut to LVM_HISTORY_LOGNO_COL characters and wrapped in # as a
                        ' date literal.
                        OpSql = OpSql & " AND SAM_DATE >= #" & Format(New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        OpSql = OpSql & " AND SAM_DATE < #" & Format(DateAdd(DateInterval.Month, 1, New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1)), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        getTrendFolder(cnn, OpSql, TrendFolders)
                        cnn.ExecuteSql(OpSql)

                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_LOG"
                        ' T_LOG is matched by SAM_ID rather than by date: the prefix, then the
                        ' four year digits, then the two month digits exactly as they appear in
                        ' TextNode, so a leading zero in the month is kept.
                        OpSql = OpSql & " WHERE ID IN (" & IDs & ") AND SAM_ID LIKE 'AL" & TextNode.Substring(0, 4) & TextNode.Substring(5, 2) & "%'"
                        cnn.ExecuteSql(OpSql)
                    Case 0 'internal events
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_LOG_HEAD"
                        OpSql = OpSql & " WHERE ID IN (" & IDs & ") AND SAM_ID LIKE 'IV%'"
                        OpSql = OpSql & " AND SAM_DATE >= #" & Format(New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        OpSql = OpSql & " AND SAM_DATE < #" & Format(DateAdd(DateInterval.Month, 1, New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1)), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        getTrendFolder(cnn, OpSql, TrendFolders)
                        cnn.ExecuteSql(OpSql)

                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_LOG"
                        OpSql = OpSql & " WHERE ID IN (" & IDs & ") AND SAM_ID LIKE 'IV" & TextNode.Substring(0, 4) & TextNode.Substring(5, 2) & "%'"
                        cnn.ExecuteSql(OpSql)
                    Case 2 'calibration
                        ' Each calibration row is judged by one date only. Rows without
                        ' CAL_DATE_PC are filtered on CAL_DATE, and rows with it are filtered on
                        ' CAL_DATE_PC, in the next statement.
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_CALLOG"
                        OpSql = OpSql & " WHERE ID IN (" & IDs & ") AND CAL_NO <> 0"
                        OpSql = OpSql & " AND CAL_DATE >= #" & Format(New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        OpSql = OpSql & " AND CAL_DATE < #" & Format(DateAdd(DateInterval.Month, 1, New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1)), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        OpSql = OpSql & " AND CAL_DATE_PC IS NULL"
                        cnn.ExecuteSql(OpSql)

                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_CALLOG"
                        OpSql = OpSql & " WHERE ID IN (" & IDs & ") AND CAL_NO <> 0"
                        OpSql = OpSql & " AND CAL_DATE_PC >= #" & Format(New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        OpSql = OpSql & " AND CAL_DATE_PC < #" & Format(DateAdd(DateInterval.Month, 1, New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1)), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        OpSql = OpSql & " AND CAL_DATE_PC IS NOT NULL"
                        cnn.ExecuteSql(OpSql)
                    Case 3 'test events
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_TESTLOG"
                        OpSql = OpSql & " WHERE ID IN (" & IDs & ")"
                        OpSql = OpSql & " AND TEST_DATE >= #" & Format(New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        OpSql = OpSql & " AND TEST_DATE < #" & Format(DateAdd(DateInterval.Month, 1, New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1)), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        cnn.ExecuteSql(OpSql)
                    Case 4 'other events
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_EVENTLOG"
                        OpSql = OpSql & " WHERE ID IN (" & IDs & ")"
                        OpSql = OpSql & " AND EVENT_DATE >= #" & Format(New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        OpSql = OpSql & " AND EVENT_DATE < #" & Format(DateAdd(DateInterval.Month, 1, New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1)), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        cnn.ExecuteSql(OpSql)
                End Select
            ElseIf DelFolder = 4 Then

                ' Scope 4 applies no ID and no date filter. For test and other events it empties
                ' T_TESTLOG or T_EVENTLOG entirely.
                Select Case ImageIndex - 5
                    Case 1 'alarm events
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_LOG_HEAD"
                        OpSql = OpSql & " WHERE SAM_ID LIKE 'AL%'"
                        getTrendFolder(cnn, OpSql, TrendFolders)
                        cnn.ExecuteSql(OpSql)

                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_LOG"
                        OpSql = OpSql & " WHERE SAM_ID LIKE 'AL%'"
                        cnn.ExecuteSql(OpSql)
                    Case 0 'internal events
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_LOG_HEAD"
                        OpSql = OpSql & " WHERE SAM_ID LIKE 'IV%'"
                        getTrendFolder(cnn, OpSql, TrendFolders)
                        cnn.ExecuteSql(OpSql)

                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_LOG"
                        OpSql = OpSql & " WHERE SAM_ID LIKE 'IV%'"
                        cnn.ExecuteSql(OpSql)
                    Case 2 'calibration
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_CALLOG"
                        OpSql = OpSql & " WHERE CAL_NO <> 0"
                        cnn.ExecuteSql(OpSql)
                    Case 3 'test events
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_TESTLOG"
                        cnn.ExecuteSql(OpSql)
                    Case 4 'other events
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_EVENTLOG"
                        cnn.ExecuteSql(OpSql)
                End Select
            ElseIf DelFolder = 5 Or DelFolder = 7 Then

                ' Scope 5 is a month node under a root category node, so the category comes from
                ' the parent. Scope 7 is a category node under a month node, so it comes from the
                ' node itself.
                If DelFolder = 5 Then
                    NodeLevel = ParentNode.ImageIndex
                Else
                    NodeLevel = ImageIndex
                End If
                ' This repeats the month deletes of scope 3, but without the ID IN filter.
                Select Case NodeLevel - 5
                    Case 1 'alarm events
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_LOG_HEAD"
                        OpSql = OpSql & " WHERE SAM_ID LIKE 'AL%'"
                        OpSql = OpSql & " AND SAM_DATE >= #" & Format(New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        OpSql = OpSql & " AND SAM_DATE < #" & Format(DateAdd(DateInterval.Month, 1, New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1)), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        getTrendFolder(cnn, OpSql, TrendFolders)
                        cnn.ExecuteSql(OpSql)

                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_LOG"
                        OpSql = OpSql & " WHERE SAM_ID LIKE 'AL" & TextNode.Substring(0, 4) & TextNode.Substring(5, 2) & "%'"
                        cnn.ExecuteSql(OpSql)
                    Case 0 'internal events
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_LOG_HEAD"
                        OpSql = OpSql & " WHERE SAM_ID LIKE 'IV%'"
                        OpSql = OpSql & " AND SAM_DATE >= #" & Format(New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        OpSql = OpSql & " AND SAM_DATE < #" & Format(DateAdd(DateInterval.Month, 1, New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1)), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        getTrendFolder(cnn, OpSql, TrendFolders)
                        cnn.ExecuteSql(OpSql)

                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_LOG"
                        OpSql = OpSql & " WHERE SAM_ID LIKE 'IV" & TextNode.Substring(0, 4) & TextNode.Substring(5, 2) & "%'"
                        cnn.ExecuteSql(OpSql)
                    Case 2 'calibration
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_CALLOG"
                        OpSql = OpSql & " WHERE CAL_NO <> 0"
                        OpSql = OpSql & " AND CAL_DATE >= #" & Format(New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        OpSql = OpSql & " AND CAL_DATE < #" & Format(DateAdd(DateInterval.Month, 1, New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1)), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        OpSql = OpSql & " AND CAL_DATE_PC IS NULL"
                        cnn.ExecuteSql(OpSql)

                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_CALLOG"
                        OpSql = OpSql & " WHERE CAL_NO <> 0"
                        OpSql = OpSql & " AND CAL_DATE_PC >= #" & Format(New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        OpSql = OpSql & " AND CAL_DATE_PC < #" & Format(DateAdd(DateInterval.Month, 1, New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1)), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        OpSql = OpSql & " AND CAL_DATE_PC IS NOT NULL"
                        cnn.ExecuteSql(OpSql)
                    Case 3 'test events
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_TESTLOG"
                        OpSql = OpSql & " WHERE TEST_DATE >= #" & Format(New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        OpSql = OpSql & " AND TEST_DATE < #" & Format(DateAdd(DateInterval.Month, 1, New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1)), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        cnn.ExecuteSql(OpSql)
                    Case 4 'other events
                        OpSql = "DELETE"
                        OpSql = OpSql & " FROM T_EVENTLOG"
                        OpSql = OpSql & " WHERE EVENT_DATE >= #" & Format(New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        OpSql = OpSql & " AND EVENT_DATE < #" & Format(DateAdd(DateInterval.Month, 1, New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1)), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                        cnn.ExecuteSql(OpSql)
                End Select
            ElseIf DelFolder = 6 Then

                ' Scope 6 is a root month node, and every table except T_DEVICE and T_SENSOR loses
                ' that month's rows.
                OpSql = "DELETE"
                OpSql = OpSql & " FROM T_LOG_HEAD"
                OpSql = OpSql & " WHERE SAM_DATE >= #" & Format(New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                OpSql = OpSql & " AND SAM_DATE < #" & Format(DateAdd(DateInterval.Month, 1, New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1)), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                getTrendFolder(cnn, OpSql, TrendFolders)
                cnn.ExecuteSql(OpSql)

                OpSql = "DELETE"
                OpSql = OpSql & " FROM T_LOG"
                ' Each underscore matches exactly one character, so the two-character SAM_ID
                ' prefix of any category matches, followed by the year and month digits.
                OpSql = OpSql & " WHERE SAM_ID LIKE '__" & TextNode.Substring(0, 4) & TextNode.Substring(5, 2) & "%'"
                cnn.ExecuteSql(OpSql)

                OpSql = "DELETE"
                OpSql = OpSql & " FROM T_CALLOG"
                OpSql = OpSql & " WHERE CAL_NO <> 0"
                OpSql = OpSql & " AND CAL_DATE >= #" & Format(New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                OpSql = OpSql & " AND CAL_DATE < #" & Format(DateAdd(DateInterval.Month, 1, New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1)), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                OpSql = OpSql & " AND CAL_DATE_PC IS NULL"
                cnn.ExecuteSql(OpSql)

                OpSql = "DELETE"
                OpSql = OpSql & " FROM T_CALLOG"
                OpSql = OpSql & " WHERE CAL_NO <> 0"
                OpSql = OpSql & " AND CAL_DATE_PC >= #" & Format(New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                OpSql = OpSql & " AND CAL_DATE_PC < #" & Format(DateAdd(DateInterval.Month, 1, New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1)), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                OpSql = OpSql & " AND CAL_DATE_PC IS NOT NULL"
                cnn.ExecuteSql(OpSql)

                OpSql = "DELETE"
                OpSql = OpSql & " FROM T_TESTLOG"
                OpSql = OpSql & " WHERE TEST_DATE >= #" & Format(New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                OpSql = OpSql & " AND TEST_DATE < #" & Format(DateAdd(DateInterval.Month, 1, New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1)), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                cnn.ExecuteSql(OpSql)

                OpSql = "DELETE"
                OpSql = OpSql & " FROM T_EVENTLOG"
                OpSql = OpSql & " WHERE EVENT_DATE >= #" & Format(New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                OpSql = OpSql & " AND EVENT_DATE < #" & Format(DateAdd(DateInterval.Month, 1, New Date(CInt(TextNode.Substring(0, 4)), CInt(TextNode.Substring(5, 2)), 1)), "s").Substring(0, LVM_HISTORY_LOGNO_COL) & "#"
                cnn.ExecuteSql(OpSql)
            End If

            ' The files are removed only after a successful commit. An exception before this point
            ' skips both the commit and the file removal.
            cnn.CommitTrans()

            ' Dir returns an empty string for a missing file, so only files that still exist are
            ' passed to Kill.
            If Not TrendFolders Is Nothing Then
                For i = 0 To TrendFolders.GetUpperBound(0)
                    If Dir(TrendFolders(i)) <> "" Then
                        Kill(TrendFolders(i))
                    End If
                Next
            End If

            'Refresh the NODES
            m_DoNotExec = True
            ' m_DoNotExec is held True only for the duration of RefreshHistoryTree.
            RefreshHistoryTree()
            m_DoNotExec = False
            ' This walks the old path one segment at a time from the root. Each segment is found
            ' among the current level's nodes, then selected and expanded, and its children become
            ' the next level.
            nNodes = tvwHistory.Nodes
            Do
                If NodePath = "" Then
                    Exit Do
                ElseIf InStr(NodePath, "\") > 0 Then
                    ' For A\B\C, InStr gives 2, so sNode is A and Substring(2) leaves B\C. The
                    ' 1-based position equals the 0-based start just past the backslash.
                    sNode = NodePath.Substring(0, InStr(NodePath, "\") - 1)
                    NodePath = NodePath.Substring(InStr(NodePath, "\"))
                Else
                    sNode = NodePath
                    NodePath = ""
                End If
                Index = g_ClsOther.GetTreeViewNodeIndex(nNodes, sNode)
                ' A segment that no longer exists, typically the deleted node itself, clears the
                ' list view and stops the walk. The deepest surviving ancestor stays selected.
                If Index < 0 Then
                    lvwHistory.Clear()
                    Exit Do
                End If
                tvwHistory.SelectedNode = nNodes(Index)
                tvwHistory.SelectedNode.Expand()
                nNodes = tvwHistory.SelectedNode.Nodes
            Loop

            ' The success message is shown only after the commit, the file removal and the refresh
            ' have all completed without an exception.
            msg = g_ClsAppMessage.GetMessage("Message593")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Finally
            'Helps to prevent any lost of COM resources
            '(W95/98 only supports 2000 COM resources)
            If Not cnn Is Nothing Then
                ' Finally also runs on each Exit Sub above, so the early exits release the
                ' connection as well.
                cnn.Disconnect()
            End If
            Cursor.Current = Cursors.Default
        End Try
    End Sub

End Class
