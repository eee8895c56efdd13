' Implements the history list's right-click delete for the log window. The menu's Popup handler
' enables the delete item only when the list item right-clicked is the last selected one, the main
' form is idle and not downloading, and neither the selected tree node, its parent nor the list
' item has image index 16. The click handler suspends polling, repeats those item checks, asks for
' a password and a confirmation, then calls deleteHistoryList.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class frmLog
	Inherits System.Windows.Forms.Form
	

	'***************************************************************
	' Description           : Variables for the right click menu.
	' Date                  : 
	' Parameters            : None
	' Return value          : None
	' Modification history  : 
	'***************************************************************
	
	'***************************************************************
	' Description           : Enables or disables the delete item of the list menu
	' Date                  : 04/10/08
	' Parameters            : None
	' Return value          : None
	' Modification history  : 
	'***************************************************************
	Private Sub mnuList_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuList.Popup
		' Deleting needs the right-clicked item to be the one recorded as selected, so the menu
		' cannot act on a different row.
		If Not m_lastSelectedListItem Is m_lastClickListItem Then
			mniDeleteList.Enabled = False
		ElseIf g_MainForm.Status <> frmMain.EnumStatus.STANDBY And g_MainForm.Status <> frmMain.EnumStatus.POLLING_STOPPED Then
			mniDeleteList.Enabled = False
		ElseIf g_MainForm.checkStatus(BaseDevice.EnumStatus.Download) = True Then
			mniDeleteList.Enabled = False
		ElseIf tvwHistory.SelectedNode Is Nothing Or lvwHistory.Items.Count - 1 < m_lastSelectedIndex Then
			mniDeleteList.Enabled = False
		ElseIf tvwHistory.SelectedNode.ImageIndex = 16 Then
			mniDeleteList.Enabled = False
		ElseIf lvwHistory.Items(m_lastSelectedIndex).ImageIndex = 16 Then
			mniDeleteList.Enabled = False
		Else
			' A root node has no parent and is deletable; a child is deletable only if its parent
			' is not image 16.
			Dim parentNode As TreeNode = tvwHistory.SelectedNode.Parent
			If parentNode Is Nothing Then
				mniDeleteList.Enabled = True
			Else
				If parentNode.ImageIndex = 16 Then
					mniDeleteList.Enabled = False
				Else
					mniDeleteList.Enabled = True
				End If
			End If
		End If
	End Sub
	
	'***************************************************************
	' Description           : Deletes a selected history list
	' Date                  : 22/08/07
	' Parameters            : None
	' Return value          : None
	' Modification history  : 
	'***************************************************************
	Private Sub mniDeleteList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniDeleteList.Click
		Dim szMsg As String
		Dim parentNode As TreeNode
		Dim dlgRes As DialogResult
		Dim frmPass As frmPassword
		Dim bType As Boolean
		' A nonzero return from suspending polling abandons the delete before the Try, so the
		' Finally's re-enable is skipped.
		If g_MainForm.PollingEnable(False) <> 0 Then
			Exit Sub
		End If
		
		Try
			'Checking before doing it
			If tvwHistory.SelectedNode Is Nothing Or lvwHistory.Items.Count - 1 < m_lastSelectedIndex Then
				Exit Sub
			ElseIf tvwHistory.SelectedNode.ImageIndex = 16 Then
				Exit Sub
			ElseIf lvwHistory.Items(m_lastSelectedIndex).ImageIndex = 16 Then
				Exit Sub
			Else
				parentNode = tvwHistory.SelectedNode.Parent
				If parentNode Is Nothing = False Then
					If parentNode.ImageIndex = 16 Then Exit Sub
				End If
			End If
			Try
				' get the password to delete history
				frmPass = New frmPassword
				dlgRes = frmPass.ShowDialog()
				' Cancel stops the delete; Yes sets bType and any other result clears it.
				If dlgRes = Windows.Forms.DialogResult.Cancel Then
					frmPass.Dispose()
					Exit Sub
				ElseIf dlgRes = Windows.Forms.DialogResult.Yes Then
					bType = True
				Else
					bType = False
				End If
				frmPass.Dispose()
				
				szMsg = g_ClsAppMessage.GetMessage("Message014")
				If MessageBox.Show(szMsg, Windows.Forms.Application.ProductName, MessageBoxButtons.OKCancel, _
					MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
					Exit Sub
				End If
				
				deleteHistoryList()
				
			Catch ex As Exception
				' Errors are logged with the stack trace and shown as a general message, not
				' rethrown.
				g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
				szMsg = g_ClsAppMessage.GetMessage("Message000")
				MessageBox.Show(szMsg, Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
			End Try
		Finally
			' Runs on every exit from the outer Try, including the early Exit Sub lines, so
			' polling is always turned back on.
			g_MainForm.PollingEnable(True)
		End Try
	End Sub

#Region "Windows Form Designer generated code "
#End Region 
End Class
