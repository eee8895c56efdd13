' Moves device records between the station's Access databases and fills the parameter tab of the
' configuration form. Export first copies alarm definitions from the system database into a new
' log database, then copies each device table's rows for the chosen serial numbers, along with
' their trend data files. Removal deletes the same rows in one transaction and then deletes trend
' files. The device list is rebuilt from a joined query. The parameter tab is filled from
' m_SettingForInput by PrepareParam and written back by Param_Changed; m_DoNotExec2 blocks the
' write-back while it is True, and PrepareParam clears it after filling.
Imports System.Data.OleDb
Imports System.IO
Imports CalibrationStation.General
Imports Microsoft.Win32

Partial Public Class frmConfig
    Inherits Form

#Region "Methods"
#Region "DataTransfer"
#Region "Export To MDB"
    ''' <summary>
    ''' serialNoStr is placed unchanged inside every IN (...) clause, so it must already be a
    ''' comma-separated SQL list, for example "'A1','B2'". g_ClsOther.Resorce2File is called with
    ''' the embedded resource name and fileName before any connection to fileName opens. The inserts
    ''' below expect M_SENSOR and the seven T_ tables to exist in fileName at that point.
    ''' </summary>
    Private Sub ExportDataToMDB(ByVal serialNoStr As String, ByVal fileName As String)
        Dim targetMDBConn As OleDbCon
        Dim logMDBConn As OleDbCon = Nothing

        g_ClsOther.Resorce2File("CalibrationStation.CStationLogOrg.mdb", fileName)
        Dim sysMDBConn As OleDbCon = Nothing
        Try
            ' Copies the alarm definition rows with ID 5 or below into M_SENSOR of the new file.
            ' The nested Try blocks disconnect both connections whether or not an insert fails.
            sysMDBConn = New OleDbCon(g_SysDataLocation, "<db-password>", 1000, 10)
            Dim strSql1 As String
            strSql1 = "SELECT"
            strSql1 &= " ID, SENSOR, FULLSCALE, DIGIT, UNIT"
            strSql1 &= " FROM M_ALARMDEF"
            strSql1 &= " WHERE ID <= 5"

            Dim datReader1 As OleDbDataReader
            datReader1 = sysMDBConn.SelectSql(strSql1)
            Try
                logMDBConn = New OleDbCon(fileName, "<db-password>", 1000, 10)
                Do While datReader1.Read
                    strSql1 = "INSERT INTO M_SENSOR"
                    strSql1 &= " (ID, SENSOR, FULLSCALE, DIGIT, UNIT)"
                    strSql1 &= " VALUES ("
                    ' Val2SqlStr renders each value as SQL literal text. The five values must keep
                    ' the order of the column list above, ID through UNIT.
                    strSql1 &= " " & logMDBConn.Val2SqlStr(datReader1.GetValue(0))
                    strSql1 &= " ," & logMDBConn.Val2SqlStr(datReader1.GetValue(1))
                    strSql1 &= " ," & logMDBConn.Val2SqlStr(datReader1.GetValue(2))
                    strSql1 &= " ," & logMDBConn.Val2SqlStr(datReader1.GetValue(3))
                    strSql1 &= " ," & logMDBConn.Val2SqlStr(datReader1.GetValue(4))
                    strSql1 &= ")"

                    logMDBConn.ExecuteSql(strSql1)
                Loop
            Finally
                If Not logMDBConn Is Nothing Then
                    logMDBConn.Disconnect()
                End If
            End Try
        Finally
            If Not sysMDBConn Is Nothing Then
                sysMDBConn.Disconnect()
            End If
        End Try

        ' The second phase opens fresh connections: the new file as target and
        ' g_Setting.DataLocation as source. Seven tables are copied in turn, from T_DEVICE through
        ' T_EVENTLOG. One datReader variable is reused for all of them; DataReaderToOleDb closes
        ' each reader before the next SelectSql replaces it.
        targetMDBConn = Nothing
        Dim sourceMDBConn As OleDbCon = Nothing
        Try
            targetMDBConn = New OleDbCon(fileName, "<db-password>", 1000, 10)
            sourceMDBConn = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
            Dim strSql As String
            strSql = "SELECT"
            strSql &= " TD.ID, TD.SEND_NO, TD.MODEL, TD.SERIAL_NO, TD.SNO,"
            strSql &= " TD.STATION, TD.USER, TD.DATE_TIME, TD.HC_PATTERN, TD.AL_PATTERN,"
            strSql &= " TD.CAL_INTERVAL, TD.SAM_INTERVAL, TD.ID_DISP, TD.CAL_LIMIT_DISP, TD.CAL_LIMIT_TYPE,"
            strSql &= " TD.LUNCH_BREAK, TD.ALARM_SILENCE, TD.BEEP, TD.LOG_OVERWRITE, TD.CONTRAST, TD.BACK_LIGHT_TIME,"
            strSql &= " TD.FLOW_VOLUME, TD.ROM_NO, TD.SUM, TD.LOAD_DATE, TD.MEMO, TD.OPERATOR,"
            strSql &= " TD.CRADLE, TD.CRADLE_ROM_NO, TD.CRADLE_SUM, TD.OXY_ALARM,"
            strSql &= " TD.DESTINATION, TD.AUTOZERO, TD.DEMANDZERO, TD.USERPASSWD, TD.PASSWD"
            strSql &= " FROM"
            strSql &= " T_DEVICE AS TD"
            strSql &= " WHERE"
            strSql &= " TD.SERIAL_NO IN (" & serialNoStr & ")"
            ' The ORDER BY only fixes the order in which rows are inserted into the target.
            strSql &= " ORDER BY TD.ID, TD.SEND_NO"

            Dim datReader As OleDbDataReader
            datReader = sourceMDBConn.SelectSql(strSql)
            '返り値の読み込み
            DataReaderToOleDb("T_DEVICE", datReader, targetMDBConn)

            strSql = "SELECT"
            strSql &= " TS.ID, TS.SEND_NO, TS.SERIAL_NO, TS.SENSOR_NO, TS.SENSOR_ID,"
            strSql &= " TS.ENABLE, TS.ALARM1, TS.ALARM2, TS.TWA, TS.STEL,"
            strSql &= " TS.CONCENTRATION, TS.CAL_ZERO_VAL, TS.CAL_FACTOR_VAL, TS.ZERO_CHASE"
            strSql &= " FROM"
            strSql &= " T_SENSOR AS TS"
            strSql &= " WHERE"
            strSql &= " TS.SERIAL_NO IN (" & serialNoStr & ")"
            strSql &= " ORDER BY TS.ID, TS.SEND_NO, TS.SENSOR_NO"

            datReader = sourceMDBConn.SelectSql(strSql)
            '返り値の読み込み
            DataReaderToOleDb("T_SENSOR", datReader, targetMDBConn)

            strSql = "SELECT"
            strSql &= " TC.ID, TC.SERIAL_NO, TC.SENSOR_NO, TC.CAL_NO, TC.CAL_DATE,"
            strSql &= " TC.BEFORE_CAL, TC.AFTER_CAL, TC.JUDGE, TC.SEND_NO"
            strSql &= " FROM"
            strSql &= " T_CALLOG AS TC"
            strSql &= " WHERE"
            strSql &= " TC.SERIAL_NO IN (" & serialNoStr & ")"
            strSql &= " ORDER BY TC.ID, TC.SENSOR_NO"

            datReader = sourceMDBConn.SelectSql(strSql)
            '返り値の読み込み
            DataReaderToOleDb("T_CALLOG", datReader, targetMDBConn)

            strSql = "SELECT"
            strSql &= " TT.ID, TT.SERIAL_NO, TT.SENSOR_NO, TT.TEST_NO, TT.TEST_DATE,"
            strSql &= " TT.TEST_RESULT, TT.CONCENTRATION, TT.JUDGE, TT.SEND_NO, TT.THRESHOLD, TT.OPEN_TIME"
            strSql &= " FROM"
            strSql &= " T_TESTLOG AS TT"
            strSql &= " WHERE"
            strSql &= " TT.SERIAL_NO IN (" & serialNoStr & ")"
            strSql &= " ORDER BY TT.ID, TT.SENSOR_NO"

            datReader = sourceMDBConn.SelectSql(strSql)
            '返り値の読み込み
            DataReaderToOleDb("T_TESTLOG", datReader, targetMDBConn)

            strSql = "SELECT"
            strSql &= " TH.ID, TH.SERIAL_NO, TH.SENSOR_NO, TH.SAM_ID, TH.SCALE,"
            strSql &= " TH.DEGIT, TH.SAM_INTERVAL, TH.SAM_COUNT, TH.TYPE, TH.SAM_DATE,"
            strSql &= " TH.AVGVAL, TH.MINVAL, TH.MAXVAL, TH.MINDATE, TH.MAXDATE, TH.LOAD_DATE,"
            strSql &= " TH.STATION, TH.USER, TH.SAM_CLOSE, TH.ALARM1, TH.ALARM2, TH.TWA, TH.STEL, TH.LUNCH_BREAK, TH.FOLDER"
            strSql &= " FROM"
            strSql &= " T_LOG_HEAD AS TH"
            strSql &= " WHERE"
            strSql &= " TH.SERIAL_NO IN (" & serialNoStr & ")"
            strSql &= " ORDER BY TH.ID, TH.SENSOR_NO"

            datReader = sourceMDBConn.SelectSql(strSql)
            '返り値の読み込み
            DataReaderToOleDb("T_LOG_HEAD", datReader, targetMDBConn)

            strSql = "SELECT"
            strSql &= " TL.ID, TL.SERIAL_NO, TL.SENSOR_NO, TL.SAM_ID, TL.SAMPLE_NO,"
            strSql &= " TL.SAM_DATE, TL.VAL, TL.STATE_EVENT, TL.STATE_CAL"
            strSql &= " FROM"
            strSql &= " T_LOG AS TL"
            strSql &= " WHERE"
            strSql &= " TL.SERIAL_NO IN (" & serialNoStr & ")"
            strSql &= " ORDER BY TL.ID, TL.SENSOR_NO"

            datReader = sourceMDBConn.SelectSql(strSql)
            '返り値の読み込み
            DataReaderToOleDb("T_LOG", datReader, targetMDBConn)

            strSql = "SELECT"
            strSql &= " TE.ID, TE.SERIAL_NO, TE.SENSOR_NO, TE.EVENT_NO, TE.EVENT_DATE,"
            strSql &= " TE.EVENT_ID, TE.TYPE, TE.SAM_ID"
            strSql &= " FROM"
            strSql &= " T_EVENTLOG AS TE"
            strSql &= " WHERE"
            strSql &= " TE.SERIAL_NO IN (" & serialNoStr & ")"
            strSql &= " ORDER BY TE.ID, TE.SENSOR_NO"

            datReader = sourceMDBConn.SelectSql(strSql)
            '返り値の読み込み
            DataReaderToOleDb("T_EVENTLOG", datReader, targetMDBConn)

            ' Trend files are copied only when at least one header row for these serials has a
            ' FOLDER. Each trend folder sits beside its database. Its name is GetMainFileName of
            ' the database path with "_Trend" appended.
            If sourceMDBConn.SelectSqlScalar("SELECT count(*) FROM T_LOG_HEAD WHERE SERIAL_NO IN (" & serialNoStr & ") AND FOLDER IS NOT NULL") > 0 Then
                Dim orgTrendFolder As String
                orgTrendFolder = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend"
                Dim newTrendFolder As String
                newTrendFolder = g_ClsStringHandler.GetMainFileName(fileName) & "_Trend"

                If Not IO.Directory.Exists(newTrendFolder) Then
                    IO.Directory.CreateDirectory(newTrendFolder)
                End If

                Dim orgTrendFiles As OleDbDataReader
                ' Takes each distinct FOLDER/SAM_ID pair and makes the matching subfolder in the
                ' new trend folder. The <SAM_ID>.Dat file is copied only when it exists in the
                ' source. For example, FOLDER "F1" with SAM_ID 7 copies F1\7.Dat from the old
                ' trend folder to the same place in the new one.
                orgTrendFiles = sourceMDBConn.SelectSql("SELECT DISTINCT FOLDER, SAM_ID FROM T_LOG_HEAD WHERE SERIAL_NO IN (" & serialNoStr & ")")
                Do While orgTrendFiles.Read
                    If Not IO.Directory.Exists(newTrendFolder & "\" & orgTrendFiles.GetValue(0)) Then
                        IO.Directory.CreateDirectory(newTrendFolder & "\" & orgTrendFiles.GetValue(0))
                    End If
                    ' Dir returns "" when nothing matches the path, so a missing data file is
                    ' skipped without error.
                    If Dir(orgTrendFolder & "\" & orgTrendFiles.GetValue(0) & "\" & orgTrendFiles.GetValue(1) & ".Dat") <> "" Then
                        FileCopy(orgTrendFolder & "\" & orgTrendFiles.GetValue(0) & "\" & orgTrendFiles.GetValue(1) & ".Dat", newTrendFolder & "\" & orgTrendFiles.GetValue(0) & "\" & orgTrendFiles.GetValue(1) & ".Dat")
                    End If
                Loop

                orgTrendFiles.Close()
            End If

        Finally
            ' Both connections are released here even when a copy step throws; the target is
            ' disconnected first.
            If Not targetMDBConn Is Nothing Then
                targetMDBConn.Disconnect()
            End If
            If Not sourceMDBConn Is Nothing Then
                sourceMDBConn.Disconnect()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds one INSERT per reader row and writes it to className on dstOleDB. The column list
    ''' comes from the reader's own field names, wrapped in brackets, so the target table must have
    ''' columns with the same names. For example, fields ID and SERIAL_NO with values 1 and 'X' give
    ''' "INSERT INTO T_LOG ( [ID], [SERIAL_NO]) VALUES ( 1, 'X')", with the second value as
    ''' Val2SqlStr renders it. An empty reader inserts nothing and is just closed.
    ''' </summary>
    Private Sub DataReaderToOleDb(ByVal className As String, ByVal datReader As OleDbDataReader, ByVal dstOleDB As OleDbCon)
        Dim strSql As String
        Dim i As Int32
        Dim delimiter As String

        Do While datReader.Read
            strSql = "INSERT INTO " & className
            strSql &= " ("
            ' delimiter is "" before the first column and "," after it, so the list never starts
            ' with a comma. The same pattern is repeated for the values.
            delimiter = ""
            For i = 0 To datReader.FieldCount - 1
                strSql &= delimiter
                strSql &= " [" & datReader.GetName(i) & "]"
                delimiter = ","
            Next

            strSql &= ")"
            strSql &= " VALUES ("
            delimiter = ""
            For i = 0 To datReader.FieldCount - 1
                strSql &= delimiter
                strSql &= " " & dstOleDB.Val2SqlStr(datReader.GetValue(i))
                delimiter = ","
            Next

            strSql &= ")"
            dstOleDB.ExecuteSql(strSql)
        Loop
        ' The reader is closed here only when every insert succeeded; an exception from ExecuteSql
        ' leaves this line unreached.
        datReader.Close()
    End Sub

#End Region
    ''' <summary>
    ''' Deletes every row for the given serials from seven tables in a single transaction on the
    ''' main data file. After the commit it deletes the trend files collected from the header rows.
    ''' Any failure is logged and raised again to the caller.
    ''' </summary>
    Private Sub RemoveDevice(ByVal serialNoStr As String)
        Dim trendFolder() As String
        Dim targetMDBConn As OleDbCon = Nothing
        trendFolder = Nothing
        Dim sqlStr As String
        ' committed keeps a failure during file deletion, which happens after CommitTrans, from
        ' calling RollbackTrans on a transaction that is already committed.
        Dim committed As Boolean = False

        Try
            targetMDBConn = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
            targetMDBConn.BeginTrans()

            Try
                sqlStr = "DELETE"
                sqlStr &= " FROM T_DEVICE"
                sqlStr &= " WHERE SERIAL_NO IN (" & serialNoStr & ")"
                targetMDBConn.ExecuteSql(sqlStr)

                sqlStr = "DELETE"
                sqlStr &= " FROM T_SENSOR"
                sqlStr &= " WHERE SERIAL_NO IN (" & serialNoStr & ")"
                targetMDBConn.ExecuteSql(sqlStr)

                sqlStr = "DELETE"
                sqlStr &= " FROM T_CALLOG"
                sqlStr &= " WHERE SERIAL_NO IN (" & serialNoStr & ")"
                targetMDBConn.ExecuteSql(sqlStr)

                sqlStr = "DELETE"
                sqlStr &= " FROM T_TESTLOG"
                sqlStr &= " WHERE SERIAL_NO IN (" & serialNoStr & ")"
                targetMDBConn.ExecuteSql(sqlStr)

                sqlStr = "DELETE"
                sqlStr &= " FROM T_LOG_HEAD"
                sqlStr &= " WHERE SERIAL_NO IN (" & serialNoStr & ")"

                ' getTrendFolder receives the header DELETE text and trendFolder while the header
                ' rows still exist, before the ExecuteSql below removes them. trendFolder starts
                ' as Nothing, and the file loop after the commit walks whatever it holds then.
                getTrendFolder(targetMDBConn, sqlStr, trendFolder)

                targetMDBConn.ExecuteSql(sqlStr)

                sqlStr = "DELETE"
                sqlStr &= " FROM T_LOG"
                sqlStr &= " WHERE SERIAL_NO IN (" & serialNoStr & ")"
                targetMDBConn.ExecuteSql(sqlStr)

                sqlStr = "DELETE"
                sqlStr &= " FROM T_EVENTLOG"
                sqlStr &= " WHERE SERIAL_NO IN (" & serialNoStr & ")"
                targetMDBConn.ExecuteSql(sqlStr)

                targetMDBConn.CommitTrans()
                committed = True

                ' Files are deleted only after the database commit succeeds, so a failed delete
                ' statement leaves every file in place. Each array entry is used as a file path,
                ' and entries that no longer exist are skipped through the Dir check.
                If Not trendFolder Is Nothing Then
                    Dim i As Integer
                    For i = 0 To trendFolder.GetUpperBound(0)
                        If Dir(trendFolder(i)) <> "" Then
                            Kill(trendFolder(i))
                        End If
                    Next
                End If
            Catch ex As Exception
                ' The error is logged with its stack trace before any rollback and then raised
                ' again to the caller.
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
                If Not committed Then
                    targetMDBConn.RollbackTrans()
                End If
                Throw ex
            End Try
        Finally
            If Not targetMDBConn Is Nothing Then
                targetMDBConn.Disconnect()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds lvwDevice from Q_DEVICE inner-joined with Q_DEVICE2 on ID, so a device appears only
    ''' when its ID is in both. Rows are sorted by serial number. Each item holds the serial number
    ''' followed by six subitems: model, station, user, load date, memo and ID.
    ''' </summary>
    Private Sub RefreshDeviceListForExport()
        Dim targetMDBConn As OleDbCon = Nothing
        Try
            targetMDBConn = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
            Dim strSql As String
            strSql = "SELECT QD.SERIAL_NO, QD.MODEL, QD.STATION, QD.USER,"
            strSql &= " QD.LOAD_DATE, QD.MEMO, QD.ID"
            strSql &= " FROM "
            strSql &= " Q_DEVICE AS QD"
            strSql &= " INNER JOIN Q_DEVICE2 AS QD2 "
            strSql &= " ON (QD.ID = QD2.ID)"

            strSql &= " ORDER BY QD.SERIAL_NO ASC"
            Dim datReader As OleDbDataReader
            datReader = targetMDBConn.SelectSql(strSql)
            Dim lvwItem As ListViewItem
            ' BeginUpdate stops the list from repainting for each Clear and Add until the
            ' EndUpdate below.
            lvwDevice.BeginUpdate()
            lvwDevice.Items.Clear()

            Do While datReader.Read
                lvwItem = New ListViewItem
                lvwItem.Text = CStr(datReader.GetValue(0)) 'SNO
                lvwItem.SubItems.Add(datReader.GetValue(1))  'Model
                lvwItem.SubItems.Add(datReader.GetValue(2))  'Station
                lvwItem.SubItems.Add(datReader.GetValue(3))  'User
                ' Format with "G" shows the load date in the general date-and-time form of the
                ' current culture.
                lvwItem.SubItems.Add(Format(datReader.GetValue(4), "G"))  'Load Date
                ' Memo can be DBNull, so it goes through DBNull2NullStr; the other columns are
                ' added as read.
                lvwItem.SubItems.Add(g_ClsStringHandler.DBNull2NullStr(datReader.GetValue(5)))  'Memo
                lvwItem.SubItems.Add(datReader.GetValue(6))  'Detail ID
                lvwDevice.Items.Add(lvwItem)
            Loop
            datReader.Close()
        Finally
            If Not targetMDBConn Is Nothing Then
                targetMDBConn.Disconnect()
            End If
        End Try

        lvwDevice.EndUpdate()
        Dim i As Int16
        For i = 0 To CType(lvwDevice.Columns.Count - 1, Int16)
            ' A width of -2 makes the ListView size each column to fit its header text.
            lvwDevice.Columns(i).Width = -2  'From 0 Number to the end
        Next i
    End Sub


#End Region
#Region "Param"
    ''' <summary>
    ''' The port list comes from the values of the SERIALCOMM registry key, one item per value. When
    ''' that key is absent the list stays empty, but cmbCom.Text is still set from the saved port.
    ''' AssignedCradles is read one character per box: character n sets chkn, so "1010000000" checks
    ''' chk1 and chk3.
    ''' </summary>
    Private Sub PrepareParam()
        Dim registRoot As RegistryKey = Registry.LocalMachine.OpenSubKey("HARDWARE\DEVICEMAP\SERIALCOMM")

        If Not registRoot Is Nothing Then
            Dim keyNames() As String
            keyNames = registRoot.GetValueNames()
            For i As Integer = 0 To keyNames.GetUpperBound(0)
                cmbCom.Items.Add(registRoot.GetValue(keyNames(i)))
            Next

            registRoot.Close()
        End If

        cmbCom.Text = m_SettingForInput.Port

        chk1.Checked = g_ClsStringHandler.OneZero2Bool(Mid(m_SettingForInput.AssignedCradles, 1, 1))
        chk2.Checked = g_ClsStringHandler.OneZero2Bool(Mid(m_SettingForInput.AssignedCradles, 2, 1))
        chk3.Checked = g_ClsStringHandler.OneZero2Bool(Mid(m_SettingForInput.AssignedCradles, 3, 1))
        chk4.Checked = g_ClsStringHandler.OneZero2Bool(Mid(m_SettingForInput.AssignedCradles, 4, 1))
        chk5.Checked = g_ClsStringHandler.OneZero2Bool(Mid(m_SettingForInput.AssignedCradles, 5, 1))
        chk6.Checked = g_ClsStringHandler.OneZero2Bool(Mid(m_SettingForInput.AssignedCradles, 6, 1))
        chk7.Checked = g_ClsStringHandler.OneZero2Bool(Mid(m_SettingForInput.AssignedCradles, 7, 1))
        chk8.Checked = g_ClsStringHandler.OneZero2Bool(Mid(m_SettingForInput.AssignedCradles, 8, 1))
        chk9.Checked = g_ClsStringHandler.OneZero2Bool(Mid(m_SettingForInput.AssignedCradles, 9, 1))
        chk10.Checked = g_ClsStringHandler.OneZero2Bool(Mid(m_SettingForInput.AssignedCradles, 10, 1))

        ' One box stands for two flags and is checked if either flag is set.
        If m_SettingForInput.CanCylinderSetting Or m_SettingForInput.CanSolenoidSetting Then
            chkSetCylinder.Checked = True
        Else
            chkSetCylinder.Checked = False
        End If
        ' NumericUpDown.Value throws ArgumentOutOfRangeException for a number outside the
        ' control's Minimum and Maximum, so saved values must fit the ranges set on these boxes.
        nudExpireNotice.Value = m_SettingForInput.CylinderWillExpireNotice

        If m_SettingForInput.CanDeviceParameterSetting Or m_SettingForInput.CanDeviceSensorSetting Then
            chkChangePara.Checked = True
        Else
            chkChangePara.Checked = False
        End If
        nudAutoOffTime.Value = m_SettingForInput.WaitingTimeForAutoPowerOff

        chkDownLoad.Checked = m_SettingForInput.MustReadLogs
        chkClaerLog.Checked = m_SettingForInput.ClearLogAfterStored
        nudDownLoadInterval.Value = m_SettingForInput.DownLoadInterval

        chkManualBump.Checked = m_SettingForInput.CanBumpTest
        chkAutoBump.Checked = m_SettingForInput.AutoBumpTest
        nudAutoBumpInterval.Value = m_SettingForInput.BumpTestInterval
        nudAlarm.Value = m_SettingForInput.ValveOpenTimeBumpTest

        ' Adds the threshold rows to pnlTheshold, built from
        ' m_SettingForInput.DefaultAlarmSetting.
        thresholds()

        chkManualCal.Checked = m_SettingForInput.CanCalibration
        chkAutoCal.Checked = m_SettingForInput.AutoCalibration
        nudAutoCalInterval.Value = m_SettingForInput.CalibrationInterval

        ' Cleared last, so the control changes made above are not written back through
        ' Param_Changed.
        m_DoNotExec2 = False
    End Sub

    ''' <summary>
    ''' Writes the controls of the parameter tab back to the settings, as PrepareParam read them.
    ''' Each setter raises ValueChanged, which marks the settings modified. Nothing is written
    ''' while PrepareParam fills the controls.
    ''' </summary>
    Private Sub Param_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles cmbCom.TextChanged, _
        chk1.CheckedChanged, chk2.CheckedChanged, chk3.CheckedChanged, chk4.CheckedChanged, chk5.CheckedChanged, _
        chk6.CheckedChanged, chk7.CheckedChanged, chk8.CheckedChanged, chk9.CheckedChanged, chk10.CheckedChanged, _
        chkSetCylinder.CheckedChanged, nudExpireNotice.ValueChanged, chkChangePara.CheckedChanged, nudAutoOffTime.ValueChanged, _
        chkDownLoad.CheckedChanged, chkClaerLog.CheckedChanged, nudDownLoadInterval.ValueChanged, chkManualBump.CheckedChanged, _
        chkAutoBump.CheckedChanged, nudAutoBumpInterval.ValueChanged, nudAlarm.ValueChanged, chkManualCal.CheckedChanged, _
        chkAutoCal.CheckedChanged, nudAutoCalInterval.ValueChanged

        ' Any single control event rewrites every setting from the current state of all the
        ' controls, so unchanged settings get the values they already held.
        If m_DoNotExec2 Then Exit Sub
        m_SettingForInput.Port = cmbCom.Text
        Dim cradles As String = ""
        ' The cradle string is rebuilt with chk1 through chk10 in order, matching the positions
        ' PrepareParam reads, so the settings round trip keeps each cradle in its place.
        For Each chk As CheckBox In New CheckBox() {chk1, chk2, chk3, chk4, chk5, chk6, chk7, chk8, chk9, chk10}
            cradles &= g_ClsStringHandler.Bool2OneZero(chk.Checked)
        Next
        m_SettingForInput.AssignedCradles = cradles
        ' One box stands for two settings; each setter writes both.
        m_SettingForInput.CanCylinderSetting = chkSetCylinder.Checked
        m_SettingForInput.CylinderWillExpireNotice = nudExpireNotice.Value
        m_SettingForInput.CanDeviceParameterSetting = chkChangePara.Checked
        m_SettingForInput.WaitingTimeForAutoPowerOff = nudAutoOffTime.Value
        m_SettingForInput.MustReadLogs = chkDownLoad.Checked
        m_SettingForInput.ClearLogAfterStored = chkClaerLog.Checked
        m_SettingForInput.DownLoadInterval = nudDownLoadInterval.Value
        m_SettingForInput.CanBumpTest = chkManualBump.Checked
        m_SettingForInput.AutoBumpTest = chkAutoBump.Checked
        m_SettingForInput.BumpTestInterval = nudAutoBumpInterval.Value
        m_SettingForInput.ValveOpenTimeBumpTest = nudAlarm.Value
        m_SettingForInput.CanCalibration = chkManualCal.Checked
        m_SettingForInput.AutoCalibration = chkAutoCal.Checked
        m_SettingForInput.CalibrationInterval = nudAutoCalInterval.Value
    End Sub

    ''' <summary>
    ''' A keystroke in these boxes marks the settings modified; the value itself comes with
    ''' ValueChanged when the box is left.
    ''' </summary>
    Private Sub nud_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudAlarm.TextChanged, nudAutoCalInterval.TextChanged
        If Not m_DoNotExec2 Then m_IsModify = True
    End Sub

    ''' <summary>
    ''' Adds three controls for each row of DefaultAlarmSetting, placed by the row's ID at Y = (ID -
    ''' 1) * 32. ID 1 sits at 0 and ID 3 at 64. The label is at X 26, the NumericUpDown at X 190 and
    ''' the "%" label at X 270. The names lbl&lt;ID&gt;, nudA&lt;ID&gt; and lbl_p&lt;ID&gt; carry
    ''' the ID, and nudA_ValueChanged reads it back from the "nudA" name.
    ''' </summary>
    Public Sub thresholds()
        Try
            pnlTheshold.SuspendLayout()
            Dim lbl1Loc As Point
            Dim nud1Loc As Point
            Dim lblSize As Size
            Dim numSize As Size
            Dim len As Size
            len.Width = 64
            len.Height = 27
            lblSize.Width = 158
            lblSize.Height = 27
            numSize.Width = 40
            numSize.Height = 27
            Dim defaultRow As DataRow
            Dim lbl As Label
            Dim nudA As NumericUpDown
            Dim lbl2 As Label
            For Each defaultRow In m_SettingForInput.DefaultAlarmSetting.Rows
                lbl = New Label
                lbl1Loc.X = 26
                lbl1Loc.Y = CType(0 + (defaultRow("ID") - 1) * 32, Int32)
                lbl.Location = lbl1Loc
                lbl.Name = "lbl" & CStr(defaultRow("ID"))
                lbl.Size = lblSize
                lbl.Text = CStr(defaultRow("Sensor") & "(" & defaultRow("FullScale") & defaultRow("Unit") & ")")
                lbl.TextAlign = Drawing.ContentAlignment.BottomRight

                pnlTheshold.Controls.Add(lbl)
                nudA = New NumericUpDown
                nudA.BeginInit()
                nudA.Name = "nudA" & CStr(defaultRow("ID"))
                nud1Loc.X = 190
                nud1Loc.Y = CType(0 + (defaultRow("ID") - 1) * 32, Int32)
                nudA.Location = nud1Loc
                ' Threshold boxes accept 20 to 50.
                nudA.Maximum = 50
                nudA.Minimum = 20
                nudA.Size = len
                ' Left-aligned: Mono shows no number in a right-aligned NumericUpDown.
                nudA.Value = defaultRow("Threshold")
                ' ValueChanged and Validated both go to one handler, so a value typed into the box
                ' is also saved when the box is left.
                AddHandler nudA.ValueChanged, AddressOf nudA_ValueChanged
                AddHandler nudA.Validated, AddressOf nudA_ValueChanged
                pnlTheshold.Controls.Add(nudA)
                nudA.EndInit()


                lbl2 = New Label
                nud1Loc.X = 270
                nud1Loc.Y = CType(0 + (defaultRow("ID") - 1) * 32, Int32)
                lbl2.Location = nud1Loc
                lbl2.Name = "lbl_p" & CStr(defaultRow("ID"))
                lbl2.Size = numSize
                lbl2.Text = "%"
                lbl2.TextAlign = Drawing.ContentAlignment.MiddleLeft
                pnlTheshold.Controls.Add(lbl2)
            Next defaultRow
        Finally
            ' ResumeLayout(False) ends the suspension without forcing an immediate layout pass.
            pnlTheshold.ResumeLayout(False)
        End Try
    End Sub


    ''' <summary>
    ''' Takes the ID from the sender's name after the four-character "nudA" prefix; for example,
    ''' "nudA12" gives 12. The loop updates Threshold only in the row with that ID, and only when
    ''' the value differs. Thresholds 1 and 10 are linked: a change to either one copies its value
    ''' into the other box's Text.
    ''' </summary>
    Private Sub nudA_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim targetThreshold As Int16
        targetThreshold = CType(Mid(CStr(sender.Name), 5), Int16)

        Dim defaultRow As DataRow
        For Each defaultRow In m_SettingForInput.DefaultAlarmSetting.Rows
            If targetThreshold = defaultRow("ID") Then
                If defaultRow("Threshold") <> sender.Value Then
                    defaultRow("Threshold") = sender.Value
                    Exit For
                End If
            End If
        Next defaultRow

        If targetThreshold = 1 Or targetThreshold = 10 Then
            Dim cont As Control

            For Each cont In sender.Parent.Controls
                ' For example, setting nudA1 to 30 sets the Text of nudA10 to "30". The
                ' DefaultAlarmSetting row for ID 10 is updated only when that box's own events
                ' reach this handler.
                If (targetThreshold = 1 AndAlso cont.Name = "nudA10") OrElse (targetThreshold = 10 AndAlso cont.Name = "nudA1") Then
                    cont.Text = CStr(sender.Value)
                    Exit For
                End If
            Next
        End If

    End Sub


#End Region
#End Region
End Class
