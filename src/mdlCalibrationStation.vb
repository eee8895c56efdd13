' Starts the calibration station application and holds its shared constants and global objects.
' Main allows one running instance and sets the log mode from /L0 to /L2 switches. It then creates
' the log and the helper objects kept in module fields, and upgrades the system and log Access
' databases to the schema the program uses. Only after that does it call updateMaster and open the
' main form modally. updateMaster runs an optional script section by section and records each
' applied section as a marker table, so that section is skipped on later runs. getTrendFolder
' turns log header rows into trend data file paths.
Imports System.IO
Imports System.Data.OleDb
Imports System.Threading

Public Module mdlCalibrationStation

    'Application Information
    '   1)Program ID
    '       CStation.exe
    '       Help file      CStation.hlp
    '       Log file       CStation.log
    '       Update file    CStation.upd
    '   2)MDB configuration
    '       PC setting     CStationSys.mdb
    '       Sensor data    CStationLog.mdb (sample)
    '       Retry interval 1 sec to 10 times
    '
    '   3)Default value of form size
    '       Default form size  800*600
    '   4)Start parameter
    '       Log mode           /L0 or /L1 or /L2
    '           L0 = none
    '           L1 = release version (default)
    '           L2 = debug version
    '   
    '   5)Log file
    '       Default folder of log  \log

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Constants
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Application Information
    Friend Const PNO As String = "04033"
    Friend Const GX2003_ROMNO_AT As String = "02056"
    Friend Const DM_ROMNO_AT As String = "01991"
    Friend Const COMMON_FILE_NAME As String = "CStation"
    Friend Const INITIAL_FILE_NAME As String = "CStation.ini"
    Friend Const HELP_FILE_NAME As String = "CStation.hlp"
    Friend Const LOG_FILE_NAME As String = "CStation.log"
    Friend Const UPDATE_FILE_NAME As String = "CStation.upd"
    Friend Const MDB_PASSWORD As String = "<MDB_PASSWORD>"
    Friend Const MAKER_PASSWORD As String = "<MAKER_PASSWORD>"
    Friend Const USER_PASSWORD As String = "<USER_PASSWORD>"
    '   Default value of form size
    Friend Const DEFAULT_FORM_WIDTH1 As Integer = 800
    Friend Const DEFAULT_FORM_HEIGHT1 As Integer = 600
    Friend Const DEFAULT_FORM_WIDTH2 As Integer = 640
    Friend Const DEFAULT_FORM_HEIGHT2 As Integer = 480
    '   Access MDB file
    Friend Const DATE_FORMAT As String = "Long Date"
    Friend Const TIME_FORMAT As String = "Long Time"
    Friend Const DATE_TIME_FORMAT As String = "G"
    Friend Const SQL_RETRY_INTERVAL As Integer = 1000
    Friend Const SQL_RETRY_TIMES As Integer = 10
    '   Model
    Friend Const MODEL_GX2001 As String = "GX-2001"
    Friend Const MODEL_GX2003 As String = "GX-2003"
    Friend Const MODEL_GX2009 As String = "GX-2009"
    '   Select Alarm Mode (GX2009, XP)
    Friend Const GX2001_SAM_INTERVAL As Short = 300
    Friend Const AIR_CYLINDER_NO As Integer = 0


    Friend g_LoadTestAlternately As Boolean
    ''' <summary>
    ''' These are assigned in Main during startup and are Nothing until their step is reached.
    ''' g_AppLog is created first so that every later step can write to it.
    ''' </summary>
    Friend g_MainForm As frmMain
    Friend g_Setting As Setting
    Friend g_AppLog As General.AppLog
    Friend g_Stations As Stations

    Friend g_ClsAppMessage As General.AppMessage
    Friend g_ClsStringHandler As General.StringHandler
    Friend g_ClsOther As General.Other
    Friend g_ClsConvertUnit As ConvertUnit

    Friend Const NA_STR As String = "---"
    Friend Const NonValueString As String = "-----"
    Friend Const ImpossibleString As String = "-----"
    Friend Const NoDataString As String = "*****"

    Friend Const enumGasEventREADY = 0
    Friend Const enumGasEventIMPOSSIBLE = -118
    Friend Const enumGasEventNODATA = -121
    Friend Const enumGasEventNONE = -101

    Friend Const NA As Integer = -1
    Friend Const OVER As Integer = -2
    Friend Const FAIL As Integer = -3
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Variables
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   System data
    Friend ReadOnly g_SysDataLocation As String = _
        Application.StartupPath & "\" & COMMON_FILE_NAME & "Sys.mdb"
    '   Sample data
    Friend ReadOnly g_DefLogDataLocation As String = _
        Application.StartupPath & "\" & COMMON_FILE_NAME & "Log.mdb"
    '   Common
    Friend g_LoadTestInterval As Integer = -1

    Friend g_LastCradle As Short = 0
    Friend g_LastCommand As String = ""
    Friend g_LastSendTime As Date = NonValueDate

    ' For Database Dbnull handling

    Friend Const NonValueDate As Date = #1/1/1900#
    Friend Const dateNA As Date = #12/31/9999#

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Module name & function
    '   Main 
    '       Start the main routine
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Sub Main()

        ' Each startup step needs the ones before it. The log comes first, then the helper objects
        ' for messages, the system database, settings that give the log database path, the log
        ' database, updateMaster and finally the main form. A failed check shows a message and
        ' returns, and Finally still closes the log.
        Dim msg As String = ""
        Dim pObj As New Mutex(False, COMMON_FILE_NAME)
        Dim nRet As Integer

        Try
            Thread.CurrentThread.Name = "Main"
            ' With a zero timeout, WaitOne returns False at once when another process owns the
            ' named mutex. Main then goes straight to Finally without showing anything.
            If pObj.WaitOne(0, False) Then
                Dim nLogMode As General.AppLog.EnumLogMode = General.AppLog.EnumLogMode.RELEASE
                Dim strArgs As String() = System.Environment.GetCommandLineArgs

                ' The first argument is the program path and matches no case. If several /L
                ' switches are given the last one wins; with none, the mode stays RELEASE.
                For Each strArg As String In strArgs
                    Select Case strArg
                        Case "/L0"
                            nLogMode = General.AppLog.EnumLogMode.NONE
                        Case "/L1"
                            nLogMode = General.AppLog.EnumLogMode.RELEASE
                        Case "/L2"
                            nLogMode = General.AppLog.EnumLogMode.DEBUG
                        End Select
                Next

                ' AppLog.Open writes into this folder, so the folder has to exist before the log
                ' is opened.
                If Not System.IO.Directory.Exists(Application.StartupPath & "\log") Then
                    System.IO.Directory.CreateDirectory(Application.StartupPath & "\log")
                End If

                g_AppLog = New General.AppLog
                g_AppLog.Mode = nLogMode
                g_AppLog.Open(Application.StartupPath & "\log\" & LOG_FILE_NAME, 2)
                g_AppLog.writeline(General.AppLog.EnumLogMode.RELEASE, "Start")

                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Dim splash As New frmSplash
                splash.Show()
                splash.Refresh()

                g_ClsAppMessage = New General.AppMessage
                g_ClsStringHandler = New General.StringHandler
                g_ClsOther = New General.Other
                g_ClsConvertUnit = New ConvertUnit

                ' Without the system database the program stops after Message003. The log database
                ' below is created instead when it is missing.
                If Not File.Exists(g_SysDataLocation) Then
                    msg = g_ClsAppMessage.GetMessage("Message003")
                    MessageBox.Show(msg, Application.ProductName, _
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                Else
                    Dim oleDB As New General.OleDbCon(g_SysDataLocation, MDB_PASSWORD, _
                                                             SQL_RETRY_INTERVAL, SQL_RETRY_TIMES)
                    Dim sqlStr As String
                    ' A chkTable result of 1 drops the POSITION column of M_ALARMDEF and the table
                    ' SYS_20040208; any other result leaves both in place.
                    nRet = oleDB.chkTable("POSITION", "M_ALARMDEF")
                    If nRet = 1 Then
                        oleDB.DDL("ALTER TABLE M_ALARMDEF DROP [POSITION]")
                        oleDB.DDL("DROP TABLE SYS_20040208")
                    End If

                    ' A result of 0 creates M_SENSORPOS with a composite key on ID and MODEL;
                    ' other results keep the existing table.
                    nRet = oleDB.chkTable("ID", "M_SENSORPOS")
                    If nRet = 0 Then
                        sqlStr = "CREATE TABLE M_SENSORPOS (ID LONG, MODEL CHAR(20), [POSITION] CHAR(10), ROM_NO CHAR(5), CRADLE_ROM_NO CHAR(5))"
                        oleDB.DDL(sqlStr)
                        sqlStr = "ALTER TABLE M_SENSORPOS ADD PRIMARY KEY (ID, MODEL)"
                        oleDB.DDL(sqlStr)
                    End If
                    oleDB.Disconnect()
                End If
                g_AppLog.writeline(General.AppLog.EnumLogMode.RELEASE, _
                                 "System database exist")

                g_Setting = New Setting(Application.StartupPath & "\" & _
                                        INITIAL_FILE_NAME)
                ' Any non-zero result ends startup after a message box; -2 selects Message002 as
                ' the text.
                nRet = g_Setting.ReadSetting()
                If nRet <> 0 Then
                    Select Case nRet
                        Case -2
                            msg = g_ClsAppMessage.GetMessage("Message002")
                    End Select

                    MessageBox.Show(msg, Application.ProductName, _
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                g_AppLog.writeline(General.AppLog.EnumLogMode.RELEASE, _
                                         "Initial file loaded")

                Dim oleDB2 As General.OleDbCon = Nothing
                ' When no file exists at the configured log database path, one is written from the
                ' resource CalibrationStation.CStationLogOrg.mdb. Its M_SENSOR table is then
                ' filled from the system database.
                If Not File.Exists(g_Setting.DataLocation) Then
                    g_ClsOther.Resorce2File("CalibrationStation.CStationLogOrg.mdb", _
                                             g_Setting.DataLocation)

                    'Copy SensorDefine table
                    Dim oleDB As General.OleDbCon = Nothing
                    Dim SQLStr As String
                    Try
                        oleDB = New General.OleDbCon(g_SysDataLocation, MDB_PASSWORD, _
                                                     SQL_RETRY_INTERVAL, SQL_RETRY_TIMES)

                        SQLStr = "SELECT"
                        SQLStr += " ID, SENSOR, FULLSCALE, DIGIT, UNIT"
                        SQLStr += " FROM M_ALARMDEF"
                        ' Rows with ID up to 5 are copied one at a time, with each value turned
                        ' into a SQL literal by Val2SqlStr.
                        SQLStr += " WHERE ID <= 5"

                        Dim oleDBRead As OleDbDataReader = oleDB.SelectSql(SQLStr)

                        ' The nested Finally blocks disconnect both connections even when a read
                        ' or insert throws. The exception then reaches Main's Catch.
                        Try
                            oleDB2 = New General.OleDbCon _
                                    (g_Setting.DataLocation, MDB_PASSWORD, _
                                    SQL_RETRY_INTERVAL, SQL_RETRY_TIMES)
                            While oleDBRead.Read()
                                SQLStr = "INSERT INTO M_SENSOR"
                                SQLStr += " (ID, SENSOR, FULLSCALE, DIGIT, UNIT)"
                                SQLStr += " VALUES ("
                                SQLStr += " " + oleDB2.Val2SqlStr(oleDBRead.GetValue(0))
                                SQLStr += " ," + oleDB2.Val2SqlStr(oleDBRead.GetValue(1))
                                SQLStr += " ," + oleDB2.Val2SqlStr(oleDBRead.GetValue(2))
                                SQLStr += " ," + oleDB2.Val2SqlStr(oleDBRead.GetValue(3))
                                SQLStr += " ," + oleDB2.Val2SqlStr(oleDBRead.GetValue(4))
                                SQLStr += ")"
                                oleDB2.ExecuteSql(SQLStr)
                            End While
                        Finally
                            If oleDB2 IsNot Nothing Then
                                oleDB2.Disconnect()
                            End If
                        End Try
                    Finally
                        If oleDB IsNot Nothing Then
                            oleDB.Disconnect()
                        End If
                    End Try

                    msg = g_ClsAppMessage.GetMessage("Message010")
                    MessageBox.Show(msg, Application.ProductName, _
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' For an existing log database, each block checks one column and runs its DDL
                    ' when chkTable returns -1. Each block also adds the column it checks, so the
                    ' same check is not met on the next start.
                    oleDB2 = New General.OleDbCon _
                            (g_Setting.DataLocation, MDB_PASSWORD, _
                            SQL_RETRY_INTERVAL, SQL_RETRY_TIMES)
                    nRet = oleDB2.chkTable("OXY_ALARM", "T_DEVICE")
                    If nRet = -1 Then
                        oleDB2.DDL("ALTER TABLE T_DEVICE ADD OXY_ALARM LONG")
                    End If

                    ' Widens serial number, station and user columns across six tables, then adds
                    ' the device option columns, DESTINATION among them.
                    nRet = oleDB2.chkTable("DESTINATION", "T_DEVICE")
                    If nRet = -1 Then
                        oleDB2.DDL("ALTER TABLE T_DEVICE ALTER COLUMN SERIAL_NO VARCHAR(20)")
                        oleDB2.DDL("ALTER TABLE T_DEVICE ALTER COLUMN SNO VARCHAR(20)")
                        oleDB2.DDL("ALTER TABLE T_DEVICE ALTER COLUMN STATION VARCHAR(16)")
                        oleDB2.DDL("ALTER TABLE T_DEVICE ALTER COLUMN [USER] VARCHAR(16)")
                        oleDB2.DDL("ALTER TABLE T_CALLOG ALTER COLUMN SERIAL_NO VARCHAR(20)")
                        oleDB2.DDL("ALTER TABLE T_EVENTLOG ALTER COLUMN SERIAL_NO VARCHAR(20)")
                        oleDB2.DDL("ALTER TABLE T_LOG ALTER COLUMN SERIAL_NO VARCHAR(20)")
                        oleDB2.DDL("ALTER TABLE T_LOG_HEAD ALTER COLUMN SERIAL_NO VARCHAR(20)")
                        oleDB2.DDL("ALTER TABLE T_SENSOR ALTER COLUMN SERIAL_NO VARCHAR(20)")
                        oleDB2.DDL("ALTER TABLE T_TESTLOG ALTER COLUMN SERIAL_NO VARCHAR(20)")

                        oleDB2.DDL("ALTER TABLE T_DEVICE ADD DESTINATION YESNO")
                        oleDB2.DDL("ALTER TABLE T_DEVICE ADD AUTOZERO YESNO")
                        oleDB2.DDL("ALTER TABLE T_DEVICE ADD DEMANDZERO YESNO")
                        oleDB2.DDL("ALTER TABLE T_DEVICE ADD USERPASSWD YESNO")
                        oleDB2.DDL("ALTER TABLE T_DEVICE ADD PASSWD VARCHAR(4)")
                    End If


                    nRet = oleDB2.chkTable("STATION", "T_LOG_HEAD")
                    If nRet = -1 Then
                        oleDB2.DDL("ALTER TABLE T_LOG_HEAD ADD STATION VARCHAR(16)")
                        oleDB2.DDL("ALTER TABLE T_LOG_HEAD ADD [USER] VARCHAR(16)")
                        oleDB2.DDL("ALTER TABLE T_LOG_HEAD ADD SAM_CLOSE DATE")
                        oleDB2.DDL("ALTER TABLE T_LOG_HEAD ADD ALARM1 DOUBLE")
                        oleDB2.DDL("ALTER TABLE T_LOG_HEAD ADD ALARM2 DOUBLE")
                        oleDB2.DDL("ALTER TABLE T_LOG_HEAD ADD TWA DOUBLE")
                        oleDB2.DDL("ALTER TABLE T_LOG_HEAD ADD STEL DOUBLE")
                        oleDB2.DDL("ALTER TABLE T_LOG_HEAD ADD LUNCH_BREAK YESNO")
                    End If

                    nRet = oleDB2.chkTable("FOLDER", "T_LOG_HEAD")
                    If nRet = -1 Then
                        oleDB2.DDL("ALTER TABLE T_LOG_HEAD ADD FOLDER VARCHAR(50)")
                    End If

                    nRet = oleDB2.chkTable("BUMP_FUNCTION", "T_DEVICE")
                    If nRet = -1 Then
                        oleDB2.DDL("ALTER TABLE T_DEVICE ADD BUMP_FUNCTION YESNO")
                        oleDB2.DDL("ALTER TABLE T_DEVICE ADD BUMP_INTERVAL LONG")
                        oleDB2.DDL("ALTER TABLE T_DEVICE ADD BUMP_LIMIT_DISP YESNO")
                        oleDB2.DDL("ALTER TABLE T_DEVICE ADD BUMP_LIMIT_TYPE LONG")
                        oleDB2.DDL("ALTER TABLE T_DEVICE ADD BUMP_TIME LONG")
                        oleDB2.DDL("ALTER TABLE T_DEVICE ADD BUMP_THRESHOLD LONG")
                        oleDB2.DDL("ALTER TABLE T_DEVICE ADD BUMP_AFTER_CAL YESNO")
                        oleDB2.DDL("ALTER TABLE T_DEVICE ADD BUMP_AFTER_CAL_TIME LONG")
                    End If

                    'Added for GX5600
                    nRet = oleDB2.chkTable("TEST_DATE_PC", "T_TESTLOG")
                    If nRet = -1 Then
                        oleDB2.DDL("ALTER TABLE T_TESTLOG ADD TEST_DATE_PC DATE")
                    End If
                    oleDB2.Disconnect()
                End If
                g_AppLog.writeline(General.AppLog.EnumLogMode.RELEASE, _
                                        "Log database exist")

                ' updateMaster has to run here: it connects to g_SysDataLocation and
                ' g_Setting.DataLocation and uses g_AppLog, and all three are ready only at this
                ' point.
                updateMaster()

                g_Setting.ReadSetting()

                g_Stations = New Stations()

                ' The main form is created after every database change, and the splash is closed
                ' only once the form exists.
                g_MainForm = New frmMain
                splash.Close()
                splash.Dispose()

                ' Main blocks here until the main form closes, then Finally closes the log.
                g_MainForm.ShowDialog()
            End If

        Catch ex As Exception
            'Write Error Log Here
            g_AppLog.writeline(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            'Write Error msg (Message ID '000) Here
            msg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            '''''''''''''''
            ' End Routine
            '''''''''''''''
            If g_AppLog IsNot Nothing Then
                g_AppLog.Close()
            End If

            ' Keeps the mutex object reachable until Main ends, so it is not collected while the
            ' form is open and the named mutex stays held for the whole run.
            GC.KeepAlive(pObj)
        End Try


    End Sub

    ''' <summary>
    ''' Runs the update script in the program folder if it exists. Lines like "[SYS0105]" or
    ''' "[LOG...]" start a section for the system or log database, and the name inside the brackets
    ''' is checked as a table. When chkTable gives 0, the section's statements run in one
    ''' transaction. At the next header or at end of file that transaction is committed and CREATE
    ''' TABLE [SYS0105](UPDATE_DATE DATE) records the run, so the section is skipped from then on.
    ''' </summary>
    Private Sub updateMaster()

        Dim sSql As String = ""
        Dim logMode As General.AppLog.EnumLogMode
        Dim oSystem As General.OleDbCon = Nothing
        Dim oLog As General.OleDbCon = Nothing
        Dim dtUpdate As Date
        If Not File.Exists(Application.StartupPath & "\" & UPDATE_FILE_NAME) Then Exit Sub
        oSystem = New General.OleDbCon(g_SysDataLocation, MDB_PASSWORD, _
                                               SQL_RETRY_INTERVAL, SQL_RETRY_TIMES)
        oLog = New General.OleDbCon(g_Setting.DataLocation, MDB_PASSWORD, _
                                               SQL_RETRY_INTERVAL, SQL_RETRY_TIMES)
        Dim bBeginSystemTrans As Boolean = False
        Dim bBeginLogTrans As Boolean = False
        ' Captured once, so every marker table written in this run gets the same UPDATE_DATE.
        dtUpdate = Now()
        Dim sr As System.IO.StreamReader = File.OpenText(Application.StartupPath & "\" & UPDATE_FILE_NAME)
        ' Saved here and restored in Finally, so the log mode on exit matches the mode on entry.
        logMode = g_AppLog.Mode
        Try
            Dim TableUsed As String = ""
            Dim commentFg As Boolean = False
            Do While sr.Peek <> -1
                Dim cline As String
                cline = sr.ReadLine
                If InStr(cline, "/*") > 0 Then
                    commentFg = InStr(InStr(cline, "/*") + 2, cline, "*/") = 0
                    cline = cline.Substring(0, InStr(cline, "/*") - 1)
                End If
                If commentFg AndAlso InStr(cline, "*/") > 0 Then
                    cline = cline.Substring(InStr(cline, "*/") + 1)
                    commentFg = False
                End If
                If InStr(cline, "--") > 0 Then cline = cline.Substring(0, InStr(cline, "--") - 1)
                cline = cline.Trim()
                ' cline.Length acts as a Boolean here, so empty lines are skipped, as are lines
                ' inside an open block comment.
                If Not commentFg AndAlso cline.Length Then
                    ' A new header first finishes the active section, if there is one, before
                    ' choosing the next target.
                    If cline.Substring(0, 1) = "[" And cline.Substring(cline.Length - 1, 1) = "]" Then
                        If bBeginSystemTrans Then
                            bBeginSystemTrans = False
                            oSystem.CommitTrans()
                            ' The marker table is created between the section's commit and a
                            ' separate transaction that stores the timestamp.
                            oSystem.DDL("CREATE TABLE " & TableUsed & "(UPDATE_DATE DATE)")
                            oSystem.BeginTrans()
                            oSystem.ExecuteSql("INSERT INTO " & TableUsed & " " & _
                                    "(UPDATE_DATE) VALUES (" & oSystem.Val2SqlStr(dtUpdate) & ")")
                            oSystem.CommitTrans()
                        ElseIf bBeginLogTrans Then
                            bBeginLogTrans = False
                            oLog.CommitTrans()
                            oLog.DDL("CREATE TABLE " & TableUsed & "(UPDATE_DATE DATE)")
                            oLog.BeginTrans()
                            oLog.ExecuteSql("INSERT INTO " & TableUsed & " " & _
                                    "(UPDATE_DATE) VALUES (" & oLog.Val2SqlStr(dtUpdate) & ")")
                            oLog.CommitTrans()
                        End If

                        ' Characters 2 to 4 pick the database. Any other prefix leaves both flags
                        ' false after the commit above, so that section's statements are
                        ' discarded.
                        If cline.Substring(1, 3) = "SYS" Then
                            Dim sysUpdate As Integer
                            ' The header without brackets is the name checked. TableUsed keeps the
                            ' brackets, which Access SQL reads as a quoted name in CREATE TABLE
                            ' and INSERT.
                            sysUpdate = oSystem.chkTable("UPDATE_DATE", cline.Substring(1, cline.Length - 2))
                            If sysUpdate = 0 Then
                                TableUsed = cline
                                oSystem.BeginTrans()
                                bBeginSystemTrans = True
                            Else
                                bBeginSystemTrans = False
                            End If
                        ElseIf cline.Substring(1, 3) = "LOG" Then
                            Dim sysUpdate As Integer
                            sysUpdate = oLog.chkTable("UPDATE_DATE", cline.Substring(1, cline.Length - 2))
                            If sysUpdate = 0 Then
                                TableUsed = cline
                                oLog.BeginTrans()
                                bBeginLogTrans = True
                            Else
                                bBeginLogTrans = False
                            End If
                        End If
                        cline = ""
                    End If
                    ' Lines are joined with spaces until one ends in ";", so a statement may span
                    ' several lines. Only lines longer than two characters are appended, so the
                    ' closing ";" must share a line with other text. The ";" is cut off before
                    ' execution, and with no active section the text is discarded.
                    If (cline.Length > 2 AndAlso cline.Substring(0, 2) <> "--") Then
                        sSql += " " & cline
                        Try
                            If sSql.EndsWith(";") Then
                                If bBeginSystemTrans Then
                                    oSystem.ExecuteSql(sSql.Substring(0, sSql.Length - 1))
                                ElseIf bBeginLogTrans Then
                                    oLog.ExecuteSql(sSql.Substring(0, sSql.Length - 1))
                                End If
                                sSql = ""
                            End If
                        Catch ex As Exception
                            ' A failing statement rolls back its whole section and clears the
                            ' flag. The rest of that section is discarded and no marker table is
                            ' written, so the section runs again on the next start.
                            sSql = ""
                            If bBeginSystemTrans Then
                                oSystem.RollbackTrans()
                                bBeginSystemTrans = False
                            ElseIf bBeginLogTrans Then
                                oLog.RollbackTrans()
                                bBeginLogTrans = False
                            End If
                        End Try
                    End If
                End If
            Loop
            ' End of file closes the last section the same way a new header would.
            If bBeginSystemTrans Then
                oSystem.CommitTrans()
                oSystem.DDL("CREATE TABLE " & TableUsed & "(UPDATE_DATE DATE)")
                oSystem.BeginTrans()
                oSystem.ExecuteSql("INSERT INTO " & TableUsed & " " & _
                        "(UPDATE_DATE) VALUES (" & oSystem.Val2SqlStr(dtUpdate) & ")")
                oSystem.CommitTrans()
            ElseIf bBeginLogTrans Then
                oLog.CommitTrans()
                oLog.DDL("CREATE TABLE " & TableUsed & "(UPDATE_DATE DATE)")
                oLog.BeginTrans()
                oLog.ExecuteSql("INSERT INTO " & TableUsed & " " & _
                        "(UPDATE_DATE) VALUES (" & oLog.Val2SqlStr(dtUpdate) & ")")
                oLog.CommitTrans()
            End If
        Catch ex As Exception
            ' Any other exception ends the script, and a transaction is rolled back only if its
            ' flag is still set at that moment.
            If bBeginSystemTrans Then
                oSystem.RollbackTrans()
            ElseIf bBeginLogTrans Then
                oLog.RollbackTrans()
            End If
        Finally
            sr.Close()
            oSystem.Disconnect()
            oLog.Disconnect()
            g_AppLog.Mode = logMode
        End Try
    End Sub

    ''' <summary>
    ''' Collects a trend file path for each distinct FOLDER and SAM_ID pair matched by sqlStr that
    ''' has a folder, growing filePath by one slot per such row. If no row qualifies, filePath is
    ''' left as passed. Example: log database C:\App\CStationLog.mdb, FOLDER F1 and SAM_ID 12 give
    ''' C:\App\CStationLog_Trend\F1\12.Dat.
    ''' </summary>
    Public Sub getTrendFolder(ByVal logOleDB As General.OleDbCon, ByVal sqlStr As String, ByRef filePath() As String)

        Dim fileCount As Integer = 0
        Try
            ' The connection passed in is replaced by a new one to the log database at
            ' g_Setting.DataLocation.
            logOleDB = New General.OleDbCon(g_Setting.DataLocation, MDB_PASSWORD, _
                                                     SQL_RETRY_INTERVAL, SQL_RETRY_TIMES)
            ' The first six characters of the trimmed sqlStr, the length of SELECT, are dropped
            ' and the rest follows the new column list. So sqlStr must start with SELECT and
            ' continue directly with its FROM part: "SELECT FROM T_LOG_HEAD WHERE ..." becomes
            ' "SELECT DISTINCT FOLDER, SAM_ID  FROM T_LOG_HEAD WHERE ...".
            Dim oleDBRead As OleDbDataReader = _
                     logOleDB.SelectSql("SELECT DISTINCT FOLDER, SAM_ID " & Mid$(Trim$(sqlStr), 7))

            While oleDBRead.Read()

                ' Only rows with a folder have a trend file, and only they get a slot.
                If g_ClsStringHandler.DBNull2NullStr(oleDBRead.GetValue(0)) <> "" Then
                    ReDim Preserve filePath(fileCount)
                    filePath(fileCount) = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & _
                            "_Trend" & "\" & oleDBRead.GetValue(0) & "\" & oleDBRead.GetValue(1) & ".Dat"
                    fileCount = fileCount + 1
                End If
            End While

            oleDBRead.Close()

        Finally

            ''''''''''''''''''
            'Finally Routine
            ''''''''''''''''''

        End Try


    End Sub

End Module
