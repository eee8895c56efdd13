' Draws a round status light on a Windows Forms control: two bevel rings in system colours around
' a disc whose colour follows the current signal value. Status, FrameWidth and each SetStatus
' method store a value and then call Refresh, so the Paint handler redraws right away. A layout
' pass also repaints. Every size in the drawing is derived from FrameWidth and the control's
' current Width and Height.
Partial Public Class Signal

    Public Enum EnumSignal As Short
        OFF = 0
        RED
        YELLOW
        BLUE
        GREEN
        ORANGE
    End Enum

    Private m_Signal As EnumSignal = EnumSignal.OFF
    Private m_FrameWidth As Short = 1

    Public Property Status() As EnumSignal
        Get
            Return m_Signal
        End Get
        Set(ByVal Value As EnumSignal)
            m_Signal = Value
            Me.Refresh()
        End Set
    End Property

    Public Property FrameWidth() As Short
        Get
            Return m_FrameWidth
        End Get
        Set(ByVal Value As Short)
            m_FrameWidth = Value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Sets OFF, not a separate white state; OFF paints the disc in SystemColors.Control and draws
    ''' no highlight arc.
    ''' </summary>
    Public Sub SetStatusWhite()
        m_Signal = EnumSignal.OFF
        Me.Refresh()
    End Sub


    Public Sub SetStatusRed()
        m_Signal = EnumSignal.RED
        Me.Refresh()
    End Sub

    Public Sub SetStatusYellow()
        m_Signal = EnumSignal.YELLOW
        Me.Refresh()
    End Sub

    Public Sub SetStatusBlue()
        m_Signal = EnumSignal.BLUE
        Me.Refresh()
    End Sub

    Public Sub SetStatusGreen()
        m_Signal = EnumSignal.GREEN
        Me.Refresh()
    End Sub

    Public Sub SetStatusOrange()
        m_Signal = EnumSignal.ORANGE
        Me.Refresh()
    End Sub


    Private Sub StatusLight_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Try

            ' The highlight arc is inset four frame widths on each side, so eight frame widths
            ' must fit in both Width and Height. For example, FrameWidth 3 needs at least 24
            ' pixels each way; a smaller control is left unpainted.
            If m_FrameWidth * 4 * 2 > Me.Width Or m_FrameWidth * 4 * 2 > Me.Height Then
                Exit Sub 'If frame width is too large, exit sub
            End If

            Dim PaintArea As Graphics = e.Graphics
            Using ColorBrush As New SolidBrush(SystemColors.ControlDark)

            'First paint dark circle for rough edge
            PaintArea.FillPie(ColorBrush, 0, 0, Me.Width, Me.Height, 135, 180)

            'Second paint grey part
            ColorBrush.Color = SystemColors.ControlDarkDark
            ' Angles run clockwise from the right, so start 135 with sweep 180 covers the
            ' upper-left half. The earlier pie at full size, with this one inset by one frame
            ' width, leaves an outer ring one frame width wide.
            PaintArea.FillPie(ColorBrush, m_FrameWidth * 1, m_FrameWidth * 1, Me.Width - m_FrameWidth * 1 * 2, Me.Height - m_FrameWidth * 1 * 2, 135, 180)

            ColorBrush.Color = SystemColors.ControlLight
            ' The lower-right half, from -45 through 135, gets the light colours.
            PaintArea.FillPie(ColorBrush, 0, 0, Me.Width, Me.Height, -45, 180)

            ColorBrush.Color = SystemColors.ControlLightLight
            PaintArea.FillPie(ColorBrush, m_FrameWidth * 1, m_FrameWidth * 1, Me.Width - m_FrameWidth * 1 * 2, Me.Height - m_FrameWidth * 1 * 2, -45, 180)


            Select Case m_Signal
                Case EnumSignal.OFF
                    ColorBrush.Color = SystemColors.Control
                Case EnumSignal.RED
                    ColorBrush.Color = Color.Red
                Case EnumSignal.YELLOW
                    ColorBrush.Color = Color.Yellow
                Case EnumSignal.BLUE
                    ColorBrush.Color = Color.Blue
                Case EnumSignal.GREEN
                    ColorBrush.Color = Color.Lime
                Case EnumSignal.ORANGE
                    ColorBrush.Color = Color.Orange
            End Select


            ' The disc is inset two frame widths, so it hides the pies' centres and only the two
            ' rings stay visible. For example, a 40x40 control with FrameWidth 2 gives a disc at
            ' (4,4) of size 32x32.
            PaintArea.FillEllipse(ColorBrush, m_FrameWidth * 2, m_FrameWidth * 2, Me.Width - m_FrameWidth * 2 * 2, Me.Height - m_FrameWidth * 2 * 2)

            If m_Signal <> EnumSignal.OFF Then
                'light effect
                ColorBrush.Color = Color.White
                Using WhitePen As New Pen(Color.White, m_FrameWidth)
                ' The arc runs from 165 to 270 degrees along the upper-left, inset four frame
                ' widths, with a pen as wide as one frame.
                PaintArea.DrawArc(WhitePen, m_FrameWidth * 4, m_FrameWidth * 4, Me.Width - (m_FrameWidth * 4 * 2), Me.Height - (m_FrameWidth * 4 * 2), 165, 105)
                End Using
            End If
            End Using

        Catch err As Exception

        End Try

    End Sub


    Private Sub Signal_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles MyBase.Layout
        ' Layout follows resizes, and this repaint redraws the light at the new size.
        Me.Refresh()

    End Sub

End Class
