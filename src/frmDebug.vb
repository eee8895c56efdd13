''' <summary>
''' Dialog that sets up a load test: Start stores the interval and alternate option in shared
''' globals, tints the main form's panels pink, turns polling on and closes; Cancel only turns
''' polling on and closes.
''' </summary>
Public Class frmDebug


    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Me.btnStart.Enabled = False

        ' Convert.ToInt32 rounds a Decimal to the nearest even integer, so 2.5 becomes 2 and 3.5
        ' becomes 4.
        g_LoadTestInterval = Convert.ToInt32(Me.nudInterval.Value)
        g_LoadTestAlternately = Me.chkAlternately.Checked
        g_MainForm.pnlCommand.BackColor = Color.LightPink
        g_MainForm.pnlCancel.BackColor = Color.LightPink
        g_MainForm.PollingEnable(True)
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        g_MainForm.PollingEnable(True)
        Me.Close()
    End Sub

End Class
