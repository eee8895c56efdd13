' The device jobs, run as the main window joins them against the stand-in station (stubs/Station):
' detection by the polling thread, what docking stores, the automatic power-off, the context
' menu (open, edit, download, clear logs, reset, power off, discharge), the Delete key behind the
' password, F12 (compaction) and the service keys.
Public Class DeviceTests

    <Fact>
    Public Sub DetectsDockedChangedDuplicateAndRemovedDetectors()
        Host.Run("DeviceTests.Detection")
    End Sub

    <Fact>
    Public Sub DockingStoresSettingsAndOnRequestLogsThenClearsThem()
        Host.Run("DeviceTests.Docking")
    End Sub

    <Fact>
    Public Sub IdleDetectorIsPoweredOff()
        Host.Run("DeviceTests.AutoPowerOff")
    End Sub

    <Fact>
    Public Sub OpenShowsTheDetectorReadOnly()
        Host.Run("DeviceTests.Open")
    End Sub

    <Fact>
    Public Sub EditWritesTheDetectorAndTheLogAndPollingGoesOn()
        Host.Run("DeviceTests.Edit")
    End Sub

    <Fact>
    Public Sub DownloadStoresTheLogs()
        Host.Run("DeviceTests.Download")
    End Sub

    <Fact>
    Public Sub ClearLogsEmptiesTheDetector()
        Host.Run("DeviceTests.ClearLogs")
    End Sub

    <Fact>
    Public Sub ResetCradle()
        Host.Run("DeviceTests.Reset")
    End Sub

    <Fact>
    Public Sub PowerOffSwitchesTheDetectorOff()
        Host.Run("DeviceTests.PowerOff")
    End Sub

    <Fact>
    Public Sub DischargeEndsWhenTheDetectorIsOut()
        Host.Run("DeviceTests.Discharge")
    End Sub

    <Fact>
    Public Sub DeleteKeyRemovesTheRecordsBehindThePassword()
        Host.Run("DeviceTests.Delete")
    End Sub

    <Fact>
    Public Sub F12CompactsTheLogDatabase()
        Host.Run("DeviceTests.Compact")
    End Sub

    <Fact>
    Public Sub ServiceKeysStopStartAndRestartPollingAndReadGas()
        Host.Run("DeviceTests.ServiceKeys")
    End Sub

    ''' <summary>Starts the program with the detectors of lines docked and polls every second.</summary>
    Private Shared Sub Start(ByVal ParamArray lines As String())
        Host.Station(lines)
        Host.Start()
        g_Setting.InquiryInterval = 1
    End Sub

    Private Shared Function Docked(ByVal serial As String) As BaseDevice
        Try
            Return g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(serial)
        Catch ex As InvalidOperationException
            ' The polling thread changed the list meanwhile.
            Return Docked(serial)
        End Try
    End Function

    ''' <summary>
    ''' Waits until the detector is docked, its settings (and logs if asked) stored, its row in the
    ''' list no longer the provisional one (SEND_NO -1) and the station in Standby.
    ''' </summary>
    Friend Shared Function Ready(ByVal serial As String) As BaseDevice
        Host.WaitUntil(Function() Docked(serial) IsNot Nothing AndAlso Docked(serial).Status = BaseDevice.EnumStatus.Standby AndAlso _
            Host.Ui(Function() g_MainForm.lvwDevice.Items.Cast(Of ListViewItem)().Any(Function(r) r.SubItems(g_MainForm.chdSerialNo.Index).Text = serial _
                AndAlso r.SubItems(g_MainForm.lvwDevice.Columns.Count + 1).Text <> "-1")) AndAlso g_MainForm.Status = frmMain.EnumStatus.STANDBY, 90)
        Return Docked(serial)
    End Function

    Private Shared Sub Gone(ByVal serial As String)
        Host.WaitUntil(Function() Docked(serial) Is Nothing, 30)
    End Sub

    ''' <summary>A message as the program formats it.</summary>
    Private Shared Function Text(ByVal id As String, ByVal a As Object, Optional ByVal b As Object = "") As String
        Return g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage(id), CStr(a), CStr(b))
    End Function

    ''' <summary>Whether the message list shows text.</summary>
    Private Shared Function Listed(ByVal text As String) As Boolean
        Return Host.Ui(Function() g_MainForm.lstLog.Items.Cast(Of Object)().Any(Function(i) CStr(i).EndsWith(" " & text)))
    End Function

    ''' <summary>Selects the detector's row and clicks a command of its context menu.</summary>
    Private Shared Sub Menu(ByVal serial As String, ByVal item As Func(Of MenuItem))
        Host.Ui(Sub()
                    For Each row As ListViewItem In g_MainForm.lvwDevice.Items
                        row.Selected = row.SubItems(g_MainForm.chdSerialNo.Index).Text = serial
                    Next
                    item().PerformClick()
                End Sub)
    End Sub

    ''' <summary>Waits until the thread of a menu command has ended.</summary>
    Private Shared Sub Done()
        Dim field As Reflection.FieldInfo = GetType(frmMain).GetField("m_CommandThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Host.WaitUntil(Function() Not CType(field.GetValue(g_MainForm), Threading.Thread).IsAlive, 60)
    End Sub

    Private Shared Function Count(ByVal sql As String) As Integer
        Dim log As New General.OleDbCon(g_Setting.DataLocation, "", 1000, 10)
        Try
            Return CInt(log.SelectSqlScalar(sql))
        Finally
            log.Disconnect()
        End Try
    End Function

    Private Shared Function Led(ByVal cradle As Integer) As BaseStation.EnumLED
        Assert.Equal(0, g_Stations.ItemFromAddress(1).CradleLEDRead(cradle))
        Return CType(g_Stations.ItemFromAddress(1).CradleLED(cradle).Read, BaseStation.EnumLED)
    End Function

    Public Shared Sub Detection()
        ' A last calibration that cannot be read (NAK to each try) leaves the detector to be read
        ' again on the next pass, which stores it.
        Dim naks As Integer = 0
        StationSim.Noise = Function(t, isReply)
                               If isReply OrElse t.Substring(3, 6) <> "01SO,R" OrElse naks = g_Setting.MaxRetry Then Return t
                               naks += 1
                               Return StationTests.BadSum(t)
                           End Function
        Start("C1 GX-2003 A03000001")
        Ready("A03000001")
        StationSim.Noise = Nothing
        Host.WaitUntil(Function() Listed(Text("Message068", "A03000001", 0)), 5)
        Assert.Equal(BaseStation.EnumLED.ORANGE, Led(1))
        ' Another detector in the same cradle: the first is out, the new one is recorded.
        Host.Station("C1 GX-2003 A03000002")
        Ready("A03000002")
        Assert.Null(Docked("A03000001"))
        Assert.True(Listed(Text("Message069", "A03000001", 0)))
        Assert.Equal(2, Count("SELECT COUNT(*) FROM T_DEVICE WHERE SEND_NO = 0"))
        ' The same serial number in a second cradle is refused.
        Host.Station("C1 GX-2003 A03000002", "C2 GX-2003 A03000002")
        Host.WaitUntil(Function() Listed(Text("Message580", "A03000002")), 30)
        Host.WaitUntil(Function() Host.Ui(Function() g_MainForm.lvwDevice.Items.Cast(Of ListViewItem)().Any(Function(r) r.Text.StartsWith("[1]") _
            AndAlso r.Text.Contains(g_ClsAppMessage.GetMessage("String167")))), 10)
        Assert.Equal(2, Count("SELECT COUNT(*) FROM T_DEVICE WHERE SEND_NO = 0"))
        ' Taken out: removed from the station and the list, still listed as recorded.
        Host.Station()
        Gone("A03000002")
        Host.WaitUntil(Function() Listed(Text("Message069", "A03000002", 0)), 5)
        Assert.Equal(0, g_Stations.ItemFromAddress(1).Devices.Count)
    End Sub

    Public Shared Sub Docking()
        ' By default docking stores the settings only.
        Start("C1 GX-2003 A03000001", "C2 GX-2009 B09000001")
        Dim dev As BaseDevice = Ready("A03000001")
        Ready("B09000001")
        Assert.Equal(2, Count("SELECT COUNT(*) FROM T_DEVICE WHERE SEND_NO = 0"))
        Assert.Equal(8, Count("SELECT COUNT(*) FROM T_SENSOR"))
        Assert.Equal(0, Count("SELECT COUNT(*) FROM T_LOG_HEAD"))
        ' A calibration attempt gives the GX-2003 a calibration history.
        Assert.Equal(0, dev.GasCalibrationWrite(New Boolean() {True, False, False, False, False}))
        ' With MustReadLogs the logs come too, and ClearLogAfterStored then clears the detector.
        g_Setting.MustReadLogs = True
        g_Setting.ClearLogAfterStored = True
        Host.Station()
        Gone("A03000001")
        Gone("B09000001")
        Host.Station("C1 GX-2003 A03000001", "C2 GX-2009 B09000001")
        Ready("A03000001")
        Ready("B09000001")
        Assert.True(Count("SELECT COUNT(*) FROM T_LOG_HEAD WHERE SERIAL_NO LIKE 'A03000001%'") > 0)
        Assert.True(Count("SELECT COUNT(*) FROM T_LOG_HEAD WHERE SERIAL_NO LIKE 'B09000001%'") > 0)
        Assert.True(Count("SELECT COUNT(*) FROM T_LOG WHERE SERIAL_NO LIKE 'A03000001%'") > 0)
        Assert.True(Count("SELECT COUNT(*) FROM T_EVENTLOG WHERE SERIAL_NO LIKE 'A03000001%'") > 0)
        Assert.True(Count("SELECT COUNT(*) FROM T_EVENTLOG WHERE SERIAL_NO LIKE 'B09000001%'") > 0)
        Assert.True(Count("SELECT COUNT(*) FROM T_CALLOG WHERE SERIAL_NO = 'A03000001' AND SENSOR_NO = 1") > 0)
        ' The GX-2009's flash image and its trend file.
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, "log", "B09000001_GX-2009.DAT")))
        Dim trend As String = Path.Combine(Application.StartupPath, "CStationLog_Trend", "B09000001")
        Assert.NotEmpty(Directory.GetFiles(trend, "*.Dat", SearchOption.AllDirectories))
        Assert.True(Listed(Text("Message096", "A03000001")))
        Assert.True(Listed(Text("Message096", "B09000001")))
    End Sub

    Public Shared Sub AutoPowerOff()
        Start()
        g_Setting.WaitingTimeForAutoPowerOff = 2
        Host.Station("C1 GX-2003 A03000001")
        Ready("A03000001")
        Host.WaitUntil(Function() Listed(Text("Message569", "A03000001")), 15)
        ' Switched off, it no longer answers: it counts as taken out.
        Gone("A03000001")
    End Sub

    Public Shared Sub Open()
        Start("C2 GX-2009 B09000001")
        Ready("B09000001")
        Menu("B09000001", Function() g_MainForm.mniOpen)
        Dim form As frmDevice = Host.Ui(Function() g_MainForm.GetDeviceFormBySerialNo("B09000001"))
        Host.Ui(Sub()
                    Assert.Equal("GX-2009", form.txtHeaderModel.Text)
                    Assert.Equal("STATION", form.txtStationID.Text)
                    Assert.False(form.btnOK.Enabled)
                    Assert.True(form.dgdSensorSetting.TableStyles(0).ReadOnly)
                    Assert.Equal("20", CType(form.dgdSensorSetting.DataSource, DataView)(0)("2nd Alarm"))
                    form.btnCancel.PerformClick()
                End Sub)
        Assert.Null(Host.Ui(Function() g_MainForm.GetDeviceFormBySerialNo("B09000001")))
    End Sub

    Public Shared Sub Edit()
        Start("C1 GX-2003 A03000001")
        Dim dev As BaseDevice = Ready("A03000001")
        Menu("A03000001", Function() g_MainForm.mniEdit)
        Dim form As frmDevice = Host.Ui(Function() g_MainForm.GetDeviceFormBySerialNo("A03000001"))
        ' The user takes a while (polling is stopped meanwhile).
        Threading.Thread.Sleep(6000)
        Host.Ui(Sub()
                    Assert.True(form.btnOK.Enabled)
                    form.txtUserID.Text = "BOB"
                    ' The detector's O2 alarms 19.5/18.0 are an L/LL pair, below fresh air.
                    form.rdoL_LL.Checked = True
                    For Each row As DataRowView In CType(form.dgdSensorSetting.DataSource, DataView)
                        If "OXY".Equals(row("Sensor")) Then row("Concentration") = "12.0"
                    Next
                    form.btnOK.PerformClick()
                End Sub)
        Host.WaitUntil(Function() Listed(Text("Message083", "A03000001")), 60)
        Assert.Equal(1, Count("SELECT COUNT(*) FROM T_DEVICE WHERE SEND_NO = 1 AND [USER] = 'BOB' AND OXY_ALARM = 1"))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM T_SENSOR WHERE SEND_NO = 1 AND SENSOR_NO = 2 AND CONCENTRATION = 12"))
        Host.WaitUntil(Function() Host.Ui(Function() g_MainForm.GetDeviceFormBySerialNo("A03000001") Is Nothing), 10)
        Assert.Equal(0, dev.UserIDRead())
        Assert.Equal("BOB", dev.UserID.Read)
        ' Polling goes on after the edit: a detector docked now is found.
        Host.Station("C1 GX-2003 A03000001", "C3 GX-2003 A03000003")
        Ready("A03000003")
    End Sub

    Public Shared Sub Download()
        Start("C1 GX-2003 A03000001")
        Ready("A03000001")
        Assert.Equal(0, Count("SELECT COUNT(*) FROM T_LOG_HEAD"))
        Menu("A03000001", Function() g_MainForm.mniDownload)
        Done()
        Assert.True(Count("SELECT COUNT(*) FROM T_LOG WHERE SERIAL_NO LIKE 'A03000001%'") > 0)
        Assert.True(Count("SELECT COUNT(*) FROM T_LOG_HEAD WHERE SERIAL_NO LIKE 'A03000001%'") > 0)
        Assert.Equal(BaseDevice.EnumStatus.Standby, Docked("A03000001").Status)
    End Sub

    Public Shared Sub ClearLogs()
        Start("C1 GX-2003 A03000001")
        Ready("A03000001")
        Menu("A03000001", Function() g_MainForm.mniClearLogs)
        Done()
        Assert.True(Listed(Text("Message096", "A03000001")))
        ' What a download brings now starts at the clearing, not at the detector's first session.
        Menu("A03000001", Function() g_MainForm.mniDownload)
        Done()
        Dim log As New General.OleDbCon(g_Setting.DataLocation, "", 1000, 10)
        Assert.True(CDate(log.SelectSqlScalar("SELECT MIN(SAM_DATE) FROM T_LOG_HEAD")) > Now.AddMinutes(-5))
        log.Disconnect()
    End Sub

    Public Shared Sub Reset()
        Start("C4 GX-2003 A03000001")
        Ready("A03000001")
        Menu("A03000001", Function() g_MainForm.mniReset)
        Done()
        Assert.True(Listed(Text("Message584", 3)))
        Assert.Equal(BaseStation.EnumLED.OFF, Led(4))
        Assert.Equal(BaseDevice.EnumStatus.Standby, Docked("A03000001").Status)
    End Sub

    Public Shared Sub PowerOff()
        Start("C1 GX-2003 A03000001")
        Ready("A03000001")
        Menu("A03000001", Function() g_MainForm.mniPowerOff)
        Done()
        Assert.True(Listed(Text("Message589", "A03000001")))
        ' Switched off, it no longer answers: it counts as taken out.
        Gone("A03000001")
    End Sub

    Public Shared Sub Discharge()
        Start("C10 GX-2009 B09000001")
        Ready("B09000001")
        Menu("B09000001", Function() g_MainForm.mniDischarge)
        ' The detector switches itself off when discharged; the job ends when the cradle is empty.
        Done()
        ' The message numbers the cradle from 0, as the main list does.
        Assert.True(Listed(Text("Message069", "B09000001", 9)))
        Assert.Null(Docked("B09000001"))
        Assert.Equal(BaseStation.EnumLED.ORANGE, Led(10))
        Assert.DoesNotContain(g_ClsAppMessage.GetMessage("Message000"), Host.Messages)
    End Sub

    Public Shared Sub Delete()
        Start()
        g_Setting.MustReadLogs = True
        Host.Station("C2 GX-2009 B09000001")
        Ready("B09000001")
        Host.Station()
        Gone("B09000001")
        Assert.True(Count("SELECT COUNT(*) FROM T_LOG_HEAD WHERE SERIAL_NO LIKE 'B09000001%'") > 0)
        Dim trend As String = Path.Combine(Application.StartupPath, "CStationLog_Trend", "B09000001")
        Assert.NotEmpty(Directory.GetFiles(trend, "*.Dat", SearchOption.AllDirectories))
        ' Delete asks for the password first; a wrong one is refused.
        Host.Ui(Sub()
                    For Each row As ListViewItem In g_MainForm.lvwDevice.Items
                        row.Selected = row.SubItems(g_MainForm.chdSerialNo.Index).Text = "B09000001"
                    Next
                End Sub)
        Dim key As Threading.Tasks.Task = Threading.Tasks.Task.Run(Sub() Host.Press(g_MainForm, Keys.Delete))
        Host.WaitUntil(Function() Host.Ui(Function() Application.OpenForms.OfType(Of frmPassword)().Any()), 10)
        Dim password As frmPassword = Host.Ui(Function() Application.OpenForms.OfType(Of frmPassword)().First())
        password.Invoke(Sub()
                            password.txtPassword.Text = "wrong"
                            password.btnOK.PerformClick()
                        End Sub)
        Assert.Contains("The password is incorrect.", Host.Messages)
        Assert.True(Count("SELECT COUNT(*) FROM T_DEVICE WHERE SERIAL_NO = 'B09000001'") > 0)
        password.Invoke(Sub()
                            password.txtPassword.Text = "admin"
                            password.btnOK.PerformClick()
                        End Sub)
        key.Wait()
        For Each table As String In New String() {"T_DEVICE", "T_SENSOR", "T_LOG_HEAD", "T_LOG", "T_EVENTLOG"}
            Assert.Equal(0, Count("SELECT COUNT(*) FROM " & table))
        Next
        Assert.Empty(Directory.GetFiles(trend, "*.Dat", SearchOption.AllDirectories))
        Assert.DoesNotContain("B09000001", Host.Ui(Function() g_MainForm.lvwDevice.Items.Cast(Of ListViewItem)().Select(Function(r) r.SubItems(g_MainForm.chdSerialNo.Index).Text).ToArray()))
    End Sub

    Public Shared Sub Compact()
        Start("C1 GX-2003 A03000001")
        Ready("A03000001")
        Host.Press(g_MainForm, Keys.F12)
        Assert.True(File.Exists(g_Setting.DataLocation & ".old"))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM T_DEVICE"))
        ' Polling goes on after the compaction.
        Host.Station("C1 GX-2003 A03000001", "C2 GX-2003 A03000002")
        Ready("A03000002")
    End Sub

    Public Shared Sub ServiceKeys()
        Start("C1 GX-2003 A03000001")
        Ready("A03000001")
        ' P and S work in debug mode only: S stops the checks, P starts them again.
        Host.Press(g_MainForm, Keys.Control Or Keys.Shift Or Keys.S)
        Assert.False(Listed("Polling Disabled"))
        Host.Press(g_MainForm, Keys.Control Or Keys.Shift Or Keys.D)
        Host.Press(g_MainForm, Keys.Control Or Keys.Shift Or Keys.S)
        Assert.True(Listed("  Polling Disabled"))
        ' A check under way runs to its end.
        Threading.Thread.Sleep(2000)
        Host.Station("C1 GX-2003 A03000001", "C2 GX-2003 A03000002")
        Threading.Thread.Sleep(4000)
        Assert.Null(Docked("A03000002"))
        Host.Press(g_MainForm, Keys.Control Or Keys.Shift Or Keys.P)
        Ready("A03000002")
        ' Q reads the gas values of every docked detector, A restarts polling: both abort the
        ' polling thread, so they are pressed while it waits for its next check, and both return
        ' once the new thread has checked the cradles.
        g_Setting.InquiryInterval = 60
        Threading.Thread.Sleep(2000)
        Host.Press(g_MainForm, Keys.Control Or Keys.Shift Or Keys.Q)
        Assert.Equal(2, Host.Ui(Function() g_MainForm.lstLog.Items.Cast(Of Object)().Count(Function(i) CStr(i).Contains("  DN 0 20.9 0 0"))))
        Host.Press(g_MainForm, Keys.Control Or Keys.Shift Or Keys.A)
        Assert.Equal(frmMain.EnumStatus.STANDBY, g_MainForm.Status)
    End Sub

End Class
