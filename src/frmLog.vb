' Defines the designer-generated part of a log history form: its child controls, the state it
' keeps for listing, selecting and printing history records, and its two constructors. The
' controls include three check boxes, a tree view and list view with an image list, panels and
' splitters for layout, buttons, a LogHeader, two print list views and two context menus. Fields
' hold the calling form and serial number given at construction, print paging and header text,
' fonts, the last selected and clicked items, and fixed column indices for the history list. Both
' constructors call InitializeComponent first.
Imports CalibrationStation.General
Imports System.ComponentModel
Imports System.IO


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Owned components are released only when disposing is True. On the finalizer path (False)
        ' other managed objects may already be collected, so they are left alone. The Nothing
        ' check covers a form whose designer container was never created.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the form's own resources are released even when
        ' components is Nothing.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkSerialNo As System.Windows.Forms.CheckBox
    Friend WithEvents chkStationID As System.Windows.Forms.CheckBox
    Friend WithEvents chkUserID As System.Windows.Forms.CheckBox
    Friend WithEvents tvwHistory As System.Windows.Forms.TreeView
    Friend WithEvents ilsHistory As System.Windows.Forms.ImageList
    Friend WithEvents lvwHistory As System.Windows.Forms.ListView
    Friend WithEvents pnlCondition As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents pnlBase As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents pnlDetail As System.Windows.Forms.Panel
    Friend WithEvents lhdHeader As LogHeader
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnClipBoard As System.Windows.Forms.Button
    Friend WithEvents pnlButton As System.Windows.Forms.Panel
    Friend WithEvents splListDetail As System.Windows.Forms.Splitter
    Friend WithEvents splLeftRight As System.Windows.Forms.Splitter
    ''' <summary>
    ''' Ten column headers follow in After/Before pairs numbered one to five.
    ''' </summary>
    Friend WithEvents lvwPrint As System.Windows.Forms.ListView
    Friend WithEvents chdSerialNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdStationID As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdUserID As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdModel As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdJudge As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdAfter1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBefore1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdAfter2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBefore2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdAfter3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBefore3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdAfter4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBefore4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdAfter5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBefore5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents rdbDate As System.Windows.Forms.RadioButton
    Friend WithEvents grpBase As System.Windows.Forms.GroupBox
    Friend WithEvents rdbType As System.Windows.Forms.RadioButton

    Friend WithEvents btnReport As System.Windows.Forms.Button
    ''' <summary>
    ''' Another print list view, whose headers repeat the six leading fields and then ten Con/Rst
    ''' pairs numbered one to five.
    ''' </summary>
    Friend WithEvents lvwPrintTest As System.Windows.Forms.ListView
    Friend WithEvents chdSno As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdStn As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdUser As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdMdl As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdDt As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdJdg As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCon1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdRst1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCon2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdRst2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCon3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdRst3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCon4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdRst4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCon5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdRst5 As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' Each context menu pairs with one delete item below: mnuTree with mniDeleteTree and mnuList
    ''' with mniDeleteList.
    ''' </summary>
    Friend WithEvents mnuTree As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuList As System.Windows.Forms.ContextMenu
    Friend WithEvents mniDeleteList As System.Windows.Forms.MenuItem
    Friend WithEvents mniDeleteTree As System.Windows.Forms.MenuItem

#Region " 定数・変数 "

    ''' <summary>呼び出し元のForm</summary>
    Private m_whereFrom As enumWhereFrom = enumWhereFrom.MAIN

    ''' <summary>呼び出し元のFormに渡すシリアル番号</summary>
    Private m_SerialNo As String = ""
    Private m_DefaultID As Integer
    ''' <summary>Send番号を保持する</summary>
    Private m_DefaultSendNo As Integer

    ''' <summary>印刷用。データを一気に取得する</summary>
    Private m_SRforPrint As System.IO.StreamReader

    ''' <summary>
    ''' Both counters start at zero through the Integer default.
    ''' </summary>
    Private m_CountPage As Integer
    Private m_TotalPage As Integer

    ''' <summary>印刷ヘッダーのタイトル</summary>
    Private m_HeaderTitle As String = ""

    ''' <summary>印刷ヘッダーの日付</summary>
    Private m_HeaderDateTime As String = ""

    '<summary>印刷するタイトルテキスト</summary>
    Private m_LogColName As String = ""
    ''' <summary>
    ''' A second title text beside m_LogColName, also empty until assigned.
    ''' </summary>
    Private m_LogColNameTest As String = ""

    ''' <summary>印刷する設定項目の値とその属性を格納する構造体</summary>
    Private m_PrintAttr() As PrintAttr

    ''' <summary>試験・校正用数時フォント</summary>
    Private m_fntCalTest As New System.Drawing.Font(SystemInformation.MenuFont.Name, 8.25, System.Drawing.FontStyle.Regular)

    ''' <summary>リスト印刷専用フォント</summary>
    Private m_fntNormalSize As Single = 9

    ' if true, do not perform search
    Dim m_DoNotExec As Boolean = True

    ' index of last selected item
    '  this is used to control that one item is always selected
    Private m_lastSelectedIndex As Short

    ''' <summary>
    ''' These selection and click references, like the two tree node fields below, start as Nothing,
    ''' so readers must allow for no item yet.
    ''' </summary>
    Private m_lastSelectedListItem As ListViewItem
    Private m_lastClickListItem As ListViewItem

    Private m_lastSelectedTree As TreeNode
    Private m_lastClickTreeNode As TreeNode

    ' column order for the list selection panel
    Private Const LVM_HISTORY_NO_COL As Integer = 0
    Private Const LVM_HISTORY_SERIAL_NO_COL As Integer = 1
    Private Const LVM_HISTORY_STATION_COL As Integer = 2
    Private Const LVM_HISTORY_USER_COL As Integer = 3
    Private Const LVM_HISTORY_MODEL_COL As Integer = 4
    Private Const LVM_HISTORY_LOGDATE_COL As Integer = 5
    Private Const LVM_HISTORY_JUDGE_COL As Integer = 6
    Private Const LVM_HISTORY_ID_COL As Integer = 9
    Private Const LVM_HISTORY_LOGNO_COL As Integer = 10

    ' comparer object used for column sort in the list pane
    Private m_Comp As New General.Comparer()

#End Region

    ''' <summary>
    ''' serialNo defaults to an empty string, the same as the field's initial value. So New(MAIN)
    ''' leaves the same state as the parameterless constructor. The arguments are stored only after
    ''' InitializeComponent returns.
    ''' </summary>
    Public Sub New(ByVal whereFrom As enumWhereFrom, Optional ByVal serialNo As String = "")
        InitializeComponent()
        m_whereFrom = whereFrom
        m_SerialNo = serialNo
    End Sub

    ''' <summary>
    ''' Here m_whereFrom keeps its field initializer value MAIN and m_SerialNo stays empty, because
    ''' VB runs field initializers before the constructor body.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
