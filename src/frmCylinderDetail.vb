' Edits one gas cylinder: its name, lot number, expiry date, bump and calibration flags, and a
' grid of gases with their concentrations. Load builds the gas table and grid style, reads the
' stored data when a cylinder number was given, pads the grid to ten rows and fills two lookup
' combos. A single gas combo is laid over the first grid column, and picking a predefined cylinder
' copies its gases into the grid. Every edit handler sets m_IsModify, which OK and Closing read;
' OK validates, then rewrites the R_GAS rows and updates or inserts T_CYLINDER in one transaction.
Imports System.Data.OleDb
Imports CalibrationStation.General

Public Class frmCylinderDetail
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Opens an existing cylinder. The number is only stored here; Load reads it later to decide
    ''' whether to query the database.
    ''' </summary>
    Public Sub New(ByVal cylinderNo As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.m_CylinderNo = cylinderNo

    End Sub

    ''' <summary>
    ''' Leaves m_CylinderNo at -1, so Load skips reading stored data and OK assigns a new number
    ''' when saving.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
#End Region

#Region " Private Declaration "

    ''' <summary>
    ''' -1 means the cylinder is not stored yet. OK replaces it with MAX(CYLINDERNO)+1 before
    ''' writing.
    ''' </summary>
    Private m_CylinderNo As Integer = -1
    ''' <summary>
    ''' Declared WithEvents so the RowChanged and ColumnChanged handlers below can mark the form
    ''' dirty. Its Symbol column holds the combined text symbol(unit), not the bare symbol.
    ''' </summary>
    Private WithEvents m_DtbGas As New DataTable
    ''' <summary>
    ''' The grid binds to this view, not to the table. AllowNew is False, so the user cannot add
    ''' rows beyond the padded slots.
    ''' </summary>
    Private m_DvwGas As New DataView
    ''' <summary>
    ''' Rows for cmbGas: one blank row first, then one per M_GAS entry. Symbol uses the same
    ''' symbol(unit) text as grid column 0 so SelectedValue can match a cell.
    ''' </summary>
    Private m_DtbGasCombo As New DataTable
    ''' <summary>
    ''' Rows for cmbPreDefineCylinder: the combo shows PNoName and uses PartNo as its value.
    ''' </summary>
    Private m_DtbPreDefineCylinderCombo As New DataTable
    ''' <summary>
    ''' Dirty flag. The change handlers set it; it is cleared at the end of Load, after a save and
    ''' after answering No.
    ''' </summary>
    Private m_IsModify As Boolean = False

#End Region

#Region " Form Event "

    Private Sub frmCylinder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim xTableStyle As DataGridTableStyle
        Dim xTextBoxColumn As DataGridTextBoxColumn

        Cursor.Current = Cursors.WaitCursor

        ' Makes the designer size the minimum size, so the form can be enlarged but never shrunk
        ' below its initial layout.
        Dim min As Size
        min.Width = Me.Width
        min.Height = Me.Height
        Me.MinimumSize = min

        Me.Font = g_Setting.Font

        ' The table name must match the MappingName given to the table style further down, or the
        ' grid ignores the style.
        m_DtbGas.TableName = "Gas"
        '  ﾃｰﾌﾞﾙの初期化
        m_DtbGas.Clear()

        '  ﾃｰﾌﾞﾙへのｶﾗﾑの追加
        m_DtbGas.Columns.Add("Symbol", GetType(String))
        m_DtbGas.Columns.Add("GasName", GetType(String))
        m_DtbGas.Columns.Add("Concentration", GetType(Single))

        m_DvwGas.Table = m_DtbGas
        m_DvwGas.AllowNew = False

        '   ***** a. ﾃｰﾌﾞﾙ形式の設定
        xTableStyle = New DataGridTableStyle
        xTableStyle.AllowSorting = False
        xTableStyle.RowHeadersVisible = False

        '   ***** ｶﾗﾑ形式｢測定項目｣の設定
        xTextBoxColumn = New xDataGridTextBoxColumn
        With xTextBoxColumn
            .MappingName = "Symbol"
            .HeaderText = g_ClsAppMessage.GetMessage("String011")
            .Width = 100
            ' Gas symbol and name cannot be typed into the grid; they change only through the
            ' cmbGas overlay.
            .ReadOnly = True
            .NullText = ""
        End With
        xTableStyle.GridColumnStyles.Add(xTextBoxColumn)

        '   ***** ｶﾗﾑ形式｢校正項目｣の設定
        xTextBoxColumn = New xDataGridTextBoxColumn
        With xTextBoxColumn
            .MappingName = "GasName"
            .HeaderText = g_ClsAppMessage.GetMessage("String012")
            .Width = 200
            .ReadOnly = True
            .NullText = ""
        End With
        xTableStyle.GridColumnStyles.Add(xTextBoxColumn)

        '   ***** ｶﾗﾑ形式｢濃度｣の設定
        xTextBoxColumn = New xDataGridTextBoxColumn
        With xTextBoxColumn
            .MappingName = "Concentration"
            .HeaderText = g_ClsAppMessage.GetMessage("String013")
            .Width = 100
            .Alignment = HorizontalAlignment.Right
            .NullText = ""
        End With
        xTableStyle.GridColumnStyles.Add(xTextBoxColumn)

        '   ***** ｸﾞﾘｯﾄﾞにｽﾀｲﾙを追加する
        Dim intTab0 As Integer

        ' Add returns the index of the new style, which is used to set its MappingName.
        intTab0 = dgdGas.TableStyles.Add(xTableStyle)
        dgdGas.TableStyles.Item(intTab0).MappingName = m_DtbGas.TableName

        Dim cOleDb As OleDbCon = Nothing
        Dim OleDbRec As OleDb.OleDbDataReader
        Dim drwGas As DataRow
        Dim i As Integer
        Dim strSQL As String
        Dim objGrp As System.Drawing.Graphics

        Try
            cOleDb = New OleDbCon(g_SysDataLocation, "<database-password>", 1000, 10)
            ' Only an existing cylinder has gases and header values to read. A new one starts with
            ' blank rows and the designer defaults.
            If m_CylinderNo > -1 Then
                strSQL = "SELECT"
                strSQL = strSQL & " MG.SYMBOL, MG.NAME, RG.CONCENTRATION, MG.UNIT"
                strSQL = strSQL & " FROM M_GAS AS MG, R_GAS AS RG"
                strSQL = strSQL & " WHERE RG.CYLINDERNO = " & m_CylinderNo
                strSQL = strSQL & " AND RG.SYMBOL = MG.SYMBOL"
                strSQL = strSQL & " AND RG.UNIT = MG.UNIT"
                strSQL = strSQL & " ORDER BY MG.SYMBOL"

                OleDbRec = cOleDb.SelectSql(strSQL)
                While OleDbRec.Read = True
                    drwGas = m_DtbGas.NewRow()
                    ' Symbol and unit are joined, e.g. symbol CO with unit ppm becomes "CO(ppm)".
                    ' btnOK_Click later splits this text at the first "(" to recover both parts.
                    drwGas("Symbol") = OleDbRec.GetValue(0) & "(" & OleDbRec.GetValue(3) & ")"
                    drwGas("GasName") = OleDbRec.GetValue(1)
                    drwGas("Concentration") = OleDbRec.GetValue(2)
                    m_DtbGas.Rows.Add(drwGas)
                End While
                OleDbRec.Close()

                strSQL = "SELECT"
                strSQL = strSQL & " LOTNO, EXPERATION, NAME, BUMP, CALIBRATION"
                strSQL = strSQL & " FROM T_CYLINDER"
                strSQL = strSQL & " WHERE CYLINDERNO = " & m_CylinderNo

                OleDbRec = cOleDb.SelectSql(strSQL)
                ' Only the first row returned is read; CYLINDERNO selects a single cylinder.
                OleDbRec.Read()
                txtLotNo.Text = CStr(OleDbRec.GetValue(0))
                dtpExperation.Value = CDate(OleDbRec.GetValue(1))
                txtName.Text = CStr(OleDbRec.GetValue(2))
                chkBump.Checked = CBool(OleDbRec.GetValue(3))
                chkCalibration.Checked = CBool(OleDbRec.GetValue(4))
                OleDbRec.Close()

            End If

            ' Pads the grid to ten rows. For example, with 3 gases loaded the loop runs i = 3..9
            ' and adds 7 blank rows. With ten or more rows the body never runs.
            For i = m_DtbGas.Rows.Count To 9
                drwGas = m_DtbGas.NewRow()
                m_DtbGas.Rows.Add(drwGas)
            Next

            ' Marks the loaded and padded rows as unchanged before the grid is bound.
            m_DtbGas.AcceptChanges()
            ' Bound once the rows are in: Mono's DataGrid cannot follow rows added after binding.
            dgdGas.SetDataBinding(m_DvwGas, "")

            objGrp = CreateGraphics()
            g_ClsOther.FitWidth(objGrp, dgdGas, m_DvwGas)
            objGrp.Dispose()

            m_DtbGasCombo.TableName = "GasCombo"
            m_DtbGasCombo.Clear()
            m_DtbGasCombo.Columns.Add("Symbol", GetType(String))
            m_DtbGasCombo.Columns.Add("Name", GetType(String))

            cmbGas.Items.Clear()
            ' The blank first row lets the user clear a gas from a grid row;
            ' cmbGas_SelectionChangeCommitted also clears that row's concentration.
            drwGas = m_DtbGasCombo.NewRow()
            drwGas("Symbol") = ""
            drwGas("Name") = ""
            m_DtbGasCombo.Rows.Add(drwGas)

            strSQL = "SELECT MG.SYMBOL, MG.NAME, MG.UNIT"
            strSQL = strSQL & " FROM M_GAS AS MG"
            strSQL = strSQL & " ORDER BY MG.SYMBOL"

            OleDbRec = cOleDb.SelectSql(strSQL)
            While OleDbRec.Read = True
                drwGas = m_DtbGasCombo.NewRow()
                ' Built the same way as the grid's Symbol text, so a cell value like "CO(ppm)"
                ' finds its row in this table.
                drwGas("Symbol") = OleDbRec.GetValue(0) & "(" & OleDbRec.GetValue(2) & ")"
                drwGas("Name") = OleDbRec.GetValue(1)
                m_DtbGasCombo.Rows.Add(drwGas)
            End While

            OleDbRec.Close()

            ' The combo becomes a child of the grid, so the cell bounds used to place it are
            ' already in grid coordinates.
            dgdGas.Controls.Add(cmbGas)
            cmbGas.DataSource = m_DtbGasCombo
            cmbGas.DisplayMember = "Symbol"
            cmbGas.ValueMember = "Symbol"

            m_DtbPreDefineCylinderCombo.TableName = "DefineCylinderCombo"
            m_DtbPreDefineCylinderCombo.Clear()
            m_DtbPreDefineCylinderCombo.Columns.Add("PartNo", GetType(String))
            m_DtbPreDefineCylinderCombo.Columns.Add("Name", GetType(String))
            m_DtbPreDefineCylinderCombo.Columns.Add("CylinderNo", GetType(Int16))
            m_DtbPreDefineCylinderCombo.Columns.Add("PNoName", GetType(String))

            cmbPreDefineCylinder.Items.Clear()
            drwGas = m_DtbPreDefineCylinderCombo.NewRow()
            drwGas("PartNo") = ""
            drwGas("Name") = ""
            ' The blank entry has no cylinder number. Choosing it clears the grid instead of
            ' copying gases.
            drwGas("CylinderNo") = System.DBNull.Value
            m_DtbPreDefineCylinderCombo.Rows.Add(drwGas)

            strSQL = "SELECT PARTNO, NAME, CYLINDERNO"
            strSQL = strSQL & " FROM M_CYLINDER"
            strSQL = strSQL & " ORDER BY NAME"

            OleDbRec = cOleDb.SelectSql(strSQL)
            While OleDbRec.Read = True
                drwGas = m_DtbPreDefineCylinderCombo.NewRow()
                drwGas("PartNo") = OleDbRec.GetValue(0)
                drwGas("Name") = OleDbRec.GetValue(1)
                drwGas("CylinderNo") = OleDbRec.GetValue(2)
                ' Display text has the form "PartNo : Name".
                drwGas("PNoName") = OleDbRec.GetValue(0) & " : " & OleDbRec.GetValue(1)
                m_DtbPreDefineCylinderCombo.Rows.Add(drwGas)
            End While
            OleDbRec.Close()

            cmbPreDefineCylinder.DataSource = m_DtbPreDefineCylinderCombo
            cmbPreDefineCylinder.DisplayMember = "PNoName"
            cmbPreDefineCylinder.ValueMember = "PartNo"

        Finally
            ' Runs even when a query throws. Load has no Catch, so that exception still leaves
            ' this method.
            If cOleDb IsNot Nothing Then cOleDb.Disconnect()
        End Try

        ' Adding rows and filling the text boxes above fired the change handlers, so the flag is
        ' reset here. A freshly opened form therefore counts as unmodified.
        m_IsModify = False

    End Sub

    ''' <summary>
    ''' Asks only when there are unsaved changes; choosing Cancel keeps the form open. A successful
    ''' save clears m_IsModify first, so closing after OK never prompts.
    ''' </summary>
    Private Sub frmCylinderDetail_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim msg As String
        Dim ret As DialogResult

        If m_IsModify Then
            msg = g_ClsAppMessage.GetMessage("Message056")
            ret = MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If ret = DialogResult.Cancel Then e.Cancel = True

            ' Called whenever the form was dirty, whichever answer the user gave.
            g_MainForm.RefreshSolenoidSignal()
        End If

    End Sub

    ''' <summary>
    ''' Saves in a fixed order: close at once if nothing changed, then check the name, the flags,
    ''' that at least one gas is given and unique, and the concentrations; ask for confirmation;
    ''' then write everything in one transaction.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        '------------------------------------------------------------------------------
        '  処理内容 : ｼﾘﾝﾀﾞ詳細登録/更新
        '------------------------------------------------------------------------------
        '   ***** 変数の定義
        Dim str1 As String
        Dim i As Integer
        Dim j As Integer
        Dim msg As String
        Dim IsError As Boolean
        Dim ret As DialogResult
        Dim cOleDb As OleDbCon

        Try
            '   ***** 登録情報がない場合
            If m_IsModify = False Then
                Me.Close()
                Exit Sub
            End If

            '   ***** 入力ﾁｪｯｸ
            '     a. ｼﾘﾝﾀﾞ名称
            If Trim(txtName.Text) = "" Then
                msg = g_ClsAppMessage.GetMessage("Message020")
                MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            '     b. Bump,Calibration
            If chkBump.Checked = False And chkCalibration.Checked = False Then
                msg = g_ClsAppMessage.GetMessage("Message087")
                MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            '   ***** 入力ﾁｪｯｸ
            '     a. 測定項目 Must exist
            IsError = False
            For i = 1 To m_DtbGas.Rows.Count
                str1 = g_ClsStringHandler.DBNull2NullStr(m_DtbGas.Rows(i - 1).Item("Symbol"))
                If str1 <> "" Then
                    ' InStr is 1-based. For "CO(ppm)" it returns 3, and Left(…, 2) gives "CO".
                    ' Duplicates are therefore found by symbol alone, so "CO(ppm)" and "CO(%)"
                    ' count as the same gas.
                    str1 = Strings.Left(str1, InStr(str1, "(") - 1)
                    Dim tmpstr As String = ""
                    IsError = True
                    ' Each gas row is compared only with the rows after it. This still covers
                    ' every pair, and the first duplicate found stops the save.
                    For j = i + 1 To m_DtbGas.Rows.Count
                        tmpstr = g_ClsStringHandler.DBNull2NullStr(m_DtbGas.Rows(j - 1).Item("Symbol"))
                        If tmpstr <> "" Then
                            tmpstr = Strings.Left(tmpstr, InStr(tmpstr, "(") - 1)
                            If str1 = tmpstr Then
                                msg = g_ClsAppMessage.GetMessage("Message016")
                                MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Sub
                            End If
                        End If
                    Next


                End If


            Next
            If IsError = False Then
                msg = g_ClsAppMessage.GetMessage("Message080")
                MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            '     b. 濃度 Must exist
            For i = 1 To m_DtbGas.Rows.Count
                str1 = g_ClsStringHandler.DBNull2NullStr(m_DtbGas.Rows(i - 1).Item("Symbol"))
                If str1 <> "" Then
                    ' A gas row must have a concentration. Blank rows are skipped entirely.
                    If g_ClsStringHandler.DBNull2NullStr(m_DtbGas.Rows(i - 1).Item("Concentration")) = "" Then
                        msg = g_ClsAppMessage.GetMessage("Message017")
                        MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    ElseIf str1 = "OXY(vol%)" Then
                        If CSng(m_DtbGas.Rows(i - 1).Item("Concentration")) < 0 Then
                            msg = g_ClsAppMessage.GetMessage("Message595")
                            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    Else
                        If CSng(m_DtbGas.Rows(i - 1).Item("Concentration")) <= 0 Then
                            msg = g_ClsAppMessage.GetMessage("Message079")
                            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    End If
                End If
            Next

            '   ***** 登録確認
            msg = g_ClsAppMessage.GetMessage("Message005")
            ' Yes saves. No drops the changes and closes; the flag is cleared first so Closing
            ' does not ask again. Cancel returns to the form.
            ret = MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If ret = DialogResult.Cancel Then Exit Sub
            If ret = DialogResult.No Then
                m_IsModify = False
                Me.Close()
                Exit Sub
            End If

            '   ***** ｼﾘﾝﾀﾞ詳細の登録/更新
            Dim strSQL As String
            Dim drwGas As DataRow
            Dim strSymbol As String
            Dim strUnit As String

            Cursor.Current = Cursors.WaitCursor

            cOleDb = Nothing
            Try
                cOleDb = New OleDbCon(g_SysDataLocation, "<database-password>", 1000, 10)
                ' The R_GAS delete and inserts and the T_CYLINDER write commit together. The inner
                ' Catch rolls them all back.
                cOleDb.BeginTrans()

                Try
                    If m_CylinderNo = -1 Then
                        strSQL = "SELECT MAX(CYLINDERNO)+1 AS NEW_CYLINDERNO"
                        strSQL = strSQL & " FROM T_CYLINDER"
                        ' The new number is stored in m_CylinderNo before the commit. If the
                        ' transaction is rolled back, a second OK reuses that number instead of
                        ' reading MAX again.
                        m_CylinderNo = CInt(cOleDb.SelectSqlScalar(strSQL))
                    End If

                    ' The gas list is replaced as a whole: all old rows are deleted, then one row
                    ' is inserted per non-blank grid row.
                    strSQL = "DELETE FROM R_GAS"
                    strSQL = strSQL & " WHERE CYLINDERNO = " & m_CylinderNo
                    cOleDb.ExecuteSql(strSQL)

                    For Each drwGas In m_DtbGas.Rows
                        strSymbol = g_ClsStringHandler.DBNull2NullStr(drwGas("Symbol"))
                        If strSymbol <> "" Then
                            ' Recovers the unit from the combined text. For "CO(ppm)", Mid from
                            ' position 4 gives "ppm)", and dropping the last character leaves
                            ' "ppm".
                            strUnit = Mid(strSymbol, InStr(strSymbol, "(") + 1)
                            strUnit = Strings.Left(strUnit, strUnit.Length - 1)
                            strSymbol = Strings.Left(strSymbol, InStr(strSymbol, "(") - 1)

                            strSQL = "INSERT INTO R_GAS"
                            strSQL = strSQL & " (SYMBOL, UNIT, CYLINDERNO, CONCENTRATION)"
                            strSQL = strSQL & " VALUES ("
                            strSQL = strSQL & " " & cOleDb.Val2SqlStr(strSymbol)
                            strSQL = strSQL & " ," & cOleDb.Val2SqlStr(strUnit)
                            strSQL = strSQL & " ," & cOleDb.Val2SqlStr(m_CylinderNo)
                            strSQL = strSQL & " ," & cOleDb.Val2SqlStr(drwGas("Concentration"))
                            strSQL = strSQL & ")"
                            cOleDb.ExecuteSql(strSQL)
                        End If
                    Next

                    strSQL = "UPDATE T_CYLINDER"
                    strSQL = strSQL & " SET"
                    strSQL = strSQL & " NAME = " & cOleDb.Val2SqlStr(txtName.Text)
                    strSQL = strSQL & " ,BUMP = " & cOleDb.Val2SqlStr(chkBump.Checked)
                    strSQL = strSQL & " ,CALIBRATION = " & cOleDb.Val2SqlStr(chkCalibration.Checked)
                    strSQL = strSQL & " ,LOTNO = " & cOleDb.Val2SqlStr(txtLotNo.Text)
                    strSQL = strSQL & " ,EXPERATION = " & cOleDb.Val2SqlStr(dtpExperation.Value.Date)
                    strSQL = strSQL & " WHERE CYLINDERNO = " & m_CylinderNo

                    '   データが存在しない
                    If cOleDb.ExecuteSql(strSQL) = 0 Then
                        strSQL = "INSERT INTO T_CYLINDER"
                        strSQL = strSQL & " (CYLINDERNO, NAME, BUMP, CALIBRATION, LOTNO, EXPERATION)"
                        strSQL = strSQL & " VALUES ("
                        strSQL = strSQL & " " & cOleDb.Val2SqlStr(m_CylinderNo)
                        strSQL = strSQL & " ," & cOleDb.Val2SqlStr(txtName.Text)
                        strSQL = strSQL & " ," & cOleDb.Val2SqlStr(chkBump.Checked)
                        strSQL = strSQL & " ," & cOleDb.Val2SqlStr(chkCalibration.Checked)
                        strSQL = strSQL & " ," & cOleDb.Val2SqlStr(txtLotNo.Text)
                        strSQL = strSQL & " ," & cOleDb.Val2SqlStr(dtpExperation.Value.Date)
                        strSQL = strSQL & ")"
                        cOleDb.ExecuteSql(strSQL)
                    End If
                Catch p_ex As Exception
                    ' After the rollback the method exits. The outer Finally still disconnects,
                    ' and the form stays open with m_IsModify still True, so the user can retry or
                    ' cancel.
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, p_ex.Message & vbCrLf & p_ex.StackTrace)

                    cOleDb.RollbackTrans()
                    msg = g_ClsAppMessage.GetMessage("Message023")
                    MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End Try

                ' Reached only when every statement in the inner Try succeeded.
                cOleDb.CommitTrans()
            Finally
                If cOleDb IsNot Nothing Then cOleDb.Disconnect()
            End Try

            m_IsModify = False
            ' Setting DialogResult closes the modal form. m_IsModify was cleared just before, so
            ' Closing shows no prompt.
            Me.DialogResult = DialogResult.OK

        Catch p_ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, p_ex.Message & vbCrLf & p_ex.StackTrace)

            msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Setting DialogResult closes the modal form. Closing then asks for confirmation if there are
    ''' unsaved edits.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        '------------------------------------------------------------------------------
        '  処理内容 : ｷｬﾝｾﾙ
        '------------------------------------------------------------------------------
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Works through sender with late binding. When a cell in column 0 becomes current, the gas
    ''' combo is sized and placed over it and preselects the cell's value; any other column hides
    ''' it.
    ''' </summary>
    Private Sub dgdGas_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgdGas.CurrentCellChanged
        With sender
            If .CurrentCell.ColumnNumber = 0 Then
                With cmbGas
                    .Visible = False
                    .Width = sender.GetCurrentCellBounds.Width
                    .Height = sender.GetCurrentCellBounds.Height
                    .Left = sender.GetCurrentCellBounds.Left
                    .Top = sender.GetCurrentCellBounds.Top
                    .SelectedValue = sender.Item(sender.CurrentCell)
                    .BringToFront()
                    .Visible = True
                End With
            Else
                cmbGas.Visible = False
            End If
        End With

    End Sub

    ''' <summary>
    ''' Positions the combo from a hit test, so it appears even when the clicked cell was already
    ''' current and CurrentCellChanged does not fire. Only left clicks count.
    ''' </summary>
    Private Sub dgdGas_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgdGas.MouseDown
        Dim msg As String
        Dim cell As DataGridCell
        Try
            If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

            cell = New DataGridCell(dgdGas.HitTest(e.X, e.Y).Row, dgdGas.HitTest(e.X, e.Y).Column)
            ' Row -1 means the click missed every data row, for example on a header, so nothing
            ' changes.
            If cell.RowNumber = -1 Then Exit Sub

            If cell.ColumnNumber = 0 Then
                With cmbGas
                    .Visible = False
                    .Width = dgdGas.GetCellBounds(cell).Width
                    .Height = dgdGas.GetCellBounds(cell).Height
                    .Left = dgdGas.GetCellBounds(cell).Left
                    .Top = dgdGas.GetCellBounds(cell).Top
                    .SelectedValue = sender.Item(cell)
                    .BringToFront()
                    .Visible = True
                End With
            Else
                cmbGas.Visible = False
            End If

        Catch p_ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, p_ex.Message & vbCrLf & p_ex.StackTrace)

            msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Once the grid scrolls, resizes or the form loses focus, the overlaid combo no longer lines
    ''' up with its cell, so it is hidden. (Not on Click: Mono raises it after the click that showed the combo.)
    ''' </summary>
    Private Sub dgdGas_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgdGas.Scroll, Me.Deactivate, dgdGas.SizeChanged
        cmbGas.Visible = False
    End Sub

    ''' <summary>
    ''' Finds the chosen gas in m_DtbGasCombo and writes its symbol(unit) text and name into the
    ''' current grid row. Picking the blank entry also clears the concentration.
    ''' </summary>
    Private Sub cmbGas_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGas.SelectionChangeCommitted
        Dim msg As String
        Try
            Dim strSymbol As String
            Dim dvwGasCombo As DataView

            strSymbol = CType(sender.SelectedValue, String)
            dvwGasCombo = New DataView
            dvwGasCombo.Table = m_DtbGasCombo
            dvwGasCombo.RowFilter = "Symbol = '" & strSymbol & "'"
            ' Without a matching row the grid is left unchanged.
            If dvwGasCombo.Count > 0 Then
                dgdGas.Item(dgdGas.CurrentRowIndex, 0) = dvwGasCombo.Item(0).Item("Symbol")
                dgdGas.Item(dgdGas.CurrentRowIndex, 1) = dvwGasCombo.Item(0).Item("Name")

                If strSymbol = "" Then dgdGas.Item(dgdGas.CurrentRowIndex, 2) = System.DBNull.Value
            End If

        Catch p_ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, p_ex.Message & vbCrLf & p_ex.StackTrace)

            msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Choosing a predefined cylinder rebuilds the grid from that cylinder's stored gases, copies
    ''' its name, and puts its part number into the lot number box. Choosing the blank entry empties
    ''' the grid to ten blank rows and clears the lot number.
    ''' </summary>
    Private Sub cmbPreDefineCylinder_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPreDefineCylinder.SelectionChangeCommitted
        Dim msg As String
        Try
            Dim strPartNo As String
            Dim dvwPreDefineCylinderCombo As DataView
            Dim drwGas As DataRow

            strPartNo = CType(sender.SelectedValue, String)
            dvwPreDefineCylinderCombo = New DataView
            dvwPreDefineCylinderCombo.Table = m_DtbPreDefineCylinderCombo
            dvwPreDefineCylinderCombo.RowFilter = "PartNo = '" & strPartNo & "'"
            If dvwPreDefineCylinderCombo.Count > 0 Then
                ' The copied gases replace the whole grid, which is then padded back to 10 slots
                ' as on load. Unbound meanwhile: Mono's DataGrid cannot follow rows added after binding.
                dgdGas.SetDataBinding(Nothing, "")
                m_DtbGas.Clear()

                If strPartNo <> "" Then

                    ' The number of the predefined cylinder, used only to read its R_GAS rows;
                    ' m_CylinderNo keeps the number of the cylinder being edited.
                    Dim CylinderNo As Integer = CInt(dvwPreDefineCylinderCombo.Item(0).Item("CylinderNo"))

                    txtName.Text = CStr(dvwPreDefineCylinderCombo.Item(0).Item("Name"))

                    Dim cOleDb As OleDbCon = Nothing
                    Dim OleDbRec As OleDb.OleDbDataReader
                    Dim strSQL As String

                    Try
                        cOleDb = New OleDbCon(g_SysDataLocation, "<database-password>", 1000, 10)
                        strSQL = "SELECT"
                        strSQL = strSQL & " MG.SYMBOL, MG.NAME, RG.CONCENTRATION, MG.UNIT"
                        strSQL = strSQL & " FROM M_GAS AS MG, R_GAS AS RG"
                        strSQL = strSQL & " WHERE RG.CYLINDERNO = " & CylinderNo
                        strSQL = strSQL & " AND RG.SYMBOL = MG.SYMBOL"
                        strSQL = strSQL & " AND RG.UNIT = MG.UNIT"
                        strSQL = strSQL & " ORDER BY MG.SYMBOL"
                        OleDbRec = cOleDb.SelectSql(strSQL)
                        While OleDbRec.Read = True
                            drwGas = m_DtbGas.NewRow()
                            drwGas("Symbol") = OleDbRec.GetValue(0) & "(" & OleDbRec.GetValue(3) & ")"
                            drwGas("GasName") = OleDbRec.GetValue(1)
                            drwGas("Concentration") = OleDbRec.GetValue(2)

                            m_DtbGas.Rows.Add(drwGas)
                        End While

                        OleDbRec.Close()

                    Finally
                        If cOleDb IsNot Nothing Then cOleDb.Disconnect()
                    End Try
                    ' The copied rows are marked unchanged, as in Load.
                    m_DtbGas.AcceptChanges()

                End If

                ' Same padding to ten rows as in Load; after the blank choice the loop adds all
                ' ten.
                For i As Integer = m_DtbGas.Rows.Count To 9
                    drwGas = m_DtbGas.NewRow()
                    m_DtbGas.Rows.Add(drwGas)
                Next
                dgdGas.SetDataBinding(m_DvwGas, "")

                ' Set after the grid is rebuilt, so the part number is what the box finally shows.
                txtLotNo.Text = CStr(dvwPreDefineCylinderCombo.Item(0).Item("PartNo"))
            End If

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Any change to a flag marks the form dirty.
    ''' </summary>
    Private Sub CheckBoxModify_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBump.CheckedChanged, chkCalibration.CheckedChanged
        m_IsModify = True
    End Sub

    ''' <summary>
    ''' Any change to the expiry date marks the form dirty.
    ''' </summary>
    Private Sub DTPickerModify_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpExperation.ValueChanged
        m_IsModify = True
    End Sub

    ''' <summary>
    ''' Any change to the name or the lot number marks the form dirty.
    ''' </summary>
    Private Sub TextBoxModify_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLotNo.TextChanged, txtName.TextChanged
        m_IsModify = True
    End Sub

    ''' <summary>
    ''' An edit to an existing row (Action Change), such as a new concentration or gas, clears the
    ''' lot number. Adding rows or accepting changes leaves it as it is. Column widths are refitted
    ''' after each row change.
    ''' </summary>
    Private Sub m_DtbGasModify_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles m_DtbGas.RowChanged
        m_IsModify = True
        If e.Action = DataRowAction.Change Then txtLotNo.Text = ""

        Dim objGrp As Graphics = Me.CreateGraphics()
        g_ClsOther.FitWidth(objGrp, dgdGas, m_DvwGas)
        objGrp.Dispose()
    End Sub

    ''' <summary>
    ''' Raised for each cell change, so the dirty flag and width refit also happen during an edit,
    ''' not only when a row is committed.
    ''' </summary>
    Private Sub m_DtbGas_ColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles m_DtbGas.ColumnChanged
        m_IsModify = True

        Dim objGrp As Graphics = Me.CreateGraphics()
        g_ClsOther.FitWidth(objGrp, dgdGas, m_DvwGas)
        objGrp.Dispose()
    End Sub

#End Region

End Class
