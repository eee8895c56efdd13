' The start: Sub Main with the real settings and databases, up to the main window.
Public Class StartTests

    <Fact>
    Public Sub FirstAndSecondStart()
        Host.Run("StartTests.FirstStart", "/L2")
        Host.Run("StartTests.SecondStart", "/L0", fresh:=False)
    End Sub

    Public Shared Sub FirstStart()
        File.WriteAllLines(Path.Combine(Application.StartupPath, "CStation.upd"), New String() { _
            "/* a one-line comment */", _
            "[SYS_0001] -- a patch of the system database", _
            "UPDATE M_GAS SET LEL = LEL + 1;", "/* a comment", "DELETE FROM M_GAS;", "that ends here */", _
            "[LOG_0001]", "INSERT INTO M_EVENT (ID, EVENT)", "VALUES (900, 'patched');"})
        Host.Start()
        ' No ini and no log database: both are made, and the user is told of the new database.
        Assert.Equal(1, Host.Messages.Count)
        Assert.Equal("COM1", New General.IniFile().ReadValueFromIniFile("Communication", "Port", "", Path.Combine(Application.StartupPath, "CStation.ini")))
        Dim log As New General.OleDbCon(g_Setting.DataLocation, "", 1000, 10)
        Assert.Equal(10, CInt(log.SelectSqlScalar("SELECT COUNT(*) FROM M_SENSOR")))
        Assert.Equal("patched", log.SelectSqlScalar("SELECT EVENT FROM M_EVENT WHERE ID = 900"))
        Assert.Equal(1, log.chkTable("UPDATE_DATE", "LOG_0001"))
        log.Disconnect()
        ' The main window lists the ten assigned, empty cradles.
        Assert.Equal(10, Host.Ui(Function() g_MainForm.lvwDevice.Items.Count))
        Assert.False(Host.Ui(Function() Application.OpenForms.OfType(Of frmSplash)().Any()))
        Host.Finish()
        Dim text As String = File.ReadAllText(Path.Combine(Application.StartupPath, "log", "CStation.log"))
        ' /L2 logs the debug lines too: every SQL statement.
        Assert.Contains("Start", text)
        Assert.Contains("SELECT", text)
    End Sub

    Public Shared Sub SecondStart()
        Dim logFile As String = Path.Combine(Application.StartupPath, "log", "CStation.log")
        Dim before As String = File.ReadAllText(logFile)
        Host.Start()
        ' The log database is found; the patch is marked applied and does not run again.
        Assert.Empty(Host.Messages)
        Dim sys As New General.OleDbCon(g_SysDataLocation, "", 1000, 10)
        Assert.Equal(21.0, CDbl(sys.SelectSqlScalar("SELECT LEL FROM M_GAS WHERE SYMBOL = 'HC' AND UNIT = '%LEL'")))
        sys.Disconnect()
        ' /L0: nothing is logged.
        Host.Finish()
        Assert.Equal(before, File.ReadAllText(logFile))
    End Sub
End Class
