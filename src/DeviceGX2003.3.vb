' Reads and writes individual device settings, one setting per method, by sending a two-letter
' command with an "R" or "W" mode through the inherited MakeCmdStrAndSendCmdStr and decoding the
' reply text from index 10 onward. Each method first clears the Read or Write member of its m_
' field and sets m_CommTimeOut from g_Setting.TimeOutA, so a failed call leaves a default rather
' than an earlier result. Reads send an empty parameter once. Writes encode the value as
' zero-padded hex, a Bool2OneZero flag or decimal text, and resend until the reply echoes it or
' g_Setting.MaxRetry is exceeded. Every method returns 0, the send routine's nonzero code, -5 when
' retries run out, or -9 for any exception, including a reply too short to slice.
Partial Public Class DeviceGX2003
    Inherits BaseDevice

#Region " Public Methods "

    '''<summary>Method used to call write function of alarm pattern parameter.</summary>
    '''<param name="isOn">Parameter to be written.</param>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function AlarmPatternWrite(ByVal isOn As Boolean) As Integer
        ' Writes the flag with command "AP" and confirms it by echo; m_AlarmPattern.Write is set
        ' from the device's reply only on success and stays False after any failure.
        Dim errCode As Integer
        Dim cmd As String
        Dim retryCounter As Integer
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            ' Cleared first so that every early Exit Try or exception leaves False rather than the
            ' result of a previous write.
            m_AlarmPattern.Write = False
            ' Set on each call before sending instead of relying on whatever value the shared
            ' field already holds.
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "AP"
            paramStr = g_ClsStringHandler.Bool2OneZero(isOn)
            respStr = ""

            ' Counting starts at 1 and the limit test uses '>', so with MaxRetry = 3 the command
            ' is sent up to four times: mismatches on sends 1 to 3 raise the counter to 4, and a
            ' fourth mismatch finds 4 > 3 and returns -5. MaxRetry = 0 allows a single send.
            retryCounter = 1
            Do
                sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "W", paramStr, ChrW(4), respStr, 10)
                ' A nonzero send code ends the method at once with that code; only a wrong echo is
                ' retried, a send error never is.
                If sendCmdErr <> 0 Then
                    errCode = sendCmdErr
                    Exit Try
                ElseIf paramStr = respStr.Substring(10, paramStr.Length) Then
                    ' Success path: the reply carries, from index 10, exactly the characters that
                    ' were sent; extra trailing text still matches because only paramStr.Length
                    ' characters are compared.
                    Exit Do
                End If
                If retryCounter > g_Setting.MaxRetry Then
                    errCode = -5
                    Exit Try
                End If
                retryCounter += 1
            Loop
            ' Stores what the device echoed, decoded from the one character at index 10 with
            ' OneZero2Bool, rather than copying isOn.
            m_AlarmPattern.Write = g_ClsStringHandler.OneZero2Bool(respStr.Substring(10, 1))
            errCode = 0

        Catch ex As Exception
            ' Any exception, for example Substring raising ArgumentOutOfRangeException when the
            ' reply is shorter than 10 + paramStr.Length characters, is reported as -9 with the
            ' Write field still cleared.
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call read function of calibration period parameter.</summary>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function CalibrationPeriodRead() As Integer
        ' Reads command "SC" once, without retries, and parses two hex characters at index 10 into
        ' m_CalibrationPeriod.Read.
        Dim errCode As Integer
        Dim cmd As String
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            ' Reset first so a send error, a short reply or a reply without a value leaves 0
            ' instead of an older reading.
            m_CalibrationPeriod.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SC"
            respStr = ""
            ' A read passes an empty parameter; apart from that and the "R" mode, the call matches
            ' the one used by the write.
            paramStr = ""
            sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "R", paramStr, ChrW(4), respStr, 10)
            If sendCmdErr <> 0 Then
                errCode = sendCmdErr
                Exit Try
            Else
                ' When the character at index 10 has code 6 the reply carries no value: Read stays
                ' 0 and the method still returns 0, so by return code alone this case looks the
                ' same as a device value of 0.
                If respStr.Substring(10, 1) <> ChrW(6) Then
                    ' Needs at least 12 characters in the reply. Example: a field of "1E" becomes
                    ' CInt("&H1E") = 30, and Trim turns " A" into "A", which parses as 10. A field
                    ' that is not hex makes CInt throw, giving -9.
                    m_CalibrationPeriod.Read = CInt("&H" & respStr.Substring(10, 2).Trim)
                End If
            End If
            ' Reached after any successful send, whether or not a value was parsed.
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call write function of calibration period parameter.</summary>
    '''<param name="calibrationPeriod">Parameter to be written.</param>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function CalibrationPeriodWrite(ByVal calibrationPeriod As Integer) As Integer
        ' Writes command "SC" with the period as hex, retrying until the echo matches, then stores
        ' the echoed value in m_CalibrationPeriod.Write.
        Dim errCode As Integer
        Dim cmd As String
        Dim retryCounter As Integer
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_CalibrationPeriod.Write = 0
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SC"
            ' Example: 10 gives Hex "A", padded to "0A"; 200 gives "C8" unchanged. PadLeft only
            ' adds characters, so 256 and above give three or more digits, and the echo comparison
            ' then covers that longer string.
            paramStr = Hex(calibrationPeriod).PadLeft(2, "0"c)
            respStr = ""

            retryCounter = 1
            Do
                sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "W", paramStr, ChrW(4), respStr, 10)
                If sendCmdErr <> 0 Then
                    errCode = sendCmdErr
                    Exit Try
                ElseIf paramStr = respStr.Substring(10, paramStr.Length) Then
                    Exit Do
                End If
                ' Tested after the echo check, so the last allowed attempt can still succeed
                ' before -5 is returned.
                If retryCounter > g_Setting.MaxRetry Then
                    errCode = -5
                    Exit Try
                End If
                retryCounter += 1
            Loop
            ' Parses exactly two echoed characters: "0A" gives CInt("&H0A") = 10.
            m_CalibrationPeriod.Write = CInt("&H" & respStr.Substring(10, 2).Trim)
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call read function of interval trend cycle parameter.</summary>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function IntervalTrendCycleRead() As Integer
        ' Same single-read pattern as the calibration period, but with command "XP" and a
        ' four-character hex field, so the reply must be at least 14 characters long or the read
        ' ends in -9.
        Dim errCode As Integer
        Dim cmd As String
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_IntervalTrendCycle.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XP"
            respStr = ""
            paramStr = ""
            sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "R", paramStr, ChrW(4), respStr, 10)
            If sendCmdErr <> 0 Then
                errCode = sendCmdErr
                Exit Try
            Else
                ' The marker test looks only at index 10; any other first character is taken as
                ' the start of the four-digit value.
                If respStr.Substring(10, 1) <> ChrW(6) Then
                    ' Example: "0E10" parses to 3600 and "FFFF" to 65535, the largest value four
                    ' hex digits can carry.
                    m_IntervalTrendCycle.Read = CInt("&H" & respStr.Substring(10, 4).Trim)
                End If
            End If
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call write function of interval trend cycle parameter.</summary>
    '''<param name="intervalTrendCycle">Parameter to be written.</param>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function IntervalTrendCycleWrite(ByVal intervalTrendCycle As Integer) As Integer
        ' Writes "XP" with a four-digit hex value using the same echo-and-retry loop as the other
        ' writes.
        Dim errCode As Integer
        Dim cmd As String
        Dim retryCounter As Integer
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_IntervalTrendCycle.Write = 0
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XP"
            ' Example: 3600 becomes "E10" and then "0E10"; 60 becomes "3C" and then "003C".
            paramStr = Hex(intervalTrendCycle).PadLeft(4, "0"c)
            respStr = ""

            retryCounter = 1
            Do
                sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "W", paramStr, ChrW(4), respStr, 10)
                If sendCmdErr <> 0 Then
                    errCode = sendCmdErr
                    Exit Try
                ElseIf paramStr = respStr.Substring(10, paramStr.Length) Then
                    Exit Do
                End If
                If retryCounter > g_Setting.MaxRetry Then
                    errCode = -5
                    Exit Try
                End If
                ' Only a mismatched echo reaches this increment; send errors and matches have
                ' already left the loop.
                retryCounter += 1
            Loop
            ' Reads back the same four characters that were just compared, so "0E10" gives 3600.
            m_IntervalTrendCycle.Write = CInt("&H" & respStr.Substring(10, 4).Trim)
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call read function of ID visible on or off parameter.</summary>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function IDVisibleOnOffRead() As Integer
        ' Reads the "XI" flag once and converts the single character at index 10 with OneZero2Bool
        ' into m_IDVisibleOnOff.Read.
        Dim errCode As Integer
        Dim cmd As String
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            ' False is what is left after a send error, an exception or a reply whose index 10
            ' holds code 6.
            m_IDVisibleOnOff.Read = False
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XI"
            respStr = ""
            paramStr = ""
            sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "R", paramStr, ChrW(4), respStr, 10)
            If sendCmdErr <> 0 Then
                errCode = sendCmdErr
                Exit Try
            Else
                ' The marker test and the conversion use the same one character, so the reply
                ' needs at least 11 characters.
                If respStr.Substring(10, 1) <> ChrW(6) Then
                    m_IDVisibleOnOff.Read = g_ClsStringHandler.OneZero2Bool(respStr.Substring(10, 1))
                End If
            End If
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call write function of ID visible on or off parameter.</summary>
    '''<param name="isOn">Parameter to be written.</param>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function IDVisibleOnOffWrite(ByVal isOn As Boolean) As Integer
        ' Writes the "XI" flag, retrying on a mismatched echo, and records the echoed flag in
        ' m_IDVisibleOnOff.Write.
        Dim errCode As Integer
        Dim cmd As String
        Dim retryCounter As Integer
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_IDVisibleOnOff.Write = False
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XI"
            ' The comparison below uses the full length of this string, while the stored result is
            ' decoded from the first echoed character only.
            paramStr = g_ClsStringHandler.Bool2OneZero(isOn)
            respStr = ""

            retryCounter = 1
            Do
                sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "W", paramStr, ChrW(4), respStr, 10)
                If sendCmdErr <> 0 Then
                    errCode = sendCmdErr
                    Exit Try
                ElseIf paramStr = respStr.Substring(10, paramStr.Length) Then
                    Exit Do
                End If
                If retryCounter > g_Setting.MaxRetry Then
                    errCode = -5
                    Exit Try
                End If
                retryCounter += 1
            Loop
            ' Only reached after the echo matched; every Exit Try skips it and leaves the field
            ' False.
            m_IDVisibleOnOff.Write = g_ClsStringHandler.OneZero2Bool(respStr.Substring(10, 1))
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call read function of calibration period visible on or off parameter.</summary>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function CalibrationPeriodVisibleOnOffRead() As Integer
        ' Reads the "SD" flag with a single exchange; a reply too short to slice ends in -9
        ' instead of another request.
        Dim errCode As Integer
        Dim cmd As String
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_CalibrationPeriodVisibleOnOff.Read = False
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SD"
            respStr = ""
            paramStr = ""
            sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "R", paramStr, ChrW(4), respStr, 10)
            If sendCmdErr <> 0 Then
                errCode = sendCmdErr
                Exit Try
            Else
                If respStr.Substring(10, 1) <> ChrW(6) Then
                    ' OneZero2Bool receives exactly the one character that was just tested against
                    ' code 6.
                    m_CalibrationPeriodVisibleOnOff.Read = g_ClsStringHandler.OneZero2Bool(respStr.Substring(10, 1))
                End If
            End If
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call write function of calibration period visible on or off parameter.</summary>
    '''<param name="isOn">Parameter to be written.</param>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function CalibrationPeriodVisibleOnOffWrite(ByVal isOn As Boolean) As Integer
        ' Writes the "SD" flag with the same retry loop; when MaxRetry is zero or more there are
        ' at most MaxRetry + 1 sends.
        Dim errCode As Integer
        Dim cmd As String
        Dim retryCounter As Integer
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_CalibrationPeriodVisibleOnOff.Write = False
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SD"
            paramStr = g_ClsStringHandler.Bool2OneZero(isOn)
            respStr = ""

            retryCounter = 1
            Do
                sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "W", paramStr, ChrW(4), respStr, 10)
                If sendCmdErr <> 0 Then
                    errCode = sendCmdErr
                    Exit Try
                ElseIf paramStr = respStr.Substring(10, paramStr.Length) Then
                    Exit Do
                End If
                ' With MaxRetry = 1, a second mismatching echo returns -5, while a matching echo
                ' on the second send still succeeds.
                If retryCounter > g_Setting.MaxRetry Then
                    errCode = -5
                    Exit Try
                End If
                retryCounter += 1
            Loop
            ' Decoded from the echo, like the other flag writes, and left False on every failure
            ' path.
            m_CalibrationPeriodVisibleOnOff.Write = g_ClsStringHandler.OneZero2Bool(respStr.Substring(10, 1))
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call read function of calibration period check method parameter.</summary>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function CalibrationPeriodCheckMethodRead() As Integer
        ' Reads "SM" and, unlike the hex settings, parses one decimal character into
        ' m_CalibrationPeriodCheckMethod.Read.
        Dim errCode As Integer
        Dim cmd As String
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_CalibrationPeriodCheckMethod.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SM"
            respStr = ""
            paramStr = ""
            sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "R", paramStr, ChrW(4), respStr, 10)
            If sendCmdErr <> 0 Then
                errCode = sendCmdErr
                Exit Try
            Else
                If respStr.Substring(10, 1) <> ChrW(6) Then
                    ' Example: "2" becomes 2 through CInt. Trim turns a space into an empty
                    ' string, which CInt cannot convert, so such a reply gives -9.
                    m_CalibrationPeriodCheckMethod.Read = CInt(respStr.Substring(10, 1).Trim)
                End If
            End If
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call write function of calibration period check method parameter.</summary>
    '''<param name="checkMethod">Parameter to be written.</param>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function CalibrationPeriodCheckMethodWrite(ByVal checkMethod As Integer) As Integer
        ' Writes "SM" with the method number as plain decimal text and the usual echo-and-retry
        ' loop.
        Dim errCode As Integer
        Dim cmd As String
        Dim retryCounter As Integer
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_CalibrationPeriodCheckMethod.Write = 0
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SM"
            ' CStr(3) gives "3" with no padding; 10 or more gives two characters, all of which the
            ' echo must match, while the read-back below parses only the first.
            paramStr = CStr(checkMethod)
            respStr = ""

            retryCounter = 1
            Do
                sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "W", paramStr, ChrW(4), respStr, 10)
                If sendCmdErr <> 0 Then
                    errCode = sendCmdErr
                    Exit Try
                ElseIf paramStr = respStr.Substring(10, paramStr.Length) Then
                    Exit Do
                End If
                If retryCounter > g_Setting.MaxRetry Then
                    errCode = -5
                    Exit Try
                End If
                retryCounter += 1
            Loop
            ' For a one-digit value the echoed character is the one sent, so Write holds
            ' checkMethod.
            m_CalibrationPeriodCheckMethod.Write = CInt(respStr.Substring(10, 1).Trim)
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call read function of launch break on or off parameter.</summary>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function LaunchBreakOnOffRead() As Integer
        ' Reads the "XL" flag into m_LaunchBreakOnOff.Read using the same single-character rule as
        ' the other flag reads.
        Dim errCode As Integer
        Dim cmd As String
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_LaunchBreakOnOff.Read = False
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XL"
            respStr = ""
            paramStr = ""
            sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "R", paramStr, ChrW(4), respStr, 10)
            ' A nonzero send code is returned unchanged and the Read field stays False.
            If sendCmdErr <> 0 Then
                errCode = sendCmdErr
                Exit Try
            Else
                If respStr.Substring(10, 1) <> ChrW(6) Then
                    m_LaunchBreakOnOff.Read = g_ClsStringHandler.OneZero2Bool(respStr.Substring(10, 1))
                End If
            End If
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call write function of launch break on or off parameter.</summary>
    '''<param name="isOn">Parameter to be written.</param>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function LaunchBreakOnOffWrite(ByVal isOn As Boolean) As Integer
        ' Writes the "XL" flag and keeps the echoed value in m_LaunchBreakOnOff.Write.
        Dim errCode As Integer
        Dim cmd As String
        Dim retryCounter As Integer
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_LaunchBreakOnOff.Write = False
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XL"
            paramStr = g_ClsStringHandler.Bool2OneZero(isOn)
            respStr = ""

            retryCounter = 1
            Do
                ' Each pass resends the whole command with the same paramStr; nothing inside the
                ' loop changes what is sent.
                sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "W", paramStr, ChrW(4), respStr, 10)
                If sendCmdErr <> 0 Then
                    errCode = sendCmdErr
                    Exit Try
                ElseIf paramStr = respStr.Substring(10, paramStr.Length) Then
                    Exit Do
                End If
                If retryCounter > g_Setting.MaxRetry Then
                    errCode = -5
                    Exit Try
                End If
                retryCounter += 1
            Loop
            ' Set only after a matching echo, decoded from the character at index 10.
            m_LaunchBreakOnOff.Write = g_ClsStringHandler.OneZero2Bool(respStr.Substring(10, 1))
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call read function of alarm silence on or off parameter.</summary>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function AlarmSilenceOnOffRead() As Integer
        ' Reads the "XA" flag once into m_AlarmSilenceOnOff.Read.
        Dim errCode As Integer
        Dim cmd As String
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_AlarmSilenceOnOff.Read = False
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XA"
            respStr = ""
            paramStr = ""
            sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "R", paramStr, ChrW(4), respStr, 10)
            If sendCmdErr <> 0 Then
                errCode = sendCmdErr
                Exit Try
            Else
                ' If the reply has exactly 10 characters, Substring(10, 1) throws and the method
                ' returns -9 rather than 0.
                If respStr.Substring(10, 1) <> ChrW(6) Then
                    m_AlarmSilenceOnOff.Read = g_ClsStringHandler.OneZero2Bool(respStr.Substring(10, 1))
                End If
            End If
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call write function of alarm silence on or off parameter.</summary>
    '''<param name="isOn">Parameter to be written.</param>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function AlarmSilenceOnOffWrite(ByVal isOn As Boolean) As Integer
        ' Writes the "XA" flag with echo confirmation; the result field is cleared before any
        ' exchange.
        Dim errCode As Integer
        Dim cmd As String
        Dim retryCounter As Integer
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_AlarmSilenceOnOff.Write = False
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XA"
            paramStr = g_ClsStringHandler.Bool2OneZero(isOn)
            respStr = ""

            retryCounter = 1
            Do
                sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "W", paramStr, ChrW(4), respStr, 10)
                If sendCmdErr <> 0 Then
                    errCode = sendCmdErr
                    Exit Try
                ElseIf paramStr = respStr.Substring(10, paramStr.Length) Then
                    Exit Do
                End If
                ' Returns -5 with m_AlarmSilenceOnOff.Write still False, even though the device
                ' may have received every attempt.
                If retryCounter > g_Setting.MaxRetry Then
                    errCode = -5
                    Exit Try
                End If
                retryCounter += 1
            Loop
            ' Reached only when the loop ended through a matching echo.
            m_AlarmSilenceOnOff.Write = g_ClsStringHandler.OneZero2Bool(respStr.Substring(10, 1))
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call read function of confirmation beep on or off parameter.</summary>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function ConfirmationBeepOnOffRead() As Integer
        ' Reads the "XB" flag once into m_ConfirmationBeepOnOff.Read; a code 6 marker at index 10
        ' leaves it False with a return of 0.
        Dim errCode As Integer
        Dim cmd As String
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_ConfirmationBeepOnOff.Read = False
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XB"
            respStr = ""
            paramStr = ""
            sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "R", paramStr, ChrW(4), respStr, 10)
            If sendCmdErr <> 0 Then
                errCode = sendCmdErr
                Exit Try
            Else
                If respStr.Substring(10, 1) <> ChrW(6) Then
                    m_ConfirmationBeepOnOff.Read = g_ClsStringHandler.OneZero2Bool(respStr.Substring(10, 1))
                End If
            End If
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call write function of confirmation beep on or off parameter.</summary>
    '''<param name="isOn">Parameter to be written.</param>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function ConfirmationBeepOnOffWrite(ByVal isOn As Boolean) As Integer
        ' Writes the "XB" flag, resending while the echo differs and the retry limit has not been
        ' passed.
        Dim errCode As Integer
        Dim cmd As String
        Dim retryCounter As Integer
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_ConfirmationBeepOnOff.Write = False
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XB"
            paramStr = g_ClsStringHandler.Bool2OneZero(isOn)
            respStr = ""

            retryCounter = 1
            Do
                sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "W", paramStr, ChrW(4), respStr, 10)
                If sendCmdErr <> 0 Then
                    errCode = sendCmdErr
                    Exit Try
                ElseIf paramStr = respStr.Substring(10, paramStr.Length) Then
                    Exit Do
                End If
                If retryCounter > g_Setting.MaxRetry Then
                    errCode = -5
                    Exit Try
                End If
                retryCounter += 1
            Loop
            ' Decoded from the echoed character rather than taken from isOn.
            m_ConfirmationBeepOnOff.Write = g_ClsStringHandler.OneZero2Bool(respStr.Substring(10, 1))
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call read function of data overwrite on or off parameter.</summary>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function DataLogOverwriteOnOffRead() As Integer
        ' Reads the "XW" flag once into m_DataLogOverwriteOnOff.Read.
        Dim errCode As Integer
        Dim cmd As String
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_DataLogOverwriteOnOff.Read = False
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XW"
            respStr = ""
            paramStr = ""
            sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "R", paramStr, ChrW(4), respStr, 10)
            If sendCmdErr <> 0 Then
                errCode = sendCmdErr
                Exit Try
            Else
                If respStr.Substring(10, 1) <> ChrW(6) Then
                    ' Only the first character after index 10 matters; anything after it in the
                    ' reply is ignored.
                    m_DataLogOverwriteOnOff.Read = g_ClsStringHandler.OneZero2Bool(respStr.Substring(10, 1))
                End If
            End If
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call write function of data overwrite on or off parameter.</summary>
    '''<param name="isOn">Parameter to be written.</param>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function DataLogOverwriteOnOffWrite(ByVal isOn As Boolean) As Integer
        ' Writes the "XW" flag with the shared echo-and-retry loop and stores the echoed flag.
        Dim errCode As Integer
        Dim cmd As String
        Dim retryCounter As Integer
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_DataLogOverwriteOnOff.Write = False
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XW"
            paramStr = g_ClsStringHandler.Bool2OneZero(isOn)
            respStr = ""

            retryCounter = 1
            Do
                sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "W", paramStr, ChrW(4), respStr, 10)
                If sendCmdErr <> 0 Then
                    errCode = sendCmdErr
                    Exit Try
                ElseIf paramStr = respStr.Substring(10, paramStr.Length) Then
                    Exit Do
                End If
                ' Uses the same limit as every other write, so MaxRetry = 2 allows three sends
                ' before -5.
                If retryCounter > g_Setting.MaxRetry Then
                    errCode = -5
                    Exit Try
                End If
                retryCounter += 1
            Loop
            m_DataLogOverwriteOnOff.Write = g_ClsStringHandler.OneZero2Bool(respStr.Substring(10, 1))
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call read function of LCD backlight time parameter.</summary>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function LCDBacklightTimeRead() As Integer
        ' Reads "XT" once and parses a four-character hex field into m_LCDBacklightTime.Read.
        Dim errCode As Integer
        Dim cmd As String
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_LCDBacklightTime.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XT"
            respStr = ""
            paramStr = ""
            sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "R", paramStr, ChrW(4), respStr, 10)
            If sendCmdErr <> 0 Then
                errCode = sendCmdErr
                Exit Try
            Else
                If respStr.Substring(10, 1) <> ChrW(6) Then
                    ' Example: "001E" gives 30 and "012C" gives 300; a reply shorter than 14
                    ' characters throws and returns -9.
                    m_LCDBacklightTime.Read = CInt("&H" & respStr.Substring(10, 4).Trim)
                End If
            End If
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call write function of LCD backlight time parameter.</summary>
    '''<param name="time">Parameter to be written.</param>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function LCDBacklightTimeWrite(ByVal time As Integer) As Integer
        ' Writes "XT" as four hex digits, confirms the echo, then stores the parsed echo in
        ' m_LCDBacklightTime.Write.
        Dim errCode As Integer
        Dim cmd As String
        Dim retryCounter As Integer
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_LCDBacklightTime.Write = 0
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "XT"
            ' Example: 30 becomes "1E" and then "001E"; 300 becomes "012C".
            paramStr = Hex(time).PadLeft(4, "0"c)
            respStr = ""

            retryCounter = 1
            Do
                sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "W", paramStr, ChrW(4), respStr, 10)
                If sendCmdErr <> 0 Then
                    errCode = sendCmdErr
                    Exit Try
                ElseIf paramStr = respStr.Substring(10, paramStr.Length) Then
                    Exit Do
                End If
                If retryCounter > g_Setting.MaxRetry Then
                    errCode = -5
                    Exit Try
                End If
                retryCounter += 1
            Loop
            ' Parses the four echoed characters just matched, so "001E" gives 30.
            m_LCDBacklightTime.Write = CInt("&H" & respStr.Substring(10, 4).Trim)
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call read function of flow regulate.</summary>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function FlowRegulateRead() As Integer
        ' Reads "HF" once and parses a two-character hex field into m_FlowRegulate.Read.
        Dim errCode As Integer
        Dim cmd As String
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_FlowRegulate.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "HF"
            respStr = ""
            paramStr = ""
            sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "R", paramStr, ChrW(4), respStr, 10)
            If sendCmdErr <> 0 Then
                errCode = sendCmdErr
                Exit Try
            Else
                If respStr.Substring(10, 1) <> ChrW(6) Then
                    ' Example: "64" gives 100 and "0F" gives 15; the reply needs at least 12
                    ' characters.
                    m_FlowRegulate.Read = CInt("&H" & respStr.Substring(10, 2).Trim)
                End If
            End If
            errCode = 0

        Catch ex As Exception
            errCode = -9
        End Try
        Return errCode
    End Function

    '''<summary>Method used to call write function of flow regulate.</summary>
    '''<param name="flow">Parameter to be written.</param>
    '''<returns>0 if function is successful, error code otherwise.</returns>
    Public Overrides Function FlowRegulateWrite(ByVal flow As Integer) As Integer
        ' Writes "HF" as two hex digits with the same echo-and-retry loop used by the other
        ' writes.
        Dim errCode As Integer
        Dim cmd As String
        Dim retryCounter As Integer
        Dim paramStr As String
        Dim respStr As String
        Dim sendCmdErr As Integer

        Try
            m_FlowRegulate.Write = 0
            m_CommTimeOut = g_Setting.TimeOutA
            cmd = "HF"
            ' Example: 100 becomes "64" unchanged and 15 becomes "F" and then "0F".
            paramStr = Hex(flow).PadLeft(2, "0"c)
            respStr = ""

            retryCounter = 1
            Do
                sendCmdErr = MakeCmdStrAndSendCmdStr(cmd, "W", paramStr, ChrW(4), respStr, 10)
                If sendCmdErr <> 0 Then
                    errCode = sendCmdErr
                    Exit Try
                ElseIf paramStr = respStr.Substring(10, paramStr.Length) Then
                    Exit Do
                End If
                If retryCounter > g_Setting.MaxRetry Then
                    errCode = -5
                    Exit Try
                End If
                retryCounter += 1
            Loop
            ' Parses the two echoed characters, so "0F" gives 15.
            m_FlowRegulate.Write = CInt("&H" & respStr.Substring(10, 2).Trim)
            errCode = 0

        Catch ex As Exception
            ' Any exception, including a failed hex parse of the echo, gives -9 and leaves
            ' m_FlowRegulate.Write at 0.
            errCode = -9
        End Try
        Return errCode
    End Function

#End Region

End Class
