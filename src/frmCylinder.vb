' Lists the cylinder records from the system database in a list view, showing each cylinder's
' solenoid assignment and coloring rows by expiration, and lets the user add, edit or delete
' cylinders. Load sets up the column sorter and calls RefreshCylinderList, which rebuilds every
' row and then reselects the previously selected cylinder by its number. New and Edit open
' frmCylinderDetail as a dialog and refresh unless it returns Cancel. Delete refuses cylinders
' that have a solenoid, removes rows from two tables and then refreshes. Closing refreshes the
' main form's solenoid signal, re-enables its polling and detaches this form from its owner.
Option Strict Off
Option Explicit On

Imports CalibrationStation.General
Imports System.Collections.Generic

Public Class frmCylinder
    Inherits System.Windows.Forms.Form

    Const LVM_CYLINDER_NO_COL As Integer = 0
    Const LVM_CYLINDER_NAME_COL As Integer = 1
    Const LVM_CYLINDER_BUMP_COL As Integer = 2
    Const LVM_CYLINDER_CALIBRATION_COL As Integer = 3
    Const LVM_CYLINDER_LOT_NO_COL As Integer = 4
    Const LVM_CYLINDER_EXCEPTION_COL As Integer = 5
    Const LVM_CYLINDER_SOLENOID_COL As Integer = 6

    Dim m_Comp As New General.Comparer

    Private Sub frmCylinder_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim MinSize As System.Drawing.Size

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        '-- Changing Form Size into Minimum.
        MinSize.Width = Me.Width
        ' The size at load becomes the minimum, so the user can enlarge the form but not shrink it
        ' below its designed size.
        MinSize.Height = Me.Height
        Me.MinimumSize = MinSize
        Me.Icon = New System.Drawing.Icon(Application.StartupPath + "\bmp\Cylinder.ico")
        Me.Font = g_Setting.Font ' 설정된 폰트로 일괄변경

        ' ColumnClick casts ListViewItemSorter back to General.Comparer, so the sorter must be
        ' this type before any header is clicked.
        m_Comp = New General.Comparer
        Me.lvwCylinder.ListViewItemSorter = m_Comp
        Call Me.RefreshCylinderList()
    End Sub

    Public Sub RefreshCylinderList()
        Dim i As Short
        Dim objItem As System.Windows.Forms.ListViewItem
        Dim SelectedCylinder As Integer
        Dim strSql As String

        ' The selection is remembered by cylinder number, not by index, because the rows are
        ' rebuilt. The value -1 matches no row, because the query returns only numbers greater
        ' than zero.
        If Me.lvwCylinder.SelectedIndices.Count > 0 Then
            SelectedCylinder = CInt(Me.lvwCylinder.SelectedItems(0).SubItems(LVM_CYLINDER_NO_COL).Text)
        Else
            SelectedCylinder = -1
        End If

        lvwCylinder.BeginUpdate()
        Me.lvwCylinder.Items.Clear()

        Dim CylinderTable As OleDb.OleDbDataReader = Nothing
        Dim Con As OleDbCon = Nothing
        Try
            ' Each refresh opens its own connection, and the Finally block disconnects it.
            Con = New OleDbCon(g_SysDataLocation, "<db-password>", 1000, 10)

            strSql = "SELECT"
            strSql += " TS.SOLENOIDNO, TC.CYLINDERNO, TC.NAME, TC.BUMP, TC.CALIBRATION,"
            strSql += " TC.LOTNO, TC.EXPERATION"
            ' The LEFT JOIN keeps cylinders that have no solenoid; for those, SOLENOIDNO comes
            ' back as DBNull. A cylinder joined to several solenoids yields one row per solenoid.
            strSql += " FROM T_CYLINDER AS TC LEFT JOIN T_SOLENOID AS TS ON TC.CYLINDERNO = TS.CYLINDERNO"
            strSql += " WHERE TC.CYLINDERNO > " & 0
            strSql += " ORDER BY TC.CYLINDERNO"
            CylinderTable = Con.SelectSql(strSql)

            Do While CylinderTable.Read
                ' The number is padded to four digits, so 7 is shown as "0007". Readers of this
                ' column convert it back to a number before using it.
                objItem = Me.lvwCylinder.Items.Add(CStr(CylinderTable.GetValue(1)).PadLeft(4, "0"c))
                objItem.SubItems.Add(CStr(CylinderTable.GetValue(2)))

                objItem.SubItems.Add(g_ClsStringHandler.Bool2YesNo(CBool(CylinderTable.GetValue(3))))
                objItem.SubItems.Add(g_ClsStringHandler.Bool2YesNo(CBool(CylinderTable.GetValue(4))))
                objItem.SubItems.Add(CStr(CylinderTable.GetValue(5)))
                ' Only the display text is formatted; the raw expiration value is compared again
                ' below for coloring.
                objItem.SubItems.Add(CStr(Format(CylinderTable.GetValue(6), "Long Date")))

                If Not CylinderTable.GetValue(0) Is System.DBNull.Value Then
                    ' The shown gas number is one less than the solenoid number, so SOLENOIDNO 3
                    ' appears as "GAS 2". A non-empty text in this column is what btnDelete_Click
                    ' checks to block deletion.
                    objItem.SubItems.Add("GAS " & CStr(CylinderTable.GetValue(0) - 1))
                Else
                    objItem.SubItems.Add("")
                End If

                ' A cylinder that has already expired turns red. One that expires within the
                ' notice period turns orange: with a notice of 30 days, an expiry 10 days away
                ' gives orange. Any other row keeps the default color.
                If CylinderTable.GetValue(6) < Now() Then
                    objItem.BackColor = Color.Red
                ElseIf CylinderTable.GetValue(6) < Now().AddDays(g_Setting.CylinderWillExpireNotice) Then
                    objItem.BackColor = Color.Orange
                End If
            Loop
            CylinderTable.Close()
        Catch
            lvwCylinder.EndUpdate()
            Throw
        Finally
            If Not Con Is Nothing Then Con.Disconnect()
        End Try

        For Each objItem In lvwCylinder.Items
            ' The comparison is numeric, so the padded text "0007" matches the remembered 7.
            If CDbl(objItem.SubItems(LVM_CYLINDER_NO_COL).Text) = SelectedCylinder Then
                objItem.Selected = True
                Exit For
            End If
        Next

        lvwCylinder.EndUpdate()

        For i = LVM_CYLINDER_NO_COL To (lvwCylinder.Columns.Count - 1)
            ' A width of -2 sizes each column to fit both its header and its contents.
            lvwCylinder.Columns.Item(i).Width = -2
        Next
    End Sub

    Private Sub btnNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnNew.Click
        Try
            With New frmCylinderDetail
                ' Any result other than Cancel triggers a reload, so rows saved in the dialog show
                ' up at once.
                If .ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                    Call Me.RefreshCylinderList()
                End If
                .Dispose()
            End With
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim Msg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(Msg, Application.ProductName, _
                  MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking a row takes the same path as the Edit button.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnEdit.Click, lvwCylinder.DoubleClick
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' With no selection the handler exits at once; the wait cursor is not explicitly
            ' reset.
            If lvwCylinder.SelectedItems.Count < 1 Then Exit Sub
            Dim CylinderNo As Integer = CInt(lvwCylinder.SelectedItems(0).SubItems(LVM_CYLINDER_NO_COL).Text)

            With New frmCylinderDetail(CylinderNo)
                If .ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                    Call Me.RefreshCylinderList()
                End If
                .Dispose()
            End With
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim Msg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(Msg, Application.ProductName, _
                  MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnDelete.Click
        Dim Msg As String
        Dim SelectCylinderNo As Integer

        Try
            If lvwCylinder.SelectedItems.Count < 1 Then Exit Sub
            ' A cylinder that has a solenoid assigned (non-empty GAS column) cannot be deleted, so
            ' the user gets message 19 instead of the confirmation.
            If lvwCylinder.SelectedItems(0).SubItems(LVM_CYLINDER_SOLENOID_COL).Text <> "" Then
                Msg = g_ClsAppMessage.GetMessage("Message019")
                MessageBox.Show(Msg, Application.ProductName, _
                      MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Msg = g_ClsAppMessage.GetMessage("Message014")
            If MessageBox.Show(Msg, Application.ProductName, _
                  MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = _
            DialogResult.Cancel Then Exit Sub

            ' The number is read from the padded text, so "0007" becomes 7 for the SQL statements.
            SelectCylinderNo = CInt(lvwCylinder.SelectedItems(0).SubItems(LVM_CYLINDER_NO_COL).Text)

            Dim Con As OleDbCon = Nothing
            Try
                Con = New OleDbCon(g_SysDataLocation, "<db-password>", 1000, 10)
                Dim strSql As String

                ' The cylinder row is removed first, then its R_GAS rows, using the same number.
                ' Both statements run on one connection, which is disconnected even if either
                ' fails.
                strSql = "DELETE FROM T_CYLINDER"
                strSql += " WHERE CYLINDERNO = " & SelectCylinderNo
                Con.ExecuteSql(strSql)

                strSql = "DELETE FROM R_GAS"
                strSql += " WHERE CYLINDERNO = " & SelectCylinderNo
                Con.ExecuteSql(strSql)
            Finally
                If Not Con Is Nothing Then Con.Disconnect()
            End Try

            ' The reload runs only after both deletes succeed; a failure goes straight to the
            ' error message.
            Call Me.RefreshCylinderList()

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(Msg, Application.ProductName, _
                  MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnClose.Click
        ' The main form's solenoid display may reflect cylinder changes, so it is refreshed before
        ' the form closes.
        g_MainForm.RefreshSolenoidSignal()
        Me.Close()
    End Sub

    Private Sub lvwCylinder_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwCylinder.ColumnClick
        Try
            sender.BeginUpdate()

            ' The sorter's current value for the clicked column is negated, so each repeated click
            ' on the same header reverses its order.
            sender.ListViewItemSorter = m_Comp.Sorter(e.Column, Not CType(sender.ListViewItemSorter, General.Comparer)(e.Column))
            sender.Sort()
            sender.EndUpdate()
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim Msg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(Msg, Application.ProductName, _
                  MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub lvwCylinder_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lvwCylinder.ItemDrag
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' A left-button drag carries the item text, which is the padded cylinder number, as a
            ' Move operation to whatever drop target accepts it.
            sender.DoDragDrop(e.Item.Text, DragDropEffects.Move)
        End If
    End Sub

    Private Sub frmCylinder_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        ' The form is detached from its owner and the main form's polling is turned back on before
        ' the form disposes itself.
        Call Me.Owner.RemoveOwnedForm(Me)

        ' Event Enable
        Call g_MainForm.PollingEnable(True)

        Me.Dispose()
    End Sub
End Class
