''' <summary>
''' Shows a configured waiting message in the settings font when the form loads.
''' </summary>
Public Class frmWaiting

    Private Sub frmWaiting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = g_Setting.Font
        lblMsg.Text = g_ClsAppMessage.GetMessage("Message612")
    End Sub
End Class
