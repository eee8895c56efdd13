Imports System.IO
Partial Public Class frmTrend
    Inherits System.Windows.Forms.Form

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only managed components are released here. When called from the finalizer, disposing is
        ' False and components is left alone.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form must always dispose its own resources, whatever the value of disposing.
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer
    Friend WithEvents pnlListAndGraph As System.Windows.Forms.Panel
    Friend WithEvents pnlGraph As System.Windows.Forms.Panel
    Friend WithEvents chkData1 As System.Windows.Forms.CheckBox
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents chkData2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkData3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkData0 As System.Windows.Forms.CheckBox
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDownUp As System.Windows.Forms.Button
    Friend WithEvents btnRightLeft As System.Windows.Forms.Button
    Friend WithEvents btnUpDown As System.Windows.Forms.Button
    Friend WithEvents btnLeftRight As System.Windows.Forms.Button
    Friend WithEvents chkOnlyEvent As System.Windows.Forms.CheckBox
    Friend WithEvents rdoList As System.Windows.Forms.RadioButton
    Friend WithEvents rdoGraph As System.Windows.Forms.RadioButton
    Friend WithEvents chkEvent As System.Windows.Forms.CheckBox
    Friend WithEvents picLogGraph As System.Windows.Forms.PictureBox
    Friend WithEvents lvwLogList As System.Windows.Forms.ListView
    Friend WithEvents pnlList As System.Windows.Forms.Panel
    Friend WithEvents btnClipBoard As System.Windows.Forms.Button
    Friend WithEvents ttpLog As System.Windows.Forms.ToolTip
    Friend WithEvents hsbLogGraph As System.Windows.Forms.HScrollBar
    Friend WithEvents vsbLogGraph As System.Windows.Forms.VScrollBar
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents pnlBase As System.Windows.Forms.Panel
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents splGraph As System.Windows.Forms.Splitter
    Friend WithEvents splHeader As System.Windows.Forms.Splitter
    Friend WithEvents btnHeader As System.Windows.Forms.Button
    Friend WithEvents pnlOutput As System.Windows.Forms.Panel
    Friend WithEvents pnlHC As System.Windows.Forms.Panel
    Friend WithEvents rdoVOL As System.Windows.Forms.RadioButton
    Friend WithEvents rdoLEL As System.Windows.Forms.RadioButton
    Friend WithEvents lhdHeader As CalibrationStation.LogHeader

