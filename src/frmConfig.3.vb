' Runs the configuration dialog: it edits a cloned copy of the global g_Setting and writes it back
' only when the user confirms with OK. Load binds the clone to a property grid, fills both
' password boxes, and builds column styles for two alarm grids that edit tables inside the clone.
' btnOK_Click validates the passwords and each default-alarm row, asks for confirmation, then
' calls ApplySetting, which makes the clone the new g_Setting, writes it, and updates main-form
' controls. The m_IsModify flag ties the handlers together: it decides whether OK does anything
' and whether closing asks for confirmation.
Option Strict On
Imports CalibrationStation.General
Partial Public Class frmConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Working copy edited by the dialog, cloned from g_Setting in Load. Declared WithEvents so
    ''' Handles clauses can react to its events.
    ''' </summary>
    Private WithEvents m_SettingForInput As Setting 'Setting for Input

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Setup order matters: every control is filled before m_IsModify is cleared near the end,
    ''' because filling the password boxes raises TextChanged and sets the flag.
    ''' </summary>
    Private Sub frmOption_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load

        ' Shows the wait cursor while the grids and styles are built.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Copies the current size into MinimumSize so the user can't shrink the form below its
        ' opening size.
        Dim size As System.Drawing.Size
        size.Width = Me.Width
        size.Height = Me.Height
        'Setting minimum form size when resize this property is not supported in .NET framework ver1.0
        'When resize, form size always = MinimumSize
        Me.MinimumSize = size
        'Icon stup
        Me.Icon = New System.Drawing.Icon(System.Windows.Forms.Application.StartupPath & "\bmp\Config.ico")

        '===================================================================================================
        'NAME: 
        '   Property Grid setup
        '---------------------------------------------------------------------------------------------------
        'INPUT: 
        '   None 
        '---------------------------------------------------------------------------------------------------
        'RETURN: 
        '   None
        '===================================================================================================
        Me.Font = g_Setting.Font

        ' Shows the property grid toolbar and its description pane, and ticks the menu item tied
        ' to that pane so both start in the same state.
        pgdParameter.ToolbarVisible = True
        pgdParameter.HelpVisible = True

        mniDescription.Checked = True

        ' Edits go to a clone so that g_Setting stays unchanged until ApplySetting runs. IsModify
        ' is cleared so the clone starts out unmodified.
        m_SettingForInput = g_Setting.Clone
        m_SettingForInput.IsModify = False
        pgdParameter.SelectedObject = m_SettingForInput

        '===================================================================================================
        'NAME: 
        '   Password and Re-Password setup
        '---------------------------------------------------------------------------------------------------
        'INPUT: 
        '   None 
        '---------------------------------------------------------------------------------------------------
        'RETURN: 
        '   None
        '===================================================================================================

        txtNewPassword.Text = g_Setting.Password
        ' Both boxes start with the current password. They therefore match and pass the checks in
        ' btnOK_Click unless the user edits one of them.
        txtReNewPassword.Text = g_Setting.Password

        '===================================================================================================
        'NAME: 
        '   DataGrid (Default Alarm Setting ) setup
        '---------------------------------------------------------------------------------------------------
        'INPUT: 
        '   None 
        '---------------------------------------------------------------------------------------------------
        'RETURN: 
        '   None
        '===================================================================================================
        m_DvwDefaultAlarmSetting.Table = m_SettingForInput.DefaultAlarmSetting
        ' Rows can't be added through this grid, so it shows only the rows already in the
        ' DefaultAlarmSetting table.
        m_DvwDefaultAlarmSetting.AllowNew = False
        Me.dgdDefaultAlarmSetting.SetDataBinding(m_DvwDefaultAlarmSetting, "")
        'Set style for DataGrid 
        'NOTE: when binding another table, a style of this table must be set and 
        'its name must be match with Table Name of binding column
        Dim gridstyleForDefaultAlarmSetting As New DataGridTableStyle
        ' Row headers and click-sorting are turned off, so rows stay in table order. btnOK_Click
        ' also walks and reports on the rows in that order.
        gridstyleForDefaultAlarmSetting.RowHeadersVisible = False
        gridstyleForDefaultAlarmSetting.AllowSorting = False

        ' Format columns and set the column captions.
        Dim colstyle As xDataGridTextBoxColumn

        'Sensor
        colstyle = New xDataGridTextBoxColumn
        ' Width 1 keeps a column visible, unlike the width-0 columns below.
        ' tabOption_SelectedIndexChanged passes this grid to g_ClsOther.FitWidth whenever the
        ' sensor page is shown.
        colstyle.MappingName = "Sensor"
        colstyle.HeaderText = g_ClsAppMessage.GetMessage("String001")
        colstyle.Width = 1
        ' Sensor, FullScale and Unit are read-only here because they identify a row. The
        ' validation in btnOK_Click reads all three.
        colstyle.ReadOnly = True
        gridstyleForDefaultAlarmSetting.GridColumnStyles.Add(colstyle)

        'Full Scale
        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "FullScale"
        colstyle.HeaderText = g_ClsAppMessage.GetMessage("String182")
        colstyle.Width = 1
        colstyle.ReadOnly = True
        gridstyleForDefaultAlarmSetting.GridColumnStyles.Add(colstyle)

        'Unit 
        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "Unit"
        colstyle.HeaderText = g_ClsAppMessage.GetMessage("String008")
        colstyle.Width = 1
        colstyle.ReadOnly = True
        gridstyleForDefaultAlarmSetting.GridColumnStyles.Add(colstyle)

        '1st Alarm
        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "1stAlarm"
        colstyle.HeaderText = g_ClsAppMessage.GetMessage("String003")
        colstyle.Width = 1
        ' Each DBNull cell shows as "---". btnOK_Click skips the 1st/2nd comparison when either
        ' alarm is DBNull, but rejects a DBNull Concentration.
        colstyle.NullText = "---"
        colstyle.Alignment = HorizontalAlignment.Right
        gridstyleForDefaultAlarmSetting.GridColumnStyles.Add(colstyle)

        '2nd Alarm 
        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "2ndAlarm"
        colstyle.HeaderText = g_ClsAppMessage.GetMessage("String004")
        colstyle.Width = 1
        colstyle.NullText = "---"
        colstyle.Alignment = HorizontalAlignment.Right
        gridstyleForDefaultAlarmSetting.GridColumnStyles.Add(colstyle)

        'TWA  
        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "TWAAlarm"
        colstyle.HeaderText = g_ClsAppMessage.GetMessage("String005")
        colstyle.Width = 1
        colstyle.NullText = "---"
        colstyle.Alignment = HorizontalAlignment.Right
        gridstyleForDefaultAlarmSetting.GridColumnStyles.Add(colstyle)

        ' STEL
        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "STELAlarm"
        colstyle.HeaderText = g_ClsAppMessage.GetMessage("String006")
        colstyle.Width = 1
        colstyle.NullText = "---"
        colstyle.Alignment = HorizontalAlignment.Right
        gridstyleForDefaultAlarmSetting.GridColumnStyles.Add(colstyle)

        ' Concentration 
        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "Concentration"
        colstyle.HeaderText = g_ClsAppMessage.GetMessage("String007")
        colstyle.Width = 1
        colstyle.NullText = "---"
        colstyle.Alignment = HorizontalAlignment.Right
        gridstyleForDefaultAlarmSetting.GridColumnStyles.Add(colstyle)

        ' Zero Chase 
        Dim colbool As New DataGridBoolColumn
        colbool.MappingName = "ZeroChase"
        colbool.HeaderText = g_ClsAppMessage.GetMessage("String052")
        colbool.Alignment = HorizontalAlignment.Center
        colbool.Width = 100
        ' With AllowNull False the checkbox has only two states, so ZeroChase can't be set to
        ' DBNull from this grid.
        colbool.AllowNull = False
        gridstyleForDefaultAlarmSetting.GridColumnStyles.Add(colbool)

        ' Threshold
        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "Threshold"
        ' The Threshold column is captioned and visible only when m_IsAltevio is True. btnOK_Click
        ' requires a Threshold value only in that same case.
        If m_IsAltevio = True Then
            colstyle.HeaderText = g_ClsAppMessage.GetMessage("String224")
            colstyle.Width = 1
        Else
            ' Width 0 keeps the column bound but hidden. Threshold is shown only when m_IsAltevio
            ' is True.
            colstyle.Width = 0
        End If
        colstyle.NullText = "---"
        colstyle.Alignment = HorizontalAlignment.Right
        gridstyleForDefaultAlarmSetting.GridColumnStyles.Add(colstyle)

        ' Threshold2
        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "Threshold2"
        ' Threshold2 has no caption and width 0, so it is always hidden, yet it stays bound to the
        ' column.
        colstyle.Width = 0
        colstyle.NullText = "---"
        colstyle.Alignment = HorizontalAlignment.Right
        gridstyleForDefaultAlarmSetting.GridColumnStyles.Add(colstyle)

        ' Digit
        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "Digit"
        ' Digit is bound, hidden and read-only, so the user can't change it.
        colstyle.Width = 0
        colstyle.ReadOnly = True
        gridstyleForDefaultAlarmSetting.GridColumnStyles.Add(colstyle)

        Dim index As Integer
        ' TableStyles.Add returns the position of the new style, which is used right away to set
        ' its MappingName.
        index = dgdDefaultAlarmSetting.TableStyles.Add(gridstyleForDefaultAlarmSetting)

        ' The mapping name is read at run time from the bound table. The style therefore follows
        ' whatever TableName the Setting object gives that table.
        dgdDefaultAlarmSetting.TableStyles(index).MappingName = m_SettingForInput.DefaultAlarmSetting.TableName

        '===================================================================================================
        'NAME: 
        '   DataGrid (Alarm Refference Setting) setup
        '---------------------------------------------------------------------------------------------------
        'INPUT: 
        '   None 
        '---------------------------------------------------------------------------------------------------
        'RETURN: 
        '   None
        '===================================================================================================
        m_DvwAlarmRefference.Table = m_SettingForInput.AlarmRefference
        ' This grid differs from the default-alarm grid: Sensor and Unit can be edited,
        ' Concentration has no "---" null text, there is no Threshold, Threshold2 or Digit column,
        ' and AllowNew is not changed on this view.
        Me.dgdAlarmRefference.SetDataBinding(m_DvwAlarmRefference, "")
        'NOTE: when binding another table, a style of this table must be set and 
        'its name must be match with Table Name of binding column
        Dim gridstyleForAlarmRefference As New DataGridTableStyle
        gridstyleForAlarmRefference.RowHeadersVisible = False
        gridstyleForAlarmRefference.AllowSorting = False

        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "Sensor"
        colstyle.HeaderText = g_ClsAppMessage.GetMessage("String001")
        colstyle.Width = 1
        gridstyleForAlarmRefference.GridColumnStyles.Add(colstyle)

        'Full Scale
        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "FullScale"
        colstyle.HeaderText = g_ClsAppMessage.GetMessage("String182")
        colstyle.Width = 1
        colstyle.ReadOnly = True
        gridstyleForAlarmRefference.GridColumnStyles.Add(colstyle)

        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "Unit"
        colstyle.HeaderText = g_ClsAppMessage.GetMessage("String008")
        colstyle.Width = 1
        gridstyleForAlarmRefference.GridColumnStyles.Add(colstyle)

        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "1stAlarm"
        colstyle.HeaderText = g_ClsAppMessage.GetMessage("String003")
        colstyle.Width = 1
        colstyle.NullText = "---"
        colstyle.Alignment = HorizontalAlignment.Right
        gridstyleForAlarmRefference.GridColumnStyles.Add(colstyle)

        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "2ndAlarm"
        colstyle.HeaderText = g_ClsAppMessage.GetMessage("String004")
        colstyle.Width = 1
        colstyle.NullText = "---"
        colstyle.Alignment = HorizontalAlignment.Right
        gridstyleForAlarmRefference.GridColumnStyles.Add(colstyle)

        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "TWAAlarm"
        colstyle.NullText = "---"
        colstyle.HeaderText = g_ClsAppMessage.GetMessage("String005")
        colstyle.Width = 1
        colstyle.Alignment = HorizontalAlignment.Right
        gridstyleForAlarmRefference.GridColumnStyles.Add(colstyle)

        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "STELAlarm"
        colstyle.HeaderText = g_ClsAppMessage.GetMessage("String006")
        colstyle.Width = 1
        colstyle.NullText = "---"
        colstyle.Alignment = HorizontalAlignment.Right
        gridstyleForAlarmRefference.GridColumnStyles.Add(colstyle)

        colstyle = New xDataGridTextBoxColumn
        colstyle.MappingName = "Concentration"
        colstyle.HeaderText = g_ClsAppMessage.GetMessage("String007")
        colstyle.Width = 1
        colstyle.Alignment = HorizontalAlignment.Right
        gridstyleForAlarmRefference.GridColumnStyles.Add(colstyle)

        ' Zero Chase 
        colbool = New DataGridBoolColumn
        colbool.MappingName = "ZeroChase"
        colbool.HeaderText = g_ClsAppMessage.GetMessage("String052")
        colbool.Alignment = HorizontalAlignment.Center
        colbool.Width = 100
        colbool.AllowNull = False
        gridstyleForAlarmRefference.GridColumnStyles.Add(colbool)
        index = Me.dgdAlarmRefference.TableStyles.Add(gridstyleForAlarmRefference)

        dgdAlarmRefference.TableStyles(index).MappingName = m_SettingForInput.AlarmRefference.TableName

        ' Called before m_IsModify is cleared, so anything it sets to mark a change doesn't count
        ' as a user edit.
        RefreshDeviceListForExport()

        ' Clears the flag that the password assignments above set through
        ' TextBoxModify_TextChanged. Without this, closing an unchanged dialog would still ask for
        ' confirmation.
        m_IsModify = False

        ' Shows the clone's data location. Changing it is one of the two changes that trigger the
        ' information message after saving in btnOK_Click.
        Me.txtLocation.Text = m_SettingForInput.DataLocation
        ' Exactly one of the first two tab pages is removed. In the Else branch, the page at index
        ' 1 moves to index 0 after the removal, and only that branch calls PrepareParam.
        If m_IsAltevio = True Then
            tabOption.TabPages.RemoveAt(1)
        Else
            ' Selected first: Mono shows no page when the selected page is removed.
            tabOption.SelectedIndex = 1
            tabOption.TabPages.RemoveAt(0)
            PrepareParam()
        End If
    End Sub

    ''' <summary>
    ''' Scrolls the threshold panel back to its top-left corner each time the form is activated.
    ''' </summary>
    Private Sub frmConfig_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Me.Activated

        Dim point As New System.Drawing.Point
        point.X = 0
        point.Y = 0
        Me.pnlTheshold.AutoScrollPosition = point
    End Sub

    ''' <summary>
    ''' Asks for confirmation only when m_IsModify is set. OK lets the close go ahead, and Cancel
    ''' keeps the form open. Both save paths and the No answer in btnOK_Click clear the flag first,
    ''' so they close without this prompt.
    ''' </summary>
    Private Sub frmConfig_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
        Handles Me.Closing

        If m_IsModify Then
            Dim CaptionConfirm As String
            CaptionConfirm = g_ClsAppMessage.GetMessage("Message056")

            Dim result As DialogResult = MessageBox.Show(CaptionConfirm, _
                                                        System.Windows.Forms.Application.ProductName, _
                                                        MessageBoxButtons.OKCancel, _
                                                        MessageBoxIcon.Question)

            If result = DialogResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' A page can only be fitted once it is shown, so column widths for both alarm grids are fitted
    ''' each time the sensor page is selected. The Graphics object is created from the form and
    ''' disposed by Using.
    ''' </summary>
    Private Sub tabOption_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles tabOption.SelectedIndexChanged

        If tabOption.SelectedTab.Name = "tpgSensor" Then
            Using g As Graphics = Me.CreateGraphics()
                g_ClsOther.FitWidth(g, dgdDefaultAlarmSetting, m_DvwDefaultAlarmSetting)
                g_ClsOther.FitWidth(g, dgdAlarmRefference, m_DvwAlarmRefference)
            End Using
        ElseIf tabOption.SelectedTab.Name = "tpgParameter" Then
            ' Selecting the parameter page resets the threshold panel's scroll position, as the
            ' Activated handler does.
            Dim point As New System.Drawing.Point
            point.X = 0
            point.Y = 0
            pnlTheshold.AutoScrollPosition = point
        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: passwords, then each default-alarm row, then the save prompt.
    ''' The first failure shows a message and returns, leaving the form open with its edits. A
    ''' successful save sets DialogResult to OK.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnOK.Click

        Try
            ' If nothing is marked modified, OK just closes. Closing won't prompt because the flag
            ' is False.
            If m_IsModify = False Then
                Me.Close()
                Exit Sub
            End If

            '================================================================================================
            '-- CHECK INPUT 
            '================================================================================================
            If Len(txtNewPassword.Text) < 5 Or Len(txtNewPassword.Text) > 12 Then
                ' Length must be 5 to 12 characters. For example, "abcd" (4) is rejected while a
                ' 12-character password is accepted.
                Dim CaptionPassword As String
                CaptionPassword = g_ClsAppMessage.GetMessage("Message095")

                MessageBox.Show(CaptionPassword, _
                        System.Windows.Forms.Application.ProductName, _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)
                Exit Sub
            End If
            ' The two boxes must match exactly. This check runs only after the length check has
            ' passed.
            If txtNewPassword.Text <> txtReNewPassword.Text Then
                Dim CaptionPassword As String
                CaptionPassword = g_ClsAppMessage.GetMessage("Message011")

                MessageBox.Show(CaptionPassword, _
                               System.Windows.Forms.Application.ProductName, _
                               MessageBoxButtons.OK, _
                               MessageBoxIcon.Error)
                Exit Sub
            End If

            Dim tmpRow As DataRow
            ' Loops over the underlying table's rows, not the view, and stops at the first row
            ' that breaks a rule, so only one error is reported at a time.
            For Each tmpRow In m_DvwDefaultAlarmSetting.Table.Rows
                Dim sensor, unit As String
                sensor = CStr(tmpRow("Sensor"))
                unit = CStr(tmpRow("Unit"))

                ' For sensors other than "OXY", the 1st alarm may not exceed the 2nd when both are
                ' set. For example, 1st 50 with 2nd 25 is rejected, while equal values pass.
                If (tmpRow("1stAlarm") IsNot DBNull.Value) And (tmpRow("2ndAlarm") IsNot DBNull.Value) Then
                    If (sensor <> "OXY") Then
                        If CSng(tmpRow("1stAlarm")) > CSng(tmpRow("2ndAlarm")) Then
                            Dim CaptionPassword As String
                            CaptionPassword = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message074"), sensor, unit, "")
                            MessageBox.Show(CaptionPassword, _
                                        System.Windows.Forms.Application.ProductName, _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    End If
                End If

                ' Every row needs a Concentration, including OXY rows and rows skipped by the
                ' FullScale rule below.
                If tmpRow("Concentration") Is DBNull.Value Then
                    Dim CaptionPassword As String
                    CaptionPassword = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message575"), g_ClsAppMessage.GetMessage("String046"), "", "")
                    MessageBox.Show(CaptionPassword, _
                                    System.Windows.Forms.Application.ProductName, _
                                     MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                    Exit Sub
                End If

                ' Threshold and Threshold2 are required only when m_IsAltevio is True. Threshold2
                ' is checked even though its grid column is always hidden.
                If m_IsAltevio = True Then
                    If tmpRow("Threshold") Is DBNull.Value Then
                        Dim CaptionPassword As String
                        CaptionPassword = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message575"), g_ClsAppMessage.GetMessage("String224"), "", "")
                        MessageBox.Show(CaptionPassword, _
                                        System.Windows.Forms.Application.ProductName, _
                                         MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)
                        Exit Sub
                    End If
                    If tmpRow("Threshold2") Is DBNull.Value Then
                        Dim CaptionPassword As String
                        CaptionPassword = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message575"), g_ClsAppMessage.GetMessage("String225"), "", "")
                        MessageBox.Show(CaptionPassword, _
                                        System.Windows.Forms.Application.ProductName, _
                                         MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)
                        Exit Sub
                    End If
                End If

                ' For "OXY" rows, Concentration may not exceed the 1st alarm. For example,
                ' Concentration 20 with 1st alarm 18 is rejected. For other sensors the rule is
                ' reversed below.
                If sensor = "OXY" Then
                    If (tmpRow("1stAlarm") IsNot DBNull.Value) Then
                        If CSng(tmpRow("Concentration")) > CSng(tmpRow("1stAlarm")) Then
                            Dim CaptionPassword As String
                            CaptionPassword = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message075"), CStr(tmpRow("Sensor")), g_ClsAppMessage.GetMessage("String042"), "")
                            MessageBox.Show(CaptionPassword, _
                                        System.Windows.Forms.Application.ProductName, _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    End If
                Else
                    ' Rows where g_ClsConvertUnit.isHC returns 2 and FullScale is 100 skip the
                    ' Concentration-versus-1st-alarm check.
                    If g_ClsConvertUnit.isHC(sensor, unit) = 2 AndAlso CInt(tmpRow("FullScale")) = 100 Then
                        'Skip
                    Else
                        ' For other non-OXY rows, Concentration must be at least the 1st alarm.
                        ' For example, Concentration 50 with 1st alarm 100 is rejected.
                        If (tmpRow("1stAlarm") IsNot DBNull.Value) Then
                            If CSng(tmpRow("Concentration")) < CSng(tmpRow("1stAlarm")) Then
                                Dim CaptionPassword As String
                                CaptionPassword = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message081"), CStr(tmpRow("Sensor")), g_ClsAppMessage.GetMessage("String042"), "")
                                MessageBox.Show(CaptionPassword, _
                                            System.Windows.Forms.Application.ProductName, _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Error)
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            Next

            ' Yes goes on to save. No throws away the edits: it clears m_IsModify so Closing won't
            ' prompt again, then closes. Cancel returns to the dialog.
            Dim caption As String
            caption = g_ClsAppMessage.GetMessage("Message005")

            Dim rs As DialogResult
            rs = MessageBox.Show(caption, _
                              System.Windows.Forms.Application.ProductName, _
                              MessageBoxButtons.YesNoCancel, _
                              MessageBoxIcon.Question)

            If rs = DialogResult.Cancel Then
                Exit Sub
            ElseIf rs = DialogResult.No Then
                m_IsModify = False
                Me.Close()
                Exit Sub
            End If

            '================================================================================================
            '-- MAKE THE CONFIRM MESSAGE
            '================================================================================================
            Dim isNeedWarning As Boolean
            isNeedWarning = False

            Dim beforeDataLocation As String
            beforeDataLocation = g_Setting.DataLocation

            ' Both comparisons must run before ApplySetting, because after that call g_Setting is
            ' the same object as m_SettingForInput and the values would always be equal.
            If g_Setting.DataLocation <> m_SettingForInput.DataLocation Then
                isNeedWarning = True
            End If
            If g_Setting.Port <> m_SettingForInput.Port Then
                isNeedWarning = True
            End If

            Dim result As Integer
            result = ApplySetting()

            ' g_Setting now refers to the edited object, so this resets that object's DataLocation
            ' to the old value after WriteSetting has run. The running settings keep the previous
            ' location even when a change was written.
            g_Setting.DataLocation = beforeDataLocation

            '================================================================================================
            '-- WRITE SETTING TO INI FILE 
            '================================================================================================
            If result <> 0 Then
                Dim CaptionPassword As String
                If result = -1 Then
                    CaptionPassword = g_ClsAppMessage.GetMessage("Message012")
                End If
                MessageBox.Show(CaptionPassword, _
                              System.Windows.Forms.Application.ProductName, _
                              MessageBoxButtons.OK, _
                              MessageBoxIcon.Error)

                Exit Sub
            End If

            ' Shown only when the data location or port changed. It is an information message, and
            ' the save has already succeeded at this point.
            If isNeedWarning = True Then
                Dim CaptionPassword As String
                CaptionPassword = g_ClsAppMessage.GetMessage("Message030")
                MessageBox.Show(CaptionPassword, _
                              System.Windows.Forms.Application.ProductName, _
                              MessageBoxButtons.OK, _
                              MessageBoxIcon.Information)
            End If

            ' The flag is cleared before DialogResult is set, so the Closing handler that follows
            ' doesn't prompt. When the form is shown as a dialog, setting DialogResult closes it.
            m_IsModify = False
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            ' Any exception is logged with its stack trace and a general error is shown, leaving
            ' the form open. If the exception came after ApplySetting replaced g_Setting, the new
            ' settings object stays in place.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            Dim CaptionError As String
            CaptionError = g_ClsAppMessage.GetMessage("Message000")

            MessageBox.Show(CaptionError, _
                        System.Windows.Forms.Application.ProductName, _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)
            Exit Sub
        End Try


    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnCancel.Click

        ' When the form is shown as a dialog this closes it. The Closing handler still prompts if
        ' m_IsModify is set, and it can stop the close.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' Returns 0 on success and -1 if WriteSetting returns a nonzero value. On -1, g_Setting has
    ''' already been replaced but the main form has not been updated.
    ''' </summary>
    Private Function ApplySetting() As Integer

        ' The password is read from the text box at save time, not from the property grid. Both
        ' boxes have already been checked to hold this same value.
        m_SettingForInput.Password = Me.txtNewPassword.Text

        ' Swaps the reference instead of copying values. From here on, g_Setting and
        ' m_SettingForInput are the same object, so a change through either one affects the other.
        g_Setting = m_SettingForInput

        '================================================================================================
        '-- WRITE SETTING TO INI FILE 
        '================================================================================================
        If g_Setting.WriteSetting <> 0 Then
            Return -1
        End If

        g_MainForm.Font = g_Setting.Font
        g_MainForm.btnSolenoids.Enabled = g_Setting.CanSolenoidSetting
        g_MainForm.btnCylinders.Enabled = g_Setting.CanCylinderSetting
        g_MainForm.btnBump.Enabled = g_Setting.CanBumpTest
        g_MainForm.btnCalibration.Enabled = g_Setting.CanCalibration
        ' Automatic mode needs both bump test and calibration. If either is off, the checkbox is
        ' disabled and unchecked. If both are on, it is enabled and its checked state is left as
        ' it was.
        If g_Setting.CanBumpTest = False Or g_Setting.CanCalibration = False Then
            g_MainForm.chkAuto.Enabled = False
            g_MainForm.chkAuto.Checked = False
        Else
            g_MainForm.chkAuto.Enabled = True
        End If

        ' The main form's port label is updated from the saved setting. btnOK_Click has already
        ' compared the old and new ports to decide on the information message.
        g_MainForm.lblPort.Text = g_Setting.Port
        Return 0
    End Function

    ''' <summary>
    ''' Any text change in either password box marks the dialog modified, including the assignments
    ''' in Load. That is why Load clears m_IsModify after filling the boxes.
    ''' </summary>
    Private Sub TextBoxModify_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txtNewPassword.TextChanged, txtReNewPassword.TextChanged

        m_IsModify = True
    End Sub

End Class
