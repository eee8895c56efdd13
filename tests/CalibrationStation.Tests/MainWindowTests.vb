' The jobs of the main window (frmMain), run through its own controls and keys: the clock and the
' daily refresh, the device list, its CSV file, clipboard text and printout, the message list with
' its daily file and log-mode keys, and Exit.
Public Class MainWindowTests

    <Fact>
    Public Sub ClockAndDailyRefresh()
        Host.Run("MainWindowTests.Clock")
    End Sub

    <Fact>
    Public Sub DeviceListViewsSortsFiltersAndRefreshes()
        Host.Run("MainWindowTests.DeviceList")
    End Sub

    <Fact>
    Public Sub DueDatesAndColoursComeFromTheLogs()
        Host.Run("MainWindowTests.DueDates")
    End Sub

    <Fact>
    Public Sub SaveWritesTheListAsCsv()
        Host.Run("MainWindowTests.SaveCsv")
    End Sub

    <Fact>
    Public Sub CopyPutsTheListOnTheClipboard()
        Host.Run("MainWindowTests.Copy")
    End Sub

    <Fact>
    Public Sub PrintGivesPdfPages()
        Host.Printer()
        Host.Run("MainWindowTests.Print")
    End Sub

    <Fact>
    Public Sub MessageListAndItsDailyFile()
        Host.Run("MainWindowTests.Messages")
    End Sub

    <Fact>
    Public Sub DebugAndReleaseKeys()
        Host.Run("MainWindowTests.LogModes")
    End Sub

    <Fact>
    Public Sub ExitAsksFirst()
        Host.Run("MainWindowTests.ExitAsks")
    End Sub

    Public Shared Sub Clock()
        Host.Start()
        Dim clock As Func(Of String) = Function() Host.Ui(Function() g_MainForm.lblDateTime.Text)
        Host.WaitUntil(Function() IsDate(clock()) AndAlso Math.Abs(DateDiff(DateInterval.Second, CDate(clock()), Now)) <= 2, 10)
        Dim shown As String = clock()
        Host.WaitUntil(Function() clock() <> shown, 3)
        ' Within the day the list is not read again; on the first tick of another day it is.
        Host.Ui(Sub() g_MainForm.lvwDevice.Items.Clear())
        Threading.Thread.Sleep(2500)
        Assert.Equal(0, Host.Ui(Function() g_MainForm.lvwDevice.Items.Count))
        GetType(frmMain).GetField("m_Day", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .SetValue(g_MainForm, Now.Day Mod 28 + 1)
        Host.WaitUntil(Function() Host.Ui(Function() g_MainForm.lvwDevice.Items.Count) = 10, 3)
    End Sub

    Public Shared Sub DeviceList()
        Host.Station("C1 GX-2003 A03000001", "C4 GX-2001 A01000001")
        Host.Start()
        ' Docked detectors are recorded (Message100) and listed from the log database; one taken
        ' out stays listed.
        Dim saved As Func(Of String, Boolean) = Function(serial) Host.Ui(Function() g_MainForm.lstLog.Items.Cast(Of String)().Any( _
            Function(line) line.EndsWith(g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message100"), serial, "", ""))))
        Host.WaitUntil(Function() saved("A03000001") And saved("A01000001"), 90)
        Assert.Equal({"A01000001", "A03000001"}, Column(g_MainForm.chdSerialNo).Where(Function(s) s <> "-").OrderBy(Function(s) s).ToArray())
        Host.Station("C1 GX-2003 A03000001")
        Host.WaitUntil(Function() Column(g_MainForm.chdCradleChannel).Contains("N"), 30)
        Assert.Equal(11, Host.Ui(Function() g_MainForm.lvwDevice.Items.Count))

        Host.Ui(Sub() g_MainForm.rdoDetails.PerformClick())
        Assert.Equal(View.Details, Host.Ui(Function() g_MainForm.lvwDevice.View))
        Assert.True(Host.Ui(Function() g_MainForm.btnPrint.Enabled))
        Host.Ui(Sub() g_MainForm.rdoLargeIcon.PerformClick())
        Assert.Equal(View.LargeIcon, Host.Ui(Function() g_MainForm.lvwDevice.View))
        Assert.False(Host.Ui(Function() g_MainForm.btnPrint.Enabled))

        ' A click on a column sorts by it; a second click turns the order round.
        Dim byModel As New ColumnClickEventArgs(g_MainForm.chdModel.Index)
        Host.Raise(g_MainForm.lvwDevice, "OnColumnClick", byModel)
        Assert.Equal({"CRADLE", "GX-2001", "GX-2003"}, Column(g_MainForm.chdModel).Distinct().ToArray())
        Host.Raise(g_MainForm.lvwDevice, "OnColumnClick", byModel)
        Assert.Equal({"GX-2003", "GX-2001", "CRADLE"}, Column(g_MainForm.chdModel).Distinct().ToArray())

        Host.Raise(g_MainForm.chkConnectedDevice, "OnClick", EventArgs.Empty)
        Assert.Equal({"A03000001", "-"}, Column(g_MainForm.chdSerialNo).Distinct().ToArray())
        Host.Raise(g_MainForm.chkConnectedDevice, "OnClick", EventArgs.Empty)
        Assert.Contains("A01000001", Column(g_MainForm.chdSerialNo))

        Host.Ui(Sub() g_MainForm.lvwDevice.Items.Clear())
        Host.Press(g_MainForm, Keys.F5)
        Assert.Equal(11, Host.Ui(Function() g_MainForm.lvwDevice.Items.Count))
    End Sub

    Public Shared Sub DueDates()
        Host.Start()
        AddDevices(3)
        ' Calibration due: the oldest last calibration of the sensors + the interval (90 days),
        ' orange from 10 days before, red after it. Bump test due: the oldest last bump test, or
        ' else that calibration, + 30 days. Nothing logged, nothing due.
        Dim noon As Date = Today.AddHours(12)
        Dim log As New General.OleDbCon(g_Setting.DataLocation, "", 1000, 10)
        For Each row As Object() In New Object()() {New Object() {1, 1, -85}, New Object() {1, 2, -80}, New Object() {2, 1, -100}}
            log.ExecuteSql("INSERT INTO T_SENSOR (ID, SEND_NO, SERIAL_NO, SENSOR_NO, SENSOR_ID) VALUES (" & row(0) & ", 0, " & _
                log.Val2SqlStr(Serial(row(0))) & ", " & row(1) & ", " & row(1) & ")")
            log.ExecuteSql("INSERT INTO T_CALLOG (SERIAL_NO, SENSOR_NO, CAL_DATE, JUDGE) VALUES (" & _
                log.Val2SqlStr(Serial(row(0))) & ", " & row(1) & ", " & log.Val2SqlStr(noon.AddDays(row(2))) & ", True)")
        Next
        log.ExecuteSql("INSERT INTO T_TESTLOG (SERIAL_NO, SENSOR_NO, TEST_DATE, JUDGE) VALUES (" & log.Val2SqlStr(Serial(1)) & ", 1, " & log.Val2SqlStr(noon.AddDays(-3)) & ", True)")
        log.Disconnect()
        Host.Press(g_MainForm, Keys.F5)
        ' The empty cradles come first (their item text "[0]" sorts before "[N]").
        Assert.Equal({Format(noon.AddDays(27), "G"), Format(noon.AddDays(-70), "G"), ""}, Column(g_MainForm.chdNextTestDate).Skip(10).ToArray())
        Assert.Equal({Format(noon.AddDays(5), "G"), Format(noon.AddDays(-10), "G"), ""}, Column(g_MainForm.chdNextCalDate).Skip(10).ToArray())
        Assert.Equal({Color.Orange, Color.Red, SystemColors.Window}, _
            Host.Ui(Function() g_MainForm.lvwDevice.Items.Cast(Of ListViewItem)().Skip(10).Select(Function(i) i.BackColor).ToArray()))
    End Sub

    Public Shared Sub SaveCsv()
        Host.Start()
        AddDevices(2)
        ' With "connected devices only" (none docked) the file still lists every device, and the
        ' box stays checked.
        Host.Raise(g_MainForm.chkConnectedDevice, "OnClick", EventArgs.Empty)
        Directory.CreateDirectory(Path.Combine(Application.StartupPath, "out"))
        Dim file As String = Path.Combine(Application.StartupPath, "out", "list.csv")
        Host.FileName = file
        Host.Ui(Sub() g_MainForm.btnSave.PerformClick())
        Assert.Equal({"Device list", "Serial No.,Model,Station ID,User ID,Next bump test,Next calibration,Cal. interval,Sampling interval", _
                      "T0000001,GX-2001,ST,US,,,90,300", "T0000002,GX-2001,ST,US,,,90,300"}, IO.File.ReadAllLines(file))
        Assert.True(Host.Ui(Function() g_MainForm.chkConnectedDevice.Checked))
        Assert.DoesNotContain("T0000001", Column(g_MainForm.chdSerialNo))
    End Sub

    Public Shared Sub Copy()
        Host.Start()
        AddDevices(1)
        Host.Ui(Sub() g_MainForm.btnClipBoard.PerformClick())
        Assert.Equal("Device list" & vbCrLf & "Serial No." & vbTab & "Model" & vbTab & "Station ID" & vbTab & "User ID" & vbTab & _
            "Next bump test" & vbTab & "Next calibration" & vbTab & "Cal. interval" & vbTab & "Sampling interval" & vbCrLf & _
            "T0000001" & vbTab & "GX-2001" & vbTab & "ST" & vbTab & "US" & vbTab & vbTab & vbTab & "90" & vbTab & "300" & vbCrLf, _
            Host.Ui(Function() Clipboard.GetText()))
    End Sub

    Public Shared Sub Print()
        Host.Start()
        ' More devices than a page holds; cups-pdf writes the pages into $HOME/PDF.
        AddDevices(60)
        g_Setting.Printer = "PDF"
        Host.Ui(Sub() g_MainForm.rdoDetails.PerformClick())
        Dim pages As String() = Host.Printed(Sub() g_MainForm.btnPrint.PerformClick(), "T0000060").Split(ChrW(12))
        Assert.Contains("Devicelist", pages(0))
        Assert.Contains("1/2", pages(0))
        Assert.Contains("SerialNo.", pages(0))
        Assert.Contains("T0000001GX-2001STUS90300", pages(0))
        ' Later pages: under CUPS (pstops turns them for the landscape option Mono adds) their
        ' right edge is cut off, page number included, so only the rows are looked for there.
        Assert.Contains("T0000060", pages(1))
        Assert.DoesNotContain("CRADLE", String.Concat(pages))
    End Sub

    Public Shared Sub Messages()
        Host.Start()
        Dim items As Func(Of String()) = Function() Host.Ui(Function() g_MainForm.lstLog.Items.Cast(Of String)().ToArray())
        Dim selected As Func(Of Integer) = Function() Host.Ui(Function() g_MainForm.lstLog.SelectedIndex)
        Host.Ui(Sub() g_MainForm.WriteLogList(General.AppLog.EnumLogMode.RELEASE, "first"))
        Host.Ui(Sub() g_MainForm.WriteLogList(General.AppLog.EnumLogMode.DEBUG, "hidden"))
        Host.Ui(Sub() g_MainForm.WriteLogList(General.AppLog.EnumLogMode.RELEASE, "second"))
        ' Release mode drops debug lines; the list follows the newest line while auto-scroll is on.
        Host.WaitUntil(Function() items().Length = 2, 3)
        Assert.EndsWith(" second", items()(1))
        Assert.Equal(1, selected())
        Dim file As String = Path.Combine(Application.StartupPath, "log", "CStation" & Now.ToString("yyyyMMdd") & ".log")
        Assert.Equal(items(), IO.File.ReadAllLines(file))

        Host.Ui(Sub() g_MainForm.mniAutoScroll.PerformClick())
        Host.Ui(Sub() g_MainForm.WriteLogList(General.AppLog.EnumLogMode.RELEASE, "third"))
        Host.WaitUntil(Function() items().Length = 3, 3)
        Assert.Equal(1, selected())

        ' The list keeps LogListRows lines; the file keeps all.
        g_Setting.LogListRows = 3
        Host.Ui(Sub() g_MainForm.WriteLogList(General.AppLog.EnumLogMode.RELEASE, "fourth"))
        Host.WaitUntil(Function() items()(0).EndsWith(" second"), 3)
        Assert.Equal(3, items().Length)
        Assert.Equal(4, IO.File.ReadAllLines(file).Length)

        ' A double click shows the line in a message box.
        Host.Ui(Sub() g_MainForm.lstLog.SelectedIndex = 1)
        Host.Raise(g_MainForm.lstLog, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal(items()(1), Host.Messages.Last())
    End Sub

    Public Shared Sub LogModes()
        Host.Start()
        Dim items As Func(Of String()) = Function() Host.Ui(Function() g_MainForm.lstLog.Items.Cast(Of String)().ToArray())
        Dim appLog As Func(Of String) = Function()
                                            Using reader As New StreamReader(New FileStream(Path.Combine(Application.StartupPath, "log", "CStation.log"), _
                                                                                            FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                                                Return reader.ReadToEnd()
                                            End Using
                                        End Function
        ' Debug mode: the station's frames are listed and the SQL of a refresh is logged.
        Host.Press(g_MainForm, Keys.Control Or Keys.Shift Or Keys.D)
        Host.WaitUntil(Function() items().Length > 1, 10)
        Assert.EndsWith(" Debug Mode", items()(0))
        Host.Press(g_MainForm, Keys.F5)
        Assert.Contains("FROM ((Q_DEVICE", appLog())
        ' Release mode: the list is cleared (but for lines on their way), and neither debug lines
        ' nor SQL follow.
        Host.Press(g_MainForm, Keys.Control Or Keys.Shift Or Keys.R)
        Threading.Thread.Sleep(1000)
        Dim listed As String() = items()
        Dim logged As String = appLog()
        Host.Press(g_MainForm, Keys.F5)
        Threading.Thread.Sleep(3000)
        Assert.Equal(listed, items())
        Assert.Equal(logged, appLog())
        Assert.Contains(listed, Function(line) line.EndsWith(" Release Mode"))
        Assert.DoesNotContain(listed, Function(line) line.EndsWith(" Debug Mode"))
    End Sub

    Public Shared Sub ExitAsks()
        Host.Start()
        Dim shown As Integer = Host.Messages.Count
        ' Cancel keeps the window open. (Under Mono the box may come a moment after the click.)
        Host.Answers.Enqueue(DialogResult.Cancel)
        Host.Ui(Sub() g_MainForm.btnExit.PerformClick())
        Host.WaitUntil(Function() Host.Messages.Count = shown + 1, 10)
        Assert.Equal(g_ClsAppMessage.GetMessage("Message031"), Host.Messages.Last())
        Threading.Thread.Sleep(1000)
        Assert.True(Host.Ui(Function() g_MainForm.Visible))
        ' OK closes it, and Sub Main ends.
        Host.Ui(Sub() g_MainForm.btnExit.PerformClick())
        Host.WaitUntil(Function() Not g_MainForm.Visible, 10)
        Assert.Equal(shown + 2, Host.Messages.Count)
    End Sub

    Private Shared Function Serial(ByVal n As Integer) As String
        Return "T" & n.ToString("0000000")
    End Function

    ''' <summary>Records n GX-2001 detectors (T0000001 …) in the log database and presses F5.</summary>
    Private Shared Sub AddDevices(ByVal n As Integer)
        Dim log As New General.OleDbCon(g_Setting.DataLocation, "", 1000, 10)
        For i As Integer = 1 To n
            log.ExecuteSql("INSERT INTO T_DEVICE (ID, SEND_NO, MODEL, SERIAL_NO, STATION, [USER], DATE_TIME, CAL_INTERVAL, SAM_INTERVAL, LOAD_DATE)" & _
                " VALUES (" & i & ", 0, 'GX-2001', " & log.Val2SqlStr(Serial(i)) & ", 'ST', 'US', " & log.Val2SqlStr(Now) & ", 90, 300, " & log.Val2SqlStr(Now) & ")")
        Next
        log.Disconnect()
        Host.Press(g_MainForm, Keys.F5)
    End Sub

    ''' <summary>The texts of one column of the device list, top to bottom.</summary>
    Private Shared Function Column(ByVal header As ColumnHeader) As String()
        Return Host.Ui(Function() g_MainForm.lvwDevice.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(header.Index).Text).ToArray())
    End Function
End Class
