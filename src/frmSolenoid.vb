' Shows which gas cylinder is assigned to each solenoid in a grid and writes changed assignments
' back to the JET database. Load reads every solenoid with its joined cylinder into m_DtbSolenoid,
' labels solenoid number 1 as "AIR" and the others as "GAS n", and binds a DataView of that table
' to the grid. The user reassigns a cylinder by picking it in a combo box placed over the cylinder
' cell, or by dropping a cylinder number on a row. Both paths build the same display text with
' MakeCylinderString and blank that text in any other row. DataTable events set m_IsModify and
' enable Apply, and UpdateSolenoid parses the text back into numbers inside one transaction, then
' refreshes the cylinder list and the main form.
Option Explicit On 
Imports System.Data.OleDb
Public Class frmSolenoid
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Declared WithEvents so that edits to any row raise RowChanged and ColumnChanged, which mark
    ''' the form as modified.
    ''' </summary>
    Private WithEvents m_DtbSolenoid As DataTable = New DataTable
    ''' <summary>
    ''' The grid is bound to this view, not to the table, and AllowNew is False so the grid cannot
    ''' add solenoid rows.
    ''' </summary>
    Private m_DvwSolenoid As DataView = New DataView
    ''' <summary>
    ''' Set by RowChanged and cleared after a successful update or when the user declines to save;
    ''' Closing and OK read it to decide whether to ask about unsaved changes.
    ''' </summary>
    Private m_IsModify As Boolean = False
    Private m_DoNotExec As Boolean = False

