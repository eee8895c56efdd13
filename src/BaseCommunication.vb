' Sends one command to a calibration-station device over a serial port and waits for its reply.
' Each SendCommand overload builds a new SerialPort from the stored settings, opens it through
' SerialOpen, clears its buffers, writes the command, polls every 10 ms for a terminator or the
' timeout, then closes the port. Both overloads lock on the class type, so exchanges from every
' instance and subclass run one at a time. The text overload returns the reply as a string; the
' byte overload copies raw bytes into an array the caller supplies. CalculateSum builds checksums,
' ReplaceEscStr makes control characters readable in logs, and the nested structures hold
' per-command response values.
Imports System
Imports System.Diagnostics
Imports System.Threading
Imports System.Linq
Imports System.IO

Imports CalibrationStation.General


''' <summary>
''' MustInherit, so only derived classes are created; the control characters and the timeout and
''' retry fields are Protected so derived classes can use them.
''' </summary>
Public MustInherit Class BaseCommunication

    'ASCII制御コード
    Protected Const STX As Char = Chr(&H2S)
    Protected Const ETX As Char = Chr(&H3S)
    ''' <summary>
    ''' When a command ends with ETB, the text SendCommand also accepts EOT or CR as the end of the
    ''' reply.
    ''' </summary>
    Protected Const ETB As Char = Chr(&H17S)
    Protected Const EOT As Char = Chr(&H4S)
    Protected Const ACK As Char = Chr(&H6S)
    Protected Const NAK As Char = Chr(&H15S)
    Protected Const CR As Char = Chr(&HDS)
    Protected Const SUBS As Char = Chr(&H1AS)
    Protected Const COMMA As Char = Chr(&H2CS)

    ''' <summary>
    ''' Result codes of one command exchange (MakeCmdStrAndSendCmdStr, SendCommand).
    ''' </summary>
    Public Enum EnumErrorCode
        ''' <summary>
        ''' Within this class, SendCommand returns ERROR_SUCCESS, ERROR_TIMEOUT, or the Err.Number
        ''' of a caught exception. That number need not match any member here.
        ''' </summary>
        ERROR_SUCCESS = 0
        ERROR_TIMEOUT = -1
        ERROR_CHECKSUM = -2
        ERROR_NAK = -3
        ERROR_HEADER = -4
        ERROR_RESPONSE = -5
        ERROR_FAIL = -9
    End Enum

    'シリアル通信用変数
    Private m_Serial As System.IO.Ports.SerialPort
    ''' <summary>
    ''' These are defaults until the properties are set. They are read only when SendCommand builds
    ''' its port, so a change takes effect on the next exchange.
    ''' </summary>
    Private m_PortName As String = "COM1"
    Private m_BaudRate As Integer = 115200
    Private m_Parity As String = "Even"
    Private m_DataBits As Integer = 8
    Private m_StopBits As String = "One"
    ''' <summary>
    ''' Reply deadline in seconds, added to Now right after the write. It is stored as Single, but
    ''' the CommTimeOut property reads and writes it as Int16.
    ''' </summary>
    Protected m_CommTimeOut As Single = 10
    Protected m_CommMaxRetry As Int16 = 10

    Public Property PortName() As String
        Get
            Return m_PortName
        End Get
        Set(ByVal value As String)
            m_PortName = value
        End Set
    End Property

    Public Property DataBits() As Integer
        Get
            Return m_DataBits
        End Get
        Set(ByVal value As Integer)
            m_DataBits = value
        End Set
    End Property

    Public Property BaudRate() As Integer
        Get
            Return m_BaudRate
        End Get
        Set(ByVal value As Integer)
            m_BaudRate = value
        End Set
    End Property

    Public Property Parity() As String
        Get
            Return m_Parity
        End Get
        Set(ByVal value As String)
            m_Parity = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the parity text, case-insensitively, to the numeric values of System.IO.Ports.Parity
    ''' (None 0, Odd 1, Even 2, Mark 3, Space 4). Any other text falls through to the Integer
    ''' default 0, which is Parity.None.
    ''' </summary>
    Private ReadOnly Property ParityN() As Integer
        Get
            Select Case m_Parity.ToUpper
                Case "NONE"
                    Return 0

                Case "ODD"
                    Return 1

                Case "EVEN"
                    Return 2

                Case "MARK"
                    Return 3

                Case "SPACE"
                    Return 4

            End Select
        End Get
    End Property


    Public Property StopBits() As String
        Get
            Return m_StopBits
        End Get
        Set(ByVal value As String)
            m_StopBits = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the stop-bit text, case-insensitively, to System.IO.Ports.StopBits values (None 0, One
    ''' 1, Two 2, OnePointFive 3). Unrecognised text yields the Integer default 0, the same as
    ''' "NONE".
    ''' </summary>
    Public ReadOnly Property StopBitsN() As Integer
        Get
            Select Case m_StopBits.ToUpper
                Case "NONE"
                    Return 0

                Case "ONE"
                    Return 1

                Case "TWO"
                    Return 2

                Case "ONEPOINTFIVE"
                    Return 3

            End Select
        End Get
    End Property

    Public Property CommTimeOut() As Int16
        Get
            ' CShort rounds the stored Single to the nearest whole number of seconds when read.
            Return CShort(m_CommTimeOut)
        End Get
        Set(ByVal value As Int16)
            m_CommTimeOut = value
        End Set
    End Property

    Public Property CommMaxRetry() As Int16
        Get
            Return m_CommMaxRetry
        End Get
        Set(ByVal value As Int16)
            m_CommMaxRetry = value
        End Set
    End Property

    ''' <summary>
    ''' Two-digit hex checksum: the sum of all character codes, negated and reduced to its low byte.
    ''' Adding it to the sum therefore gives a multiple of 256. An empty string gives "00".
    ''' </summary>
    Public Function CalculateSum(ByVal calStr As String) As String

        Dim i, strLen, ans As Integer

        ans = 0
        strLen = calStr.Length
        For i = 1 To strLen

            ans += Asc(calStr.Substring(i - 1, 1))

        Next
        ' Hex of a negative Integer gives its 32-bit two's-complement form, and Right keeps the
        ' low byte. Example: "AB" sums to 65+66=131, Hex(-131) is "FFFFFF7D", and the result is
        ' "7D". PadLeft matters only when the sum is 0, since Hex(0) is "0".
        CalculateSum = Microsoft.VisualBasic.Right( _
                              Microsoft.VisualBasic.Hex(-ans), 2).PadLeft(2, "0"c)

    End Function

    Public Function SendCommand(ByVal cmdStr As String, ByRef retStr As String) As Integer

        ' Locking on the Type object serialises every exchange in the process, across all
        ' instances and subclasses, because each one opens the same kind of port.
        SyncLock GetType(BaseCommunication)
            Try

                Dim endFlg As String
                Dim isRetry As Boolean = True
                Dim sTimeout As DateTime

                ' A new port is created on every call and closed in Finally, so the settings can
                ' change between calls and no port stays open between exchanges.
                m_Serial = New System.IO.Ports.SerialPort(m_PortName, _
                                                          m_BaudRate, _
                                                          CType(ParityN, System.IO.Ports.Parity), _
                                                          m_DataBits, _
                                                          CType(StopBitsN, System.IO.Ports.StopBits))

                ' SerialOpen logs and swallows open failures. With a closed port, the Discard call
                ' below throws, and that exception is caught and reported through Err.Number.
                SerialOpen()

                ' Discarding leftover bytes stops an earlier, late reply from being taken as part
                ' of this one.
                m_Serial.DiscardOutBuffer()
                m_Serial.DiscardInBuffer()

                ' The command's own last character sets which terminator ends the reply.
                endFlg = Right(cmdStr, 1)

                'LOG
                If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then
                    ' The file name takes the date in yyyyMMdd form: the first 10 characters of
                    ' the sortable "s" format, with the dashes removed.
                    Dim writepath As String = Application.StartupPath & _
                                              "\log\CStationCommand" & _
                                             Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"
                    Dim fs1 As New FileStream(writepath, FileMode.Append)
                    Dim sw1 As New StreamWriter(fs1, System.Text.Encoding.Default)
                    sw1.WriteLine(Format(Now(), "HH:mm:ss.ff") & " > " & ReplaceEscStr(cmdStr))
                    sw1.Close()
                    sw1 = Nothing
                    fs1 = Nothing
                End If

                m_Serial.Write(cmdStr)
                ' Stores a moment 25 seconds after this send in the shared g_LastSendTime.
                g_LastSendTime = Now.AddSeconds(25)

                sTimeout = Now.AddSeconds(m_CommTimeOut)
                retStr = ""

                ' The terminator is checked before each read. On the first pass retStr is empty,
                ' so at least one 10 ms sleep and read happen before the loop can exit.
                Do While Now < sTimeout

                    ' An ETB-terminated command accepts ETB, EOT or CR at the end of what has
                    ' arrived so far. Any other command needs exactly its own last character.
                    If endFlg = ETB Then

                        If Right(retStr, 1) = endFlg _
                        Or Right(retStr, 1) = EOT _
                        Or Right(retStr, 1) = CR Then

                            isRetry = False
                            Exit Do

                        End If

                    Else

                        If Right(retStr, 1) = endFlg Then

                            isRetry = False
                            Exit Do
                        End If

                    End If

                    ' The 10 ms pause lets bytes build up between polls. ReadExisting appends
                    ' whatever text is buffered.
                    Thread.Sleep(10)
                    If m_Serial.BytesToRead > 0 Then retStr += m_Serial.ReadExisting

                Loop

                ' A timeout returns -1 (ERROR_TIMEOUT) with any partial reply left in retStr.
                ' Finally still closes the port.
                If isRetry Then
                    Return -1
                End If

                'LOG
                If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then
                    Dim writepath As String = Application.StartupPath & _
                                              "\log\CStationCommand" & _
                                             Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"
                    Dim fs2 As New FileStream(writepath, FileMode.Append)
                    Dim sw2 As New StreamWriter(fs2, System.Text.Encoding.Default)
                    sw2.WriteLine(Format(Now(), "HH:mm:ss.ff") & " < " & ReplaceEscStr(retStr))
                    sw2.Close()
                    sw2 = Nothing
                    fs2 = Nothing
                End If

                ' CR is turned into EOT, so callers see one end marker whichever terminator the
                ' device sent.
                retStr = retStr.Replace(CR, EOT)

                SendCommand = 0

            Catch ex As System.Threading.ThreadAbortException

                ' A thread abort is reported as 0, the same as success.
                SendCommand = 0

            Catch ex As Exception

                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, cmdStr)

                ' Inside a Catch, Err reflects the caught exception, so a non-zero code other than
                ' the enum members can be returned.
                SendCommand = Err.Number

            Finally
                m_Serial.Close()

            End Try

        End SyncLock

    End Function

    ''' <summary>
    ''' Binary variant. The caller must pass retBin already sized for the whole reply; bytes are
    ''' written from index 0 onward. Overrunning it throws IndexOutOfRangeException, which is caught
    ''' and returned as Err.Number.
    ''' </summary>
    Public Function SendCommand(ByVal cmdStr As String, ByRef retBin() As Byte) As Integer

        SyncLock GetType(BaseCommunication)

            Try

                Dim i As Integer
                Dim endFlg As String
                Dim isRetry As Boolean = True
                Dim sTimeout As DateTime
                Dim tempRet() As Byte
                Dim sum As String
                Dim readByte As Integer
                Dim isLastEtb As Boolean

                m_Serial = New System.IO.Ports.SerialPort(m_PortName, _
                                                          m_BaudRate, _
                                                          CType(ParityN, System.IO.Ports.Parity), _
                                                          m_DataBits, _
                                                          CType(StopBitsN, System.IO.Ports.StopBits))

                SerialOpen()

                m_Serial.DiscardOutBuffer()
                m_Serial.DiscardInBuffer()

                endFlg = Right(cmdStr, 1)

                'LOG
                If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then
                    Dim writepath As String = Application.StartupPath & _
                                              "\log\CStationCommand" & _
                                             Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"
                    Dim fs As New FileStream(writepath, FileMode.Append)
                    Dim sw As New StreamWriter(fs, System.Text.Encoding.Default)
                    sw.WriteLine(Format(Now(), "HH:mm:ss.ff") & " > " & ReplaceEscStr(cmdStr))
                    sw.Close()
                    sw = Nothing
                    fs = Nothing
                End If

                m_Serial.Write(cmdStr)
                g_LastSendTime = Now.AddSeconds(25)

                readByte = 0
                isLastEtb = False

                ' This raw hex trace is written on every call, whatever the log mode. It goes to
                ' the same daily file as the DEBUG entries.
                Dim writepath2 As String = Application.StartupPath & _
                                          "\log\CStationCommand" & _
                                         Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"
                Dim fs3 As New FileStream(writepath2, FileMode.Append)
                Dim sw3 As New StreamWriter(fs3, System.Text.Encoding.Default)
                Try


                sTimeout = Now.AddSeconds(m_CommTimeOut)
                Do While Now < sTimeout
                    Thread.Sleep(10)
                    ' Reads exactly the byte count reported as buffered, so each chunk fills
                    ' tempRet completely.
                    i = m_Serial.BytesToRead
                    If i > 0 Then

                        tempRet = New Byte(i - 1) {}
                        m_Serial.Read(tempRet, 0, i)
                        sum = ""
                        For intLp As Integer = 0 To tempRet.GetUpperBound(0)
                            ' Each chunk is appended at readByte, the running total, so the pieces
                            ' join in arrival order.
                            retBin(readByte + intLp) = tempRet(intLp)
                            ' Each byte is logged as two hex digits in brackets, e.g. 0x04 becomes
                            ' "[04]".
                            sum += "[" & Hex(tempRet(intLp)).PadLeft(2, "0"c) & "]"
                        Next
                        sw3.WriteLine(sum)
                        readByte += tempRet.GetLength(0)

                        ' Only the last byte received is tested, and the accepted terminators are
                        ' EOT (0x04), CR (0x0D) or ETB (0x17), whatever the command ended with. No
                        ' CR-to-EOT conversion happens in this overload.
                        If retBin(readByte - 1) = &H4 Or retBin(readByte - 1) = &HD Or retBin(readByte - 1) = &H17 Then

                            isRetry = False
                            Exit Do
                        End If

                    End If
                Loop
                Finally
                    ' The inner Finally closes the trace writer on a timeout and also when copying
                    ' into retBin throws.
                    sw3.Close()
                End Try
                sw3 = Nothing
                fs3 = Nothing

                ' A timeout returns -1 and leaves whatever bytes arrived in retBin.
                If isRetry Then
                    Debug.WriteLine("time out")
                    Return -1
                End If

                'LOG
                If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then
                    Dim writepath As String = Application.StartupPath & _
                                              "\log\CStationCommand" & _
                                             Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"
                    Dim fs2 As New FileStream(writepath, FileMode.Append)
                    Dim sw2 As New StreamWriter(fs2, System.Text.Encoding.Default)

                    sum = Format(Now(), "HH:mm:ss.ff") & " < "

                    ' Only a marker is logged here; the bytes themselves went to the hex trace
                    ' above.
                    sum += " (binary) "

                    sw2.WriteLine(sum)
                    sw2.Close()
                    sw2 = Nothing
                    fs2 = Nothing
                End If

                SendCommand = 0

            Catch ex As System.Threading.ThreadAbortException

                SendCommand = 0

            Catch ex As Exception

                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                SendCommand = Err.Number

            Finally
                m_Serial.Close()

            End Try

        End SyncLock

    End Function

    ''' <summary>
    ''' Opens the port, then raises DTR and RTS. Any failure is logged at RELEASE level and not
    ''' rethrown, so the caller finds out only when its next port call fails.
    ''' </summary>
    Private Sub SerialOpen()

        Try

            m_Serial.Open()
            m_Serial.DtrEnable = True
            m_Serial.RtsEnable = True

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)

        End Try

    End Sub

    ''' <summary>
    ''' Replaces control characters with bracketed names for log output. CR and comma are left as
    ''' they are.
    ''' </summary>
    Public Function ReplaceEscStr(ByVal buf As String) As String

        buf = buf.Replace(STX, "[STX]")
        buf = buf.Replace(ETX, "[ETX]")
        buf = buf.Replace(ETB, "[ETB]")
        buf = buf.Replace(EOT, "[EOT]")
        buf = buf.Replace(ACK, "[ACK]")
        buf = buf.Replace(NAK, "[NAK]")
        buf = buf.Replace(SUBS, "[SUB]")

        Return buf
    End Function


    'コマンド１（センサー状態確認）用レスポンス構造体
    Structure StructureCommandResponse1

        Structure StructureRead
            ''' <summary>
            ''' Array members of these structures start as Nothing and must be allocated before use.
            ''' </summary>
            Dim SensorValue() As Integer
        End Structure

        Structure StructureWrite
            Dim SensorIsOK() As Boolean
        End Structure

        Dim Read As StructureRead
        Dim Write As StructureWrite

    End Structure

    'コマンド１０（ADC値）用レスポンス構造体
    Structure StructureCommandResponse10

        Structure StructureRead
            Dim Ch0 As Integer
            Dim Ch1 As Integer
            Dim Ch2 As Integer
            Dim Ch3 As Integer
            Dim Ch4 As Integer
            Dim Ch5 As Integer
            Dim Ch6 As Integer
            Dim Ch7 As Integer
        End Structure

        Dim Read As StructureRead

    End Structure

    'コマンド１１（気圧センサー）用レスポンス構造体
    Structure StructureCommandResponse11
        Dim Write As Boolean
    End Structure

    'コマンド１２（気圧値）用レスポンス構造体
    Structure StructureCommandResponse12
        Dim Read As Integer
    End Structure

    'コマンド１３（バルブ）用レスポンス構造体
    Structure StructureCommandResponse13
        Dim Write As Integer
    End Structure

    'コマンド１４（LED）用レスポンス構造体
    Structure StructureCommandResponse14

        Structure StructureWrite
            Dim LED1 As Integer
            Dim LED2 As Integer
        End Structure

        Dim Write As StructureWrite

    End Structure

    'コマンド１５（センサー設定）用レスポンス構造体
    Structure StructureCommandResponse15

        Structure StructureRead
            Dim GasName() As String
            Dim Unit() As String
            Dim FullScale() As Single
            Dim Degit() As Single
        End Structure

        Structure StructureWrite
            Dim GasName() As String
            Dim Unit() As String
            Dim FullScale() As Single
            Dim Degit() As Single
        End Structure

        Dim Read As StructureRead
        ''' <summary>
        ''' Both Read and Write are declared as StructureRead; the nested StructureWrite has the
        ''' same four fields.
        ''' </summary>
        Dim Write As StructureRead

    End Structure

    'コマンド１６（タイムアウト設定）用レスポンス構造体
    Structure StructureCommandResponse16

        Structure StructureRead
            Dim TimeOutA As Int16
            Dim TimeOutB As Int16
        End Structure

        Structure StructureWrite
            Dim TimeOutA As Int16
            Dim TimeOutB As Int16
        End Structure

        ''' <summary>
        ''' Both Read and Write are declared as StructureWrite, whose fields match those of
        ''' StructureRead.
        ''' </summary>
        Dim Read As StructureWrite
        Dim Write As StructureWrite

    End Structure

    'コマンド１７用レスポンス構造体
    Structure StructureCommandResponse17
        Dim Read As Boolean
    End Structure

    'コマンド１８ (バンプ）用レスポンス構造体
    Structure StructureCommandResponse18
        Dim Complete As Boolean
        Dim Ret As Integer
    End Structure

    'コマンド１９ (MFC Cal)用レスポンス構造体
    Structure StructureCommandResponse19

        Structure StructureRead
            Dim Before() As Single
            Dim After() As Single
            Dim CalDate() As Date
        End Structure

        Dim Read As StructureRead

    End Structure

    'コマンド２ (センサー値)用レスポンス構造体
    Structure StructureCommandResponse2

        Structure StructureRead
            Dim SensorValue() As Single
        End Structure

        Structure StructureWrite
            Dim SensorValue() As Single
        End Structure

        Dim Read As StructureRead
        Dim Write As StructureWrite
    End Structure

    'コマンド２０ (パスワード)用レスポンス構造体
    Structure StructureCommandResponse20

        Structure StructureData
            Dim Used As Integer
            Dim Passwd As String
        End Structure

        Dim Read As StructureData
        Dim Write As StructureData
    End Structure

    'コマンド２１ (ポンプ制御)用レスポンス構造体
    Structure StructureCommandResponse21
        Dim Read As Integer
        Dim OptRead As Integer
    End Structure

    'コマンド２２ (バンプテスト)用レスポンス構造体
    Structure StructureCommandResponse22
        Dim BumpTime As Integer
        Dim threshold As Integer
        Dim BumpFailCalTime As Integer
        Dim BumpFailCal As Integer
    End Structure

    'コマンド２３ (バンプテスト実績)用レスポンス構造体
    Structure StructureCommandResponse23

        Structure StructureRead
            Dim Result() As Single
            Dim Concentration() As Single
            Dim BumpDate() As Date
        End Structure

        Dim Read As StructureRead

    End Structure

    'コマンド２４ (テスト実績)用レスポンス構造体
    Structure StructureCommandResponse24

        Structure StructureRead
            Dim judge() As Integer
            Dim result() As Single
            Dim test() As Single
            Dim execDate() As Date
        End Structure

        Dim Read As StructureRead

    End Structure

    'コマンド３ (時計設定)用レスポンス構造体
    Structure StructureCommandResponse3
        Dim Read As String
        Dim Write As String
    End Structure

    'コマンド４ (MFC Flow)用レスポンス構造体
    Structure StructureCommandResponse4
        Dim Read As Integer
        Dim Write As Integer
    End Structure

    'コマンド５用レスポンス構造体
    Structure StructureCommandResponse5
        Dim Read As Boolean
        Dim Write As Boolean
    End Structure

    'コマンド６ (時計)用レスポンス構造体
    Structure StructureCommandResponse6
        Dim Read As DateTime
        Dim Write As DateTime
    End Structure

    'コマンド７ (EXセンサー設定)用レスポンス構造体
    Structure StructureCommandResponse7

        Structure StructureRead
            Dim Sensor() As Boolean
        End Structure

        Structure StructureWrite
            Dim Sensor() As Boolean
        End Structure

        Dim Read As StructureRead
        Dim Write As StructureWrite

    End Structure

    'コマンド８ (MFC値ポート)用レスポンス構造体
    Structure StructureCommandResponse8

        Structure StructureRead
            Dim SensorValue() As Single
        End Structure

        Dim Read As StructureRead
    End Structure

    'コマンド９ (バージョン)用レスポンス構造体
    Structure StructureCommandResponse9
        Dim Read As String
    End Structure

End Class
