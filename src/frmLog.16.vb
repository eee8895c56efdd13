' Part of a log form: it holds the serial number and origin values set by the caller, and routes
' keyboard and mouse input on the history tree and list. F5 rebuilds the tree with m_DoNotExec set
' to True for the duration of the refresh. Alt+D on the tree or the list calls the matching delete
' menu handler. A right-click stores the node or item under the pointer in m_lastClickTreeNode or
' m_lastClickListItem, which are fields shared with the rest of the class.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


#End Region

    ''' <summary>
    ''' Groups print settings for one column: its width, its string format and two column name
    ''' strings.
    ''' </summary>
    Private Structure PrintAttr
        Dim Width As Single
        Dim StrFormat As StringFormat
        Dim ColumnName1 As String
        Dim ColumnName2 As String
    End Structure

    Public Enum enumWhereFrom As Short
        MAIN = 0
        DEVICE = 1
        RESULT = 2
    End Enum
    Private Enum EnumDataImage
        DEVICE2001 = 0
        DEVICE2003 = 1
        STATION = 2
        USER = 3
        YEARMONTH = 4
        INTERVAL = 5
        ALARM = 6
        CALIBRATION = 7
        TEST = 8
        EVNT = 9
        INTERVAL_GRAPH = 10
        ALARM_GRAPH = 11
        LIST = 12
        DEVICE2001CL = 13
        DEVICE2003CL = 14
        EVENTDATA = 15
        MEMO = 16
        NOTE = 17
        DEVICE2009 = 18 'use a Series of 2003 ICON
        DEVICE2009CL = 19 'use a Series of 2003 ICON
    End Enum

    ''' <summary>
    ''' Members start at 1, not 0, so a value of zero matches no log type.
    ''' </summary>
    Private Enum enumLogType
        ALARM = 1
        CALIBRATION = 2
        EVNT = 3
        INTERVAL = 4
        MEMO = 5
        TEST = 6
    End Enum

    Public Property SerialNo() As String
        Get
            Return m_SerialNo
        End Get
        Set(ByVal value As String)
            m_SerialNo = value
        End Set
    End Property

    Public Property whereFrom() As enumWhereFrom
        Get
            Return m_whereFrom
        End Get
        Set(ByVal value As enumWhereFrom)
            m_whereFrom = value
        End Set
    End Property

    Private Sub frmHistory_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles Me.KeyDown
        If e.KeyCode = Keys.F5 Then
            ' The flag is raised only around the refresh and cleared right after it.
            m_DoNotExec = True
            RefreshHistoryTree()
            m_DoNotExec = False
        End If
    End Sub

    Private Sub tvwHistory_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvwHistory.KeyDown
        ' In VB the comparison binds tighter than And, so this reads as Alt held and key D
        ' pressed. Both arguments to the menu handler are passed as Nothing.
        If e.Alt And e.KeyCode = Keys.D Then
            mniDeleteTree_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub lvwHistory_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwHistory.KeyDown
        If e.Alt And e.KeyCode = Keys.D Then
            mniDeleteList_Click(Nothing, Nothing)
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' tvwHistory_MouseDown
    '   This event procedure responds to the MouseDown event of the tvwHistory control
    ' Parameters:
    '   sender - the object that fired the event
    '   e - additional event information
    ' Returns:
    '   none
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub tvwHistory_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles tvwHistory.MouseDown
        If e.Button = MouseButtons.Right Then
            ' GetNodeAt returns Nothing over empty space. The field is still overwritten before
            ' the exit, so a right-click on blank area clears the last clicked node.
            m_lastClickTreeNode = tvwHistory.GetNodeAt(e.X, e.Y)
            If m_lastClickTreeNode Is Nothing Then
                Exit Sub
            End If
            ' A TreeView does not move its selection on a right-click by itself, so this makes the
            ' selected node follow the right-clicked one.
            tvwHistory.SelectedNode = m_lastClickTreeNode
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' lvwHistory_MouseDown
    '   This event procedure responds to the MouseDown event of the lvwHistory control
    ' Parameters:
    '   sender - the object that fired the event
    '   e - additional event information
    ' Returns:
    '   none
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub lvwHistory_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lvwHistory.MouseDown
        If e.Button = MouseButtons.Right Then
            ' Over empty space this stores Nothing. Unlike the tree handler, the list selection is
            ' left unchanged.
            m_lastClickListItem = lvwHistory.GetItemAt(e.X, e.Y)
        End If
    End Sub
End Class
