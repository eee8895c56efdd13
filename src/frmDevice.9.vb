' Sends the settings edited on a device form to a connected instrument. When the serial number is
' kept, it also records those settings as a new numbered history row in the database. The function
' checks the instrument's serial number, writes the gas definitions, and maps form rows to device
' sensor slots. It then writes the station, user, model options, per-sensor alarm levels and
' calibration readings one command at a time. A nonzero result from any device write returns -1.
' In keep mode, each write is mirrored by an UPDATE inside one transaction, using m_ID,
' m_DtbSensorSetting and m_IsModifyComment.
#Region "Imports"

Imports System.IO
Imports System.Data.OleDb
Imports CalibrationStation.General

#End Region

Partial Public Class frmDevice
    Inherits System.Windows.Forms.Form

#Region "Function"
    ''' <summary>
    ''' Returns 0 when every step succeeds and -1 when a device read or write returns nonzero.
    ''' Returns -2 when the serial number read from the device differs from dev.SerialNo, and -3
    ''' when building the history rows throws. dev is ByRef because in the rename path it is set to
    ''' Nothing at the end, so the caller loses its reference to the removed device. Exceptions
    ''' raised outside the history block are not caught here; they propagate after Finally
    ''' disconnects.
    ''' </summary>
    Private Function SettingDeviceAndInsertDeviceLog( _
                        ByRef dev As BaseDevice _
                    ) As Integer

        ' The serial number is read from the instrument before anything else. A device that does
        ' not answer therefore fails with -1 before the database is opened or any setting is
        ' written.
        Dim i As Integer = dev.SerialNumberRead()
        If i <> 0 Then
            Return -1
        End If
        ' The serial number just read must equal the one stored for dev. Otherwise -2 is returned
        ' and nothing is written, so settings never go to a different unit than the one this form
        ' was opened for.
        If dev.SerialNo <> dev.SerialNumber.Read Then
            Return -2
        End If

        Dim dr As DataRow
        Dim bModDev As Boolean = False

        ' bModDev is True when the user typed a new serial number. In that mode the settings still
        ' go to the device, but no history row is created and no T_DEVICE or T_SENSOR UPDATE runs.
        ' A comment log entry is written at the end instead.
        If txtSerialNo.Text <> dev.SerialNo Then
            bModDev = True
        End If

        Dim iBitNum As Integer

        'Sensor 1st，2nd Alarm, TWA, STEL Alarm, Concentration
        Dim fSensorAlarm1st(dev.SensorCmdCount - 1) As Single
        ' iSerNo is set only inside the history block. It stays 0 in rename mode, and every UPDATE
        ' that uses it is guarded by bModDev being False.
        Dim iSerNo As Integer

        Dim sSQL As String
        Dim tmpStr As String

        ' Starts as Nothing so the Finally block can tell whether a connection was ever created,
        ' for example after returning -1 or -2 above.
        Dim cnSQL As OleDbCon = Nothing

        Dim strModel As String

        Dim iSensorNo As Integer
        '---------------------------------------
        'Sensor Setting
        '---------------------------------------
        Dim strSensorEnable As String = ""
        ' These arrays have one slot per sensor command of the device (SensorCmdCount), indexed
        ' from 0. Slot n corresponds to sensor number n+1 in T_SENSOR and in the alarm arrays
        ' below.
        Dim strSensorName(dev.SensorCmdCount - 1) As String
        Dim strSensorUnit(dev.SensorCmdCount - 1) As String
        Dim strSensorFS(dev.SensorCmdCount - 1) As String
        Dim strSensorDigit(dev.SensorCmdCount - 1) As String
        Dim bSensorZeroChase(dev.SensorCmdCount - 1) As Boolean

        Try
            ' The connection is opened only after both serial number checks pass. Finally closes
            ' it on every exit path, including each early Return.
            cnSQL = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)

            'Write Sensor Setting
            ''Sensor Name
            strSensorEnable = ""
            ' Every slot is first filled with asterisks at the fixed widths the device record
            ' expects: 4 for name and unit, 5 for full scale and digit. Slots with no defined
            ' sensor row still send a full-width field, with zero chase off.
            For iBitNum = 0 To strSensorName.GetUpperBound(0)
                strSensorName(iBitNum) = "".PadRight(4, "*"c)     'Full 4 digits
                strSensorUnit(iBitNum) = "".PadRight(4, "*"c)     'Full 4 digits
                strSensorFS(iBitNum) = "".PadRight(5, "*"c)     'Full 5 digit
                strSensorDigit(iBitNum) = "".PadRight(5, "*"c)     'Full 5 digit
                bSensorZeroChase(iBitNum) = False
            Next
            ' iBitNum now counts rows of m_DtbSensorSetting. The n-th row fills slot n of each
            ' array and supplies the n-th character of the enable string.
            iBitNum = 0
            For Each dr In m_DtbSensorSetting.Rows
                With dr
                    ' A row whose SensorFullName is "---" marks an unused position. Its slot keeps
                    ' the asterisk placeholders and its enable flag is "0".
                    If .Item("SensorFullName") <> "---" Then
                        strSensorName(iBitNum) = .Item("Sensor")
                        strSensorUnit(iBitNum) = .Item("Unit")
                        ' Full scale is formatted with the row's digit setting, then left-padded
                        ' with spaces to 5 characters. A formatted value of "500" is sent as "
                        ' 500"; the digit count is padded the same way.
                        strSensorFS(iBitNum) = g_ClsOther.DigitToFormat(.Item("FullScale"), .Item("Digit")).PadLeft(5, CType(" ", Char))
                        strSensorDigit(iBitNum) = CStr(.Item("Digit")).PadLeft(5, CType(" ", Char))
                        bSensorZeroChase(iBitNum) = .Item("Zero Chase")
                        strSensorEnable &= "1"      'Write all defined sensors into device
                    Else
                        strSensorEnable &= "0"
                    End If
                End With
                iBitNum += 1
            Next
            ' The enable string has one character per row. Padding with "0" to five characters and
            ' taking the first five with Mid gives a fixed five-flag field. Example: rows defined,
            ' defined, "---" give "110", which is sent as "11000".
            strSensorEnable = strSensorEnable.PadRight(5, "0"c) 'Full 5 sensor enable
            ' The start entry is logged under the serial number typed on the form, which in the
            ' rename case is the new one.
            g_MainForm.WriteLogList(2, "Write to " & txtSerialNo.Text & " start")

            ' All gas definitions go to the device in a single command. The values then held in
            ' AllGasData.Write are what the mapping loop below matches against.
            i = dev.AllGasDataWrite(Mid(strSensorEnable, 1, 5), _
                                strSensorName, _
                                strSensorUnit, _
                                strSensorFS, _
                                strSensorDigit)
            If i <> 0 Then
                Return -1
            End If
            ' Every row's Sensor No is reset to -1 first. A row that matches no device slot below
            ' stays at -1, which excludes it from the T_SENSOR insert and from every alarm pass
            ' that tests Sensor No > -1.
            For Each dr In m_DtbSensorSetting.Rows
                dr.Item("Sensor No") = -1
            Next
            ' Rows are matched to slots by rebuilding the full name as GasName(fullscale unit)
            ' from what was written. For example, name "CO", formatted full scale "500" and unit
            ' "ppm" give "CO(500ppm)". The matching row receives the 1-based slot number.
            For iBitNum = 0 To strSensorName.GetUpperBound(0)
                With dev.AllGasData
                    ' Slots with an empty gas name are skipped, so their number is never assigned
                    ' to any row.
                    If .Write.GasName(iBitNum) <> "" Then
                        For Each dr In m_DtbSensorSetting.Rows
                            If dr.Item("SensorFullName") = _
                                .Write.GasName(iBitNum) _
                                & "(" & g_ClsOther.DigitToFormat( _
                                .Write.FullScale(iBitNum), .Write.Degit(iBitNum)) _
                                & .Write.Unit(iBitNum) & ")" Then
                                dr.Item("Sensor No") = iBitNum + 1
                                ' Exit For stops at the first row whose name matches. If two slots
                                ' carry the same full name, the earlier row is reassigned to the
                                ' later slot and the later row keeps -1.
                                Exit For
                            End If
                        Next
                    End If
                End With
            Next
            'Write Set
            cnSQL.BeginTrans()
            ' The transaction begun above covers the history rows and all later UPDATEs. The
            ' commit happens only in the keep branch near the end. History is built only when the
            ' serial number is unchanged.
            If bModDev = False Then
                Try
                    sSQL = "SELECT SEND_NO FROM Q_DEVICE"
                    sSQL &= " WHERE ID = " & m_ID

                    ' The SEND_NO of the device's current record is read and incremented; for
                    ' example, current 4 gives 5. The new T_DEVICE row and every later UPDATE in
                    ' this call are keyed by ID plus this number, so earlier history rows are not
                    ' touched.
                    iSerNo = cnSQL.SelectSqlScalar(sSQL)
                    iSerNo += 1
                    ' The memo typed on the form is carried into the new row only when
                    ' m_IsModifyComment is set. Otherwise the new row's memo is empty text.
                    If m_IsModifyComment = True Then
                        tmpStr = txtMemo.Text
                    Else
                        tmpStr = ""
                    End If

                    ' The new history row is a copy of the current Q_DEVICE row, with SEND_NO,
                    ' MEMO and OPERATOR replaced by values from this call. The other setting
                    ' columns are overwritten one by one by the UPDATEs that follow each device
                    ' write.
                    sSQL = "INSERT INTO T_DEVICE"
                    sSQL &= " SELECT"
                    sSQL &= " ID, " & CType(iSerNo, String) & " AS SEND_NO, MODEL, SERIAL_NO, STATION,"
                    sSQL &= " [USER], SNO, [SUM], CAL_INTERVAL, SAM_INTERVAL,"
                    sSQL &= " ROM_NO, " & cnSQL.Val2SqlStr(tmpStr) & " AS [MEMO], " & cnSQL.Val2SqlStr(txtOperator.Text) & " AS OPERATOR,"

                    sSQL &= " CRADLE, CRADLE_ROM_NO, CRADLE_SUM,"

                    strModel = txtHeaderModel.Text
                    ' The copied column set depends on the model in the header text. The first
                    ' case adds no extra columns; the other two add the option columns that their
                    ' branches update later. Header text matching no case adds none.
                    Select Case strModel
                        Case "GX-2001"
                        Case "GX-2003"
                            sSQL &= " HC_PATTERN, AL_PATTERN, CAL_LIMIT_TYPE, CAL_LIMIT_DISP, ID_DISP,"
                            sSQL &= " LUNCH_BREAK, ALARM_SILENCE, BEEP, LOG_OVERWRITE, CONTRAST, BACK_LIGHT_TIME,"
                            sSQL &= " FLOW_VOLUME, OXY_ALARM,"
                        Case "GX-2009"
                            sSQL &= " AL_PATTERN, CAL_LIMIT_TYPE, CAL_LIMIT_DISP,"
                            sSQL &= " LOG_OVERWRITE, BACK_LIGHT_TIME,"
                            sSQL &= " FLOW_VOLUME, OXY_ALARM,"
                    End Select
                    sSQL &= " LOAD_DATE, DATE_TIME"
                    sSQL &= " FROM Q_DEVICE"
                    sSQL &= " WHERE ID = " & cnSQL.Val2SqlStr(m_ID)
                    cnSQL.ExecuteSql(sSQL)
                    'set sensor enable to 0
                    sSQL = "UPDATE T_SENSOR SET"
                    sSQL &= " ENABLE = 0"   'Set all sensor is disabled
                    sSQL &= " WHERE ID = " & cnSQL.Val2SqlStr(dev.ID)
                    ' iSerNo - 1 is the SEND_NO read above. Sensor rows of the previous send for
                    ' this serial number are marked disabled, while the rows inserted below under
                    ' the new SEND_NO are enabled.
                    sSQL &= " AND SEND_NO = " & cnSQL.Val2SqlStr(iSerNo - 1)
                    sSQL &= " AND SERIAL_NO = " & cnSQL.Val2SqlStr(dev.SerialNo)

                    cnSQL.ExecuteSql(sSQL)

                    For Each dr In m_DtbSensorSetting.Rows
                        'Write to Database
                        If dr.Item("SensorFullName") <> "---" AndAlso _
                            dr.Item("Sensor No") > -1 Then
                            'Write all defined sensors into device, but this sesnor must be defined before, if no defined sensor, don't write it into database file
                            sSQL = "INSERT INTO T_SENSOR"
                            ' Each new sensor row starts with ENABLE -1 and zero for every alarm,
                            ' concentration and calibration value. The alarm passes and
                            ' calibration reads further down fill these in by ID, SEND_NO and
                            ' SENSOR_NO.
                            sSQL &= " (ID, SEND_NO, SERIAL_NO, SENSOR_NO, SENSOR_ID,"
                            sSQL &= " ENABLE, ALARM1, ALARM2, TWA, STEL,"
                            sSQL &= " CONCENTRATION, CAL_ZERO_VAL, CAL_FACTOR_VAL, ZERO_CHASE)"
                            sSQL &= " VALUES ("
                            sSQL &= " " & cnSQL.Val2SqlStr(dev.ID)
                            sSQL &= " ," & cnSQL.Val2SqlStr(iSerNo)
                            sSQL &= " ," & cnSQL.Val2SqlStr(dev.SerialNo)
                            sSQL &= " ," & cnSQL.Val2SqlStr(dr.Item("Sensor No"))
                            sSQL &= " ," & cnSQL.Val2SqlStr(dr.Item("Sensor ID"))
                            sSQL &= " ,-1"
                            sSQL &= " ,0"
                            sSQL &= " ,0"
                            sSQL &= " ,0"
                            sSQL &= " ,0"
                            sSQL &= " ,0"
                            sSQL &= " ,0"
                            sSQL &= " ,0"
                            sSQL &= " ,0"
                            sSQL &= ")"
                            cnSQL.ExecuteSql(sSQL)
                        End If
                    Next
                Catch ex As Exception
                    ' Only failures while building the history rows are caught here. The error is
                    ' logged, the transaction is rolled back, and -3 is returned, but the device
                    ' already holds the gas definitions written above.
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                    cnSQL.RollbackTrans()
                    Return -3
                End Try
            End If

            'Setting Station
            i = dev.StationIDWrite(txtStationID.Text)

            ' From here each setting follows the same order: write it to the device and return -1
            ' at once on a nonzero result. Then, when the serial number is kept, the value is
            ' stored in the new T_DEVICE row keyed by m_ID and the new SEND_NO.
            If i <> 0 Then
                Return -1
            End If
            If bModDev = False Then
                sSQL = "UPDATE T_DEVICE"
                sSQL &= " SET STATION = " & cnSQL.Val2SqlStr(txtStationID.Text)
                sSQL &= " WHERE ID = " & CType(m_ID, String)
                sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                cnSQL.ExecuteSql(sSQL)
            End If

            'Setting User
            i = dev.UserIDWrite(txtUserID.Text)
            If i <> 0 Then
                Return -1
            End If
            If bModDev = False Then
                sSQL = "UPDATE T_DEVICE"
                sSQL &= " SET [USER] = " & cnSQL.Val2SqlStr(txtUserID.Text)
                sSQL &= " WHERE ID = " & CType(m_ID, String)
                sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                cnSQL.ExecuteSql(sSQL)
            End If

            ' Options are chosen by the model the device reports, not by the header text used for
            ' the column copy. The first case sends nothing to the device and only stores the
            ' calibration interval. A model matching no case gets no option writes.
            Select Case dev.Model
                Case "GX-2001"
                    ''Calibration Period
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET CAL_INTERVAL = " & CType(nudCalInterval.Value, String) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                        cnSQL.ExecuteSql(sSQL)

                    End If

                ' This branch reads the form's unsuffixed option controls, while the next branch
                ' reads the controls ending in 2009. Every write still follows the device-first,
                ' database-second order.
                Case "GX-2003"
                    ''Calibration Period
                    i = dev.CalibrationPeriodWrite(nudCalInterval.Value)
                    If i <> 0 Then
                        Return -1
                    End If

                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET CAL_INTERVAL = " & CType(nudCalInterval.Value, String) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                        cnSQL.ExecuteSql(sSQL)

                    End If

                    'Trend Cycle
                    i = dev.IntervalTrendCycleWrite(nudSamInterval.Value)
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET SAM_INTERVAL = " & CType(nudSamInterval.Value, String) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                        cnSQL.ExecuteSql(sSQL)

                    End If
                    ''Hc Pattern
                    Dim intHCPattern As Integer = -1
                    ' intHCPattern stays -1 when none of the three pattern buttons is checked. In
                    ' that case the device write is skipped, but the UPDATE below still stores -1.
                    If rdoHCPatternAuto.Checked = True Then
                        intHCPattern = 0
                    ElseIf rdoHCPatternLEL.Checked = True Then
                        intHCPattern = 1
                    ElseIf rdoHCPatternVOL.Checked = True Then
                        intHCPattern = 2
                    End If
                    If intHCPattern <> -1 Then
                        i = dev.FlammablePatternWrite(intHCPattern)
                        If i <> 0 Then
                            Return -1
                        End If
                    End If

                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET HC_PATTERN = " & CType(intHCPattern, String)
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)

                        cnSQL.ExecuteSql(sSQL)

                    End If

                    ''Oxy Alarm
                    If txtRomNo.Text > "02056" And txtCradleRomNo.Text > "01991" Then
                        If rdoL_LL.Checked = True Then
                            ' intHCPattern is reused here to carry the oxygen alarm type: 1 when
                            ' rdoL_LL is checked, otherwise 0.
                            intHCPattern = 1
                        Else
                            intHCPattern = 0
                        End If
                        i = dev.OxyAlarmTypeWrite(intHCPattern)
                        If i <> 0 Then
                            Return -1
                        End If
                        If bModDev = False Then
                            sSQL = "UPDATE T_DEVICE"
                            sSQL &= " SET OXY_ALARM = " & CType(intHCPattern, String)
                            sSQL &= " WHERE ID = " & CType(m_ID, String)
                            sSQL &= " AND SEND_NO = " & CType(iSerNo, String)

                            cnSQL.ExecuteSql(sSQL)
                        End If
                    End If
                    ''Al Pattern
                    i = dev.AlarmPatternWrite(chkAlarmLatching.Checked)
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        ' CType on a Boolean produces the text "True" or "False". That text is
                        ' what the SQL receives for this column and the other check box columns in
                        ' this branch.
                        sSQL &= " SET AL_PATTERN = " & CType(chkAlarmLatching.Checked, String)
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)

                        cnSQL.ExecuteSql(sSQL)
                    End If
                    ''Cal Limit Type
                    If rdoCalLimitTypeEnable.Checked = True Then
                        intHCPattern = 0
                    ElseIf rdoCalLimitTypeDisable.Checked = True Then
                        intHCPattern = 1
                    ElseIf rdoCalLimitTypeNone.Checked = True Then
                        intHCPattern = 2
                    End If
                    ' If none of the three limit-type buttons is checked, intHCPattern keeps
                    ' whatever it last held. That is the oxygen alarm code, or the flammable
                    ' pattern code when the oxygen block was skipped, and that value is sent.
                    i = dev.CalibrationPeriodCheckMethodWrite(intHCPattern)
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET CAL_LIMIT_TYPE = " & CType(intHCPattern, String)
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)

                        cnSQL.ExecuteSql(sSQL)
                    End If
                    ''Cal Limit Disp
                    i = dev.CalibrationPeriodVisibleOnOffWrite(chkCalLimitDisp.Checked)
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET CAL_LIMIT_DISP = " & CType(chkCalLimitDisp.Checked, String) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)

                        cnSQL.ExecuteSql(sSQL)
                    End If
                    ''ID Disp
                    i = dev.IDVisibleOnOffWrite(chkIDDisp.Checked)
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET ID_DISP = " & CType(chkIDDisp.Checked, String) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)

                        cnSQL.ExecuteSql(sSQL)
                    End If
                    ''Lunch Break
                    i = dev.LaunchBreakOnOffWrite(chkLunchBreak.Checked)
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET LUNCH_BREAK = " & CType(chkLunchBreak.Checked, String) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)

                        cnSQL.ExecuteSql(sSQL)
                    End If
                    ''Alarm Silence
                    i = dev.AlarmSilenceOnOffWrite(chkAlarmSilence.Checked)
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET ALARM_SILENCE = " & CType(chkAlarmSilence.Checked, String) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)

                        cnSQL.ExecuteSql(sSQL)
                    End If
                    ''Beep
                    i = dev.ConfirmationBeepOnOffWrite(chkBeep.Checked)
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET BEEP = " & CType(chkBeep.Checked, String) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)

                        cnSQL.ExecuteSql(sSQL)
                    End If
                    ''LOG Overwrite
                    i = dev.DataLogOverwriteOnOffWrite(chkLogOverwirte.Checked)
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET LOG_OVERWRITE = " & CType(chkLogOverwirte.Checked, String) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                        cnSQL.ExecuteSql(sSQL)
                    End If
                    ''LCD Contrast
                    i = dev.LCDContrastWrite(nudLCDContrast.Value)
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET CONTRAST = " & CType(nudLCDContrast.Value, String) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)

                        cnSQL.ExecuteSql(sSQL)
                    End If
                    ''Backlight Time
                    i = dev.LCDBacklightTimeWrite(nudBackLightTime.Value)
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET BACK_LIGHT_TIME = " & CType(nudBackLightTime.Value, String) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)

                        cnSQL.ExecuteSql(sSQL)
                    End If

                    ' ''Flow Volume
                    i = dev.FlowRegulateWrite(CType(nudFlowVolume.Text, Integer))
                    ' CType converts the flow text to Integer and throws on non-numeric text. No
                    ' Catch in this function handles that exception, so it reaches the caller
                    ' after the connection is closed.
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET FLOW_VOLUME = " & nudFlowVolume.Text & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)

                        cnSQL.ExecuteSql(sSQL)
                    End If


                ' This branch uses the controls ending in 2009 and has no flammable pattern. It
                ' writes the oxygen alarm type without the ROM check, and adds destination, auto
                ' zero, demand zero, user password and the bump test settings.
                Case "GX-2009"
                    ''Calibration Period，Trend Cycle
                    i = dev.CalibrationPeriodWrite(nudCalInterval.Value)
                    If i <> 0 Then
                        Return -1
                    End If

                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET CAL_INTERVAL = " & CType(nudCalInterval.Value, String) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)

                        cnSQL.ExecuteSql(sSQL)
                    End If

                    i = dev.IntervalTrendCycleWrite(nudSamInterval.Value)
                    If i <> 0 Then
                        Return -1
                    End If

                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET SAM_INTERVAL = " & CType(nudSamInterval.Value, String) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)

                        cnSQL.ExecuteSql(sSQL)
                    End If

                    ' intOxyAlarm is set to 0 or 1 just below. It is then reused for the
                    ' calibration limit type and the bump due type, both coded 0 to 2.
                    Dim intOxyAlarm As Integer = -1
                    If rdoL_LL2009.Checked Then
                        intOxyAlarm = 1
                    Else
                        intOxyAlarm = 0
                    End If
                    i = dev.OxyAlarmTypeWrite(intOxyAlarm)
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET OXY_ALARM = " & CType(intOxyAlarm, String)
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                        cnSQL.ExecuteSql(sSQL)
                    End If


                    ''Al Pattern
                    i = dev.AlarmPatternWrite(chkAlarmLatching2009.Checked)
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET AL_PATTERN = " & CType(chkAlarmLatching2009.Checked, String)
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                        cnSQL.ExecuteSql(sSQL)
                    End If
                    ''Cal Limit Type
                    If rdoCalLimitTypeEnable2009.Checked = True Then
                        intOxyAlarm = 0
                    ElseIf rdoCalLimitTypeDisable2009.Checked = True Then
                        intOxyAlarm = 1
                    ElseIf rdoCalLimitTypeNone2009.Checked = True Then
                        intOxyAlarm = 2
                    End If
                    ' Coding is Enable 0, Disable 1, None 2. If no button is checked, the oxygen
                    ' alarm code still in intOxyAlarm is sent.
                    i = dev.CalibrationPeriodCheckMethodWrite(intOxyAlarm)
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET CAL_LIMIT_TYPE = " & CType(intOxyAlarm, String)
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                        cnSQL.ExecuteSql(sSQL)
                    End If
                    ''Cal Limit Disp
                    i = dev.CalibrationPeriodVisibleOnOffWrite(chkCalLimitDisp2009.Checked)
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET CAL_LIMIT_DISP = " & CType(chkCalLimitDisp2009.Checked, String) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                        cnSQL.ExecuteSql(sSQL)
                    End If
                    ''LOG Overwrite
                    i = dev.DataLogOverwriteOnOffWrite(chkLogOverwirte2009.Checked)
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET LOG_OVERWRITE = " & CType(chkLogOverwirte2009.Checked, String) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                        cnSQL.ExecuteSql(sSQL)
                    End If
                    ''Backlight Time
                    i = dev.LCDBacklightTimeWrite(nudBackLightTime2009.Value)
                    If i <> 0 Then
                        Return -1
                    End If
                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET BACK_LIGHT_TIME = " & CType(nudBackLightTime2009.Value, String) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                        cnSQL.ExecuteSql(sSQL)
                    End If

                    ''Destination
                    i = dev.DestinationWrite(IIf(rdoForeign.Checked, 1, 0))
                    If i <> 0 Then
                        Return -1
                    End If

                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET DESTINATION = " & IIf(rdoForeign.Checked, 1, 0) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                        cnSQL.ExecuteSql(sSQL)
                    End If

                    'Autozero
                    i = dev.AutoZeroWrite(IIf(chkAutoZero.Checked, 1, 0))
                    If i <> 0 Then
                        Return -1
                    End If

                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET AUTOZERO = " & IIf(chkAutoZero.Checked, 1, 0) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                        cnSQL.ExecuteSql(sSQL)
                    End If

                    'Demandzero
                    i = dev.DemandZeroWrite(IIf(chkDemanZero.Checked, 1, 0))
                    If i <> 0 Then
                        Return -1
                    End If

                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET DEMANDZERO = " & IIf(chkDemanZero.Checked, 1, 0) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                        cnSQL.ExecuteSql(sSQL)
                    End If

                    'UserPassword
                    i = dev.UserPasswordWrite( _
                                IIf(chkEnablePasswd.Checked, 1, 0), _
                                txtUserPasswd.Text)
                    ' The password enable flag and password text go to the device in one command,
                    ' and the UPDATE below stores USERPASSWD and PASSWD together.
                    If i <> 0 Then
                        Return -1
                    End If

                    If bModDev = False Then
                        sSQL = "UPDATE T_DEVICE"
                        sSQL &= " SET USERPASSWD = " & IIf(chkEnablePasswd.Checked, 1, 0) & ","
                        sSQL &= "  PASSWD = " & cnSQL.Val2SqlStr(txtUserPasswd.Text)
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                        cnSQL.ExecuteSql(sSQL)
                    End If


                    'BUMP Setting
                    If dev.BumpVer = True Then
                        'Bump Test Function
                        i = dev.BumpFunctionWrite(IIf(chkBumpFunction.Checked, 1, 0))
                        ' The whole bump group runs only when dev.BumpVer is True. For other
                        ' devices none of the bump columns are updated here.
                        If i <> 0 Then
                            Return -1
                        End If

                        If bModDev = False Then
                            sSQL = "UPDATE T_DEVICE"
                            sSQL &= " SET BUMP_FUNCTION = " & cnSQL.Val2SqlStr(IIf(chkBumpFunction.Checked, 1, 0))
                            sSQL &= " WHERE ID = " & CType(m_ID, String)
                            sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                            cnSQL.ExecuteSql(sSQL)
                        End If

                        'Bump Test Interval
                        i = dev.BumpLimitWrite(nudBumpInterval.Value)
                        If i <> 0 Then
                            Return -1
                        End If

                        If bModDev = False Then
                            sSQL = "UPDATE T_DEVICE"
                            sSQL &= " SET BUMP_INTERVAL = " & cnSQL.Val2SqlStr(nudBumpInterval.Value)
                            sSQL &= " WHERE ID = " & CType(m_ID, String)
                            sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                            cnSQL.ExecuteSql(sSQL)
                        End If

                        'Bump Test reminder
                        i = dev.BumpRemainderWrite(IIf(chkBumpRemainder.Checked, 1, 0))
                        If i <> 0 Then
                            Return -1
                        End If

                        If bModDev = False Then
                            sSQL = "UPDATE T_DEVICE"
                            sSQL &= " SET BUMP_LIMIT_DISP = " & cnSQL.Val2SqlStr(IIf(chkBumpRemainder.Checked, 1, 0))
                            sSQL &= " WHERE ID = " & CType(m_ID, String)
                            sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                            cnSQL.ExecuteSql(sSQL)
                        End If

                        'Bump Test Due Limit
                        If rdoBumpLimitTypeEnable2009.Checked = True Then
                            intOxyAlarm = 0
                        ElseIf rdoBumpLimitTypeDisable2009.Checked = True Then
                            intOxyAlarm = 1
                        ElseIf rdoBumpLimitTypeNone2009.Checked = True Then
                            intOxyAlarm = 2
                        End If

                        ' The bump due type uses the same 0/1/2 coding as the calibration limit
                        ' type. With no button checked, the previous intOxyAlarm value is sent.
                        i = dev.BumpDueActWrite(intOxyAlarm)
                        If i <> 0 Then
                            Return -1
                        End If
                        If bModDev = False Then
                            sSQL = "UPDATE T_DEVICE"
                            sSQL &= " SET BUMP_LIMIT_TYPE = " & cnSQL.Val2SqlStr(intOxyAlarm)
                            sSQL &= " WHERE ID = " & CType(m_ID, String)
                            sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                            cnSQL.ExecuteSql(sSQL)
                        End If

                        'Bump Condition
                        i = dev.BumpCondWrite(
                            nudBumpTime.Value,
                            nudBumpThreshold.Value,
                            nudCalAfterBump.Value,
                            IIf(chkCalAfterBump.Checked, 1, 0)
                        )
                        ' Bump time, threshold, post-bump calibration time and its enable flag
                        ' travel in one command, so a single nonzero result rejects all four.
                        If i <> 0 Then
                            Return -1
                        End If

                        ' The four bump condition columns are stored in a single UPDATE, matching
                        ' the single device command.
                        If bModDev = False Then
                            sSQL = "UPDATE T_DEVICE"
                            sSQL &= " SET BUMP_TIME = " & cnSQL.Val2SqlStr(nudBumpTime.Value) & ","
                            sSQL &= "     BUMP_THRESHOLD = " & cnSQL.Val2SqlStr(nudBumpThreshold.Value) & ","
                            sSQL &= "     BUMP_AFTER_CAL_TIME = " & cnSQL.Val2SqlStr(nudCalAfterBump.Value) & ","
                            sSQL &= "     BUMP_AFTER_CAL = " & cnSQL.Val2SqlStr(IIf(chkCalAfterBump.Checked, 1, 0))

                            sSQL &= " WHERE ID = " & CType(m_ID, String)
                            sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                            cnSQL.ExecuteSql(sSQL)

                        End If
                    End If

            End Select

            'Write Sensor Setting
            ''Sensor Alarm 2nd
            For Each dr In m_DtbSensorSetting.Rows
                ' Five passes follow: 2nd alarm, 1st alarm, TWA, STEL and concentration. Each
                ' fills fSensorAlarm1st at index Sensor No − 1 for mapped rows, using -1 for a
                ' null cell. It then sends the whole array in one command and stores each slot in
                ' T_SENSOR.
                If dr.Item("SensorFullName") <> "---" AndAlso dr.Item("Sensor No") > -1 Then
                    Select Case dr.Item("2nd Alarm") Is DBNull.Value
                        Case False
                            ' Sensor No is 1-based from the mapping loop, so a row mapped to slot
                            ' 3 writes array index 2.
                            fSensorAlarm1st(dr.Item("Sensor No") - 1) = dr.Item("2nd Alarm")
                        Case Else
                            fSensorAlarm1st(dr.Item("Sensor No") - 1) = -1
                    End Select
                End If
            Next
            ' The same array is refilled on every pass. Slots that no row maps to keep what the
            ' array already held: 0 on this first pass, the previous pass's value afterwards.
            i = dev.SecondAlarmWrite(fSensorAlarm1st)
            If i <> 0 Then
                Return -1
            End If
            If bModDev = False Then
                ' Every slot is updated by its number. A slot with no T_SENSOR row under the new
                ' SEND_NO matches no row, so the UPDATE changes nothing for it.
                For iBitNum = 0 To fSensorAlarm1st.GetUpperBound(0)
                    sSQL = "UPDATE T_SENSOR"
                    sSQL &= " SET ALARM2 = " & CType(fSensorAlarm1st(iBitNum), String) & ""
                    sSQL &= " WHERE ID = " & CType(m_ID, String)
                    sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                    sSQL &= " AND SENSOR_NO = " & CType(iBitNum + 1, String)
                    cnSQL.ExecuteSql(sSQL)
                Next
            End If
            ''Sensor Alarm 1st
            For Each dr In m_DtbSensorSetting.Rows
                If dr.Item("SensorFullName") <> "---" _
                    AndAlso dr.Item("Sensor No") > -1 Then
                    Select Case dr.Item("1st Alarm") Is DBNull.Value
                        Case False
                            fSensorAlarm1st(dr.Item("Sensor No") - 1) = dr.Item("1st Alarm")
                        Case Else
                            fSensorAlarm1st(dr.Item("Sensor No") - 1) = -1
                    End Select
                End If
            Next
            ' The first-alarm values use the same mapping, null handling and slot update as the
            ' second-alarm pass above.
            i = dev.FirstAlarmWrite(fSensorAlarm1st)
            If i <> 0 Then
                Return -1
            End If
            If bModDev = False Then
                For iBitNum = 0 To fSensorAlarm1st.GetUpperBound(0)
                    sSQL = "UPDATE T_SENSOR"
                    sSQL &= " SET ALARM1 = " & CType(fSensorAlarm1st(iBitNum), String) & ""
                    sSQL &= " WHERE ID = " & CType(m_ID, String)
                    sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                    sSQL &= " AND SENSOR_NO = " & CType(iBitNum + 1, String)
                    cnSQL.ExecuteSql(sSQL)
                Next
            End If

            ''Sensor Alarm Setting
            For Each dr In m_DtbSensorSetting.Rows
                If dr.Item("SensorFullName") <> "---" _
                    AndAlso dr.Item("Sensor No") > -1 Then
                    Select Case dr.Item("TWA Alarm") Is DBNull.Value
                        Case False
                            fSensorAlarm1st(dr.Item("Sensor No") - 1) = dr.Item("TWA Alarm")
                        Case Else
                            fSensorAlarm1st(dr.Item("Sensor No") - 1) = -1
                    End Select
                End If
            Next
            ' TWA values come from the "TWA Alarm" column, with -1 for a null cell.
            i = dev.TWAAlarmWrite(fSensorAlarm1st)
            If i <> 0 Then
                Return -1
            End If
            If bModDev = False Then
                For iBitNum = 0 To fSensorAlarm1st.GetUpperBound(0)
                    sSQL = "UPDATE T_SENSOR"
                    sSQL &= " SET TWA = " & CType(fSensorAlarm1st(iBitNum), String) & ""
                    sSQL &= " WHERE ID = " & CType(m_ID, String)
                    sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                    sSQL &= " AND SENSOR_NO = " & CType(iBitNum + 1, String)
                    cnSQL.ExecuteSql(sSQL)
                Next
            End If

            'Sensor Alarm Setting
            For Each dr In m_DtbSensorSetting.Rows
                If dr.Item("SensorFullName") <> "---" _
                    AndAlso dr.Item("Sensor No") > -1 Then
                    Select Case dr.Item("STEL Alarm") Is DBNull.Value
                        Case False
                            fSensorAlarm1st(dr.Item("Sensor No") - 1) = dr.Item("STEL Alarm")
                        Case Else
                            fSensorAlarm1st(dr.Item("Sensor No") - 1) = -1
                    End Select
                End If
            Next
            ' STEL values come from the "STEL Alarm" column and go to the STEL column of each
            ' sensor row.
            i = dev.STELAlarmWrite(fSensorAlarm1st)
            If i <> 0 Then
                Return -1
            End If
            If bModDev = False Then
                For iBitNum = 0 To fSensorAlarm1st.GetUpperBound(0)
                    sSQL = "UPDATE T_SENSOR"
                    sSQL &= " SET STEL = " & CType(fSensorAlarm1st(iBitNum), String) & ""
                    sSQL &= " WHERE ID = " & CType(m_ID, String)
                    sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                    sSQL &= " AND SENSOR_NO = " & CType(iBitNum + 1, String)
                    cnSQL.ExecuteSql(sSQL)
                Next
            End If

            ''Sensor Alarm Setting
            For Each dr In m_DtbSensorSetting.Rows
                If dr.Item("SensorFullName") <> "---" _
                    AndAlso dr.Item("Sensor No") > -1 Then
                    Select Case dr.Item("Concentration") Is DBNull.Value
                        Case False
                            fSensorAlarm1st(dr.Item("Sensor No") - 1) = dr.Item("Concentration")
                        Case Else
                            fSensorAlarm1st(dr.Item("Sensor No") - 1) = -1
                    End Select
                End If
            Next
            ' The concentration pass sends its array through AutoCALDensityWrite and stores it in
            ' the CONCENTRATION column.
            i = dev.AutoCALDensityWrite(fSensorAlarm1st)
            If i <> 0 Then
                Return -1
            End If
            If bModDev = False Then
                For iBitNum = 0 To fSensorAlarm1st.GetUpperBound(0)
                    sSQL = "UPDATE T_SENSOR"
                    sSQL &= " SET CONCENTRATION = " & CType(fSensorAlarm1st(iBitNum), String) & ""
                    sSQL &= " WHERE ID = " & CType(m_ID, String)
                    sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                    sSQL &= " AND SENSOR_NO = " & CType(iBitNum + 1, String)
                    cnSQL.ExecuteSql(sSQL)
                Next

            End If

            ' Zero chase flags come from the rows' "Zero Chase" column collected at the start, and
            ' are written only for this model. Slots without a defined row send the False set by
            ' the initial fill.
            If dev.Model = "GX-2003" Then
                'Write ZeroChase
                i = dev.ZeroChaseWrite(bSensorZeroChase)
                If i <> 0 Then
                    Return -1
                End If
                If bModDev = False Then
                    ' fSensorAlarm1st and bSensorZeroChase are both sized from SensorCmdCount, so
                    ' the alarm array's upper bound covers every zero chase slot.
                    For iBitNum = 0 To fSensorAlarm1st.GetUpperBound(0)
                        sSQL = "UPDATE T_SENSOR"
                        sSQL &= " SET ZERO_CHASE = " & CType(bSensorZeroChase(iBitNum), String) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                        sSQL &= " AND SENSOR_NO = " & CType(iBitNum + 1, String)
                        cnSQL.ExecuteSql(sSQL)
                    Next
                End If
            End If

            If dev.Model = "GX-2003" _
                Or dev.Model = "GX-2009" Then
                'Read Zero and Gas Calibration
                i = dev.ZeroCalibrationRead()
                ' Zero and gas calibration values are read from the device, not written. They are
                ' copied into CAL_ZERO_VAL and CAL_FACTOR_VAL of the new sensor rows, with each
                ' loop bound taken from the array the device returned.
                If i <> 0 Then
                    Return -1
                End If
                If bModDev = False Then
                    For iBitNum = 0 To dev.ZeroCalibration.Read.SensorValue.GetUpperBound(0)
                        sSQL = "UPDATE T_SENSOR"
                        sSQL &= " SET CAL_ZERO_VAL = " & dev.ZeroCalibration.Read.SensorValue(iBitNum) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                        sSQL &= " AND SENSOR_NO = " & CType(iBitNum + 1, String)
                        cnSQL.ExecuteSql(sSQL)
                    Next
                End If

                ' A gas calibration read failure returns -1 after the zero values may already have
                ' been stored in the open transaction.
                i = dev.GasCalibrationRead()
                If i <> 0 Then
                    Return -1
                End If
                If bModDev = False Then
                    For iBitNum = 0 To dev.GasCalibration.Read.SensorValue.GetUpperBound(0)
                        sSQL = "UPDATE T_SENSOR"
                        sSQL &= " SET CAL_FACTOR_VAL = " & dev.GasCalibration.Read.SensorValue(iBitNum) & ""
                        sSQL &= " WHERE ID = " & CType(m_ID, String)
                        sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                        sSQL &= " AND SENSOR_NO = " & CType(iBitNum + 1, String)
                        cnSQL.ExecuteSql(sSQL)
                    Next
                End If
            End If

            ' The device clock is read only when a history row exists to receive it. LOAD_DATE
            ' gets the PC's current time and DATE_TIME gets the device's time.
            If bModDev = False Then
                'Setting datetime
                ' ''DateTime
                i = dev.DateTimeRead()
                If i <> 0 Then
                    Return -1
                End If

                sSQL = "UPDATE T_DEVICE"
                sSQL &= " SET LOAD_DATE = " & cnSQL.Val2SqlStr(Now)
                sSQL &= " ,DATE_TIME = " & cnSQL.Val2SqlStr(dev.DateTime.Read)

                sSQL &= " WHERE ID = " & CType(m_ID, String)
                sSQL &= " AND SEND_NO = " & CType(iSerNo, String)

                cnSQL.ExecuteSql(sSQL)

            End If

            ' The serial number from the text box is written after all other settings. In the
            ' rename case, the device therefore keeps its old serial number if any earlier write
            ' fails.
            i = dev.SerialNumberWrite(txtSerialNo.Text)
            If i <> 0 Then
                Return -1
            End If

            ' The main form's DeviceMemoryUpdate is called in both modes once the device holds the
            ' new settings; a nonzero result returns -1.
            i = g_MainForm.DeviceMemoryUpdate(dev)
            If i <> 0 Then
                Return -1
            End If

            ' The cradle index is taken before the branch below because that branch can set dev to
            ' Nothing. CradleChannel is 1-based, while CradleStatus is indexed from 0.
            Dim iCradleNo As Integer
            iCradleNo = dev.CradleChannel - 1

            ' Rename path: a comment log entry is written, and the device is removed by ID from
            ' the station at address 1. dev is then cleared, and through ByRef the caller's
            ' variable becomes Nothing too.
            If bModDev = True Then
                i = InsertCommentLog()
                If i <> 0 Then
                    Return -1
                End If
                g_Stations.ItemFromAddress(1).Devices.RemoveByID(dev.ID)
                dev = Nothing
            Else
                ' Keep path: the new row receives the serial number text, then the transaction is
                ' committed and dev.SendNo is set to the new history number.
                sSQL = "UPDATE T_DEVICE"
                sSQL &= " SET SERIAL_NO = " & cnSQL.Val2SqlStr(txtSerialNo.Text)
                sSQL &= " WHERE ID = " & CType(m_ID, String)
                sSQL &= " AND SEND_NO = " & CType(iSerNo, String)
                cnSQL.ExecuteSql(sSQL)

                'Refresh newest SEND_NO
                cnSQL.CommitTrans()
                dev.SendNo = iSerNo

                ' The gas data is read back from the device so that dev.Sensor labels and the
                ' SensorBitNum mask reflect what the device now holds.
                i = dev.AllGasDataRead()
                If i <> 0 Then
                    Return -1
                End If
                dev.SensorBitNum = 0
                For iBitNum = 0 To dev.SensorCount - 1
                    With dev.AllGasData
                        If .Read.GasName(iBitNum) <> "" Then
                            ' The label is name(unit) without full scale, unlike the full name
                            ' used for matching earlier. An empty name gives an empty label and
                            ' skips the lookup.
                            dev.Sensor(iBitNum) = .Read.GasName(iBitNum) & "(" & .Read.Unit(iBitNum) & ")"
                        Else
                            dev.Sensor(iBitNum) = ""
                        End If
                    End With
                    If dev.Sensor(iBitNum) <> "" Then
                        sSQL = "SELECT ID"
                        sSQL &= " FROM M_SENSOR"

                        With dev.AllGasData
                            ' Single quotes in the name and unit are doubled so they stay inside
                            ' the SQL string literal. The lookup needs name, unit and full scale
                            ' to match one M_SENSOR row.
                            sSQL &= " WHERE SENSOR = '" & .Read.GasName(iBitNum).Replace("'", "''") & "'"
                            sSQL &= " AND UNIT = '" & .Read.Unit(iBitNum).Replace("'", "''") & "'"
                            sSQL &= " AND FULLSCALE = " & CType(.Read.FullScale(iBitNum), String)
                        End With

                        iSensorNo = cnSQL.SelectSqlScalar(sSQL)
                        ' PadRight gives "1" followed by ID−1 zeros; for example, ID 3 gives "100"
                        ' and ID 1 gives "1". The Bin2Dec result is ORed into SensorBitNum so each
                        ' found sensor sets its own flag. An ID of 0 or less adds nothing.
                        If iSensorNo > 0 Then _
                            dev.SensorBitNum = dev.SensorBitNum Or _
                                                g_ClsOther.Bin2Dec("1".PadRight(iSensorNo, "0"c))

                    End If
                Next
                ' The in-memory calibration interval is updated from the form so it matches the
                ' value just written to the device.
                dev.CalInterval = CType(nudCalInterval.Value, Single)
            End If
            ' A cradle marked as failed is set back to normal once the write succeeds, and the
            ' main form's device list is refreshed to show it.
            If g_Stations.ItemFromAddress(1).CradleStatus(iCradleNo) = BaseStation.EnumStatus.STS_FAILURE Then
                g_Stations.ItemFromAddress(1).CradleStatus(iCradleNo) = BaseStation.EnumStatus.STS_NORMAL
                g_MainForm.RefreshDeviceList()
            End If
            ' This point is reached only when every write and read succeeded, in either mode.
            g_MainForm.WriteLogList(2, "Write to " & txtSerialNo.Text & " end")
            Return 0
        Finally
            ' Runs on every exit, including early returns and uncaught exceptions, and closes the
            ' connection. The only commit is the one in the keep branch above.
            If Not cnSQL Is Nothing Then cnSQL.Disconnect()
        End Try

    End Function
#End Region

End Class