#Region "Window API Declare"
    ''' <summary>
    ''' Draw modes for SetROP2. With R2_XORPEN or R2_NOTXORPEN, drawing the same shape twice puts
    ''' the pixels back as they were.
    ''' </summary>
    Const R2_BLACK As Integer = 1                    'Pixel is always 0.
    Const R2_NOTMERGEPEN As Integer = 2              'Pixel is the inverse of the R2_MERGEPEN color.
    Const R2_MASKNOTPEN As Integer = 3               'Pixel is a combination of the colors in both the screen and in the inverse of the pen.
    Const R2_NOTCOPYPEN As Integer = 4               'Pixel is the inverse of the pen color.
    Const R2_MASKPENNOT As Integer = 5               'Pixel is a combination of the colors common to both the pen and the inverse of the screen.
    Const R2_NOT As Integer = 6                      'Pixel is the inverse of the screen color.
    Const R2_XORPEN As Integer = 7                   'Pixel is a combination of the colors in the pen and in the screen, but not in both.
    Const R2_NOTMASKPEN As Integer = 8               'Pixel is the inverse of the R2_MASKPEN color.
    Const R2_MASKPEN As Integer = 9                  'Pixel is a combination of the colors common to both the pen and the screen.
    Const R2_NOTXORPEN As Integer = 10               'Pixel is the inverse of the R2_XORPEN color.
    Const R2_NOP As Integer = 11                     'Pixel remains unchanged.
    Const R2_MERGENOTPEN As Integer = 12             'Pixel is a combination of the screen color and the inverse of the pen color.
    Const R2_COPYPEN As Integer = 13                 'Pixel is the pen color.
    Const R2_MERGEPENNOT As Integer = 14             'Pixel is a combination of the pen color and the inverse of the screen color.
    Const R2_MERGEPEN As Integer = 15                'Pixel is a combination of the pen color and the screen color.
    Const R2_WHITE As Integer = 16

    ''' <summary>
    ''' Indices passed to GetStockObject. NULL_BRUSH and HOLLOW_BRUSH are both 5, so they give the
    ''' same stock object. STOCK_LAST matches the highest index declared here.
    ''' </summary>
    Const WHITE_BRUSH As Integer = 0       'White Brush
    Const LTGRAY_BRUSH As Integer = 1      'Light Gray Brush
    Const GRAY_BRUSH As Integer = 2        'Gray Brush
    Const DKGRAY_BRUSH As Integer = 3      'Dark Grat Brush
    Const BLACK_BRUSH As Integer = 4       'Black Brush
    Const NULL_BRUSH As Integer = 5        'Hollow Brush
    Const HOLLOW_BRUSH As Integer = 5      'Hollow Brush
    Const WHITE_PEN As Integer = 6        'White  Pen
    Const BLACK_PEN As Integer = 7        'Black  Pen
    Const NULL_PEN As Integer = 8         'Null  Pen
    Const OEM_FIXED_FONT As Integer = 10  ' OEM Dependent Fixed Font
    Const ANSI_FIXED_FONT As Integer = 11
    Const ANSI_VAR_FONT As Integer = 12
    Const SYSTEM_FONT As Integer = 13           ' The System Font
    Const DEVICE_DEFAULT_FONT As Integer = 14  ' Device-Dependent Font
    Const DEFAULT_PALETTE As Integer = 15      '  Default Palette
    Const SYSTEM_FIXED_FONT As Integer = 16    ' Won't Be With Us Forever...
    Const STOCK_LAST As Integer = 16

    ''' <summary>
    ''' Pen styles passed as nPenStyle to CreatePen.
    ''' </summary>
    Const PS_SOLID As Integer = 0          'Solid Pen
    Const PS_DASH As Integer = 1           'The pen is dashed
    Const PS_DOT As Integer = 2            'The pen is dotted
    Const PS_DASHDOT As Integer = 3        'The pen has alternating dashes and dots
    Const PS_DASHDOTDOT As Integer = 4     'The pen has alternating dashes and double dots
    Const PS_NULL As Integer = 5           'The pen is invisible
    Const PS_INSIDEFRAME As Integer = 6    'Dotted Pen
    Const PS_USERSTYLE As Integer = 7
    Const PS_ALTERNATE As Integer = 8

#If Not STUBS Then
    ''' <summary>
    ''' Each hdc must be a device context handle, for example from Graphics.GetHdc. It has to be
    ''' released before that Graphics draws again. Rectangle leaves out its right and bottom edges.
    ''' </summary>
    Private Declare Function Rectangle Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal ulCornerX As Integer, ByVal ulCornerY As Integer, ByVal lrCornerX As Integer, ByVal lrCornerY As Integer) As Boolean
    Private Declare Function SetROP2 Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal fnDrawMode As Integer) As Boolean
    Private Declare Function GetStockObject Lib "gdi32.dll" (ByVal fnObject As Integer) As Integer
    Private Declare Function SelectObject Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal hgdiObject As Integer) As Integer
    Private Declare Function MoveToEx Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal lpPoint As POINTAPI) As Integer
    Private Declare Function LineTo Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal X As Integer, ByVal Y As Integer) As Integer
    Private Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObject As Integer) As Integer
    ''' <summary>
    ''' A handle from CreatePen must be freed with DeleteObject once it is no longer selected into a
    ''' device context. Handles from GetStockObject must not be deleted.
    ''' </summary>
    Private Declare Function CreatePen Lib "gdi32.dll" (ByVal nPenStyle As Integer, ByVal nWidth As Integer, ByVal crColor As Integer) As Integer
#End If
#End Region

    Private Const TYPE_EVENT As Integer = -1

    Private m_P1 As Point
    Private m_P2 As Point
    Private m_IsPaint As Boolean = False
    ''' <summary>
    ''' Field initializers run before the constructor body, so m_Graph exists before
    ''' InitializeComponent runs.
    ''' </summary>
    Private m_Graph As New CalibrationStation.General.Graph

    'Log save 정보
    Private m_LogID As Integer
    Private m_LogSerialNo As String
    Private m_LogSamID As String
    Private m_LogModel As String
    Private m_LogType As Integer
    Private m_LogSamDate As Date

    'logview column
    Private Const LVW_LOG_NO_COL As Integer = 0
    Private Const LVW_LOG_DATE_COL As Integer = 1
    Private Const LVW_LOG_GAS_COL As Integer = 2

    'Print
    Private m_SRforPrint As StreamReader
    Private m_CountPage As Integer
    Private m_TotalPage As Integer
    Private m_HeaderTitle As String = ""
    Private m_HeaderDateTime As String = ""
    Private m_LogColName As String = ""

    Private m_DoNotExec As Boolean = True

    Private Const DATABUFF As Integer = 100

    ''' <summary>
    ''' The WithEvents controls stay Nothing until InitializeComponent has run, so no control may be
    ''' touched before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
