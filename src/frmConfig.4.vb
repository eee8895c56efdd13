' Keeps the configuration form's settings consistent and moves measurement databases in and out.
' The alarm-setting change handler normalizes each edited cell: alarm and concentration values are
' made positive and capped at full scale, thresholds are held between 20 and 50, and zero chase is
' disabled for OXY. The m_DoNotExec flag guards the handler's own writes back into the row, and
' m_IsModify records that something changed. Other handlers pick and validate the data file behind
' m_SettingForInput.DataLocation and create a new log database seeded from the system database's
' M_ALARMDEF. Import stores the chosen file in m_fileName and starts tmrWait, while
' ImportDataFromMDB copies a source database's devices, logs and trend files into the current
' database inside one transaction.
Imports CalibrationStation.General
Imports JRO
Imports System.Collections
Imports System.IO

Partial Public Class frmConfig
    Inherits System.Windows.Forms.Form

#Region " Windows Form開発担当のコード "

#End Region

#Region "宣言セクション"

#End Region

#Region "フォームイベント"
    ''' <summary>
    ''' Runs for every cell change in the default alarm table, including the handler's own
    ''' corrective writes, so it must tell those apart from user edits.
    ''' </summary>
    Private Sub DefaultAlarmSettingModify_ValueChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles m_SettingForInput.DefaultAlarmSettingValueChanged

        Dim clsConv As New ConvertUnit

        ' Set before the guard check, so a corrective write also marks the form as modified.
        m_IsModify = True

        ' Corrective writes below set m_DoNotExec first. If such a write raises this event again,
        ' the nested call clears the flag and returns here, which stops the handler from
        ' re-processing its own result.
        If m_DoNotExec Then
            m_DoNotExec = False
            Exit Sub
        End If

        ' A detached row is not part of a table yet, so it is left alone.
        If e.Row.RowState = DataRowState.Detached Then Exit Sub

        Dim rowItem As DataRow

        Dim sensorName As String
        Dim unitName As String

        'アラームとゼロチェースの調整
        sensorName = e.Row.Item("Sensor")
        ' Sensor and unit are read once here and drive the HC, ppm and OXY special cases further
        ' down.
        unitName = e.Row.Item("Unit")
        If InStr(e.Column.ColumnName, "Alarm") > 0 Or e.Column.ColumnName = "Concentration" Then
            ' IsNumeric is False for text and for DBNull, so both go to the Else branch and the
            ' cell is cleared.
            If IsNumeric(e.Row(e.Column.ColumnName)) Then
                m_DoNotExec = True
                ' The sign is dropped and the value is formatted to the row's Digit setting, so an
                ' entry of -12.5 is stored as its positive form.
                e.Row(e.Column.ColumnName) = _
                    g_ClsOther.DigitToFormat(Math.Abs(CType(e.Row(e.Column.ColumnName), Single)), CType(e.Row("Digit"), Single))
                m_DoNotExec = False

                ' The cap is applied after Abs. With FullScale 100, an entry of -150 first becomes
                ' 150 and is then replaced by 100 in the same format.
                If CType(e.Row(e.Column.ColumnName), Single) > e.Row("FullScale") Then
                    m_DoNotExec = True
                    e.Row(e.Column.ColumnName) = _
                        g_ClsOther.DigitToFormat(CType(e.Row("FullScale"), Single), CType(e.Row("Digit"), Single))
                    m_DoNotExec = False
                End If

                ' When clsConv.isHC returns 2 and FullScale is 100, only the alarm columns are
                ' cleared, and Concentration keeps its value. The check runs after the cap, so
                ' clearing wins over capping.
                If clsConv.isHC(sensorName, unitName) = 2 AndAlso CInt(e.Row("FullScale")) = 100 And InStr(e.Column.ColumnName, "Alarm") > 0 Then
                    m_DoNotExec = True
                    e.Row(e.Column.ColumnName) = DBNull.Value
                    m_DoNotExec = False
                End If

                ' STEL and TWA alarms are kept only for ppm units. For any other unit they are
                ' cleared, even after a valid number was just formatted.
                If (unitName <> "ppm") And (e.Column.ColumnName = "STELAlarm" Or e.Column.ColumnName = "TWAAlarm") Then
                    m_DoNotExec = True
                    e.Row(e.Column.ColumnName) = DBNull.Value
                    m_DoNotExec = False
                End If
            Else
                ' Non-numeric input in an alarm or concentration column is never kept, and the
                ' cell becomes empty instead.
                m_DoNotExec = True
                e.Row(e.Column.ColumnName) = DBNull.Value
                m_DoNotExec = False
            End If

            '閾値の設定
        ElseIf InStr(e.Column.ColumnName, "Threshold") Then
            ' InStr returns a position, and a nonzero position counts as True here. Any column
            ' whose name contains Threshold takes this branch.
            If IsNumeric(e.Row(e.Column.ColumnName)) Then
                m_DoNotExec = True

                ' Thresholds are clamped to 20 through 50: 10 becomes 20, and 75 becomes 50.
                If e.Row(e.Column.ColumnName) < 20 Then
                    e.Row(e.Column.ColumnName) = 20
                ElseIf e.Row(e.Column.ColumnName) > 50 Then
                    e.Row(e.Column.ColumnName) = 50
                Else
                    ' Values reaching this line already lie between 20 and 50, so Abs has no
                    ' effect and CInt only rounds. For example, 33.6 becomes 34.
                    e.Row(e.Column.ColumnName) = CInt(Math.Abs(e.Row(e.Column.ColumnName)))
                End If

                m_DoNotExec = False

                '閾値の動機
                If e.Row.Item("ID") = 1 Or e.Row.Item("ID") = 10 Then
                    ' The partner write is not guarded by m_DoNotExec. If it raises this event,
                    ' the partner value passes through the same clamp, and the inequality check
                    ' then finds the two equal, which ends the echo.
                    For Each rowItem In m_SettingForInput.DefaultAlarmSetting.Rows
                        If (e.Row.Item("ID") = 1 AndAlso rowItem.Item("ID") = 10) _
                         OrElse (e.Row.Item("ID") = 10 AndAlso rowItem.Item("ID") = 1) Then
                            If rowItem.Item("Threshold") <> e.Row(e.Column.ColumnName) Then
                                rowItem.Item("Threshold") = e.Row(e.Column.ColumnName)
                                ' Only the first partner row found is updated.
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
        ElseIf e.Column.ColumnName = "ZeroChase" Then
            ' An OXY sensor never keeps zero chase on, whatever the user ticks.
            If sensorName = "OXY" Then
                m_DoNotExec = True
                e.Row(e.Column.ColumnName) = False
                m_DoNotExec = False
            End If
        End If
    End Sub

