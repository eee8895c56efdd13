' The log window (frmLog with its LogHeader) and the trend window (frmTrend),
' through their own controls, on logs stored by the device and gas jobs' own code: detectors docked
' in the stand-in station, bump-tested and calibrated from its cylinder, and their logs downloaded,
' all from the main window.
Imports System.Reflection

Public Class LogViewTests

    <Fact>
    Public Sub BrowseGroupsListsShowsDetailSortsAndRefreshes()
        Host.Run("LogViewTests.Browse")
    End Sub

    <Fact>
    Public Sub TrendGraphZoomsScrollsLaysOutAndIsOutput()
        Host.Printer()
        Host.Run("LogViewTests.Trend")
    End Sub

    <Fact>
    Public Sub CertificatesAndTheHistoryListArePrintedSavedAndCopied()
        Host.Printer()
        Host.Run("LogViewTests.Reports")
    End Sub

    <Fact>
    Public Sub HistoryIsDeletedFromTreeAndListBehindThePassword()
        Host.Run("LogViewTests.Delete")
    End Sub

    <Fact>
    Public Sub EmptyTreeAndALogWhoseTrendFileIsGone()
        Host.Run("LogViewTests.Missing")
    End Sub

    ' The gas of the cylinder on solenoid 2 (the predefined 4-gas mix of R_GAS 9001).
    Private Const GAS As String = "S2 HC=50 OXY=12.0 H2S=25.0 CO=50"
    ' The serial numbers of the docked detectors.
    Private Shared m_Serials As String()

    Public Shared Sub Browse()
        Dock(GAS, "C3 GX-2003 A03000002", "C5 GX-2009 B09000001")
        Job(g_MainForm.btnBump)
        Download()
        Dim log As frmLog = OpenLog()
        ' By serial number, then type and month (the saved flags of a new system database).
        Assert.Equal({"A03000002", "B09000001"}, Texts(log.tvwHistory.Nodes))
        Assert.Equal({"Alarm log", "Event", "Interval log", "Bump test"}, Texts(Node(log, "A03000002").Nodes))
        ' A group lists its children; a month lists its logs, as stored.
        Assert.Equal({"Alarm log", "Event", "Interval log", "Bump test"}, Column(log.lvwHistory, 0))
        Node(log, "A03000002", "Interval log", "")
        Dim heads As String() = Host.Rows(g_Setting.DataLocation, "SELECT SAM_COUNT FROM T_LOG_HEAD WHERE SERIAL_NO LIKE 'A03000002%' AND TYPE = '0' AND SENSOR_NO = 1 ORDER BY SAM_DATE")
        Assert.Equal(heads, Column(log.lvwHistory, 6))
        Assert.Equal({"A03000002"}, Column(log.lvwHistory, 1).Distinct())
        ' A log's detail: its header and sensors.
        Host.Ui(Sub() log.lvwHistory.Items(heads.Length - 1).Selected = True)
        Dim head As LogHeader = log.lhdHeader
        Assert.Equal("A03000002", Host.Ui(Function() head.txtSerialNo.Text))
        Assert.Equal(heads.Last(), Host.Ui(Function() head.txtSampleCount.Text))
        Assert.Equal({"HC(%LEL)", "OXY(vol%)", "H2S(ppm)", "CO(ppm)"}, Column(head.lvwSensor, 0))
        ' An alarm's detail: full scale, alarm levels and the peak, 50 %LEL of the cylinder's gas.
        Node(log, "A03000002", "Alarm log", "")
        Host.Ui(Sub() log.lvwHistory.Items(0).Selected = True)
        Assert.Equal({"HC(%LEL)", "100", "10", "20", "50"}, Host.Ui(Function() head.lvwSensor.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text).ToArray()))
        ' A click on the sensors turns %LEL into vol% (M_GAS: 20 %LEL per vol%, shown in steps of 1) and back.
        Host.Ui(Sub() head.lvwSensor.Items(0).Selected = True)
        Host.Raise(head.lvwSensor, "OnClick", EventArgs.Empty)
        Assert.Equal({"HC(vol%)", "5", "1", "1", "3"}, Host.Ui(Function() head.lvwSensor.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text).ToArray()))
        Host.Ui(Sub() head.lvwSensor.Items(1).Selected = True)
        Host.Raise(head.lvwSensor, "OnClick", EventArgs.Empty)
        Assert.Equal("HC(%LEL)", Column(head.lvwSensor, 0)(0))

        ' By station and user as well: serial > station > user > type.
        Host.Ui(Sub() log.chkStationID.Checked = True)
        Host.Ui(Sub() log.chkUserID.Checked = True)
        Assert.Equal({"STATION"}, Texts(Node(log, "A03000002").Nodes))
        Assert.Equal({"USER"}, Texts(Node(log, "A03000002", "STATION").Nodes))
        Assert.Contains("Interval log", Texts(Node(log, "A03000002", "STATION", "USER").Nodes))
        ' Without grouping, by month or by type; a list of both detectors sorts by a column click.
        Host.Ui(Sub()
                    log.chkSerialNo.Checked = False
                    log.chkStationID.Checked = False
                    log.chkUserID.Checked = False
                End Sub)
        Assert.True(Host.Ui(Function() log.grpBase.Visible AndAlso log.rdbDate.Checked))
        Assert.Contains("Interval log", Texts(log.tvwHistory.Nodes(0).Nodes))
        Host.Ui(Sub() log.rdbType.Checked = True)
        Assert.Equal({"Alarm log", "Event", "Interval log", "Bump test"}, Texts(log.tvwHistory.Nodes))
        Node(log, "Interval log", "")
        Dim serials As String() = Column(log.lvwHistory, 1)
        Host.Raise(log.lvwHistory, "OnColumnClick", New ColumnClickEventArgs(1))
        Assert.Equal(serials.OrderBy(Function(s) s).ToArray(), Column(log.lvwHistory, 1))
        Host.Raise(log.lvwHistory, "OnColumnClick", New ColumnClickEventArgs(1))
        Assert.Equal(serials.OrderByDescending(Function(s) s).ToArray(), Column(log.lvwHistory, 1))

        ' F5 in the tree reads the database again.
        Sql(g_Setting.DataLocation, "DELETE FROM T_EVENTLOG")
        Key(log.tvwHistory, Keys.F5)
        Assert.Equal({"Alarm log", "Interval log", "Bump test"}, Texts(log.tvwHistory.Nodes))
        ' Closed, the window keeps its grouping in M_RIGHTUSE.
        Host.Ui(Sub() log.btnClose.PerformClick())
        Assert.Equal({"frmLog_chkSerialNo 0", "frmLog_chkStationID 0", "frmLog_chkUserID 0", "frmLog_rdbType -1"}, _
                     Host.Rows(g_SysDataLocation, "SELECT [OBJECT], ADMIN FROM M_RIGHTUSE WHERE [OBJECT] LIKE 'frmLog%' ORDER BY [OBJECT]"))
    End Sub

    Public Shared Sub Trend()
        ' HC over the full scale of its sensor: the trend offers vol% as well.
        Dock("S2 HC=120 OXY=12.0 H2S=25.0 CO=50", "C3 GX-2003 A03000002", "C5 GX-2009 B09000001")
        Job(g_MainForm.btnBump)
        Download()
        Dim log As frmLog = OpenLog()
        ' An interval trend from T_LOG: the samples and the alarm events.
        Dim trend As frmTrend = OpenTrend(log, "A03000002", "Interval log")
        Dim graph As General.Graph = CType(GetType(frmTrend).GetField("m_Graph", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(trend), General.Graph)
        Dim samples As String = Host.Rows(g_Setting.DataLocation, "SELECT COUNT(*) FROM T_LOG WHERE SERIAL_NO LIKE 'A03000002%' AND SAM_ID LIKE 'IV%' AND SENSOR_NO = 1")(0)
        Dim all As Integer = Host.Ui(Function() trend.lvwLogList.Items.Count)
        Host.Ui(Sub() trend.chkOnlyEvent.Checked = True)
        Dim events As Integer = Host.Ui(Function() trend.lvwLogList.Items.Count)
        Assert.Equal(samples, CStr(all - events))
        Assert.Equal("Alarm 1", Column(trend.lvwLogList, 2)(0))

        ' Zoom: a drag inside the plot (its rubber band through the gdi32 stand-in), then back and all.
        Dim w As Integer = Host.Ui(Function() trend.picLogGraph.Width)
        Dim h As Integer = Host.Ui(Function() trend.picLogGraph.Height)
        Host.WaitUntil(Function() graph.Width = w AndAlso graph.Height = h, 10)
        Dim p1 As New Point(graph.MarginLeft + (w - graph.MarginLeft - graph.MarginRight) \ 4, graph.MarginTop + 5)
        Dim p2 As New Point(w - graph.MarginRight - 20, h - graph.MarginBottom - 5)
        Dim zoomed As Integer() = {graph.TranslatePoint(p1, 0).X, graph.TranslatePoint(p2, 0).X}
        Host.Raise(trend.picLogGraph, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, p1.X, p1.Y, 0))
        Host.Raise(trend.picLogGraph, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, (p1.X + p2.X) \ 2, (p1.Y + p2.Y) \ 2, 0))
        Host.Raise(trend.picLogGraph, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, p2.X, p2.Y, 0))
        Host.Raise(trend.picLogGraph, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, p2.X, p2.Y, 0))
        Assert.DoesNotContain("A system error occurred.", Host.Messages)
        Assert.Equal(zoomed, {graph.MinX, graph.MaxX})
        Assert.True(Host.Ui(Function() trend.hsbLogGraph.Enabled AndAlso trend.vsbLogGraph.Enabled AndAlso trend.hsbLogGraph.Value = graph.MinX))
        ' The scroll bars move the view, keeping its size.
        Dim min As Integer = graph.MinX
        Host.Raise(trend.hsbLogGraph, "OnScroll", New ScrollEventArgs(ScrollEventType.SmallDecrement, min, min - 1000))
        Assert.Equal({min - 1000, zoomed(1) - 1000}, {graph.MinX, graph.MaxX})
        Dim minY As Integer = graph.PointDatas(0).MinY
        Dim value As Integer = Host.Ui(Function() trend.vsbLogGraph.Value)
        Host.Raise(trend.vsbLogGraph, "OnScroll", New ScrollEventArgs(ScrollEventType.SmallIncrement, value, value + 100))
        Assert.Equal(minY - 100, graph.PointDatas(0).MinY)
        Host.Ui(Sub() trend.btnPrevious.PerformClick())
        Assert.Equal({graph.DefMinX, graph.DefMaxX}, {graph.MinX, graph.MaxX})
        Host.Ui(Sub() trend.btnPrevious.PerformClick())
        Assert.Equal(min - 1000, graph.MinX)
        Host.Ui(Sub() trend.btnRestore.PerformClick())
        Assert.Equal({graph.DefMinX, graph.DefMaxX, graph.PointDatas(0).DefMaxY}, {graph.MinX, graph.MaxX, graph.PointDatas(0).MaxY})
        Assert.False(Host.Ui(Function() trend.hsbLogGraph.Enabled Or trend.vsbLogGraph.Enabled))

        ' Layouts: list over graph and graph over list keep the splitter thin; side by side; no header.
        Host.Ui(Sub() trend.btnUpDown.PerformClick())
        Assert.True(Host.Ui(Function() trend.splGraph.Height < 10 AndAlso trend.pnlList.Bottom <= trend.splGraph.Top AndAlso trend.splGraph.Bottom <= trend.pnlGraph.Top))
        Host.Ui(Sub() trend.btnDownUp.PerformClick())
        Assert.True(Host.Ui(Function() trend.splGraph.Height < 10 AndAlso trend.pnlGraph.Bottom <= trend.splGraph.Top AndAlso trend.splGraph.Bottom <= trend.pnlList.Top))
        Host.Ui(Sub() trend.btnLeftRight.PerformClick())
        Assert.True(Host.Ui(Function() trend.splGraph.Width < 10 AndAlso trend.pnlList.Right <= trend.splGraph.Left AndAlso trend.splGraph.Right <= trend.pnlGraph.Left))
        Host.Ui(Sub() trend.btnHeader.PerformClick())
        Assert.False(Host.Ui(Function() trend.pnlHeader.Visible))

        ' Event marks (Graph.DrawEvent) change the picture saved as bitmap; the graph stays shown.
        Dim folder As String = Path.Combine(Application.StartupPath, "out")
        Directory.CreateDirectory(folder)
        Host.Ui(Sub() trend.rdoGraph.Checked = True)
        Save(trend.btnSave, Path.Combine(folder, "plain.bmp"))
        Host.Ui(Sub() trend.chkEvent.Checked = True)
        Save(trend.btnSave, Path.Combine(folder, "events.bmp"))
        Assert.True(Host.Ui(Function() trend.pnlGraph.Visible))
        Using marked As New Bitmap(Path.Combine(folder, "events.bmp"))
            Assert.Equal(Host.Ui(Function() trend.picLogGraph.Size), marked.Size)
        End Using
        Assert.False(File.ReadAllBytes(Path.Combine(folder, "plain.bmp")).SequenceEqual(File.ReadAllBytes(Path.Combine(folder, "events.bmp"))))
        ' (Mono's clipboard carries text only: the graph copied is not there to check.)
        Host.Ui(Sub() trend.btnClipBoard.PerformClick())
        Dim printout As String = Host.Printed(Sub() trend.btnPrint.PerformClick(), "Trendgraph")
        Assert.Contains("Trendgraph(A03000002)-Intervallog", printout)
        Assert.Contains("Period:", printout)
        ' The list (events only): as CSV, on the clipboard with tabs, and printed.
        Host.Ui(Sub() trend.rdoList.Checked = True)
        Save(trend.btnSave, Path.Combine(folder, "trend.csv"))
        Dim csv As String() = File.ReadAllLines(Path.Combine(folder, "trend.csv"))
        Dim heading As String = String.Join(",", Host.Ui(Function() trend.lvwLogList.Columns.Cast(Of ColumnHeader)().Select(Function(c) c.Text).ToArray()))
        Assert.Equal("GX-2003 Interval trend", csv(0))
        Assert.Equal(events + 1, csv.Length - Array.IndexOf(csv, heading))
        Host.Ui(Sub() trend.btnClipBoard.PerformClick())
        Assert.Equal(String.Join(vbCrLf, csv).Replace(",", vbTab) & vbCrLf, Host.Ui(Function() Clipboard.GetText()))
        Assert.Contains(heading.Replace(",", ""), Host.Printed(Sub() trend.btnPrint.PerformClick(), "GX-2003Intervaltrend"))
        Host.Ui(Sub() trend.btnClose.PerformClick())

        ' An alarm trend from T_LOG, HC over range: shown in vol% (20 %LEL per vol%), then in %LEL.
        trend = OpenTrend(log, "A03000002", "Alarm log")
        Assert.True(Host.Ui(Function() trend.pnlHC.Visible AndAlso trend.rdoVOL.Checked))
        Assert.Equal("HC(vol%)", Host.Ui(Function() trend.lvwLogList.Columns(2).Text))
        Assert.Contains("5", Column(trend.lvwLogList, 2))
        Host.Ui(Sub() trend.rdoLEL.Checked = True)
        Assert.Equal("HC(%LEL)", Host.Ui(Function() trend.lvwLogList.Columns(2).Text))
        Assert.Contains("100", Column(trend.lvwLogList, 2))
        Assert.Equal("HC(%LEL)", Column(trend.lhdHeader.lvwSensor, 0)(0))
        Host.Ui(Sub() trend.btnClose.PerformClick())
        ' An alarm trend from a trend file: its samples, the alarm's moment marked.
        trend = OpenTrend(log, "B09000001", "Alarm log")
        Dim dat As String = Directory.GetFiles(Path.Combine(Application.StartupPath, "CStationLog_Trend"), "AL*.Dat", SearchOption.AllDirectories).Max()
        Assert.Equal(CInt(New FileInfo(dat).Length \ 24), Host.Ui(Function() trend.lvwLogList.Items.Count))
        Assert.Equal(Color.Red, Host.Ui(Function() trend.lvwLogList.SelectedItems(0).BackColor))
        Assert.Equal(Host.Ui(Function() trend.lhdHeader.txtDateTime.Text), Host.Ui(Function() trend.lvwLogList.SelectedItems(0).SubItems(1).Text))
        Assert.DoesNotContain("A system error occurred.", Host.Messages)
    End Sub

    Public Shared Sub Reports()
        Dock(GAS, "C3 GX-2003 A03000002")
        Job(g_MainForm.btnBump)
        Job(g_MainForm.btnCalibration)
        Download()
        g_Setting.Printer = "PDF"
        Dim log As frmLog = OpenLog()
        Dim calibrated As String = Format(CDate(Host.Rows(g_Setting.DataLocation, "SELECT MAX(CAL_DATE_PC) FROM T_CALLOG")(0)), "G").Replace(" ", "")
        Dim tested As String = Format(CDate(Host.Rows(g_Setting.DataLocation, "SELECT MAX(TEST_DATE) FROM T_TESTLOG")(0)), "G").Replace(" ", "")
        ' The report of a detector: its calibrations and bump tests, a row each with the gases.
        Node(log, "A03000002")
        Dim report As String = Host.Printed(Sub() log.btnReport.PerformClick(), "Calibration/bumptestreport")
        Assert.Contains("A03000002Calibration/bumptestreport", report)
        Assert.Contains("A03000002STATIONUSERGX-2003" & calibrated & "PASS5050" & "12.012.0" & "25.025.0" & "5050", report)
        Assert.Contains("Bumptestlog", report)
        Assert.Contains("A03000002STATIONUSERGX-2003" & tested & "PASS5050" & "12.012.0" & "25.025.0" & "5050", report)
        ' The certificate of one calibration and of one bump test, from the log's detail.
        Node(log, "A03000002", "Calibration", "")
        Dim row As Integer = Array.IndexOf(Column(log.lvwHistory, 5).Select(Function(d) d.Replace(" ", "")).ToArray(), calibrated)
        Host.Ui(Sub() log.lvwHistory.Items(row).Selected = True)
        Assert.Equal({"HC(%LEL) 50 50 PASS", "OXY(vol%) 12.0 12.0 PASS", "H2S(ppm) 25.0 25.0 PASS", "CO(ppm) 50 50 PASS"}, Host.Ui(Function() _
            log.lhdHeader.lvwSensor.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()))
        Dim certificate As String = Host.Printed(Sub() log.lhdHeader.btnPrint.PerformClick(), "Calibrationlog")
        Assert.StartsWith("Calibrationlog" & Format(Now, "d"), certificate)
        Assert.Contains("SerialNo.A03000002", certificate)
        Assert.Contains("HC(%LEL)5050PASS", certificate)
        Node(log, "A03000002", "Bump test", "")
        Host.Ui(Sub() log.lvwHistory.Items(log.lvwHistory.Items.Count - 1).Selected = True)
        Assert.Contains("CO(ppm)5050PASS", Host.Printed(Sub() log.lhdHeader.btnPrint.PerformClick(), "Bumptestlog"))
        ' The history list: printed, saved as CSV, copied with tabs.
        Node(log, "A03000002", "Calibration", "")
        Dim listed As String = String.Join(",", Host.Ui(Function() log.lvwHistory.Items(row).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Take(7).Select(Function(s) s.Text).ToArray()))
        Assert.Contains(listed.Replace(",", "").Replace(" ", ""), Host.Printed(Sub() log.btnPrint.PerformClick(), "A03000002Calibration"))
        Dim saved As String = Path.Combine(Application.StartupPath, "log", "history.csv")
        Save(log.btnSave, saved)
        Dim csv As String() = File.ReadAllLines(saved)
        Assert.Equal("No.,Serial No.,Station ID,User ID,Model,Date/Time,Judge", csv(1))
        Assert.StartsWith(listed, csv(row + 2))
        Host.Ui(Sub() log.btnClipBoard.PerformClick())
        Assert.Equal(String.Join(vbCrLf, csv).Replace(",", vbTab) & vbCrLf, Host.Ui(Function() Clipboard.GetText()))
    End Sub

    Public Shared Sub Delete()
        Dock(GAS, "C3 GX-2003 A03000002", "C5 GX-2009 B09000001")
        Download()
        Dim log As frmLog = OpenLog()
        Dim heads As Func(Of Integer) = Function() CInt(Host.Rows(g_Setting.DataLocation, "SELECT COUNT(*) FROM T_LOG_HEAD WHERE SERIAL_NO LIKE 'B09000001%'")(0))
        Dim files As Func(Of Integer) = Function() Directory.GetFiles(Path.Combine(Application.StartupPath, "CStationLog_Trend"), "*.Dat", SearchOption.AllDirectories).Length
        Dim before As Integer() = {heads(), files()}
        Assert.True(before(0) > 0 AndAlso before(1) > 0)
        ' From the tree: a cancelled password deletes nothing; the password deletes rows and files.
        Node(log, "B09000001", "Interval log")
        Password(log, Sub() log.mniDeleteTree.PerformClick(), Nothing)
        Assert.Equal(before, {heads(), files()})
        Password(log, Sub() log.mniDeleteTree.PerformClick(), "admin")
        Host.WaitUntil(Function() Host.Messages.Contains("The selected history was deleted."), 30)
        Assert.Equal({0, 0}, {heads(), files()})
        Assert.Equal({"A03000002"}, Texts(log.tvwHistory.Nodes))
        ' From the list: the selected log of the GX-2003, which has no trend file; its rows go.
        Node(log, "A03000002", "Interval log", "")
        Dim kept As String() = Column(log.lvwHistory, 10).Skip(1).ToArray()
        Host.Ui(Sub() log.lvwHistory.Items(0).Selected = True)
        Password(log, Sub() log.mniDeleteList.PerformClick(), "admin")
        Host.WaitUntil(Function() Host.Ui(Function() log.lvwHistory.Items.Count) = kept.Length, 30)
        Assert.Equal(kept, Host.Rows(g_Setting.DataLocation, "SELECT DISTINCT SAM_ID FROM T_LOG_HEAD WHERE SERIAL_NO LIKE 'A03000002%' AND TYPE = '0' ORDER BY SAM_ID"))
        Assert.Equal(kept, Host.Rows(g_Setting.DataLocation, "SELECT DISTINCT SAM_ID FROM T_LOG WHERE SERIAL_NO LIKE 'A03000002%' AND SAM_ID LIKE 'IV%' ORDER BY SAM_ID"))
        Assert.DoesNotContain("A system error occurred.", Host.Messages)
    End Sub

    Public Shared Sub Missing()
        Dock(GAS, "C5 GX-2009 B09000001")
        ' Nothing downloaded yet: an empty tree, an empty list, nothing to output.
        Dim log As frmLog = OpenLog()
        Assert.Equal(0, Host.Ui(Function() log.tvwHistory.Nodes.Count + log.lvwHistory.Items.Count))
        Assert.False(Host.Ui(Function() log.pnlButton.Enabled Or log.btnReport.Enabled))
        Host.Ui(Sub() log.btnClose.PerformClick())
        ' A log whose trend file is gone: the message, and no trend window.
        Download()
        For Each dat As String In Directory.GetFiles(Path.Combine(Application.StartupPath, "CStationLog_Trend"), "*.Dat", SearchOption.AllDirectories)
            File.Delete(dat)
        Next
        log = OpenLog()
        Node(log, "B09000001", "Interval log", "")
        Host.Ui(Sub() log.lvwHistory.Items(0).Selected = True)
        Host.Raise(log.lvwHistory, "OnDoubleClick", EventArgs.Empty)
        Host.WaitUntil(Function() Host.Messages.Contains("The trend data file was not found."), 30)
        Host.WaitUntil(Function() Not Host.Ui(Function() Application.OpenForms.OfType(Of frmTrend)().Any(Function(f) f.Visible)), 10)
    End Sub

    ''' <summary>
    ''' Docks the detectors (station.txt lines) with the gas on solenoid 2, its cylinder in the
    ''' system database and short gas and purge times, and waits until the station has read them.
    ''' </summary>
    Private Shared Sub Dock(ByVal gas As String, ByVal ParamArray detectors As String())
        Host.Station(detectors.Concat({gas}).ToArray())
        Host.Start()
        Sql(g_SysDataLocation, "INSERT INTO T_CYLINDER (CYLINDERNO, NAME, BUMP, CALIBRATION, LOTNO, EXPERATION) VALUES (1, 'MIX-4', True, True, 'L1', #2099-12-31#)", _
            "INSERT INTO R_GAS (SYMBOL, UNIT, CYLINDERNO, CONCENTRATION) SELECT SYMBOL, UNIT, 1, CONCENTRATION FROM R_GAS WHERE CYLINDERNO = 9001", _
            "UPDATE T_SOLENOID SET CYLINDERNO = 1 WHERE SOLENOIDNO = 2")
        Dim ini As New General.IniFile()
        For Each setting As String In {"InquiryInterval=1", "FlowCheckStartTime=1", "ValveOpenTimeAir=3", "ValveOpenTimeBumpTest=10", "ValveOpenTimeCalibration=4"}
            ini.WriteValueToIniFile("ParameterSetting", setting.Split("="c)(0), setting.Split("="c)(1), Path.Combine(Application.StartupPath, "CStation.ini"))
        Next
        Host.Ui(Sub() g_Setting.ReadSetting())
        ' Each detector read, stored and listed (no longer the provisional row, SEND_NO -1).
        m_Serials = detectors.Select(Function(d) d.Split(" "c)(2)).ToArray()
        Host.WaitUntil(Function() Host.Ui(Function() g_MainForm.Status = frmMain.EnumStatus.STANDBY AndAlso _
            g_Stations.ItemFromAddress(1).Devices.Cast(Of BaseDevice)().Count(Function(d) d.Status = BaseDevice.EnumStatus.Standby) = detectors.Length AndAlso _
            g_MainForm.lvwDevice.Items.Cast(Of ListViewItem)().Count(Function(r) m_Serials.Contains(r.SubItems(g_MainForm.chdSerialNo.Index).Text) AndAlso _
                r.SubItems(g_MainForm.lvwDevice.Columns.Count + 1).Text <> "-1") = detectors.Length), 90)
    End Sub

    ''' <summary>Selects every docked detector in the main list and clicks the button (OK to its question).</summary>
    Private Shared Sub SelectAll(ByVal click As Action)
        Host.Ui(Sub()
                    For Each row As ListViewItem In g_MainForm.lvwDevice.Items
                        row.Selected = m_Serials.Contains(row.SubItems(g_MainForm.chdSerialNo.Index).Text)
                    Next
                    click()
                End Sub)
    End Sub

    ''' <summary>Runs a bump test or calibration on all detectors and closes its results window.</summary>
    Private Shared Sub Job(ByVal button As Button)
        Host.WaitUntil(Function() Host.Ui(Function() button.Visible AndAlso button.Enabled), 30)
        SelectAll(Sub() button.PerformClick())
        Host.WaitUntil(Function() Host.Ui(Function() g_MainForm.Status = frmMain.EnumStatus.STANDBY AndAlso g_MainForm.OwnedForms.OfType(Of frmStatus)().Any()), 150)
        Host.Ui(Sub() g_MainForm.OwnedForms.OfType(Of frmStatus)().First().Close())
    End Sub

    ''' <summary>Downloads the logs of all detectors (their context menu) and waits for the end.</summary>
    Private Shared Sub Download()
        SelectAll(Sub() g_MainForm.mniDownload.PerformClick())
        Dim thread As FieldInfo = GetType(frmMain).GetField("m_CommandThread", BindingFlags.NonPublic Or BindingFlags.Instance)
        Host.WaitUntil(Function() Not CType(thread.GetValue(g_MainForm), Threading.Thread).IsAlive, 120)
    End Sub

    Private Shared Function OpenLog() As frmLog
        Host.Ui(Sub() g_MainForm.btnViewLogs.PerformClick())
        Return Host.Ui(Function() Application.OpenForms.OfType(Of frmLog)().Single())
    End Function

    ''' <summary>Opens the trend of the last log of a detector's type (double click on its row).</summary>
    Private Shared Function OpenTrend(ByVal log As frmLog, ByVal serial As String, ByVal type As String) As frmTrend
        Node(log, serial, type, "")
        Host.Ui(Sub() log.lvwHistory.Items(log.lvwHistory.Items.Count - 1).Selected = True)
        Host.Raise(log.lvwHistory, "OnDoubleClick", EventArgs.Empty)
        Return Host.Ui(Function() Application.OpenForms.OfType(Of frmTrend)().Single())
    End Function

    ''' <summary>Selects the tree node at the path of node texts ("" is the first child) and gives it.</summary>
    Private Shared Function Node(ByVal log As frmLog, ByVal ParamArray path As String()) As TreeNode
        Return Host.Ui(Function()
                           Dim nodes As TreeNodeCollection = log.tvwHistory.Nodes
                           Dim found As TreeNode = Nothing
                           For Each text As String In path
                               found = If(text = "", nodes(0), nodes.Cast(Of TreeNode)().First(Function(n) n.Text = text))
                               nodes = found.Nodes
                           Next
                           log.tvwHistory.SelectedNode = found
                           Return found
                       End Function)
    End Function

    ''' <summary>
    ''' Clicks a delete command and answers the password dialog it opens: Cancel for Nothing, else
    ''' the password and OK; the confirmation that follows is answered OK.
    ''' </summary>
    Private Shared Sub Password(ByVal log As frmLog, ByVal click As Action, ByVal text As String)
        log.BeginInvoke(click)
        Host.WaitUntil(Function() Host.Ui(Function() Application.OpenForms.OfType(Of frmPassword)().Any(Function(f) f.Visible)), 30)
        Dim dialog As frmPassword = Host.Ui(Function() Application.OpenForms.OfType(Of frmPassword)().First())
        Host.Ui(Sub()
                    If text Is Nothing Then
                        dialog.btnCancel.PerformClick()
                    Else
                        dialog.txtPassword.Text = text
                        dialog.btnOK.PerformClick()
                    End If
                End Sub)
        Host.WaitUntil(Function() Host.Ui(Function() Not dialog.Visible), 30)
    End Sub

    Private Shared Function Texts(ByVal nodes As TreeNodeCollection) As String()
        Return Host.Ui(Function() nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
    End Function

    ''' <summary>The texts of a column of a list.</summary>
    Private Shared Function Column(ByVal list As ListView, ByVal index As Integer) As String()
        Return Host.Ui(Function() list.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(index).Text).ToArray())
    End Function

    ''' <summary>Presses a key in a control as the keyboard does (the form sees it first if its KeyPreview is set).</summary>
    Private Shared Sub Key(ByVal control As Control, ByVal key As Keys)
        Dim args As Object() = {Message.Create(control.Handle, &H100, New IntPtr(key), IntPtr.Zero)}
        Host.Ui(Sub() GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, args))
    End Sub

    ''' <summary>Clicks a save button and gives file to its file dialog.</summary>
    Private Shared Sub Save(ByVal button As Button, ByVal name As String)
        Host.FileName = name
        Host.Ui(Sub() button.PerformClick())
        Assert.True(File.Exists(name))
    End Sub

    Private Shared Sub Sql(ByVal database As String, ByVal ParamArray statements As String())
        Dim db As New General.OleDbCon(database, "", 1000, 10)
        For Each statement As String In statements
            db.ExecuteSql(statement)
        Next
        db.Disconnect()
    End Sub
End Class
