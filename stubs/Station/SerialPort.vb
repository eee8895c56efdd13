' Stand-in for System.IO.Ports.SerialPort, built off Windows (constant STUBS) where no station can be
' attached: it has only the members BaseCommunication calls, and its other end is the simulated
' station of StationSim.vb. Each frame written is answered at once into the input buffer (or not at
' all, where a real station would stay silent). Parity and StopBits stay the framework's own.
Namespace Global.System.IO.Ports

    Public Class SerialPort

        Private ReadOnly m_Fits As Boolean
        Private ReadOnly m_In As New List(Of Byte)
        Private m_Open As Boolean

        Public Sub New(ByVal portName As String, ByVal baudRate As Integer, ByVal parity As Parity, _
                       ByVal dataBits As Integer, ByVal stopBits As StopBits)
            ' The station talks at 115200 baud, 8 data bits, even parity, one stop bit only.
            m_Fits = baudRate = 115200 And parity = Parity.Even And dataBits = 8 And stopBits = StopBits.One
        End Sub

        Public Property DtrEnable As Boolean
        Public Property RtsEnable As Boolean

        Public Sub Open()
            m_Open = True
        End Sub

        Public Sub Close()
            m_Open = False
        End Sub

        Public Sub DiscardInBuffer()
            SyncLock m_In
                m_In.Clear()
            End SyncLock
        End Sub

        Public Sub DiscardOutBuffer()
        End Sub

        Public Sub Write(ByVal text As String)
            If Not m_Open Then Throw New InvalidOperationException("The port is closed.")
            If Not m_Fits Then Return
            Dim reply As String = Global.CalibrationStation.StationSim.Station.Process(text)
            If reply Is Nothing Then Return
            SyncLock m_In
                For Each c As Char In reply
                    m_In.Add(CByte(AscW(c) And &HFF))
                Next
            End SyncLock
        End Sub

        Public ReadOnly Property BytesToRead As Integer
            Get
                If Not m_Open Then Throw New InvalidOperationException("The port is closed.")
                Return m_In.Count
            End Get
        End Property

        ''' <summary>
        ''' Reads what has arrived as ASCII, as the real port does: a byte above &amp;H7F reads as "?".
        ''' </summary>
        Public Function ReadExisting() As String
            Dim b(BytesToRead - 1) As Byte
            Read(b, 0, b.Length)
            Return Global.System.Text.Encoding.ASCII.GetString(b)
        End Function

        Public Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            SyncLock m_In
                count = Math.Min(count, m_In.Count)
                m_In.CopyTo(0, buffer, offset, count)
                m_In.RemoveRange(0, count)
            End SyncLock
            Return count
        End Function

    End Class

End Namespace
