' Loads one detector record and its sensors from the database into the device form, and then lets
' the form be switched into edit mode or open the log viewer. ReloadDevice stores the record ID in
' m_ID and calls RefreshDevice. RefreshDevice reads the Q_DEVICE row, then the newest non-empty
' memo from T_DEVICE, then the Q_SENSOR rows joined with Q_CALLOG into m_DtbSensorSetting, and it
' shows or limits controls according to the model text. RefreshDevice also sets m_IsBumpVer, which
' ToEditMode reads, so ToEditMode gives the right result only after a load. btnViewLogs_Click
' opens a frmLog owned by g_MainForm for the shown serial number, or reuses one that is already
' open.
#Region " Imports statement "

Imports System.Data.OleDb
Imports CalibrationStation.General


#End Region

Partial Public Class frmDevice
    Inherits System.Windows.Forms.Form


#Region "Method　Support"
    ''' <summary>
    ''' Fills the header, parameter and option controls and the sensor grid from the record whose ID
    ''' is m_ID, using one connection that the Finally block closes. If an exception is thrown, it
    ''' reaches the caller after the disconnect, and the grid refit and the m_IsModify and
    ''' m_IsModifyComment resets below the Try block do not run.
    ''' </summary>
    Private Sub RefreshDevice()
        Dim Cn As OleDbCon = Nothing
        Try
            Dim IsHc1 As Boolean
            Dim IsHc2 As Boolean
            ' Cleared before any read, so the flag keeps no value from a previous record when a
            ' non-GX-2009 model is loaded.
            m_IsBumpVer = False
            Dim ado As OleDbDataReader
            Dim sql As String
            Cn = New OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)

            'Q_DEVICEクエリから基本パラメータを読み込む
            sql = "SELECT"
            ' The readers below take values by column position (MODEL=0 through
            ' BUMP_AFTER_CAL_TIME=40), so a new column must go at the end of this list or every
            ' later index shifts. HC_PATTERN (6) is selected but not read here.
            sql &= " MODEL, SERIAL_NO, SNO, STATION, USER,"
            sql &= " DATE_TIME, HC_PATTERN, AL_PATTERN, CAL_INTERVAL, SAM_INTERVAL,"
            sql &= " ID_DISP, CAL_LIMIT_DISP, CAL_LIMIT_TYPE, LUNCH_BREAK, ALARM_SILENCE,"
            sql &= " BEEP, LOG_OVERWRITE, BACK_LIGHT_TIME, FLOW_VOLUME, ROM_NO,"
            sql &= " SUM, LOAD_DATE, MEMO, CONTRAST, OPERATOR, CRADLE_ROM_NO, CRADLE_SUM, OXY_ALARM,"
            'GX2009追加タグ
            sql &= " DESTINATION, AUTOZERO, DEMANDZERO, USERPASSWD, PASSWD,"
            sql &= " BUMP_FUNCTION, BUMP_INTERVAL, BUMP_LIMIT_DISP, BUMP_LIMIT_TYPE, BUMP_TIME, BUMP_THRESHOLD, BUMP_AFTER_CAL, BUMP_AFTER_CAL_TIME"
            sql &= " FROM Q_DEVICE"
            sql += " WHERE ID = " & m_ID

            ado = Cn.SelectSql(sql)
            ' Only the first row is read, because the query filters on the ID.
            ado.Read()
            txtHeaderModel.Text = CType(ado.GetValue(0), String)
            txtHeaderSerialNo.Text = CType(ado.GetValue(1), String)
            txtHeaderStationID.Text = CType(ado.GetValue(3), String)
            txtHeaderUserID.Text = CType(ado.GetValue(4), String)
            txtHeaderDateTime.Text = Format(ado.GetValue(5), "G")
            txtHeaderLoadDate.Text = Format(ado.GetValue(21), "G")
            txtHeaderSNO.Text = g_ClsStringHandler.DBNull2NullStr(ado.GetValue(2))

            txtSerialNo.Text = CType(ado.GetValue(1), String)
            txtStationID.Text = CType(ado.GetValue(3), String)
            txtUserID.Text = CType(ado.GetValue(4), String)
            ' The maximum has to be set before Value is assigned, because NumericUpDown rejects a
            ' value above Maximum. For example, an interval of 300 can be loaded only for GX-2009.
            If txtHeaderModel.Text = "GX-2009" Then
                nudCalInterval.Maximum = 365
            Else
                nudCalInterval.Maximum = 255
            End If
            nudCalInterval.Value = g_ClsStringHandler.DBNull2Zero(ado.GetValue(8))
            nudSamInterval.Value = g_ClsStringHandler.DBNull2Zero(ado.GetValue(9))
            txtRomNo.Text = CType(ado.GetValue(19), String)

            Dim str_sum As String = g_ClsStringHandler.DBNull2NullStr(ado.GetValue(20))
            ' A missing checksum and the stored value 65536 both show as "----". Any other value
            ' is converted to a number and shown in hex, so "255" becomes "FF".
            If str_sum = "" Or str_sum = "65536" Then
                txtSUM.Text = "----"
            Else
                txtSUM.Text = Hex(str_sum)
            End If
            txtMemo.Text = g_ClsStringHandler.DBNull2NullStr(ado.GetValue(22))
            txtOperator.Text = g_ClsStringHandler.DBNull2NullStr(ado.GetValue(24))
            txtCradleRomNo.Text = g_ClsStringHandler.DBNull2NullStr(ado.GetValue(25))

            ' The cradle checksum follows the same rule as the main checksum above.
            str_sum = g_ClsStringHandler.DBNull2NullStr(ado.GetValue(26))
            If str_sum = "" Or str_sum = "65536" Then
                txtCradleSUM.Text = "----"
            Else
                txtCradleSUM.Text = Hex(str_sum)
            End If

            Select Case txtHeaderModel.Text
                Case "GX-2001"
                    ' GX-2001 locks the sampling interval by setting both Minimum and Maximum to
                    ' the loaded value and disabling the control.
                    With nudSamInterval
                        .Minimum = nudSamInterval.Value
                        .Maximum = nudSamInterval.Value
                        .Enabled = False
                    End With

                Case "GX-2003"
                    chkAlarmLatching.Checked = CType(ado.GetValue(7), Boolean)

                    ' CAL_LIMIT_TYPE 0, 1 and 2 choose Enable, Disable and None. Any other value
                    ' falls back to Enable.
                    Select Case CType(ado.GetValue(12), Integer)
                        Case 0 'Enable
                            rdoCalLimitTypeEnable.Checked = True
                        Case 1 'Disable
                            rdoCalLimitTypeDisable.Checked = True
                        Case 2
                            rdoCalLimitTypeNone.Checked = True
                        Case Else
                            rdoCalLimitTypeEnable.Checked = True
                    End Select


                    ' These are string comparisons, so they follow numeric order only for
                    ' zero-padded values of the same length. For example, "02100" > "02056" is
                    ' true. The oxygen alarm panel is shown only when both ROM numbers pass.
                    ' Otherwise L-H is forced.
                    If (txtRomNo.Text > "02056") And (txtCradleRomNo.Text > "01991") Then
                        ' OXY_ALARM value 1 selects L-LL. Null (read as zero) or any other value
                        ' selects L-H.
                        If g_ClsStringHandler.DBNull2Zero(ado.GetValue(27)) = 1 Then
                            rdoL_LL.Checked = True
                        Else
                            rdoL_H.Checked = True
                        End If
                        pnlOxyAlarm.Visible = True
                    Else
                        rdoL_H.Checked = True
                        pnlOxyAlarm.Visible = False
                    End If

                    chkCalLimitDisp.Checked = CType(ado.GetValue(11), Boolean)
                    chkIDDisp.Checked = CType(ado.GetValue(10), Boolean)
                    chkLunchBreak.Checked = CType(ado.GetValue(13), Boolean)
                    chkAlarmSilence.Checked = CType(ado.GetValue(14), Boolean)
                    chkBeep.Checked = CType(ado.GetValue(15), Boolean)
                    chkLogOverwirte.Checked = CType(ado.GetValue(16), Boolean)
                    nudLCDContrast.Value = g_ClsStringHandler.DBNull2Zero(ado.GetValue(23))
                    nudBackLightTime.Value = g_ClsStringHandler.DBNull2Zero(ado.GetValue(17))
                    nudFlowVolume.Text = g_ClsStringHandler.DBNull2NullStr(ado.GetValue(18))

                Case "GX-2009"
                    chkAlarmLatching2009.Checked = CType(ado.GetValue(7), Boolean)

                    Select Case CType(ado.GetValue(12), Integer)
                        Case 0 'Enable
                            rdoCalLimitTypeEnable2009.Checked = True
                        Case 1 'Disable
                            rdoCalLimitTypeDisable2009.Checked = True
                        Case 2
                            rdoCalLimitTypeNone2009.Checked = True
                        Case Else
                            rdoCalLimitTypeEnable2009.Checked = True
                    End Select

                    ' For GX-2009 the oxygen alarm choice is always shown, with no ROM number
                    ' check.
                    If g_ClsStringHandler.DBNull2Zero(ado.GetValue(27)) = 1 Then
                        rdoL_LL2009.Checked = True
                    Else
                        rdoL_H2009.Checked = True
                    End If

                    ' A True DESTINATION selects Foreign. Anything else selects Domestic.
                    If ado.GetValue(28) = True Then
                        rdoForeign.Checked = True
                    Else
                        rdoDomestic.Checked = True
                    End If

                    chkCalLimitDisp2009.Checked = CType(ado.GetValue(11), Boolean)
                    chkLogOverwirte2009.Checked = CType(ado.GetValue(16), Boolean)
                    nudBackLightTime2009.Value = g_ClsStringHandler.DBNull2Zero(ado.GetValue(17))
                    chkAutoZero.Checked = CType(ado.GetValue(29), Boolean)
                    chkDemanZero.Checked = CType(ado.GetValue(30), Boolean)
                    ' The password checkbox comes from USERPASSWD (31), and the password text
                    ' comes from PASSWD (32). A null password shows as "0000".
                    chkEnablePasswd.Checked = CType(ado.GetValue(31), Boolean)
                    If ado.GetValue(32) Is DBNull.Value Then
                        txtUserPasswd.Text = "0000"
                    Else
                        txtUserPasswd.Text = CType(ado.GetValue(32), String)
                    End If

                    ' A null BUMP_INTERVAL marks a detector without bump support. m_IsBumpVer
                    ' controls the bump fields, the per-sensor bump lookup, the Last Bump Test
                    ' column and pnlOptionGX2009p2 in ToEditMode. Only GX-2009 sets the flag; for
                    ' other models it stays False, as cleared at the start of this method.
                    If ado.GetValue(34) Is DBNull.Value Then
                        m_IsBumpVer = False
                    Else
                        'Bump Version
                        m_IsBumpVer = True
                        chkBumpFunction.Checked = CType(ado.GetValue(33), Boolean)
                        nudBumpInterval.Value = CType(ado.GetValue(34), Decimal)
                        ' chkBumpRemainder is filled from BUMP_LIMIT_DISP (35).
                        chkBumpRemainder.Checked = CType(ado.GetValue(35), Boolean)
                        ' BUMP_LIMIT_TYPE maps to the radio buttons the same way as
                        ' CAL_LIMIT_TYPE, with unknown values falling back to Enable.
                        Select Case CType(ado.GetValue(36), Integer)
                            Case 0
                                rdoBumpLimitTypeEnable2009.Checked = True
                            Case 1
                                rdoBumpLimitTypeDisable2009.Checked = True
                            Case 2
                                rdoBumpLimitTypeNone2009.Checked = True
                            Case Else
                                rdoBumpLimitTypeEnable2009.Checked = True
                        End Select
                        nudBumpTime.Value = CType(ado.GetValue(37), Decimal)
                        nudBumpThreshold.Value = CType(ado.GetValue(38), Decimal)
                        chkCalAfterBump.Checked = CType(ado.GetValue(39), Boolean)
                        nudCalAfterBump.Value = CType(ado.GetValue(40), Decimal)
                    End If
            End Select
            ' The device reader is closed before the connection is reused for the next query.
            ado.Close()

            Dim lastCal As String = ""
            Dim lastBumpTest As String = ""
            'T_DEVICEからのコメント取得
            sql = "SELECT ID, MEMO, OPERATOR"
            sql += " FROM T_DEVICE "
            ' Only the first row is read, which is the newest non-empty memo by LOAD_DATE. Where
            ' that row has a MEMO or OPERATOR, it replaces the value taken from Q_DEVICE.
            sql += " WHERE SERIAL_NO = " & Cn.Val2SqlStr(txtHeaderSerialNo.Text)
            sql += " AND MEMO <> '' "
            sql += " ORDER BY LOAD_DATE DESC "
            ado = Cn.SelectSql(sql)
            If ado.Read Then
                If ado.GetValue(1) IsNot DBNull.Value Then txtMemo.Text = g_ClsStringHandler.DBNull2NullStr(ado.GetValue(1))
                If ado.GetValue(2) IsNot DBNull.Value Then txtOperator.Text = g_ClsStringHandler.DBNull2NullStr(ado.GetValue(2))
            End If
            ado.Close()

            'コメントが修正されるかを検索するため用いる
            m_OrgMemo = txtMemo.Text

            'Q_SENSORクエリからセンサパラメータを読み込む
            Select Case txtHeaderModel.Text
                ' Input lengths are set per model: GX-2001 uses 10/10/6, GX-2003 uses 12/10/10 and
                ' GX-2009 uses 20/16/16 for serial number, station ID and user ID. A model not
                ' listed here keeps the designer values.
                Case "GX-2001"
                    nudSamInterval.Enabled = False
                    txtRomNo.Enabled = False
                    txtSerialNo.MaxLength = 10
                    txtStationID.MaxLength = 10
                    txtUserID.MaxLength = 6

                Case "GX-2003"
                    grpOptionGX2003.Visible = True
                    txtSerialNo.MaxLength = 12
                    txtStationID.MaxLength = 10
                    txtUserID.MaxLength = 10

                Case "GX-2009"
                    tabOptionGX2009.Visible = True
                    txtSerialNo.MaxLength = 20
                    txtStationID.MaxLength = 16
                    txtUserID.MaxLength = 16

            End Select


            sql = "SELECT"
            sql &= " QS.SENSOR, QS.ALARM1, QS.ALARM2, QS.TWA, QS.STEL,"
            ' ENABLE is the constant -1 for every row. The LEFT JOIN keeps sensors that have no
            ' calibration log, and their LAST_CAL_DATE comes back null. Column positions: name 0,
            ' alarms 1–4, concentration 5, zero and factor 7–8, sensor ID 9, sensor number 10,
            ' unit 11, last calibration 12, full scale 13, digit 14, zero chase 15.
            sql &= " QS.CONCENTRATION, -1 AS ENABLE, QS.CAL_ZERO_VAL, QS.CAL_FACTOR_VAL,"
            sql &= " QS.SENSOR_ID, QS.SENSOR_NO, QS.UNIT, QC.LAST_CAL_DATE, QS.FULLSCALE, QS.DIGIT, QS.ZERO_CHASE, QS.SENSOR_ID"
            sql &= " FROM Q_SENSOR AS QS LEFT JOIN Q_CALLOG AS QC ON (QS.SERIAL_NO = QC.SERIAL_NO) AND (QS.SENSOR_NO = QC.SENSOR_NO)"
            sql += " WHERE QS.ID = " & m_ID
            sql &= " ORDER BY QS.SENSOR_NO"

            ' Rows from a previous load are dropped before the grid is refilled.
            m_DtbSensorSetting.Clear()
            Dim row As DataRow
      Dim i As Short
      Dim copyTo As Short
      Dim NumOfSensor As Short

            ' copyTo is the next sensor number that still needs a row. It starts at 1, and each
            ' sensor read moves it one past that sensor's number.
            copyTo = 1
            ado = Cn.SelectSql(sql)
            Do While ado.Read
                ' センサーが抜けている場合は、空行を作成する。
                For i = copyTo To CType(ado.GetValue(10) - 1, Short)
                    row = m_DtbSensorSetting.NewRow
                    row("SensorFullName") = "---"
                    row("Zero Chase") = False
                    row("Sensor No") = i
                    m_DtbSensorSetting.Rows.Add(row)
                Next
                row = m_DtbSensorSetting.NewRow
                row("Sensor") = ado.GetValue(0)
                row("Unit") = ado.GetValue(11)

                'ここでSensorFullName
                row("SensorFullName") = ado.GetValue(0) & "(" & g_ClsOther.DigitToFormat(CType(ado.GetValue(13), Single), CType(ado.GetValue(14), Single)) & ado.GetValue(11) & ")"

                ' A stored -1 means no value, so the cell gets DBNull. Other values are formatted
                ' with the sensor's DIGIT setting.
                If ado.GetValue(1) = -1 Then
                    row("1st Alarm") = DBNull.Value
                Else
                    row("1st Alarm") = g_ClsOther.DigitToFormat(CType(ado.GetValue(1), Single), CType(ado.GetValue(14), Single))
                End If
                If ado.GetValue(2) = -1 Then
                    row("2nd Alarm") = DBNull.Value
                Else
                    row("2nd Alarm") = g_ClsOther.DigitToFormat(CType(ado.GetValue(2), Single), CType(ado.GetValue(14), Single))
                End If
                If ado.GetValue(3) = -1 Then
                    row("TWA Alarm") = DBNull.Value
                Else
                    row("TWA Alarm") = g_ClsOther.DigitToFormat(CType(ado.GetValue(3), Single), CType(ado.GetValue(14), Single))
                End If
                If ado.GetValue(4) = -1 Then
                    row("STEL Alarm") = DBNull.Value
                Else
                    row("STEL Alarm") = g_ClsOther.DigitToFormat(CType(ado.GetValue(4), Single), CType(ado.GetValue(14), Single))
                End If
                If ado.GetValue(5) = -1 Then
                    row("Concentration") = DBNull.Value
                Else
                    row("Concentration") = g_ClsOther.DigitToFormat(CType(ado.GetValue(5), Single), CType(ado.GetValue(14), Single))
                End If

                ' isHC results are collected over all sensors. A result of 1 sets IsHc1, a result
                ' of 2 sets IsHc2, and any other value sets neither. Both flags are used later to
                ' choose the GX-2003 HC pattern.
                Dim hcResult As Short = g_ClsConvertUnit.isHC(CType(ado.GetValue(0), String), CType(ado.GetValue(11), String))
                If hcResult = 1 Then
                    IsHc1 = True
                ElseIf hcResult = 2 Then
                    IsHc2 = True
                End If

                row("Cal Zero Val") = ado.GetValue(7)
                row("Cal Factor Val") = ado.GetValue(8)
                row("Sensor ID") = ado.GetValue(9)
                row("Sensor No") = ado.GetValue(10)

                lastCal = g_ClsStringHandler.DBNull2NullStr(ado.GetValue(12))
                ' A null calibration date from the LEFT JOIN leaves the cell empty rather than
                ' being formatted as a date.
                If lastCal = "" Then
                    row("Last Calibration") = ""
                Else
                    row("Last Calibration") = Format(CType(lastCal, Date), "G")
                End If

                row("FullScale") = ado.GetValue(13)
                row("Digit") = ado.GetValue(14)
                row("Zero Chase") = ado.GetValue(15)

                ' The lookup runs only when the device row had a BUMP_INTERVAL. Otherwise, each
                ' sensor read sets the Last Bump Test column width to 0, which hides the column.
                If m_IsBumpVer Then
                    'BumpRecordの取得
                    sql = "SELECT"
                    sql += " TEST_DATE"
                    sql += " FROM T_TESTLOG"
                    sql += " WHERE TEST_NO = 0 "
                    sql += " AND SERIAL_NO = " + Cn.Val2SqlStr(txtSerialNo.Text)
                    sql += " AND SENSOR_NO = " + Cn.Val2SqlStr(ado.GetValue(10))
                    sql += " ORDER BY TEST_DATE"

                    Dim cnt As OleDbDataReader = Cn.SelectSql(sql)
                    ' The records are sorted ascending by TEST_DATE, and every read overwrites the
                    ' cell, so the cell ends up holding the newest test date. With no records, the
                    ' cell stays empty.
                    Do While cnt.Read
                        row("Last Bump Test") = Format(CType(cnt.GetValue(0), DateTime), "G")
                    Loop
                    cnt.Close()
                Else
                    dgdSensorSetting.TableStyles(0).GridColumnStyles("Last Bump Test").Width = 0
                End If
                m_DtbSensorSetting.Rows.Add(row)
                copyTo = CType(ado.GetValue(10) + 1, Short)
            Loop
            ado.Close()

            ' ２００３は５センサー、２００１、２００９は４センサー
            If txtHeaderModel.Text = "GX-2001" Or txtHeaderModel.Text = "GX-2009" Then
                NumOfSensor = 4
            Else
                NumOfSensor = 5
            End If
            ' センサーが抜けている場合は、空行を作成する。
            For i = copyTo To NumOfSensor
                row = m_DtbSensorSetting.NewRow
                row("SensorFullName") = "---"
                row("Zero Chase") = False
                row("Sensor No") = i
                m_DtbSensorSetting.Rows.Add(row)
            Next

            If txtHeaderModel.Text = "GX-2003" Then
                ''''''''''''''''''''''''
                'HCパターン設定
                ''''''''''''''''''''''''
                m_DoNotExec = True

                ' If both kinds appear, the pattern is Auto. If only one appears, its own pattern
                ' is chosen. If neither appears, all three radio buttons are cleared and the panel
                ' is disabled. m_DoNotExec is True only while these checked states are set here.
                If IsHc1 And IsHc2 Then
                    rdoHCPatternAuto.Checked = True
                    pnlHCPattern.Enabled = True
                ElseIf IsHc1 Then
                    rdoHCPatternLEL.Checked = True
                    pnlHCPattern.Enabled = True
                ElseIf IsHc2 Then
                    rdoHCPatternVOL.Checked = True
                    pnlHCPattern.Enabled = True
                Else
                    rdoHCPatternAuto.Checked = False
                    rdoHCPatternLEL.Checked = False
                    rdoHCPatternVOL.Checked = False
                    pnlHCPattern.Enabled = False
                End If

                m_DoNotExec = False
                ''''''''''''''''''
            End If

        Finally
            If Not (Cn Is Nothing) Then
                Cn.Disconnect()
            End If
        End Try

        'DataGrid更新
        m_DtbSensorSetting.AcceptChanges()
        ' AcceptChanges runs first so that the loaded rows count as unchanged. After the column
        ' widths are refit, both modified flags are cleared so that the freshly loaded state
        ' counts as unedited.
        Using gr As Graphics = Me.CreateGraphics
            g_ClsOther.FitWidth(gr, dgdSensorSetting, m_DvwSensorSetting)
        End Using
        m_IsModify = False
        m_IsModifyComment = False
    End Sub

    ''' <summary>
    ''' 初期表示
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReloadDevice(ByVal id As Integer)
        ' m_ID has to be set before the refresh, because both the device query and the sensor
        ' query filter on it.
        m_ID = id
        RefreshDevice()
    End Sub


    ''' <summary>
    ''' Editモードに切り替える
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ToEditMode()


        ' Each permission flag unlocks only its own group of controls. The second GX-2009 option
        ' panel also needs m_IsBumpVer, which comes from the last RefreshDevice call.
        If g_Setting.CanDeviceParameterSetting Then
            pnlParameterSetting1.Enabled = True
            pnlParameterSetting2.Enabled = True
            grpOptionGX2003.Enabled = True
            pnlOptionGX2009p1.Enabled = True
            If m_IsBumpVer Then pnlOptionGX2009p2.Enabled = True
            txtMemo.ReadOnly = False
        End If
        If g_Setting.CanDeviceSensorSetting Then
            dgdSensorSetting.TableStyles(0).ReadOnly = False
            btnLoadFactoryDefaults.Enabled = True
            btnLoadUserDefaults.Enabled = True
        End If
        If g_Setting.CanDeviceSensorChoice Then
            ' Choosing a sensor is controlled separately from editing sensor values, so only the
            ' SensorFullName column is made editable here.
            dgdSensorSetting.TableStyles(0).GridColumnStyles("SensorFullName").ReadOnly = False
        End If
        If g_Setting.VisibleManagementCode Then
            pnlROM.Visible = True
        End If
        pnlMente.Visible = True
        pnlMente2009.Visible = True
        btnOK.Enabled = True
    End Sub




