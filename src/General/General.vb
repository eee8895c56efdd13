' Provides shared helpers for the application: a levelled text log, a resource string lookup, a
' ListView column comparer and a GDI+ chart drawer. AppLog checks each message's level against its
' Mode and writes through an auto-flushing StreamWriter that Open creates. Comparer is set up
' through Sorter and then called by the list view for pairs of ListViewItems. Graph holds the
' image size, margins, parallel X arrays and a collection of PointData series. Each Draw method
' resets the Graphics transform, recomputes its scales from that state and draws one part, so the
' state must be set before any Draw call.
Namespace General
Public Class AppLog
    Dim m_LogFileName As String
    Dim m_LogFileMode As IO.FileMode
    ''' <summary>
    ''' The stream and writer exist only after Open has run with a Mode other than NONE; Write,
    ''' WriteLine and Close expect Open to have created them.
    ''' </summary>
    Dim m_FileStream As IO.FileStream
    Dim m_StreamWriter As IO.StreamWriter
    Dim m_LogMode As EnumLogMode
#Region "Properties"
    ''' <summary>
    ''' Levels in rising order of detail: NONE turns every call into a no-op, RELEASE keeps only
    ''' messages not tagged DEBUG, and DEBUG keeps all of them.
    ''' </summary>
    Public Enum EnumLogMode
        [NONE]
        RELEASE
        [DEBUG]
    End Enum
    Public Property Mode() As EnumLogMode
        Get
            Mode = m_LogMode
        End Get
        Set(ByVal Mode As EnumLogMode)
            m_LogMode = Mode
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Does nothing while Mode is NONE, so Mode has to be set before Open is called. The Integer
    ''' mode is converted to IO.FileMode on assignment; for example, 2 becomes FileMode.Create and 6
    ''' becomes FileMode.Append. Text is encoded with the platform's default encoding.
    ''' </summary>
    Public Sub Open(ByVal logFileName As String, ByVal logFileMode As Integer)
        If m_LogMode = EnumLogMode.NONE Then Exit Sub
        m_LogFileName = logFileName
        m_LogFileMode = logFileMode
        m_FileStream = New IO.FileStream(m_LogFileName, m_LogFileMode)
        m_StreamWriter = New IO.StreamWriter(m_FileStream, System.Text.Encoding.Default)
        ' With AutoFlush, every Write and WriteLine reaches the file at once, so the log holds
        ' everything up to the last call even if Close never runs.
        m_StreamWriter.AutoFlush = True
    End Sub

    Public Sub Write(ByVal mode As EnumLogMode, ByVal logText As String)
        If m_LogMode = EnumLogMode.NONE Then Exit Sub
        ' A message tagged DEBUG is dropped when Mode is RELEASE; messages tagged NONE or RELEASE
        ' pass at both the RELEASE and DEBUG levels. Write adds no timestamp and no line end, so
        ' several calls can build up one line.
        If mode = EnumLogMode.DEBUG And m_LogMode = EnumLogMode.RELEASE Then Exit Sub
        m_StreamWriter.Write(logText)
    End Sub

    Public Sub WriteLine(ByVal mode As EnumLogMode, ByVal logText As String)
        If m_LogMode = EnumLogMode.NONE Then Exit Sub
        If mode = EnumLogMode.DEBUG And m_LogMode = EnumLogMode.RELEASE Then Exit Sub
        ' Each line starts with the current local date and time, in the default string form of
        ' Now, followed by one space.
        m_StreamWriter.WriteLine(Now & " " & logText)
    End Sub

    Public Sub Close()
        If m_LogMode = EnumLogMode.NONE Then Exit Sub
        ' Closing the writer also closes the FileStream beneath it, so Open has to run again
        ' before any further writes.
        m_StreamWriter.Close()
    End Sub
End Class

''' <summary>
''' Error codes kept in device.err and stored with the calibration and test results.
''' </summary>
Public Enum EnumResult
    INSUFFICIENT_FLOW = -4
    COMMUNICATION_ERROR = -5
    ZERO_CALIBRATION_FAIL = -6
    TIMEOUT = -7
    SYSTEM_ERROR = -9
End Enum

