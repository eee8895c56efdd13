' Handles double clicks and selection changes in the history list view, which shows either the
' child nodes of the history tree's selected node or, for a leaf node, its log records. When the
' selected node has children, a double click moves the tree down to the child whose text matches
' the clicked item, and a selection change only records the selected item. For a leaf node, a
' selection change refreshes the detail view, while a double click on an interval or alarm record
' opens a trend form. That trend form gets the record's columns and a copy of this form's header.
' Both handlers log any exception and show a generic error message.
Option Strict Off
Option Explicit On
Imports CalibrationStation.General
Partial Public Class frmLog
	Inherits System.Windows.Forms.Form
	
#Region "History List Events"
	
	Private Sub lvwHistory_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwHistory.DoubleClick
		Try
			Dim oSelectedNode As TreeNode = Me.tvwHistory.SelectedNode
			Dim iTreeIdx As Integer
			Dim strCalibrationType As String

			' The loop looks for the child node whose text equals the clicked item's text. If no
			' child matches, the index runs past the end, and the resulting exception is handled
			' by the catch.
			If oSelectedNode.GetNodeCount(False) > 0 Then
				iTreeIdx = 0
				Do
					If oSelectedNode.Nodes.Item(iTreeIdx).Text = sender.selecteditems(0).text Then
						Exit Do
					End If
					iTreeIdx += 1
				Loop

				oSelectedNode = oSelectedNode.Nodes.Item(iTreeIdx)
				Me.tvwHistory.SelectedNode = oSelectedNode
				oSelectedNode.Expand()

			Else
                Dim iCalibrationType As enumLogType
                If rdbType.Checked Then
                    ' With rdbType checked, the type is the second-to-last path segment: for
                    ' "A\Alarm\X", InStrRev gives 8, Substring(0, 7) gives "A\Alarm", and Mid
                    ' after the last backslash gives "Alarm". Otherwise the type is the last
                    ' segment: Substring(8) yields "X" because the 1-based InStrRev position skips
                    ' the 0-based backslash.
                    strCalibrationType = oSelectedNode.FullPath.Substring(0, InStrRev(oSelectedNode.FullPath, "\") - 1)
                    strCalibrationType = Mid(strCalibrationType, InStrRev(strCalibrationType, "\") + 1)
                Else
                    strCalibrationType = oSelectedNode.FullPath.Substring(InStrRev(oSelectedNode.FullPath, "\"))
                End If

				' Names are compared with localized resource text, so the tree path must use the
				' same localized strings. A name that matches no case leaves the enum at its
				' default value.
				Select Case strCalibrationType
                    Case g_ClsAppMessage.GetMessage(resStr:="String061") : iCalibrationType = enumLogType.INTERVAL
                    Case g_ClsAppMessage.GetMessage(resStr:="String062") : iCalibrationType = enumLogType.ALARM
                    Case g_ClsAppMessage.GetMessage(resStr:="String063") : iCalibrationType = enumLogType.CALIBRATION
                    Case g_ClsAppMessage.GetMessage(resStr:="String064") : iCalibrationType = enumLogType.TEST
                    Case g_ClsAppMessage.GetMessage(resStr:="String065") : iCalibrationType = enumLogType.EVNT
                    Case g_ClsAppMessage.GetMessage(resStr:="String066") : iCalibrationType = enumLogType.MEMO
				End Select
				' Only interval and alarm records open a trend; any other type returns without a
				' message.
				If (iCalibrationType <> enumLogType.INTERVAL And iCalibrationType <> enumLogType.ALARM) Then
                    Exit Sub
                End If
				
				' CInt throws on non-numeric header text, and the catch below reports it.
				If CInt(Me.lhdHeader.txtSampleCount.Text) = 0 Then
					Dim strMessage As String

                    strMessage = g_ClsAppMessage.GetMessage(resStr:="Message035")
                    MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
				End If
				
				Cursor.Current = Cursors.WaitCursor
				Dim frmHistoryTrend As New frmTrend
				Dim strThisOS As String = ""

                ' The trend form becomes owned by the main form only when getOs returns True.
                If g_ClsOther.getOs(strThisOS) Then
                    g_MainForm.AddOwnedForm(frmHistoryTrend)
                End If
				
				' The record's fields are read from fixed subitem positions (9, 1, 4, 5 and
				' LVM_HISTORY_LOGNO_COL). Reordering the list's columns means updating these
				' indices.
				frmHistoryTrend.LogID = sender.SelectedItems(0).SubItems(9).Text
				frmHistoryTrend.LogSerialNo = sender.SelectedItems(0).SubItems(1).Text
				frmHistoryTrend.LogSamID = sender.SelectedItems(0).SubItems(LVM_HISTORY_LOGNO_COL).Text
				frmHistoryTrend.LogModel = sender.SelectedItems(0).SubItems(4).Text
                If iCalibrationType = enumLogType.INTERVAL Then
                    frmHistoryTrend.LogType = 0
                Else
                    frmHistoryTrend.LogType = 1
                End If
				frmHistoryTrend.LogSamDate = sender.SelectedItems(0).SubItems(5).Text
				
				frmHistoryTrend.lhdHeader.txtSerialNo.Text = Me.lhdHeader.txtSerialNo.Text
				frmHistoryTrend.lhdHeader.txtStationID.Text = Me.lhdHeader.txtStationID.Text
				frmHistoryTrend.lhdHeader.txtUserID.Text = Me.lhdHeader.txtUserID.Text
				frmHistoryTrend.lhdHeader.lblDateTime.Text = Me.lhdHeader.lblDateTime.Text
				frmHistoryTrend.lhdHeader.txtDateTime.Text = Me.lhdHeader.txtDateTime.Text
				frmHistoryTrend.lhdHeader.txtSampleCount.Text = Me.lhdHeader.txtSampleCount.Text
				frmHistoryTrend.lhdHeader.txtSampleInterval.Text = Me.lhdHeader.txtSampleInterval.Text
				frmHistoryTrend.lhdHeader.pnlHistoryDetailTrend.Visible = Me.lhdHeader.pnlHistoryDetailTrend.Visible
				
				Dim ColHeader As System.Windows.Forms.ColumnHeader
				Dim LvItem As System.Windows.Forms.ListViewItem
				
				' Headers and items are cloned because a WinForms ListView refuses an item that
				' already belongs to another list.
				For Each ColHeader In Me.lhdHeader.lvwSensor.Columns
					frmHistoryTrend.lhdHeader.lvwSensor.Columns.Add(ColHeader.Clone)
				Next
				
				' The copied sensor list is disabled, so the trend form shows it without allowing
				' interaction.
				frmHistoryTrend.lhdHeader.lvwSensor.Enabled = False
				For Each LvItem In Me.lhdHeader.lvwSensor.Items
					frmHistoryTrend.lhdHeader.lvwSensor.Items.Add(LvItem.Clone)
				Next
				frmHistoryTrend.Show()
			End If
			
		Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim strMessage As String
            strMessage = g_ClsAppMessage.GetMessage(resStr:="Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

	End Sub

    Private Sub lvwHistory_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvwHistory.SelectedIndexChanged
        Try
            Dim oSelectedNode As TreeNode = Me.tvwHistory.SelectedNode

            If oSelectedNode.GetNodeCount(False) > 0 Then
                If sender.SELECTEDITEMS.Count > 0 Then
                    ' In both branches, the last selected index and item are kept in form fields
                    ' for use elsewhere in the class.
                    m_lastSelectedIndex = Me.lvwHistory.SelectedItems(0).Index
                    m_lastSelectedListItem = Me.lvwHistory.SelectedItems(0)
                End If
            Else
                If sender.SELECTEDITEMS.Count > 0 Then
                    m_lastSelectedIndex = Me.lvwHistory.SelectedItems(0).Index
                    m_lastSelectedListItem = Me.lvwHistory.SelectedItems(0)

                    ' The detail view is refreshed before the type check, so even records that are
                    ' deselected below show their detail.
                    RefreshHistoryDetail()

                    ''Prevent user to expand the calibration detail
                    Dim strFullPath As String = Me.tvwHistory.SelectedNode.FullPath
                    Dim strCalibrationType As String
                    If rdbType.Checked Then
                        strCalibrationType = strFullPath.Substring(0, InStrRev(strFullPath, "\") - 1)
                        strCalibrationType = Mid(strCalibrationType, InStrRev(strCalibrationType, "\") + 1)
                    Else
                        strCalibrationType = strFullPath.Substring(InStrRev(strFullPath, "\"))
                    End If

                    ' Deselecting here raises SelectedIndexChanged again with an empty selection,
                    ' and the Count check above makes that second call do nothing.
                    If strCalibrationType = g_ClsAppMessage.GetMessage(resStr:="String063") Or strCalibrationType = g_ClsAppMessage.GetMessage(resStr:="String064") Then
                        Me.lvwHistory.SelectedItems(0).Selected = False
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are written to the application log with the stack trace, while the user only
            ' sees the generic resource message.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim strMessage As String
            strMessage = g_ClsAppMessage.GetMessage(resStr:="Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region
End Class
