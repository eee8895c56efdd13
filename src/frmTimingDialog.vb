''' <summary>
''' A dialog that shows two lines of text and closes itself after a set number of seconds, or sooner
''' when OK is clicked. Callers must set CloseSecond, Message1 and Message2 before the form loads,
''' because Load copies them into the labels and timer only once.
''' </summary>
Public Class frmTimingDialog
    Inherits System.Windows.Forms.Form

    Private m_CloseSecond As Integer = 5
    Private m_Message1 As String = ""
    Private m_Message2 As String = ""

    Public Property CloseSecond() As Integer
        Get
            Return m_CloseSecond
        End Get
        Set(ByVal Value As Integer)
            m_CloseSecond = Value
        End Set
    End Property
    Public Property Message1() As String
        Get
            Return m_Message1
        End Get
        Set(ByVal Value As String)
            m_Message1 = Value
        End Set
    End Property
    Public Property Message2() As String
        Get
            Return m_Message2
        End Get
        Set(ByVal Value As String)
            m_Message2 = Value
        End Set
    End Property

    Private Sub frmTimingDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Font = g_Setting.Font
        Me.lblMessage1.Text = m_Message1
        Me.lblMessage2.Text = m_Message2

        ' The timer counts in milliseconds, so the default of 5 seconds becomes 5000.
        Me.tmrClose.Interval = m_CloseSecond * 1000
        Me.tmrClose.Enabled = True
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub tmrClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrClose.Tick
        ' Closing on the first tick makes the timer fire only once.
        Me.Close()
    End Sub
End Class
