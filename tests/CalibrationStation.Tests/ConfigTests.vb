' The jobs of the settings window (frmConfig, behind btnConfig and frmPassword): the parameter tab
' and the property grid, alarm defaults and thresholds, the administrator password, the log
' database (new, chosen, imported, exported), with the real settings and databases.
Public Class ConfigTests

    <Fact>
    Public Sub ParameterTabIsSavedAndReadAtNextStart()
        Host.Run("ConfigTests.ParameterTab")
        Host.Run("ConfigTests.ParameterTabNextStart", fresh:=False)
    End Sub

    <Fact>
    Public Sub PropertyGridEditsResetsAndHidesTheDescription()
        Host.Run("ConfigTests.PropertyGrid")
    End Sub

    <Fact>
    Public Sub AlarmDefaultsAndThresholdsAreSavedToM_ALARMDEF()
        Host.Run("ConfigTests.AlarmDefaults")
    End Sub

    <Fact>
    Public Sub NewPasswordOpensTheSettings()
        Host.Run("ConfigTests.NewPassword")
    End Sub

    <Fact>
    Public Sub PasswordMustHave5To12CharactersTypedTwice()
        Host.Run("ConfigTests.PasswordRules")
    End Sub

    <Fact>
    Public Sub NewLogDatabaseIsMadeChosenAndUsedAtNextStart()
        Host.Run("ConfigTests.NewLogDatabase")
        Host.Run("ConfigTests.NewLogDatabaseNextStart", fresh:=False)
    End Sub

    <Fact>
    Public Sub InvalidLogDatabaseIsRefused()
        Host.Run("ConfigTests.InvalidLogDatabase")
    End Sub

    <Fact>
    Public Sub ImportAddsAnotherLogDatabase()
        Host.Run("ConfigTests.Import")
    End Sub

    <Fact>
    Public Sub ExportWritesCsvFilesAndADatabaseAndRemoves()
        Host.Run("ConfigTests.Export")
    End Sub

    <Fact>
    Public Sub SettingsOpenAfterAMessageBoxButNotBesideADetectorWindow()
        Host.Run("ConfigTests.AfterMessageBox")
    End Sub

    Private Shared ReadOnly Live As String = Path.Combine(Application.StartupPath, "CStationLog.mdb")
    Private Shared ReadOnly Out As String = Path.Combine(Application.StartupPath, "out")

    Public Shared Sub ParameterTab()
        Host.Start()
        Dim cfg As frmConfig = Open("admin")
        ' The administrator gets the parameter tab instead of the property grid, and sees it.
        Assert.True(Host.Ui(Function() cfg.tabOption.SelectedTab Is cfg.tpgParameter And cfg.tpgParameter.Visible))
        Assert.False(Host.Ui(Function() cfg.tabOption.TabPages.Contains(cfg.tpgProperty)))
        Host.Ui(Sub()
                    cfg.cmbCom.Text = "COM3"
                    cfg.chk10.Checked = False
                    cfg.chkManualBump.Checked = False
                    cfg.chkAutoCal.Checked = True
                    cfg.nudAutoCalInterval.Value = 120
                    cfg.nudAutoOffTime.Value = 600
                    cfg.nudAlarm.Value = 45
                End Sub)
        Close(cfg, "OK")
        Assert.Equal({g_ClsAppMessage.GetMessage("Message005"), g_ClsAppMessage.GetMessage("Message030")}, Host.Messages.ToArray())
        Dim ini As String() = File.ReadAllLines(Path.Combine(Application.StartupPath, "CStation.ini"))
        For Each line As String In {"Port=COM3", "AssignedCradles=1111111110", "AutoCalibration=True", "ValveOpenTimeBumpTest=45", _
                                    "CalibrationInterval=120", "WaitingTimeForAutoPowerOff=600"}
            Assert.Contains(line, ini)
        Next
        Assert.Equal("0", Sys("SELECT ADMIN FROM M_RIGHTUSE WHERE OBJECT = 'CanBumpTest'"))
        ' The main window follows: port, bump test and auto mode (which needs bump tests).
        Assert.Equal("COM3", Host.Ui(Function() g_MainForm.lblPort.Text))
        Assert.False(Host.Ui(Function() g_MainForm.btnBump.Enabled))
        Assert.False(Host.Ui(Function() g_MainForm.chkAuto.Enabled))
    End Sub

    Public Shared Sub ParameterTabNextStart()
        Host.Start()
        Assert.Equal("COM3", Host.Ui(Function() g_MainForm.lblPort.Text))
        Assert.False(Host.Ui(Function() g_MainForm.btnBump.Enabled))
        Dim cfg As frmConfig = Open("admin")
        Assert.Equal({"COM3", "False", "False", "True", "45", "120"}, Host.Ui(Function() New String() {cfg.cmbCom.Text, _
            CStr(cfg.chk10.Checked), CStr(cfg.chkManualBump.Checked), CStr(cfg.chkAutoCal.Checked), CStr(cfg.nudAlarm.Value), CStr(cfg.nudAutoCalInterval.Value)}))
        ' Nothing changed: Cancel closes without asking. A keystroke in the gas time box counts
        ' as a change, and the change is dropped on confirmation.
        Close(cfg, "Cancel")
        Assert.Empty(Host.Messages)
        cfg = Open("admin")
        Host.Ui(Sub() cfg.nudAlarm.Text = "60")
        Close(cfg, "Cancel")
        Assert.Equal(g_ClsAppMessage.GetMessage("Message056"), Host.Messages.Single())
        Assert.Equal(45, g_Setting.ValveOpenTimeBumpTest)
    End Sub

    Public Shared Sub PropertyGrid()
        Host.Start()
        ' The limited password gets the property grid of every setting instead of the parameter tab.
        Dim cfg As frmConfig = Open(USER_PASSWORD)
        Assert.False(Host.Ui(Function() cfg.tabOption.TabPages.Contains(cfg.tpgParameter)))
        Dim grid As PropertyGrid = cfg.pgdParameter
        Dim edited As Setting = CType(Host.Ui(Function() grid.SelectedObject), Setting)
        ' Values entered in the grid; then the port is selected and reset to its default.
        Host.Ui(Sub()
                    ComponentModel.TypeDescriptor.GetProperties(edited)("TimeOutA").SetValue(edited, 12.5!)
                    ComponentModel.TypeDescriptor.GetProperties(edited)("Port").SetValue(edited, "COM4")
                    Dim root As GridItem = grid.SelectedGridItem
                    Do Until root.Parent Is Nothing
                        root = root.Parent
                    Loop
                    grid.SelectedGridItem = root.GridItems.Cast(Of GridItem)().SelectMany(Function(c) c.GridItems.Cast(Of GridItem)()).First(Function(i) i.Label = "Port")
                    cfg.mniReset.PerformClick()
                    cfg.mniDescription.PerformClick()
                End Sub)
        Assert.Equal("COM1", edited.Port)
        Assert.False(Host.Ui(Function() grid.HelpVisible))
        Assert.False(Host.Ui(Function() cfg.mniDescription.Checked))
        Close(cfg, "OK")
        Dim ini As New General.IniFile()
        Assert.Equal("12.5", ini.ReadValueFromIniFile("Communication", "TimeOutA", "", g_Setting.IniFileName))
        Assert.Equal("COM1", ini.ReadValueFromIniFile("Communication", "Port", "", g_Setting.IniFileName))
    End Sub

    Public Shared Sub AlarmDefaults()
        Host.Start()
        Dim cfg As frmConfig = Open("admin")
        Dim rows As DataView = CType(Host.Ui(Function() cfg.dgdDefaultAlarmSetting.DataSource), DataView)
        ' Entries as the grid commits them (rows by ID: 2 OXY, 3 H2S, 4 CO); a 1st alarm above the
        ' 2nd is refused and nothing is saved.
        Host.Ui(Sub()
                    rows(3).Row("1stAlarm") = "80"
                    rows(2).Row("1stAlarm") = "-7.54"
                    rows(1).Row("TWAAlarm") = "1"
                    rows(1).Row("ZeroChase") = True
                    CType(cfg.pnlTheshold.Controls("nudA1"), NumericUpDown).Value = 40
                End Sub)
        Host.Ui(Sub() cfg.btnOK.PerformClick())
        Assert.Equal(g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message074"), "CO", "ppm", ""), Host.Messages.Single())
        Assert.Equal("25", Sys("SELECT ALARM1 FROM M_ALARMDEF WHERE ID = 4"))
        Host.Ui(Sub() rows(3).Row("1stAlarm") = "30")
        Close(cfg, "OK")
        ' Made positive and to the sensor's digits; TWA only for ppm; no zero follow for OXY;
        ' the threshold of HC %LEL also sets HC vol%.
        Assert.Equal("30.0|7.5|-1.0|0|40.0|40.0", Sys("SELECT (SELECT ALARM1 FROM M_ALARMDEF WHERE ID = 4) || '|' || " & _
            "(SELECT ALARM1 FROM M_ALARMDEF WHERE ID = 3) || '|' || TWA || '|' || ZERO_CHASE || '|' || " & _
            "(SELECT THRESHOLD FROM M_ALARMDEF WHERE ID = 1) || '|' || (SELECT THRESHOLD FROM M_ALARMDEF WHERE ID = 10) FROM M_ALARMDEF WHERE ID = 2"))
    End Sub

    Public Shared Sub NewPassword()
        Host.Start()
        Dim cfg As frmConfig = Open("admin")
        Host.Ui(Sub()
                    cfg.txtNewPassword.Text = "secret12"
                    cfg.txtReNewPassword.Text = "secret12"
                End Sub)
        Close(cfg, "OK")
        Assert.Equal("secret12", Sys("SELECT ADMIN FROM M_RIGHTUSE WHERE OBJECT = 'Password'"))
        ' The old password is refused from now on; the new one opens the settings.
        Dim pw As frmPassword = Ask("admin")
        Assert.Equal("The password is incorrect.", Host.Messages.Last())
        Assert.True(Host.Ui(Function() pw.Visible))
        Host.Ui(Sub()
                    pw.txtPassword.Text = "secret12"
                    pw.btnOK.PerformClick()
                End Sub)
        Close(Shown(), "Cancel")
    End Sub

    Public Shared Sub PasswordRules()
        Host.Start()
        Dim cfg As frmConfig = Open("admin")
        For Each entry As String() In {New String() {"abcd", "abcd", "Message095"}, New String() {"abcdef", "abcdeF", "Message011"}}
            Host.Ui(Sub()
                        cfg.txtNewPassword.Text = entry(0)
                        cfg.txtReNewPassword.Text = entry(1)
                        cfg.btnOK.PerformClick()
                    End Sub)
            Assert.Equal(g_ClsAppMessage.GetMessage(entry(2)), Host.Messages.Last())
        Next
        Assert.True(Host.Ui(Function() cfg.Visible))
        Assert.Equal("admin", Sys("SELECT ADMIN FROM M_RIGHTUSE WHERE OBJECT = 'Password'"))
        Close(cfg, "Cancel")
    End Sub

    Public Shared Sub NewLogDatabase()
        Host.Start()
        Directory.CreateDirectory(Out)
        Dim made As String = Path.Combine(Out, "made.mdb")
        Dim cfg As frmConfig = Open("admin", True)
        ' A new database from the template, with every sensor of the system database.
        Host.FileName = made
        Host.Ui(Sub() cfg.btnCreate.PerformClick())
        Assert.Equal(g_ClsAppMessage.GetMessage("Message010"), Host.Messages.Last())
        Assert.Equal("10|0", Host.Rows(made, "SELECT (SELECT COUNT(*) FROM M_SENSOR) || '|' || COUNT(*) FROM T_DEVICE").Single())
        ' Chosen with Browse and checked when the box is left; it takes effect at the next start.
        Host.FileName = made
        Host.Ui(Sub()
                    cfg.btnRef.PerformClick()
                    Host.Raise(cfg.txtLocation, "OnValidated", EventArgs.Empty)
                End Sub)
        Assert.Equal(made, Host.Ui(Function() cfg.txtLocation.Text))
        Close(cfg, "OK")
        Assert.Equal(g_ClsAppMessage.GetMessage("Message030"), Host.Messages.Last())
        Assert.Equal(made, New General.IniFile().ReadValueFromIniFile("DatabaseLocation", "DataLocation", "", g_Setting.IniFileName))
        AddDevice(made, 1, "MADE0001")
    End Sub

    Public Shared Sub NewLogDatabaseNextStart()
        Host.Start()
        Assert.Equal(Path.Combine(Out, "made.mdb"), g_Setting.DataLocation)
        Assert.Contains("MADE0001", Host.Ui(Function() g_MainForm.lvwDevice.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(g_MainForm.chdSerialNo.Index).Text).ToArray()))
    End Sub

    Public Shared Sub InvalidLogDatabase()
        Host.Start()
        Directory.CreateDirectory(Out)
        Dim bad As String = Path.Combine(Out, "bad.mdb")
        File.WriteAllText(bad, "not a database")
        Dim cfg As frmConfig = Open("admin", True)
        Host.Ui(Sub()
                    cfg.txtLocation.Text = bad
                    Host.Raise(cfg.txtLocation, "OnValidated", EventArgs.Empty)
                End Sub)
        Assert.Equal(g_ClsAppMessage.GetMessage("Message090"), Host.Messages.Single())
        Assert.Equal(g_Setting.DataLocation, Host.Ui(Function() cfg.txtLocation.Text))
        ' Chosen with Browse, it is refused the same way.
        Host.FileName = bad
        Host.Ui(Sub()
                    cfg.btnRef.PerformClick()
                    Host.Raise(cfg.txtLocation, "OnValidated", EventArgs.Empty)
                End Sub)
        Assert.Equal(g_Setting.DataLocation, Host.Ui(Function() cfg.txtLocation.Text))
        Close(cfg, "OK")
        Assert.NotEqual(bad, New General.IniFile().ReadValueFromIniFile("DatabaseLocation", "DataLocation", "", g_Setting.IniFileName))
    End Sub

    Public Shared Sub Import()
        Host.Start()
        Directory.CreateDirectory(Out)
        Dim other As String = Path.Combine(Out, "other.mdb")
        Dim cfg As frmConfig = Open("admin", True)
        Host.FileName = other
        Host.Ui(Sub() cfg.btnCreate.PerformClick())
        AddDevice(other, 7, "IMP00007")
        AddDevice(other, 3, "IMP00003")
        Host.FileName = other
        Host.Ui(Sub() cfg.btnImport.PerformClick())
        Host.WaitUntil(Function() Host.Messages.Contains(g_ClsAppMessage.GetMessage("Message046")), 30)
        ' Renumbered from 1 in the order of the old IDs, with every table and the trend files.
        For Each table As String In {"T_DEVICE", "T_SENSOR", "T_CALLOG", "T_TESTLOG", "T_LOG_HEAD", "T_LOG", "T_EVENTLOG"}
            Assert.Equal({"1|IMP00003", "2|IMP00007"}, Host.Rows(Live, "SELECT ID || '|' || RTRIM(SERIAL_NO) FROM " & table & " ORDER BY ID"))
        Next
        Assert.Equal("IMP00007", File.ReadAllText(Path.Combine(Application.StartupPath, "CStationLog_Trend", "IMP00007", "IV1.Dat")))
        Assert.Equal(2, Host.Ui(Function() cfg.lvwDevice.Items.Count))
        Assert.Equal(12, Host.Ui(Function() g_MainForm.lvwDevice.Items.Count))
        ' An older database, whose header table has no FOLDER column.
        Dim old As String = Path.Combine(Out, "old.mdb")
        Host.FileName = old
        Host.Ui(Sub() cfg.btnCreate.PerformClick())
        AddDevice(old, 1, "IMP00001")
        Dim db As New General.OleDbCon(old, "", 1000, 10)
        db.ExecuteSql("ALTER TABLE T_LOG_HEAD DROP COLUMN FOLDER")
        db.Disconnect()
        Host.Messages.Clear()
        Host.FileName = old
        Host.Ui(Sub() cfg.btnImport.PerformClick())
        Host.WaitUntil(Function() Host.Messages.Contains(g_ClsAppMessage.GetMessage("Message046")), 30)
        Assert.Equal({"3|IMP00001"}, Host.Rows(Live, "SELECT ID || '|' || RTRIM(SERIAL_NO) FROM T_LOG_HEAD WHERE ID = 3"))
        Close(cfg, "Cancel")
    End Sub

    Public Shared Sub Export()
        Host.Start()
        Directory.CreateDirectory(Out)
        AddDevice(Live, 1, "EXP00001")
        AddDevice(Live, 2, "EXP00002")
        Dim cfg As frmConfig = Open("admin", True)
        ' CSV: one file per table with the selected detectors; nothing can be removed.
        Host.FileName = Path.Combine(Out, "exp.csv")
        Host.Ui(Sub()
                    cfg.rboCSV.Checked = True
                    cfg.lvwDevice.Items(0).Selected = True
                    cfg.lvwDevice.Items(1).Selected = True
                    cfg.btnExport.PerformClick()
                End Sub)
        Host.WaitUntil(Function() Host.Messages.Contains(g_ClsAppMessage.GetMessage("Message047")), 30)
        Assert.False(Host.Ui(Function() cfg.chkRemove.Enabled))
        For Each table As String In {"DEVICE", "SENSOR", "CALLOG", "TESTLOG", "LOG_HEAD", "LOG", "EVENTLOG"}
            Dim lines As String() = File.ReadAllLines(Path.Combine(Out, "exp_" & table & ".csv"))
            Assert.Equal(3, lines.Length)
            Assert.Contains("""EXP00002", lines(2))
        Next
        Assert.Equal("2,""EXP00002    "",1,1,2024-03-02 10:00:00,""Calibration"",1,""IV1""", File.ReadAllLines(Path.Combine(Out, "exp_EVENTLOG.csv"))(2))
        ' Database: a new file from the template; removed from this one, which is compacted.
        Dim exported As String = Path.Combine(Out, "exp.mdb")
        Host.Messages.Clear()
        Host.FileName = exported
        Host.Ui(Sub()
                    cfg.rboMDB.Checked = True
                    cfg.chkRemove.Checked = True
                    cfg.lvwDevice.Items(1).Selected = False
                    cfg.btnExport.PerformClick()
                End Sub)
        Host.WaitUntil(Function() Host.Messages.Contains(g_ClsAppMessage.GetMessage("Message047")), 30)
        For Each table As String In {"T_DEVICE", "T_SENSOR", "T_CALLOG", "T_TESTLOG", "T_LOG_HEAD", "T_LOG", "T_EVENTLOG"}
            Assert.Equal({"1|EXP00001"}, Host.Rows(exported, "SELECT ID || '|' || RTRIM(SERIAL_NO) FROM " & table))
            Assert.Equal({"2|EXP00002"}, Host.Rows(Live, "SELECT ID || '|' || RTRIM(SERIAL_NO) FROM " & table))
        Next
        Assert.Equal("10", Host.Rows(exported, "SELECT COUNT(*) FROM M_SENSOR").Single())
        Assert.True(File.Exists(Path.Combine(Out, "exp_Trend", "EXP00001", "IV1.Dat")))
        Assert.False(File.Exists(Path.Combine(Application.StartupPath, "CStationLog_Trend", "EXP00001", "IV1.Dat")))
        Assert.True(File.Exists(Live & ".old"))
        Assert.Equal(1, Host.Ui(Function() cfg.lvwDevice.Items.Count))
        Close(cfg, "Cancel")
    End Sub

    Public Shared Sub AfterMessageBox()
        Host.Station("C1 GX-2003 A03000001")
        Host.Start()
        DeviceTests.Ready("A03000001")
        ' A message box of the main window, answered: a bump test with no detector selected.
        Host.Messages.Clear()
        Host.Ui(Sub() g_MainForm.btnBump.PerformClick())
        Assert.Equal(1, Host.Messages.Count)
        Close(Open("admin"), "Cancel")
        ' A detector window is open: the settings are refused until it is closed.
        Host.Ui(Sub()
                    For Each row As ListViewItem In g_MainForm.lvwDevice.Items
                        row.Selected = row.SubItems(g_MainForm.chdSerialNo.Index).Text = "A03000001"
                    Next
                    g_MainForm.mniOpen.PerformClick()
                End Sub)
        Host.Messages.Clear()
        Host.Ui(Sub() g_MainForm.btnConfig.PerformClick())
        Assert.Equal(g_ClsAppMessage.GetMessage("Message040"), Host.Messages.Single())
        Host.Ui(Sub() g_MainForm.GetDeviceFormBySerialNo("A03000001").btnCancel.PerformClick())
        Close(Open("admin"), "Cancel")
    End Sub

    ''' <summary>
    ''' Clicks btnConfig and answers frmPassword with password; gives the password dialog while it
    ''' is still open (a wrong password), else Nothing.
    ''' </summary>
    Private Shared Function Ask(ByVal password As String) As frmPassword
        Host.Messages.Clear()
        g_MainForm.BeginInvoke(New MethodInvoker(Sub() g_MainForm.btnConfig.PerformClick()))
        Dim pw As frmPassword = Nothing
        Host.WaitUntil(Function()
                           pw = Host.Ui(Function() Application.OpenForms.OfType(Of frmPassword)().FirstOrDefault(Function(f) f.Visible))
                           Return pw IsNot Nothing
                       End Function, 30)
        g_MainForm.BeginInvoke(New MethodInvoker(Sub()
                                                     pw.txtPassword.Text = password
                                                     pw.btnOK.PerformClick()
                                                 End Sub))
        Host.WaitUntil(Function() Host.Messages.Count > 0 OrElse Not Host.Ui(Function() pw.Visible), 30)
        Return If(Host.Ui(Function() pw.Visible), pw, Nothing)
    End Function

    ''' <summary>Opens the settings as btnConfig does, through frmPassword (on the database tab).</summary>
    Private Shared Function Open(ByVal password As String, Optional ByVal database As Boolean = False) As frmConfig
        Assert.True(Ask(password) Is Nothing, String.Join(" | ", Host.Messages))
        Dim cfg As frmConfig = Shown()
        If database Then Host.Ui(Sub() cfg.tabOption.SelectedTab = cfg.tpgDatabase)
        Return cfg
    End Function

    Private Shared Function Shown() As frmConfig
        Dim cfg As frmConfig = Nothing
        Host.WaitUntil(Function()
                           cfg = Host.Ui(Function() Application.OpenForms.OfType(Of frmConfig)().FirstOrDefault(Function(f) f.Visible))
                           Return cfg IsNot Nothing
                       End Function, 30)
        Return cfg
    End Function

    ''' <summary>
    ''' Clicks OK or Cancel (message boxes answered by Host) and waits until btnConfig's handler has
    ''' disposed of the window: until then it is one of the main window's owned forms.
    ''' </summary>
    Private Shared Sub Close(ByVal cfg As frmConfig, ByVal button As String)
        Dim target As Button = If(button = "OK", cfg.btnOK, cfg.btnCancel)
        g_MainForm.BeginInvoke(New MethodInvoker(Sub() target.PerformClick()))
        Host.WaitUntil(Function() Host.Ui(Function() cfg.IsDisposed), 30)
    End Sub

    ''' <summary>A single value of the system database, as text.</summary>
    Private Shared Function Sys(ByVal sql As String) As String
        Return Host.Rows(g_SysDataLocation, sql).Single()
    End Function

    ''' <summary>
    ''' Records a detector in a log database as a download does: a row in each of the seven tables
    ''' (the log tables with the serial padded to the protocol's 12 characters) and a trend file
    ''' beside the database.
    ''' </summary>
    Private Shared Sub AddDevice(ByVal dbFile As String, ByVal id As Integer, ByVal serial As String)
        Dim db As New General.OleDbCon(dbFile, "", 1000, 10)
        Dim s As String = db.Val2SqlStr(serial)
        Dim padded As String = db.Val2SqlStr(serial.PadRight(12))
        Dim day As String = db.Val2SqlStr(New DateTime(2024, 3, id, 10, 0, 0))
        For Each sql As String In {"T_DEVICE (ID, SEND_NO, MODEL, SERIAL_NO, STATION, [USER], DATE_TIME, CAL_INTERVAL, SAM_INTERVAL, LOAD_DATE) VALUES (" & _
                                       id & ", 0, 'GX-2009', " & s & ", 'ST', 'US', " & day & ", 90, 300, " & day & ")", _
                                   "T_SENSOR (ID, SEND_NO, SERIAL_NO, SENSOR_NO, SENSOR_ID) VALUES (" & id & ", 0, " & s & ", 1, 3)", _
                                   "T_CALLOG (ID, SEND_NO, SERIAL_NO, SENSOR_NO, CAL_NO, CAL_DATE, JUDGE) VALUES (" & id & ", 0, " & s & ", 1, 1, " & day & ", True)", _
                                   "T_TESTLOG (ID, SEND_NO, SERIAL_NO, SENSOR_NO, TEST_NO, TEST_DATE, JUDGE) VALUES (" & id & ", 0, " & s & ", 1, 1, " & day & ", True)", _
                                   "T_LOG_HEAD (ID, SERIAL_NO, SENSOR_NO, SAM_ID, SAM_DATE, FOLDER) VALUES (" & id & ", " & padded & ", 1, 'IV1', " & day & ", " & s & ")", _
                                   "T_LOG (ID, SERIAL_NO, SENSOR_NO, SAM_ID, SAMPLE_NO, SAM_DATE, VAL) VALUES (" & id & ", " & padded & ", 1, 'IV1', 1, " & day & ", 2.5)", _
                                   "T_EVENTLOG (ID, SERIAL_NO, SENSOR_NO, EVENT_NO, EVENT_DATE, EVENT_ID, TYPE, SAM_ID) VALUES (" & id & ", " & padded & ", 1, 1, " & day & ", 6, 1, 'IV1')"}
            db.ExecuteSql("INSERT INTO " & sql)
        Next
        db.Disconnect()
        Dim trend As String = Path.Combine(Path.ChangeExtension(dbFile, Nothing) & "_Trend", serial)
        Directory.CreateDirectory(trend)
        File.WriteAllText(Path.Combine(trend, "IV1.Dat"), serial)
    End Sub
End Class
