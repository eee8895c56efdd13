' Simulated calibration station at the other end of the SerialPort stand-in (built off Windows,
' constant STUBS): it checks each frame (NAK on a bad checksum), answers the station commands from its
' own state (LEDs, cradle valves, solenoids, timeouts) and passes the rest to the detector docked in
' the cradle addressed (DetectorSim.vb); a cradle without a running detector stays silent.
' Which detector sits in which cradle, and what gas each solenoid feeds, is read from station.txt
' beside the program before every frame (see Template), so detectors can be docked and taken out
' while the program runs.
Imports System.IO

Friend Class StationSim

    Public Shared ReadOnly Station As New StationSim
    ''' <summary>The station file; Application.StartupPath\station.txt unless set first.</summary>
    Public Shared FilePath As String

    Friend Const ACK As String = ChrW(6), NAK As String = ChrW(&H15), BUSY As String = ChrW(&H1A)
    Private Const Template As String = _
        "# Stand-in station (stubs/Station): the detectors in its cradles and the gas of its solenoids." & vbCrLf & _
        "# Read before every frame the program sends, so edit it while the program runs." & vbCrLf & _
        "#   C<cradle 1-10> <model GX-2001|GX-2003|GX-2009> <serial> [<gas>/<unit>/<full scale>/<digit> ...]" & vbCrLf & _
        "#   S<solenoid 1-6> <gas>=<concentration> ...      (S1 is air; a gas not named reads fresh air)" & vbCrLf & _
        "# Remove the # of a C line to dock that detector, put it back to take the detector out." & vbCrLf & _
        "#C1 GX-2003 A03000001" & vbCrLf & "#C2 GX-2009 B09000001" & vbCrLf & "S2 HC=50 OXY=12.0 H2S=25.0 CO=50" & vbCrLf

    Private ReadOnly m_Known As New Dictionary(Of String, DetectorSim)
    Private ReadOnly m_Docked(10) As DetectorSim
    Private ReadOnly m_Line(10) As String
    Private m_Gas(6) As Dictionary(Of String, Single)
    ' What the station commands wrote, by command and channel (UO0, BC0, RK3, BP3...).
    Private ReadOnly m_Set As New Dictionary(Of String, String) From _
        {{"UO0", "001,003"}, {"UN0", "1111111111"}, {"BC0", "1000000000"}, {"RL0", "00"}}
    Private ReadOnly m_CopyDone(10) As Date
    Private ReadOnly m_ResetDone(10) As Date

    ''' <summary>
    ''' Line noise for tests: called with each frame on its way to the station (False) and each
    ''' reply on its way back (True); what it returns travels instead, Nothing is lost.
    ''' </summary>
    Public Shared Noise As Func(Of String, Boolean, String)

    ''' <summary>
    ''' Returns the reply to one frame, or Nothing where the station stays silent.
    ''' </summary>
    Public Function Process(ByVal frame As String) As String
        If Noise IsNot Nothing Then frame = Noise(frame, False)
        If frame Is Nothing Then Return Nothing
        Dim reply As String = Handle(frame)
        Return If(Noise Is Nothing OrElse reply Is Nothing, reply, Noise(reply, True))
    End Function

    Private Function Handle(ByVal frame As String) As String
        SyncLock Me
            Dim etx As Integer = frame.IndexOf(ChrW(3))
            If etx < 10 OrElse frame(0) <> ChrW(2) OrElse etx + 4 <> frame.Length OrElse frame.Substring(1, 2) <> "01" Then Return Nothing
            Dim head As String = frame.Substring(0, 10)
            Dim ch As Integer
            If Sum(frame.Substring(0, etx + 1)) <> frame.Substring(etx + 1, 2) OrElse frame(7) <> ","c OrElse frame(9) <> ","c _
               OrElse Not Integer.TryParse(frame.Substring(3, 2), ch) OrElse ch > 10 Then Return Reply(head, NAK, False)
            ReadFile()
            Dim more As Boolean
            Dim data As String
            Try
                data = Answer(ch, frame.Substring(5, 2), frame.Substring(8, 1), frame.Substring(10, etx - 10), more)
            Catch ex As Exception
                data = NAK ' data the detector cannot take
            End Try
            For Each d As DetectorSim In m_Docked
                If d IsNot Nothing Then d.Sample()
            Next
            If data Is Nothing Then Return Nothing
            Return Reply(head, data, more)
        End SyncLock
    End Function

    Private Function Answer(ByVal ch As Integer, ByVal cmd As String, ByVal sb As String, ByVal data As String, ByRef more As Boolean) As String
        Dim det As DetectorSim = m_Docked(ch)
        If det IsNot Nothing AndAlso Not det.IsOn Then det = Nothing
        Select Case cmd & sb
            Case "UOW", "UNW", "BCW", "RLW", "RKW", "BPW"
                m_Set(cmd & ch) = data
                Return data
            Case "UOR", "UNR", "BCR", "RKR", "BPR"
                Return Setting(cmd & ch)
            Case "RCR"
                Return If(det Is Nothing, "NOTUSED", det.Model)
            Case "CPR"
                Return "0080,0300"
            Case "QER"
                Return If(det IsNot Nothing AndAlso Date.Now >= m_CopyDone(ch), ACK, BUSY)
            Case "RSW"
                m_ResetDone(ch) = Date.Now.AddSeconds(2)
                Return ACK
            Case "RSC"
                Return If(Date.Now < m_ResetDone(ch), BUSY, ACK)
            Case "JBC"
                If det Is Nothing Then Return ACK
            Case "HNR", "DWW"
                ' The detector's memory is copied to the station; QE tells when that is done.
                m_CopyDone(ch) = Date.Now.AddSeconds(If(data = "1", 3, 1))
        End Select
        If ch = 0 Then Return NAK
        If det Is Nothing Then Return Nothing
        Return det.Answer(cmd, sb, data, more)
    End Function

    Private Function Setting(ByVal key As String) As String
        Return If(m_Set.ContainsKey(key), m_Set(key), "0")
    End Function

    ''' <summary>
    ''' The gas reaching a cradle: the first open solenoid's, while the cradle valve is open.
    ''' Nothing is fresh air.
    ''' </summary>
    Friend Function GasAt(ByVal cradle As Integer) As Dictionary(Of String, Single)
        If cradle = 0 OrElse Setting("BP" & cradle) <> "1" Then Return Nothing
        Dim k As Integer = Setting("BC0").IndexOf("1"c) + 1
        Return If(k >= 1 And k <= 6, m_Gas(k), Nothing)
    End Function

    Friend Function Flow(ByVal cradle As Integer) As Integer
        Return If(cradle > 0 AndAlso Setting("BP" & cradle) = "1", &H200, &H100)
    End Function

    Private Sub ReadFile()
        If FilePath Is Nothing Then FilePath = Path.Combine(Application.StartupPath, "station.txt")
        If Not File.Exists(FilePath) Then File.WriteAllText(FilePath, Template)
        Dim line(10) As String
        Dim gas(6) As Dictionary(Of String, Single)
        Dim n As Integer
        Dim c As Single
        For Each text As String In File.ReadAllLines(FilePath)
            Dim t() As String = text.Split("#"c)(0).Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If t.Length < 2 OrElse Not Integer.TryParse(t(0).Substring(1), n) Then Continue For
            Select Case t(0).Substring(0, 1).ToUpper
                Case "C"
                    If n >= 1 And n <= 10 And t.Length >= 3 Then line(n) = String.Join(" ", t, 1, t.Length - 1)
                Case "S"
                    If n < 1 Or n > 6 Then Continue For
                    gas(n) = New Dictionary(Of String, Single)
                    For Each g As String In t
                        Dim kv() As String = g.Split("="c)
                        If kv.Length = 2 AndAlso Single.TryParse(kv(1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, c) Then gas(n)(kv(0)) = c
                    Next
            End Select
        Next
        m_Gas = gas
        For i As Integer = 1 To 10
            If line(i) <> m_Line(i) Then
                If m_Docked(i) IsNot Nothing Then m_Docked(i).Undock()
                m_Docked(i) = Nothing
                If line(i) IsNot Nothing Then
                    Dim t() As String = line(i).Split(" "c)
                    Dim key As String = t(0) & " " & t(1)
                    If Not m_Known.ContainsKey(key) Then m_Known(key) = New DetectorSim(t)
                    m_Docked(i) = m_Known(key)
                    m_Docked(i).Dock(i)
                End If
                m_Line(i) = line(i)
            End If
            If m_Docked(i) IsNot Nothing Then m_Docked(i).Tick()
        Next
    End Sub

    Private Shared Function Reply(ByVal head As String, ByVal data As String, ByVal more As Boolean) As String
        Dim s As String = head & data & ChrW(3)
        Return s & Sum(s) & If(more, ChrW(&H17), ChrW(4))
    End Function

    ''' <summary>
    ''' The frame checksum: the low byte of minus the sum of the character codes, as 2 hex digits.
    ''' </summary>
    Private Shared Function Sum(ByVal s As String) As String
        Dim n As Integer
        For Each ch As Char In s
            n += AscW(ch)
        Next
        Return ((-n) And &HFF).ToString("X2")
    End Function

End Class
