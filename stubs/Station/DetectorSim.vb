' Simulated gas detector (GX-2001, GX-2003 or GX-2009) for the stand-in station (StationSim.vb): its
' settings, clock, gas table, readings (from the gas the station lets into its cradle), zero, span,
' calibration and bump records, and its log of power periods, readings, alarms and failures. The
' replies to the program's device commands are made from that state: text, multi-block text logs
' (DR, DJ, VE, TV, DO, IH) and, for the GX-2009, the binary flash image read by EP.
Imports System.Globalization

Friend Class DetectorSim

    ''' <summary>One log entry. Times are the detector's clock.</summary>
    Private Class Rec
        ' P power on (A = interval s), O power off, V readings, A alarm (Id 1 or 2), F failure (Id),
        ' C calibration (A before, B after, Id 1 passed), B bump test (A reading, B gas, Id 1 passed)
        Public Kind As Char
        Public Time As Date
        Public Slot As Integer
        Public Id As Integer
        Public A As Single
        Public B As Single
        Public Vals() As Single
    End Class

    ' Event ids of the failure records written when a zero or span calibration fails.
    Private Const ZERO_FAIL As Integer = 9
    Private Const SPAN_FAIL As Integer = 10
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private Const Defaults As String = "XS=STATION;XZ=USER;SC=1E;XP=003C;LP=0;AP=0;XI=1;SD=1;SM=0;XL=0;XA=0;XB=1;XW=1;" & _
        "XT=000A;HF=05;UL=08;AT=0;UG=O;UJ=0;SJ=0;SG=0;MP=0,0000;BJ=1;BK=001E;BL=0;BV=1;BU=0,1,0,0"

    Public ReadOnly Model As String
    Public IsOn As Boolean = True
    Private m_Cradle As Integer
    Private ReadOnly N As Integer
    Private m_Gas() As String
    Private ReadOnly m_P As New Dictionary(Of String, String)
    Private m_Clock As TimeSpan
    Private ReadOnly m_Sens() As Single
    Private ReadOnly m_Zero() As Integer
    Private ReadOnly m_Span() As Integer
    Private ReadOnly m_Log As New List(Of Rec)
    Private ReadOnly m_Busy As New Dictionary(Of String, Date)
    Private ReadOnly m_Result As New Dictionary(Of String, String)
    Private ReadOnly m_Blocks As New Dictionary(Of String, Queue(Of String))
    Private m_Image() As Byte

    ''' <summary>
    ''' t: model, serial and optionally the gas of each slot as name/unit/full scale/digit. A new
    ''' detector has been running for an hour in fresh air.
    ''' </summary>
    Public Sub New(ByVal t() As String)
        Model = t(0)
        N = If(Model = "GX-2009", 4, 5)
        For Each kv As String In Defaults.Split(";"c)
            m_P(kv.Split("="c)(0)) = kv.Split("="c)(1)
        Next
        m_P("XS") = m_P("XS").PadRight(If(N = 4, 16, 10))
        m_P("XZ") = m_P("XZ").PadRight(If(N = 4, 16, 10))
        m_P("IN") = t(1).PadRight(If(N = 4, 20, 12))
        m_P("UZ") = New String("0"c, N)
        If N = 4 Then m_P("SC") = "001E"
        If t.Length = 2 Then t = New String() {"", "", "HC/%LEL/100/1", "OXY/vol%/25.0/0.1", "H2S/ppm/30.0/0.1", "CO/ppm/500/1"}
        ReDim m_Gas(N - 1), m_Sens(N - 1), m_Zero(N - 1), m_Span(N - 1)
        For i As Integer = 0 To N - 1
            m_Gas(i) = New String("*"c, 18)
            Dim g() As String = If(i + 2 < t.Length, t(i + 2), "").Split("/"c)
            If g.Length = 4 Then m_Gas(i) = g(0).PadRight(4) & g(2).PadLeft(5) & g(3).PadLeft(5) & g(1).PadRight(4)
            m_Sens(i) = 1
            m_Zero(i) = &H200
            m_Span(i) = &H800
        Next
        m_P("A1") = PerSlot(Function(i) If(FA(i) > 0, 19.5F, FS(i) / 10))
        m_P("A2") = PerSlot(Function(i) If(FA(i) > 0, 18.0F, FS(i) / 5))
        m_P("AS") = PerSlot(Function(i) If(FA(i) > 0, Single.NaN, FS(i) / 10))
        m_P("AW") = PerSlot(Function(i) If(FA(i) > 0, Single.NaN, FS(i) / 20))
        m_P("SA") = PerSlot(Function(i) If(FA(i) > 0, FA(i), FS(i) / 2))
        Dim t0 As Date = Clock().AddHours(-1)
        m_Log.Add(New Rec With {.Kind = "P"c, .Time = t0, .A = Interval()})
        m_Log.Add(New Rec With {.Kind = "V"c, .Time = t0, .Vals = Readings()})
    End Sub

#Region "State"

    Private Function Clock() As Date
        Dim t As Date = Date.Now + m_Clock
        Return t.AddTicks(-(t.Ticks Mod TimeSpan.TicksPerSecond))
    End Function

    Private Function Interval() As Integer
        Return CInt("&H" & m_P("XP"))
    End Function

    Private Function Name(ByVal i As Integer) As String
        Return If(m_Gas(i).StartsWith("*"), "", m_Gas(i).Substring(0, 4).Trim)
    End Function

    Private Function Num(ByVal s As String) As Single
        Dim v As Single
        Return If(Single.TryParse(s.Trim, NumberStyles.Float, Inv, v), v, Single.NaN)
    End Function

    Private Function FS(ByVal i As Integer) As Single
        Return Num(m_Gas(i).Substring(4, 5))
    End Function

    ''' <summary>Decimals of slot i, from its digit (0.1 gives 1).</summary>
    Private Function Dec(ByVal i As Integer) As Integer
        Dim d As String = m_Gas(i).Substring(9, 5).Trim
        Return If(d.Contains("."), d.Length - d.IndexOf("."c) - 1, 0)
    End Function

    ''' <summary>Fresh-air value: 20.9 for oxygen, 0 for the others.</summary>
    Private Function FA(ByVal i As Integer) As Single
        Return If(Name(i) = "OXY" Or Name(i) = "O2", 20.9F, 0)
    End Function

    ''' <summary>Value i of a per-slot parameter (A1, A2, AS, AW, SA); NaN where not set.</summary>
    Private Function Limit(ByVal cmd As String, ByVal i As Integer) As Single
        Dim f() As String = m_P(cmd).Split(","c)
        Return If(i < f.Length, Num(f(i)), Single.NaN)
    End Function

    ''' <summary>The gas concentration at slot i's sensor.</summary>
    Private Function Conc(ByVal i As Integer) As Single
        Dim gas As Dictionary(Of String, Single) = StationSim.Station.GasAt(If(IsOn, m_Cradle, 0))
        Return If(gas IsNot Nothing AndAlso gas.ContainsKey(Name(i)), gas(Name(i)), FA(i))
    End Function

    Private Function Reading(ByVal i As Integer) As Single
        If Name(i) = "" Then Return Single.NaN
        Return CSng(Math.Round(Math.Min(Conc(i) * m_Sens(i), FS(i)), Dec(i)))
    End Function

    Private Function Readings() As Single()
        Dim v(N - 1) As Single
        For i As Integer = 0 To N - 1
            v(i) = Reading(i)
        Next
        Return v
    End Function

    ''' <summary>The sensor's A/D count.</summary>
    Private Function AD(ByVal i As Integer) As Integer
        Return If(Name(i) = "", 0, &H200 + CInt(Conc(i) / FS(i) * &H600))
    End Function

    Friend Sub Dock(ByVal cradle As Integer)
        m_Cradle = cradle
        If IsOn Then Return
        IsOn = True
        m_Log.Add(New Rec With {.Kind = "P"c, .Time = Clock(), .A = Interval()})
    End Sub

    Friend Sub Undock()
        m_Cradle = 0
        Sample()
    End Sub

    Friend Sub Tick()
        If m_Busy.ContainsKey("JB") AndAlso Date.Now >= m_Busy("JB") Then
            m_Busy.Remove("JB")
            PowerOff()
        End If
    End Sub

    Private Sub PowerOff()
        m_Log.Add(New Rec With {.Kind = "O"c, .Time = Clock()})
        IsOn = False
    End Sub

    ''' <summary>
    ''' Logs the readings when they changed, with an alarm record for each alarm level crossed.
    ''' </summary>
    Friend Sub Sample()
        If Not IsOn Then Return
        Dim v() As Single = Readings()
        Dim last As Rec = m_Log.FindLast(Function(r) r.Kind = "V"c)
        If last IsNot Nothing AndAlso Linq.Enumerable.SequenceEqual(v, last.Vals) Then Return
        Dim t As Date = Clock()
        For i As Integer = 0 To 3
            For k As Integer = 1 To 2
                Dim a As Single = Limit("A" & k, i)
                If last IsNot Nothing AndAlso InAlarm(v(i), a, i) AndAlso Not InAlarm(last.Vals(i), a, i) Then
                    m_Log.Add(New Rec With {.Kind = "A"c, .Time = t, .Slot = i, .Id = k})
                End If
            Next
        Next
        m_Log.Add(New Rec With {.Kind = "V"c, .Time = t, .Vals = v})
    End Sub

    Private Function InAlarm(ByVal v As Single, ByVal a As Single, ByVal i As Integer) As Boolean
        Return If(FA(i) > 0, v <= a, v >= a)
    End Function

    Private Sub ClearLogs()
        m_Log.RemoveAll(Function(r) "POVAF".IndexOf(r.Kind) >= 0)
        If IsOn Then m_Log.Add(New Rec With {.Kind = "P"c, .Time = Clock(), .A = Interval()})
        m_Log.Add(New Rec With {.Kind = "V"c, .Time = Clock(), .Vals = Readings()})
    End Sub

    ''' <summary>Zero (fresh-air) calibration: fails for a sensor that sees gas.</summary>
    Private Function Zero() As String
        Dim f As String = ""
        For i As Integer = 0 To N - 1
            Dim ok As Boolean = Name(i) = "" OrElse Math.Abs(Conc(i) - FA(i)) < FS(i) / 20
            If Name(i) <> "" And ok Then
                m_Zero(i) = AD(i)
                If FA(i) > 0 Then m_Sens(i) = 1
            ElseIf Not ok Then
                m_Log.Add(New Rec With {.Kind = "F"c, .Time = Clock(), .Slot = i, .Id = ZERO_FAIL})
            End If
            f &= If(ok, "0", "1")
        Next
        Return f
    End Function

    ''' <summary>
    ''' Span calibration of the slots flagged 1 to the concentration given: fails where no gas or
    ''' a gas too far from it reaches the sensor. Returns a flag per slot, 1 for failed.
    ''' </summary>
    Private Function Span(ByVal flags As String, ByVal target As Func(Of Integer, Single)) As String
        Dim f As String = ""
        Dim t As Date = Clock()
        For i As Integer = 0 To N - 1
            Dim ok As Boolean = True
            If Mid(flags, i + 1, 1) = "1" And Name(i) <> "" Then
                Dim before As Single = Reading(i)
                Dim c As Single = Conc(i)
                Dim want As Single = target(i)
                ok = c > 0 AndAlso want / c >= 0.5 AndAlso want / c <= 2
                If ok Then
                    m_Sens(i) = want / c
                    m_Span(i) = AD(i)
                Else
                    m_Log.Add(New Rec With {.Kind = "F"c, .Time = t, .Slot = i, .Id = SPAN_FAIL})
                End If
                m_Log.Add(New Rec With {.Kind = "C"c, .Time = t, .Slot = i, .Id = If(ok, 1, 0), .A = before, .B = Reading(i)})
            End If
            f &= If(ok, "0", "1")
        Next
        Return f
    End Function

    ''' <summary>
    ''' Bump test (D1, GX-2009): each slot's reading against its SA value, within the BU threshold.
    ''' </summary>
    Private Function Bump() As String
        Dim thr As Single = 10 * (1 + CInt(Val(m_P("BU").Split(","c)(1))))
        Dim j As String = ""
        Dim v As String = ""
        Dim t As Date = Clock()
        For i As Integer = 0 To 3
            Dim want As Single = Limit("SA", i)
            Dim r As Single = Reading(i)
            Dim ok As Boolean = True
            If Name(i) = "" OrElse Single.IsNaN(want) Then
                r = 0
                want = 0
            Else
                ok = Math.Abs(r - want) <= Math.Abs(If(FA(i) > 0, FA(i) - want, want)) * thr / 100
                m_Log.Add(New Rec With {.Kind = "B"c, .Time = t, .Slot = i, .Id = If(ok, 1, 0), .A = r, .B = want})
            End If
            j &= If(ok, "0", "1")
            v &= "," & F5(r, i) & "," & F5(want, i)
        Next
        Return j & v & "," & Stamp(t)
    End Function

#End Region

#Region "Replies"

    ''' <summary>
    ''' The reply data to a device command; more is set where further blocks follow.
    ''' </summary>
    Friend Function Answer(ByVal cmd As String, ByVal sb As String, ByVal data As String, ByRef more As Boolean) As String
        If sb = "C" Then
            ' Poll of a long operation: busy, then its result.
            If m_Busy.ContainsKey(cmd) AndAlso Date.Now < m_Busy(cmd) Then Return StationSim.BUSY
            Return If(m_Result.ContainsKey(cmd), m_Result(cmd), StationSim.ACK)
        End If
        Select Case cmd & sb
            Case "HCR"
                Return Stamp(Clock())
            Case "HCW"
                m_Clock = Date.ParseExact(data, "yyMMddHHmmss", Inv) - Date.Now
                Return data
            Case "HNR"
                Return m_P("IN")
            Case "GJR"
                Return String.Join(",", m_Gas)
            Case "GJW"
                ' GX-2001/2003 put the 5 use flags first.
                Dim g() As String = data.Substring(If(N = 5, 6, 0)).Split(","c)
                If g.Length <> N OrElse Array.Exists(g, Function(e) e.Length <> 18) Then Return StationSim.NAK
                m_Gas = g
                Return data
            Case "DNR"
                Return PerSlot(AddressOf Reading)
            Case "HAR"
                Dim ch As New List(Of String)
                For i As Integer = 0 To 3
                    ch.Add(AD(i).ToString("X4"))
                Next
                ch.AddRange(New String() {"0800", "0400", "0200", StationSim.Station.Flow(m_Cradle).ToString("X4")})
                Return String.Join(",", ch)
            Case "DDR"
                Return StationSim.Station.Flow(m_Cradle).ToString("000")
            Case "VPR"
                Return If(N = 4, "03010", "02060") & ",02000"
            Case "VSR"
                Return If(N = 4, "9A3C", "5E21") & ",7B10"
            Case "SZR"
                Return Counts(m_Zero)
            Case "S1R"
                Return Counts(m_Span)
            Case "SIR"
                Return If(m_Result.ContainsKey("SZ"), m_Result("SZ"), New String("0"c, N))
            Case "SZW"
                Return Start("SZ", Zero())
            Case "S2W"
                Dim f() As String = data.Split(","c)
                Return Start("S2", Span(f(0), Function(i) If(i + 1 < f.Length, Num(f(i + 1)), Single.NaN)))
            Case "S1W"
                Return Span(data, Function(i) Limit("SA", i))
            Case "D1W"
                Return Bump()
            Case "XCW"
                ClearLogs()
                Return StationSim.ACK
            Case "ROW"
                PowerOff()
                Return StationSim.ACK
            Case "DWW"
                Return StationSim.ACK
            Case "JBW"
                ' Discharge: the detector switches itself off when done; 0 cancels.
                If data = "1" Then m_Busy("JB") = Date.Now.AddSeconds(5) Else m_Busy.Remove("JB")
                Return data
            Case "SOR"
                Return Last("C"c)
            Case "BOR"
                Return Last("B"c)
            Case "IHR", "DRR", "DJR", "VER", "TVR", "DOR"
                Return Blocks(cmd, data, more)
            Case "EPR"
                If N = 4 Then Return Flash(data)
        End Select
        ' Settings: what W writes, R reads back.
        If m_P.ContainsKey(cmd) And sb = "W" Then m_P(cmd) = data
        If m_P.ContainsKey(cmd) Then Return m_P(cmd)
        Return StationSim.NAK
    End Function

    Private Function Start(ByVal op As String, ByVal result As String) As String
        m_Result(op) = result
        m_Busy(op) = Date.Now.AddSeconds(3)
        Return StationSim.ACK
    End Function

    Private Function F5(ByVal v As Single, ByVal i As Integer) As String
        Return v.ToString("F" & Dec(i), Inv).PadLeft(5)
    End Function

    Private Shared Function Stamp(ByVal t As Date) As String
        Return t.ToString("yyMMddHHmmss", Inv)
    End Function

    ''' <summary>One 5-character field per slot joined by commas, ***** where unused.</summary>
    Private Function PerSlot(ByVal f As Func(Of Integer, Single)) As String
        Dim s As New List(Of String)
        For i As Integer = 0 To N - 1
            s.Add(If(Name(i) = "" OrElse Single.IsNaN(f(i)), "*****", F5(f(i), i)))
        Next
        Return String.Join(",", s)
    End Function

    Private Function Counts(ByVal c() As Integer) As String
        Dim s As New List(Of String)
        For i As Integer = 0 To N - 1
            s.Add(If(Name(i) = "", "****", c(i).ToString("X4")))
        Next
        Return String.Join(",", s)
    End Function

    ''' <summary>
    ''' The last passed bump (B) or calibration (C) record per slot: a failed test leaves the
    ''' detector's record (and its date) as it was.
    ''' </summary>
    Private Function Last(ByVal kind As Char) As String
        Dim s As New List(Of String)
        For i As Integer = 0 To N - 1
            Dim k As Integer = i
            Dim r As Rec = m_Log.FindLast(Function(x) x.Kind = kind AndAlso x.Slot = k AndAlso x.Id = 1)
            If r Is Nothing Then
                s.Add(New String("*"c, 22))
            Else
                ' The GX-2001 keeps the hour of its last calibration only.
                s.Add(Stamp(If(Model = "GX-2001", r.Time.Date.AddHours(r.Time.Hour), r.Time)) & F5(r.A, i) & F5(r.B, i))
            End If
        Next
        Return String.Join(",", s)
    End Function

#End Region

#Region "Logs"

    ''' <summary>Power-on periods: the P record and the end (now for the one running).</summary>
    Private Function Sessions() As List(Of Tuple(Of Rec, Date))
        Dim s As New List(Of Tuple(Of Rec, Date))
        Dim open As Rec = Nothing
        For Each r As Rec In m_Log
            If (r.Kind = "P"c Or r.Kind = "O"c) AndAlso open IsNot Nothing Then
                s.Add(Tuple.Create(open, r.Time))
                open = Nothing
            End If
            If r.Kind = "P"c Then open = r
        Next
        If open IsNot Nothing Then s.Add(Tuple.Create(open, Clock()))
        Return s
    End Function

    ''' <summary>The interval sample times of a session (at most 2000).</summary>
    Private Function Samples(ByVal s As Tuple(Of Rec, Date)) As List(Of Date)
        Dim l As New List(Of Date)
        Dim t As Date = s.Item1.Time.AddSeconds(s.Item1.A)
        While t <= s.Item2 And l.Count < 2000
            l.Add(t)
            t = t.AddSeconds(s.Item1.A)
        End While
        Return l
    End Function

    ''' <summary>The events (alarm, failure, calibration) of a session's first four slots or the unit.</summary>
    Private Function Events(ByVal s As Tuple(Of Rec, Date)) As List(Of Rec)
        Return m_Log.FindAll(Function(r) "AFC".IndexOf(r.Kind) >= 0 AndAlso r.Slot < 4 AndAlso r.Time >= s.Item1.Time AndAlso r.Time <= s.Item2)
    End Function

    Private Function ValueAt(ByVal t As Date) As Single()
        Dim v() As Single = Nothing
        For Each r As Rec In m_Log
            If r.Kind = "V"c AndAlso (v Is Nothing OrElse r.Time <= t) Then v = r.Vals
        Next
        Return v
    End Function

    Private Function Vals4(ByVal v() As Single) As String
        Dim s As String = ""
        For k As Integer = 0 To 3
            s &= If(Name(k) = "", "*****", F5(v(k), k))
        Next
        Return s
    End Function

    ''' <summary>Sensor scale record (AC or BC): a 13-character block per slot.</summary>
    Private Function Scales(ByVal code As String) As String
        Dim s As String = "00" & code
        For k As Integer = 0 To 3
            s &= Name(k).PadRight(3).Substring(0, 3) & m_Gas(k).Substring(4, 10)
        Next
        Return s
    End Function

    Private Function Ids() As String
        Return m_P("XZ").PadRight(10).Substring(0, 10) & m_P("XS").PadRight(10).Substring(0, 10)
    End Function

    Private Function Serial12() As String
        Return m_P("IN").PadRight(12).Substring(0, 12)
    End Function

    ''' <summary>The alarm trends kept: one per first-alarm onset, the newest 9.</summary>
    Private Function Alarms() As List(Of Rec)
        Dim a As List(Of Rec) = m_Log.FindAll(Function(r) r.Kind = "A"c AndAlso r.Id = 1)
        Return a.GetRange(Math.Max(0, a.Count - 9), Math.Min(9, a.Count))
    End Function

    Private Function Records(ByVal cmd As String, ByVal data As String) As List(Of String)
        Dim l As New List(Of String)
        Select Case cmd
            Case "DR"
                For Each s As Tuple(Of Rec, Date) In Sessions()
                    Dim ts As List(Of Date) = Samples(s)
                    Dim vs As List(Of Single()) = ts.ConvertAll(AddressOf ValueAt)
                    Dim ev As List(Of Rec) = Events(s)
                    l.Add("00AA" & Ids())
                    l.Add("00AB" & Serial12() & m_P("XL"))
                    l.Add("00AD" & Stamp(s.Item1.Time) & CInt(s.Item1.A).ToString("0000"))
                    l.Add(Scales("AC"))
                    For k As Integer = 0 To 3
                        If Name(k) = "" Then Continue For
                        Dim x() As String = Summary(ts, vs, k)
                        If k = 1 Then
                            l.Add("00AF" & x(0) & x(3) & x(4))
                            l.Add("00AG" & x(0) & x(1) & x(2))
                        Else
                            l.Add("00A" & "EXHI".Chars(k) & x(0) & x(1) & x(2))
                        End If
                    Next
                    Dim e As Integer = 0
                    For j As Integer = 0 To ts.Count
                        Dim flags As String = "00"
                        While e < ev.Count AndAlso (j = ts.Count OrElse ev(e).Time < ts(j))
                            Dim r As Rec = ev(e)
                            Dim off As Integer = Math.Max(0, CInt((r.Time - s.Item1.Time).TotalSeconds - s.Item1.A * j))
                            If r.Kind = "C"c Then
                                l.Add("00A" & (r.Slot + 1) & "06      " & F5(r.A, r.Slot) & If(r.Id = 1, F5(r.B, r.Slot), " FAIL") & off.ToString("0000"))
                                flags = "11"
                            Else
                                l.Add("00A" & (r.Slot + 1) & r.Id.ToString("00") & Space(16) & off.ToString("0000"))
                                flags = "1" & flags.Substring(1)
                            End If
                            e += 1
                        End While
                        If j < ts.Count Then l.Add("00A0" & Vals4(vs(j)) & flags & "0000")
                    Next
                Next
            Case "DJ"
                For Each a As Rec In Alarms()
                    l.Add("00BA" & Ids())
                    l.Add("00BB" & Serial12() & " 0720")
                    l.Add(Scales("BC"))
                    l.Add("00BD" & Stamp(a.Time) & "0005")
                    For j As Integer = -360 To 359
                        Dim t As Date = a.Time.AddSeconds(5 * j)
                        l.Add("00B0" & If(t > Clock(), New String("*"c, 20), Vals4(ValueAt(t))) & "00")
                    Next
                Next
            Case "VE", "TV"
                Dim k As Char = If(cmd = "VE", "C"c, "D"c)
                For Each r As Rec In m_Log.FindAll(Function(x) x.Kind = If(cmd = "VE", "A"c, "F"c))
                    l.Add("00" & k & "B" & Serial12())
                    l.Add("00" & k & "D" & Stamp(r.Time))
                    l.Add("00" & k & If(r.Slot >= 0 And r.Slot < 4, r.Slot + 1, 5) & r.Id.ToString("00"))
                Next
            Case "DO"
                For Each r As Rec In m_Log.FindAll(Function(x) x.Kind = "P"c Or x.Kind = "O"c)
                    l.Add("00PW" & Stamp(r.Time) & If(r.Kind = "P"c, "1111", "0000"))
                Next
            Case "IH"
                Dim i As Integer = CInt(Val(data)) - 1
                For Each r As Rec In m_Log.FindAll(Function(x) x.Kind = "C"c AndAlso x.Slot = i)
                    l.Add("01" & Stamp(r.Time) & F5(r.A, i) & If(r.Id = 1, F5(r.B, i), " FAIL"))
                Next
        End Select
        Return l
    End Function

    ''' <summary>Average, maximum, its time, minimum, its time of slot k over a session's samples.</summary>
    Private Function Summary(ByVal ts As List(Of Date), ByVal vs As List(Of Single()), ByVal k As Integer) As String()
        If ts.Count = 0 Then Return New String() {"*****", "*****", New String("*"c, 12), "*****", New String("*"c, 12)}
        Dim hi As Integer = 0
        Dim lo As Integer = 0
        Dim sum As Single = 0
        For j As Integer = 0 To ts.Count - 1
            sum += vs(j)(k)
            If vs(j)(k) > vs(hi)(k) Then hi = j
            If vs(j)(k) < vs(lo)(k) Then lo = j
        Next
        Return New String() {F5(sum / ts.Count, k), F5(vs(hi)(k), k), Stamp(ts(hi)), F5(vs(lo)(k), k), Stamp(ts(lo))}
    End Function

    ''' <summary>
    ''' A multi-block text log: the first request cuts the records into blocks, each next one
    ''' (data ending in ACK) takes the next block. Each block starts with 15 characters the program
    ''' skips (here the number of blocks left).
    ''' </summary>
    Private Function Blocks(ByVal cmd As String, ByVal data As String, ByRef more As Boolean) As String
        If Not data.EndsWith(StationSim.ACK) Then
            Dim q As New Queue(Of String)
            Dim b As String = ""
            For Each r As String In Records(cmd, data)
                If b.Length + r.Length > 240 Then
                    q.Enqueue(b)
                    b = ""
                End If
                b &= If(b = "", "", ",") & r
            Next
            If b <> "" Then q.Enqueue(b)
            m_Blocks(cmd) = q
        End If
        If Not m_Blocks.ContainsKey(cmd) OrElse m_Blocks(cmd).Count = 0 Then Return StationSim.ACK
        more = m_Blocks(cmd).Count > 1
        Return m_Blocks(cmd).Count.ToString("D15") & m_Blocks(cmd).Dequeue()
    End Function

