' Drives one GX-2003 unit with five sensors on a given cradle channel, building framed ASCII
' commands and reading replies by fixed character positions. Each public read or write method sets
' m_CommTimeOut, picks a two-letter command and a sub command, and calls MakeCmdStrAndSendCmdStr,
' which frames, sends, retries and validates; decoded results go into inherited m_ fields and the
' method returns an error code. Frames share a 10-character header (STX, two-digit address,
' two-digit cradle, command, comma, sub command, comma), so every reply payload is read from index
' 10. MakeCmdStrAndSendCmdStr also updates the shared globals g_LastCradle and g_LastCommand and
' toggles the main form's port signal around each send. Most identifier write methods repeat the
' write until the device echoes the written data.
Partial Public Class DeviceGX2003
    Inherits BaseDevice

    ' Sub commands of a frame: read, write and check (poll of a running operation).
    Private Const WorkIndicator_Read As String = "R"
    Private Const WorkIndicator_Write As String = "W"
    Private Const WorkIndicator_Check As String = "C"

    ''' <summary>
    ''' Sets up a five-sensor model on the given cradle channel with the port taken from global
    ''' settings; m_Sensor is sized from m_SensorCmdCount, giving indices 0 to 4.
    ''' </summary>
    Public Sub New(ByVal cdlChannel As Int16)
        PortName = g_Setting.Port
        m_SensorCount = 5
        m_SensorCmdCount = 5
        m_SensorDataCount = 4
        m_Model = "GX-2003"
        m_CradleChannel = cdlChannel
        ReDim m_Sensor(m_SensorCmdCount - 1)
    End Sub

    '// GX-2003 專用命令, 增加 Sub command C 及 0x1A 應答,
    '// 只提供給 Sub command 為 W 時, 使用在 SZ, S2, XC, UX 指令讀取組態
    Public Function MakeCmdStrAndSendCmdStr(ByVal cmd As String, ByVal subcmd As String, _
                           ByVal data As String, ByVal endStr As String, _
                           ByRef retStr As String, Optional ByVal chkPos As Int16 = 10) As Integer

        '// cmd =[命令字串]
        '// subcmd =sub command
        '// data =資料域
        '// retStr =回覆資料
        '// 設定中繼器
        '// 寫入通訊逾時值
        If m_CradleChannel <> g_LastCradle Then
            ' When the previous command went to another cradle, the cradle timeouts are written
            ' again through the station at address 1 before this frame is built; recording the
            ' channel in g_LastCradle skips that write for later commands to the same cradle.
            g_Stations.ItemFromAddress(1).CradleTimeoutAControlWrite(g_Setting.CradleTimeOutA, g_Setting.CradleTimeOutB)
            g_LastCradle = m_CradleChannel
        End If
        '// Tx
        Dim CmdStr As String = ""
        ' The address is sent in hex and the cradle channel in decimal, each padded to two
        ' characters: address 10 on channel 3 gives "0A" and "03".
        Dim hexAddress As String = Hex(Station.Address).PadLeft(2, "0")
        Dim hexCradle As String = CType(m_CradleChannel, String).PadLeft(2, "0")
        ' The text before data is always 10 characters when cmd is two letters, as every caller
        ' passes, so a reply's first 10 characters can be compared with the frame and its payload
        ' starts at index 10. Example: address 1, channel 2, "SZ" and "R" give STX "0102SZ,R,"
        ' followed by data and ETX.
        CmdStr = STX & hexAddress & hexCradle & cmd & "," & subcmd & "," & data & ETX
        ' The sum covers STX through ETX; ChechSum recomputes it over the same span of a reply.
        CmdStr = CmdStr & CalculateSum(CmdStr) & endStr
        Dim count As Integer = 1
        '// Rx
        Dim RetCode As Integer
        ' Each pass sends once, then either returns or rebuilds the frame and increments count.
        ' The loop ends only by returning: on success, on ERROR_RESPONSE, or once count exceeds
        ' MaxRetry, where the last pass's code is logged and returned. With MaxRetry 3, at most
        ' three passes are made.
        While True
            If count > g_Setting.MaxRetry Then
                Dim tmpStr As String = "Command " & cmd & " "
                Select Case RetCode
                    Case EnumErrorCode.ERROR_TIMEOUT
                        tmpStr &= "Timeout error"
                    Case EnumErrorCode.ERROR_CHECKSUM
                        tmpStr &= "Check sum error"
                    Case EnumErrorCode.ERROR_NAK
                        tmpStr &= "Response error"
                    Case EnumErrorCode.ERROR_HEADER
                        tmpStr &= "Header error"
                    Case Else
                        tmpStr &= "COM error"
                End Select
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, tmpStr)
                Return RetCode
            End If
            '// Print command have running text
            g_MainForm.WriteLogList(2, "#" & hexCradle & " [ " & cmd & " " & subcmd & _
                                            " (" & count & ") ]")

            ' Records the command and sub command of the frame about to be sent in a global.
            g_LastCommand = cmd & "," & subcmd

            '// Set RS232 Port Signal to ON
            g_MainForm.SetPortSignal = True
            ' SendCommand fills retStr; the port signal is set only around the send, for display
            ' on the main form.
            RetCode = SendCommand(CmdStr, retStr)

            '// Set RS232 Port Signal to Off
            g_MainForm.SetPortSignal = False
            If RetCode = EnumErrorCode.ERROR_TIMEOUT Then

                ' After a write to SZ, S2, XC or UX times out, a C frame with the same data polls
                ' the running operation instead of sending the write again at once.
                If subcmd = "W" And (cmd = "SZ" Or cmd = "S2" Or cmd = "XC" Or _
                                     cmd = "UX") Then
                    ' CmdStr is replaced by the C frame, so the header check below compares the
                    ' reply with ",C,"; the original frame is rebuilt at the end of the pass.
                    CmdStr = STX & hexAddress & hexCradle & cmd & ",C," & data & ETX
                    CmdStr = CmdStr & CalculateSum(CmdStr) & endStr
                    g_MainForm.WriteLogList(2, "#" & hexCradle & " [ " & cmd & " C (" & count & ") ]")
                    g_LastCommand = cmd & ",C"
                    '// Set RS232 Port Signal to ON
                    g_MainForm.SetPortSignal = True
                    RetCode = SendCommand(CmdStr, retStr)
                    '// Set RS232 Port Signal to Off
                    g_MainForm.SetPortSignal = False
                    If RetCode = EnumErrorCode.ERROR_TIMEOUT Then
                        Dim tmpStr As String
                        tmpStr = "Command " & cmd & " " & "Timeout error"
                        g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, tmpStr)
                        ' A timed-out poll sets count to MaxRetry; after the increment at the end
                        ' of the pass, the next pass exceeds MaxRetry and returns ERROR_TIMEOUT
                        ' without sending another write.
                        count = g_Setting.MaxRetry
                    Else
                        '// SubCommand C 可能會有 0x1A 的回應
                        If retStr.Substring(chkPos, 1) = SUBS Then
                            ' A SUBS character at chkPos in the poll reply is replaced with ACK in
                            ' place and reported as success right away, without the header and
                            ' checksum checks below.
                            retStr = retStr.Substring(0, chkPos) & ACK & retStr.Substring(chkPos + 1)
                            RetCode = EnumErrorCode.ERROR_SUCCESS
                            Return RetCode
                        Else
                            ' A poll reply without SUBS at chkPos carries -1 into the checks below
                            ' instead of the poll's own code.
                            RetCode = -1
                        End If
                    End If
                Else
                    ' For other commands a timeout is only logged; the pass goes on to the retry
                    ' at the bottom.
                    Dim tmpStr As String
                    tmpStr = "Command " & cmd & " " & "Timeout error"
                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, tmpStr)
                End If

            End If

            ' A reply shorter than 10 characters, not starting with STX, or with a header
            ' different from the frame just sent (address, cradle, command or sub command) counts
            ' as a header error and is retried.
            If RetCode = EnumErrorCode.ERROR_SUCCESS Then
                If retStr.Length < 10 Then
                    RetCode = EnumErrorCode.ERROR_HEADER
                ElseIf retStr.Substring(0, 1) <> STX Then
                    RetCode = EnumErrorCode.ERROR_HEADER
                ElseIf retStr.Substring(0, 10) <> CmdStr.Substring(0, 10) Then
                    RetCode = EnumErrorCode.ERROR_HEADER
                End If
            End If

            '// 檢查 ASCII Check Sum
            If RetCode = EnumErrorCode.ERROR_SUCCESS Then
                ' The checksum is checked only after the header passes, so ChechSum always gets a
                ' reply of at least 10 characters.
                If ChechSum(retStr) = False Then
                    RetCode = EnumErrorCode.ERROR_CHECKSUM
                End If
            End If

            '// 檢查帶有 0x15 or 0x1A 的回應
            If RetCode = EnumErrorCode.ERROR_SUCCESS Then
                ' Both checks look at the same character, so at most one matches: NAK is retried,
                ' while SUBS becomes ERROR_RESPONSE and is returned at once below.
                If retStr.Substring(chkPos, 1) = NAK Then
                    RetCode = EnumErrorCode.ERROR_NAK
                End If
                If retStr.Substring(chkPos, 1) = SUBS Then
                    RetCode = EnumErrorCode.ERROR_RESPONSE
                End If
            End If
            '// 印出失敗理由
            g_MainForm.WriteLogList(2, "#" & hexCradle & " [ " & cmd & " " & subcmd & " (" & count & ") -> " & RetCode & " ]")
            ' Timeout, header, checksum and NAK errors fall through to another pass; only these
            ' two codes end the loop early.
            If RetCode = EnumErrorCode.ERROR_SUCCESS Or RetCode = EnumErrorCode.ERROR_RESPONSE Then
                Return RetCode
            End If

            ' Rebuilding is needed because the poll branch may have replaced CmdStr with the C
            ' frame.
            CmdStr = STX & hexAddress & hexCradle & cmd & "," & subcmd & "," & data & ETX
            CmdStr = CmdStr & CalculateSum(CmdStr) & endStr

            count += 1
        End While

    End Function

    ''' <summary>
    ''' Sums the text from the start through the first ETX (InStr is 1-based, so its result is the
    ''' length up to and including ETX) and compares it with the two characters just before the last
    ''' character. A reply must therefore end with exactly one character after its sum, as in
    ''' "...ETX 4F EOT".
    ''' </summary>
    Private Function ChechSum(ByVal cmdStr As String) As Boolean
        Dim tmpCmdStr, tmpCheckSum As String
        '// 取出 Command String
        tmpCmdStr = cmdStr.Substring(0, InStr(cmdStr, ETX))

        '// 取出 Check Sum
        tmpCheckSum = cmdStr.Substring(cmdStr.Length - 3, 2)
        '// 開始比對
        If CalculateSum(tmpCmdStr) = tmpCheckSum Then
            ChechSum = True
        Else
            ChechSum = False
        End If
    End Function

    ''' <summary>
    ''' Reads zero calibration as five 5-character slots from index 10, each slot's first 4
    ''' characters parsed as hex: slot "01A3" gives 419, and "****" gives -1. A short reply or
    ''' characters that are not hex throw and are returned as ERROR_FAIL.
    ''' </summary>
    Public Overrides Function ZeroCalibrationRead() As Int32
        '// ZeroCalibrationRead
        '// SZ
        ' Refer to GX-2003 communication protocol
        Try
            Dim RetCode, Index As Int32
            Dim cmd, subCmd, data, retStr, tmpStr As String

            ' Sized to SensorCmdCount, giving indices 0 to 4, one per sensor.
            ReDim m_ZeroCalibration.Read.SensorValue(SensorCmdCount - 1)
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SZ"
            subCmd = "R"
            data = ""
            retStr = ""

            RetCode = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, EOT, retStr, 10)
            If RetCode <> EnumErrorCode.ERROR_SUCCESS Then
                Return RetCode
            End If
            For Index = 1 To SensorCmdCount
                ' Sensor 3, for example, is read from index 20 to 23.
                tmpStr = retStr.Substring(10 + (Index - 1) * 5, 4).Trim()
                If tmpStr = "****" Then
                    m_ZeroCalibration.Read.SensorValue(Index - 1) = -1
                Else
                    m_ZeroCalibration.Read.SensorValue(Index - 1) = CType("&H" & tmpStr, Int32)
                End If
            Next

            Return EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            Return EnumErrorCode.ERROR_FAIL
        End Try
    End Function

    ''' <summary>
    ''' Sends SZ with W and no data, one of the commands that MakeCmdStrAndSendCmdStr polls with C
    ''' after a timeout. SensorIsOK is only resized here; ZeroCalibrationCheck fills it.
    ''' </summary>
    Public Overrides Function ZeroCalibrationWrite() As Int32
        '// ZeroCalibrationWrite
        '// SZ
        ' Refer to GX-2003 communication protocol
        Try
            Dim RetCode As Int32
            Dim cmd, subCmd, data, retStr As String

            ReDim m_ZeroCalibration.Write.SensorIsOK(SensorCmdCount - 1)
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SZ"
            subCmd = WorkIndicator_Write
            data = ""
            retStr = ""

            RetCode = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, EOT, retStr, 10)
            If RetCode <> EnumErrorCode.ERROR_SUCCESS Then
                Return RetCode
            End If

            Return EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            Return EnumErrorCode.ERROR_FAIL
        End Try
    End Function

    ''' <summary>
    ''' Sends SZ with C directly, so the poll branch does not apply; the reply carries one flag
    ''' character per sensor from index 10.
    ''' </summary>
    Public Overrides Function ZeroCalibrationCheck() As Int32
        '// ZeroCalibrationCheck
        '// SZ
        ' Refer to GX-2003 communication protocol
        Try
            Dim RetCode, Index As Int32
            Dim cmd, subCmd, data, retStr As String

            ReDim m_ZeroCalibration.Write.SensorIsOK(SensorCmdCount - 1)
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SZ"
            subCmd = WorkIndicator_Check
            data = ""
            retStr = ""

            RetCode = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, EOT, retStr, 10)
            If RetCode <> EnumErrorCode.ERROR_SUCCESS Then
                Return RetCode
            End If
            For Index = 1 To SensorCmdCount
                ' Each flag is negated after OneZero2Bool, so a flag that converts to True marks
                ' the sensor as not OK.
                m_ZeroCalibration.Write.SensorIsOK(Index - 1) = _
                    Not g_ClsStringHandler.OneZero2Bool(retStr.Substring(10 + (Index - 1) * 1, 1))
            Next

            Return EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            Return EnumErrorCode.ERROR_FAIL
        End Try
    End Function

    ''' <summary>
    ''' Reads gas calibration values in the same 5-character hex slots as ZeroCalibrationRead. When
    ''' the payload starts with ACK, no slot is parsed and all values keep the 0 given by ReDim.
    ''' </summary>
    Public Overrides Function GasCalibrationRead() As Int32
        '// GasCalibrationRead
        '// S1
        ' Refer to GX-2003 communication protocol
        Try
            Dim RetCode, Index As Int32
            Dim cmd, subCmd, data, retStr, tmpStr As String
            ReDim m_GasCalibration.Read.SensorValue(SensorCmdCount - 1)

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "S1"
            subCmd = "R"
            data = ""
            retStr = ""

            RetCode = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, EOT, retStr, 10)
            If RetCode <> EnumErrorCode.ERROR_SUCCESS Then
                Return RetCode
            End If
            If retStr.Substring(10, 1) <> ACK Then
                For Index = 1 To SensorCmdCount
                    tmpStr = retStr.Substring(10 + (Index - 1) * 5, 4).Trim()
                    If tmpStr = "****" Then
                        m_GasCalibration.Read.SensorValue(Index - 1) = -1
                    Else
                        m_GasCalibration.Read.SensorValue(Index - 1) = CType("&H" & tmpStr, Int32)
                    End If
                Next
            End If

            Return EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            Return EnumErrorCode.ERROR_FAIL
        End Try
    End Function

    ''' <summary>
    ''' Sends one flag per sensor in sensor order, so isExec needs at least SensorCmdCount entries;
    ''' fewer throw and return ERROR_FAIL. S1 is not in the poll list, so a timeout sends the write
    ''' again directly. Results are negated per sensor as in ZeroCalibrationCheck.
    ''' </summary>
    Public Overrides Function GasCalibrationWrite(ByVal isExec() As Boolean) As Int32
        '// GasCalibrationWrite
        '// S1
        ' Refer to GX-2003 communication protocol
        Try
            Dim RetCode, Index As Int32
            Dim cmd, subCmd, data, retStr As String

            ReDim m_GasCalibration.Write.SensorIsOK(SensorCmdCount - 1)

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "S1"
            subCmd = WorkIndicator_Write

            data = ""
            For Index = 0 To SensorCmdCount - 1
                data &= g_ClsStringHandler.Bool2OneZero(isExec(Index))
            Next

            retStr = ""

            RetCode = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, EOT, retStr, 10)
            If RetCode <> EnumErrorCode.ERROR_SUCCESS Then
                Return RetCode
            End If
            For Index = 1 To SensorCmdCount
                m_GasCalibration.Write.SensorIsOK(Index - 1) = _
                    Not g_ClsStringHandler.OneZero2Bool(retStr.Substring(10 + (Index - 1) * 1, 1))
            Next

            Return EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            Return EnumErrorCode.ERROR_FAIL
        End Try
    End Function

    ''' <summary>
    ''' Reads a 12-character serial number at index 10; a blank field is stored as "*". The value is
    ''' reset to Nothing first, so a failed call leaves it Nothing.
    ''' </summary>
    Public Overrides Function SerialNumberRead() As Int32
        '// SerialNumberRead
        '// IN
        ' Refer to GX-2003 communication protocol
        Try
            Dim RetCode As Int32
            Dim cmd, subCmd, data, retStr As String

            m_SerialNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            cmd = "IN"
            subCmd = WorkIndicator_Read
            data = ""
            retStr = ""

            RetCode = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, EOT, retStr, 10)
            If RetCode <> EnumErrorCode.ERROR_SUCCESS Then
                Return RetCode
            End If

            If retStr.Substring(10, 12).Trim = "" Then
                m_SerialNumber.Read = "*"
            Else
                m_SerialNumber.Read = retStr.Substring(10, 12).Trim
            End If

            Return EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            Return EnumErrorCode.ERROR_FAIL
        End Try
    End Function

    ''' <summary>
    ''' Pads the serial number to 12 characters so the echoed field can be compared directly. Each
    ''' outer pass calls MakeCmdStrAndSendCmdStr, which has its own retries; the write is repeated
    ''' until the reply echoes the data, up to MaxRetry + 1 outer passes, after which ERROR_RESPONSE
    ''' is returned.
    ''' </summary>
    Public Overrides Function SerialNumberWrite(ByVal sno As String) As Int32
        '// SerialNumberWrite
        '// IN
        ' Refer to GX-2003 communication protocol
        Try
            Dim RetCode, count As Int32
            Dim cmd, subCmd, data, retStr As String

            m_SerialNumber.Write = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            cmd = "IN"
            subCmd = WorkIndicator_Write
            data = sno.PadRight(12)
            retStr = ""
            count = 1

            Do
                RetCode = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, EOT, retStr, 10)
                If RetCode <> EnumErrorCode.ERROR_SUCCESS Then
                    Return RetCode
                End If
                If data = retStr.Substring(10, data.Length) Then
                    Exit Do
                End If
                If count > g_Setting.MaxRetry Then
                    Return EnumErrorCode.ERROR_RESPONSE
                End If
                count += 1
            Loop

            ' The stored value is taken from the device's echo, trimmed, not from sno.
            m_SerialNumber.Write = retStr.Substring(10, 12).Trim

            Return EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            Return EnumErrorCode.ERROR_FAIL
        End Try
    End Function

    ''' <summary>
    ''' type is converted implicitly to text as the data field, so type 1 sends "1". An ACK at the
    ''' start of the payload stores an empty string, unlike the "*" that SerialNumberRead stores for
    ''' a blank field.
    ''' </summary>
    Public Overrides Function TemporarySerialNumberRead(ByVal type As Int16) As Int32
        '// TemporarySerialNumberRead
        '// HN
        ' Refer to GX-2003 communication protocol
        Try
            Dim RetCode As Int32
            Dim cmd, subCmd, data, retStr As String

            m_TemporarySerialNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "HN"
            subCmd = WorkIndicator_Read
            data = type
            retStr = ""

            RetCode = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, EOT, retStr, 10)
            If RetCode <> EnumErrorCode.ERROR_SUCCESS Then
                Return RetCode
            End If

            If retStr.Substring(10, 1) <> ACK Then
                m_TemporarySerialNumber.Read = retStr.Substring(10, 12).Trim
            Else
                m_TemporarySerialNumber.Read = ""
            End If

            Return EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            Return EnumErrorCode.ERROR_FAIL
        End Try
    End Function

    ''' <summary>
    ''' Works like SerialNumberWrite: data is padded to 12 characters and the write repeats until
    ''' the reply echoes it or the outer retries run out.
    ''' </summary>
    Public Overrides Function TemporarySerialNumberWrite(ByVal sno As String) As Int32
        '// TemporarySerialNumberWrite
        '// HN
        ' Refer to GX-2003 communication protocol
        Try
            Dim RetCode, count As Int32
            Dim cmd, subCmd, data, retStr As String

            m_TemporarySerialNumber.Write = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            cmd = "HN"
            subCmd = WorkIndicator_Write
            data = sno.PadRight(12)
            retStr = ""
            count = 1

            Do
                RetCode = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, EOT, retStr, 10)
                If RetCode <> EnumErrorCode.ERROR_SUCCESS Then
                    Return RetCode
                End If
                If data = retStr.Substring(10, data.Length) Then
                    Exit Do
                End If
                If count > g_Setting.MaxRetry Then
                    Return EnumErrorCode.ERROR_RESPONSE
                End If
                count += 1
            Loop

            m_TemporarySerialNumber.Write = retStr.Substring(10, 12).Trim
            Return EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            Return EnumErrorCode.ERROR_FAIL
        End Try
    End Function

    ''' <summary>
    ''' Reads a 10-character station ID at index 10; a blank field is stored as "*".
    ''' </summary>
    Public Overrides Function StationIDRead() As Int32
        '// StationIDRead
        '// XS
        ' Refer to GX-2003 communication protocol
        Try
            Dim RetCode As Int32
            Dim cmd, subCmd, data, retStr As String

            m_StationID.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            cmd = "XS"
            subCmd = WorkIndicator_Read
            data = ""
            retStr = ""

            RetCode = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, EOT, retStr, 10)
            If RetCode <> EnumErrorCode.ERROR_SUCCESS Then
                Return RetCode
            End If

            If retStr.Substring(10, 10).Trim = "" Then
                m_StationID.Read = "*"
            Else
                m_StationID.Read = retStr.Substring(10, 10).Trim
            End If

            Return EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            Return EnumErrorCode.ERROR_FAIL
        End Try
    End Function

    ''' <summary>
    ''' Pads the ID to 10 characters so the echo comparison lines up, and repeats the write until
    ''' the device echoes it, up to MaxRetry + 1 outer passes.
    ''' </summary>
    Public Overrides Function StationIDWrite(ByVal sid As String) As Int32
        '// StationIDWrite
        '// XS
        ' Refer to GX-2003 communication protocol
        Try
            Dim RetCode, count As Int32
            Dim cmd, subCmd, data, retStr As String

            m_StationID.Write = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XS"
            subCmd = WorkIndicator_Write
            data = sid.PadRight(10)
            retStr = ""

            count = 1
            Do
                RetCode = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, EOT, retStr, 10)
                If RetCode <> EnumErrorCode.ERROR_SUCCESS Then
                    Return RetCode
                End If
                If data = retStr.Substring(10, data.Length) Then
                    Exit Do
                End If
                If count > g_Setting.MaxRetry Then
                    Return EnumErrorCode.ERROR_RESPONSE
                End If
                count += 1
            Loop
            m_StationID.Write = retStr.Substring(10, 10).Trim
            Return EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            Return EnumErrorCode.ERROR_FAIL
        End Try
    End Function

    ''' <summary>
    ''' Reads a 10-character user ID at index 10; a blank field is stored as "*".
    ''' </summary>
    Public Overrides Function UserIDRead() As Int32
        '// UserIDRead
        '// XZ
        ' Refer to GX-2003 communication protocol
        Try
            Dim RetCode As Int32
            Dim cmd, subCmd, data, retStr As String

            m_UserID.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XZ"
            subCmd = WorkIndicator_Read
            data = ""
            retStr = ""

            RetCode = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, EOT, retStr, 10)
            If RetCode <> EnumErrorCode.ERROR_SUCCESS Then
                Return RetCode
            End If

            If retStr.Substring(10, 10).Trim = "" Then
                m_UserID.Read = "*"
            Else
                m_UserID.Read = retStr.Substring(10, 10).Trim
            End If

            Return EnumErrorCode.ERROR_SUCCESS


        Catch ex As Exception
            Return EnumErrorCode.ERROR_FAIL
        End Try
    End Function

    ''' <summary>
    ''' Pads the ID to 10 characters and repeats the write until the echo matches, returning
    ''' ERROR_RESPONSE once the outer retries run out.
    ''' </summary>
    Public Overrides Function UserIDWrite(ByVal uid As String) As Int32
        '// UserIDWrite
        '// XZ
        ' Refer to GX-2003 communication protocol
        Try
            Dim RetCode, count As Int32
            Dim cmd, subCmd, data, retStr As String

            m_UserID.Write = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XZ"
            subCmd = WorkIndicator_Write
            data = uid.PadRight(10)
            retStr = ""

            count = 1
            Do
                RetCode = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, EOT, retStr, 10)
                If RetCode <> EnumErrorCode.ERROR_SUCCESS Then
                    Return RetCode
                End If
                If data = retStr.Substring(10, data.Length) Then
                    Exit Do
                End If
                If count > g_Setting.MaxRetry Then
                    Return EnumErrorCode.ERROR_RESPONSE
                End If
                count += 1
            Loop

            m_UserID.Write = retStr.Substring(10, 10).Trim

            Return EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            Return EnumErrorCode.ERROR_FAIL
        End Try
    End Function

    ''' <summary>
    ''' Decodes one letter at index 10 as a 4-bit mask, where "A" is 1: sensors 1 to 4 take bits
    ''' from the lowest upward, and sensor 5 copies sensor 1's bit. Example: "E" gives 69 - 65 + 1 =
    ''' 5, "0101", so sensors 1, 3 and 5 are True and sensors 2 and 4 are False.
    ''' </summary>
    Public Overrides Function GasCombinationRead() As Int32
        '// GasCombinationRead
        '// UG
        ' Refer to GX-2003 communication protocol
        Try
            Dim RetCode, Index, Value As Int32
            Dim cmd, subCmd, data, retStr, tmpStr As String
            ' The bound is SensorCmdCount rather than SensorCmdCount - 1, so the array has six
            ' entries and the last one is never set.
            ReDim m_GasCombination.Read.Sensor(SensorCmdCount)

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "UG"
            subCmd = WorkIndicator_Read
            data = ""
            retStr = ""

            RetCode = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, EOT, retStr, 10)
            If RetCode <> EnumErrorCode.ERROR_SUCCESS Then
                Return RetCode
            End If
            ' Subtracting 65 and adding 1 undoes the letter encoding of GasCombinationWrite, which
            ' subtracts 1 and adds 65.
            Value = Asc(retStr.Substring(10, 1)) - 65 + 1
            tmpStr = g_ClsOther.Dec2Bin(Value).PadLeft(4, "0")
            For Index = 1 To SensorCmdCount
                If Index = 5 Then
                    m_GasCombination.Read.Sensor(Index - 1) = g_ClsStringHandler.OneZero2Bool(tmpStr.Substring(tmpStr.Length - 1, 1))
                Else
                    m_GasCombination.Read.Sensor(Index - 1) = g_ClsStringHandler.OneZero2Bool(tmpStr.Substring(tmpStr.Length - Index, 1))
                End If
            Next

            Return EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            Return EnumErrorCode.ERROR_FAIL
        End Try
    End Function

    ''' <summary>
    ''' Sensor4 down to Sensor1 are joined with the most significant bit first: Sensor1 and Sensor3
    ''' True give "0101", value 5, sent as "E"; all four False give value 0, sent as "@". The write
    ''' repeats until the letter is echoed, then the echo is decoded back into the Write flags.
    ''' </summary>
    Public Overrides Function GasCombinationWrite(ByVal Sensor1 As Boolean, ByVal Sensor2 As Boolean, ByVal Sensor3 As Boolean, _
            ByVal Sensor4 As Boolean, ByVal Sensor5 As Boolean) As Int32
        '// GasCombinationWrite
        '// UG
        ' Refer to GX-2003 communication protocol
        Try
            Dim RetCode, Value, Index, count As Int32
            Dim cmd, subCmd, data, retStr, tmpStr As String

            ReDim m_GasCombination.Write.Sensor(SensorCmdCount - 1)

            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "UG"
            subCmd = WorkIndicator_Write
            data = g_ClsStringHandler.Bool2OneZero(Sensor4)
            data &= g_ClsStringHandler.Bool2OneZero(Sensor3)
            data &= g_ClsStringHandler.Bool2OneZero(Sensor2)
            data &= g_ClsStringHandler.Bool2OneZero(Sensor1)

            ' Sensor5 is not sent. The four flags form a binary number, sensor 1 in its lowest bit
            ' as GasCombinationRead reads it, that is written as a letter counted from "A", where
            ' value 1 is "A".
            data = Chr(g_ClsOther.Bin2Dec(data) - 1 + 65)
            retStr = ""

            count = 1

            Do
                RetCode = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, EOT, retStr, 10)
                If RetCode <> EnumErrorCode.ERROR_SUCCESS Then
                    Return RetCode
                End If
                If data = retStr.Substring(10, data.Length) Then
                    Exit Do
                End If
                If count > g_Setting.MaxRetry Then
                    Return EnumErrorCode.ERROR_RESPONSE
                End If
                count += 1
            Loop


            ' The echoed letter is decoded like GasCombinationRead, so Write.Sensor holds the
            ' device's state, with sensor 5 copying sensor 1.
            Value = Asc(retStr.Substring(10, 1)) - 65 + 1
            tmpStr = g_ClsOther.Dec2Bin(Value).PadLeft(4, "0")
            ' This loop runs to SensorCount, while the array is sized from SensorCmdCount; both
            ' are 5 for this model.
            For Index = 1 To SensorCount
                If Index = 5 Then
                    m_GasCombination.Write.Sensor(Index - 1) = g_ClsStringHandler.OneZero2Bool(tmpStr.Substring(tmpStr.Length - 1, 1))
                Else
                    m_GasCombination.Write.Sensor(Index - 1) = g_ClsStringHandler.OneZero2Bool(tmpStr.Substring(tmpStr.Length - Index, 1))
                End If
            Next
            Return EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            Return EnumErrorCode.ERROR_FAIL
        End Try

    End Function

    ''' <summary>
    ''' Reads a 12-character yyMMddHHmmss field at index 10. The placeholder date stays in place if
    ''' the command fails.
    ''' </summary>
    Public Overrides Function DateTimeRead() As Int32
        '// DateTimeRead
        '// HC
        ' Refer to GX-2003 communication protocol
        Try
            Dim RetCode As Int32
            Dim cmd, subCmd, data, retStr As String

            m_DateTime.Read = #4/1/2000#
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "HC"
            subCmd = WorkIndicator_Read
            data = ""
            retStr = ""

            RetCode = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, EOT, retStr, 10)
            If RetCode <> EnumErrorCode.ERROR_SUCCESS Then
                Return RetCode
            End If
            Dim tmpStr As String = retStr.Substring(10, 12)
            m_DateTime.Read = yyMMddHHmmss2DateTime(tmpStr)

            Return EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            Return EnumErrorCode.ERROR_FAIL
        End Try
    End Function

    ''' <summary>
    ''' Sends the date as 12 characters in yyMMddHHmmss form and stores the date the device echoes.
    ''' There is no echo comparison loop here, unlike the identifier writes.
    ''' </summary>
    Public Overrides Function DateTimeWrite(ByVal dateTimeData As Date) As Int32
        '// DateTimeWrite
        '// HC
        ' Refer to GX-2003 communication protocol
        Try
            Dim RetCode As Int32
            Dim cmd, subCmd, data, retStr As String

            m_DateTime.Write = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "HC"
            subCmd = WorkIndicator_Write
            data = Format(dateTimeData, "yyMMddHHmmss")
            retStr = ""

            RetCode = MakeCmdStrAndSendCmdStr(cmd, subCmd, data, EOT, retStr, 10)
            If RetCode <> EnumErrorCode.ERROR_SUCCESS Then
                Return RetCode
            End If
            Dim tmpStr As String = retStr.Substring(10, 12)
            m_DateTime.Write = yyMMddHHmmss2DateTime(tmpStr)

            Return EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            Return EnumErrorCode.ERROR_FAIL
        End Try
    End Function

End Class