Public Class AppMessage
    ''' <summary>
    ''' Builds a ResourceManager from the runtime type of this instance, so the lookup uses that
    ''' type's resources. A new manager is created on every call. The Object that GetObject returns
    ''' is converted to String on return.
    ''' </summary>
    Public Function GetMessage(ByVal resStr As String) As String
        Dim resMng As New System.Resources.ResourceManager(Me.GetType)
        Return resMng.GetObject(resStr)
    End Function
End Class

''' <summary>
''' Compares ListViewItems by the text of one sub-item column, as a string, a Decimal or a Date, in
''' the order set through Sorter or the properties.
''' </summary>
Public Class Comparer
    Implements IComparer

    Private m_intCol As Integer         ' 定義目前要排序的行號
    Private m_enmSort As SortOrder      ' 定義升冪還是降冪
    Private m_SortType As SortType      ' 定義排序方式(字串/數值)
    ''' <summary>
    ''' Compare tests only for Ascending, so Descending (-1) or any other value sorts in reverse.
    ''' </summary>
    Public Enum SortOrder               ' 定義型別 - 升/降冪
        [Ascending] = 0
        [Descending] = -1
    End Enum
    Public Enum SortType                ' 定義型別 - (1)字串(2)數值(3)日期
        [ByString] = 0
        [ByDecimal] = 1
        [ByDateTime] = 2
    End Enum

    Public Property Col() As Int32
        Get
            Col = m_intCol
        End Get
        Set(ByVal Value As Int32)
            m_intCol = Value
        End Set
    End Property

    Public Property ColType() As SortType
        Get
            ColType = m_SortType
        End Get
        Set(ByVal Value As SortType)
            m_SortType = Value
        End Set
    End Property

    ' - Public Read/Write Only Property 定義排序方式
    ' - Property SortKind(Col) As SortOrder
    ' -   Get 讀取 Property
    Default Public Property SortKind(ByVal col As Int32) As SortOrder
        Get
            ' The getter reports the stored order only for the current sort column and Descending
            ' for every other column. For example, while column 0 is sorted, reading SortKind(2)
            ' yields Descending.
            If col = m_intCol Then
                SortKind = m_enmSort
            Else
                SortKind = SortOrder.Descending
            End If
        End Get

        Set(ByVal Value As SortOrder)
            ' The setter ignores col and changes only the order; the column itself is set through
            ' Col or Sorter.
            m_enmSort = Value
        End Set
    End Property

    ' - Constructor 型別初期化
    Public Sub New()
        ' Defaults are the first column, ascending, compared as text.
        m_intCol = 0                    ' - 預設以第一欄做排序
        m_enmSort = SortOrder.Ascending ' - 升冪
        m_SortType = SortType.ByString  ' - 以文字方式做排序
    End Sub

    ' - Public Shadows Function Compare(Obj1 As Object, Obj2 As Object, Col As Integer) As Integer
    ' - 實作排序介面
    Protected Shadows Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' If either item has too few sub-items for the column, Exit Function returns 0, so the
        ' pair counts as equal. Descending order comes from swapping x and y, not from negating
        ' the result. Text that CType cannot turn into a Decimal or a Date raises an exception out
        ' of the sort.
        Dim intCompareResult As Integer

        ' - Check the columns
        If CType(x, ListViewItem).SubItems.Count <= m_intCol Or CType(y, ListViewItem).SubItems.Count <= m_intCol Then Exit Function

        If m_SortType = SortType.ByDecimal Then
            If m_enmSort = SortOrder.Ascending Then
                ' ByDecimal compares numeric values, so "9" sorts before "10". ByString compares
                ' text culture-sensitively and puts "10" first, because '1' sorts before '9'.
                intCompareResult = Decimal.Compare(CType(CType(x, ListViewItem).SubItems(m_intCol).Text, Decimal), CType(CType(y, ListViewItem).SubItems(m_intCol).Text, Decimal))
            Else
                intCompareResult = Decimal.Compare(CType(CType(y, ListViewItem).SubItems(m_intCol).Text, Decimal), CType(CType(x, ListViewItem).SubItems(m_intCol).Text, Decimal))
            End If
        ElseIf m_SortType = SortType.ByDateTime Then
            If m_enmSort = SortOrder.Ascending Then
                intCompareResult = Date.Compare(CType(CType(x, ListViewItem).SubItems(m_intCol).Text, Date), CType(CType(y, ListViewItem).SubItems(m_intCol).Text, Date))
            Else
                intCompareResult = Date.Compare(CType(CType(y, ListViewItem).SubItems(m_intCol).Text, Date), CType(CType(x, ListViewItem).SubItems(m_intCol).Text, Date))
            End If
        Else
            If m_enmSort = SortOrder.Ascending Then
                intCompareResult = String.Compare(CType(x, ListViewItem).SubItems(m_intCol).Text, CType(y, ListViewItem).SubItems(m_intCol).Text)
            Else
                intCompareResult = String.Compare(CType(y, ListViewItem).SubItems(m_intCol).Text, CType(x, ListViewItem).SubItems(m_intCol).Text)
            End If
        End If

        Return intCompareResult
    End Function

    ' - Public Function Sorter (Col As Integer, SortKind As SortOrder) As IComparer
    ' - 定義方法, 然後輸出型別為 IComparer 的物件
    Public Function Sorter(ByVal Col As Int32, ByVal SortKind As SortOrder) As IComparer
        ' Sets the column and order, resets the type to ByString, and returns this same comparer
        ' so the caller can assign it as the list view's sorter.
        m_intCol = Col
        m_enmSort = SortKind
        m_SortType = SortType.ByString
        Sorter = Me
    End Function

    ''' <summary>
    ''' Same as the two-argument form, but the caller chooses the comparison type.
    ''' </summary>
    Public Function Sorter(ByVal Col As Int32, ByVal SortKind As SortOrder, ByVal Type As SortType) As IComparer
        m_intCol = Col
        m_enmSort = SortKind
        m_SortType = Type
        Sorter = Me
    End Function
End Class

''' <summary>
''' Margins mark out the plot area inside Width x Height. For example, a Width of 500 with the
''' default side margins of 40 and 30 leaves 430 plot pixels across.
''' </summary>
Public Class Graph
    Private m_Graphics As Graphics
    Private m_Height As Integer
    Private m_Width As Integer
    Private m_MarginLeft As Integer = 40
    Private m_MarginRight As Integer = 30
    Private m_MarginTop As Integer
    Private m_MarginBottom As Integer = 40
    ''' <summary>
    ''' All text and all label sizing use this font, taken from the system menu font.
    ''' </summary>
    Private m_Font As Font = New Font(System.Windows.Forms.SystemInformation.MenuFont, FontStyle.Regular)
    Private m_Brush As SolidBrush = New SolidBrush(Color.Black)
    ''' <summary>
    ''' A pen width of 0 draws one-pixel lines whatever the transform. The shared pen is used for
    ''' grid, cursor and data lines, while tick marks use a local black pen.
    ''' </summary>
    Private m_Pen As Pen = New Pen(Color.Black, 0)
    Private m_StrFormatYLabel As StringFormat = New StringFormat
    ''' <summary>
    ''' Raw Y values are divided by this before they are formatted as labels, so with 10 a stored
    ''' 250 is labelled from 25.
    ''' </summary>
    Private m_DataMagnification As Integer
    Private m_MinX As Integer = 0
    Private m_MaxX As Integer = 0
    Private m_DefMinX As Integer = 0
    Private m_DefMaxX As Integer = 0
    Private m_OldMinX As Integer = 0
    Private m_OldMaxX As Integer = 0
    Private m_OldValX As Integer = 0
    Private m_OldValY As Integer = 0
    ''' <summary>
    ''' DataDate, DataType, DataX and DataXLabel are parallel arrays indexed by sample. Only samples
    ''' whose DataType is 0 are plotted or labelled, and m_DataUBound comes from DataType alone.
    ''' </summary>
    Private m_DataDate() As DateTime
    Private m_DataType() As Integer
    Private m_DataX() As Integer
    Private m_DataXLabel() As String
    Private m_DataUBound As Integer
    Private m_PointDatas As PointDataCollection = New PointDataCollection
    ''' <summary>
    ''' When False, DrawGraphLine divides series that have a nonzero LEL value by that value, and
    ''' "%LEL" series are tagged (V) instead of (L).
    ''' </summary>
    Private m_LEL As Boolean = True
    ''' <summary>
    ''' One plotted series: its current Y view range (MinY/MaxY), its defined range
    ''' (DefMinY/DefMaxY) used for tick spacing and clamping, Y samples aligned with the graph's
    ''' DataX, and its label settings.
    ''' </summary>
    Public Class PointData
        Private m_SensorNo As Integer = 0
        Private m_MinY As Integer = 0
        Private m_MaxY As Integer = 0
        Private m_DefMinY As Integer = 0
        Private m_DefMaxY As Integer = 0
        Private m_OldMinY As Integer = 0
        Private m_OldMaxY As Integer = 0
        Private m_DataY() As Integer
        ''' <summary>
        ''' X pixel of this series' Y labels; DrawGraphYLabel counts a negative value back from the
        ''' right edge of the image.
        ''' </summary>
        Private m_PosX As Integer = 0
        Private m_Caption As String = ""
        Private m_Unit As String = ""
        ''' <summary>
        ''' Passed with every label value to the formatting helper.
        ''' </summary>
        Private m_Digit As Single = 1
        ''' <summary>
        ''' Divisor for this series' samples when the graph's LEL flag is False; 0 means no
        ''' division.
        ''' </summary>
        Private m_LEL As Single = 0

