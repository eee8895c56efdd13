' Handles the header, sensor-setting, password and bump-test controls of a device settings form.
' The sample interval and bump time are snapped to fixed values. Shift+Ctrl shortcuts run
' diagnostics on the device on station address 1 whose serial number is in the header. A floating
' combo box is laid over column 1 of the sensor grid so a sensor can be picked for each row. A
' committed pick goes through setHCSensor, which rewrites the row in m_DtbSensorSetting, and then
' through setHCPattern, which recomputes the HC pattern radios. m_dgdRow carries the row being
' edited from the moment the combo is shown until the pick is committed.
#Region "Option Definitions"

Option Explicit On

#End Region

#Region "Imports"


Imports System.Runtime.InteropServices

Imports CalibrationStation.UserControls

Imports CalibrationStation.General
Imports CalibrationStation.General.DataConstant
Imports CalibrationStation.General.MathExtension

Imports CalibrationStation.Serialization


#End Region

Partial Public Class frmDevice
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#Region "Private"


#Region "Field"

#End Region

#End Region

#End Region

#Region "Form Control Event"

#Region "Header Area"
    ''' <summary>
    ''' If the text fails IsAlphaNumeric with 4, Message073 is shown and e.Cancel keeps focus here.
    ''' Otherwise the value is snapped to one of 10, 20, 30, 60, 180, 300 or 600, taking the first
    ''' band whose upper bound it does not exceed.
    ''' </summary>
    Private Sub nudSamInterval_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudSamInterval.Validating
        Dim msg As String
        Dim value As Integer

        If Not (g_ClsOther.IsAlphaNumeric(nudSamInterval.Text, 4)) Then
            msg = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
            Exit Sub
        End If

        ' For example, 100 fails the tests for 15, 25 and 45 but passes the one for 120, so it
        ' becomes 60. 200 becomes 180, and anything above 450, such as 500, becomes 600.
        value = CInt(nudSamInterval.Text)
        If value <= 15 Then
            value = 10
        ElseIf value <= 25 Then
            value = 20
        ElseIf value <= 45 Then
            value = 30
        ElseIf value <= 120 Then
            value = 60
        ElseIf value <= 240 Then
            value = 180
        ElseIf value <= 450 Then
            value = 300
        Else
            value = 600
        End If

        nudSamInterval.Text = CStr(value)
    End Sub

    Private Sub frmMain_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' The device is looked up only on station address 1, by the header serial number. With no
        ' match, every shortcut is ignored.
        Dim Dev As BaseDevice = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(txtHeaderSerialNo.Text)
        Dim ret As Integer
        Dim i As Integer

        If Dev Is Nothing Then
            Exit Sub
        End If

        ' = binds tighter than And, so each test reads Shift And Control And (KeyCode = key).
        ' P and O call ValvePumpWrite for the device's cradle channel with 1 and 0.
        If e.Shift And e.Control And e.KeyCode = Keys.T Then
            ' Reads the device clock into Dev.DateTime and logs what was read at level 2.
            ret = Dev.DateTimeRead()

            g_MainForm.WriteLogList(2, CType(Dev.DateTime.Read, String))

        ElseIf e.Shift And e.Control And e.KeyCode = Keys.N Then
            ret = Dev.NowDensityValueRead()


            ' Logs the five sensor readings, which sit at SensorValue indexes 0 to 4.
            For i = 1 To 5
                g_MainForm.WriteLogList(2, CType(Dev.NowDensityValue.Read.SensorValue(i - 1), String))
            Next

        ElseIf e.Shift And e.Control And e.KeyCode = Keys.P Then
            ret = g_Stations.ItemFromAddress(1).ValvePumpWrite(Dev.CradleChannel, 1)

            ' A non-zero return from ValvePumpWrite is treated as failure and logged with
            ' Message061.
            If ret <> 0 Then
                g_MainForm.WriteLogList(2, g_ClsAppMessage.GetMessage("Message061"))
            End If

        ElseIf e.Shift And e.Control And e.KeyCode = Keys.O Then
            ret = g_Stations.ItemFromAddress(1).ValvePumpWrite(Dev.CradleChannel, 0)

            If ret <> 0 Then
                g_MainForm.WriteLogList(2, g_ClsAppMessage.GetMessage("Message061"))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Scans every sensor row and sets the HC pattern radios from what isHC reports. A return of 1
    ''' counts as HC and 2 as volume percent; any other value is ignored. If both kinds are present,
    ''' Auto is chosen; HC alone gives LEL; volume percent alone gives VOL. If neither is present,
    ''' all three radios are cleared and the panel is disabled.
    ''' </summary>
    Private Sub setHCPattern()
        Dim HC As Boolean = False
        Dim VOLPercent As Boolean = False
        Dim dr As DataRow
        Dim ssType As Short
        Dim sSensor As String
        Dim sUnit As String

        For Each dr In m_DtbSensorSetting.Rows
            ' "---" marks an empty slot, which setHCSensor fills with nulls, so it is skipped
            ' before Sensor and Unit are read.
            If dr("SensorFullName") <> "---" Then
                sSensor = CStr(dr("Sensor"))
                sUnit = CStr(dr("Unit"))
                ssType = g_ClsConvertUnit.isHC(sSensor, sUnit)
                If ssType = 1 Then
                    HC = True
                ElseIf ssType = 2 Then
                    VOLPercent = True
                End If
            End If
        Next

        If HC And VOLPercent Then
            rdoHCPatternAuto.Checked = True
            pnlHCPattern.Enabled = True
        ElseIf HC Then
            rdoHCPatternLEL.Checked = True
            pnlHCPattern.Enabled = True
        ElseIf VOLPercent Then
            rdoHCPatternVOL.Checked = True
            pnlHCPattern.Enabled = True
        Else
            rdoHCPatternAuto.Checked = False
            rdoHCPatternLEL.Checked = False
            rdoHCPatternVOL.Checked = False
            pnlHCPattern.Enabled = False
        End If
    End Sub

#End Region

#Region "Sensor Setting Area"

    ''' <summary>
    ''' Ignored while the SensorFullName column is read-only. On column 1, cboSensor is bound to
    ''' that row's own sensor list, m_DtbSensorNo(row), and sized and placed over the cell. The row
    ''' is stored in m_dgdRow for cboSensor_SelectionChangeCommitted. Any other column hides the
    ''' combo.
    ''' </summary>
    Private Sub dgdSensorSetting_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgdSensorSetting.CurrentCellChanged
        If dgdSensorSetting.TableStyles(0).GridColumnStyles("SensorFullName").ReadOnly = True Then
            Exit Sub
        End If

        If sender.CurrentCell.ColumnNumber = 1 Then
            m_dgdRow = dgdSensorSetting.CurrentCell.RowNumber
            With cboSensor
                .DataSource = m_DtbSensorNo(dgdSensorSetting.CurrentCell.RowNumber)
                .DisplayMember = "SensorFullName"
                .ValueMember = "SensorFullName"
                ' The combo is kept hidden while it is resized and moved, then brought to the
                ' front and shown over the cell.
                cboSensor.Visible = False
                cboSensor.Width = sender.GetCurrentCellBounds.Width
                cboSensor.Height = sender.GetCurrentCellBounds.Height
                cboSensor.Left = sender.GetCurrentCellBounds.Left
                cboSensor.Top = sender.GetCurrentCellBounds.Top
                ' Clears any text left over from the previous row before the cell's current value
                ' is selected.
                cboSensor.ResetText()
                cboSensor.SelectedValue = sender.Item(sender.CurrentCell)
                cboSensor.BringToFront()
                cboSensor.Visible = True
            End With
        Else
            If cboSensor.Visible Then
                cboSensor.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Repeats the overlay logic on a left click. Clicking the cell that is already current does
    ''' not raise CurrentCellChanged, so this handler still shows the combo in that case. The
    ''' hit-test cell is used only to ignore clicks outside any row; placement uses CurrentCell.
    ''' </summary>
    Private Sub dgdSensorSetting_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgdSensorSetting.MouseDown
        Try
            'On MouseEvent (Click) Where Left Mouse Button was Clicked
            If (e.Button <> Windows.Forms.MouseButtons.Left) Then
                Exit Sub
            End If

            'Get CurrentCell at the X,Y position of the Click
            Dim MyDataGridCell As New DataGridCell(dgdSensorSetting.HitTest(e.X, e.Y).Row, dgdSensorSetting.HitTest(e.X, e.Y).Column)

            'Exit when the click is not on a row
            If MyDataGridCell.RowNumber = -1 Then
                Exit Sub
            End If

            If dgdSensorSetting.TableStyles(0).GridColumnStyles("SensorFullName").ReadOnly = False Then
                If sender.CurrentCell.ColumnNumber = 1 Then
                    m_dgdRow = dgdSensorSetting.CurrentCell.RowNumber
                    With cboSensor
                        .DataSource = m_DtbSensorNo(dgdSensorSetting.CurrentCell.RowNumber)
                        .DisplayMember = "SensorFullName"
                        .ValueMember = "SensorFullName"
                        cboSensor.Visible = False
                        cboSensor.Width = sender.GetCurrentCellBounds.Width
                        cboSensor.Height = sender.GetCurrentCellBounds.Height
                        cboSensor.Left = sender.GetCurrentCellBounds.Left
                        cboSensor.Top = sender.GetCurrentCellBounds.Top
                        cboSensor.SelectedValue = sender.Item(sender.CurrentCell)
                        cboSensor.BringToFront()
                        cboSensor.Visible = True
                    End With
                Else
                    If cboSensor.Visible Then
                        cboSensor.Visible = False
                    End If
                End If
            End If


        Catch ex As Exception
            ' Any exception is written to the release log with its stack trace, and the user sees
            ' the generic Message000.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)

            Dim msg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A click on the grid hides the combo. If the current cell is in column 1, the current cell is
    ''' moved to (-1, -1), so a later click on that sensor cell is again a change of current cell.
    ''' </summary>
    Private Sub cboSensor_vanish(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgdSensorSetting.Click
        Dim dgcell As DataGridCell
        If cboSensor.Visible Then cboSensor.Visible = False

        If dgdSensorSetting.CurrentCell.ColumnNumber = 1 Then
            If dgdSensorSetting.CurrentRowIndex > -1 Then
                ' DataGridCell is a structure, so the local can be assigned field by field without
                ' New.
                dgcell.ColumnNumber = -1
                dgcell.RowNumber = -1
                dgdSensorSetting.CurrentCell = dgcell
            End If
        End If

    End Sub

    Private Sub frmDevice_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ' Hides the floating combo when the form loses activation, so it does not stay drawn over
        ' the grid.
        cboSensor.Visible = False
    End Sub

    ''' <summary>
    ''' Because it handles both MouseLeave and Leave, moving the pointer off the combo hides it too.
    ''' The grid's current cell is then reset as in cboSensor_vanish.
    ''' </summary>
    Private Sub cboSensor_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSensor.MouseLeave, cboSensor.Leave
        cboSensor.Visible = False
        If dgdSensorSetting.CurrentCell.ColumnNumber = 1 Then
            If dgdSensorSetting.CurrentRowIndex > -1 Then
                Dim dgcell As DataGridCell
                dgcell.ColumnNumber = -1
                dgcell.RowNumber = -1
                dgdSensorSetting.CurrentCell = dgcell
            End If
        End If
    End Sub

    Private Sub cboSensor_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSensor.SelectionChangeCommitted
        Try
            Dim selectedSensorFullName As String
            Dim RowIndex As Integer

            ' m_DoNotExec is held True while the row and the HC pattern are rewritten, and set
            ' back to False afterwards.
            m_DoNotExec = True

            selectedSensorFullName = sender.SelectedValue()
            ' The row comes from m_dgdRow, recorded when the combo was shown, rather than from the
            ' grid's current cell.
            RowIndex = m_dgdRow

            setHCSensor(selectedSensorFullName, RowIndex)

            'HCパターンを更新
            setHCPattern()
            ' Marks the form as holding unsaved changes.
            m_IsModify = True

            m_DoNotExec = False

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)

            Dim msg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites one m_DtbSensorSetting row for the chosen sensor name. Sensor No is always RowIndex
    ''' + 1, so row 0 is sensor 1. A real name copies the catalogue fields from that row's list in
    ''' m_DtbSensorNo. "---" clears every field and sets Zero Chase to False.
    ''' </summary>
    Private Sub setHCSensor(ByVal sensorFullName As String, ByVal RowIndex As Integer)
        Dim dr As DataRow = m_DtbSensorSetting.Rows(RowIndex)
        Dim sensorID As Integer
        Dim oldSensorFullName As String
        Dim dv As DataView

        If sensorFullName <> "---" Then
            dv = New DataView
            oldSensorFullName = CStr(dr("SensorFullName"))
            dv.Table = m_DtbSensorNo(RowIndex)
            ' Single quotes are doubled so that a name containing ' stays one RowFilter string
            ' literal.
            dv.RowFilter = "SensorFullName = '" & Replace(sensorFullName, "'", "''") & "'"
            If dv.Count > 0 Then
                sensorID = CInt(dv(0)("Sensor ID"))
                dr("Sensor ID") = sensorID
                dr("SensorFullName") = dv(0)("SensorFullName")
                dr("Sensor") = dv(0)("Sensor")
                dr("Sensor No") = RowIndex + 1
                dr("FullScale") = dv(0)("FullScale")
                dr("Digit") = dv(0)("Digit")
                dr("Unit") = dv(0)("Unit")
            End If

            ' Picking the same name again keeps the existing alarms and calibration data. A
            ' different name loads alarm defaults by sensor ID from g_Setting.AlarmRefference and
            ' clears the last calibration, zero value and factor.
            If oldSensorFullName <> sensorFullName Then
                dv.Table = g_Setting.AlarmRefference
                ' The ID is compared as a quoted string. If the catalogue lookup above found no
                ' row, sensorID is still 0 here, so the filter becomes ID = '0'.
                dv.RowFilter = "ID = '" & CStr(sensorID) & "'"
                If dv.Count > 0 Then
                    dr("1st Alarm") = dv(0)("1stAlarm")
                    dr("2nd Alarm") = dv(0)("2ndAlarm")
                    dr("TWA Alarm") = dv(0)("TWAAlarm")
                    dr("STEL Alarm") = dv(0)("STELAlarm")
                    dr("Concentration") = dv(0)("Concentration")
                    dr("Zero Chase") = dv(0)("ZeroChase")
                End If
                dr("Last Calibration") = DBNull.Value
                dr("Cal Zero Val") = DBNull.Value
                dr("Cal Factor Val") = DBNull.Value
            End If
        Else
            dr("Sensor ID") = DBNull.Value
            dr("SensorFullName") = sensorFullName
            dr("Sensor") = DBNull.Value
            dr("Sensor No") = RowIndex + 1
            dr("FullScale") = DBNull.Value
            dr("Digit") = DBNull.Value
            dr("Unit") = DBNull.Value
            dr("1st Alarm") = DBNull.Value
            dr("2nd Alarm") = DBNull.Value
            dr("TWA Alarm") = DBNull.Value
            dr("STEL Alarm") = DBNull.Value
            dr("Concentration") = DBNull.Value
            dr("Zero Chase") = False
            dr("Last Calibration") = DBNull.Value
            dr("Cal Zero Val") = DBNull.Value
            dr("Cal Factor Val") = DBNull.Value
        End If
    End Sub

#Region "Passwd Area"

    ''' <summary>
    ''' A password that fails IsAlphaNumeric with 4 gets Message073. One that passes but is not
    ''' exactly 4 characters long gets Message600. Either way e.Cancel keeps focus in the box.
    ''' </summary>
    Private Sub txtUserPasswd_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtUserPasswd.Validating
        Dim msg As String

        If Not (g_ClsOther.IsAlphaNumeric(sender.Text, 4)) Then
            msg = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        ElseIf Len(sender.text) <> 4 Then
            msg = g_ClsAppMessage.GetMessage("Message600")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If

        ' Trimming happens after the checks and whatever their outcome, so the length test sees
        ' the untrimmed text.
        sender.text = Trim(sender.text)

    End Sub

#End Region

#Region "Bump Test Area"

    ''' <summary>
    ''' Maps 40 and 50 to 45, 55 and 80 to 60, 70 to 90, and 35 to 30; other values are kept.
    ''' Setting Value raises ValueChanged again, but 45, 60, 90 and 30 are not mapped, so the second
    ''' call leaves the value alone. For example, 50 becomes 45 and then stays 45.
    ''' </summary>
    Private Sub nudBumpTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudBumpTime.ValueChanged
        Dim value As Integer = CInt(sender.Value)
        Dim isMatch As Integer

        Select Case value
            Case 40, 50
                isMatch = 1
            Case Else
                isMatch = 0
        End Select

        If isMatch Then
            sender.Value = 45
        Else
            Select Case value
                Case 55, 80
                    isMatch = 1
                Case Else
                    isMatch = 0
            End Select

            If isMatch Then
                sender.Value = 60
            ElseIf value = 70 Then
                sender.Value = 90
            ElseIf value = 35 Then
                sender.Value = 30
            End If
        End If

        ' Set on every change, including the second call caused by the remapping above.
        m_IsModify = True
    End Sub

#End Region

#End Region

#End Region

#Region "Properties"
#End Region
End Class
