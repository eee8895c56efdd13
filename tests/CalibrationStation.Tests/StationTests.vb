' Reply checks and error paths of the program's serial exchanges (Station2003, DeviceGX2003 and
' DeviceGX2009 frames) against the stand-in station of stubs/Station: a bad checksum (NAK, then the
' same frame again), a wrong header, a bad reply checksum, a reply cut short, the gas combination
' written and read back, SUB for busy, the C poll after a write timed out, a timeout, and a detector
' taken out in the middle of a download.
' (Written by the stand-in's author; each group runs in a child process through Host.Run, with the
' program's globals set as Sub Main sets them, short timeouts and no polling thread.)
Public Class StationTests

    <Fact>
    Public Sub FramesWithErrorsAreSentAgain()
        Host.Run("StationTests.FrameErrors")
    End Sub

    <Fact>
    Public Sub BusyTimeoutAndTheCPoll()
        Host.Run("StationTests.BusyAndTimeouts")
    End Sub

    <Fact>
    Public Sub DetectorTakenOutDuringDownloads()
        Host.Run("StationTests.TakenOut")
    End Sub

    ' Frames of the command watched as the station got them, and its replies.
    Private Shared ReadOnly m_Sent As New List(Of String)
    Private Shared ReadOnly m_Replies As New List(Of String)

    ''' <summary>The program's globals as Sub Main sets them, with short timeouts.</summary>
    Private Shared Sub Setup()
        g_AppLog = New General.AppLog
        g_AppLog.Mode = General.AppLog.EnumLogMode.NONE
        g_ClsStringHandler = New General.StringHandler
        g_ClsOther = New General.Other
        g_ClsAppMessage = New General.AppMessage
        g_Setting = New Setting(Path.Combine(Application.StartupPath, "CStation.ini"))
        g_Setting.Port = "COM1"
        g_Setting.TimeOutA = 1
        g_Setting.MaxRetry = 3
        g_MainForm = New frmMain
        g_Stations = New Stations
        g_Stations.Add(New Station2003)
        ' Binary exchanges (EP) log their bytes there.
        Directory.CreateDirectory(Path.Combine(Application.StartupPath, "log"))
    End Sub

    Private Shared ReadOnly Property Station As BaseStation
        Get
            Return g_Stations.ItemFromAddress(1)
        End Get
    End Property

    Private Shared Function Device(Of T As BaseDevice)(ByVal dev As T) As T
        dev.Station = Station
        Return dev
    End Function

    ''' <summary>
    ''' Watches the frames whose command starts with cmd (such as "IN,R" or "SZ,"): garble gets each
    ''' one or its reply, and the count so far, and returns what travels on (Nothing is lost).
    ''' </summary>
    Private Shared Sub Line(ByVal cmd As String, ByVal garble As Func(Of String, Boolean, Integer, String))
        m_Sent.Clear()
        m_Replies.Clear()
        StationSim.Noise = Function(text, isReply)
                               If Not text.Substring(5).StartsWith(cmd) Then Return text
                               Dim seen As List(Of String) = If(isReply, m_Replies, m_Sent)
                               seen.Add(text)
                               Return garble(text, isReply, seen.Count)
                           End Function
    End Sub

    Friend Shared Function BadSum(ByVal frame As String) As String
        Return frame.Substring(0, frame.Length - 3) & "ZZ" & frame.Substring(frame.Length - 1)
    End Function

    Public Shared Sub FrameErrors()
        Setup()
        ' A frame with a bad checksum is answered with NAK and sent again.
        Host.Station("C1 GX-2003 T0000001", "C2 GX-2003 T0000002")
        Line("IN,R", Function(t, isReply, n) If(Not isReply And n = 1, BadSum(t), t))
        Dim dev As DeviceGX2003 = Device(New DeviceGX2003(1))
        Assert.Equal(0, dev.SerialNumberRead())
        Assert.Equal("T0000001", dev.SerialNumber.Read)
        Assert.Equal(ChrW(&H15), m_Replies(0)(10))
        Assert.Equal(2, m_Sent.Count)
        Assert.Equal(m_Sent(0), m_Sent(1))

        ' A reply with another cradle in its header is asked for again.
        Line("IN,R", Function(t, isReply, n) If(isReply And n = 1, t.Substring(0, 3) & "09" & t.Substring(5), t))
        dev = Device(New DeviceGX2003(2))
        Assert.Equal(0, dev.SerialNumberRead())
        Assert.Equal("T0000002", dev.SerialNumber.Read)
        Assert.Equal(2, m_Sent.Count)
        ' The gas combination written (sensor 1 alone) is the one read back.
        Assert.Equal(0, dev.GasCombinationWrite(True, False, False, False, False))
        Assert.Equal({True, False, False, False}, dev.GasCombination.Write.Sensor.Take(4).ToArray())
        Assert.Equal(0, dev.GasCombinationRead())
        Assert.Equal({True, False, False, False}, dev.GasCombination.Read.Sensor.Take(4).ToArray())

        ' The station's own frames: a wrong header on every try gives -4 after MaxRetry tries ...
        Line("RC,R", Function(t, isReply, n) If(isReply, t.Substring(0, 3) & "09" & t.Substring(5), t))
        Assert.Equal(-4, Station.DeviceConnectionConfirmRead(2))
        Assert.Equal(3, m_Sent.Count)

        ' ... and a reply with a bad checksum is asked for again.
        Line("RK,W", Function(t, isReply, n) If(isReply And n = 1, BadSum(t), t))
        Assert.Equal(0, Station.CradleLEDWrite(4, BaseStation.EnumLED.GREEN))
        Assert.Equal(2, m_Sent.Count)
        ' So is a reply cut short.
        Line("RK,R", Function(t, isReply, n) If(isReply And n = 1, Left(t, 5) & Right(t, 1), t))
        Assert.Equal(0, Station.CradleLEDRead(4))
        Assert.Equal(2, m_Sent.Count)
        Assert.Equal(CShort(BaseStation.EnumLED.GREEN), Station.CradleLED(4).Read)
    End Sub

    Public Shared Sub BusyAndTimeouts()
        Setup()
        Host.Station("C1 GX-2003 T0000001", "C3 GX-2003 T0000003")
        Dim dev As DeviceGX2003 = Device(New DeviceGX2003(3))
        ' Long operations answer SUB until done: returned at once as -5, without another try.
        Line("SZ,C", Function(t, isReply, n) t)
        Assert.Equal(0, dev.ZeroCalibrationWrite())
        Assert.Equal(-5, dev.ZeroCalibrationCheck())
        Assert.Equal(1, m_Sent.Count)
        Threading.Thread.Sleep(3500)
        Assert.Equal(0, dev.ZeroCalibrationCheck())
        Assert.All(dev.ZeroCalibration.Write.SensorIsOK, Sub(ok) Assert.True(ok))
        ' The station's reset too.
        Assert.Equal(0, Station.DMResetWrite(3))
        Assert.False(Station.CheckComplete(3, "RS"))
        Assert.Equal(-5, Station.Check.Ret)
        Threading.Thread.Sleep(2500)
        Assert.True(Station.CheckComplete(3, "RS"))

        ' The reply to XC,W is lost; the C poll that follows answers SUB (still clearing), which
        ' counts as accepted (ACK in its place).
        Line("XC,", Function(t, isReply, n) If(Not isReply, t, If(t(8) = "W"c, Nothing, t.Substring(0, 10) & ChrW(&H1A) & t.Substring(11))))
        Assert.Equal(0, dev.DataLogClearWrite())
        Assert.True(dev.DataLogClear.Write)
        Assert.Equal(New String() {"W", "C"}, m_Sent.ConvertAll(Function(s) s.Substring(8, 1)).ToArray)

        ' An empty cradle stays silent: -1 after MaxRetry tries of TimeOutA each.
        Line("IN,R", Function(t, isReply, n) t)
        Dim start As Date = Now
        Assert.Equal(-1, Device(New DeviceGX2003(6)).SerialNumberRead())
        Assert.Equal(3, m_Sent.Count)
        Assert.Empty(m_Replies)
        Assert.True((Now - start).TotalSeconds >= 3)
        Assert.Equal(0, Station.DeviceConnectionConfirmRead(6))
        Assert.Equal("NOTUSED", Station.DeviceConnectionConfirm.Read)

        ' The transfer check (QE) is not tried again after a timeout.
        Line("QE,R", Function(t, isReply, n) If(isReply, Nothing, t))
        Assert.Equal(-1, Station.DeviceMemoryTransmitConfirmRead(1))
        Assert.Equal(1, m_Sent.Count)
    End Sub

    Public Shared Sub TakenOut()
        Setup()
        ' The GX-2003 trend log, frame by frame: nothing is stored from a broken download.
        Host.Station("C8 GX-2003 T0000008")
        Dim db As String = Path.Combine(Application.StartupPath, "CStationLog.mdb")
        g_ClsOther.Resorce2File("CalibrationStation.CStationLogOrg.mdb", db)
        Dim con As New General.OleDbCon(db, "", 1000, 10)
        Dim dev As DeviceGX2003 = Device(New DeviceGX2003(8))
        dev.SerialNo = "T0000008"
        Line("DR,R", Function(t, isReply, n)
                         If isReply And n = 1 Then Host.Station()
                         Return t
                     End Function)
        con.BeginTrans()
        Assert.Equal(-1, dev.IntervalTrendDataRead(1, con))
        con.CommitTrans()
        Assert.Equal(1 + 3, m_Sent.Count)
        Assert.Equal(0, CInt(con.SelectSqlScalar("SELECT COUNT(*) FROM T_LOG_HEAD")))
        ' Docked again, the whole log comes.
        Host.Station("C8 GX-2003 T0000008")
        StationSim.Noise = Nothing
        con.BeginTrans()
        Assert.Equal(0, dev.IntervalTrendDataRead(1, con))
        con.CommitTrans()
        Assert.True(CInt(con.SelectSqlScalar("SELECT COUNT(*) FROM T_LOG WHERE SERIAL_NO LIKE 'T0000008%'")) > 0)
        con.Disconnect()

        ' The GX-2009 flash image, read in binary chunks.
        Host.Station("C7 GX-2009 T0000009")
        Line("EP,R", Function(t, isReply, n)
                         If isReply And n = 10 Then Host.Station()
                         Return t
                     End Function)
        Dim dev9 As DeviceGX2009 = Device(New DeviceGX2009(7))
        Dim dump As String = Path.Combine(Application.StartupPath, "log", "T0000009_GX-2009.DAT")
        Assert.Equal(-1, dev9.FlashMemoryDumpRead(dump))
        Assert.Equal(10 + 3, m_Sent.Count)
        ' Docked again, the whole image comes: its first page is power-on event 1.
        Host.Station("C7 GX-2009 T0000009")
        StationSim.Noise = Nothing
        Assert.Equal(0, dev9.FlashMemoryDumpRead(dump))
        Dim b() As Byte = File.ReadAllBytes(dump)
        Assert.Equal(New Byte() {0, 1}, New Byte() {b(0), b(1)})
        Assert.Equal(CByte(1), b(8))
    End Sub

End Class