#Region "Form method"

    ''' <summary>
    ''' Builds the table and grid styles, fills the rows from the database, and binds the grid only
    ''' after all rows are in.
    ''' </summary>
    Private Sub frmSolenoid_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim dbCon As General.OleDbCon
        Dim sSql As String
        Dim sCylinderList As String

        Dim tSolenoidSize As System.Drawing.Size

        '>>>>>> Initialize of Form Size, sethon Zoom Display or Normal Display 2003-02-06
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' The form's designed size becomes its minimum size, so the user can enlarge the window
        ' but not shrink it below its starting layout.
        With tSolenoidSize
            .Width = Me.Width
            .Height = Me.Height
        End With
        Me.MinimumSize = tSolenoidSize
        Me.Icon = New Drawing.Icon(Application.StartupPath & "\bmp\Solenoid.ico")
        '<<<<<<

        '>>>>>> Initialize of Control, sethon Zoom Display or Normal Display 2003-02-06
        Me.Font = g_Setting.Font

        '>>>>>> Initialize of Instance members 2005-09-05
        '<<<<<<
        m_DtbSolenoid.TableName = "Solenoid"
        m_DtbSolenoid.Clear()
        m_DtbSolenoid.Columns.Add("SolenoidNo", Type.GetType("System.String"))
        m_DtbSolenoid.Columns.Add("CylinderName", Type.GetType("System.String"))

        m_DvwSolenoid.Table = m_DtbSolenoid
        m_DvwSolenoid.AllowNew = False

        Dim dgStyle As New DataGridTableStyle
        Dim dgtbStyle As DataGridTextBoxColumn  '2.1.4 New  'Upd 2.1.4

        dgStyle.AllowSorting = False
        dgStyle.RowHeadersVisible = False
        ' Both columns are read-only, so typing into a cell changes nothing; cylinder changes come
        ' only from the combo box or drag-and-drop.
        dgtbStyle = New CalibrationStation.General.xDataGridTextBoxColumn
        With dgtbStyle
            .MappingName = "SolenoidNo"
            .HeaderText = g_ClsAppMessage.GetMessage("String031")
            ' Widths start at 1 and are handed to g_ClsOther.FitWidth after the rows are loaded.
            .Width = 1  'Upd 2.1.4 35
            .ReadOnly = True
            .Alignment = HorizontalAlignment.Left   'Add 2.1.4
        End With
        dgStyle.GridColumnStyles.Add(dgtbStyle)
        dgtbStyle = New CalibrationStation.General.xDataGridTextBoxColumn    'Ins 2.1.4
        dgtbStyle.MappingName = "CylinderName"
        dgtbStyle.HeaderText = g_ClsAppMessage.GetMessage("String032")
        dgtbStyle.Width = 1
        dgtbStyle.ReadOnly = True
        dgtbStyle.NullText = ""
        dgStyle.GridColumnStyles.Add(dgtbStyle)

        Dim i As Integer = dgdSolenoid.TableStyles.Add(dgStyle)
        ' Mapping the style to the table name "Solenoid" is what links these column styles to the
        ' bound view.
        dgdSolenoid.TableStyles(i).MappingName = m_DtbSolenoid.TableName

        dbCon = Nothing
        Try
            'Connect to JET
            dbCon = New General.OleDbCon(g_SysDataLocation, "<DB_PASSWORD>", 1000, 10)

            ' The LEFT JOIN keeps a solenoid whose cylinder number matches no cylinder; its
            ' cylinder columns come back null and MakeCylinderString then returns "" for that row.
            sSql = "SELECT"
            sSql += " TS.SOLENOIDNO, TC.CYLINDERNO, TC.NAME, TC.EXPERATION "
            sSql += " FROM T_SOLENOID AS TS LEFT JOIN T_CYLINDER AS TC ON TS.CYLINDERNO = TC.CYLINDERNO"
            sSql += " ORDER BY TS.SOLENOIDNO"

            Dim rddCylinderReader As OleDbDataReader
            rddCylinderReader = dbCon.SelectSql(sSql)
            While rddCylinderReader.Read
                Dim SolenoidRow As DataRow = m_DtbSolenoid.NewRow
                ' Solenoid number 1 is shown as "AIR" and any other number n as "GAS n-1", so
                ' number 3 becomes "GAS 2". UpdateSolenoid reverses this mapping.
                If rddCylinderReader.GetValue(0) = 1 Then
                    SolenoidRow.Item("SolenoidNo") = "AIR"
                Else
                    SolenoidRow.Item("SolenoidNo") = "GAS " & CStr(rddCylinderReader.GetValue(0) - 1)
                End If
                sCylinderList = MakeCylinderString(rddCylinderReader.GetValue(1), rddCylinderReader.GetValue(2), rddCylinderReader.GetValue(3))
                SolenoidRow.Item("CylinderName") = sCylinderList
                m_DtbSolenoid.Rows.Add(SolenoidRow)
            End While
            rddCylinderReader.Close()
        Finally
            ' Finally disconnects even if the query or a row conversion throws; the exception then
            ' leaves Load without reaching the binding below.
            If Not dbCon Is Nothing Then
                dbCon.Disconnect()
            End If
        End Try

        ' Adding rows has already raised RowChanged, so m_IsModify is cleared again below.
        ' AcceptChanges leaves every row Unchanged, which means UpdateSolenoid sends only rows the
        ' user edits afterwards.
        m_DtbSolenoid.AcceptChanges()
        ' Bound once the rows are in: Mono's DataGrid cannot follow rows added after binding.
        dgdSolenoid.SetDataBinding(m_DvwSolenoid, "")

        Dim gcg As Graphics = Me.CreateGraphics

        g_ClsOther.FitWidth(gcg, dgdSolenoid, m_DvwSolenoid)
        gcg.Dispose()

        dgdSolenoid.AllowDrop = True
        ' Making the combo a child of the grid puts its Left and Top in grid coordinates, the same
        ' coordinates that GetCellBounds and GetCurrentCellBounds return.
        dgdSolenoid.Controls.Add(Me.cmbCylinder)

        m_IsModify = False
        btnApply.Enabled = False

    End Sub

    ''' <summary>
    ''' Asks for confirmation only when there are unsaved edits; choosing Cancel keeps the form
    ''' open.
    ''' </summary>
    Private Sub frmSolenoid_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim Message As String
        Dim Result As System.Windows.Forms.DialogResult

        If m_IsModify Then

            Message = g_ClsAppMessage.GetMessage("Message056")
            Result = MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If Result = DialogResult.Cancel Then
                e.Cancel = True
                Exit Sub
            End If

        End If

    End Sub

    ''' <summary>
    ''' Formats a cylinder as its number padded to four digits, a space and its name, plus the
    ''' expiration in parentheses when the number is not zero. For example, number 7 named N2 gives
    ''' "0007 N2 (&lt;long date&gt;)", and number 0 gives "0000 N2". An empty number gives "",
    ''' meaning no cylinder.
    ''' </summary>
    Private Function MakeCylinderString(ByVal cylinderNo As Object, ByVal cylinderName As Object, ByVal cylinderExparetion As Object) As String

        Dim sCylinderString As String
        Dim sCylinderName As String

        Dim working As String

        working = g_ClsStringHandler.DBNull2NullStr(cylinderNo)

        '2002-11-06
        If working = "" Then
            Return ""
        End If

        sCylinderName = g_ClsStringHandler.DBNull2NullStr(cylinderName)

        sCylinderString = working.PadLeft(4, "0"c) & " "
        sCylinderString += sCylinderName
        ' Any nonzero number counts as True, so only cylinder 0 gets no parenthesised date. A null
        ' expiration still adds "()".
        If CDbl(working) Then
            sCylinderString += " ("
            If cylinderExparetion Is DBNull.Value Then
                working = ""
            Else
                working = Format(cylinderExparetion, "Long Date")
            End If
            sCylinderString += working + ")"
        End If

        Return sCylinderString

    End Function