#Region "Properties"
        Public Property LEL() As Single
            Get
                Return m_LEL
            End Get
            Set(ByVal Value As Single)
                m_LEL = Value
            End Set
        End Property
        Public Property SensorNo() As Integer
            Get
                Return m_SensorNo
            End Get
            Set(ByVal Value As Integer)
                m_SensorNo = Value
            End Set
        End Property
        Public Property MinY() As Integer
            Get
                Return m_MinY
            End Get
            Set(ByVal Value As Integer)
                m_MinY = Value
            End Set
        End Property
        Public Property MaxY() As Integer
            Get
                Return m_MaxY
            End Get
            Set(ByVal Value As Integer)
                m_MaxY = Value
            End Set
        End Property

        Public Property DefMinY() As Integer
            Get
                Return m_DefMinY
            End Get
            Set(ByVal Value As Integer)
                m_DefMinY = Value
            End Set
        End Property

        Public Property DefMaxY() As Integer
            Get
                Return m_DefMaxY
            End Get
            Set(ByVal Value As Integer)
                m_DefMaxY = Value
            End Set
        End Property

        Public Property OldMinY() As Integer
            Get
                Return m_OldMinY
            End Get
            Set(ByVal Value As Integer)
                m_OldMinY = Value
            End Set
        End Property

        Public Property OldMaxY() As Integer
            Get
                Return m_OldMaxY
            End Get
            Set(ByVal Value As Integer)
                m_OldMaxY = Value
            End Set
        End Property

        Public Property DataY() As Integer()
            Get
                Return m_DataY
            End Get
            Set(ByVal Value As Integer())
                m_DataY = Value
            End Set
        End Property

        Public Property PosX() As Integer
            Get
                Return m_PosX
            End Get
            Set(ByVal Value As Integer)
                m_PosX = Value
            End Set
        End Property

        Public Property Caption() As String
            Get
                Return m_Caption
            End Get
            Set(ByVal Value As String)
                m_Caption = Value
            End Set
        End Property

        Public Property Unit() As String
            Get
                Return m_Unit
            End Get
            Set(ByVal Value As String)
                m_Unit = Value
            End Set
        End Property

        Public Property Digit() As Single
            Get
                Return m_Digit
            End Get
            Set(ByVal Value As Single)
                m_Digit = Value
            End Set
        End Property
