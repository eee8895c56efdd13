' Reacts to the rdbType radio button changing by clearing the history selection and list,
' disabling the buttons, and rebuilding the history tree; the choice is saved to settings only
' when the form was opened from the main screen.
Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


	Private Sub rdb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
	Handles rdbType.CheckedChanged

		Dim msg As String

		If m_DoNotExec = True Then Exit Sub

		Try
			Me.tvwHistory.SelectedNode = Nothing
			Me.lvwHistory.Clear()
			Me.pnlButton.Enabled = False
			Me.btnReport.Enabled = False

			m_DoNotExec = True
			Call Me.RefreshHistoryTree()
			m_DoNotExec = False

			If m_whereFrom = enumWhereFrom.MAIN Then
				g_Setting.frmLog_rdbType = Me.rdbType.Checked
			End If

		Catch ex As Exception
			m_DoNotExec = False
			g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
			msg = g_ClsAppMessage.GetMessage("Message000")
			MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try

	End Sub

End Class