#End Region

    ''' <summary>
    ''' Closes at once when nothing changed. Otherwise Yes saves and closes, No discards the edits
    ''' and closes, and Cancel stays on the form.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim Message As String
        Dim Result As System.Windows.Forms.DialogResult

        Try

            If Not m_IsModify Then
                Me.Close()
                Exit Sub
            End If

            Message = g_ClsAppMessage.GetMessage("Message005")
            Result = MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If Result = DialogResult.Cancel Then
                Exit Sub
            End If

            If Result = DialogResult.No Then
                ' Clearing the flag first stops the Closing handler from asking a second time.
                m_IsModify = False
                Me.Close()
                Exit Sub
            End If

            ' A database failure inside UpdateSolenoid is reported there and does not reach the
            ' Catch below. Close is still called, and because m_IsModify is still True, Closing
            ' asks again.
            UpdateSolenoid()

            Me.Close()

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)

            Message = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Writes every row whose state is Modified to T_SOLENOID in one transaction. After a commit it
    ''' refreshes the cylinder form, if one is open, and the main form's solenoid signal, then
    ''' clears the modified state.
    ''' </summary>
    Private Sub UpdateSolenoid()
        Dim dbCon As General.OleDbCon
        Dim Message As String

        Dim sSql As String
        Dim stCylinder As String
        Dim nSolenoidNo As Integer

        Dim Drw As DataRow

        Dim Frm() As Form
        Dim bFound As Boolean
        Dim i As Integer
        Dim fCylinder As frmCylinder

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        dbCon = Nothing
        Try
            'Connect to JET
            dbCon = New General.OleDbCon(g_SysDataLocation, "<DB_PASSWORD>", 1000, 10)

            dbCon.BeginTrans()
            Try

                For Each Drw In m_DtbSolenoid.Rows
                    If Drw.RowState = DataRowState.Modified Then

                        'Make SQL sentence
                        sSql = "UPDATE T_SOLENOID"
                        sSql += " SET"

                        ' The cylinder number is the text before the first space: "0007 N2 (...)"
                        ' has its space at position 5, so Substring(0, 4) gives "0007", which
                        ' converts to 7. An empty cell is stored as -1, meaning no cylinder.
                        stCylinder = Trim(CStr(Drw("CylinderName")))

                        '2002-07-15
                        If stCylinder = "" Then
                            sSql += " CYLINDERNO = -1"
                        Else
                            sSql += " CYLINDERNO = " & dbCon.Val2SqlStr(CInt(stCylinder.Substring(0, InStr(stCylinder, " ") - 1)))
                        End If

                        ' Expects a "GAS n" label and reads the number from index 4 on, so "GAS
                        ' 2" gives 2 + 1 = SOLENOIDNO 3. This inverts the mapping made at load.
                        nSolenoidNo = CInt(Drw("SolenoidNo").Substring(4)) + 1
                        sSql += " WHERE SOLENOIDNO = " & nSolenoidNo

                        dbCon.ExecuteSql(sSql)

                    End If
                Next

                ' Either all modified rows are written or, on any failure, the rollback below
                ' undoes them all.
                dbCon.CommitTrans()

                'Changed 2005-02-21
            Catch ex As Exception
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)

                dbCon.RollbackTrans()

                Message = g_ClsAppMessage.GetMessage("Message024")
                MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Exit Sub here skips the refresh and leaves m_IsModify and Apply unchanged, so
                ' the edits can be retried; the outer Finally still disconnects.
                Exit Sub
            End Try
        Finally
            If Not dbCon Is Nothing Then
                dbCon.Disconnect()
            End If
        End Try

        '2002-07-09 : after completely update the Solenoid to the cylinder,we refresh 
        ' the cylinder list view.

        bFound = False
        ' Only the first frmCylinder found among the owner's forms is refreshed. If none is open,
        ' nothing is refreshed.
        Frm = Me.Owner.OwnedForms
        For i = 0 To Frm.GetUpperBound(0)
            If TypeOf Frm(i) Is frmCylinder Then
                fCylinder = CType(Frm(i), frmCylinder)
                fCylinder.RefreshCylinderList()
                Exit For
            End If
        Next

        '2002-07-22
        g_MainForm.RefreshSolenoidSignal()

        m_IsModify = False
        btnApply.Enabled = False

    End Sub

    ''' <summary>
    ''' Closing goes through the Closing handler, which asks about unsaved edits.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click

        Dim Message As String

        Try
            UpdateSolenoid()
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)

            Message = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Moving into the cylinder column shows the combo box over the new cell, and moving to any
    ''' other column hides it. Row 0 is the AIR solenoid: it gets a warning and no combo, so it
    ''' cannot be reassigned this way.
    ''' </summary>
    Private Sub dgdSolenoid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgdSolenoid.CurrentCellChanged

        Dim Message As String

        Try


            ' The sender is used late-bound as the grid, so these members are resolved at run
            ' time.
            If sender.CurrentCell.ColumnNumber = 1 Then

                If sender.CurrentCell.RowNumber = 0 Then
                    cmbCylinder.Visible = False
                    Message = g_ClsAppMessage.GetMessage("Message022")
                    MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If


                '>>>>>> set Cell content to ComboBox 2003-02-04
                SetCylinderComboBox()

                'ComboBox Set
                With cmbCylinder
                    ' The combo is hidden while it is moved and resized, then shown on top of the
                    ' cell holding that cell's current text.
                    .Visible = False
                    .Width = sender.GetCurrentCellBounds.Width
                    .Height = sender.GetCurrentCellBounds.Height
                    .Left = sender.GetCurrentCellBounds.Left
                    .Top = sender.GetCurrentCellBounds.Top
                    .Text = sender.Item(sender.CurrentCell)

                    'ComboBox Active
                    .BringToFront()
                    .Visible = True
                End With

            Else
                cmbCylinder.Visible = False
            End If

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)

            Message = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Reopens the combo when the user clicks the cell that is already current, a click that does
    ''' not raise CurrentCellChanged. Only left clicks are handled.
    ''' </summary>
    Private Sub dgdGas_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgdSolenoid.MouseDown

        Dim Message As String

        Dim HTInfo As DataGridCell


        Try
            If e.Button <> Windows.Forms.MouseButtons.Left Then
                Exit Sub
            End If

            HTInfo = New DataGridCell(dgdSolenoid.HitTest(e.X, e.Y).Row, dgdSolenoid.HitTest(e.X, e.Y).Column)

            '>>>>>> when active cylinder is changed after ComboBox was visible, ComboBox hide from screen 2003-02-04
            If HTInfo.ColumnNumber <> dgdSolenoid.CurrentCell.ColumnNumber Or HTInfo.RowNumber <> dgdSolenoid.CurrentCell.RowNumber Then
                ' A click on a different cell is left to CurrentCellChanged, which places the
                ' combo itself.
                Exit Sub
            End If

            ' A row of -1 means the click was outside the data rows, for example on the column
            ' headers.
            If HTInfo.RowNumber = -1 Then
                Exit Sub
            End If


            '>>>>>> set Cell content to ComboBox 2003-02-04
            SetCylinderComboBox()

            '----
            If HTInfo.ColumnNumber = 1 Then

                'ComboBox Set
                With cmbCylinder
                    .Visible = False
                    .Width = dgdSolenoid.GetCellBounds(HTInfo).Width
                    .Height = dgdSolenoid.GetCellBounds(HTInfo).Height
                    .Left = dgdSolenoid.GetCellBounds(HTInfo).Left
                    .Top = dgdSolenoid.GetCellBounds(HTInfo).Top
                    .Text = sender.Item(HTInfo)

                    'ComboBox Active
                    .BringToFront()
                    .Visible = True
                End With

            Else
                cmbCylinder.Visible = False
            End If

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)

            Message = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' The floating combo is hidden whenever the grid scrolls, resizes or the form loses focus, so
    ''' it never covers the wrong cell. (Not on Click: Mono raises it after the click that showed the combo.)
    ''' </summary>
    Private Sub dgdSolenoid_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgdSolenoid.Scroll, MyBase.Deactivate, dgdSolenoid.SizeChanged

        cmbCylinder.Visible = False

    End Sub

    ''' <summary>
    ''' Writes the chosen cylinder into the current cell, warning first if its expiration date has
    ''' passed. The warning does not block the choice, and choosing the blank entry removes the
    ''' assignment.
    ''' </summary>
    Private Sub cmbCylinder_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCylinder.SelectionChangeCommitted

        Dim Message As String

        Dim sCylinderName, Working As String
        Dim Drw As DataRow
        Dim As_EffectDate As Date


        Try

            sCylinderName = sender.Text
            If sCylinderName <> "" Then

                ' Takes the text from the last "(" onward and drops the two brackets. For "0007 N2
                ' (D)", the "(" is at position 9 of 11 characters, so Right takes 11 - 9 + 1 = 3
                ' characters, "(D)", and Substring gives "D". Text without parentheses makes CDate
                ' throw, and the Catch then reports it.
                Working = Strings.Right(sCylinderName, sCylinderName.Length - InStrRev(sCylinderName, "(", -1) + 1)
                Working = Working.Substring(1, Working.Length - 2)
                As_EffectDate = CDate(Working)

                '2002-03-13 New code
                If Now > As_EffectDate Then
                    Message = g_ClsAppMessage.GetMessage("Message015")
                    MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

                '2002-02-15
                For Each Drw In m_DtbSolenoid.Rows
                    If Drw.Item("CylinderName") = sCylinderName Then
                        Drw.Item("CylinderName") = ""
                    End If
                Next

            Else
                '2002-03-07  ComboBox between blank control
            End If

            ' The write goes through the grid so the bound view and table update, which raises the
            ' change events that set m_IsModify and enable Apply.
            dgdSolenoid.Item(dgdSolenoid.CurrentCell) = sCylinderName

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)

            Message = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub dgdSolenoid_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dgdSolenoid.DragEnter

        ' Only text data is accepted; any other drag keeps the default effect, which shows no
        ' drop.
        If e.Data.GetDataPresent(DataFormats.Text) Then
            e.Effect = DragDropEffects.Move
        End If

    End Sub

    ''' <summary>
    ''' Accepts a cylinder number dropped as text. The number is read from the database and assigned
    ''' to the row under the pointer, with the same expiry warning and the same
    ''' one-solenoid-per-cylinder rule as the combo box.
    ''' </summary>
    Private Sub dgdSolenoid_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dgdSolenoid.DragDrop

        Dim Message As String

        Dim Pnt As Point
        Dim sCylinderName As String
        Dim drwSolenoid As DataRow
        Dim dgCell As DataGridCell
        Dim nCylinderNo As Integer
        Dim as_EffectDate As Date

        Dim sWorking As String
        Dim dbCon As General.OleDbCon
        Dim sSql As String
        Dim rddCylinderReader As OleDbDataReader


        Try


            ' Drag coordinates are in screen space and must be converted before hit-testing. The
            ' column is forced to 1, so a drop anywhere on a row targets its cylinder cell.
            Pnt = dgdSolenoid.PointToClient(New System.Drawing.Point(e.X, e.Y))
            dgCell = New DataGridCell(dgdSolenoid.HitTest(Pnt.X, Pnt.Y).Row, 1)

            ' A drop outside any row gives -1.
            If dgCell.RowNumber = -1 Then
                Exit Sub
            End If

            If dgCell.RowNumber = 0 Then
                cmbCylinder.Visible = False
                Message = g_ClsAppMessage.GetMessage("Message022")
                MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' Text that does not convert to an integer throws here, and the Catch reports it.
            nCylinderNo = CType(e.Data.GetData(DataFormats.Text), System.Int32)
            sCylinderName = ""

            dbCon = Nothing
            Try
                'Connect to JET
                dbCon = New General.OleDbCon(g_SysDataLocation, "<DB_PASSWORD>", 1000, 10)

                sSql = "SELECT TC.CYLINDERNO, TC.NAME, TC.EXPERATION"
                sSql += " FROM T_CYLINDER AS TC"
                sSql += " WHERE TC.CYLINDERNO = " & nCylinderNo
                sSql += " ORDER BY TC.CYLINDERNO"

                rddCylinderReader = dbCon.SelectSql(sSql)

                If rddCylinderReader.Read Then
                    sCylinderName = MakeCylinderString(rddCylinderReader.GetValue(0), rddCylinderReader.GetValue(1), rddCylinderReader.GetValue(2))
                End If

                rddCylinderReader.Close()

                If sCylinderName = "" Then
                    ' A number that matches no cylinder leaves the name empty and the drop is
                    ' ignored; Finally still disconnects.
                    Exit Sub
                End If
            Finally
                If Not dbCon Is Nothing Then
                    dbCon.Disconnect()
                End If
            End Try

            sWorking = Strings.Right(sCylinderName, sCylinderName.Length - InStrRev(sCylinderName, "(", -1) + 1)
            sWorking = sWorking.Substring(1, sWorking.Length - 2)
            as_EffectDate = CDate(sWorking)

            '2002-03-13 New code
            If Now > as_EffectDate Then
                Message = g_ClsAppMessage.GetMessage("Message015")
                MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            '2002-02-15
            For Each drwSolenoid In m_DtbSolenoid.Rows
                If drwSolenoid.Item("CylinderName") = sCylinderName Then
                    drwSolenoid.Item("CylinderName") = ""
                End If
            Next

            ' The hit row indexes the table directly. With sorting off and the view built without
            ' a sort or filter, the grid shows table rows in table order.
            m_DtbSolenoid.Rows(dgdSolenoid.HitTest(Pnt.X, Pnt.Y).Row).Item("CylinderName") = sCylinderName


        Catch ex As Exception

            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)

            Message = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Fills the combo with a blank first entry, used to remove an assignment, followed by every
    ''' cylinder except number 0, in cylinder-number order. It also widens the drop-down to fit the
    ''' longest entry.
    ''' </summary>
    Private Sub SetCylinderComboBox()

        '>>>>>> set Cylinder name to Cylinder name ComboBox
        Dim sSql As String
        Dim stCylinder As String
        Dim nWidth As Integer
        Dim dbCon As General.OleDbCon
        Dim rddCylinderReader As OleDbDataReader


        cmbCylinder.Items.Clear()
        cmbCylinder.Items.Add("")
        ' This label is never placed on the form; it is used only to measure each entry's text
        ' width in the form's font.
        Dim lblTemp As New System.Windows.Forms.Label
        lblTemp.Visible = False
        lblTemp.Font = Me.Font
        lblTemp.AutoSize = True
        nWidth = 0
        dbCon = Nothing
        Try
            'Connect to JET
            dbCon = New General.OleDbCon(g_SysDataLocation, "<DB_PASSWORD>", 1000, 10)

            sSql = "SELECT TC.CYLINDERNO, TC.NAME, TC.EXPERATION"
            sSql += " FROM T_CYLINDER AS TC"
            sSql += " WHERE TC.CYLINDERNO <> " & 0
            sSql += " ORDER BY TC.CYLINDERNO"

            rddCylinderReader = dbCon.SelectSql(sSql)
            While rddCylinderReader.Read
                stCylinder = MakeCylinderString(rddCylinderReader.GetValue(0), rddCylinderReader.GetValue(1), rddCylinderReader.GetValue(2))
                lblTemp.Text = stCylinder
                ' PreferredWidth: Mono does not size a label that is on no form.
                If nWidth < lblTemp.PreferredWidth Then
                    nWidth = lblTemp.PreferredWidth
                End If
                cmbCylinder.Items.Add(stCylinder)

            End While
            rddCylinderReader.Close()

            dbCon.Disconnect()

            ' At least 1: with no cylinder to offer nothing was measured.
            cmbCylinder.DropDownWidth = Math.Max(nWidth, 1)
        Finally
            If Not dbCon Is Nothing Then
                dbCon.Disconnect()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Detaches from the owner, turns the main form's polling back on, and disposes this form.
    ''' </summary>
    Private Sub frmSolenoid_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Me.Owner.RemoveOwnedForm(Me)
        g_MainForm.PollingEnable(True)

        Me.Dispose()
    End Sub

#Region "Handles of DataTable"

    ''' <summary>
    ''' Any row change, including one made through the combo or a drop, marks the form as having
    ''' unsaved edits. Because the widths are refit after every change, a longer cylinder text stays
    ''' visible.
    ''' </summary>
    Private Sub m_DtbSolenoid_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles m_DtbSolenoid.RowChanged
        m_IsModify = True

        Dim gcg As Graphics = Me.CreateGraphics

        g_ClsOther.FitWidth(gcg, dgdSolenoid, m_DvwSolenoid)
        gcg.Dispose()

    End Sub

    ''' <summary>
    ''' Apply is enabled only once a column value actually changes, and is disabled again after a
    ''' successful update.
    ''' </summary>
    Private Sub m_DtbSolenoid_ColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles m_DtbSolenoid.ColumnChanged
        btnApply.Enabled = True

        Dim gcg As Graphics = Me.CreateGraphics

        g_ClsOther.FitWidth(gcg, dgdSolenoid, m_DvwSolenoid)
        gcg.Dispose()

    End Sub

#End Region

End Class