#End Region
    End Class
    ''' <summary>
    ''' Typed list of PointData; every Draw method addresses a series by its index here.
    ''' </summary>
    Public Class PointDataCollection
        Inherits CollectionBase

        Public Sub Add(ByVal pntData As PointData)
            Me.List.Add(pntData)
        End Sub

        Public Sub Remove(ByVal idx As Integer)
            ' An index outside 0 to Count - 1 is ignored instead of raising an error.
            If idx > Me.Count - 1 Or idx < 0 Then Exit Sub
            Me.List.RemoveAt(idx)
        End Sub

        Default Public ReadOnly Property Item(ByVal idx As Integer) As PointData
            Get
                ' The index is not checked here, so an out-of-range index raises an error from the
                ' underlying list.
                Return CType(Me.List.Item(idx), PointData)
            End Get
        End Property
    End Class


#Region "Property"
    Public Property LEL() As Boolean
        Get
            Return m_LEL
        End Get
        Set(ByVal value As Boolean)
            m_LEL = value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return m_Width
        End Get
        Set(ByVal Value As Integer)
            m_Width = Value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return m_Height
        End Get
        Set(ByVal Value As Integer)
            m_Height = Value
        End Set
    End Property

    Public Property Graphics() As Graphics
        Get
            Return m_Graphics
        End Get
        Set(ByVal Value As Graphics)
            m_Graphics = Value
        End Set
    End Property

    Public Property MarginLeft() As Integer
        Get
            Return m_MarginLeft
        End Get
        Set(ByVal Value As Integer)
            m_MarginLeft = Value
        End Set
    End Property

    Public Property MarginRight() As Integer
        Get
            Return m_MarginRight
        End Get
        Set(ByVal Value As Integer)
            m_MarginRight = Value
        End Set
    End Property

    Public Property MarginTop() As Integer
        Get
            Return m_MarginTop
        End Get
        Set(ByVal Value As Integer)
            m_MarginTop = Value
        End Set
    End Property

    Public Property MarginBottom() As Integer
        Get
            Return m_MarginBottom
        End Get
        Set(ByVal Value As Integer)
            m_MarginBottom = Value
        End Set
    End Property

    Public Property Font() As Font
        Get
            Return m_Font
        End Get
        Set(ByVal Value As Font)
            m_Font = Value
        End Set
    End Property

    Public Property Brush() As SolidBrush
        Get
            Return m_Brush
        End Get
        Set(ByVal Value As SolidBrush)
            m_Brush = Value
        End Set
    End Property

    Public Property Pen() As Pen
        Get
            Return m_Pen
        End Get
        Set(ByVal Value As Pen)
            m_Pen = Value
        End Set
    End Property

    Public Property StrFormatYLabel() As StringFormat
        Get
            Return m_StrFormatYLabel
        End Get
        Set(ByVal Value As StringFormat)
            m_StrFormatYLabel = Value
        End Set
    End Property

    Public Property DataDate() As Date()
        Get
            Return m_DataDate
        End Get
        Set(ByVal Value As Date())
            m_DataDate = Value
        End Set
    End Property

    Public Property DataType() As Integer()
        Get
            Return m_DataType
        End Get
        Set(ByVal Value As Integer())
            m_DataType = Value
            ' DataUBound follows only DataType, so DataType has to be assigned, and be as long as
            ' DataX and DataXLabel, before the drawing loops run.
            m_DataUBound = m_DataType.GetUpperBound(0)
        End Set
    End Property

    Public Property DataX() As Integer()
        Get
            Return m_DataX
        End Get
        Set(ByVal Value As Integer())
            m_DataX = Value
        End Set
    End Property

    Public Property DataXLabel() As String()
        Get
            Return m_DataXLabel
        End Get
        Set(ByVal Value As String())
            m_DataXLabel = Value
        End Set
    End Property

    Public ReadOnly Property DataUBound() As Integer
        Get
            Return m_DataUBound
        End Get
    End Property

    Public Property PointDatas() As PointDataCollection
        Get
            Return m_PointDatas
        End Get
        Set(ByVal Value As PointDataCollection)
            m_PointDatas = Value
        End Set
    End Property

    ''' <summary>
    ''' Every X scale is the plot width divided by MaxX - MinX, so MaxX has to differ from MinX.
    ''' </summary>
    Public Property MinX() As Integer
        Get
            Return m_MinX
        End Get
        Set(ByVal Value As Integer)
            m_MinX = Value
        End Set
    End Property

    Public Property MaxX() As Integer
        Get
            Return m_MaxX
        End Get
        Set(ByVal Value As Integer)
            m_MaxX = Value
        End Set
    End Property

    Public Property DefMinX() As Integer
        Get
            Return m_DefMinX
        End Get
        Set(ByVal Value As Integer)
            m_DefMinX = Value
        End Set
    End Property

    Public Property DefMaxX() As Integer
        Get
            Return m_DefMaxX
        End Get
        Set(ByVal Value As Integer)
            m_DefMaxX = Value
        End Set
    End Property

    Public Property OldMinX() As Integer
        Get
            Return m_OldMinX
        End Get
        Set(ByVal Value As Integer)
            m_OldMinX = Value
        End Set
    End Property

    Public Property OldMaxX() As Integer
        Get
            Return m_OldMaxX
        End Get
        Set(ByVal Value As Integer)
            m_OldMaxX = Value
        End Set
    End Property

    Public Property OldValX() As Integer
        Get
            Return m_OldValX
        End Get
        Set(ByVal Value As Integer)
            m_OldValX = Value
        End Set
    End Property

    Public Property OldValY() As Integer
        Get
            Return m_OldValY
        End Get
        Set(ByVal Value As Integer)
            m_OldValY = Value
        End Set
    End Property

    Public Property DataMagnification() As Integer
        Get
            Return m_DataMagnification
        End Get
        Set(ByVal Value As Integer)
            m_DataMagnification = Value
        End Set
    End Property
