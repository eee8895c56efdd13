''' <summary>
''' Shown by Sub Main while the program starts. It opens before g_ClsAppMessage and g_Setting
''' exist, so it uses neither: its texts and layout are literal. Sub Main calls Refresh and then
''' works on without handling messages, which paints the form itself but not child controls, so
''' the form draws its two lines in its own Paint handler.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class frmSplash
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'frmSplash
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 13)
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(400, 128)
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmSplash"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = System.Windows.Forms.Application.ProductName
        Me.ResumeLayout(False)

    End Sub

    Private Sub frmSplash_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim center As New StringFormat
        center.Alignment = StringAlignment.Center
        center.LineAlignment = StringAlignment.Center
        Using productFont As New Font(Me.Font.FontFamily, 16.0!, FontStyle.Bold)
            e.Graphics.DrawString(Application.ProductName, productFont, SystemBrushes.WindowText, _
                                  New RectangleF(0, 16, Me.ClientSize.Width, 48), center)
        End Using
        e.Graphics.DrawString("Starting...", Me.Font, SystemBrushes.WindowText, _
                              New RectangleF(0, 72, Me.ClientSize.Width, 32), center)
        center.Dispose()
    End Sub

End Class