#End Region


    Private Sub btnViewLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewLogs.Click
        Try
            Dim flg As Boolean = False
            Dim frm As frmLog = Nothing
            Dim forms() As Form
            Dim i As Integer

            forms = g_MainForm.OwnedForms

            ' GetUpperBound returns -1 for an empty array, so the loop is skipped. After Exit For,
            ' i still holds the index of the frmLog that was found, and the Else branch uses that
            ' index.
            For i = 0 To forms.GetUpperBound(0)
                If TypeOf forms(i) Is frmLog Then
                    flg = True
                    Exit For
                End If
            Next

            If Not flg Then
                ' A new log form is shown before SelectDevice is called with False. An existing
                ' form, in the branch below, is called with True and then reinitialised for this
                ' serial number.
                frm = New frmLog(frmLog.enumWhereFrom.DEVICE, txtHeaderSerialNo.Text)
                g_MainForm.AddOwnedForm(frm)
                frm.Show()
                frm.SelectDevice(txtHeaderSerialNo.Text, False)
            Else
                frm = CType(forms(i), frmLog)
                frm.whereFrom = frmLog.enumWhereFrom.DEVICE
                frm.SelectDevice(txtHeaderSerialNo.Text, True)
                frm.SerialNo = txtHeaderSerialNo.Text
                frm.initialView()
                frm.Visible = True
                ' A minimized log form is restored. Otherwise it is brought to the front.
                If frm.WindowState = FormWindowState.Minimized Then
                    frm.WindowState = FormWindowState.Normal
                Else
                    frm.Activate()
                End If
            End If
        Catch ex As Exception
            ' Any error is written to the application log and reported with a generic message. The
            ' exception is not rethrown.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            Dim message As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