#End Region

    ' =================================================================================================================
    ' - Graph Method
    ' =================================================================================================================
    Public Sub DrawGraphFrameLine()
        ' - 檢查圖的有效範圍
        If (m_Height - (m_MarginTop + m_MarginBottom)) <= 0 Or (m_Width - (m_MarginLeft + m_MarginRight)) <= 0 Then
            ' No plot area remains when the margins fill the image, so nothing is drawn.
            Exit Sub
        End If

        ' - 設定畫筆
        Dim pen As Pen
        ' The transform is reset before drawing so the frame sits at the margins in image pixels,
        ' whatever transform an earlier Draw call left behind.
        pen = New Pen(Color.Black, 0)

        ' - 重新設定 graphics 初始值
        m_Graphics.ResetTransform()

        ' - 畫 graph 外框
        m_Graphics.DrawRectangle(pen, m_MarginLeft, m_MarginTop, m_Width - (m_MarginLeft + m_MarginRight), m_Height - (m_MarginTop + m_MarginBottom))
        pen.Dispose()
    End Sub

    ''' <summary>
    ''' Sets the translation shared by the plotting methods: the origin moves to the plot's
    ''' bottom-left corner, then shifts so data point (x, y) lands at (x * dataY, y * intervalY).
    ''' Here dataY is the X scale, and intervalY is negative so larger values rise. For example, a
    ''' 430 by 260 pixel plot showing X from 0 to 100 and Y from 0 to 1000 gives 4.3 and -0.26.
    ''' </summary>
    Public Sub DrawGraphYLabel(ByVal idx As Integer)
        Dim maxY As Int32, minY As Int32, business As Int32
        Dim dataY As Single, intervalY As Single
        Dim stepY, labelYPrev, labelHeight, valueY As Integer
        Dim strY As String
        Dim deadline As Integer
        Dim minX As Integer
        Dim maxX As Integer
        Dim labelX As Integer

        ' - 檢查圖的有效範圍
        If (m_Height - (m_MarginTop + m_MarginBottom)) <= 0 Or (m_Width - (m_MarginLeft + m_MarginRight)) <= 0 Then Exit Sub

        ' - 取最小 X 軸值
        minX = m_MinX

        ' - 取最大 X 軸值
        maxX = m_MaxX

        ' - 取最小 Y 軸值
        minY = m_PointDatas(idx).MinY

        ' - 取最大 Y 軸值
        maxY = m_PointDatas(idx).MaxY

        ' - 取 Y 軸標籤的 X 座標
        labelX = m_PointDatas(idx).PosX

        ' - 計算 X 軸 座標對應像素的乘數
        dataY = (m_Width - (m_MarginLeft + m_MarginRight)) / (maxX - minX)

        ' - 計算 Y 軸 座標對應像素的乘數
        intervalY = -((m_Height - (m_MarginTop + m_MarginBottom)) / (maxY - minY))

        ' - 重新設定 graphics 初始值
        m_Graphics.ResetTransform()

        ' - 設定 graphics 起始座標為圖的左下角(原點)
        m_Graphics.TranslateTransform(m_MarginLeft, m_Height - m_MarginBottom)

        ' - 將 graphics 起始座標設定為最小 X, Y軸值 所對用的座標
        m_Graphics.TranslateTransform(CInt((0 - minX) * dataY), CInt((0 - minY) * intervalY))

        ' - 獲取 Y 軸最小有效值
        business = 0

        ' - 獲取 Y 軸最大定義值
        deadline = m_PointDatas(idx).DefMaxY

        ' - 設定刻度間隔
        If deadline / 10 * 1 >= maxY - minY Then
            ' Tick spacing depends on how much of the defined maximum is in view. With DefMaxY
            ' 1000, a range of 80 is within 100 and gives steps of 10, a range of 400 is within
            ' 500 and gives 50, and the full 1000 gives 100.
            stepY = CInt((deadline - business) / 100)
        ElseIf deadline / 10 * 5 >= maxY - minY Then
            stepY = CInt((deadline - business) / 20)
        Else
            stepY = CInt((deadline - business) / 10)
        End If

        ' A PosX of -20 on a 500-pixel-wide image puts the labels at pixel 480. Subtracting
        ' OffsetX then turns that image pixel into the translated coordinates.
        If labelX < 0 Then labelX = m_Width + labelX

        ' - 設定起始座標 X 軸值
        labelX = CInt(labelX - m_Graphics.Transform.OffsetX)

        ' - 設定畫筆
        Dim pen As Pen
        ' Labels run from 0 up to maxY in steps of stepY, and only those at or above minY are
        ' printed, right-aligned at labelX and centred on their value. A label for maxY itself
        ' follows when the last tick label lies more than one label height below it. The caption
        ' is placed above the plot's top edge.
        pen = New Pen(Color.Black, 0)

        ' - 獲取標籤字串高度
        labelHeight = CInt(m_Font.GetHeight(m_Graphics))

        ' - 設定文字對齊方式
        m_StrFormatYLabel.Alignment = StringAlignment.Far

        ' - 印出 Y 軸刻度
        For valueY = business To maxY Step stepY
            ' - Y 軸值超過最小值才印出睁度值
            If valueY >= minY Then
                ' - 將 Y 軸值轉成字串
                strY = g_ClsOther.DigitToFormat2(CSng(valueY / m_DataMagnification), m_PointDatas(idx).Digit)
                ' - 獲取圖片有效起始 Y 軸座標
                labelYPrev = CInt(CInt(valueY * intervalY) - labelHeight / 2)
                ' - 畫刻度值
                m_Graphics.DrawString(strY, m_Font, m_Brush, labelX, labelYPrev, m_StrFormatYLabel)
            End If
        Next valueY

        ' - 印出 最後一個 Y 軸 值
        If (labelYPrev - (CInt(maxY * intervalY) - labelHeight / 2)) > labelHeight Then
            ' - 將 Y 軸值轉成字串
            strY = g_ClsOther.DigitToFormat2(CSng(maxY / m_DataMagnification), m_PointDatas(idx).Digit)
            ' - 獲取圖片有效起始 Y 軸座標
            labelYPrev = CInt(CInt(maxY * intervalY) - labelHeight / 2)
            ' - 畫刻度值
            m_Graphics.DrawString(strY, m_Font, m_Brush, labelX, labelYPrev, m_StrFormatYLabel)
        End If

        ' - 獲取 Y 軸標題開始座標
        valueY = CInt(m_MarginTop - (m_Font.GetHeight(m_Graphics) / 2.0F) - m_Graphics.Transform.OffsetY)

        ' - 印出 Y 軸標題
        m_Graphics.DrawString(m_PointDatas(idx).Caption, m_Font, m_Brush, labelX, valueY - labelHeight, m_StrFormatYLabel)

        ' "%LEL" series get a second tag line above the caption: (L) while the graph's LEL flag is
        ' True, (V) otherwise.
        If m_PointDatas(idx).Unit = "%LEL" Then
            If LEL Then
                m_Graphics.DrawString("(L)", m_Font, m_Brush, labelX, valueY - (labelHeight * 2), m_StrFormatYLabel)
            Else
                m_Graphics.DrawString("(V)", m_Font, m_Brush, labelX, valueY - (labelHeight * 2), m_StrFormatYLabel)
            End If
        End If
        pen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the horizontal ticks and grid lines for series 0 only, using its Y ranges. Here
    ''' business is DefMinY and affects only the step size.
    ''' </summary>
    Public Sub DrawGraphYGraduation()
        Dim minY As Int32, maxY As Int32, business As Int32
        Dim dataY As Single, intervalY As Single
        Dim stepY, valueY As Integer
        Dim gradYPrev As Single
        Dim deadline As Integer
        Dim minX As Integer
        Dim maxX As Integer

        ' - 檢查圖的有效範圍
        If (m_Height - (m_MarginTop + m_MarginBottom)) <= 0 Or (m_Width - (m_MarginLeft + m_MarginRight)) <= 0 Then Exit Sub

        ' - 取最小 X 軸值
        minX = m_MinX

        ' - 取最大 X 軸值
        maxX = m_MaxX

        ' - 取最小 Y 軸值
        minY = CInt(m_PointDatas(0).MinY)

        ' - 取最大 Y 軸值
        maxY = CInt(m_PointDatas(0).MaxY)

        ' - 計算 X 軸 座標對應像素的乘數
        dataY = (m_Width - (m_MarginLeft + m_MarginRight)) / (maxX - minX)

        ' - 計算 Y 軸 座標對應像素的乘數
        intervalY = -((m_Height - (m_MarginTop + m_MarginBottom)) / (maxY - minY))

        ' - 重新設定 graphics 初始值
        m_Graphics.ResetTransform()

        ' - 設定 graphics 起始座標為圖的左下角(原點)
        m_Graphics.TranslateTransform(m_MarginLeft, m_Height - m_MarginBottom)

        ' - 將 graphics 起始座標設定為最小 X, Y軸值 所對用的座標
        m_Graphics.TranslateTransform(CInt((0 - minX) * dataY), CInt((0 - minY) * intervalY))

        ' - 獲取 Y 軸最小定義值
        business = m_PointDatas(0).DefMinY

        ' - 獲取 Y 軸最大定義值
        deadline = m_PointDatas(0).DefMaxY

        ' - 設定刻度間隔
        If deadline / 10 * 1 >= maxY - minY Then
            stepY = CInt((deadline - business) / 100)
        ElseIf deadline / 10 * 5 >= maxY - minY Then
            stepY = CInt((deadline - business) / 20)
        Else
            stepY = CInt((deadline - business) / 10)
        End If

        ' - 設定畫筆
        Dim pen As Pen
        ' Marks start at 0, not at minY, and values below minY are skipped. When DefMinY is 0, the
        ' ticks fall on the same multiples as the labels that DrawGraphYLabel prints for series 0.
        pen = New Pen(Color.Black, 0)

        ' - 印出 Y 軸刻度
        For valueY = 0 To maxY Step stepY
            ' - 獲取圖片有效起始 Y 軸座標
            gradYPrev = valueY * intervalY
            ' - 畫刻度
            If valueY >= minY Then
                ' A 4-pixel tick just left of the plot, since minX * dataY is the left border
                ' after translation.
                m_Graphics.DrawLine(pen, CInt(minX * dataY), gradYPrev, CInt(minX * dataY) - 4, gradYPrev)
                ' A grid line across the whole visible X range, drawn with the shared pen.
                m_Graphics.DrawLine(m_Pen, CInt(minX * dataY), gradYPrev, CInt(maxX * dataY), gradYPrev)
            End If
        Next valueY
        pen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws vertical grid lines, ticks and text labels for samples whose DataType is 0, thinning
    ''' them so labels do not overlap. Y is in plain pixels here (dataY = -1), so maxY is the plot
    ''' height and maxY * dataY is the top edge.
    ''' </summary>
    Public Sub DrawGraphXLabel()
        Dim intervalX As Integer
        Dim minX As Int32, maxX As Int32
        Dim minY As Integer, maxY As Integer
        Dim dataX As Single, dataY As Single
        Dim idx1, idx2 As Integer
        Dim pen As Pen
        Dim displayX As Integer
        Dim lbl As Label
        Dim dcounter, lidx As Integer

        ' - 檢查圖的有效範圍
        If m_Height <= (m_MarginTop + m_MarginBottom) Or m_Width <= (m_MarginLeft + m_MarginRight) Then
            Exit Sub
        End If

        ' - 取最小 X 軸值
        minX = m_MinX

        ' - 取最大 X 軸值
        maxX = m_MaxX

        ' - 取最小 Y 軸值
        minY = 0

        ' - 取最大 Y 軸值
        maxY = m_Height - (m_MarginTop + m_MarginBottom)

        ' - 計算 X 軸 座標對應像素的乘數
        dataX = (m_Width - (m_MarginLeft + m_MarginRight)) / (m_MaxX - m_MinX)

        ' - 計算 Y 軸 座標對應像素的乘數
        dataY = -1

        ' - 重新設定 graphics 初始值
        m_Graphics.ResetTransform()

        ' - 設定 graphics 起始座標為圖的左下角(原點)
        m_Graphics.TranslateTransform(m_MarginLeft, m_Height - m_MarginBottom)

        ' - 將 graphics 起始座標設定為最小 X, Y軸值 所對用的座標
        m_Graphics.TranslateTransform(CInt((0 - minX) * dataX), CInt((0 - minY) * dataY))

        ' The Label is never shown. Its preferred width, that of the first X label in this font,
        ' sets label spacing and centring (Mono leaves an AutoSize label that is never laid out 0 wide).
        lbl = New Label
        lbl.Visible = False
        lbl.Font = m_Font
        lbl.AutoSize = True
        ' Every label is assumed to be as wide as the first one.
        lbl.Text = m_DataXLabel(0)

        ' Finds the first sample whose DataType is 0; the next such sample gives the pixel gap
        ' between neighbouring labels.
        For idx1 = 0 To m_DataUBound
            If m_DataType(idx1) <> 0 Then Continue For
            Exit For
        Next idx1

        For idx2 = idx1 + 1 To m_DataUBound
            If m_DataType(idx2) <> 0 Then Continue For
            ' -Int(-v) rounds up. A 60-pixel label over samples 5 units apart at 4.3 pixels per
            ' unit (21.5 pixels) gives 2.79, so intervalX is 3 and every third sample is labelled.
            intervalX = -Int(-(lbl.PreferredWidth / (m_DataX(idx2) * dataX - m_DataX(idx1) * dataX)))
            Exit For
        Next idx2
        ' When no second valid sample exists, intervalX stays 0 and is raised to 1.
        If intervalX < 1 Then intervalX = 1

        ' - 設定畫筆
        pen = New Pen(Color.Black, 0)

        ' dcounter counts valid samples from the start of the arrays, including those left of
        ' MinX, so the thinning is counted from the first valid sample, not from the first visible
        ' one.
        dcounter = 0

        For lidx = 0 To m_DataUBound
            ' Stops at the first sample beyond MaxX, and no later sample is drawn, so DataX is
            ' expected to rise.
            If m_DataX(lidx) > m_MaxX Then Exit For
            If m_DataType(lidx) <> 0 Then Continue For

            If m_DataX(lidx) >= minX Then
                If dcounter Mod intervalX = 0 Then
                    displayX = CInt(m_DataX(lidx) * dataX)
                    ' - 畫刻度
                    m_Graphics.DrawLine(pen, displayX, minY * dataY, displayX, minY * dataY + 4)
                    ' - 畫橫線
                    m_Graphics.DrawLine(m_Pen, displayX, minY * dataY, displayX, maxY * dataY)
                    ' Moves left by half the label width so the text is centred under its tick.
                    displayX = CInt(displayX - lbl.PreferredWidth / 2)
                    ' - 畫刻度值
                    m_Graphics.DrawString(m_DataXLabel(lidx), m_Font, m_Brush, displayX, minY * dataY + 5)
                End If
            End If

            ' Reached only for valid samples, since Continue For skips the increment.
            dcounter += 1
        Next lidx
        pen.Dispose()
        lbl.Dispose()
    End Sub

    ''' <summary>
    ''' Centres the text horizontally over the plot area, 38 pixels above the top margin line, in
    ''' untransformed image pixels.
    ''' </summary>
    Public Sub DrawGraphHeader(ByVal headerStr As String)
        ' - 檢查圖的有效範圍
        If m_Height <= (m_MarginTop + m_MarginBottom) Or m_Width <= (m_MarginLeft + m_MarginRight) Then
            Exit Sub
        End If

        Dim displayX, displayY As Integer, strFormat As StringFormat

        ' - 重新設定 graphics 初始值
        m_Graphics.ResetTransform()

        ' - 獲取 header 座標值
        displayX = CInt(((m_Width - (m_MarginLeft + m_MarginRight)) / 2) + m_MarginLeft)
        displayY = m_MarginTop - 38

        ' - 設定文字對齊方式
        strFormat = New StringFormat
        strFormat.Alignment = StringAlignment.Center

        ' - 輸出 header 標題
        m_Graphics.DrawString(headerStr, m_Font, m_Brush, displayX, displayY, strFormat)
    End Sub

    Public Sub DrawGraphFooter(ByVal footerStr As String)
        ' - 檢查圖的有效範圍
        If m_Height <= (m_MarginTop + m_MarginBottom) Or m_Width <= (m_MarginLeft + m_MarginRight) Then
            Exit Sub
        End If

        Dim displayX, displayY As Integer, strFormat As StringFormat

        ' - 重新設定 graphics 初始值
        m_Graphics.ResetTransform()

        ' - 獲取 footer 座標值
        displayX = CInt(((m_Width - (m_MarginLeft + m_MarginRight)) / 2) + m_MarginLeft)
        ' One font height plus 6 pixels below the plot's bottom edge, just under the X labels,
        ' which DrawGraphXLabel places 5 pixels below the axis.
        displayY = CInt(m_Height - m_MarginBottom + CInt(m_Font.GetHeight(m_Graphics)) + 4 + 2)

        ' - 設定文字對齊方式
        strFormat = New StringFormat
        strFormat.Alignment = StringAlignment.Center

        ' - 輸出 footer 標題
        m_Graphics.DrawString(footerStr, m_Font, m_Brush, displayX, displayY, strFormat)
    End Sub

    ''' <summary>
    ''' Draws series idx as straight segments between consecutive samples whose DataType is 0,
    ''' clipped to the visible ranges. lineMaxY and lineMinY hold the X values of the previous and
    ''' current samples. maxY and minY are reused for their Y values once the scales are computed.
    ''' </summary>
    Public Sub DrawGraphLine(ByVal idx As Integer)
        Dim minX, maxX, minY, maxY, i, j As Int32, iLel As Int32, lelFactor As Single, dataX As Single, intervalY As Single
        Dim lineMinY, lineMaxY As Integer

        ' - 檢查圖的有效範圍
        If m_Height <= (m_MarginTop + m_MarginBottom) Or m_Width <= (m_MarginLeft + m_MarginRight) Then
            Exit Sub
        End If

        ' - 取最小 X 軸值
        minX = m_MinX

        ' - 取最大 X 軸值
        maxX = m_MaxX

        ' - 取最小 Y 軸值
        minY = m_PointDatas(idx).MinY

        ' - 取最大 Y 軸值
        maxY = m_PointDatas(idx).MaxY

        ' - 取坐標軸 X 軸座標
        lineMinY = m_PointDatas(idx).PosX

        ' - 計算 X 軸 座標對應像素的乘數
        dataX = (m_Width - (m_MarginLeft + m_MarginRight)) / (maxX - minX)

        ' - 計算 Y 軸 座標對應像素的乘數
        intervalY = -((m_Height - (m_MarginTop + m_MarginBottom)) / (maxY - minY))

        ' - 重新設定 graphics 初始值
        m_Graphics.ResetTransform()

        ' - 設定 graphics 起始座標為圖的左下角(原點)
        m_Graphics.TranslateTransform(m_MarginLeft, m_Height - m_MarginBottom)

        ' - 將 graphics 起始座標設定為最小 X, Y軸值 所對用的座標
        m_Graphics.TranslateTransform(CInt((0 - minX) * dataX), CInt((0 - minY) * intervalY))

        ' - 設定顯示區域
        m_Graphics.SetClip(New Rectangle(CInt(minX * dataX), CInt(minY * intervalY), CInt((maxX - minX) * dataX), CInt((maxY - minY) * intervalY)))

        ' - 尋找第一個有效值
        For i = 0 To m_DataUBound - 1
            ' The first valid sample starts the first segment. If none is found, i ends at
            ' m_DataUBound and the next loop draws nothing.
            If m_DataType(i) <> 0 Then Continue For
            Exit For
        Next i

        ' A nonzero series LEL divides the samples only while the graph's LEL flag is False. For
        ' example, with LEL 5 a stored 250 is drawn as 50.
        If Not m_LEL AndAlso m_PointDatas(idx).LEL Then
            iLel = 1
        Else
            iLel = 0
        End If
        If iLel Then
            lelFactor = m_PointDatas(idx).LEL
        Else
            lelFactor = 1
        End If

        ' - 開始輸出 plot 坐標
        For j = i + 1 To m_DataUBound
            If m_DataType(j) <> 0 Then Continue For

            ' Stops once the previous sample is past MaxX. A segment is drawn when it ends at or
            ' after MinX and starts at or before MaxX, so segments crossing either edge are drawn
            ' and then cut by the clip.
            lineMaxY = m_DataX(i)
            ' - 超出顯示範圍就離開
            If lineMaxY > m_MaxX Then Exit For
            lineMinY = m_DataX(j)

            ' - 在顯示範圍內才輸出 plot 座標
            If lineMinY >= minX And lineMaxY <= maxX Then
                ' - 檢查資料是否超出座標範圍
                maxY = CInt(m_PointDatas(idx).DataY(i) / lelFactor)
                ' Values above DefMaxY are drawn at DefMaxY, as are values that divide by
                ' DataMagnification to exactly -2, such as -20 with a magnification of 10.
                If (maxY / m_DataMagnification) = -2 OrElse maxY > m_PointDatas(idx).DefMaxY Then maxY = m_PointDatas(idx).DefMaxY
                minY = CInt(m_PointDatas(idx).DataY(j) / lelFactor)
                ' After each valid sample i moves to j, so a single segment bridges any samples
                ' with a nonzero DataType in between.
                If (minY / m_DataMagnification) = -2 OrElse minY > m_PointDatas(idx).DefMaxY Then minY = m_PointDatas(idx).DefMaxY

                ' - 輸出 plot 座標
                m_Graphics.DrawLine(m_Pen, lineMaxY * dataX, maxY * intervalY, lineMinY * dataX, minY * intervalY)
            End If

            ' - 將前一個值改為下一個有效值 
            i = j
        Next j

        ' - 解除顯示區域
        m_Graphics.ResetClip()
    End Sub

    ''' <summary>
    ''' Reverses the plot mapping for series idx, turning an image pixel such as a mouse position
    ''' into X and Y data values without the Graphics transform. With a 500 by 300 image, margins 40
    ''' left, 30 right, 0 top and 40 bottom, X 0 to 100 and Y 0 to 1000, pixel (255, 130) gives X
    ''' (255 - 40) / 4.3 = 50 and Y (130 - 260) / -0.26 = 500.
    ''' </summary>
    Public Function TranslatePoint(ByVal pnt1 As Point, ByVal idx As Integer) As Point
        Dim minX, maxX, minY, maxY As Integer
        Dim dataX, intervalY As Single
        ' - 取最小 X 軸值
        minX = m_MinX

        ' - 取最大 X 軸值
        maxX = m_MaxX

        ' - 取最小 Y 軸值
        minY = m_PointDatas(idx).MinY

        ' - 取最大 Y 軸值
        maxY = m_PointDatas(idx).MaxY

        ' - 計算 X 軸 座標對應像素的乘數
        dataX = (m_Width - (m_MarginLeft + m_MarginRight)) / (maxX - minX)

        ' - 計算 Y 軸 座標對應像素的乘數
        intervalY = -((m_Height - (m_MarginTop + m_MarginBottom)) / (maxY - minY))

        TranslatePoint.X = CInt((pnt1.X - m_MarginLeft) / dataX + minX)
        TranslatePoint.Y = CInt((pnt1.Y - (m_Height - m_MarginBottom)) / intervalY + minY)
    End Function

    ''' <summary>
    ''' Draws a full-height vertical line at the X of sample cnt when it lies between MinX and MaxX.
    ''' cnt indexes DataX directly and is not checked against DataType.
    ''' </summary>
    Public Sub DrawCursor(ByVal cnt As Integer)
        Dim minX As Int32, maxX As Int32
        Dim minY As Integer, maxY As Integer
        Dim dataX As Single, dataY As Single
        Dim gradX As Integer

        ' - 檢查圖的有效範圍
        If m_Height <= (m_MarginTop + m_MarginBottom) Or m_Width <= (m_MarginLeft + m_MarginRight) Then
            Exit Sub
        End If

        ' - 取最小 X 軸值
        minX = m_MinX

        ' - 取最大 X 軸值
        maxX = m_MaxX

        ' - 取最小 Y 軸值
        minY = 0

        ' - 取最大 Y 軸值
        maxY = m_Height - (m_MarginTop + m_MarginBottom)

        ' - 計算 X 軸 座標對應像素的乘數
        dataX = (m_Width - (m_MarginLeft + m_MarginRight)) / (m_MaxX - m_MinX)

        ' - 計算 Y 軸 座標對應像素的乘數
        dataY = -1

        ' - 重新設定 graphics 初始值
        m_Graphics.ResetTransform()

        ' - 設定 graphics 起始座標為圖的左下角(原點)
        m_Graphics.TranslateTransform(m_MarginLeft, m_Height - m_MarginBottom)

        ' - 將 graphics 起始座標設定為最小 X, Y軸值 所對用的座標
        m_Graphics.TranslateTransform(CInt((0 - minX) * dataX), CInt((0 - minY) * dataY))

        If m_DataX(cnt) >= minX And m_DataX(cnt) <= m_MaxX Then
            gradX = CInt(m_DataX(cnt) * dataX)
            ' - 畫橫線
            m_Graphics.DrawLine(m_Pen, gradX, minY * dataY, gradX, maxY * dataY)
        End If
    End Sub

    ''' <summary>
    ''' Marks an event at the X value dataX: a markWidth x markHeight box dataY pixels above the X
    ''' axis, with the event name over it, both in the shared Brush and Font.
    ''' </summary>
    Public Sub DrawEvent(ByVal dataX As Integer, ByVal markWidth As Integer, ByVal markHeight As Integer, ByVal eventName As Object, ByVal dataY As Integer)
        Dim gradX As Integer

        If m_Height <= (m_MarginTop + m_MarginBottom) Or m_Width <= (m_MarginLeft + m_MarginRight) Then
            Exit Sub
        End If
        ' Events outside the visible X range are skipped.
        If dataX < m_MinX Or dataX > m_MaxX Then
            Exit Sub
        End If

        ' Computes the pixel offset from MinX directly instead of translating by MinX as the other
        ' methods do. With MinX 0, MaxX 100 and a 430-pixel plot, a dataX of 50 gives (50 * 430) /
        ' 100 = 215.
        gradX = CInt((dataX - m_MinX) * (m_Width - (m_MarginLeft + m_MarginRight)) / (m_MaxX - m_MinX))
        m_Graphics.ResetTransform()
        m_Graphics.TranslateTransform(m_MarginLeft, m_Height - m_MarginBottom)
        ' Y grows downward from the axis, so -dataY - markHeight is the top of a box whose bottom
        ' sits dataY pixels above the axis. The box is centred on gradX, with markWidth halved by
        ' integer division.
        m_Graphics.FillRectangle(m_Brush, gradX - markWidth \ 2, -dataY - markHeight, markWidth, markHeight)
        ' The name's top edge is one font height above the box, and its left edge is at gradX, so
        ' the text starts at the box's centre rather than being centred over it.
        m_Graphics.DrawString(g_ClsStringHandler.DBNull2NullStr(eventName), m_Font, m_Brush, gradX, -dataY - markHeight - m_Font.GetHeight(m_Graphics))
    End Sub
End Class
End Namespace
