' The Jet stand-in (stubs/Jet) and the shipped databases, used through the program's own
' OleDbCon as the program uses it: the system database as built and the embedded log template.
' (Sub Main's own use of them is in StartTests.)
Public Class JetTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so the check keeps the one
    ''' application log already set in this process instead of replacing it before every test.
    ''' </summary>
    Public Sub New()
        If mdlCalibrationStation.g_AppLog Is Nothing Then mdlCalibrationStation.g_AppLog = New General.AppLog()
    End Sub

    Private Shared Function SysCopy() As String
        ' GetTempFileName creates an empty file under a new name, so the copy must overwrite it;
        ' each call gives its own copy, and a test that writes to it leaves the built
        ' CStationSys.orig and the other tests untouched.
        Dim path As String = IO.Path.GetTempFileName()
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CStationSys.orig"), path, True)
        Return path
    End Function

    ''' <summary>
    ''' What Sub Main does when the log database is missing: the template is written out and
    ''' M_SENSOR gets the sensors with ID up to 5 from the system database.
    ''' </summary>
    Private Shared Function NewLogDb() As String
        ' A fresh temporary name for each call, so every test gets a log database of its own, with
        ' empty tables apart from M_SENSOR.
        Dim logPath As String = IO.Path.GetTempFileName()
        Call New General.Other().Resorce2File("CalibrationStation.CStationLogOrg.mdb", logPath)
        Dim sys As New General.OleDbCon(SysCopy(), "", 1000, 10)
        Dim log As New General.OleDbCon(logPath, "", 1000, 10)
        ' Only sensors with ID up to 5 are copied; each value goes through the log connection's
        ' Val2SqlStr, so strings, numbers and flags are written as that connection renders
        ' literals, not as raw text.
        Dim rd = sys.SelectSql("SELECT ID, SENSOR, FULLSCALE, DIGIT, UNIT FROM M_ALARMDEF WHERE ID <= 5")
        While rd.Read()
            log.ExecuteSql("INSERT INTO M_SENSOR (ID, SENSOR, FULLSCALE, DIGIT, UNIT) VALUES ( " & log.Val2SqlStr(rd.GetValue(0)) & _
                " ," & log.Val2SqlStr(rd.GetValue(1)) & " ," & log.Val2SqlStr(rd.GetValue(2)) & _
                " ," & log.Val2SqlStr(rd.GetValue(3)) & " ," & log.Val2SqlStr(rd.GetValue(4)) & ")")
        End While
        ' Both connections are closed before the path is returned, and the caller opens its own
        ' OleDbCon on it.
        log.Disconnect()
        sys.Disconnect()
        Return logPath
    End Function

    ''' <summary>
    ''' Each row as its values joined by "|".
    ''' </summary>
    Private Shared Function Rows(ByVal db As General.OleDbCon, ByVal sql As String) As String()
        Dim values As New List(Of String)
        Dim rd = db.SelectSql(sql)
        While rd.Read()
            Dim row As New List(Of String)
            For i As Integer = 0 To rd.FieldCount - 1
                ' CStr turns each value into text; a number such as 3.0 comes back as "3", which
                ' is why the expected rows below read "3" and not "3.0".
                row.Add(CStr(rd.GetValue(i)))
            Next
            ' One string per row, values joined by "|", for example "1|1.5" for SENSOR_NO 1 and
            ' VAL 1.5.
            values.Add(String.Join("|", row))
        End While
        ' The reader is closed before the array is returned, so the same connection can run the
        ' next command.
        rd.Close()
        Return values.ToArray()
    End Function

    <Fact>
    Public Sub ChkTableTellsColumnTableOrNothing()
        Dim sys As New General.OleDbCon(SysCopy(), "", 1000, 10)
        ' chkTable gives 1 when the table has the column, -1 when the table exists without it, and
        ' 0 when there is no such table.
        Assert.Equal(1, sys.chkTable("ZERO_CHASE", "M_ALARMDEF"))
        Assert.Equal(-1, sys.chkTable("NO_SUCH_COLUMN", "M_ALARMDEF"))
        Assert.Equal(0, sys.chkTable("UPDATE_DATE", "SYS_0001"))
        sys.DDL("CREATE TABLE [SYS_0001](UPDATE_DATE DATE)")
        ' Once CREATE TABLE has run, the same check that gave 0 now gives 1.
        Assert.Equal(1, sys.chkTable("UPDATE_DATE", "SYS_0001"))
        sys.Disconnect()
    End Sub

    <Fact>
    Public Sub YesNoAndDateValuesComeBackAsJetGivesThem()
        Dim log As New General.OleDbCon(NewLogDb(), "", 1000, 10)
        Dim loaded As New DateTime(2024, 2, 29, 13, 45, 10)
        ' The serial holds a quote to show that Val2SqlStr escapes it (read back unchanged at the
        ' last column), and DATE_TIME is given DateTime's default value, which is read back as
        ' DBNull below.
        log.ExecuteSql("INSERT INTO T_DEVICE (ID, SEND_NO, MODEL, SERIAL_NO, [USER], AL_PATTERN, DESTINATION, LOAD_DATE, DATE_TIME, [MEMO]) VALUES (1, 0, 'GX-2009', " & _
            log.Val2SqlStr("A'1") & ", 'U', " & log.Val2SqlStr(True) & ", 1, " & log.Val2SqlStr(loaded) & ", " & log.Val2SqlStr(New DateTime) & ", '0012')")
        Dim rd = log.SelectSql("SELECT QD.USER, QD.AL_PATTERN, QD.DESTINATION, QD.ID_DISP, QD.LOAD_DATE, QD.DATE_TIME, QD.MEMO, QD.SERIAL_NO FROM Q_DEVICE AS QD")
        Assert.True(rd.Read())
        ' A column selected as QD.USER is named USER in the result, without its table alias.
        Assert.Equal("USER", rd.GetName(0))
        Assert.Equal(2, rd.GetOrdinal("DESTINATION"))
        Assert.Equal(True, rd.GetValue(1))
        Assert.True(rd.GetValue(2) = True)
        Assert.Equal(False, rd.GetValue(3))
        Assert.Equal(loaded, rd.GetValue(4))
        Assert.Equal("System.DateTime", rd.GetFieldType(4).FullName)
        Assert.True(rd.IsDBNull(5))
        ' MEMO keeps its leading zeros because it is read back as a string, not as a number.
        Assert.Equal("0012", rd.GetValue(6))
        Assert.Equal("System.String", rd.GetFieldType(6).FullName)
        Assert.Equal("A'1", rd.GetValue(7))
        Assert.False(rd.Read())
        rd.Close()
        ' Dates from MIN/MAX and from a saved query's MAX carry no type and still come back as dates.
        log.ExecuteSql("INSERT INTO T_SENSOR (ID, SEND_NO, SERIAL_NO, SENSOR_NO, SENSOR_ID, ENABLE) VALUES (1, 0, 'A''1', 1, 3, -1)")
        log.ExecuteSql("INSERT INTO T_CALLOG (ID, SERIAL_NO, SENSOR_NO, CAL_NO, CAL_DATE, JUDGE, SEND_NO) VALUES (1, 'A''1', 1, 0, " & log.Val2SqlStr(loaded) & ", " & log.Val2SqlStr(True) & ", 0)")
        Assert.Equal(loaded, log.SelectSqlScalar("SELECT MAX(LOAD_DATE) FROM T_DEVICE"))
        Dim due As Object = log.SelectSqlScalar("SELECT MIN(LAST_CAL_DATE) AS MIN_LAST_CAL_DATE FROM Q_CALLOG QC, Q_SENSOR QS, Q_DEVICE2 QD" & _
            " WHERE QC.SERIAL_NO = 'A''1' AND QD.SERIAL_NO = QC.SERIAL_NO AND QC.SERIAL_NO = QS.SERIAL_NO AND QC.SENSOR_NO = QS.SENSOR_NO")
        ' due is an Object, so AddDays is bound late; the comparison holds only if the MIN over
        ' the saved queries really came back as a DateTime equal to the load time.
        Assert.Equal(loaded.AddDays(90), due.AddDays(90))
        ' No row gives Nothing; MAX over no rows gives DBNull. Whole numbers are Integer (Jet LONG).
        Assert.IsType(Of Integer)(log.SelectSqlScalar("SELECT COUNT(*) FROM T_DEVICE"))
        ' A query with no row gives Nothing, while an aggregate over no rows (next line) gives one
        ' row holding DBNull; callers have to tell the two apart.
        Assert.Null(log.SelectSqlScalar("SELECT ID FROM T_DEVICE WHERE ID = 99"))
        Assert.Equal(DBNull.Value, log.SelectSqlScalar("SELECT MAX(TEST_NO) + 1 FROM T_TESTLOG"))
        ' Rows changed decide update-else-insert.
        Assert.Equal(0, log.ExecuteSql("UPDATE T_CALLOG SET JUDGE = False WHERE SERIAL_NO = 'A''1' AND SENSOR_NO = 2 AND CAL_NO = 0"))
        ' The row is found even though the serial is written in lower case, so string comparison
        ' is not case sensitive; the line before finds 0 rows because no sensor 2 exists.
        Assert.Equal(1, log.ExecuteSql("UPDATE T_CALLOG SET JUDGE = False WHERE SERIAL_NO = 'a''1' AND SENSOR_NO = 1 AND CAL_NO = 0"))
        log.Disconnect()
    End Sub

    <Fact>
    Public Sub EqualsAndInIgnoreTrailingSpacesAndLikeDoesNot()
        ' A download stores the serial padded to the protocol's field width.
        Dim log As New General.OleDbCon(NewLogDb(), "", 1000, 10)
        log.ExecuteSql("INSERT INTO T_LOG_HEAD (ID, SERIAL_NO, SENSOR_NO, SAM_ID) VALUES (1, 'A03000001   ', 1, 'IV1')")
        ' The stored value keeps its padding but = still matches the unpadded, lower-case serial;
        ' IN matches the same way, while LIKE does not.
        Assert.Equal({"A03000001   "}, Rows(log, "SELECT SERIAL_NO FROM T_LOG_HEAD WHERE SERIAL_NO = 'a03000001'"))
        Assert.Equal(1, CInt(log.SelectSqlScalar("SELECT COUNT(*) FROM T_LOG_HEAD WHERE SERIAL_NO IN ('X', 'A03000001')")))
        Assert.Equal(0, CInt(log.SelectSqlScalar("SELECT COUNT(*) FROM T_LOG_HEAD WHERE SERIAL_NO LIKE 'A03000001'")))
        log.Disconnect()
    End Sub

    <Fact>
    Public Sub JetSqlConstructsAreTranslated()
        Dim sysPath As String = SysCopy()
        Dim log As New General.OleDbCon(NewLogDb(), "", 1000, 10)
        For sensor As Integer = 1 To 3
            ' For sensors 1 to 3 the first row has sample number equal to the sensor and VAL
            ' sensor × 1.5 (1.5, 3, 4.5); the second, five minutes later, has sample number sensor
            ' + 3 and VAL 0, six rows in all.
            log.ExecuteSql("INSERT INTO T_LOG (ID, SERIAL_NO, SENSOR_NO, SAM_ID, SAMPLE_NO, SAM_DATE, VAL) VALUES (7, 'S1', " & sensor & ", 'AL1', " & sensor & ", #2024-03-05 10:00:00#, " & sensor * 1.5 & ")")
            log.ExecuteSql("INSERT INTO T_LOG (ID, SERIAL_NO, SENSOR_NO, SAM_ID, SAMPLE_NO, SAM_DATE, VAL) VALUES (7, 'S1', " & sensor & ", 'AL1', " & sensor + 3 & ", #2024-03-05 10:05:00#, 0)")
        Next
        ' The three #date# shapes.
        Assert.Equal(6, CInt(log.SelectSqlScalar("SELECT COUNT(*) FROM T_LOG WHERE SAM_DATE >= #2024-03-01# AND SAM_DATE < #2024-04-01#")))
        ' The lower bound lies between the two sample times, so only the three later rows count.
        Assert.Equal(3, CInt(log.SelectSqlScalar("SELECT COUNT(*) FROM T_LOG WHERE SAM_DATE >= #2024-03-05T10:01:00# AND SAM_DATE < #2024-03-06T00:00:00#")))
        Assert.Equal(3, CInt(log.SelectSqlScalar("SELECT COUNT(*) FROM T_LOG WHERE SAM_DATE = #2024-03-05 10:00:00#")))
        ' TOP 1 in a derived table gives every row tied on the ORDER BY key (all sensors).
        Dim vals = Rows(log, "SELECT QL.VAL FROM (SELECT TOP 1 SENSOR_NO, VAL FROM T_LOG WHERE ID = 7 AND SAM_ID = 'AL1'" & _
            " AND SAM_DATE = #2024-03-05 10:00:00# ORDER BY SAM_DATE) AS QL ORDER BY QL.SENSOR_NO")
        ' TOP 1 over rows that all share one SAM_DATE keeps all three tied rows, one per sensor,
        ' giving VAL 1.5, 3 and 4.5.
        Assert.Equal(New String() {"1.5", "3", "4.5"}, vals)
        ' TOP 1 in a scalar subquery, with DESC.
        Assert.Equal(New DateTime(2024, 3, 5, 10, 5, 0), log.SelectSqlScalar("SELECT (SELECT TOP 1 SAM_DATE FROM T_LOG WHERE ID = 7 AND SENSOR_NO = 2 ORDER BY SAM_DATE DESC) FROM M_SENSOR WHERE ID = 1"))
        ' FORMAT(x,'yyyy/MM') and parenthesised UNION members, one holding a UNION of its own.
        log.ExecuteSql("INSERT INTO T_DEVICE (ID, SEND_NO, MODEL, SERIAL_NO, LOAD_DATE, [MEMO]) VALUES (7, 0, 'GX-2003', 'S1', #2024-01-15 08:00:00#, 'note')")
        ' CAL_DATE_PC is NULL, so this row falls in the member that groups by CAL_DATE and not in
        ' the one that uses CAL_DATE_PC.
        log.ExecuteSql("INSERT INTO T_CALLOG (ID, SEND_NO, SERIAL_NO, SENSOR_NO, CAL_NO, CAL_DATE, CAL_DATE_PC, JUDGE) VALUES (7, 0, 'S1', 1, 1, #2024-02-01 09:00:00#, NULL, True)")
        Dim groups = Rows(log, "SELECT DISTINCT TD.SERIAL_NO, FORMAT(TL.SAM_DATE,'yyyy/MM') AS DATE_GROUP, 1 AS TYPE FROM T_LOG AS TL, T_DEVICE AS TD WHERE TL.ID = TD.ID" & _
            " UNION ALL (SELECT DISTINCT TD.SERIAL_NO, FORMAT(TC.CAL_DATE,'yyyy/MM') AS DATE_GROUP, 2 AS TYPE FROM T_CALLOG AS TC, T_DEVICE AS TD WHERE TC.ID = TD.ID AND TC.CAL_DATE_PC IS NULL" & _
            " UNION SELECT DISTINCT TD.SERIAL_NO, FORMAT(TC.CAL_DATE_PC,'yyyy/MM') AS DATE_GROUP, 2 AS TYPE FROM T_CALLOG AS TC, T_DEVICE AS TD WHERE TC.ID = TD.ID AND TC.CAL_DATE_PC IS NOT NULL)" & _
            " UNION ALL (SELECT DISTINCT TD.SERIAL_NO, FORMAT(TD.LOAD_DATE,'yyyy/MM') AS DATE_GROUP, 5 AS TYPE FROM T_DEVICE AS TD WHERE TD.MEMO <> '' )" & _
            " ORDER BY SERIAL_NO, DATE_GROUP, TYPE")
        ' One group per member: type 5 from the device's load date, type 2 from the calibration
        ' and type 1 from the logs, sorted by month.
        Assert.Equal(New String() {"S1|2024/01|5", "S1|2024/02|2", "S1|2024/03|1"}, groups)
        ' ORDER BY inside the member before UNION.
        Assert.Equal(New String() {"1|1.5", "2|3"}, Rows(log, "SELECT SENSOR_NO, VAL FROM T_LOG WHERE SAMPLE_NO = 1 ORDER BY SENSOR_NO" & _
            " UNION SELECT SENSOR_NO, VAL FROM T_LOG WHERE SAMPLE_NO = 2 ORDER BY SENSOR_NO"))
        ' ORDER BY in a UNION names result columns, here one that both self-joined tables have.
        log.ExecuteSql("INSERT INTO T_EVENTLOG (ID, SERIAL_NO, SENSOR_NO, EVENT_NO, EVENT_DATE, EVENT_ID, TYPE, SAM_ID) VALUES (7, 'S1', 1, 1, #2024-03-05 10:00:00#, 6, 0, 'AL1')")
        ' Sensors 1 and 2 pair up at both sample times, giving two rows of TYPE 0; the event
        ' shares the first time and sorts first because its TYPE is -1, which gives "-1", "0",
        ' "0".
        Dim merged = Rows(log, "SELECT TL1.SAM_DATE, 0 AS TYPE, TL1.VAL, TL2.VAL FROM T_LOG AS TL1, T_LOG AS TL2 WHERE TL1.SENSOR_NO = 1 AND TL2.SENSOR_NO = 2" & _
            " AND TL1.SAM_DATE = TL2.SAM_DATE UNION ALL (SELECT TE.EVENT_DATE, -1, TE.EVENT_ID, -1 FROM T_EVENTLOG AS TE) ORDER BY SAM_DATE, TYPE")
        ' Field 1 of each row is the TYPE column.
        Assert.Equal(New String() {"-1", "0", "0"}, Array.ConvertAll(merged, Function(r) r.Split("|"c)(1)))
        ' INSERT INTO t SELECT without a column list matches columns by name.
        log.ExecuteSql("INSERT INTO T_DEVICE SELECT ID, 1 AS SEND_NO, MODEL, SERIAL_NO, 'it''s' AS [MEMO], #2024-05-01 00:00:00# AS LOAD_DATE FROM Q_DEVICE WHERE ID = 7")
        ' The SELECT gives MEMO before LOAD_DATE, unlike the column order used elsewhere, so
        ' 'it''s' lands in MEMO only if columns are matched by name.
        Assert.Equal("it's", log.SelectSqlScalar("SELECT MEMO FROM Q_DEVICE WHERE ID = 7"))
        Assert.Equal("GX-2003", log.SelectSqlScalar("SELECT MODEL FROM T_DEVICE WHERE ID = 7 AND SEND_NO = 1"))
        ' True and False are Jet's -1 and 0.
        Assert.Equal(1, CInt(log.SelectSqlScalar("SELECT COUNT(*) FROM T_CALLOG WHERE JUDGE = True")))
        ' Only one T_CALLOG row exists, and its stored True reads back as -1 when used in
        ' arithmetic.
        Assert.Equal(-1, CInt(log.SelectSqlScalar("SELECT JUDGE + 0 FROM T_CALLOG")))
        log.Disconnect()
        ' Jet DDL as Sub Main writes it.
        Dim sys As New General.OleDbCon(sysPath, "", 1000, 10)
        sys.DDL("DROP TABLE M_SENSORPOS")
        sys.DDL("CREATE TABLE M_SENSORPOS (ID LONG, MODEL CHAR(20), [POSITION] CHAR(10), ROM_NO CHAR(5), CRADLE_ROM_NO CHAR(5))")
        sys.DDL("ALTER TABLE M_SENSORPOS ADD PRIMARY KEY (ID, MODEL)")
        sys.ExecuteSql("INSERT INTO M_SENSORPOS VALUES (1, 'GX-2003', '10000', '00000', '00000')")
        ' The row repeats the primary key (1, the same model), so the insert must throw.
        Assert.ThrowsAny(Of Exception)(Function() sys.ExecuteSql("INSERT INTO M_SENSORPOS VALUES (1, 'GX-2003', '01000', '00000', '00000')"))
        Assert.Equal(0, sys.DDL("ALTER TABLE M_SENSORPOS ALTER COLUMN MODEL VARCHAR(30)"))
        sys.DDL("ALTER TABLE M_SENSORPOS ADD FLAG YESNO")
        ' A YESNO column added to a table that already has a row reads back False for that row.
        Assert.Equal(False, sys.SelectSqlScalar("SELECT FLAG FROM M_SENSORPOS"))
        sys.DDL("ALTER TABLE M_SENSORPOS DROP [POSITION]")
        ' After the drop, -1 means the table still exists but has lost the column.
        Assert.Equal(-1, sys.chkTable("POSITION", "M_SENSORPOS"))
        sys.Disconnect()
    End Sub

    <Fact>
    Public Sub NestedTransactionRolledBackInsideACommittedOne()
        Dim path As String = SysCopy()
        Dim db As New General.OleDbCon(path, "", 1000, 10)
        db.BeginTrans()
        db.ExecuteSql("INSERT INTO R_GAS (SYMBOL, UNIT, CYLINDERNO, CONCENTRATION) VALUES ('CO', 'ppm', 1, 1)")
        ' Begin opens a nested transaction inside the one opened by BeginTrans; RollbackSubTrans
        ' discards only the concentration 2 row.
        db.Begin()
        db.ExecuteSql("INSERT INTO R_GAS (SYMBOL, UNIT, CYLINDERNO, CONCENTRATION) VALUES ('CO', 'ppm', 1, 2)")
        db.RollbackSubTrans()
        db.Begin()
        db.ExecuteSql("INSERT INTO R_GAS (SYMBOL, UNIT, CYLINDERNO, CONCENTRATION) VALUES ('CO', 'ppm', 1, 3)")
        db.CommitSubTrans()
        ' Another connection reads the committed state meanwhile.
        Dim other As New General.OleDbCon(path, "", 1000, 10)
        ' Before the outer commit a second connection sees none of the rows, not even the one from
        ' the nested commit.
        Assert.Equal(0, CInt(other.SelectSqlScalar("SELECT COUNT(*) FROM R_GAS WHERE CYLINDERNO = 1")))
        db.CommitTrans()
        ' After CommitTrans the rows with concentrations 1 and 3 are there, and the rolled-back 2
        ' is not.
        Assert.Equal(New String() {"1", "3"}, Rows(other, "SELECT CONCENTRATION FROM R_GAS WHERE CYLINDERNO = 1 ORDER BY CONCENTRATION"))
        ' The committed transaction stays assigned to later commands, as with Jet.
        Assert.Equal(2, CInt(db.SelectSqlScalar("SELECT COUNT(*) FROM R_GAS WHERE CYLINDERNO = 1")))
        ' Closing with a pending transaction rolls it back; closing twice is allowed.
        db.BeginTrans()
        db.ExecuteSql("DELETE FROM R_GAS WHERE CYLINDERNO = 1")
        ' Disconnect with the DELETE still pending rolls it back, and the second Disconnect must
        ' not throw.
        db.Disconnect()
        db.Disconnect()
        Assert.Equal(2, CInt(other.SelectSqlScalar("SELECT COUNT(*) FROM R_GAS WHERE CYLINDERNO = 1")))
        ' No lock is left behind.
        Assert.Equal(2, other.ExecuteSql("DELETE FROM R_GAS WHERE CYLINDERNO = 1"))
        other.Disconnect()
    End Sub

    <Fact>
    Public Sub CompactMdbKeepsTheData()
        Dim path As String = SysCopy()
        ' The compacted database replaces the file at path, and the file it was made from is left
        ' beside it with ".old" appended.
        Call New General.Other().CompactMDB(path, "")
        Assert.True(IO.File.Exists(path & ".old"))
        Dim db As New General.OleDbCon(path, "", 1000, 10)
        ' All 10 M_ALARMDEF rows of the built database survive compaction.
        Assert.Equal(10, CInt(db.SelectSqlScalar("SELECT COUNT(*) FROM M_ALARMDEF")))
        db.Disconnect()
    End Sub
End Class
