' Stand-in for the gdi32 calls with which frmTrend draws the rubber band of its zoom (SetROP2,
' GetStockObject, SelectObject, Rectangle): gdi32 is Windows-only, so built off Windows (constant
' STUBS) frmTrend's own code calls these instead. The device context keeps its raster mode and the
' stock object selected into it, as in GDI; Rectangle fills with the selected stock brush in the XOR
' raster modes, through ControlPaint, so that drawing the same rectangle twice puts the pixels back.
' frmTrend takes its device contexts from picLogGraph alone, one at a time, so that is where they draw.
Partial Public Class frmTrend

    ' Handles of the stock objects: this base plus the GetStockObject index.
    Private Const STOCK_HANDLES As Integer = &H100
    ' The device context in use, its raster mode and the object selected into it.
    Private m_Dc As IntPtr
    Private m_DcMode As Integer
    Private m_DcObject As Integer

    ''' <summary>Takes up hdc; a device context not seen before starts with GDI's defaults.</summary>
    Private Sub UseDc(ByVal hdc As IntPtr)
        If hdc <> m_Dc Then
            m_Dc = hdc
            m_DcMode = R2_COPYPEN
            m_DcObject = GetStockObject(WHITE_BRUSH)
        End If
    End Sub

    Private Function SetROP2(ByVal hdc As IntPtr, ByVal fnDrawMode As Integer) As Boolean
        UseDc(hdc)
        m_DcMode = fnDrawMode
        Return True
    End Function

    Private Function GetStockObject(ByVal fnObject As Integer) As Integer
        Return STOCK_HANDLES + fnObject
    End Function

    ''' <summary>Selects hgdiObject into hdc; returns the object selected before.</summary>
    Private Function SelectObject(ByVal hdc As IntPtr, ByVal hgdiObject As Integer) As Integer
        UseDc(hdc)
        SelectObject = m_DcObject
        m_DcObject = hgdiObject
    End Function

    ''' <summary>
    ''' Fills the rectangle between the two corners with the selected stock brush (white, light
    ''' gray, gray, dark gray or black) XORed onto the pixels; nothing for an empty rectangle.
    ''' </summary>
    Private Function Rectangle(ByVal hdc As IntPtr, ByVal ulCornerX As Integer, ByVal ulCornerY As Integer, ByVal lrCornerX As Integer, ByVal lrCornerY As Integer) As Boolean
        UseDc(hdc)
        Dim area As Drawing.Rectangle = Drawing.Rectangle.FromLTRB(Math.Min(ulCornerX, lrCornerX), Math.Min(ulCornerY, lrCornerY), _
                                                                   Math.Max(ulCornerX, lrCornerX), Math.Max(ulCornerY, lrCornerY))
        If (m_DcMode <> R2_XORPEN And m_DcMode <> R2_NOTXORPEN) Or area.Width = 0 Or area.Height = 0 Then Return False
        Dim level As Integer = Math.Min(255, 256 - 64 * (m_DcObject - STOCK_HANDLES))
        ControlPaint.FillReversibleRectangle(picLogGraph.RectangleToScreen(area), Color.FromArgb(level, level, level))
        Return True
    End Function
End Class
