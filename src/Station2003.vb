''' <summary>
''' Drives one 2003 station over a serial port by building framed ASCII commands, sending them,
''' checking the echoed reply and storing parsed results in inherited m_ fields. Each public method
''' follows the same path: it clears its result field, sets m_CommTimeOut, calls
''' MakeCmdStrAndSendCmdStr with a command and subcommand such as "BC","R", then reads fixed offsets
''' from index 10 of the reply. Looping write methods resend until the reply echoes the data sent.
''' The Integer methods return 0 on success, a negative framing code on failure, -5 when the echo
''' never matches, and -9 on any exception. Addressing a different cradle goes through the shared
''' g_LastCradle and the station at address 1, which receives a timeout write before the first
''' command to that cradle.
''' </summary>
Public Class Station2003
    Inherits BaseStation

    ''' <summary>
    ''' Takes the port from the shared setting and its address from the counter m_Cnt after
    ''' incrementing it; the four per-cradle arrays are sized so their valid indices run from 0 to
    ''' m_CradleCount - 1, here 0 to 9.
    ''' </summary>
    Public Sub New()
        PortName = Calibrationstation.g_Setting.Port
        m_Cnt += 1
        m_Address = m_Cnt
        m_StationName = "2003"
        m_CradleCount = 10
        m_SolenoidCount = 6
        m_CylinderCount = 6
        ReDim m_CradleStatus(m_CradleCount - 1)
        ReDim m_CradleErrorCount(m_CradleCount - 1)
        ReDim m_CradleErrString(m_CradleCount - 1)
        ReDim m_CradleSerialNo(m_CradleCount - 1)

    End Sub

    ''' <summary>
    ''' Builds one frame, sends it and validates the reply, making up to g_Setting.MaxRetry sends.
    ''' Returns 0 for a valid reply, or -5 when the reply has SUB (0x1A) at index 10. Once the
    ''' retries run out it returns the last error: -1 timeout, -2 checksum, -3 NAK (0x15) at index
    ''' 10, -4 bad header, or any other code from SendCommand. retStr keeps the last raw reply for
    ''' the caller to parse from index 10.
    ''' </summary>
    Private Function MakeCmdStrAndSendCmdStr(ByVal cradleChannel As Integer, ByVal cmd As String, ByVal subcmd As String, ByVal data As String, ByVal endStr As String, ByRef retStr As String) As Integer
        Dim timeoutA As Integer
        ' Channel 0 addresses the station itself. A nonzero channel that differs from the last one
        ' used first has the cradle timeouts written to the station at address 1. That write runs
        ' on channel 0, so it never re-enters this branch. If no station has address 1 the call
        ' throws, and the public callers turn that into -9.
        If cradleChannel = 0 Or cradleChannel = g_LastCradle Then
            timeoutA = 0
        Else
            timeoutA = 1
        End If
        If timeoutA Then
            g_Stations.ItemFromAddress(1).CradleTimeoutAControlWrite(g_Setting.CradleTimeOutA, g_Setting.CradleTimeOutB)
            ' g_LastCradle is set whatever the timeout write returned, so later commands to the
            ' same cradle skip the write.
            g_LastCradle = CShort(cradleChannel)
        End If
        Dim st As String
        Dim hst As String
        ' The station address is written as two hex digits (address 10 gives "0A") and the channel
        ' as two decimal digits (channel 3 gives "03").
        st = Hex(m_Address).PadLeft(2, "0")
        hst = CStr(cradleChannel).PadLeft(2, "0")
        Dim cmdStr As String
        ' The frame is STX, address, channel, cmd, comma, subcmd, comma, data and ETX, followed by
        ' the checksum over everything up to ETX and then the terminator. With a two-letter cmd
        ' and a one-letter subcmd, the first 10 characters form the header that the reply must
        ' repeat, e.g. STX "01" "03" "RK,R,".
        cmdStr = ChrW(2) & st & hst & cmd & "," & subcmd & "," & data & ChrW(3)
        cmdStr = cmdStr & CalculateSum(cmdStr) & endStr
        Dim loopCnt As Integer
        loopCnt = 1
        Dim ret As Integer
        While (True)
            ' loopCnt starts at 1, so MaxRetry sends happen before this branch logs the last ret
            ' and returns it.
            If loopCnt > g_Setting.MaxRetry Then
                Dim msg As String
                msg = "Command " & cmd & " "
                Select Case ret
                    Case -1
                        msg = msg & "Timeout error"
                    Case -2
                        msg = msg & "Check sum error"
                    Case -3
                        msg = msg & "Response error"
                    Case -4
                        msg = msg & "Header error"
                    Case Else
                        msg = msg & "COM error"
                End Select
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, msg)
                Return ret
            End If
            ' Each attempt is logged with the channel and attempt number, and logged again after
            ' the send with its result code.
            g_MainForm.WriteLogList(2S, "#" & hst & " [ " & cmd & " " & subcmd & " (" & loopCnt & ") ]")
            g_LastCommand = cmd & "," & subcmd
            ' SetPortSignal is True only while SendCommand runs.
            g_MainForm.SetPortSignal = True
            ret = SendCommand(cmdStr, retStr)
            g_MainForm.SetPortSignal = False
            ' A timeout is logged on every attempt. For QE it ends the call at once without a
            ' retry.
            If ret = -1 Then
                Dim msg As String
                msg = "Command " & cmd & " Timeout error"
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, msg)
                If cmd = "QE" Then
                    Return -1
                End If
            End If
            If ret = 0 Then
                ' A reply shorter than 10 characters, one not starting with STX, or one that does
                ' not repeat the sent address, channel, cmd and subcmd counts as a header error
                ' and is retried.
                If retStr.Length < 10 Then
                    ret = -4
                ElseIf retStr.Substring(0, 1) <> ChrW(2) Then
                    ret = -4
                ElseIf retStr.Substring(0, 10) <> cmdStr.Substring(0, 10) Then
                    ret = -4
                End If
            End If
            If ret = 0 Then
                ' Only replies that passed the header check get their checksum verified.
                If ChechSum(retStr) = False Then
                    ret = -2
                End If
            End If
            If ret = 0 Then
                ' Index 10 is the first character after the echoed header. NAK becomes -3 and is
                ' retried; SUB becomes -5 and is returned without a retry.
                If retStr.Substring(10, 1) = ChrW(&H15) Then
                    ret = -3
                End If
                If retStr.Substring(10, 1) = ChrW(&H1A) Then
                    ret = -5
                End If
            End If
            g_MainForm.WriteLogList(2S, "#" & hst & " [ " & cmd & " " & subcmd & " (" & loopCnt & ") -> " & ret & " ]")
            ' Only success and SUB leave the loop; every other code falls through to a resend of
            ' the same frame.
            If ret = 0 Or ret = -5 Then
                Return ret
            End If
            cmdStr = ChrW(2) & st & hst & cmd & "," & subcmd & "," & data & ChrW(3)
            cmdStr = cmdStr & CalculateSum(cmdStr) & endStr
            loopCnt += 1

        End While
    End Function

    ''' <summary>
    ''' Recomputes the checksum over the reply up to and including ETX and compares it with the two
    ''' characters just before the final terminator character. InStr is 1-based, so its result is
    ''' the length to keep. In a 20-character reply the sum sits at indices 17 and 18.
    ''' </summary>
    Private Function ChechSum(ByVal cmdStr As String) As Boolean
        Dim strCmd As String
        strCmd = cmdStr.Substring(0, InStr(cmdStr, ChrW(3)))
        Dim strSum As String
        strSum = cmdStr.Substring(cmdStr.Length - 3, 2)
        If CalculateSum(strCmd) = strSum Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Function ElectromagneticValveControlRead() As Integer
        Try
            m_ElectromagneticValveControl.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim cmd As String
            Dim subcmd As String
            Dim data As String
            Dim retstr As String
            cmd = "BC"
            subcmd = "R"
            data = ""
            retstr = ""
            ret = MakeCmdStrAndSendCmdStr(0, cmd, subcmd, data, ChrW(4), retstr)
            If ret <> 0 Then
                Return ret
            End If
            ' The whole raw reply, header and checksum included, is stored for the caller to
            ' decode.
            m_ElectromagneticValveControl.Read = retstr
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Overrides Function ElectromagneticValveControlWrite(ByVal valveOpenFlag As String) As Integer
        Try
            m_ElectromagneticValveControl.Write = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim cmd As String
            Dim subcmd As String
            Dim data As String
            Dim retstr As String
            Dim loopCnt As Integer
            cmd = "BC"
            subcmd = "W"
            ' Flags are right-padded with "0" to 10 characters, so "101" becomes "1010000000". A
            ' longer string is sent unchanged.
            data = valveOpenFlag.PadRight(10, "0")
            retstr = ""
            loopCnt = 1

            ' Resends until the reply echoes data from index 10. Send failures return at once;
            ' only echo mismatches are counted here. With MaxRetry 3, the fourth mismatching send
            ' makes loopCnt 4, which exceeds 3 and gives -5.
            Do
                ret = MakeCmdStrAndSendCmdStr(0, cmd, subcmd, data, ChrW(4), retstr)
                If ret <> 0 Then
                    Return ret
                End If
                If data = retstr.Substring(10, data.Length) Then
                    Exit Do
                End If
                If loopCnt > g_Setting.MaxRetry Then
                    Return -5
                End If
                loopCnt += 1
            Loop
            m_ElectromagneticValveControl.Write = retstr
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Overrides Function CradleTimeoutAControlRead() As Integer
        Try
            m_CradleTimeoutAControl.Write.TimeOutA = 0
            m_CradleTimeoutAControl.Write.TimeOutB = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim cmd As String
            Dim subcmd As String
            Dim data As String
            Dim retstr As String
            cmd = "UO"
            subcmd = "R"
            data = ""
            retstr = ""
            ret = MakeCmdStrAndSendCmdStr(0, cmd, subcmd, data, ChrW(4), retstr)
            If ret <> 0 Then
                Return ret
            End If
            ' The reply carries TimeOutA as three hex digits at indices 10-12 and TimeOutB at
            ' 14-16, with a comma at 13. "064,032" gives 100 and 50.
            m_CradleTimeoutAControl.Write.TimeOutA = CShort("&H" & retstr.Substring(10, 3).Trim)
            m_CradleTimeoutAControl.Write.TimeOutB = CShort("&H" & retstr.Substring(14, 3).Trim)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Overrides Function CradleTimeoutAControlWrite(ByVal valveTimeoutA As Short, ByVal valveTimeoutB As Short) As Integer
        Try
            m_CradleTimeoutAControl.Write.TimeOutA = 0
            m_CradleTimeoutAControl.Write.TimeOutB = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim cmd As String
            Dim subcmd As String
            Dim data As String
            Dim retstr As String
            Dim loopCnt As Integer
            cmd = "UO"
            subcmd = "W"
            ' Each timeout is sent as three hex digits, so 100 and 50 become "064,032", the same
            ' layout that is parsed back from the echo.
            data = Hex(valveTimeoutA).PadLeft(3, "0") & "," & Hex(valveTimeoutB).PadLeft(3, "0")
            retstr = ""
            loopCnt = 1
            Do
                ret = MakeCmdStrAndSendCmdStr(0, cmd, subcmd, data, ChrW(4), retstr)
                If ret <> 0 Then
                    Return ret
                End If
                If data = retstr.Substring(10, data.Length) Then
                    Exit Do
                End If
                If loopCnt > g_Setting.MaxRetry Then
                    Return -5
                End If
                loopCnt += 1
            Loop
            ' The stored values come from the device echo, not from the arguments.
            m_CradleTimeoutAControl.Write.TimeOutA = CShort("&H" & retstr.Substring(10, 3).Trim)
            m_CradleTimeoutAControl.Write.TimeOutB = CShort("&H" & retstr.Substring(14, 3).Trim)
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Overrides Function AssignedCradleControlRead() As Integer
        Try
            m_AssignedCradleControl.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim cmd As String
            Dim subcmd As String
            Dim data As String
            Dim retstr As String
            cmd = "UN"
            subcmd = "R"
            data = ""
            retstr = ""
            ret = MakeCmdStrAndSendCmdStr(0, cmd, subcmd, data, ChrW(4), retstr)
            If ret <> 0 Then
                Return ret
            End If
            m_AssignedCradleControl.Read = retstr
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Overrides Function AssignedCradleControlWrite(ByVal valvePollingFlag As String) As Integer
        Try
            m_AssignedCradleControl.Write = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim cmd As String
            Dim subcmd As String
            Dim data As String
            Dim retstr As String
            Dim loopCnt As Integer
            cmd = "UN"
            subcmd = "W"
            ' Padded to 10 characters and checked by echo the same way as the valve flags.
            data = valvePollingFlag.PadRight(10, "0")
            retstr = ""
            loopCnt = 1
            Do
                ret = MakeCmdStrAndSendCmdStr(0, cmd, subcmd, data, ChrW(4), retstr)
                If ret <> 0 Then
                    Return ret
                End If
                If data = retstr.Substring(10, data.Length) Then
                    Exit Do
                End If
                If loopCnt > g_Setting.MaxRetry Then
                    Return -5
                End If
                loopCnt += 1
            Loop
            m_AssignedCradleControl.Write = retstr
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Overrides Function DeviceConnectionConfirmRead(ByVal cradleChannel As Integer) As Integer
        Try
            m_DeviceConnectionConfirm.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim cmd As String
            Dim subcmd As String
            Dim data As String
            Dim retstr As String
            cmd = "RC"
            subcmd = "R"
            data = ""
            retstr = ""
            ' Sent on the given channel, so a change of cradle triggers the timeout write first.
            ret = MakeCmdStrAndSendCmdStr(cradleChannel, cmd, subcmd, data, ChrW(4), retstr)
            If ret <> 0 Then
                Return ret
            End If
            ' Keeps the seven characters after the header, with padding trimmed.
            m_DeviceConnectionConfirm.Read = retstr.Substring(10, 7).Trim
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Overrides Function LEDOnOffWrite(ByVal LED1 As Short, ByVal LED2 As Short) As Integer
        Try
            m_LEDOnOff.Write.LED1 = 0
            m_LEDOnOff.Write.LED2 = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim cmd As String
            Dim subcmd As String
            Dim data As String
            Dim retstr As String
            Dim loopCnt As Integer
            cmd = "RL"
            subcmd = "W"
            ' The two values are concatenated (1 and 0 give "10") and read back one character each
            ' at indices 10 and 11, so each must be a single digit.
            data = CStr(LED1) & CStr(LED2)
            retstr = ""
            loopCnt = 1
            Do
                ret = MakeCmdStrAndSendCmdStr(0, cmd, subcmd, data, ChrW(4), retstr)
                If ret <> 0 Then
                    Return ret
                End If
                If data = retstr.Substring(10, data.Length) Then
                    Exit Do
                End If
                If loopCnt > g_Setting.MaxRetry Then
                    Return -5
                End If
                loopCnt += 1
            Loop
            m_LEDOnOff.Write.LED1 = CShort(retstr.Substring(10, 1).Trim)
            m_LEDOnOff.Write.LED2 = CShort(retstr.Substring(11, 1).Trim)
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Overrides Function CradleLEDRead(ByVal Cradle As Integer) As Integer
        Try
            ' Cradle is 1-based: it is sent as the channel, and Cradle - 1 indexes m_CradleLED.
            ' Cradle 0 gives index -1, which throws and returns -9.
            m_CradleLED(Cradle - 1).Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim cmd As String
            Dim subcmd As String
            Dim data As String
            Dim retstr As String
            cmd = "RK"
            subcmd = "R"
            data = ""
            retstr = ""
            ret = MakeCmdStrAndSendCmdStr(Cradle, cmd, subcmd, data, ChrW(4), retstr)
            If ret <> 0 Then
                Return ret
            End If
            m_CradleLED(Cradle - 1).Read = CShort(retstr.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Overrides Function CradleLEDWrite(ByVal Cradle As Integer, ByVal Led As EnumLED) As Integer
        Try
            m_CradleLED(Cradle - 1).Write = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim cmd As String
            Dim subcmd As String
            Dim data As String
            Dim retstr As String
            Dim loopCnt As Integer
            cmd = "RK"
            subcmd = "W"
            ' CStr of the enum yields its numeric value. The echo is read back as one character,
            ' so only single-digit values round-trip.
            data = CStr(Led)
            retstr = ""
            loopCnt = 1
            Do
                ret = MakeCmdStrAndSendCmdStr(Cradle, cmd, subcmd, data, ChrW(4), retstr)
                If ret <> 0 Then
                    Return ret
                End If
                If data = retstr.Substring(10, data.Length) Then
                    Exit Do
                End If
                If loopCnt > g_Setting.MaxRetry Then
                    Return -5
                End If
                loopCnt += 1
            Loop
            m_CradleLED(Cradle - 1).Write = CShort(retstr.Substring(10, 1))
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Overrides Function DeviceMemoryTransmitConfirmRead(ByVal cradleChannel As Integer) As Integer
        Try
            m_DeviceMemoryTransmitConfirm.Read = False
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim cmd As String
            Dim subcmd As String
            Dim data As String
            Dim retstr As String
            cmd = "QE"
            subcmd = "R"
            data = ""
            retstr = ""
            ret = MakeCmdStrAndSendCmdStr(cradleChannel, cmd, subcmd, data, ChrW(4), retstr)
            ' SUB (-5) is accepted here as a normal answer. Only ACK at index 10 sets the flag, so
            ' a SUB reply yields False with a return of 0.
            If ret <> 0 And ret <> -5 Then
                Return ret
            End If
            If retstr.Substring(10, 1) = ChrW(6) Then
                m_DeviceMemoryTransmitConfirm.Read = True
            Else
                m_DeviceMemoryTransmitConfirm.Read = False
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Overrides Function ValvePumpRead(ByVal cradleChannel As Integer) As Integer
        Try
            m_ValvePump.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim cmd As String
            Dim subcmd As String
            Dim data As String
            Dim retstr As String
            cmd = "BP"
            subcmd = "R"
            data = ""
            retstr = ""
            ret = MakeCmdStrAndSendCmdStr(cradleChannel, cmd, subcmd, data, ChrW(4), retstr)
            If ret <> 0 Then
                Return ret
            End If
            m_ValvePump.Read = CInt(retstr.Substring(10, 1).Trim)
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Overrides Function ValvePumpWrite(ByVal cradleChannel As Integer, ByVal value As Integer) As Integer
        Try
            m_ValvePump.Write = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim cmd As String
            Dim subcmd As String
            Dim data As String
            Dim retstr As String
            cmd = "BP"
            subcmd = "W"
            ' No echo loop here: the single reply is parsed even if it differs from value.
            data = CStr(value)
            retstr = ""
            ret = MakeCmdStrAndSendCmdStr(cradleChannel, cmd, subcmd, data, ChrW(4), retstr)
            If ret <> 0 Then
                Return ret
            End If
            m_ValvePump.Write = CInt(retstr.Substring(10, 1).Trim)
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Overrides Function FlowValueThresholdRead(ByVal cradleChannel As Integer) As Integer
        Try
            m_FlowValueThreshold.Read = 0
            m_FlowValueThreshold.OptRead = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim cmd As String
            Dim subcmd As String
            Dim data As String
            Dim retstr As String
            Dim tmpData As String
            cmd = "CP"
            subcmd = "R"
            data = ""
            retstr = ""
            ret = MakeCmdStrAndSendCmdStr(cradleChannel, cmd, subcmd, data, ChrW(4), retstr)
            If ret <> 0 Then
                Return ret
            End If
            ' The threshold is up to four hex digits at indices 10-13. If they are blank, Read
            ' stays 0.
            tmpData = retstr.Substring(10, 4).Trim
            If tmpData <> "" Then m_FlowValueThreshold.Read = CInt("&H" & tmpData)
            ' A comma at index 14 means a second value follows at 15-18, so "01F4,0064" gives 500
            ' and 100. Without the comma, OptRead becomes 65535. A comma followed by blanks makes
            ' the conversion throw, which returns -9.
            If retstr.Substring(14, 1) = "," Then
                tmpData = retstr.Substring(15, 4).Trim
                m_FlowValueThreshold.OptRead = CInt("&H" & tmpData)
            Else
                m_FlowValueThreshold.OptRead = CInt("&HFFFF")
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Overrides Function DMResetWrite(ByVal cradleChannel As Integer) As Integer
        Try
            m_DMReset.Write = False
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim cmd As String
            Dim subcmd As String
            Dim data As String
            Dim retstr As String
            cmd = "RS"
            subcmd = "W"
            data = ""
            retstr = ""
            ret = MakeCmdStrAndSendCmdStr(cradleChannel, cmd, subcmd, data, ChrW(4), retstr)
            If ret <> 0 Then
                Return ret
            End If
            ' NAK and SUB replies have already returned an error, so any other character reaching
            ' here leaves the flag False; only ACK sets it.
            If retstr.Substring(10, 1) = ChrW(6) Then
                m_DMReset.Write = True
            Else
                m_DMReset.Write = False
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' Sends the given cmd with subcommand "C" and reports whether the send returned 0. SUB (-5)
    ''' and every error count as not complete, and m_Complete.Ret keeps the raw code. An exception
    ''' while sending returns False and leaves m_Complete unchanged.
    ''' </summary>
    Public Overrides Function CheckComplete(ByVal cradleChannel As Integer, ByVal cmd As String) As Boolean
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim ret As Integer
            Dim subcmd As String
            Dim data As String
            Dim retstr As String
            subcmd = "C"
            data = ""
            retstr = ""
            ret = MakeCmdStrAndSendCmdStr(cradleChannel, cmd, subcmd, data, ChrW(4), retstr)
            m_Complete.Ret = ret
            If ret = 0 Then
                m_Complete.Complete = True
            Else
                m_Complete.Complete = False
            End If
            Return m_Complete.Complete
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