#End Region

#Region "GX-2009 flash image"

    ''' <summary>
    ''' EP: 256 bytes of the flash image from the offset given, after the offset echo, the bytes'
    ''' checksum, a flag 0 and the count. The image is made anew when offset 0 is asked.
    ''' </summary>
    Private Function Flash(ByVal data As String) As String
        Dim at As Integer = CInt(data)
        If at = 0 OrElse m_Image Is Nothing Then m_Image = Image()
        Dim n As Integer = Math.Max(0, Math.Min(256, m_Image.Length - at))
        Dim sum As Integer = 0
        Dim s As New System.Text.StringBuilder
        For i As Integer = at To at + n - 1
            sum += m_Image(i)
            s.Append(ChrW(m_Image(i)))
        Next
        Return data & "," & ((-sum) And &HFF).ToString("X2") & "0" & n.ToString("000") & "," & s.ToString
    End Function

    Private Shared Function BE(ByVal v As Integer) As Byte()
        Return New Byte() {CByte((v >> 8) And &HFF), CByte(v And &HFF)}
    End Function

    Private Shared Function D6(ByVal t As Date) As Byte()
        Return New Byte() {CByte(t.Year Mod 100), CByte(t.Month), CByte(t.Day), CByte(t.Hour), CByte(t.Minute), CByte(t.Second)}
    End Function

    ''' <summary>A value of slot k in the image: times 10^decimals, FF FF where not set.</summary>
    Private Function Raw(ByVal v As Single, ByVal k As Integer) As Byte()
        Return If(Single.IsNaN(v), New Byte() {&HFF, &HFF}, BE(CInt(v * 10 ^ Dec(k))))
    End Function

    Private Shared Function Ascii(ByVal s As String, ByVal n As Integer) As Byte()
        Dim b(n - 1) As Byte
        For i As Integer = 0 To Math.Min(n, s.Length) - 1
            b(i) = CByte(AscW(s(i)) And &HFF)
        Next
        Return b
    End Function

    ''' <summary>
    ''' A log header: EE EE, number, type 0, user, station, serial, interval, a block per sensor
    ''' (name, full scale, digit, decimals and unit, alarm values), then the date and lunch flag.
    ''' </summary>
    Private Function Header(ByVal no As Integer, ByVal t As Date, ByVal iv As Integer) As List(Of Byte)
        Dim h As New List(Of Byte)(New Byte() {&HEE, &HEE})
        h.AddRange(BE(no))
        h.Add(0)
        h.AddRange(Ascii(m_P("XZ"), 16))
        h.AddRange(Ascii(m_P("XS"), 16))
        h.Add(0)
        h.AddRange(Ascii(m_P("IN"), 20))
        h.AddRange(BE(iv))
        For k As Integer = 0 To 3
            If Name(k) = "" Then Continue For
            h.Add(CByte(2 + k))
            h.AddRange(Ascii(Name(k), 10))
            h.AddRange(Raw(FS(k), k))
            h.AddRange(Raw(Num(m_Gas(k).Substring(9, 5)), k))
            h.Add(CByte(Dec(k) Or Math.Max(0, Array.IndexOf(New String() {"vol%", "%lel", "ppm", "ppb"}, m_Gas(k).Substring(14).Trim.ToLower)) << 4))
            For Each c As String In New String() {"A1", "A2", "AS", "AW", "AW"}
                h.AddRange(Raw(Limit(c, k), k))
            Next
        Next
        h.Add(9)
        h.AddRange(D6(t))
        h.Add(CByte(Val(m_P("XL"))))
        Return h
    End Function

    Private Shared Function Cat(ByVal ParamArray parts As Byte()()) As Byte()
        Dim l As New List(Of Byte)
        For Each b As Byte() In parts
            l.AddRange(b)
        Next
        Return l.ToArray
    End Function

    Private Shared Sub Put(ByVal img() As Byte, ByVal at As Integer, ByVal b As IEnumerable(Of Byte))
        For Each x As Byte In b
            img(at) = x
            at += 1
        Next
    End Sub

    ''' <summary>
    ''' Event pages (alarm, failure, calibration/bump areas): one 256-byte page per time, a header
    ''' then two bytes per record, the newest 256 pages.
    ''' </summary>
    Private Sub Pages(ByVal img() As Byte, ByVal at As Integer, ByVal recs As List(Of Rec), ByVal entry As Func(Of Rec, Byte()))
        Dim pages As New List(Of List(Of Byte))
        For i As Integer = 0 To recs.Count - 1
            If i = 0 OrElse recs(i).Time <> recs(i - 1).Time Then
                pages.Add(Header(pages.Count Mod 256, recs(i).Time, Interval()))
                pages(pages.Count - 1).AddRange(New Byte() {0, 0})
            End If
            pages(pages.Count - 1).AddRange(entry(recs(i)))
        Next
        For k As Integer = Math.Max(0, pages.Count - 256) To pages.Count - 1
            Put(img, at, pages(k))
            at += &H100
        Next
    End Sub

    Private Function Image() As Byte()
        Dim img(&H7FFFF) As Byte
        For i As Integer = 0 To img.Length - 1
            img(i) = &HFF
        Next
        ' Power on/off pages: number, date, 1 for on.
        Dim pw As List(Of Rec) = m_Log.FindAll(Function(x) x.Kind = "P"c Or x.Kind = "O"c)
        For k As Integer = 0 To Math.Min(256, pw.Count) - 1
            Dim r As Rec = pw(pw.Count - Math.Min(256, pw.Count) + k)
            Put(img, k * &H100, BE(k + 1))
            Put(img, k * &H100 + 2, D6(r.Time))
            img(k * &H100 + 8) = CByte(If(r.Kind = "P"c, 1, 0))
        Next
        ' Alarm trends: header, then from +180h 720 records of 16 bytes, 5 s apart around the onset.
        Dim al As List(Of Rec) = Alarms()
        For k As Integer = 0 To al.Count - 1
            Dim at As Integer = &H10000 + k * &H3000
            Put(img, at, Header(k, al(k).Time, 5))
            For j As Integer = 0 To 719
                Dim t As Date = al(k).Time.AddSeconds(5 * (j - 360))
                Dim rec As New List(Of Byte)(New Byte() {0, 4})
                For s As Integer = 0 To 3
                    rec.AddRange(Raw(If(t > Clock() OrElse Name(s) = "", Single.NaN, ValueAt(t)(s)), s))
                Next
                Put(img, at + &H180 + j * 16, rec)
            Next
        Next
        IntervalLog(img)
        Pages(img, &H50000, m_Log.FindAll(Function(x) x.Kind = "A"c), Function(r) New Byte() {CByte(&H70 + r.Slot), CByte(r.Id)})
        Pages(img, &H60000, m_Log.FindAll(Function(x) x.Kind = "F"c), Function(r) New Byte() {CByte(If(r.Slot < 4, &H70 + r.Slot, &H7F)), CByte(r.Id)})
        Pages(img, &H70000, m_Log.FindAll(Function(x) x.Kind = "C"c Or x.Kind = "B"c), _
              Function(r) If(r.Kind = "C"c, _
                  Cat({CByte(&H60 + r.Slot)}, Raw(r.A, r.Slot), If(r.Id = 1, Raw(r.B, r.Slot), New Byte() {&HFE, &HFE})), _
                  Cat({CByte(&H70 + r.Slot)}, Raw(r.A, r.Slot), Raw(r.B, r.Slot), {CByte(r.Id)})))
        Return img
    End Function

    ''' <summary>
    ''' Interval trends from 40000h, each session from a sector start: header, EE EE and 4-byte
    ''' entries (a value per slot and sample, or an event), then a trailer with average, maximum and
    ''' minimum per slot and the end date. Entries and trailer do not cross a sector end. The newest
    ''' sessions that fit are kept.
    ''' </summary>
    Private Sub IntervalLog(ByVal img() As Byte)
        Dim parts As New List(Of Tuple(Of List(Of Byte), List(Of Byte()), List(Of Byte)))
        Dim sectors As Integer = 0
        Dim ss As List(Of Tuple(Of Rec, Date)) = Sessions()
        For n As Integer = ss.Count - 1 To 0 Step -1
            Dim s As Tuple(Of Rec, Date) = ss(n)
            Dim ts As List(Of Date) = Samples(s)
            Dim vs As List(Of Single()) = ts.ConvertAll(AddressOf ValueAt)
            Dim ev As List(Of Rec) = Events(s)
            Dim en As New List(Of Byte())
            Dim e As Integer = 0
            For j As Integer = 0 To ts.Count
                While e < ev.Count AndAlso (j = ts.Count OrElse ev(e).Time < ts(j))
                    Dim r As Rec = ev(e)
                    Dim off As Integer = Math.Max(0, CInt((r.Time - s.Item1.Time).TotalSeconds - s.Item1.A * j))
                    en.Add(Cat(BE(off), {CByte(&H80 + If(r.Slot < 0, 15, r.Slot)), CByte(If(r.Kind = "C"c, 6, r.Id))}))
                    e += 1
                End While
                For k As Integer = 0 To 3
                    If j < ts.Count AndAlso Name(k) <> "" Then en.Add(Cat(Raw(vs(j)(k), k), {CByte(&H10 + k), CByte(1)}))
                Next
            Next
            Dim tr As New List(Of Byte)(New Byte() {&HEE, &HEE, 0, 0})
            For k As Integer = 0 To 3
                If Name(k) = "" Then Continue For
                tr.Add(CByte(&H20 + k))
                If ts.Count = 0 Then
                    tr.AddRange(New Byte() {&HFF, &HFF, &HFF, &HFF, &HDD, &HDD, &HDD, &HDD, &HDD, &HDD, &HFF, &HFF, &HDD, &HDD, &HDD, &HDD, &HDD, &HDD})
                Else
                    Dim x() As String = Summary(ts, vs, k)
                    tr.AddRange(Cat(Raw(Num(x(0)), k), Raw(Num(x(1)), k), D6(Date.ParseExact(x(2), "yyMMddHHmmss", Inv))))
                    tr.AddRange(Cat(Raw(Num(x(3)), k), D6(Date.ParseExact(x(4), "yyMMddHHmmss", Inv))))
                End If
            Next
            tr.Add(&H26)
            tr.AddRange(D6(s.Item2))
            sectors += 2 + en.Count \ 60
            If sectors > 250 Then Exit For
            parts.Insert(0, Tuple.Create(Header(0, s.Item1.Time, CInt(s.Item1.A)), en, tr))
        Next
        Dim p As Integer = &H40000
        For no As Integer = 0 To parts.Count - 1
            Dim h As List(Of Byte) = parts(no).Item1
            h(2) = BE(no)(0)
            h(3) = BE(no)(1)
            Put(img, p, h)
            Dim q As Integer = p + h.Count
            If parts(no).Item2.Count > 0 Then
                Put(img, q, New Byte() {&HEE, &HEE})
                q += 2
            End If
            For Each x As Byte() In parts(no).Item2
                If (q And &HFF) + 4 > 256 Then q = (q Or &HFF) + 1
                Put(img, q, x)
                q += 4
            Next
            Dim tr As List(Of Byte) = parts(no).Item3
            If (q And &HFF) + tr.Count > 256 Then q = (q Or &HFF) + 1
            tr(2) = h(2)
            tr(3) = h(3)
            Put(img, q, tr)
            p = ((q + tr.Count - 1) Or &HFF) + 1
        Next
    End Sub

#End Region

End Class
