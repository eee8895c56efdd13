' Gas supply, calibration and bump tests, through frmMain and its windows against the stand-in
' station (stubs/Station): solenoids and cylinders, manual calibration, manual bump test with the
' "auto" box, the automatic run of a due detector, cancel, the results window and its log, the
' repeat test, and a run with low flow and a detector taken out.
Imports System.Reflection

Public Class GasTests

    <Fact>
    Public Sub SolenoidsTakeCylindersAndTheLampsFollow()
        Host.Run("GasTests.Solenoids")
    End Sub

    <Fact>
    Public Sub CylindersNewEditDelete()
        Host.Run("GasTests.Cylinders")
    End Sub

    <Fact>
    Public Sub CalibrationWritesTheSpanAndReadsItBack()
        Host.Run("GasTests.Calibration")
    End Sub

    <Fact>
    Public Sub BumpTestPassesAndFailsAgainstTheThresholdAndAutoCalibrates()
        Host.Run("GasTests.Bump")
    End Sub

    <Fact>
    Public Sub DetectorPastItsBumpIntervalIsTestedAutomatically()
        Host.Run("GasTests.AutoBump")
    End Sub

    <Fact>
    Public Sub CancelStopsARunningTest()
        Host.Run("GasTests.Cancel")
    End Sub

    <Fact>
    Public Sub ResultsWindowOpensTheLogAndTurnsTheLedsOff()
        Host.Run("GasTests.ResultsWindow")
    End Sub

    <Fact>
    Public Sub RepeatTestAlternatesUntilStopped()
        Host.Run("GasTests.Repeat")
    End Sub

    <Fact>
    Public Sub LowFlowAndADetectorTakenOutAreRecorded()
        Host.Run("GasTests.FlowAndTakenOut")
    End Sub

    ' Detectors with a few of the cylinder's gases (stubs/Station: name/unit/full scale/digit).
    Private Const GX2003 As String = "GX-2003 A0300001 HC/%LEL/100/1 OXY/vol%/25.0/0.1 H2S/ppm/30.0/0.1"
    Private Const GX2009 As String = "GX-2009 B0900001 HC/%LEL/100/1 OXY/vol%/25.0/0.1 CO/ppm/500/1"

    Public Shared Sub Solenoids()
        Host.Start()
        Cylinder(Today.AddDays(5), 0)
        Host.Ui(Sub() g_MainForm.btnSolenoids.PerformClick())
        Dim form As frmSolenoid = Owned(Of frmSolenoid)()
        ' The cell of GAS 1 (solenoid 2) offers the cylinder; picked, it is saved by Apply.
        Host.Ui(Sub()
                    form.dgdSolenoid.CurrentCell = New DataGridCell(1, 1)
                    Assert.True(form.cmbCylinder.Visible)
                    form.cmbCylinder.SelectedIndex = 1
                    Host.Raise(form.cmbCylinder, "OnSelectionChangeCommitted", EventArgs.Empty)
                    ' A click on Apply takes the focus, and the grid's edit with it.
                    form.btnApply.Focus()
                    form.btnApply.PerformClick()
                End Sub)
        Assert.Equal({"0", "1", "-1"}, Host.Rows(g_SysDataLocation, "SELECT CYLINDERNO FROM T_SOLENOID WHERE SOLENOIDNO <= 3 ORDER BY SOLENOIDNO"))
        ' Air is green; a cylinder that expires within CylinderWillExpireNotice days is orange.
        Assert.Equal({Signal.EnumSignal.GREEN, Signal.EnumSignal.ORANGE, Signal.EnumSignal.OFF}, _
                     Host.Ui(Function() {g_MainForm.sigSolenoid1.Status, g_MainForm.sigSolenoid2.Status, g_MainForm.sigSolenoid3.Status}))
        Assert.Equal("MIX-4", Host.Ui(Function() g_MainForm.ttpMain.GetToolTip(g_MainForm.sigSolenoid2)))
        ' A cylinder row dropped on GAS 2 moves there; OK saves it and closes.
        Host.Ui(Sub()
                    Dim cell As Rectangle = form.dgdSolenoid.GetCellBounds(2, 1)
                    Dim p As Point = form.dgdSolenoid.PointToScreen(New Point(cell.X + 5, cell.Y + 5))
                    Host.Raise(form.dgdSolenoid, "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.Text, "0001"), 0, p.X, p.Y, DragDropEffects.Move, DragDropEffects.Move))
                    form.btnOK.PerformClick()
                End Sub)
        Assert.False(Host.Ui(Function() form.Visible))
        Assert.Equal({"0", "-1", "1"}, Host.Rows(g_SysDataLocation, "SELECT CYLINDERNO FROM T_SOLENOID WHERE SOLENOIDNO <= 3 ORDER BY SOLENOIDNO"))
        Assert.Equal({Signal.EnumSignal.OFF, Signal.EnumSignal.ORANGE}, Host.Ui(Function() {g_MainForm.sigSolenoid2.Status, g_MainForm.sigSolenoid3.Status}))
        ' The air line keeps its cylinder.
        Host.Ui(Sub() g_MainForm.btnSolenoids.PerformClick())
        form = Owned(Of frmSolenoid)()
        Host.Ui(Sub() form.dgdSolenoid.CurrentCell = New DataGridCell(0, 1))
        Assert.Equal(g_ClsAppMessage.GetMessage("Message022"), Host.Messages.Last())
        Assert.False(Host.Ui(Function() form.cmbCylinder.Visible))
    End Sub

    Public Shared Sub Cylinders()
        Host.Start()
        Host.Ui(Sub() g_MainForm.btnCylinders.PerformClick())
        Dim list As frmCylinder = Owned(Of frmCylinder)()
        ' New: a predefined cylinder fills the gases; a fifth gas is picked in the grid.
        Dim detail As frmCylinderDetail = Dialog(Of frmCylinderDetail)(Sub() list.btnNew.PerformClick())
        Host.Ui(Sub()
                    detail.cmbPreDefineCylinder.SelectedValue = "MIX-4"
                    Host.Raise(detail.cmbPreDefineCylinder, "OnSelectionChangeCommitted", EventArgs.Empty)
                    detail.dgdGas.CurrentCell = New DataGridCell(4, 0)
                    Assert.True(detail.cmbGas.Visible)
                    detail.cmbGas.SelectedValue = "SO2(ppm)"
                    Host.Raise(detail.cmbGas, "OnSelectionChangeCommitted", EventArgs.Empty)
                    detail.dgdGas(4, 2) = 5.0F
                    detail.txtLotNo.Text = "L1"
                    detail.chkBump.Checked = True
                    detail.dtpExperation.Value = Today.AddDays(5)
                End Sub)
        Close(detail, Sub() detail.btnOK.PerformClick())
        Assert.Equal({"1 4-gas mix HC/OXY/H2S/CO True False L1 " & Today.AddDays(5)}, _
                     Host.Rows(g_SysDataLocation, "SELECT CYLINDERNO, NAME, BUMP, CALIBRATION, LOTNO, EXPERATION FROM T_CYLINDER WHERE CYLINDERNO > 0"))
        Assert.Equal({"CO ppm 50", "H2S ppm 25", "HC %LEL 50", "OXY vol% 12", "SO2 ppm 5"}, _
                     Host.Rows(g_SysDataLocation, "SELECT SYMBOL, UNIT, CONCENTRATION FROM R_GAS WHERE CYLINDERNO = 1 ORDER BY SYMBOL"))
        Assert.Equal(Color.Orange, Host.Ui(Function() list.lvwCylinder.Items(0).BackColor))
        ' Edit loads what was saved; expired, the row turns red.
        Host.Ui(Sub() list.lvwCylinder.Items(0).Selected = True)
        detail = Dialog(Of frmCylinderDetail)(Sub() list.btnEdit.PerformClick())
        Host.Ui(Sub()
                    Assert.Equal(Today.AddDays(5), detail.dtpExperation.Value.Date)
                    Assert.Equal("L1", detail.txtLotNo.Text)
                    Assert.Equal("SO2(ppm)", CStr(detail.dgdGas(4, 0)))
                    detail.chkCalibration.Checked = True
                    detail.dtpExperation.Value = Today.AddDays(-1)
                End Sub)
        Close(detail, Sub() detail.btnOK.PerformClick())
        Assert.Equal({"True " & Today.AddDays(-1)}, Host.Rows(g_SysDataLocation, "SELECT CALIBRATION, EXPERATION FROM T_CYLINDER WHERE CYLINDERNO = 1"))
        Assert.Equal(Color.Red, Host.Ui(Function() list.lvwCylinder.Items(0).BackColor))
        ' Delete is refused while a solenoid holds the cylinder, and done when none does.
        Dim sys As New General.OleDbCon(g_SysDataLocation, "", 1000, 10)
        sys.ExecuteSql("UPDATE T_SOLENOID SET CYLINDERNO = 1 WHERE SOLENOIDNO = 3")
        Host.Ui(Sub()
                    list.RefreshCylinderList()
                    list.btnDelete.PerformClick()
                End Sub)
        Assert.Equal(g_ClsAppMessage.GetMessage("Message019"), Host.Messages.Last())
        Assert.Equal(1, CInt(sys.SelectSqlScalar("SELECT COUNT(*) FROM T_CYLINDER WHERE CYLINDERNO = 1")))
        sys.ExecuteSql("UPDATE T_SOLENOID SET CYLINDERNO = -1 WHERE SOLENOIDNO = 3")
        Host.Ui(Sub()
                    list.RefreshCylinderList()
                    list.btnDelete.PerformClick()
                End Sub)
        Assert.Equal(0, CInt(sys.SelectSqlScalar("SELECT COUNT(*) FROM T_CYLINDER WHERE CYLINDERNO = 1")))
        Assert.Equal(0, CInt(sys.SelectSqlScalar("SELECT COUNT(*) FROM R_GAS WHERE CYLINDERNO = 1")))
        sys.Disconnect()
        Assert.Equal(0, Host.Ui(Function() list.lvwCylinder.Items.Count))
    End Sub

    Public Shared Sub Calibration()
        ' CO reads 40 where the cylinder says 50: the span is set to 50. H2S at 10 is too far
        ' from 25 to calibrate.
        Start("C1 " & GX2003, "C2 " & GX2009, "S2 HC=50 OXY=12.0 H2S=10 CO=40")
        Run(g_MainForm.btnCalibration, "A0300001", "B0900001")
        Dim result As frmStatus = Results()
        Assert.Equal({"A0300001 1 50 50 True", "A0300001 2 12 12 True", "A0300001 3 10 -1 False", _
                      "B0900001 1 50 50 True", "B0900001 2 12 12 True", "B0900001 3 40 50 True"}, _
                     Host.Rows(g_Setting.DataLocation, "SELECT SERIAL_NO, SENSOR_NO, BEFORE_CAL, AFTER_CAL, JUDGE FROM T_CALLOG WHERE CAL_NO <> 0 ORDER BY SERIAL_NO, SENSOR_NO"))
        Assert.Equal({"0 A0300001 USER H2S(ppm)"}, Listed(result.lvwCal))
        Assert.Equal({BaseDevice.EnumStatus.CalibrationFail, BaseDevice.EnumStatus.CalibrationSuccess}, Statuses())
        ' Read back: under the gas again the detector now shows the cylinder's 50.
        Dim dev As BaseDevice = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo("B0900001")
        Dim station As BaseStation = g_Stations.ItemFromAddress(1)
        Host.Ui(Sub()
                    station.ElectromagneticValveControlWrite("010000")
                    station.ValvePumpWrite(2, 1)
                    dev.NowDensityValueRead()
                    station.ValvePumpWrite(2, 0)
                End Sub)
        Assert.Equal(50.0F, dev.NowDensityValue.Read.SensorValue(2))
        ' Once the results are seen, a second run in which the GX-2009 does not answer as its pump
        ' is turned on: the run stops, and both end in error.
        Host.Ui(Sub() result.btnOK.PerformClick())
        StationSim.Noise = Function(text, isReply) If(Not isReply AndAlso text.Substring(3, 8) = "02BP,W,1", Nothing, text)
        Run(g_MainForm.btnCalibration, "A0300001", "B0900001")
        result = Results()
        StationSim.Noise = Nothing
        Assert.Equal({BaseDevice.EnumStatus.CalibrationError, BaseDevice.EnumStatus.CalibrationError}, Statuses())
        ' A GX-2003 whose result is never ready (SUB to every S2,C) is given up after about a minute.
        Host.Ui(Sub() result.btnOK.PerformClick())
        StationSim.Noise = Function(text, isReply)
                               If Not isReply OrElse text.Substring(3, 7) <> "01S2,C," Then Return text
                               Dim body As String = text.Substring(0, 10) & ChrW(&H1A) & ChrW(3)
                               Return body & g_Stations.ItemFromAddress(1).CalculateSum(body) & ChrW(4)
                           End Function
        Run(g_MainForm.btnCalibration, "A0300001")
        Results()
        StationSim.Noise = Nothing
        Assert.Equal(BaseDevice.EnumStatus.CalibrationError, Statuses()(0))
    End Sub

    Public Shared Sub Bump()
        ' 30 % threshold: H2S 15 for 25 fails, CO 36 for 50 passes (a GX-2009 judges itself);
        ' with "auto" the failed detectors are calibrated at once.
        Start("C1 " & GX2003, "C2 " & GX2009, "C3 GX-2009 B0900002 HC/%LEL/100/1 OXY/vol%/25.0/0.1 H2S/ppm/30.0/0.1", "S2 HC=50 OXY=12.0 H2S=15 CO=36")
        ' B0900002's H2S sensor passed its last bump test 10 days ago, as the detector had told.
        Dim earlier As Date = Date.Parse(Now.AddDays(-10).ToString("s"))
        Dim log As New General.OleDbCon(g_Setting.DataLocation, "", 1000, 10)
        log.ExecuteSql("INSERT INTO T_TESTLOG (ID, SEND_NO, SERIAL_NO, SENSOR_NO, TEST_NO, TEST_DATE, JUDGE) VALUES (99, 0, 'B0900002', 3, 0, " & log.Val2SqlStr(earlier) & ", True)")
        log.Disconnect()
        Host.Ui(Sub() g_MainForm.chkAuto.Checked = True)
        Run(g_MainForm.btnBump, "A0300001", "B0900001", "B0900002")
        Dim result As frmStatus = Results()
        Assert.Equal({"A0300001 1 50 50 True 30", "A0300001 2 12 12 True 30", "A0300001 3 15 25 False 30", _
                      "B0900001 1 50 50 True 30", "B0900001 2 12 12 True 30", "B0900001 3 36 50 True 30", _
                      "B0900002 1 50 50 True 30", "B0900002 2 12 12 True 30", "B0900002 3 15 25 False 30"}, _
                     Host.Rows(g_Setting.DataLocation, "SELECT SERIAL_NO, SENSOR_NO, TEST_RESULT, CONCENTRATION, JUDGE, THRESHOLD FROM T_TESTLOG WHERE TEST_NO <> 0 ORDER BY SERIAL_NO, SENSOR_NO"))
        Assert.Equal({"0 A0300001 USER H2S(ppm)", "2 B0900002 USER H2S(ppm)"}, Listed(result.lvwBump))
        Assert.Equal({"A0300001 3 15 25 True", "B0900002 3 15 25 True"}, Host.Rows(g_Setting.DataLocation, "SELECT SERIAL_NO, SENSOR_NO, BEFORE_CAL, AFTER_CAL, JUDGE FROM T_CALLOG WHERE CAL_NO <> 0 AND SENSOR_NO = 3 ORDER BY SERIAL_NO"))
        Assert.Equal(0, Host.Ui(Function() result.lvwCal.Items.Count))
        Assert.Equal({BaseDevice.EnumStatus.CalibrationSuccess, BaseDevice.EnumStatus.BumpSuccess, BaseDevice.EnumStatus.CalibrationSuccess}, Statuses())
        ' Its failed bump test leaves its next bump test due from the earlier one.
        Host.Ui(Sub() g_MainForm.RefreshDeviceList())
        Assert.Equal(Format(earlier.AddDays(g_Setting.BumpTestInterval), "G"), Host.Ui(Function() g_MainForm.lvwDevice.Items.Cast(Of ListViewItem)() _
                         .First(Function(i) i.SubItems(1).Text = "B0900002").SubItems(g_MainForm.chdNextTestDate.Index).Text))
    End Sub

    Public Shared Sub AutoBump()
        Start("ParameterSetting/AutoBumpTest=True", "ParameterSetting/WaitingTimeForAutoProcess=1", "S2 HC=50 OXY=12.0 H2S=25 CO=50")
        ' Its last bump test was 31 days ago; the interval is 30 days.
        Dim log As New General.OleDbCon(g_Setting.DataLocation, "", 1000, 10)
        For sensor As Integer = 1 To 3
            log.ExecuteSql("INSERT INTO T_TESTLOG (ID, SEND_NO, SERIAL_NO, SENSOR_NO, TEST_NO, TEST_DATE, JUDGE) VALUES (99, 0, 'A0300001', " & _
                           sensor & ", " & sensor & ", " & log.Val2SqlStr(Now.AddDays(-31)) & ", True)")
        Next
        log.Disconnect()
        Dim docked As Date = Now
        Host.Station("C1 " & GX2003, "S2 HC=50 OXY=12.0 H2S=25 CO=50")
        Dim result As frmStatus = Results()
        Assert.Equal({"1 True", "2 True", "3 True"}, Host.Rows(g_Setting.DataLocation, "SELECT SENSOR_NO, JUDGE FROM T_TESTLOG WHERE TEST_DATE_PC >= " & log.Val2SqlStr(docked) & " ORDER BY SENSOR_NO"))
        Assert.Equal(0, Host.Ui(Function() result.lvwBump.Items.Count))
        Assert.Equal({BaseDevice.EnumStatus.BumpSuccess}, Statuses())
        ' A new detector, with neither bump test nor calibration on record, is not due.
        Host.Station("C1 " & GX2003, "C2 GX-2003 A0300002", "S2 HC=50 OXY=12.0 H2S=25 CO=50")
        Host.WaitUntil(Function() Statuses().Length = 2 AndAlso Statuses()(1) = BaseDevice.EnumStatus.Standby, 60)
    End Sub

    Public Shared Sub Cancel()
        Start("C1 " & GX2003, "S2 HC=50 OXY=12.0 H2S=25 CO=50")
        Run(g_MainForm.btnBump, "A0300001")
        Host.WaitUntil(Function() Statuses().Contains(BaseDevice.EnumStatus.Bump), 30)
        Host.Ui(Sub() g_MainForm.btnCancel.PerformClick())
        Assert.Equal(g_ClsAppMessage.GetMessage("Message572"), Host.Messages.Last())
        Host.WaitUntil(Function() Host.Ui(Function() g_MainForm.Status = frmMain.EnumStatus.STANDBY), 30)
        Assert.Equal({BaseDevice.EnumStatus.Standby}, Statuses())
        Assert.Empty(Host.Rows(g_Setting.DataLocation, "SELECT SERIAL_NO FROM T_TESTLOG"))
        Assert.False(Host.Ui(Function() g_MainForm.OwnedForms.OfType(Of frmStatus)().Any()))
        ' The station is free again: the next bump test runs to its end.
        Run(g_MainForm.btnBump, "A0300001")
        Results()
        Assert.Equal({BaseDevice.EnumStatus.BumpSuccess}, Statuses())
    End Sub

    Public Shared Sub ResultsWindow()
        Start("C1 " & GX2003)
        ' A failed bump test of the docked detector, as a run leaves it in the log database.
        Dim log As New General.OleDbCon(g_Setting.DataLocation, "", 1000, 10)
        Dim tested As Date = Date.Parse(Now.ToString("s"))
        log.ExecuteSql("INSERT INTO T_TESTLOG (ID, SEND_NO, SERIAL_NO, SENSOR_NO, TEST_NO, TEST_DATE, TEST_DATE_PC, TEST_RESULT, CONCENTRATION, JUDGE, THRESHOLD, OPEN_TIME)" & _
                       " SELECT MAX(ID), 0, 'A0300001', 3, 1, " & log.Val2SqlStr(tested) & ", " & log.Val2SqlStr(tested) & ", 20, 50, False, 30, 30 FROM T_DEVICE")
        log.Disconnect()
        Host.Press(g_MainForm, Keys.Control Or Keys.Shift Or Keys.T)
        Dim result As frmStatus = Owned(Of frmStatus)()
        Assert.Equal({"0 A0300001 USER H2S(ppm)"}, Listed(result.lvwBump))
        Assert.Equal(g_ClsAppMessage.GetMessage("String178").ToUpper(), Host.Ui(Function() result.lblBump.Text))
        ' A double-click on the row opens the log window on that test, shown in its detail.
        Host.Ui(Sub()
                    result.lvwBump.Items(0).Selected = True
                    Host.Raise(result.lvwBump, "OnItemActivate", EventArgs.Empty)
                End Sub)
        Dim logs As frmLog = Owned(Of frmLog)()
        Assert.Equal("A0300001 " & tested.ToString("s"), _
                     Host.Ui(Function() logs.lhdHeader.txtSerialNo.Text & " " & CDate(logs.lhdHeader.txtDateTime.Text).ToString("s")))
        ' OK turns the tested cradles' LEDs off and closes the window.
        Dim station As BaseStation = g_Stations.ItemFromAddress(1)
        Host.Ui(Sub() station.CradleLEDWrite(1, BaseStation.EnumLED.RED))
        Host.Ui(Sub() result.btnOK.PerformClick())
        Host.Ui(Sub() station.CradleLEDRead(1))
        Assert.Equal(CShort(BaseStation.EnumLED.OFF), station.CradleLED(1).Read)
        Assert.False(Host.Ui(Function() g_MainForm.OwnedForms.OfType(Of frmStatus)().Any()))
    End Sub

    Public Shared Sub Repeat()
        Start("C1 " & GX2003, "S2 HC=50 OXY=12.0 H2S=25 CO=50")
        Host.Press(g_MainForm, Keys.Control Or Keys.Shift Or Keys.L)
        Dim debug As frmDebug = Owned(Of frmDebug)()
        Host.Ui(Sub()
                    debug.nudInterval.Value = 10
                    debug.chkAlternately.Checked = True
                    debug.btnStart.PerformClick()
                End Sub)
        Assert.Equal(Color.LightPink, Host.Ui(Function() g_MainForm.pnlCommand.BackColor))
        ' Calibration first, then a bump test 10 s after it, and so on until the results' OK.
        Run(g_MainForm.btnCalibration, "A0300001")
        Dim log As New General.OleDbCon(g_Setting.DataLocation, "", 1000, 10)
        Host.WaitUntil(Function() CInt(log.SelectSqlScalar("SELECT COUNT(*) FROM T_TESTLOG WHERE TEST_NO <> 0")) = 3, 120)
        Dim calibrated As Date = CDate(log.SelectSqlScalar("SELECT MAX(CAL_DATE_PC) FROM T_CALLOG WHERE CAL_NO <> 0"))
        Dim tested As Date = CDate(log.SelectSqlScalar("SELECT MAX(TEST_DATE_PC) FROM T_TESTLOG"))
        Assert.InRange((tested - calibrated).TotalSeconds, 10, 60)
        Dim result As frmStatus = Owned(Of frmStatus)()
        ' OK is clicked between two runs, once the bump test has ended.
        Host.WaitUntil(Function() Host.Ui(Function() g_MainForm.Status = frmMain.EnumStatus.STANDBY), 60)
        Host.Ui(Sub() result.btnOK.PerformClick())
        Host.WaitUntil(Function() Host.Ui(Function() g_MainForm.Status = frmMain.EnumStatus.STANDBY AndAlso Not g_MainForm.OwnedForms.OfType(Of frmStatus)().Any()), 60)
        Assert.Equal(-1, g_LoadTestInterval)
        Assert.Equal(SystemColors.Control, Host.Ui(Function() g_MainForm.pnlCommand.BackColor))
        Threading.Thread.Sleep(15000)
        Assert.Equal(3, CInt(log.SelectSqlScalar("SELECT COUNT(*) FROM T_TESTLOG WHERE TEST_NO <> 0")))
        log.Disconnect()
    End Sub

    Public Shared Sub FlowAndTakenOut()
        Dim lines As String() = {"C1 GX-2003 A0300001", "C2 GX-2003 A0300002", "C3 GX-2003 A0300003", "C4 " & GX2009, "S2 HC=50 OXY=12.0 H2S=25 CO=50"}
        ' A silent detector is given up after one try of 1 s; one sample out of the flow range fails.
        Start(lines.Concat({"Communication/TimeOutA=1", "ParameterSetting/MaxRetry=1", "Communication/TimeOutB=0"}).ToArray())
        ' Cradle 1 gets too little flow (channel 7 of its A/D values below the station's CP range);
        ' the detector in cradle 2 is taken out as the gas is turned on; the GX-2009 in cradle 4
        ' does not answer its bump settings.
        StationSim.Noise = Function(text, isReply)
                               If Not isReply AndAlso text.Substring(5, 7) = "BC,W,01" Then Host.Station(lines(0), lines(2), lines(3), lines(4))
                               If Not isReply AndAlso text.Substring(3, 6) = "04BU,W" Then Return Nothing
                               If Not isReply OrElse text.Substring(3, 7) <> "01HA,R," Then Return text
                               Dim body As String = text.Substring(0, text.LastIndexOf(","c) + 1) & "0010" & ChrW(3)
                               Return body & g_Stations.ItemFromAddress(1).CalculateSum(body) & ChrW(4)
                           End Function
        Run(g_MainForm.btnBump, "A0300001", "A0300002", "A0300003", "B0900001")
        Dim result As frmStatus = Results()
        StationSim.Noise = Nothing
        Assert.Equal({"A0300001 -4 False", "A0300002 -5 False", "B0900001 -5 False"}, Host.Rows(g_Setting.DataLocation, "SELECT SERIAL_NO, TEST_RESULT, JUDGE FROM T_TESTLOG WHERE SENSOR_NO = 0 ORDER BY SERIAL_NO"))
        Assert.Equal({"True"}, Host.Rows(g_Setting.DataLocation, "SELECT DISTINCT JUDGE FROM T_TESTLOG WHERE SERIAL_NO = 'A0300003' AND TEST_NO <> 0"))
        Assert.Equal({"0 A0300001 USER INSUFFICIENT FLOW", "1 A0300002 USER COMMUNICATION ERROR", "3 B0900001 USER COMMUNICATION ERROR"}, Listed(result.lvwBump))
        ' Once polled again, the detector taken out is gone from the station.
        Host.WaitUntil(Function() Statuses().Length = 3, 30)
        Assert.Equal({BaseDevice.EnumStatus.BumpError, BaseDevice.EnumStatus.BumpSuccess, BaseDevice.EnumStatus.BumpError}, Statuses())
    End Sub

    ''' <summary>
    ''' A cylinder of the predefined 4-gas mix (HC 50, OXY 12, H2S 25, CO 50) for bump tests and
    ''' calibration, expiring on the day given, on solenoid 2 unless that is 0.
    ''' </summary>
    Private Shared Sub Cylinder(ByVal expiry As Date, Optional ByVal solenoid As Integer = 2)
        Dim sys As New General.OleDbCon(g_SysDataLocation, "", 1000, 10)
        sys.ExecuteSql("INSERT INTO T_CYLINDER (CYLINDERNO, NAME, BUMP, CALIBRATION, LOTNO, EXPERATION) VALUES (1, 'MIX-4', True, True, 'L1', " & sys.Val2SqlStr(expiry) & ")")
        sys.ExecuteSql("INSERT INTO R_GAS (SYMBOL, UNIT, CYLINDERNO, CONCENTRATION) SELECT SYMBOL, UNIT, 1, CONCENTRATION FROM R_GAS WHERE CYLINDERNO = 9001")
        sys.ExecuteSql("UPDATE T_SOLENOID SET CYLINDERNO = 1 WHERE SOLENOIDNO = " & solenoid)
        sys.Disconnect()
    End Sub

    ''' <summary>
    ''' Starts the program with short gas and purge times in CStation.ini and the lines given without
    ''' a space ("Section/Key=Value"), the others in station.txt (docking detectors), and a cylinder
    ''' on solenoid 2; waits until the docked detectors are read.
    ''' </summary>
    Private Shared Sub Start(ByVal ParamArray lines As String())
        Dim file As String = Path.Combine(Application.StartupPath, "CStation.ini")
        ' The file with its defaults, as the first start writes it.
        g_AppLog = New General.AppLog
        g_AppLog.Mode = General.AppLog.EnumLogMode.NONE
        g_ClsOther = New General.Other
        g_ClsStringHandler = New General.StringHandler
        g_ClsAppMessage = New General.AppMessage
        Call New Setting(file).ReadSetting()
        Dim ini As New General.IniFile()
        For Each line As String In {"ParameterSetting/InquiryInterval=1", "ParameterSetting/FlowCheckStartTime=1", "ParameterSetting/ValveOpenTimeAir=3", _
                 "ParameterSetting/ValveOpenTimeBumpTest=3", "ParameterSetting/ValveOpenTimeCalibration=4"}.Concat(lines.Where(Function(l) Not l.Contains(" ")))
            Dim kv() As String = line.Split("/"c, "="c)
            ini.WriteValueToIniFile(kv(0), kv(1), kv(2), file)
        Next
        Host.Station(lines.Where(Function(l) l.Contains(" ")).ToArray())
        Host.Start()
        Cylinder(Today.AddYears(1))
        Dim count As Integer = lines.Count(Function(l) l.StartsWith("C") And l.Contains(" "))
        Host.WaitUntil(Function() Host.Ui(Function() g_MainForm.Status = frmMain.EnumStatus.STANDBY) AndAlso _
                                 Statuses().Count(Function(st) st = BaseDevice.EnumStatus.Standby) = count, 60)
    End Sub

    ''' <summary>Selects the detectors in the main list and clicks the button (OK to its question).</summary>
    Private Shared Sub Run(ByVal button As Button, ByVal ParamArray serials As String())
        Host.Ui(Sub()
                    For Each item As ListViewItem In g_MainForm.lvwDevice.Items
                        item.Selected = serials.Contains(item.SubItems(1).Text)
                    Next
                    button.PerformClick()
                End Sub)
    End Sub

    ''' <summary>Waits for the end of the run and its results window.</summary>
    Private Shared Function Results() As frmStatus
        Host.WaitUntil(Function() Host.Ui(Function() g_MainForm.Status = frmMain.EnumStatus.STANDBY AndAlso g_MainForm.OwnedForms.OfType(Of frmStatus)().Any()), 150)
        Return Owned(Of frmStatus)()
    End Function

    Private Shared Function Owned(Of T As Form)() As T
        Host.WaitUntil(Function() Host.Ui(Function() g_MainForm.OwnedForms.OfType(Of T)().Any()), 60)
        Return Host.Ui(Function() g_MainForm.OwnedForms.OfType(Of T)().First())
    End Function

    ''' <summary>
    ''' Clicks a button that opens a modal dialog and returns the dialog. (Through the main window:
    ''' under Mono a BeginInvoke on another form is at times never run.)
    ''' </summary>
    Private Shared Function Dialog(Of T As Form)(ByVal click As Action) As T
        g_MainForm.BeginInvoke(click)
        Host.WaitUntil(Function() Host.Ui(Function() Application.OpenForms.OfType(Of T)().Any(Function(f) f.Visible)), 60)
        Return Host.Ui(Function() Application.OpenForms.OfType(Of T)().First())
    End Function

    ''' <summary>Clicks a button of a modal dialog (OK to its question) and waits until it is gone.</summary>
    Private Shared Sub Close(ByVal dialog As Form, ByVal click As Action)
        g_MainForm.BeginInvoke(click)
        Host.WaitUntil(Function() Host.Ui(Function() Not dialog.Visible), 60)
    End Sub

    ''' <summary>The statuses of the docked detectors (not of the one a poll is just reading, ID -1).</summary>
    Private Shared Function Statuses() As BaseDevice.EnumStatus()
        Return Host.Ui(Function() g_Stations.ItemFromAddress(1).Devices.Cast(Of BaseDevice)().Where(Function(d) d.ID <> -1) _
                           .OrderBy(Function(d) d.CradleChannel).Select(Function(d) d.Status).ToArray())
    End Function

    ''' <summary>The rows of a list: its texts, space separated.</summary>
    Private Shared Function Listed(ByVal list As ListView, Optional ByVal columns As Integer = 4) As String()
        Return Host.Ui(Function() list.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Take(columns).Select(Function(s) s.Text))).ToArray())
    End Function
End Class
