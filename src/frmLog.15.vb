' Deletes history from the calibration log database for whatever the history tree and list
' currently select: either one logged record, or a group such as whole devices, one record type,
' one month, or one type within a month. The method reads the list's header text, the list row at
' m_lastSelectedIndex, and the selected tree node's path and image index. From these it derives a
' scope code, then builds SQL DELETE statements for that scope. All deletes run in one transaction
' on an OleDbCon. Trend file names are gathered through getTrendFolder before their header rows
' go, and the files themselves are removed only after the commit. Afterwards either the tree is
' rebuilt and the previous path reselected, or the list is refreshed and the detail pane cleared.
Option Explicit On

#Region " Imports "
Imports CalibrationStation.General
#End Region

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region " Private Methods - Other "
    '*******************************************************************************
    'Name:          deleteHistoryList
    'Inputs:        None
    'Returns:       None
    'Description:   Deletes all selected history entries from the database, deletes
    '               any selected trend files, and then refreshes the tree and list.
    '*******************************************************************************
    Private Sub deleteHistoryList()

        ' strSql starts empty because each filter block below tests for "" to decide between
        ' opening a WHERE clause and appending AND. If no filter applies it stays empty, and the
        ' device ID lookup is skipped.
        Dim strSql As String = ""
        Dim strSerial As String
        Dim strNodePath As String
        Dim strFromPath As String
        Dim i As Int32
        Dim intStation As Int32
        Dim oleDbCon As OleDbCon = Nothing
        Dim dateTest As Date
        Dim astrTrendFiles() As String
        Dim blnSingleRecord As Boolean
        Dim strMsg As String
        ' nNodeType keeps its default of 0 when none of the cases below assigns it. Since 0
        ' matches none of the group delete branches, the transaction then commits with no rows
        ' removed.
        Dim nNodeType As Int16
        Dim nNodeLevel As Int16
        Dim oSelectedNode As TreeNode
        Dim strName As String

        Dim blnUpdateTree As Boolean
        Dim strIDList As String
        Dim strSeparator As String
        Dim oTrendReader As OleDb.OleDbDataReader
        Dim strHeadSampleID As String
        ' nSelectedCal likewise stays 0 when the folder name matches none of the messages, and 0
        ' has no Case in the single-record delete.
        Dim nSelectedCal As Int32
        Dim oNodes As TreeNodeCollection
        Dim strNodeText As String
        Dim nListItemType As Int16
        Dim nTreeItemType As Int16
        Dim strSelectionName As String
        Dim nNodeImage As Int32
        Dim nNodeSubType As Int16
        Dim nNodeLevelIndex As Int32
        Dim nTemp1 As Short
        Dim nTemp2 As Short
        Dim iLoop1 As Int32
        Dim iLoop2 As Int32

        'Initialization
        strHeadSampleID = ""
        ' astrTrendFiles is only filled through getTrendFolder. Leaving it Nothing lets the file
        ' deletion after the commit be skipped when no T_LOG_HEAD delete ran.
        astrTrendFiles = Nothing

        'Set the cursor
        Cursor.Current = Cursors.WaitCursor

        ' There is no Catch. An exception leaves the method before CommitTrans, and the Finally
        ' block still disconnects and restores the cursor.
        Try

            'Check whether a single record is selected in the list
            If lvwHistory.Columns(0).Text = g_ClsAppMessage.GetMessage("String121") Then
                ' Single-record mode is recognised by the first column header equalling message
                ' String121. Column 9 holds the station ID, column 1 the serial, the log-number
                ' column the sample or event number, and column 5 the record date. The CType
                ' conversions throw if those texts are not an integer and a date.
                intStation = CType(lvwHistory.Items(m_lastSelectedIndex).SubItems(9).Text, Int32)
                strSerial = lvwHistory.Items(m_lastSelectedIndex).SubItems(1).Text
                strHeadSampleID = lvwHistory.Items(m_lastSelectedIndex).SubItems(LVM_HISTORY_LOGNO_COL).Text
                dateTest = CType(lvwHistory.Items(m_lastSelectedIndex).SubItems(5).Text, Date)
                blnSingleRecord = True
            Else
                blnSingleRecord = False
            End If

            'Store the filter paths
            If tvwHistory.SelectedNode Is Nothing Then
                strNodePath = ""
            Else
                ' The code below splits this path on "\", the default TreeView path separator, so
                ' every node text becomes one segment.
                strNodePath = tvwHistory.SelectedNode.FullPath
            End If
            strFromPath = strNodePath
            oSelectedNode = tvwHistory.SelectedNode
            ' The image index of the row at m_lastSelectedIndex is read in both modes, so that
            ' index must point at an existing row even for group deletes. The value drives the
            ' scope and table choice below.
            nTreeItemType = CType(lvwHistory.Items(m_lastSelectedIndex).ImageIndex, Int16)

            'Establish what we want to delete
            strName = ""
            If Not blnSingleRecord Then

                'Determine the type of node
                If rdbType.Checked Then
                    ' Branches 3, 5, 6 and 7 later parse strName as text with a four-digit year in
                    ' characters 0-3 and a two-digit month in characters 5-6. With rdbType checked
                    ' and a row of image 4, that text comes from the row; otherwise it comes from
                    ' the last path segment.
                    If nTreeItemType = 4 Then
                        strName = lvwHistory.Items(m_lastSelectedIndex).Text
                    Else
                        ' For "A\B\C" InStrRev returns 4 and Mid from 5 gives "C". With no
                        ' backslash InStrRev is 0 and Mid from 1 returns the whole path.
                        strName = Mid(strNodePath, InStrRev(strNodePath, "\") + 1)
                    End If
                Else
                    If InStr(strNodePath, "\") > 0 Then
                        ' Without rdbType the name is the path minus its last segment, so "A\B\C"
                        ' gives "A\B".
                        strName = Mid(strNodePath, 1, InStrRev(strNodePath, "\") - 1)
                    Else
                        strName = strNodePath
                    End If
                End If

                ' Combines the row image with the selected node image into the scope used by the
                ' delete branches. Row images 0-3 or 18 give 1 (whole devices). A row of image 4
                ' gives 6 with no node selected. Under a node of image 5-9 or 16 it gives 5 if
                ' that node is a root, and 3 if the node has a parent. A row of image 5-9 or 16
                ' gives 4 with no node selected, 2 under a node of image 0-3 or 18, and 7 under a
                ' node of image 4. Any other pairing leaves 0.
                Select Case nTreeItemType
                    Case 0 To 3, 18
                        nNodeType = 1
                    Case 4
                        If oSelectedNode Is Nothing Then
                            nNodeType = 6
                        Else
                            Select Case oSelectedNode.ImageIndex
                                Case 5 To 9, 16
                                    Dim PNode As TreeNode = oSelectedNode.Parent
                                    If PNode Is Nothing Then
                                        nNodeType = 5
                                    Else
                                        nNodeType = 3
                                    End If
                            End Select
                        End If
                    Case 5 To 9, 16
                        If oSelectedNode Is Nothing Then
                            nNodeType = 4
                        Else
                            Select Case oSelectedNode.ImageIndex
                                Case 0 To 3, 18
                                    nNodeType = 2
                                Case 4
                                    nNodeType = 7
                            End Select
                        End If
                End Select

                ' Stays True unless the station filter has to take its value from the row text;
                ' clearing it also keeps the user filter from being added.
                blnUpdateTree = True

                'Add the serial # filter
                If chkSerialNo.Checked Then
                    ' The filters consume strNodePath from the front, one segment each, in the
                    ' fixed order serial, station, user. The tree levels must therefore follow
                    ' that order for the enabled checkboxes. Single quotes are doubled so a value
                    ' containing one stays inside its SQL literal.
                    strSql = "WHERE"
                    If InStr(strNodePath, "\") > 0 Then
                        ' InStr is 1-based, so InStr - 1 is the 0-based length of the first
                        ' segment. For "S1\X", InStr is 3, Substring(0, 2) gives "S1", and Mid
                        ' from 4 leaves "X" for the next filter.
                        strSql &= " SERIAL_NO = '" & strNodePath.Substring(0, InStr(strNodePath, "\") - 1).Replace("'", "''") & "'"
                        strNodePath = Mid(strNodePath, InStr(strNodePath, "\") + 1)
                    Else
                        strSql &= " SERIAL_NO = '" & strNodePath.Replace("'", "''") & "'"
                        strNodePath = ""
                    End If
                End If

                'Add the station ID filter
                If chkStationID.Checked Then
                    ' The first active filter opens the clause with WHERE; each later one appends
                    ' AND.
                    If strSql = "" Then
                        strSql = "WHERE"
                    Else
                        strSql &= " AND"
                    End If

                    If InStr(strNodePath, "\") > 0 Then
                        strSql &= " STATION = '" & strNodePath.Substring(0, InStr(strNodePath, "\") - 1).Replace("'", "''") & "'"
                        strNodePath = Mid(strNodePath, InStr(strNodePath, "\") + 1)
                    Else
                        If strNodePath = "" Then
                            ' With the path already used up, the selected row's text supplies the
                            ' station value. blnUpdateTree is cleared so the user filter below is
                            ' not added.
                            strSql &= " STATION = '" & lvwHistory.Items(m_lastSelectedIndex).Text.Replace("'", "''") & "'"
                            blnUpdateTree = False
                        Else
                            strSql &= " STATION = '" & strNodePath.Replace("'", "''") & "'"
                            strNodePath = ""
                        End If
                    End If
                End If

                'Add the user filter
                If chkUserID.Checked And blnUpdateTree Then
                    If strSql = "" Then
                        strSql = "WHERE"
                    Else
                        strSql &= " AND"
                    End If

                    If InStr(strNodePath, "\") > 0 Then
                        strSql &= " USER = '" & strNodePath.Substring(0, InStr(strNodePath, "\") - 1).Replace("'", "''") & "'"
                        strNodePath = Mid(strNodePath, InStr(strNodePath, "\") + 1)
                    Else
                        If strNodePath = "" Then
                            ' Same fallback as for the station: with no path left, the row text is
                            ' used as the user value.
                            strSql &= " USER = '" & lvwHistory.Items(m_lastSelectedIndex).Text.Replace("'", "''") & "'"
                        Else
                            strSql &= " USER = '" & strNodePath.Replace("'", "''") & "'"
                            strNodePath = ""
                        End If
                    End If
                End If
            Else
                'Get the folder of the selected record in the tree path
                If rdbType.Checked Then
                    ' With rdbType checked the folder is the second-to-last segment. For "A\B\C",
                    ' InStrRev is 4, Substring(0, 3) gives "A\B", and Mid after its last backslash
                    ' gives "B".
                    strSelectionName = strNodePath.Substring(0, InStrRev(strNodePath, "\") - 1)
                    strSelectionName = Mid(strSelectionName, InStrRev(strSelectionName, "\") + 1)
                Else
                    ' InStrRev is 1-based, so used as a 0-based start it lands just after the last
                    ' backslash: "A\B\C" gives Substring(4) = "C".
                    strSelectionName = strNodePath.Substring(InStrRev(strNodePath, "\"))
                End If

                'Determine the type of record we will try to delete
                Select Case strSelectionName
                    ' The folder name is compared with localized message strings in order, and the
                    ' first match sets the record kind. The single-record Select then handles 1
                    ' and 4 as sample header and data, 2 as calibration, 6 as test and 3 as event.
                    ' A value of 5 has no branch there, so it deletes nothing.
                    Case g_ClsAppMessage.GetMessage("String061")
                        nSelectedCal = 4
                    Case g_ClsAppMessage.GetMessage("String062")
                        nSelectedCal = 1
                    Case g_ClsAppMessage.GetMessage("String063")
                        nSelectedCal = 2
                    Case g_ClsAppMessage.GetMessage("String064")
                        nSelectedCal = 6
                    Case g_ClsAppMessage.GetMessage("String065")
                        nSelectedCal = 3
                    Case g_ClsAppMessage.GetMessage("String066")
                        nSelectedCal = 5
                End Select
            End If

            'Open the database and start a transaction
            oleDbCon = New OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, LVM_HISTORY_LOGNO_COL)
            ' One transaction spans every DELETE below. Nothing is committed when an exception or
            ' the open-station check leaves the method before CommitTrans.
            oleDbCon.BeginTrans()

            'If deleting a group..
            If Not blnSingleRecord Then

                'Create a list of comma-seperated IDs so we can use the SQL IN construct.
                strIDList = ""

                'If there are filters...
                If Not strSql = "" Then

                    'Get the list of device IDs that match the filters
                    strSql = "SELECT DISTINCT ID FROM T_DEVICE " & strSql
                    ' SELECT DISTINCT turns the serial, station and user conditions into device
                    ' IDs. Every later per-device delete can then use ID IN (...) instead of
                    ' repeating those conditions on each table.
                    oTrendReader = oleDbCon.SelectSql(strSql)
                    strSeparator = ""
                    While oTrendReader.Read
                        ' For whole-device deletes (scope 1), each matched ID is looked up among
                        ' the devices of the station at address 1. If any is found, Message053 is
                        ' shown and the method returns before any DELETE runs. VB's And evaluates
                        ' the lookup for every scope, but only scope 1 acts on it.
                        If Not g_Stations.ItemFromAddress(1).Devices.ItemByID(oTrendReader.GetValue(0)) Is Nothing _
                            And nNodeType = 1 Then
                            'Abort if any of the selected items are currently in a station that is open.
                            strMsg = g_ClsAppMessage.GetMessage("Message053")
                            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        Else
                            ' IDs are joined with commas and no quotes, the separator being empty
                            ' before the first, so the IN list holds them as bare values.
                            strIDList &= strSeparator & oTrendReader.GetValue(0)
                            strSeparator = ","
                        End If
                    End While
                    oTrendReader.Close()
                End If

                ' Scope 1 removes the devices' rows from every listed table, the T_DEVICE rows
                ' included.
                If nNodeType = 1 Then

                    'Delete the stations
                    strSql = "DELETE"
                    strSql &= " FROM T_DEVICE"
                    strSql &= " WHERE ID IN (" & strIDList & ")"
                    oleDbCon.ExecuteSql(strSql)

                    'Delete the sensors
                    strSql = "DELETE"
                    strSql &= " FROM T_SENSOR"
                    strSql &= " WHERE ID IN (" & strIDList & ")"
                    oleDbCon.ExecuteSql(strSql)

                    'Delete the calibration log
                    strSql = "DELETE"
                    strSql &= " FROM T_CALLOG"
                    strSql &= " WHERE ID IN (" & strIDList & ")"
                    oleDbCon.ExecuteSql(strSql)

                    'Delete the test log
                    strSql = "DELETE"
                    strSql &= " FROM T_TESTLOG"
                    strSql &= " WHERE ID IN (" & strIDList & ")"
                    oleDbCon.ExecuteSql(strSql)

                    'Delete the trend file name from T_LOG_HEAD
                    strSql = "DELETE"
                    strSql &= " FROM T_LOG_HEAD"
                    strSql &= " WHERE ID IN (" & strIDList & ")"
                    ' getTrendFolder receives the same DELETE text and astrTrendFiles before
                    ' ExecuteSql, while the header rows still exist. Every T_LOG_HEAD delete below
                    ' keeps this order.
                    getTrendFolder(oleDbCon, strSql, astrTrendFiles)
                    oleDbCon.ExecuteSql(strSql)

                    'Delete the data log
                    strSql = "DELETE"
                    strSql &= " FROM T_LOG"
                    strSql &= " WHERE ID IN (" & strIDList & ")"
                    oleDbCon.ExecuteSql(strSql)

                    'Delete the event log for this device
                    strSql = "DELETE"
                    strSql &= " FROM T_EVENTLOG"
                    strSql &= " WHERE ID IN (" & strIDList & ")"
                    oleDbCon.ExecuteSql(strSql)

                ElseIf nNodeType = 2 Then

                    ' The row image minus 5 picks the table. 0 is IV samples and 1 is AL samples,
                    ' told apart by the first two letters of SAM_ID. 2 is calibration rows with
                    ' nonzero CAL_NO, 3 the test log, and 4 the event log. Image 16 gives 11 and
                    ' matches no case.
                    Select Case nTreeItemType - 5
                        Case 1
                            strSql = "DELETE"
                            strSql &= " FROM T_LOG_HEAD"
                            strSql &= " WHERE ID IN (" & strIDList & ") AND SAM_ID LIKE 'AL%'"
                            getTrendFolder(oleDbCon, strSql, astrTrendFiles)
                            oleDbCon.ExecuteSql(strSql)

                            'Delete the data log
                            strSql = "DELETE"
                            strSql &= " FROM T_LOG"
                            strSql &= " WHERE ID IN (" & strIDList & ") AND SAM_ID LIKE 'AL%'"
                            oleDbCon.ExecuteSql(strSql)

                        Case 0
                            strSql = "DELETE"
                            strSql &= " FROM T_LOG_HEAD"
                            strSql &= " WHERE ID IN (" & strIDList & ") AND SAM_ID LIKE 'IV%'"
                            getTrendFolder(oleDbCon, strSql, astrTrendFiles)
                            oleDbCon.ExecuteSql(strSql)

                            'Delete the data log
                            strSql = "DELETE"
                            strSql &= " FROM T_LOG"
                            strSql &= " WHERE ID IN (" & strIDList & ") AND SAM_ID LIKE 'IV%'"
                            oleDbCon.ExecuteSql(strSql)

                        Case 2
                            'Delete the user calibration log
                            strSql = "DELETE"
                            strSql &= " FROM T_CALLOG"
                            strSql &= " WHERE ID IN (" & strIDList & ") AND CAL_NO <> 0"
                            oleDbCon.ExecuteSql(strSql)

                        Case 3
                            'Delete the test log
                            strSql = "DELETE"
                            strSql &= " FROM T_TESTLOG"
                            strSql &= " WHERE ID IN (" & strIDList & ")"
                            oleDbCon.ExecuteSql(strSql)

                        Case 4
                            'Delete the event log for this instrument
                            strSql = "DELETE"
                            strSql &= " FROM T_EVENTLOG"
                            strSql &= " WHERE ID IN (" & strIDList & ")"
                            oleDbCon.ExecuteSql(strSql)
                    End Select

                ElseIf nNodeType = 3 Then

                    ' Same table choice as scope 2, but keyed on the selected tree node's image,
                    ' because in this scope the row has image 4 and the type comes from the node.
                    Select Case oSelectedNode.ImageIndex - 5
                        Case 1
                            strSql = "DELETE"
                            strSql &= " FROM T_LOG_HEAD"
                            strSql &= " WHERE ID IN (" & strIDList & ") AND SAM_ID LIKE 'AL%'"
                            ' Year from strName characters 0-3 and month from characters 5-6 build
                            ' the first day of that month. The range runs from that day
                            ' (inclusive) to the first of the next month (exclusive) via
                            ' AddMonths(1), so a December name rolls into January of the following
                            ' year. Format "s" gives yyyy-MM-ddTHH:mm:ss, 19 characters, placed
                            ' between # delimiters as a date literal.
                            strSql &= " AND SAM_DATE >= #" & Format(New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1), "s").Substring(0, 19) & "# AND SAM_DATE < #" & Format((New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1).AddMonths(1)), "s").Substring(0, 19) & "#"
                            getTrendFolder(oleDbCon, strSql, astrTrendFiles)
                            oleDbCon.ExecuteSql(strSql)

                            'Delete the data log
                            strSql = "DELETE"
                            strSql &= " FROM T_LOG"
                            ' T_LOG is matched by SAM_ID rather than a date column. For year text
                            ' YYYY and month text MM the pattern is 'ALYYYYMM%', so the sample IDs
                            ' carry prefix, year and month.
                            strSql &= " WHERE ID IN (" & strIDList & ") AND SAM_ID LIKE 'AL" & strName.Substring(0, 4) & strName.Substring(5, 2) & "%'"
                            oleDbCon.ExecuteSql(strSql)

                        Case 0
                            strSql = "DELETE"
                            strSql &= " FROM T_LOG_HEAD"
                            strSql &= " WHERE ID IN (" & strIDList & ") AND SAM_ID LIKE 'IV%'"
                            strSql &= " AND SAM_DATE >= #" & Format(New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1), "s").Substring(0, 19) & "# AND SAM_DATE < #" & Format((New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1).AddMonths(1)), "s").Substring(0, 19) & "#"
                            getTrendFolder(oleDbCon, strSql, astrTrendFiles)
                            oleDbCon.ExecuteSql(strSql)

                            'Delete the data log
                            strSql = "DELETE"
                            strSql &= " FROM T_LOG"
                            strSql &= " WHERE ID IN (" & strIDList & ") AND SAM_ID LIKE 'IV" & strName.Substring(0, 4) & strName.Substring(5, 2) & "%'"
                            oleDbCon.ExecuteSql(strSql)

                        Case 2
                            'Delete the user calibration log
                            strSql = "DELETE"
                            strSql &= " FROM T_CALLOG"
                            strSql &= " WHERE ID IN (" & strIDList & ") AND CAL_NO <> 0"
                            ' Calibration rows are split by CAL_DATE_PC. Rows without a PC date
                            ' are matched on CAL_DATE in the first statement, and rows with one on
                            ' CAL_DATE_PC in the second, so each row is judged by exactly one
                            ' date.
                            strSql &= " AND CAL_DATE >= #" & Format(New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1), "s").Substring(0, 19) & "# AND CAL_DATE < #" & Format((New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1).AddMonths(1)), "s").Substring(0, 19) & "#"
                            strSql &= " AND CAL_DATE_PC IS NULL"
                            oleDbCon.ExecuteSql(strSql)

                            'Delete the system calibration log
                            strSql = "DELETE"
                            strSql &= " FROM T_CALLOG"
                            strSql &= " WHERE ID IN (" & strIDList & ") AND CAL_NO <> 0"
                            strSql &= " AND CAL_DATE_PC >= #" & Format(New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1), "s").Substring(0, 19) & "# AND CAL_DATE_PC < #" & Format((New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1).AddMonths(1)), "s").Substring(0, 19) & "#"
                            strSql &= " AND CAL_DATE_PC IS NOT NULL"
                            oleDbCon.ExecuteSql(strSql)

                        Case 3
                            'Delete the test log
                            strSql = "DELETE"
                            strSql &= " FROM T_TESTLOG"
                            strSql &= " WHERE ID IN (" & strIDList & ")"
                            ' The test and event log cases use the same month range as the other
                            ' tables, applied to TEST_DATE or EVENT_DATE.
                            strSql &= " AND TEST_DATE >= #" & Format(New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1), "s").Substring(0, 19) & "# AND TEST_DATE < #" & Format((New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1).AddMonths(1)), "s").Substring(0, 19) & "#"
                            oleDbCon.ExecuteSql(strSql)

                        Case 4
                            'Delete the event log for this instrument
                            strSql = "DELETE"
                            strSql &= " FROM T_EVENTLOG"
                            strSql &= " WHERE ID IN (" & strIDList & ")"
                            strSql &= " AND EVENT_DATE >= #" & Format(New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1), "s").Substring(0, 19) & "# AND EVENT_DATE < #" & Format((New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1).AddMonths(1)), "s").Substring(0, 19) & "#"
                            oleDbCon.ExecuteSql(strSql)
                    End Select

                ElseIf nNodeType = 4 Then

                    'Delete everything of the selected type
                    Select Case nTreeItemType - 5
                        Case 1
                            strSql = "DELETE"
                            strSql &= " FROM T_LOG_HEAD"
                            strSql &= " WHERE SAM_ID LIKE 'AL%'"
                            getTrendFolder(oleDbCon, strSql, astrTrendFiles)
                            oleDbCon.ExecuteSql(strSql)

                            'Delete the data log
                            strSql = "DELETE"
                            strSql &= " FROM T_LOG"
                            strSql &= " WHERE SAM_ID LIKE 'AL%'"
                            oleDbCon.ExecuteSql(strSql)

                        Case 0
                            strSql = "DELETE"
                            strSql &= " FROM T_LOG_HEAD"
                            strSql &= " WHERE SAM_ID LIKE 'IV%'"
                            getTrendFolder(oleDbCon, strSql, astrTrendFiles)
                            oleDbCon.ExecuteSql(strSql)

                            'Delete the data log
                            strSql = "DELETE"
                            strSql &= " FROM T_LOG"
                            strSql &= " WHERE SAM_ID LIKE 'IV%'"
                            oleDbCon.ExecuteSql(strSql)

                        Case 2
                            'Delete the calibration log (cal mode)
                            strSql = "DELETE"
                            strSql &= " FROM T_CALLOG"
                            strSql &= " WHERE CAL_NO <> 0"
                            oleDbCon.ExecuteSql(strSql)

                        Case 3
                            'Delete the test log
                            strSql = "DELETE"
                            strSql &= " FROM T_TESTLOG"
                            oleDbCon.ExecuteSql(strSql)

                        Case 4
                            'Delete the event log
                            strSql = "DELETE"
                            strSql &= " FROM T_EVENTLOG"
                            oleDbCon.ExecuteSql(strSql)
                    End Select

                ElseIf nNodeType = 5 Or nNodeType = 7 Then

                    'Delete everything of the selected type for a specific month
                    If nNodeType = 5 Then
                        ' In scope 5 the record type is the selected node's image; in scope 7 it
                        ' is the row's image, since month and type sit at opposite levels in the
                        ' two cases.
                        nNodeSubType = CType(oSelectedNode.ImageIndex, Int16)
                    Else
                        nNodeSubType = nTreeItemType
                    End If

                    ' Same table choice and month range as scope 3, without the ID list, so
                    ' matching rows of every device go.
                    Select Case nNodeSubType - 5
                        Case 1
                            strSql = "DELETE"
                            strSql &= " FROM T_LOG_HEAD"
                            strSql &= " WHERE SAM_ID LIKE 'AL%'"
                            strSql &= " AND SAM_DATE >= #" & Format(New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1), "s").Substring(0, 19) & "# AND SAM_DATE < #" & Format((New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1).AddMonths(1)), "s").Substring(0, 19) & "#"
                            getTrendFolder(oleDbCon, strSql, astrTrendFiles)
                            oleDbCon.ExecuteSql(strSql)

                            'Delete the data log
                            strSql = "DELETE"
                            strSql &= " FROM T_LOG"
                            strSql &= " WHERE SAM_ID LIKE 'AL" & strName.Substring(0, 4) & strName.Substring(5, 2) & "%'"
                            oleDbCon.ExecuteSql(strSql)

                        Case 0
                            strSql = "DELETE"
                            strSql &= " FROM T_LOG_HEAD"
                            strSql &= " WHERE SAM_ID LIKE 'IV%'"
                            strSql &= " AND SAM_DATE >= #" & Format(New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1), "s").Substring(0, 19) & "# AND SAM_DATE < #" & Format((New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1).AddMonths(1)), "s").Substring(0, 19) & "#"
                            getTrendFolder(oleDbCon, strSql, astrTrendFiles)
                            oleDbCon.ExecuteSql(strSql)

                            'Delete the data log
                            strSql = "DELETE"
                            strSql &= " FROM T_LOG"
                            strSql &= " WHERE SAM_ID LIKE 'IV" & strName.Substring(0, 4) & strName.Substring(5, 2) & "%'"
                            oleDbCon.ExecuteSql(strSql)

                        Case 2
                            'Delete the user calibration log
                            strSql = "DELETE"
                            strSql &= " FROM T_CALLOG"
                            strSql &= " WHERE CAL_NO <> 0"
                            strSql &= " AND CAL_DATE >= #" & Format(New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1), "s").Substring(0, 19) & "# AND CAL_DATE < #" & Format((New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1).AddMonths(1)), "s").Substring(0, 19) & "#"
                            strSql &= " AND CAL_DATE_PC IS NULL"
                            oleDbCon.ExecuteSql(strSql)

                            'Delete the system calibration log
                            strSql = "DELETE"
                            strSql &= " FROM T_CALLOG"
                            strSql &= " WHERE CAL_NO <> 0"
                            strSql &= " AND CAL_DATE_PC >= #" & Format(New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1), "s").Substring(0, 19) & "# AND CAL_DATE_PC < #" & Format((New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1).AddMonths(1)), "s").Substring(0, 19) & "#"
                            strSql &= " AND CAL_DATE_PC IS NOT NULL"
                            oleDbCon.ExecuteSql(strSql)

                        Case 3
                            'Delete the test log
                            strSql = "DELETE"
                            strSql &= " FROM T_TESTLOG"
                            strSql &= " WHERE TEST_DATE >= #" & Format(New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1), "s").Substring(0, 19) & "# AND TEST_DATE < #" & Format((New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1).AddMonths(1)), "s").Substring(0, 19) & "#"
                            oleDbCon.ExecuteSql(strSql)

                        Case 4
                            'Delete the event log for this instrument
                            strSql = "DELETE"
                            strSql &= " FROM T_EVENTLOG"
                            strSql &= " WHERE EVENT_DATE >= #" & Format(New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1), "s").Substring(0, 19) & "# AND EVENT_DATE < #" & Format((New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1).AddMonths(1)), "s").Substring(0, 19) & "#"
                            oleDbCon.ExecuteSql(strSql)
                    End Select

                ElseIf nNodeType = 6 Then

                    'Delete everything for a specific month
                    'Delete the trendfile
                    strSql = "DELETE"
                    strSql &= " FROM T_LOG_HEAD"
                    ' Sample header rows of both prefixes are matched by SAM_DATE alone for the
                    ' month.
                    strSql &= " WHERE SAM_DATE >= #" & Format(New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1), "s").Substring(0, 19) & "# AND SAM_DATE < #" & Format((New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1).AddMonths(1)), "s").Substring(0, 19) & "#"
                    getTrendFolder(oleDbCon, strSql, astrTrendFiles)
                    oleDbCon.ExecuteSql(strSql)

                    'Delete the data log
                    strSql = "DELETE"
                    strSql &= " FROM T_LOG"
                    ' "__" is two single-character wildcards, so both AL and IV sample IDs of that
                    ' year and month match.
                    strSql &= " WHERE SAM_ID LIKE '__" & strName.Substring(0, 4) & strName.Substring(5, 2) & "%'"
                    oleDbCon.ExecuteSql(strSql)

                    'Delete the user calibration log
                    strSql = "DELETE"
                    strSql &= " FROM T_CALLOG"
                    ' Both calibration statements repeat the CAL_DATE and CAL_DATE_PC split, now
                    ' for every device.
                    strSql &= " WHERE CAL_NO <> 0"
                    strSql &= " AND CAL_DATE >= #" & Format(New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1), "s").Substring(0, 19) & "# AND CAL_DATE < #" & Format((New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1).AddMonths(1)), "s").Substring(0, 19) & "#"
                    strSql &= " AND CAL_DATE_PC IS NULL"
                    oleDbCon.ExecuteSql(strSql)

                    'Delete the system calibration log
                    strSql = "DELETE"
                    strSql &= " FROM T_CALLOG"
                    strSql &= " WHERE CAL_NO <> 0"
                    strSql &= " AND CAL_DATE_PC >= #" & Format(New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1), "s").Substring(0, 19) & "# AND CAL_DATE_PC < #" & Format((New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1).AddMonths(1)), "s").Substring(0, 19) & "#"
                    strSql &= " AND CAL_DATE_PC IS NOT NULL"
                    oleDbCon.ExecuteSql(strSql)

                    'Delete the test log
                    strSql = "DELETE"
                    strSql &= " FROM T_TESTLOG"
                    strSql &= " WHERE TEST_DATE >= #" & Format(New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1), "s").Substring(0, 19) & "# AND TEST_DATE < #" & Format((New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1).AddMonths(1)), "s").Substring(0, 19) & "#"
                    oleDbCon.ExecuteSql(strSql)

                    'Delete the event log
                    strSql = "DELETE"
                    strSql &= " FROM T_EVENTLOG"
                    strSql &= " WHERE EVENT_DATE >= #" & Format(New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1), "s").Substring(0, 19) & "# AND EVENT_DATE < #" & Format((New Date(CType(strName.Substring(0, 4), Int32), CType(strName.Substring(5, 2), Int32), 1).AddMonths(1)), "s").Substring(0, 19) & "#"
                    oleDbCon.ExecuteSql(strSql)

                End If
            Else
                'Delete the single selected record
                Select Case nSelectedCal
                    Case 1, 4
                        strSql = "DELETE "
                        strSql &= " FROM T_LOG_HEAD "
                        ' Header and data rows are matched by the row's station ID and its exact
                        ' sample ID, so only that one log goes.
                        strSql &= " WHERE ID = " & intStation
                        strSql &= " AND SAM_ID = '" & strHeadSampleID.Replace("'", "''") & "'"
                        getTrendFolder(oleDbCon, strSql, astrTrendFiles)
                        oleDbCon.ExecuteSql(strSql)

                        'Delete the data log
                        strSql = "DELETE "
                        strSql &= " FROM T_LOG "
                        strSql &= " WHERE ID = " & intStation
                        strSql &= " AND SAM_ID = '" & strHeadSampleID.Replace("'", "''") & "'"
                        oleDbCon.ExecuteSql(strSql)

                    Case 2
                        'Delete the user calibration log
                        strSql = "DELETE"
                        strSql &= " FROM T_CALLOG"
                        strSql &= " WHERE ID = " & intStation
                        ' The row date is written with format "s" and its T replaced by a space,
                        ' giving yyyy-MM-dd HH:mm:ss. The match is therefore exact to the second.
                        strSql &= " AND CAL_DATE = #" & Format(dateTest, "s").Replace("T", " ") & "#"
                        oleDbCon.ExecuteSql(strSql)

                        'Delete the system calibration log
                        strSql = "DELETE"
                        ' Both statements run with the same date, one against CAL_DATE and one
                        ' against CAL_DATE_PC, so the record is removed whichever column holds the
                        ' listed date.
                        strSql &= " FROM T_CALLOG"
                        strSql &= " WHERE ID = " & intStation
                        strSql &= " AND CAL_DATE_PC = #" & Format(dateTest, "s").Replace("T", " ") & "#"
                        oleDbCon.ExecuteSql(strSql)

                    Case 6
                        'Delete the test log
                        strSql = "DELETE"
                        strSql &= " FROM T_TESTLOG"
                        strSql &= " WHERE ID = " & intStation
                        strSql &= " AND TEST_DATE = #" & Format(dateTest, "s").Replace("T", " ") & "#"
                        oleDbCon.ExecuteSql(strSql)

                    Case 3
                        'Delete the event log
                        strSql = "DELETE"
                        strSql &= " FROM T_EVENTLOG"
                        strSql &= " WHERE ID = " & intStation
                        strSql &= " AND EVENT_DATE = #" & Format(dateTest, "s").Replace("T", " ") & "#"
                        ' EVENT_NO is compared with the log-number column text unquoted, so for
                        ' event rows that column holds a number.
                        strSql &= " AND EVENT_NO = " & strHeadSampleID
                        oleDbCon.ExecuteSql(strSql)
                End Select
            End If

            'Commit the delete
            oleDbCon.CommitTrans()

            'Delete any trend files
            If Not astrTrendFiles Is Nothing Then
                For i = 0 To astrTrendFiles.GetUpperBound(0)
                    ' Dir returns "" when no normal file matches the path, so a trend file already
                    ' missing is skipped instead of making Kill throw.
                    If Not Dir(astrTrendFiles(i), FileAttribute.Normal) = "" Then
                        Kill(astrTrendFiles(i))
                    End If
                Next
            End If

            If Not blnSingleRecord Then
                'Update the tree
                m_DoNotExec = True
                RefreshHistoryTree()
                m_DoNotExec = False

                'Set the focus back on the previous node
                oNodes = tvwHistory.Nodes
                ' Reselects the previous node by walking the saved path one segment per tree
                ' level. "A\B\C" selects and expands A, then B among its children, then C. If a
                ' segment no longer exists, for example because its data was just deleted, the
                ' list is cleared and the walk stops at the deepest node found.
                While Not strFromPath = ""
                    If InStr(strFromPath, "\") > 0 Then
                        'Get the name of each item in the tree path
                        strNodeText = strFromPath.Substring(0, InStr(strFromPath, "\") - 1)
                        ' With 1-based InStr as a 0-based start, Substring begins just after the
                        ' backslash and keeps the rest of the path.
                        strFromPath = strFromPath.Substring(InStr(strFromPath, "\"))
                    Else
                        strNodeText = strFromPath
                        strFromPath = ""
                    End If
                    i = g_ClsOther.GetTreeViewNodeIndex(oNodes, strNodeText)
                    If i < 0 Then
                        Me.lvwHistory.Clear()
                        Exit While
                    Else
                        tvwHistory.SelectedNode = oNodes.Item(i)
                        tvwHistory.SelectedNode.Expand()
                        oNodes = tvwHistory.SelectedNode.Nodes
                    End If
                End While
            Else
                'Refresh the screen
                RefreshHistoryList()
                ClearHistoryDetail()
            End If

        Finally

            'Dispose objects
            If Not oleDbCon Is Nothing Then oleDbCon.Disconnect()

            'Return the cursor
            Cursor.Current = Cursors.Default
        End Try

    End Sub

#End Region

End Class