#End Region

#Region "メニュー項目"
    Private Sub mniReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniReset.Click
        ' Puts the property grid's selected property back to its default value.
        Me.pgdParameter.ResetSelectedProperty()
    End Sub

    Private Sub mniDescription_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniDescription.Click
        ' Toggles the menu check and shows or hides the grid's description panel to match.
        mniDescription.Checked = Not mniDescription.Checked
        Me.pgdParameter.HelpVisible = mniDescription.Checked
    End Sub

    Private Sub SettingForInputModify_ValueChanged() Handles m_SettingForInput.ValueChanged
        ' Any other setting change only flags the form as modified.
        m_IsModify = True
    End Sub

    Private Sub btnRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRef.Click
        Dim r As DialogResult
        Dim fileName As String

        Dim fileDialog As New OpenFileDialog

        ' The dialog starts in the application folder, shows only .mdb files, and RestoreDirectory
        ' puts the current directory back after it closes.
        fileDialog.InitialDirectory = Application.StartupPath
        fileDialog.Filter = "access files (*.mdb)|*.mdb"
        fileDialog.FilterIndex = 1
        fileDialog.RestoreDirectory = True

        r = fileDialog.ShowDialog

        If r = Windows.Forms.DialogResult.OK Then
            fileName = fileDialog.FileName
            ' DataLocation is set before the file is checked. Moving focus to the box means its
            ' Validated handler runs when focus leaves it, and that handler verifies the file or
            ' reverts it.
            m_SettingForInput.DataLocation = fileName
            Me.txtLocation.Text = m_SettingForInput.DataLocation
            txtLocation.Focus()
        End If

    End Sub

    Private Sub txtLocation_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLocation.Validated
        Dim osql As OleDbCon = Nothing
        Dim errMsg As String = ""

        Try

            ' The message is fetched before anything can fail, so the Catch shows the same text
            ' whether opening, querying or the empty-table check fails.
            errMsg = g_ClsAppMessage.GetMessage("Message090")
            osql = New OleDbCon(txtLocation.Text, "<DB_PASSWORD>", 1000, 10)

            Dim ret As Object
            Dim sql As String

            sql = "SELECT COUNT(*) AS CNT"
            sql &= " FROM M_SENSOR"
            ' The scalar is the number of rows in M_SENSOR. A file without that table fails here
            ' and lands in the Catch.
            ret = osql.SelectSqlScalar(sql)

            ' A database with no M_SENSOR rows is rejected the same way as one that cannot be
            ' opened. Either way the box and DataLocation fall back to g_Setting.DataLocation, as
            ' Browse has already set DataLocation.
            If ret = 0 Then
                ' Err.Raise throws an ordinary exception, which the Catch below turns into the
                ' revert and the error message.
                Err.Raise(vbObjectError + 513, , errMsg)
            End If

            m_SettingForInput.DataLocation = txtLocation.Text

        Catch ex As Exception
            txtLocation.Text = g_Setting.DataLocation
            m_SettingForInput.DataLocation = g_Setting.DataLocation
            MessageBox.Show(errMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The connection is closed whether validation passed or not.
            If osql IsNot Nothing Then
                osql.Disconnect()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Wired to btnCreate. It writes a fresh database file and fills its sensor table from the
    ''' system database.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        Dim message As String


        Try
            Const ORG_DB_NAME As String = "CalibrationStation.CStationLogOrg.mdb"

            Dim fDiag As New SaveFileDialog
            Dim dbPath As String
            Dim osql As OleDbCon

            fDiag.FileName = ""
            ' OverwritePrompt makes the dialog confirm before an existing file is replaced.
            fDiag.OverwritePrompt = True
            fDiag.Filter = "Data files (*.mdb)|*.mdb"


            If fDiag.ShowDialog = DialogResult.Cancel Then Exit Sub

            dbPath = fDiag.FileName

            ' The current data file may not be chosen as the target. This is a plain string
            ' comparison with g_Setting.DataLocation.
            If dbPath = g_Setting.DataLocation Then
                message = g_ClsAppMessage.GetMessage("Message099")
                MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Resorce2File is given the template name and the chosen path, and the new file is
            ' opened at that path below.
            g_ClsOther.Resorce2File(ORG_DB_NAME, dbPath)

            osql = Nothing

            Try
                ' Sensor definitions come from the system database at g_SysDataLocation, not from
                ' the current data file.
                osql = New OleDbCon(g_SysDataLocation, "<DB_PASSWORD>", 1000, 10)

                Dim sql As String
                Dim rd As OleDb.OleDbDataReader

                sql = "SELECT"
                sql &= " ID, SENSOR, FULLSCALE, DIGIT, UNIT"
                sql &= " FROM M_ALARMDEF"

                rd = osql.SelectSql(sql)

                Dim dbOSQL As OleDbCon = Nothing

                Try

                    ' The target is opened only after the source reader exists, and each
                    ' M_ALARMDEF row becomes one M_SENSOR row with the same five columns.
                    dbOSQL = New OleDbCon(dbPath, "<DB_PASSWORD>", 1000, 10)

                    Do While rd.Read
                        sql = "INSERT INTO M_SENSOR"
                        sql &= " (ID, SENSOR, FULLSCALE, DIGIT, UNIT)"
                        sql &= " VALUES ("
                        ' Each value is turned into SQL literal text by Val2SqlStr of the target
                        ' connection before it is joined into the statement.
                        sql = sql & " " & dbOSQL.Val2SqlStr(rd.GetValue(0))
                        sql = sql & " ," & dbOSQL.Val2SqlStr(rd.GetValue(1))
                        sql = sql & " ," & dbOSQL.Val2SqlStr(rd.GetValue(2))
                        sql = sql & " ," & dbOSQL.Val2SqlStr(rd.GetValue(3))
                        sql = sql & " ," & dbOSQL.Val2SqlStr(rd.GetValue(4))
                        sql &= ")"
                        dbOSQL.ExecuteSql(sql)
                    Loop
                Finally
                    ' The inner Finally closes the target before the outer one closes the system
                    ' database, even when an insert fails.
                    If dbOSQL IsNot Nothing Then
                        dbOSQL.Disconnect()
                    End If
                End Try
            Finally
                If osql IsNot Nothing Then
                    osql.Disconnect()
                End If
            End Try

            ' The success message is shown only after both connections have been closed without an
            ' exception.
            message = g_ClsAppMessage.GetMessage("Message010")
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            ' Any failure, including a failed template copy or insert, is logged with its stack
            ' trace and reported with the generic message.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            message = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim message As String

        Try
            Dim fDiag As New OpenFileDialog

            fDiag.FileName = ""
            ' Only an existing single file can be chosen.
            fDiag.CheckFileExists = True
            fDiag.Multiselect = False
            fDiag.Filter = "Data files (*.mdb)|*.mdb"

            If fDiag.ShowDialog = DialogResult.Cancel Then Exit Sub

            ' The path is kept in the field m_fileName, not in a local variable, so it outlasts
            ' this handler.
            m_fileName = fDiag.FileName

            ' Importing the current data file into itself is refused.
            If m_fileName = g_Setting.DataLocation Then
                message = g_ClsAppMessage.GetMessage("Message099")
                MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' The waiting form is owned by this form, so it stays on top of it while it is shown.
            m_fmWaiting = New frmWaiting
            Me.AddOwnedForm(m_fmWaiting)
            m_fmWaiting.Show()

            ' This handler runs no import itself. It sets m_import and m_fileName, starts tmrWait,
            ' and leaves the waiting form and wait cursor showing.
            m_import = True

            Me.tmrWait.Enabled = True

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            message = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    'MDB(旧データベース)から、データをインポートする
    '-------------------------------------------------------------------------------
    Private Function ImportDataFromMDB(ByVal fileName As String) As Integer

        ' Returns -3 when the source has no devices, -1 when an overlapping serial is loaded at
        ' station address 1, -2 when the user cancels, and 0 on success. Other errors are rethrown
        ' after rollback.
        Dim osqlMDB As OleDbCon = Nothing
        Dim osqlPrimary As OleDbCon = Nothing

        Try
            osqlMDB = New OleDbCon(fileName, "<DB_PASSWORD>", 1000, 10)
            osqlPrimary = New OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)

            Dim sql As String
            Dim rd As OleDb.OleDbDataReader
            Dim deviceNoNew As String

            'すでに同じデバイスNoのデータが存在している場合処理を中断
            Dim dvUsed As Boolean

            sql = "SELECT"
            sql &= " DISTINCT TD.SERIAL_NO"
            sql &= " FROM"
            sql &= " T_DEVICE AS TD"
            sql &= " ORDER BY TD.SERIAL_NO"

            rd = osqlMDB.SelectSql(sql)

            deviceNoNew = ""
            Dim addst As String
            addst = ""

            Do While rd.Read
                ' This builds a quoted IN list with single quotes doubled. For example, serials A1
                ' and O'K give 'A1','O''K'.
                deviceNoNew &= addst & "'" & Replace(rd.GetValue(0).ToString(), "'", "''") & "'"
                addst = ","
            Loop
            rd.Close()

            ' An empty list means the source T_DEVICE has no rows, and the import stops with an
            ' error message.
            If deviceNoNew = "" Then
                'エラーメッセージ
                Dim message As String
                message = g_ClsAppMessage.GetMessage("Message089")
                MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return -3
            End If

            Dim exit_ As Boolean = False
            sql = "SELECT"
            sql &= " DISTINCT TD.SERIAL_NO"
            sql &= " FROM"
            sql &= " T_DEVICE AS TD"
            sql &= " WHERE TD.SERIAL_NO IN (" & deviceNoNew & ")"
            sql &= " ORDER BY TD.SERIAL_NO"

            ' This finds serial numbers present in both databases.
            rd = osqlPrimary.SelectSql(sql)

            dvUsed = False

            Do While rd.Read
                dvUsed = True
                ' A serial that is also in the device list of station address 1 ends the import
                ' with -1, and no message is shown here.
                If g_Stations.ItemFromAddress(1).Devices.GetIndexBySerialNo(rd.GetValue(0)) <> -1 Then
                    exit_ = True
                    Exit Do
                End If
            Loop
            rd.Close()

            If exit_ Then
                Return -1
            End If

            ' Other overlaps only need the user's confirmation, and Cancel returns -2.
            If dvUsed Then
                'エラーメッセージ
                Dim message As String
                message = g_ClsAppMessage.GetMessage("Message055") & vbCrLf & g_ClsAppMessage.GetMessage("Message008")
                If MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
                    Return -2
                End If
            End If

            'インポートデータのID及び最大のID値を取得
            Dim arrayList As New ArrayList
            Dim newID As Integer
            Dim oldId As String

            sql = "SELECT"
            sql &= " DISTINCT TD.ID"
            sql &= " FROM"
            sql &= " T_DEVICE AS TD"
            sql &= " ORDER BY TD.ID"

            rd = osqlMDB.SelectSql(sql)

            oldId = ""
            addst = ""

            ' oldId gets the same IDs as an unquoted list, for example 3,7. arrayList holds them
            ' in ascending order.
            Do While rd.Read
                oldId &= addst & rd.GetValue(0)
                addst = ","
                arrayList.Add(rd.GetValue(0))
            Loop
            rd.Close()

            sql = "SELECT MAX(ID)+1 AS NEW_ID"
            sql &= " FROM T_DEVICE"
            ' MAX over an empty table gives NULL, and NULL+1 stays NULL, so an empty target starts
            ' at ID 1. Otherwise the query is run again to read the number.
            If osqlPrimary.SelectSqlScalar(sql) Is DBNull.Value Then
                newID = 1
            Else
                newID = osqlPrimary.SelectSqlScalar(sql)
            End If

            ' Only the current database is under the transaction, and the source is just read.
            osqlPrimary.BeginTrans()

            Try
                'デバイス、センサ毎のデータをインポート
                sql = "SELECT"
                sql &= " * "
                sql &= " FROM"
                sql &= " T_DEVICE AS TD"
                sql &= " ORDER BY TD.ID, TD.SEND_NO"

                rd = osqlMDB.SelectSql(sql)

                ' T_DEVICE is read whole, while the later tables are filtered by oldId, which
                ' holds every distinct source device ID. Every call receives the same arrayList
                ' and newID.
                DataReaderToOleDbWithNewID("T_DEVICE", rd, osqlPrimary, arrayList, newID)

                'センサ情報、キャリブレーションログのインポート
                sql = "SELECT"
                sql &= " TS.ID, TS.SEND_NO, TS.SERIAL_NO, TS.SENSOR_NO, TS.SENSOR_ID,"
                sql &= " TS.ENABLE, TS.ALARM1, TS.ALARM2, TS.TWA, TS.STEL,"
                sql &= " TS.CONCENTRATION, TS.CAL_ZERO_VAL, TS.CAL_FACTOR_VAL, TS.ZERO_CHASE"
                sql &= " FROM"
                sql &= " T_SENSOR AS TS"
                sql &= " WHERE ID IN (" & oldId & ")"
                sql &= " ORDER BY TS.ID, TS.SEND_NO, TS.SENSOR_NO"

                rd = osqlMDB.SelectSql(sql)

                DataReaderToOleDbWithNewID("T_SENSOR", rd, osqlPrimary, arrayList, newID)

                'キャリブレーションログのインポート
                sql = "SELECT"
                sql &= " TC.ID, TC.SERIAL_NO, TC.SENSOR_NO, TC.CAL_NO, TC.CAL_DATE,"
                sql &= " TC.BEFORE_CAL, TC.AFTER_CAL, TC.JUDGE, TC.SEND_NO"
                sql &= " FROM"
                sql &= " T_CALLOG AS TC"
                sql &= " WHERE ID IN (" & oldId & ")"
                sql &= " ORDER BY TC.ID, TC.SENSOR_NO"

                rd = osqlMDB.SelectSql(sql)

                DataReaderToOleDbWithNewID("T_CALLOG", rd, osqlPrimary, arrayList, newID)

                'テストログのインポート

                sql = "SELECT"
                sql &= " TT.ID, TT.SERIAL_NO, TT.SENSOR_NO, TT.TEST_NO, TT.TEST_DATE,"
                sql &= " TT.TEST_RESULT, TT.CONCENTRATION, TT.JUDGE, TT.SEND_NO, TT.THRESHOLD, TT.OPEN_TIME"
                sql &= " FROM"
                sql &= " T_TESTLOG AS TT"
                sql &= " WHERE ID IN (" & oldId & ")"
                sql &= " ORDER BY TT.ID, TT.SENSOR_NO"

                rd = osqlMDB.SelectSql(sql)

                DataReaderToOleDbWithNewID("T_TESTLOG", rd, osqlPrimary, arrayList, newID)

                'サンプリング情報のインポート
                sql = "SELECT"
                sql &= " * "
                sql &= " FROM"
                sql &= " T_LOG_HEAD AS TH"
                sql &= " WHERE ID IN (" & oldId & ")"
                sql &= " ORDER BY TH.ID, TH.SENSOR_NO"

                rd = osqlMDB.SelectSql(sql)

                DataReaderToOleDbWithNewID("T_LOG_HEAD", rd, osqlPrimary, arrayList, newID)

                'サンプリングデータのインポート
                sql = "SELECT"
                sql &= " TL.ID, TL.SERIAL_NO, TL.SENSOR_NO, TL.SAM_ID, TL.SAMPLE_NO,"
                sql &= " TL.SAM_DATE, TL.VAL, TL.STATE_EVENT, TL.STATE_CAL"
                sql &= " FROM"
                sql &= " T_LOG AS TL"
                sql &= " WHERE ID IN (" & oldId & ")"
                sql &= " ORDER BY TL.ID, TL.SENSOR_NO"

                rd = osqlMDB.SelectSql(sql)

                DataReaderToOleDbWithNewID("T_LOG", rd, osqlPrimary, arrayList, newID)

                'イベントログのインポート
                sql = "SELECT"
                sql &= " TE.ID, TE.SERIAL_NO, TE.SENSOR_NO, TE.EVENT_NO, TE.EVENT_DATE,"
                sql &= " TE.EVENT_ID, TE.TYPE, TE.SAM_ID"
                sql &= " FROM"
                sql &= " T_EVENTLOG AS TE"
                sql &= " WHERE ID IN (" & oldId & ")"
                sql &= " ORDER BY TE.ID, TE.SENSOR_NO"

                rd = osqlMDB.SelectSql(sql)

                DataReaderToOleDbWithNewID("T_EVENTLOG", rd, osqlPrimary, arrayList, newID)

                'トレンド情報のインポート

                If osqlPrimary.chkTable("FOLDER", "T_LOG_HEAD") = 1 And osqlMDB.chkTable("FOLDER", "T_LOG_HEAD") = 1 Then

                    Dim dataFolder As String
                    Dim trendFolder As String
                    Dim fldCount As Boolean

                    ' The copy is skipped when no source header names a folder.
                    fldCount = osqlMDB.SelectSqlScalar("SELECT count(*) FROM T_LOG_HEAD WHERE FOLDER IS NOT NULL") > 0

                    If fldCount Then

                        ' Each trend root is the name returned by GetMainFileName for that
                        ' database plus _Trend.
                        dataFolder = g_ClsStringHandler.GetMainFileName(fileName) & "_Trend"
                        trendFolder = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend"

                        If Not Directory.Exists(trendFolder) Then
                            Directory.CreateDirectory(trendFolder)
                        End If

                        rd = osqlMDB.SelectSql("SELECT DISTINCT FOLDER, SAM_ID FROM T_LOG_HEAD ")
                        Do While rd.Read
                            ' For folder F1 and SAM_ID 5, dataFolder\F1\5.Dat is copied to
                            ' trendFolder\F1\5.Dat. A source file that does not exist is skipped
                            ' without error.
                            If Not Directory.Exists(trendFolder & "\" & rd.GetValue(0)) Then
                                Directory.CreateDirectory(trendFolder & "\" & rd.GetValue(0))
                            End If

                            If Dir(dataFolder & "\" & rd.GetValue(0) & "\" & rd.GetValue(1) & ".Dat", FileAttribute.Normal) <> "" Then
                                FileCopy(dataFolder & "\" & rd.GetValue(0) & "\" & rd.GetValue(1) & ".Dat", trendFolder & "\" & rd.GetValue(0) & "\" & rd.GetValue(1) & ".Dat")
                            End If
                        Loop
                        rd.Close()
                    End If
                End If

                ' Files copied above stay on disk even if the transaction is rolled back.
                osqlPrimary.CommitTrans()

            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                ' The rollback undoes every table insert before the exception is passed to the
                ' caller.
                osqlPrimary.RollbackTrans()
                Throw ex
            Finally
            End Try

        Finally
            ' The outer Finally also runs on the early returns, so both connections are closed on
            ' every path.
            If osqlPrimary IsNot Nothing Then
                osqlPrimary.Disconnect()
            End If

            If osqlMDB IsNot Nothing Then
                osqlMDB.Disconnect()
            End If
        End Try

        ' This line is reached only after a successful commit.
        Return 0
    End Function

#End Region

End Class
