' Saves the device's memo and operator to the history tables, loads default alarm values into the
' sensor table, closes the form, and tracks and checks edits to its controls. InsertCommentLog
' copies the current device row and the latest sensor rows under the next send number inside one
' transaction, then updates the device held in memory. Every write to m_DtbSensorSetting passes
' through m_DtbSensorSetting_ColumnChanged, which normalizes the value, and the shared m_DoNotExec
' flag keeps that handler from re-entering itself. Most control events only set m_IsModify, the
' operator and memo boxes set m_IsModifyComment, and CloseByDeviceEject clears both before
' closing.
Option Explicit On

Partial Public Class frmDevice
	Inherits System.Windows.Forms.Form

	'--------------------------------------------------------------------------------
	'	機能：	コメントの履歴データベース登録処理
	'
	'	引数：	なし
	'
	'	戻値：	0 ：正常
	'			-1：異常
	'--------------------------------------------------------------------------------
	Private Function InsertCommentLog() As Integer

		' CON starts as Nothing so the outer Finally can tell whether a connection was ever made
		' before it calls Disconnect.
		Dim CON As General.OleDbCon = Nothing

		Try
			' If opening the database at g_Setting.DataLocation throws, CON stays Nothing, the
			' Finally skips Disconnect, and the exception leaves this function unhandled.
			CON = New General.OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)

			' Both INSERT statements run inside this one transaction, so the rollback in the Catch
			' keeps a half-written history from being stored.
			CON.BeginTrans()

			Try
				Dim strSql As String
				Dim intNextNo As Integer
				Dim cls As BaseDevice

				'次のSEND_NOを取得する
				strSql = "SELECT SEND_NO FROM Q_DEVICE"
				strSql &= " WHERE ID = " & m_ID
				' The next send number is the device's current SEND_NO in Q_DEVICE plus one, so a
				' stored 7 gives 8, and that number tags both the device row and the sensor rows
				' written below.
				intNextNo = CInt(CON.SelectSqlScalar(strSql))
				intNextNo += 1

				'Q_DEVICE->T_DEVICE
				strSql = "INSERT INTO T_DEVICE"
				' INSERT ... SELECT without a column list fills T_DEVICE by position, so the
				' selected columns, including the model-specific ones added below, must stay in
				' the table's column order.
				strSql &= " SELECT"

				strSql &= " ID, " & intNextNo & " AS SEND_NO, MODEL, SERIAL_NO, STATION,"
				strSql &= " [USER], SNO, [SUM], CAL_INTERVAL, SAM_INTERVAL,"

				' Memo and operator come from the text boxes rather than from Q_DEVICE and pass
				' through Val2SqlStr to become SQL literals.
				strSql &= " ROM_NO, " & CON.Val2SqlStr(txtMemo.Text) & " AS [MEMO], " & CON.Val2SqlStr(txtOperator.Text) & " AS OPERATOR,"
				strSql &= " CRADLE, CRADLE_ROM_NO, CRADLE_SUM,"

				' The extra settings columns depend on the header model text: the first case adds
				' none, and a model not listed here also adds none.
				Select Case txtHeaderModel.Text
					Case "GX-2001"

					Case "GX-2003"
						strSql &= " HC_PATTERN, AL_PATTERN, CAL_LIMIT_TYPE, CAL_LIMIT_DISP, ID_DISP,"
						strSql &= " LUNCH_BREAK, ALARM_SILENCE, BEEP, LOG_OVERWRITE, CONTRAST, BACK_LIGHT_TIME,"
						strSql &= " FLOW_VOLUME, OXY_ALARM,"

					Case "GX-2009"
						strSql &= " AL_PATTERN, CAL_LIMIT_TYPE, CAL_LIMIT_DISP,"
						strSql &= " LOG_OVERWRITE, BACK_LIGHT_TIME,"
						strSql &= " OXY_ALARM,"
				End Select

				' LOAD_DATE is the time of this save, while DATE_TIME is carried over unchanged
				' from Q_DEVICE.
				strSql &= " " & CON.Val2SqlStr(Now) & " AS LOAD_DATE, DATE_TIME"
				strSql &= " FROM Q_DEVICE"
				strSql &= " WHERE ID = " & CON.Val2SqlStr(m_ID)

				CON.ExecuteSql(strSql)

				'Q_SENSOR->T_SENSOR
				strSql = "INSERT INTO T_SENSOR"
				strSql &= " SELECT"

				strSql &= " ID, " & intNextNo & " AS SEND_NO, SERIAL_NO, SENSOR_NO,"
				strSql &= " SENSOR_ID, ENABLE, ALARM1, ALARM2, TWA, STEL,"
				strSql &= " CONCENTRATION, CAL_ZERO_VAL, CAL_FACTOR_VAL, ZERO_CHASE"
				' The sensor rows come from T_SENSOR itself: the rows stored under the previous
				' send number (intNextNo - 1) for this ID and header serial number are copied
				' under the new number.
				strSql &= " FROM T_SENSOR"
				strSql &= " WHERE ID = " & CON.Val2SqlStr(m_ID)
				strSql &= " AND SEND_NO = " & CON.Val2SqlStr(intNextNo - 1)
				strSql &= " AND SERIAL_NO = " & CON.Val2SqlStr(Me.txtHeaderSerialNo.Text)

				CON.ExecuteSql(strSql)

				' The commit comes before the device in memory is touched, so SendNo changes only
				' after both inserts are stored.
				CON.CommitTrans()

				'SENDNOセット
				cls = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(Me.txtHeaderSerialNo.Text)
				If Not cls Is Nothing Then
					cls.SendNo = intNextNo
				End If

				Return 0

			Catch ex As Exception
				' A failure in either insert is logged, rolled back and reported to the caller as
				' -1 instead of being rethrown.
				g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
				CON.RollbackTrans()
				Return -1
			End Try

		Finally
			' Runs on every path out of the function, including the Return statements inside the
			' inner Try.
			If Not CON Is Nothing Then CON.Disconnect()
		End Try

	End Function

    ''' <summary>
    ''' Copies reference alarm values from g_Setting.AlarmRefference into each occupied sensor row,
    ''' matching on Sensor ID. Rows marked "---" and sensors with no reference row keep their
    ''' values. Each assignment raises the ColumnChanged and RowChanged events of
    ''' m_DtbSensorSetting, so the copied values are formatted and limited by the handler below, and
    ''' the form is marked modified.
    ''' </summary>
    Private Sub btnLoadFactoryDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadFactoryDefaults.Click

        Dim strMessage As String
        Dim dtvRef As DataView
        Dim drvSetting As DataRow

        Try
            dtvRef = New DataView
            dtvRef.Table = g_Setting.AlarmRefference
            For Each drvSetting In m_DtbSensorSetting.Rows
                If drvSetting.Item("SensorFullName") <> "---" Then
                    ' The Sensor ID is quoted as a string in the filter, and only the first
                    ' matching reference row (Item(0)) is used.
                    dtvRef.RowFilter = "ID = '" & drvSetting.Item("Sensor ID") & "'"
                    If dtvRef.Count > 0 Then
                        drvSetting.Item("1st Alarm") = dtvRef.Item(0).Item("1stAlarm")
                        drvSetting.Item("2nd Alarm") = dtvRef.Item(0).Item("2ndAlarm")
                        drvSetting.Item("TWA Alarm") = dtvRef.Item(0).Item("TWAAlarm")
                        drvSetting.Item("STEL Alarm") = dtvRef.Item(0).Item("STELAlarm")
                        drvSetting.Item("Concentration") = dtvRef.Item(0).Item("Concentration")
                        drvSetting.Item("Zero Chase") = dtvRef.Item(0).Item("ZeroChase")
                    End If
                End If
            Next
            dtvRef = Nothing
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

    End Sub

    ''' <summary>
    ''' Works the same way as the factory-defaults button but reads from
    ''' g_Setting.DefaultAlarmSetting.
    ''' </summary>
    Private Sub btnLoadUserDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadUserDefaults.Click

        Dim strMessage As String
        Dim drvSetting As DataRow
        Dim dtvRef As DataView

        Try
            dtvRef = New DataView
            dtvRef.Table = g_Setting.DefaultAlarmSetting
            For Each drvSetting In m_DtbSensorSetting.Rows
                If drvSetting.Item("SensorFullName") <> "---" Then
                    dtvRef.RowFilter = "ID = '" & drvSetting.Item("Sensor ID") & "'"
                    If dtvRef.Count > 0 Then
                        drvSetting.Item("1st Alarm") = dtvRef.Item(0).Item("1stAlarm")
                        drvSetting.Item("2nd Alarm") = dtvRef.Item(0).Item("2ndAlarm")
                        drvSetting.Item("TWA Alarm") = dtvRef.Item(0).Item("TWAAlarm")
                        drvSetting.Item("STEL Alarm") = dtvRef.Item(0).Item("STELAlarm")
                        drvSetting.Item("Concentration") = dtvRef.Item(0).Item("Concentration")
                        drvSetting.Item("Zero Chase") = dtvRef.Item(0).Item("ZeroChase")
                    End If
                End If
            Next
            dtvRef = Nothing
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' After closing, the form detaches from its owner, turns main-form polling back on only while
    ''' btnOK is enabled, and then disposes itself.
    ''' </summary>
    Private Sub frmDevice_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Owner.RemoveOwnedForm(Me)

        If btnOK.Enabled Then g_MainForm.PollingEnable(True)

        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Brings the form into view, locks it, and shows a dialog that closes itself after 10 seconds.
    ''' After that dialog returns, it resets both modification flags and closes the form.
    ''' </summary>
    Public Sub CloseByDeviceEject()

        Dim strMsg As String = ""

        Me.Visible = True
        ' A minimized form is restored, which also shows it, and a form that is already visible is
        ' brought to the front.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.Activate()
        End If

        ' Disabling the form keeps the user from editing while the timed dialog is showing.
        Me.Enabled = False

        'ダイヤログを開く
        strMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message042"), "10", "", "")


        Dim dlg As New frmTimingDialog
        dlg.Message1 = g_ClsAppMessage.GetMessage("Message041")
        dlg.Message2 = strMsg
        dlg.CloseSecond = 10
        ' ShowDialog blocks until the dialog closes, so the flags are reset and Close is called
        ' only after that.
        dlg.ShowDialog(Me)

        '終了処理と画面クローズ
        m_IsModify = False
        m_IsModifyComment = False

        Me.Close()

    End Sub

    ''' <summary>
    ''' Normalizes each value written to the sensor table. The handler's own writes raise
    ''' ColumnChanged again, so it sets m_DoNotExec around them, and the nested calls then do
    ''' nothing. Rows that are still Detached are ignored.
    ''' </summary>
    Private Sub m_DtbSensorSetting_ColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles m_DtbSensorSetting.ColumnChanged

        Dim strName As String
        Dim strUnit As String

        If m_DoNotExec Then

        ElseIf e.Row.RowState <> DataRowState.Detached Then
            ' A row whose SensorFullName is "---" is an empty slot: Zero Chase is forced to False
            ' and every other column except SensorFullName is set to DBNull.
            If e.Row("SensorFullName") = "---" Then
                m_DoNotExec = True
                If e.Column.ColumnName = "Zero Chase" Then
                    e.Row(e.Column.ColumnName) = False
                ElseIf e.Column.ColumnName <> "SensorFullName" Then
                    e.Row(e.Column.ColumnName) = System.DBNull.Value
                End If
                m_DoNotExec = False
            ElseIf InStr(e.Column.ColumnName, "Alarm") > 0 Or e.Column.ColumnName = "Concentration" Then
                strName = CStr(e.Row.Item("Sensor"))
                strUnit = CStr(e.Row.Item("Unit"))

                m_DoNotExec = True
                If IsNumeric(e.Row(e.Column.ColumnName)) Then
                    ' The value is made positive and formatted with the row's Digit setting, so an
                    ' entry of -12 is treated as 12.
                    e.Row(e.Column.ColumnName) = g_ClsOther.DigitToFormat(Math.Abs(CSng(e.Row(e.Column.ColumnName))), CSng(e.Row.Item("Digit")))
                    ' A value above the row's FullScale is replaced with FullScale. For example,
                    ' 150 with a FullScale of 100 becomes 100, formatted with Digit.
                    If CSng(e.Row(e.Column.ColumnName)) > e.Row.Item("FullScale") Then e.Row(e.Column.ColumnName) = g_ClsOther.DigitToFormat(CSng(e.Row.Item("FullScale")), CSng(e.Row.Item("Digit")))
                    ' When isHC returns 2 and FullScale is 100, the alarm columns are cleared, but
                    ' Concentration keeps its value.
                    If g_ClsConvertUnit.isHC(strName, strUnit) = 2 _
                    AndAlso CInt(e.Row.Item("FullScale")) = 100 _
                    And InStr(e.Column.ColumnName, "Alarm") > 0 Then
                        e.Row(e.Column.ColumnName) = System.DBNull.Value
                    End If
                    ' TWA and STEL alarms are kept only for sensors whose unit is "ppm". For any
                    ' other unit they are cleared.
                    If strUnit <> "ppm" And (e.Column.ColumnName = "STEL Alarm" Or e.Column.ColumnName = "TWA Alarm") Then
                        e.Row(e.Column.ColumnName) = System.DBNull.Value
                    End If
                Else
                    ' Text that is not numeric is replaced with DBNull rather than rejected.
                    e.Row(e.Column.ColumnName) = System.DBNull.Value
                End If
                m_DoNotExec = False
            ElseIf e.Column.ColumnName = "Zero Chase" Then
                strName = CStr(e.Row.Item("Sensor"))
                ' For a sensor named "OXY", Zero Chase is always switched back to False.
                If strName = "OXY" Then
                    m_DoNotExec = True
                    e.Row(e.Column.ColumnName) = CBool(False)
                    m_DoNotExec = False
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rows 0 and 4 of the sensor table are the two hydrocarbon slots, LEL and VOL. The handler
    ''' works out a sensor name for each slot, then places the names according to the chosen
    ''' pattern. While m_DoNotExec is set, it does nothing and the form is not marked modified.
    ''' </summary>
    Private Sub RadioBoxHCPatternModify_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoHCPatternAuto.CheckedChanged, rdoHCPatternVOL.CheckedChanged, rdoHCPatternLEL.CheckedChanged

        Dim dtv As DataView
        Dim ID As Short
        Dim strHCName As String
        Dim strVOLName As String

        If m_DoNotExec Then Return


        m_IsModify = True
        dtv = New DataView

        strHCName = ""
        strVOLName = ""

        If m_DtbSensorSetting.Rows(0).Item("SensorFullName") <> "---" Then
            strHCName = CStr(m_DtbSensorSetting.Rows(0).Item("SensorFullName"))
            If m_DtbSensorSetting.Rows(4).Item("SensorFullName") = "---" Then
                ' When only slot 0 is filled, PairHC gives the paired sensor ID for slot 4, or -1
                ' if there is none. The name is then read from the slot 4 list, m_DtbSensorNo(4).
                ID = g_ClsConvertUnit.PairHC(CStr(m_DtbSensorSetting.Rows(0).Item("Sensor")), CStr(m_DtbSensorSetting.Rows(0).Item("Unit")))
                If ID > -1 Then
                    dtv.Table = m_DtbSensorNo(4)
                    dtv.RowFilter = "[Sensor ID] = '" & CStr(ID) & "'"
                    strVOLName = CStr(dtv.Item(0).Item("SensorFullName"))
                End If
            Else
                strVOLName = CStr(m_DtbSensorSetting.Rows(4).Item("SensorFullName"))
            End If
        ElseIf m_DtbSensorSetting.Rows(4).Item("SensorFullName") <> "---" Then
            strVOLName = CStr(m_DtbSensorSetting.Rows(4).Item("SensorFullName"))
            If m_DtbSensorSetting.Rows(0).Item("SensorFullName") = "---" Then
                ' This is the mirror case: when only slot 4 is filled, its pair is looked up in
                ' the slot 0 list.
                ID = g_ClsConvertUnit.PairHC(CStr(m_DtbSensorSetting.Rows(4).Item("Sensor")), CStr(m_DtbSensorSetting.Rows(4).Item("Unit")))
                If ID > -1 Then
                    dtv.Table = m_DtbSensorNo(0)
                    dtv.RowFilter = "[Sensor ID] = '" & CStr(ID) & "'"
                    strHCName = CStr(dtv.Item(0).Item("SensorFullName"))
                End If
            End If
        End If

        ' Auto fills both slots. LEL keeps slot 0 and sets slot 4 to "---", and VOL does the
        ' reverse. A slot whose name stayed empty is passed an empty string.
        If rdoHCPatternAuto.Checked Then
            Call setHCSensor(strHCName, 0)
            Call setHCSensor(strVOLName, 4)
        ElseIf rdoHCPatternLEL.Checked Then
            Call setHCSensor(strHCName, 0)
            Call setHCSensor("---", 4)
        ElseIf rdoHCPatternVOL.Checked Then
            Call setHCSensor("---", 0)
            Call setHCSensor(strVOLName, 4)
        End If
    End Sub

    ''' <summary>
    ''' This handler and the similar ones below only set m_IsModify, so any change to these controls
    ''' marks the device settings as edited.
    ''' </summary>
    Private Sub rdoL_H_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoL_LL.CheckedChanged, rdoL_H.CheckedChanged, rdoL_LL2009.CheckedChanged, rdoL_H2009.CheckedChanged

        m_IsModify = True

    End Sub

    Private Sub rdoDomestic_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoForeign.CheckedChanged, rdoDomestic.CheckedChanged

        m_IsModify = True

    End Sub

    Private Sub RadioBoxCalLimitTypeModify_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoCalLimitTypeDisable.CheckedChanged, rdoCalLimitTypeEnable.CheckedChanged, rdoCalLimitTypeNone.CheckedChanged, rdoCalLimitTypeDisable2009.CheckedChanged, rdoCalLimitTypeEnable2009.CheckedChanged, rdoCalLimitTypeNone2009.CheckedChanged, rdoBumpLimitTypeDisable2009.CheckedChanged, rdoBumpLimitTypeEnable2009.CheckedChanged, rdoBumpLimitTypeNone2009.CheckedChanged

        m_IsModify = True

    End Sub

    Private Sub CheckBoxModify_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCalLimitDisp.CheckedChanged, chkIDDisp.CheckedChanged, chkLunchBreak.CheckedChanged, chkAlarmSilence.CheckedChanged, chkBeep.CheckedChanged, chkLogOverwirte.CheckedChanged, chkAlarmLatching.CheckedChanged, chkAlarmLatching2009.CheckedChanged, chkCalLimitDisp2009.CheckedChanged, chkLogOverwirte2009.CheckedChanged, chkAutoZero.CheckedChanged, chkDemanZero.CheckedChanged, chkEnablePasswd.CheckedChanged, chkBumpRemainder.CheckedChanged, chkCalAfterBump.CheckedChanged, chkBumpFunction.CheckedChanged

        m_IsModify = True

    End Sub

    ''' <summary>
    ''' Snaps the sampling interval past the gaps between allowed values. For example, 70 becomes
    ''' 180 and 290 becomes 180, which makes 30, 60, 180, 300 and 600 the values reached across
    ''' those gaps. Setting Value raises this event again, but none of the snapped values is in the
    ''' list, so there is no second change.
    ''' </summary>
    Private Sub nudSamInterval_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudSamInterval.ValueChanged

        Dim intWork As Integer = CInt(sender.Value)

        If intWork = 50 Then
            sender.Value = 30
        ElseIf intWork = 40 OrElse intWork = 170 Then
            sender.Value = 60
        ElseIf intWork = 70 OrElse intWork = 290 Then
            sender.Value = 180
        ElseIf intWork = 190 OrElse intWork = 590 Then
            sender.Value = 300
        ElseIf intWork = 310 Then
            sender.Value = 600
        End If

        m_IsModify = True

    End Sub

    Private Sub NumericUDModify_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudCalInterval.TextChanged, nudCalInterval.ValueChanged, nudBackLightTime.TextChanged, nudBackLightTime.ValueChanged, nudLCDContrast.TextChanged, nudLCDContrast.ValueChanged, nudFlowVolume.TextChanged, nudFlowVolume.ValueChanged, nudBackLightTime2009.TextChanged, nudBackLightTime2009.ValueChanged, nudBumpInterval.ValueChanged, nudCalAfterBump.ValueChanged, nudBumpThreshold.ValueChanged

        m_IsModify = True

    End Sub

    ''' <summary>
    ''' This also fires for the handler's own writes and for the default-loading buttons, so those
    ''' writes mark the form modified too.
    ''' </summary>
    Private Sub m_DtbSensorSettingModify_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles m_DtbSensorSetting.RowChanged

        m_IsModify = True

    End Sub

    Private Sub TextBoxModify1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStationID.TextChanged, txtSerialNo.TextChanged, txtUserID.TextChanged, txtUserPasswd.TextChanged

        m_IsModify = True

    End Sub

    ''' <summary>
    ''' The operator and memo boxes set a separate flag, because they are the two values
    ''' InsertCommentLog writes into T_DEVICE.
    ''' </summary>
    Private Sub TextBoxModify2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOperator.TextChanged, txtMemo.TextChanged

        m_IsModifyComment = True

    End Sub

    ''' <summary>
    ''' Checks the station ID, serial number and user ID with g_ClsOther.IsAlphaNumeric, using a
    ''' limit of 14 when the header model is "GX-2009" and 15 otherwise. On failure it shows
    ''' Message071 and cancels, which keeps the focus in the box.
    ''' </summary>
    Private Sub txtID_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtStationID.Validating, txtSerialNo.Validating, txtUserID.Validating
        'Modify 19-01-2006 ******
        Dim strMsg As String
        Dim intwork As Integer
        If txtHeaderModel.Text = "GX-2009" Then
            intwork = 14
        Else
            intwork = 15
        End If
        If Not g_ClsOther.IsAlphaNumeric(CStr(sender.Text), intwork) Then
            strMsg = g_ClsAppMessage.GetMessage("Message071")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If
        ' The text is trimmed whether or not the check passed.
        sender.text = Trim(CStr(sender.text))
    End Sub

    Private Sub nudFlowVolume_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudFlowVolume.Validating
        'Modify 19-01-2006 ******
        Dim strMsg As String

        ' The numeric validators all run this check with a limit of 4 before calling CInt. Failing
        ' text shows Message073 and keeps the focus in the box.
        If Not g_ClsOther.IsAlphaNumeric(nudFlowVolume.Text, 4) Then
            strMsg = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        Else
            ' Out-of-range text is clamped to 0–255 by writing Text, so 300 becomes 255.
            If CInt(nudFlowVolume.Text) < 0 Then
                nudFlowVolume.Text = CStr(0)
            ElseIf CInt(nudFlowVolume.Text) > 255 Then
                nudFlowVolume.Text = CStr(255)
            End If
        End If

    End Sub

    Private Sub nudLCDContrast_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudLCDContrast.Validating
        'Modify 19-01-2006 ******
        Dim strMsg As String

        If Not g_ClsOther.IsAlphaNumeric(nudLCDContrast.Text, 4) Then
            strMsg = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        Else
            ' The LCD contrast is clamped to 0–15.
            If CInt(nudLCDContrast.Text) < 0 Then
                nudLCDContrast.Text = CStr(0)
            ElseIf CInt(nudLCDContrast.Text) > 15 Then
                nudLCDContrast.Text = CStr(15)
            End If
        End If

    End Sub

    Private Sub nudBackLightTime_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudBackLightTime.Validating
        'Modify 19-01-2006 ******
        Dim strMsg As String

        If Not g_ClsOther.IsAlphaNumeric(nudBackLightTime.Text, 4) Then
            strMsg = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        Else
            ' The backlight time is clamped to 0–255.
            If CInt(nudBackLightTime.Text) < 0 Then
                nudBackLightTime.Text = CStr(0)
            ElseIf CInt(nudBackLightTime.Text) > 255 Then
                nudBackLightTime.Text = CStr(255)
            End If
        End If

    End Sub
    Private Sub nudBackLightTime2009_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudBackLightTime2009.Validating
        'Modify 19-01-2006 ******
        Dim strMsg As String
        If Not g_ClsOther.IsAlphaNumeric(nudBackLightTime2009.Text, 4) Then
            strMsg = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        Else
            ' On the second backlight control the upper bound is 60 instead of 255.
            If CInt(nudBackLightTime2009.Text) < 0 Then
                nudBackLightTime2009.Text = CStr(0)
            ElseIf CInt(nudBackLightTime2009.Text) > 60 Then
                nudBackLightTime2009.Text = CStr(60)
            End If
        End If
    End Sub
    Private Sub nudCalInterval_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles nudCalInterval.Validating
        'Modify 19-01-2006 ******
        Dim strMsg As String

        If Not g_ClsOther.IsAlphaNumeric(nudCalInterval.Text, 4) Then
            strMsg = g_ClsAppMessage.GetMessage("Message073")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        Else
            ' The calibration interval is clamped to the control's own Minimum and Maximum instead
            ' of fixed numbers.
            If CInt(nudCalInterval.Text) < nudCalInterval.Minimum Then
                nudCalInterval.Text = CStr(nudCalInterval.Minimum)
            ElseIf CInt(nudCalInterval.Text) > nudCalInterval.Maximum Then
                nudCalInterval.Text = CStr(nudCalInterval.Maximum)
            End If
        End If

    End Sub

End Class
