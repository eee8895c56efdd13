' Shows a form that browses stored device logs as a tree and lists the entries under the selected
' node. RefreshHistoryTree builds one UNION query over the header, calibration, test, event and
' device tables, returning one row per distinct grouping path. It turns each row into a chain of
' tree nodes, one level per column. The three grouping checkboxes and the type/date radio choice
' set which columns appear and in what order, so they set the tree's levels. Selecting a node
' fills the list view, either with the node's children or, for a leaf, through RefreshHistoryList.
' m_DoNotExec stops the selection handler from running while the tree is being rebuilt.
Imports System.Data.OleDb

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region
    
	''' <summary>
	''' Sets up the form once. The image list order fixed here is what the ImageIndex numbers in
	''' RefreshHistoryTree and tvwHistory_AfterSelect refer to.
	''' </summary>
	Private Sub frmData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '形式の設定 
        '--------------------------------
        'WaitCursor設定
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        '最小サイズを反映
        Dim MinimumSize As Size

        ' The size the form has when it loads becomes its minimum, so the user can enlarge the
        ' window but never shrink it below that size.
        MinimumSize.Width = Me.Width
        MinimumSize.Height = Me.Height
        Me.MinimumSize = MinimumSize

        'アイコン設定
        Me.Icon = New System.Drawing.Icon(System.Windows.Forms.Application.StartupPath & "\bmp\History.ico")

        'フォントの設定
        Me.Font = g_Setting.Font
        Me.lhdHeader.Font = g_Setting.Font

        '--------------------------------

        'btnPrint用のBitmap
        Me.btnPrint.Image = CType(New System.Drawing.Bitmap((System.Windows.Forms.Application.StartupPath & "\bmp\btnPrint.gif").Replace("\", "/")), System.Drawing.Image)
        ' The report button reuses the print button's bitmap file, so both buttons show the same
        ' icon.
        Me.btnReport.Image = CType(New System.Drawing.Bitmap((System.Windows.Forms.Application.StartupPath & "\bmp\btnPrint.gif").Replace("\", "/")), System.Drawing.Image)

        'btnSave用のBitmap
        Me.btnSave.Image = CType(New System.Drawing.Bitmap((System.Windows.Forms.Application.StartupPath & "\bmp\btnSave.gif").Replace("\", "/")), System.Drawing.Image)
		Me.btnClipBoard.Image = CType(New System.Drawing.Bitmap((System.Windows.Forms.Application.StartupPath & "\bmp\btnClipBoard.gif").Replace("\", "/")), System.Drawing.Image)

        'Installs the icons
        Me.ilsHistory.Images.Clear()
        ' Each call appends one image, so position sets the index: device icons 0 and 1, station
        ' 2, user 3, year-month 4, log types 5 to 9, memo 16, and the third device model 18.
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeDevice2001.gif")
		g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeDevice2003.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeStation.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeUser.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeYearMonth.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeInterval.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeAlarm.gif")
		g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeCalibration.gif")
		g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeTest.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeEvent.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeIntervalGraph.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeAlarmGraph.gif")
		g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeList.gif")
		g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeDevice2001CL.gif")
		g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeDevice2003CL.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeEventData.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeMemo.gif")
		g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeNote.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeDevice2009.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, System.Windows.Forms.Application.StartupPath & "\bmp\TreeDevice2009CL.gif")
        ' The button panel stays disabled until a leaf node is selected in tvwHistory_AfterSelect.
        Me.pnlButton.Enabled = False

		initialView()

		' Handlers that test m_DoNotExec return early while it is True. Clearing it only after
		' initialView lets them react to the user from here on.
		m_DoNotExec = False
	End Sub

	''' <summary>
	''' Rebuilds tvwHistory from the database. Each result row is a path of captions from root to
	''' leaf, and rows that share a prefix share nodes. For example, with only the serial number
	''' checked and type grouping, the columns are SERIAL_NO, MODEL, TYPE, DATE_GROUP, so the tree
	''' nests serial, then log type, then yyyy/MM.
	''' </summary>
	Private Sub RefreshHistoryTree()
		Dim cn As General.OleDbCon = Nothing
        Dim nodeTmp As TreeNode
        Dim objList As OleDbDataReader
		Dim sqlstr As String
		Dim i As Integer
		Dim modelCol As Integer
		Dim nodeIndex As Integer
		Dim strCaption As String
		Dim newnode As TreeNode
		Dim fieldname As String
		Dim strimg As String
		Dim type As String

		Try

			'キャプションの設定
            If m_SerialNo <> "" Then
                ' When a serial number is set, it is shown in the caption and every branch of the
                ' query is restricted to that device.
                Me.Text = g_ClsAppMessage.GetMessage("String109") & "( " & m_SerialNo & " )"
            Else
                Me.Text = g_ClsAppMessage.GetMessage("String109")
            End If

            ' The list, buttons and header details describe the old selection, so they are cleared
            ' before the tree they came from is replaced.
            Call lvwHistory.Clear()
			Me.pnlButton.Enabled = False
            Me.btnReport.Enabled = False

			ClearHistoryDetail()

            '------------------------------------------------------------------------------------
            'データベース処理
            '------------------------------------------------------------------------------------
            cn = New General.OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, LVM_HISTORY_LOGNO_COL)

            'SQL文の生成
            sqlstr = "SELECT DISTINCT"
            ' Each checked box adds one leading column, and so one outer tree level. These blocks
            ' are repeated in every branch so that all the UNIONed SELECTs keep the same column
            ' count and order.
            If Me.chkSerialNo.Checked Then
                sqlstr = sqlstr & " TD.SERIAL_NO,"
            End If
            If Me.chkStationID.Checked Then
                sqlstr = sqlstr & " TD.STATION,"
            End If
            If Me.chkUserID.Checked Then
                sqlstr = sqlstr & " TD.USER,"
            End If
            ' rdbType puts TYPE before DATE_GROUP, so log type becomes the outer level. Otherwise
            ' the month is the outer level. Every branch must use the same choice, or the UNION
            ' would line up TYPE with DATE_GROUP.
            If Me.rdbType.Checked Then
                sqlstr = sqlstr & " TD.MODEL, " & enumLogType.ALARM & " AS TYPE, FORMAT(TH.SAM_DATE,'yyyy/MM') AS DATE_GROUP"
            Else
                sqlstr = sqlstr & " TD.MODEL, FORMAT(TH.SAM_DATE,'yyyy/MM') AS DATE_GROUP, " & enumLogType.ALARM & " AS TYPE"
            End If
            sqlstr = sqlstr & " FROM T_LOG_HEAD AS TH, T_DEVICE AS TD"
            ' Header rows with TYPE '1' are labelled as the ALARM type and rows with TYPE '0' as
            ' INTERVAL. Both only count device records with SEND_NO 0.
            sqlstr = sqlstr & " WHERE TH.ID = TD.ID AND TD.SEND_NO = 0 AND TH.TYPE = '1'"
            If m_SerialNo <> "" Then
                ' Single quotes in the serial number are doubled so that the value stays inside
                ' the SQL string literal.
                sqlstr = sqlstr & " AND TD.SERIAL_NO = '" & Replace(m_SerialNo, "'", "''") & "'"
            End If

            ' Each branch has its own constant TYPE, so rows from different branches can never be
            ' equal and UNION ALL has nothing to merge. DISTINCT inside each branch leaves one row
            ' per grouping path.
            sqlstr = sqlstr & " UNION ALL"
            sqlstr = sqlstr & " ("
            sqlstr = sqlstr & "SELECT DISTINCT"
            If Me.chkSerialNo.Checked Then
                sqlstr = sqlstr & " TD.SERIAL_NO,"
            End If
            If Me.chkStationID.Checked Then
                sqlstr = sqlstr & " TD.STATION,"
            End If
            If Me.chkUserID.Checked Then
                sqlstr = sqlstr & " TD.USER,"
            End If
            If Me.rdbType.Checked Then
                sqlstr = sqlstr & " TD.MODEL, " & enumLogType.INTERVAL & " AS TYPE, FORMAT(TH.SAM_DATE,'yyyy/MM') AS DATE_GROUP"
            Else
                sqlstr = sqlstr & " TD.MODEL, FORMAT(TH.SAM_DATE,'yyyy/MM') AS DATE_GROUP, " & enumLogType.INTERVAL & " AS TYPE"
            End If
            sqlstr = sqlstr & " FROM T_LOG_HEAD AS TH, T_DEVICE AS TD"
            sqlstr = sqlstr & " WHERE TH.ID = TD.ID AND TD.SEND_NO = 0 AND TH.TYPE = '0'"
            If m_SerialNo <> "" Then
                sqlstr = sqlstr & " AND TD.SERIAL_NO = '" & Replace(m_SerialNo, "'", "''") & "'"
            End If
            sqlstr = sqlstr & ")"

            sqlstr = sqlstr & " UNION ALL"
            sqlstr = sqlstr & " ("
            sqlstr = sqlstr & "SELECT DISTINCT"
            If Me.chkSerialNo.Checked Then
                sqlstr = sqlstr & " TD.SERIAL_NO,"
            End If
            If Me.chkStationID.Checked Then
                sqlstr = sqlstr & " TD.STATION,"
            End If
            If Me.chkUserID.Checked Then
                sqlstr = sqlstr & " TD.USER,"
            End If
            If Me.rdbType.Checked Then
                sqlstr = sqlstr & " TD.MODEL, " & enumLogType.CALIBRATION & " AS TYPE, FORMAT(TC.CAL_DATE,'yyyy/MM') AS DATE_GROUP"
            Else
                sqlstr = sqlstr & " TD.MODEL, FORMAT(TC.CAL_DATE,'yyyy/MM') AS DATE_GROUP, " & enumLogType.CALIBRATION & " AS TYPE"
            End If
            sqlstr = sqlstr & " FROM T_CALLOG AS TC, T_DEVICE AS TD"
            ' A calibration is dated by CAL_DATE when CAL_DATE_PC is null and by CAL_DATE_PC
            ' otherwise. The two halves split on that null test, so each calibration row is
            ' counted once.
            sqlstr = sqlstr & " WHERE TC.ID = TD.ID AND TC.SEND_NO = TD.SEND_NO AND TC.CAL_NO > 0 AND TC.CAL_DATE_PC IS NULL"
            If m_SerialNo <> "" Then
                sqlstr = sqlstr & " AND TD.SERIAL_NO = '" & Replace(m_SerialNo, "'", "''") & "'"
            End If

            ' Plain UNION here removes duplicates between the two calibration halves, which share
            ' the same TYPE, so a month present in both appears only once.
            sqlstr = sqlstr & " UNION"
            sqlstr = sqlstr & " SELECT DISTINCT"
            If Me.chkSerialNo.Checked Then
                sqlstr = sqlstr & " TD.SERIAL_NO,"
            End If
            If Me.chkStationID.Checked Then
                sqlstr = sqlstr & " TD.STATION,"
            End If
            If Me.chkUserID.Checked Then
                sqlstr = sqlstr & " TD.USER,"
            End If
            If Me.rdbType.Checked Then
                sqlstr = sqlstr & " TD.MODEL, " & enumLogType.CALIBRATION & " AS TYPE, FORMAT(TC.CAL_DATE_PC,'yyyy/MM') AS DATE_GROUP"
            Else
                sqlstr = sqlstr & " TD.MODEL, FORMAT(TC.CAL_DATE_PC,'yyyy/MM') AS DATE_GROUP, " & enumLogType.CALIBRATION & " AS TYPE"
            End If
            sqlstr = sqlstr & " FROM T_CALLOG AS TC, T_DEVICE AS TD"
            sqlstr = sqlstr & " WHERE TC.ID = TD.ID AND TC.SEND_NO = TD.SEND_NO AND TC.CAL_NO > 0 AND TC.CAL_DATE_PC IS NOT NULL"
            If m_SerialNo <> "" Then
                sqlstr = sqlstr & " AND TD.SERIAL_NO = '" & Replace(m_SerialNo, "'", "''") & "'"
            End If
            sqlstr = sqlstr & ")"

            sqlstr = sqlstr & " UNION ALL"
            sqlstr = sqlstr & " ("
            sqlstr = sqlstr & "SELECT DISTINCT"
            If Me.chkSerialNo.Checked Then
                sqlstr = sqlstr & " TD.SERIAL_NO,"
            End If
            If Me.chkStationID.Checked Then
                sqlstr = sqlstr & " TD.STATION,"
            End If
            If Me.chkUserID.Checked Then
                sqlstr = sqlstr & " TD.USER,"
            End If
            If Me.rdbType.Checked Then
                sqlstr = sqlstr & " TD.MODEL, " & enumLogType.TEST & " AS TYPE, FORMAT(TT.TEST_DATE,'yyyy/MM') AS DATE_GROUP"
            Else
                sqlstr = sqlstr & " TD.MODEL, FORMAT(TT.TEST_DATE,'yyyy/MM') AS DATE_GROUP, " & enumLogType.TEST & " AS TYPE"
            End If
            sqlstr = sqlstr & " FROM T_TESTLOG AS TT, T_DEVICE AS TD"
            ' Test rows are joined on both ID and SEND_NO, and only tests with TEST_NO above 0
            ' count.
            sqlstr = sqlstr & " WHERE TT.ID = TD.ID AND TT.SEND_NO = TD.SEND_NO AND TT.TEST_NO > 0"
            If m_SerialNo <> "" Then
                sqlstr = sqlstr & " AND TD.SERIAL_NO = '" & Replace(m_SerialNo, "'", "''") & "'"
            End If
            sqlstr = sqlstr & ")"

            sqlstr = sqlstr & " UNION ALL"
            sqlstr = sqlstr & " ("
            sqlstr = sqlstr & "SELECT DISTINCT"
            If Me.chkSerialNo.Checked Then
                sqlstr = sqlstr & " TD.SERIAL_NO,"
            End If
            If Me.chkStationID.Checked Then
                sqlstr = sqlstr & " TD.STATION,"
            End If
            If Me.chkUserID.Checked Then
                sqlstr = sqlstr & " TD.USER,"
            End If
            If Me.rdbType.Checked Then
                sqlstr = sqlstr & " TD.MODEL, " & enumLogType.EVNT & " AS TYPE, FORMAT(TE.EVENT_DATE,'yyyy/MM') AS DATE_GROUP"
            Else
                sqlstr = sqlstr & " TD.MODEL, FORMAT(TE.EVENT_DATE,'yyyy/MM') AS DATE_GROUP, " & enumLogType.EVNT & " AS TYPE"
            End If
            sqlstr = sqlstr & " FROM T_EVENTLOG AS TE, T_DEVICE AS TD"
            ' Only event rows with TYPE 1 whose device record has SEND_NO 0 are grouped.
            sqlstr = sqlstr & " WHERE TE.ID = TD.ID AND TD.SEND_NO = 0 AND TE.TYPE = 1"
            ' Unless the setting allows them, events with EVENT_ID -11 or -12 are left out, so a
            ' month holding only such events gets no node.
            If Not (g_Setting.VisiblePowerEvent) Then
                sqlstr = sqlstr & " AND TE.EVENT_ID<>-11 AND TE.EVENT_ID<>-12"
            End If
            If m_SerialNo <> "" Then
                sqlstr = sqlstr & " AND TD.SERIAL_NO = '" & Replace(m_SerialNo, "'", "''") & "'"
            End If
            sqlstr = sqlstr & ")"

            sqlstr = sqlstr & " UNION ALL"
            sqlstr = sqlstr & " ("
            sqlstr = sqlstr & "SELECT DISTINCT"
            If Me.chkSerialNo.Checked Then
                sqlstr = sqlstr & " TD.SERIAL_NO,"
            End If
            If Me.chkStationID.Checked Then
                sqlstr = sqlstr & " TD.STATION,"
            End If
            If Me.chkUserID.Checked Then
                sqlstr = sqlstr & " TD.USER,"
            End If
            If Me.rdbType.Checked Then
                sqlstr = sqlstr & " TD.MODEL, " & enumLogType.MEMO & " AS TYPE, FORMAT(TD.LOAD_DATE,'yyyy/MM') AS DATE_GROUP"
            Else
                sqlstr = sqlstr & " TD.MODEL, FORMAT(TD.LOAD_DATE,'yyyy/MM') AS DATE_GROUP, " & enumLogType.MEMO & " AS TYPE"
            End If
            sqlstr = sqlstr & " FROM T_DEVICE AS TD"
            ' Memo entries come straight from the device table, dated by its LOAD_DATE, and only
            ' devices with a non-empty memo count.
            sqlstr = sqlstr & " WHERE TD.MEMO <> '' "
            If m_SerialNo <> "" Then
                sqlstr = sqlstr & " AND TD.SERIAL_NO = '" & Replace(m_SerialNo, "'", "''") & "'"
            End If
            sqlstr = sqlstr & ")"

            ' ORDER BY uses the output column names in the same order as the SELECT list, so
            ' sibling nodes are added in sorted order.
            sqlstr = sqlstr & " ORDER BY"
            If Me.chkSerialNo.Checked Then
                sqlstr = sqlstr & " SERIAL_NO,"
            End If
            If Me.chkStationID.Checked Then
                sqlstr = sqlstr & " STATION,"
            End If
            If Me.chkUserID.Checked Then
                sqlstr = sqlstr & " USER,"
            End If
            If Me.rdbType.Checked Then
                sqlstr = sqlstr & " TYPE, DATE_GROUP"
            Else
                sqlstr = sqlstr & " DATE_GROUP, TYPE"
            End If

            'SELECT文の実行
            objList = cn.SelectSql(sqlstr)

            '走査開始
            Me.tvwHistory.BeginUpdate()
            Me.tvwHistory.Nodes.Clear()

            'カラム情報を取得
            modelCol = objList.GetOrdinal("MODEL")

            'データの取得
            While objList.Read
                ' Every row starts again from the root. nodeTmp then moves one level down for each
                ' column, so the columns left to right become the levels top to bottom.
                nodeTmp = Nothing
                For i = 0 To objList.FieldCount - 1
					fieldname = objList.GetName(i)
					' MODEL is never shown as a level. It only decides the icon of the
					' serial-number node in the same row.
					If fieldname <> "MODEL" Then

						'文字列の生成
						strCaption = objList.GetValue(i)
						' TYPE holds a constant from the SQL. Its text is matched against the enum
						' values and replaced with a message caption, and that caption is both
						' shown and used later to choose the icon.
						If fieldname = "TYPE" Then
							type = strCaption
							Select Case type
							Case CStr(enumLogType.INTERVAL)
								strCaption = g_ClsAppMessage.GetMessage("String061")
							Case CStr(enumLogType.ALARM)
								strCaption = g_ClsAppMessage.GetMessage("String062")
							Case CStr(enumLogType.CALIBRATION)
								strCaption = g_ClsAppMessage.GetMessage("String063")
							Case CStr(enumLogType.TEST)
								strCaption = g_ClsAppMessage.GetMessage("String064")
							Case CStr(enumLogType.EVNT)
								strCaption = g_ClsAppMessage.GetMessage("String065")
							Case CStr(enumLogType.MEMO)
								strCaption = g_ClsAppMessage.GetMessage("String066")
							End Select
						End If

						'Nodeの検索
						If nodeTmp Is Nothing Then
							' A search result of -1 is taken as no match among the current level's
							' children, so a repeated prefix reuses the existing node instead of
							' adding a duplicate.
							nodeIndex = g_ClsOther.GetTreeViewNodeIndex(Me.tvwHistory.Nodes, strCaption)
						Else
							nodeIndex = g_ClsOther.GetTreeViewNodeIndex(nodeTmp.Nodes, strCaption)
						End If

						'Nodeが存在しないなら追加
						If nodeIndex = -1 Then
							' A new node is added at the root when no level has been placed yet
							' for this row, and under the previous level's node otherwise.
							If nodeTmp Is Nothing Then
								newnode = Me.tvwHistory.Nodes.Add(strCaption)
							Else
								newnode = nodeTmp.Nodes.Add(strCaption)
							End If

							' The icon depends on which column the node came from. For example,
							' the caption for the INTERVAL type gets index 5, which is
							' TreeInterval.gif in the load order.
							Select Case fieldname
								Case "TYPE"
									strimg = strCaption
									Select Case strimg
										Case g_ClsAppMessage.GetMessage("String061")
											newnode.ImageIndex = 5
										Case g_ClsAppMessage.GetMessage("String062")
											newnode.ImageIndex = 6
										Case g_ClsAppMessage.GetMessage("String063")
											newnode.ImageIndex = 7
										Case g_ClsAppMessage.GetMessage("String064")
											newnode.ImageIndex = 8
										Case g_ClsAppMessage.GetMessage("String065")
											newnode.ImageIndex = 9
										Case g_ClsAppMessage.GetMessage("String066")
											newnode.ImageIndex = 16
									End Select
								Case "SERIAL_NO"
                                    ' A serial-number node gets one of three device icons (0, 1 or
                                    ' 18) by exact model string. Any other model leaves the
                                    ' ImageIndex unset.
                                    Dim device As String = objList.GetValue(modelCol)

                                    Select Case device
                                        Case "GX-2001"
                                            newnode.ImageIndex = 0
                                        Case "GX-2003"
                                            newnode.ImageIndex = 1
                                        Case "GX-2009"
                                            newnode.ImageIndex = 18
                                    End Select

								Case "STATION"
									newnode.ImageIndex = 2
								Case "USER"
									newnode.ImageIndex = 3
								Case Else
									' Only DATE_GROUP reaches Case Else, so every month node gets
									' index 4. tvwHistory_AfterSelect relies on index 4 to
									' recognise month nodes.
									newnode.ImageIndex = 4
							End Select
							' The selected icon is made equal to the normal one, so selecting a
							' node does not change its icon.
							newnode.SelectedImageIndex = newnode.ImageIndex
						Else
							'node直下に文字列を連結する場合
							If nodeTmp Is Nothing Then
								' When the node already exists it becomes the parent for the next
								' column, so later rows attach beneath it.
								newnode = Me.tvwHistory.Nodes(nodeIndex)
							Else
								newnode = nodeTmp.Nodes(nodeIndex)
							End If
						End If

						'次の項目を生成するためにNODE保管
						nodeTmp = newnode
					End If
				Next

			End While

			objList.Close()

        Finally
            ' EndUpdate in Finally lets the tree repaint even when the query or the loop throws.
            Me.tvwHistory.EndUpdate()
			'------------------------------------------------------------------------------------
			If cn IsNot Nothing Then
				' The connection is closed whether or not the rebuild succeeded.
				cn.Disconnect()
			End If
		End Try

	End Sub
    
    ''' <summary>
    ''' Fills lvwHistory for the chosen node and decides whether reporting is allowed. The node is
    ''' stored so that later code can refer to the last selection.
    ''' </summary>
    Private Sub tvwHistory_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwHistory.AfterSelect
		Dim strMessage As String
		Dim node As TreeNode
		Dim item As ListViewItem
		Dim strNode As String

		' Returns at once while the tree is being rebuilt, because clearing or replacing nodes can
		' raise this event for nodes that are about to disappear.
		If m_DoNotExec = True Then Exit Sub

		Try

			lvwHistory.Clear()
			ClearHistoryDetail()

			' A node with children is a grouping level. Its children are listed as plain items,
			' and no log data is loaded.
			If e.Node.GetNodeCount(False) > 0 Then
				'-----------------------------------------------------------------------------------------
				' グループノードが押された場合は、リストにデータを書き込まない
				'-----------------------------------------------------------------------------------------
				lvwHistory.Clear()
				strNode = e.Node.FirstNode.Text
				' If the first child's text is one of the six log-type captions, the children are
				' types, which keep query order with no sorter. Any other children are sorted as
				' strings under a different column header.
				If strNode = g_ClsAppMessage.GetMessage("String061") OrElse _
				   strNode = g_ClsAppMessage.GetMessage("String062") OrElse _
				   strNode = g_ClsAppMessage.GetMessage("String063") OrElse _
				   strNode = g_ClsAppMessage.GetMessage("String064") OrElse _
				   strNode = g_ClsAppMessage.GetMessage("String065") OrElse _
				   strNode = g_ClsAppMessage.GetMessage("String066") Then
					lvwHistory.ListViewItemSorter = Nothing

					lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String141"), 200, HorizontalAlignment.Left)
				Else
					m_Comp.ColType = General.Comparer.SortType.ByString
					lvwHistory.ListViewItemSorter = m_Comp
					lvwHistory.Columns.Add(g_ClsAppMessage.GetMessage("String071"), 200, HorizontalAlignment.Left)
				End If

				' Each child is copied into the list with its own icon index. This works because
				' the list view and the tree appear to share the same image order.
				For Each node In e.Node.Nodes
					item = lvwHistory.Items.Add(node.Text, node.ImageIndex)
				Next
				Me.pnlButton.Enabled = False
				' m_lastSelectedIndex receives the number of listed items, not the position of any
				' one item.
				m_lastSelectedIndex = lvwHistory.Items.Count
			Else
                m_Comp.ColType = General.Comparer.SortType.ByString
                lvwHistory.ListViewItemSorter = m_Comp
				' Only a leaf has log entries, so only here is the list filled from the database
				' and the button panel enabled.
				Call RefreshHistoryList()
                Me.pnlButton.Enabled = True
            End If

			' Reporting is allowed for the two device icons 0 and 1 and for month nodes (4). A
			' month node keeps the button enabled when it is a root, or when its parent is the
			' calibration (7) or test (8) type.
			Select Case tvwHistory.SelectedNode.ImageIndex
                Case 0, 1
                    btnReport.Enabled = True
                Case 4
                    btnReport.Enabled = True
                    If tvwHistory.SelectedNode.Parent Is Nothing Then
                        ' Do nothing!
                    Else
                        ' Case 7 has no statements, so a calibration parent falls through with the
                        ' button left enabled, just like test. Any other parent, for example
                        ' interval (5), disables it.
                        Select Case tvwHistory.SelectedNode.Parent.ImageIndex
                            Case 7
                            Case 8
                                ' Do nothing!
                            Case Else
                                btnReport.Enabled = False
                        End Select
                    End If
                Case Else
                    btnReport.Enabled = False
			End Select

			m_lastSelectedTree = e.Node
		Catch ex As Exception
			' Any failure is written to the application log with its stack trace, and the user
			' sees a generic error message instead of the exception.
			Call g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
			strMessage = g_ClsAppMessage.GetMessage("Message000")
			MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try

	End Sub
    
    ''' <summary>
    ''' Empties every field of the detail header and disables its print button, so no stale details
    ''' remain after the selection changes.
    ''' </summary>
    Private Sub ClearHistoryDetail()

        Me.lhdHeader.txtSerialNo.Clear()
        Me.lhdHeader.txtStationID.Clear()
        Me.lhdHeader.txtUserID.Clear()
        Me.lhdHeader.txtDateTime.Clear()
        Me.lhdHeader.txtSampleCount.Clear()
        Me.lhdHeader.txtSampleInterval.Clear()
        Me.lhdHeader.lvwSensor.Clear()
        Me.lhdHeader.txtOperator.Clear()
        Me.lhdHeader.btnPrint.Enabled = False

    End Sub

    ''' <summary>
    ''' Handles all three grouping checkboxes: it changes the tree's levels, rebuilds it and may
    ''' save the new checkbox state.
    ''' </summary>
    Private Sub chk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSerialNo.CheckedChanged, chkStationID.CheckedChanged, chkUserID.CheckedChanged
        Dim strMessage As String

        If m_DoNotExec = True Then Exit Sub

        Try
            ' Setting the flag first makes tvwHistory_AfterSelect return early while the selection
            ' is cleared and the tree is rebuilt below.
            m_DoNotExec = True

            Me.tvwHistory.SelectedNode = Nothing
            Call lvwHistory.Clear()
            Me.pnlButton.Enabled = False
            Me.btnReport.Enabled = False

            ' With no box checked, the user may choose date or type grouping and date is preset.
            ' With any box checked, the choice is hidden and type grouping is forced. For example,
            ' checking only the station box gives levels station, type, month.
            If (Not chkSerialNo.Checked) And (Not chkStationID.Checked) And (Not chkUserID.Checked) Then
                Me.grpBase.Visible = True
                Me.rdbDate.Checked = True
            Else
                Me.grpBase.Visible = False
                Me.rdbType.Checked = True
            End If

            '再描画
            Call RefreshHistoryTree()

            ' The choice is saved to the settings only when the form was opened from the main
            ' screen. Other callers' changes last only as long as the form.
            If Me.m_whereFrom = enumWhereFrom.MAIN Then

                If sender Is chkSerialNo Then                           'chkSerialNo
                    g_Setting.frmLog_chkSerialNo = chkSerialNo.Checked
                ElseIf sender Is chkStationID Then                      'chkStationID
                    g_Setting.frmLog_chkStationID = chkStationID.Checked
                ElseIf sender Is chkUserID Then                         'chkUserID
                    g_Setting.frmLog_chkUserID = chkUserID.Checked
                End If
            End If

        Catch ex As Exception
            Call g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Resetting the flag in Finally re-enables the handlers even when the rebuild throws.
            m_DoNotExec = False
        End Try
    End Sub
    
End Class
