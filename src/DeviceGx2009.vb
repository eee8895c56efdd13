' Drives a four-sensor gas detector in a cradle channel. Framed text commands read and write
' identity, calibration and bump settings. A chunked transfer copies 0x80000 bytes of flash into a
' file, and file readers turn address regions of a dump into database rows and trend files.
' Command methods return 0, a negative protocol code, -5 when a write's echo never matches, or -9
' from their exception handler. Each file reader opens a transaction, walks its region page by
' page and commits or rolls back as a whole. Interval and alarm parsing share GasBase, GasLists,
' TimeCount and the event counters, so ClearIntervalBuffer runs before SetHeader, and SetHeader
' before the record parsers.
Option Explicit On 
Imports CalibrationStation.General
Imports System.IO

Public Class DeviceGX2009
    Inherits DeviceGX2003

    ''' <summary>
    ''' Header values of the log being parsed, shared by every sensor. SetHeader fills them,
    ''' SetTrailer adds Last, and ClearIntervalBuffer resets them. The six alarm limits keep the raw
    ''' two-byte value or -121 and are not scaled by a decimal-point count.
    ''' </summary>
    Private Structure GasIntervalBaseInfoType
        Dim Names As String 'Sample ID
        Dim LogNo As Long '(0-n)
        Dim Dates As Date 'First sample date
        Dim Last As Date 'Last sample date
        Dim UserID As String '16 chars
        Dim StationID As String '16 chars
        Dim SerialNo As String '20 chars
        Dim FolderID As String
        Dim Interval As Long 'Interval time in seconds (Max=32767)
        Dim Sampling As Integer
        Dim Dcount As Long 'Maximum Samples
        Dim LunchBreak As Integer 'Lunch Break (0/1)
        Dim LEL_lo As Long 'Low alarm (LEL %)!!!
        Dim LEL_hi As Long 'HiGH alarm (LEL %)!!!
        Dim ppm_lo As Long 'Low alarm (ppm/ppb)
        Dim ppm_hi As Long 'HiGH alarm (ppm/ppb)
        Dim vol_lo As Long 'Low alarm (vol%)
        Dim vol_hi As Long 'HiGH alarm (vol%)
    End Structure

    ''' <summary>
    ''' Per-sensor settings and trailer statistics for the log being parsed. Scaled values are the
    ''' raw big-endian two-byte reading divided by 10 to the power Points. CanInsert marks sensors
    ''' whose T_LOG_HEAD row was created in this run, so later updates touch only those rows.
    ''' </summary>
    Private Structure GasIntervalListDataType
        Dim Names As String 'Sensor ID
        Dim FullScale As Single
        Dim Digit As Single
        Dim Points As Integer 'Full scale points (0-3)
        Dim Units As String 'Measure unit
        Dim Avr As Single 'Average value for sensor
        Dim Max As Single 'Max value for sensor
        Dim Min As Single 'Min value for sensor
        Dim MaxDate As Date 'Max date&time for Max
        Dim MinDate As Date 'Min date&time for Min
        ''' <summary>
        ''' Set to True only by SetHeader, for sensors whose block appears in the header. The
        ''' readers take the first enabled sensor to decide whether a log is new.
        ''' </summary>
        Dim Enabled As Boolean
        ''' <summary>
        ''' Warning, Alarm, Stel and Twa hold scaled limits, or -121, -118 or -101 when the flash
        ''' holds the byte pairs 0xDDDD, 0xFEFE or 0xFFFF. Ratio uses only the 0xDDDD case.
        ''' </summary>
        Dim Warning As Single
        Dim Alarm As Single
        Dim Stel As Single
        Dim Twa As Single
        Dim Ratio As Single
        ''' <summary>
        ''' SetHeader sets this only when typ is not 2. ClearIntervalBuffer leaves it as it was.
        ''' </summary>
        Dim CanInsert As Boolean 'FLASH/INTERVAL completely downloaded &/or duplicate log
    End Structure

    ''' <summary>
    ''' Shared by all parsing helpers. It always describes whichever header SetHeader read last.
    ''' </summary>
    Private GasBase As GasIntervalBaseInfoType
    ''' <summary>
    ''' Four slots, indexes 0 to 3, written to the database as SENSOR_NO 1 to 4.
    ''' </summary>
    Private GasLists(3) As GasIntervalListDataType
    ''' <summary>
    ''' Per-sensor sample counters. Each concentration sample adds one, and the count times
    ''' GasBase.Interval gives that sample's offset in seconds from GasBase.Dates.
    ''' </summary>
    Private TimeCount(3) As Long
    ''' <summary>
    ''' Counts distinct event instants in the current log. It is added to TimeCount whenever
    ''' SAM_COUNT is written.
    ''' </summary>
    Private cntEvent As Integer
    ''' <summary>
    ''' Date and sensor list of the last counted event. SetData uses them so that one instant shared
    ''' by several sensors is counted once.
    ''' </summary>
    Private curDate As Date
    Private curGasNo As String

    ''' <summary>
    ''' Fixes the sensor, command and data counts at four and sizes m_Sensor to match. Loops over
    ''' SensorCmdCount and m_SensorDataCount therefore cover slots 0 to 3, the same range as
    ''' GasLists and TimeCount.
    ''' </summary>
    Public Sub New(ByVal cdlChannel As Short)
        MyBase.New(cdlChannel)
        PortName = g_Setting.Port
        m_SensorCount = 4
        m_SensorCmdCount = 4
        m_SensorDataCount = 4
        m_Model = "GX-2009"
        m_CradleChannel = cdlChannel
        ReDim m_Sensor(m_SensorCmdCount - 1)
    End Sub
    ''' <summary>
    ''' Sends one framed command and leaves the raw binary reply in retBin. The reply's header echo,
    ''' payload checksum and status character are checked before it is accepted. The result is 0 on
    ''' success, -1 timeout, -2 checksum, -3 NAK, -4 header mismatch, -5 SUB, or another code from
    ''' SendCommand. A -5 ends at once without a retry. Other failures are retried up to MaxRetry
    ''' attempts, and then the last code is logged and returned.
    ''' </summary>
    Public Function SendStrReceiveBin(ByVal cmd As String, ByVal subcmd As String, ByVal data As String, ByVal endStr As String, ByRef retBin() As Byte) As Integer
        Dim ret As Integer
        'Set COM Parameter

        If m_CradleChannel <> g_LastCradle Then
            ' Cradle timeouts go out only when this channel differs from the last channel any
            ' device used. A run of commands on one channel pays for this write once.
            g_Stations.ItemFromAddress(1).CradleTimeoutAControlWrite(g_Setting.CradleTimeOutA, g_Setting.CradleTimeOutB)
            g_LastCradle = m_CradleChannel
        End If
        'Make Command String
        Dim [Cstr] As String
        ' The address goes out as two hex digits and the channel as two decimal digits. Address 10
        ' on channel 3 gives "0A03".
        Dim strAddress As String = Hex(Station.Address).PadLeft(2, "0"c)
        Dim strChannel As String = CStr(m_CradleChannel).PadLeft(2, "0"c)

        ' The frame is STX, address, channel, command, comma, subcommand, comma, data and ETX,
        ' followed by the CalculateSum checksum and the terminator. With a two-letter command and
        ' a one-letter subcommand, the first 10 characters end at the second comma, which is what
        ' the reply header check compares.
        [Cstr] = Chr(2) & strAddress & strChannel & cmd & "," & subcmd & "," & data & Chr(3)
        [Cstr] = [Cstr] & CalculateSum([Cstr]) & endStr
        Dim cntTry As Integer = 1
        Dim errStr As String
        Do
            ' This check runs before each attempt, so at most MaxRetry frames are sent. The logged
            ' message names the code left by the final attempt.
            If cntTry > g_Setting.MaxRetry Then
                errStr = "Command " & cmd & " "
                Select Case ret
                    Case -1
                        errStr &= "Timeout error"
                    Case -2
                        errStr &= "Check sum error"
                    Case -3
                        errStr &= "Response error"
                    Case -4
                        errStr &= "Header error"
                    Case Else
                        errStr &= "COM error"
                End Select
                g_AppLog.WriteLine( _
                    AppLog.EnumLogMode.RELEASE, _
                    errStr)
                Exit Do
            End If
            ' Writes the channel, command and attempt number to the main form's log list before
            ' the exchange, and again with the result after it.
            g_MainForm.WriteLogList(2, "#" & strChannel & " [ " & cmd & " " & subcmd & " (" & cntTry & ") ]")

            g_LastCommand = cmd & "," & subcmd

            ' The port indicator is on only while SendCommand runs.
            g_MainForm.SetPortSignal = True
            ret = Me.SendCommand([Cstr], retBin)
            g_MainForm.SetPortSignal = False
            ' Timeouts are logged on every attempt, not only on the last one.
            If ret = -1 Then
                errStr = "Command " & cmd & " Timeout error"
                g_AppLog.WriteLine( _
                    AppLog.EnumLogMode.RELEASE, _
                    errStr)
            End If

            'Make Response String
            Dim Rstr As String = ""
            ' Copies at most the first 24 reply bytes as characters and stops at EOT, CR or ETB.
            ' This is the text header; the binary payload starts at byte 24.
            Dim i As Integer = 0
            Do
                If retBin(i) = &H4 Or retBin(i) = &HD Or retBin(i) = &H17 Then
                    Exit Do
                End If
                Rstr &= Chr(retBin(i))
                i += 1
            Loop Until i = 24
            If ret = 0 Then
                ' The header must be at least 16 characters, begin with STX, repeat the first 10
                ' characters of the sent frame, and repeat the 6-character data field at position
                ' 10. Any miss becomes -4, so data must be exactly six characters for a match.
                If Rstr.Length < 16 Then ret = -4
                If ret = 0 AndAlso Rstr.Substring(0, 1) <> Chr(2) Then ret = -4
                If ret = 0 AndAlso Rstr.Substring(0, 10) <> [Cstr].Substring(0, 10) Then
                    ret = -4
                End If
                If ret = 0 AndAlso Rstr.Substring(10, 6) <> data Then ret = -4
            End If
            If ret = 0 Then
                ' The payload length is the three decimal digits at positions 20-22, and the
                ' expected checksum is the two hex digits at 17-18. Only payload bytes from index
                ' 24 onward are summed.
                Dim NumOfData As Integer = CInt(Val(Rstr.Substring(20, 3)))
                Dim ChkSum As String = Rstr.Substring(17, 2)

                Dim sum As Integer = 0
                For i = 24 To 24 + NumOfData - 1
                    sum += retBin(i)
                Next i
                ' The checksum is the low byte of the two's complement of the sum. A sum of 0x1A3
                ' gives Hex(-419) = "FFFFFE5D", kept as "5D", and 0xA3 + 0x5D wraps to 0x00.
                Dim CalcSum As String = Strings.Right(Hex(-sum), 2).PadLeft(2, "0"c)
                If ChkSum <> CalcSum Then
                    ret = -2
                End If
            End If
            If ret = 0 Then
                Dim iDx As Int16 = 10
                ' Position 10 holding NAK gives -3 and holding SUB gives -5.
                If Rstr.Substring(iDx, 1) = Chr(21) Then ret = -3
                If Rstr.Substring(iDx, 1) = Chr(26) Then ret = -5
            End If
            g_MainForm.WriteLogList(2, "#" & strChannel & " [ " & cmd & " " & subcmd & " (" & cntTry & ") -> " & ret & " ]")


            ' Success and -5 both leave the loop. Every other code, including -3, leads to another
            ' attempt.
            If ret = 0 _
                Or ret = -5 Then
                Exit Do
            End If

            [Cstr] = Chr(2) & strAddress & strChannel & cmd & "," & subcmd & "," & data & Chr(3)
            [Cstr] = [Cstr] & CalculateSum([Cstr]) & endStr

            'Retry Communication
            cntTry += 1
        Loop
        Return ret
    End Function
    ''' <summary>
    ''' Checks a received string's checksum. The text up to and including ETX is passed to
    ''' CalculateSum, and the result is compared with the two characters just before the final
    ''' character.
    ''' </summary>
    Private Function ChechSum(ByVal cmdStr As String) As Boolean
        Dim cmdDat As String = cmdStr.Substring(0, InStr(cmdStr, Chr(3)))
        Dim strChkSum As String = cmdStr.Substring(cmdStr.Length - 3, 2)
        If CalculateSum(cmdDat) = strChkSum Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Reads the serial number that the reply carries as 20 characters from position 10.
    ''' </summary>
    Public Overrides Function SerialNumberRead() As Integer
        Try
            ' Cleared first, so a failed call leaves Nothing rather than the value from an earlier
            ' call. Every read and write here starts the same way.
            Me.m_SerialNumber.Read = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "IN"
            Dim subcmd As String = "R"
            Dim data As String = ""
            Dim RetBin As String = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)
            If ret <> 0 Then
                Return ret
            End If
            ' Payload fields start at character 10, after the echoed header. Padding spaces are
            ' trimmed off.
            Me.m_SerialNumber.Read = RetBin.Substring(10, 20).Trim
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes a serial number padded to 20 characters and resends it until the reply echoes it
    ''' exactly at position 10. A transport error returns at once. A mismatch returns -5 after
    ''' MaxRetry + 1 sends; with MaxRetry 2, a device that keeps echoing something else gets the
    ''' frame three times.
    ''' </summary>
    Public Overrides Function SerialNumberWrite(ByVal sno As String) As Integer
        Try
            Me.m_SerialNumber.Write = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "IN"
            Dim subcmd As String = "W"
            ' The padding makes the field a fixed length, so the echo comparison covers all 20
            ' characters, trailing spaces included.
            Dim data As String = sno.PadRight(20)
            Dim RetBin As String = ""
            Dim ret As Integer

            Dim cntTry As Integer = 1
            Do
                ret = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

                If ret <> 0 Then
                    Return ret
                End If
                ' A differing echo is treated as an unapplied write and the same frame is sent
                ' again.
                If data = RetBin.Substring(10, data.Length) Then
                    Exit Do
                End If

                ' Checked after the comparison, so the first send does not count against MaxRetry.
                If cntTry > g_Setting.MaxRetry Then
                    Return -5
                End If
                cntTry += 1
            Loop

            ' The trimmed echo, not the argument, becomes Write, so Write shows what the device
            ' confirmed.
            Me.m_SerialNumber.Write = RetBin.Substring(10, 20).Trim
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Same exchange as SerialNumberRead, but with HN and the type number as data; type 2 is sent
    ''' as "2".
    ''' </summary>
    Public Overrides Function TemporarySerialNumberRead(ByVal type As Short) As Integer
        Try
            Me.m_TemporarySerialNumber.Read = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "HN"
            Dim subcmd As String = "R"
            ' The type is sent as its plain decimal text with no padding.
            Dim data As String = CStr(type)
            Dim RetBin As String = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)
            If ret <> 0 Then
                Return ret
            End If
            Me.m_TemporarySerialNumber.Read = RetBin.Substring(10, 20).Trim
            Return 0
        Catch ex As Exception
            Return -9

        End Try
    End Function
    ''' <summary>
    ''' Mirrors SerialNumberWrite for HN, including the 20-character padding, echo retry and -5
    ''' result.
    ''' </summary>
    Public Overrides Function TemporarySerialNumberWrite(ByVal sno As String) As Integer
        Try
            Me.m_TemporarySerialNumber.Write = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "HN"
            Dim subcmd As String = "W"
            ' Twenty characters, matching the 20 characters that TemporarySerialNumberRead takes
            ' back.
            Dim data As String = sno.PadRight(20)
            Dim RetBin As String = ""
            Dim ret As Integer

            Dim cntTry As Integer = 1
            Do
                ret = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

                If ret <> 0 Then
                    Return ret
                End If
                If data = RetBin.Substring(10, data.Length) Then
                    Exit Do
                End If

                If cntTry > g_Setting.MaxRetry Then
                    Return -5
                End If
                cntTry += 1
            Loop

            Me.m_TemporarySerialNumber.Write = RetBin.Substring(10, 20).Trim

            Return 0
        Catch ex As Exception
            Return -9

        End Try
    End Function
    ''' <summary>
    ''' The station ID comes back as 16 characters from position 10.
    ''' </summary>
    Public Overrides Function StationIDRead() As Integer
        Try
            Me.m_StationID.Read = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XS"
            Dim subcmd As String = "R"
            Dim data As String = ""
            Dim RetBin As String = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If
            ' Sixteen characters, the width that StationIDWrite pads to.
            Me.m_StationID.Read = RetBin.Substring(10, 16).Trim
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Pads the station ID to 16 characters and resends until it is echoed, as the serial write
    ''' does. The trimmed 16-character echo is stored in Write.
    ''' </summary>
    Public Overrides Function StationIDWrite(ByVal sid As String) As Integer
        Try
            Me.m_StationID.Write = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XS"
            Dim subcmd As String = "W"
            ' A station ID longer than 16 characters is not cut, and the echo must then match its
            ' full length.
            Dim data As String = sid.PadRight(16)
            Dim RetBin As String = ""
            Dim ret As Integer

            Dim cntTry As Integer = 1
            Do
                ret = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

                If ret <> 0 Then
                    Return ret
                End If
                If data = RetBin.Substring(10, data.Length) Then
                    Exit Do
                End If

                If cntTry > g_Setting.MaxRetry Then
                    Return -5
                End If
                cntTry += 1
            Loop

            Me.m_StationID.Write = RetBin.Substring(10, 16).Trim

            Return 0
        Catch ex As Exception
            Return -9

        End Try
    End Function
    ''' <summary>
    ''' Same exchange as StationIDRead with XZ. The user ID is 16 characters at position 10.
    ''' </summary>
    Public Overrides Function UserIDRead() As Integer
        Try
            Me.m_UserID.Read = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XZ"
            Dim subcmd As String = "R"
            Dim data As String = ""
            Dim RetBin As String = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If
            Me.m_UserID.Read = RetBin.Substring(10, 16).Trim

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Same echo-and-retry pattern as StationIDWrite, with XZ and a 16-character user ID.
    ''' </summary>
    Public Overrides Function UserIDWrite(ByVal uid As String) As Integer
        Try
            Me.m_UserID.Write = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "XZ"
            Dim subcmd As String = "W"
            ' Padding keeps the field at 16 characters, so the echo check compares a fixed-width
            ' value.
            Dim data As String = uid.PadRight(16)
            Dim RetBin As String = ""
            Dim ret As Integer

            Dim cntTry As Integer = 1
            Do
                ret = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

                If ret <> 0 Then
                    Return ret
                End If
                If data = RetBin.Substring(10, data.Length) Then
                    Exit Do
                End If

                If cntTry > g_Setting.MaxRetry Then
                    Return -5
                End If
                cntTry += 1
            Loop
            Me.m_UserID.Write = RetBin.Substring(10, 16).Trim

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' The period arrives as four hex digits, so "00B4" becomes 180.
    ''' </summary>
    Public Overrides Function CalibrationPeriodRead() As Integer
        Dim cmd As String
        Dim subcmd As String
        Dim data As String
        Dim RetBin As String
        Try
            Me.m_CalibrationPeriod.Read = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SC"
            subcmd = "R"
            data = ""
            RetBin = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)
            If ret <> 0 Then
                Return ret
            End If
            ' An ACK at position 10 means the device sent no value. Read then stays Nothing, yet
            ' the call still returns 0.
            If RetBin.Substring(10, 1) <> Chr(6) Then
                Me.m_CalibrationPeriod.Read = CInt("&H" & RetBin.Substring(10, 4).Trim)
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes the period as hex and keeps resending until the device echoes the same text. The
    ''' value read back from the echo goes into Write.
    ''' </summary>
    Public Overrides Function CalibrationPeriodWrite(ByVal calibrationPeriod As Integer) As Integer
        Try
            Me.m_CalibrationPeriod.Write = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "SC"
            Dim subcmd As String = "W"
            ' Sent as at least four uppercase hex digits, so 180 becomes "00B4".
            Dim data As String = Hex(calibrationPeriod).PadLeft(4, "0"C)
            Dim RetBin As String = ""
            Dim ret As Integer

            Dim cntTry As Integer = 1
            Do
                ret = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

                If ret <> 0 Then
                    Return ret
                End If
                If data = RetBin.Substring(10, data.Length) Then
                    Exit Do
                End If

                If cntTry > g_Setting.MaxRetry Then
                    Return -5
                End If
                cntTry += 1
            Loop

            ' Parsed from the echo as hex, the inverse of the encoding above.
            Me.m_CalibrationPeriod.Write = CInt("&H" & RetBin.Substring(10, 4).Trim)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Copies device flash into a file of 0x80000 bytes. It asks for chunks at increasing offsets
    ''' through SendStrReceiveBin and writes each payload in order.
    ''' </summary>
    Public Overrides Function FlashMemoryDumpRead(ByVal filename As String) As Integer
        Try
            Me.m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "EP"
            Dim subcmd As String = "R"
            Dim data As String = ""
            Dim RetBin(511) As Byte
            Dim RetBin2(127) As Byte

            'Open dump file
            'Check exist or Create
            Call InitializeBinary(filename, &H80000)

            ' The file is opened, not created, so InitializeBinary must have made it. Writes begin
            ' at position 0 and overwrite the file in place.
            Dim Tfno As New FileStream(filename, FileMode.Open)
            Dim Vfno As New BinaryWriter(Tfno, System.Text.Encoding.ASCII)

            Dim st As Integer
            Dim ret As Integer
            Dim RBIN As String
            Dim Number As Integer

            Try
                'Loop unitl 512k.
                Dim cnt As Integer = 0
                Do

                    ' The offset goes out as six decimal digits, so 512 becomes "000512". This
                    ' also satisfies the 6-character data echo check in SendStrReceiveBin.
                    RBIN = Strings.Right("00" & "0000" & CStr(cnt), 6)
                    ret = SendStrReceiveBin(cmd, subcmd, RBIN, EOT, RetBin)

                    If ret <> 0 Then
                        Return ret
                    End If

                    Dim Num As String = ""
                    ' When byte 19 of the reply is the character "1", the chunk's last byte is
                    ' overwritten with 0x02 before it is written.
                    Dim Sub64K As Boolean = IIf(Chr(RetBin(19)) = "1", True, False)
                    ' The chunk length is the three ASCII digits at bytes 20-22, and the data
                    ' starts at byte 24, the same layout that SendStrReceiveBin checksums.
                    For st = 20 To 22
                        Num = Num & Chr(RetBin(st))
                    Next st
                    Number = Val(Num)
                    RetBin2 = New Byte(Number - 1) {}
                    For st = 0 To Number - 1
                        RetBin2(st) = RetBin(24 + st)
                    Next st
                    ' Applied after the copy, so the reply buffer itself is unchanged.
                    If Sub64K Then
                        RetBin2(Number - 1) = &H2
                    End If
                    Vfno.Write(RetBin2)

                    g_AppLog.WriteLine( _
                        AppLog.EnumLogMode.RELEASE, _
                        "Get FLASH Image " & RBIN)

                    ' The offset grows by the length actually returned, so the loop ends only when
                    ' the running total lands exactly on 0x80000.
                    cnt = cnt + Number
                Loop While cnt <> &H80000 '512k byte
            Finally
                ' Closing the writer also closes the FileStream, and this runs on the early return
                ' for a failed chunk as well.
                Vfno.Close()
            End Try

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine( _
                AppLog.EnumLogMode.RELEASE, _
                ex.Message & vbNewLine & ex.StackTrace)
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends a gas table with one entry per element of gas, then rebuilds m_AllGasData.Write from
    ''' the reply. The reply is read as four 19-character slots. unit, fullscale and digit need at
    ''' least as many elements as gas.
    ''' </summary>
    Public Overrides Function AllGasDataWrite(ByVal strUse As String, ByVal gas() As String, ByVal unit() As String, ByVal fullscale() As String, ByVal digit() As String) As Integer
        Try
            ' Sized to four slots before the exchange, so a failed call leaves empty arrays of the
            ' right length.
            ReDim Me.m_AllGasData.Write.GasName(Me.SensorCmdCount - 1)
            ReDim Me.m_AllGasData.Write.Unit(Me.SensorCmdCount - 1)
            ReDim Me.m_AllGasData.Write.FullScale(Me.SensorCmdCount - 1)
            ReDim Me.m_AllGasData.Write.Degit(Me.SensorCmdCount - 1)


            Me.m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "GJ"
            Dim subcmd As String = "W"
            Dim data As String = ""
            Dim comma As String = ""
            Dim i As Integer
            For i = 0 To gas.GetUpperBound(0)
                ' Each entry is 18 characters: name left-justified in 4, full scale and digit
                ' right-justified in 5 each, unit left-justified in 4. "CH4" with "100", "1" and
                ' "%LEL" gives "CH4   100    1%LEL". Entries are separated by commas.
                data = data & comma & gas(i).PadRight(4)

                data = data & fullscale(i).PadLeft(5)
                data = data & digit(i).PadLeft(5)


                data = data + unit(i).PadRight(4)

                comma = ","
            Next i

            Dim RetBin As String = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If
            For i = 1 To SensorCmdCount
                ' Slot i starts at 10 + (i - 1) * 19 because each 18-character field is followed
                ' by a comma, so slot 2 starts at 29.
                Dim dat As String = CStr(RetBin.Substring(10 + (i - 1) * 19, 18))
                ' Eighteen asterisks mark an empty slot. It is stored as a blank name and unit
                ' with zero scale and digit.
                If dat = "".PadRight(18, "*"C) Then
                    Me.m_AllGasData.Write.GasName(i - 1) = ""
                    Me.m_AllGasData.Write.Unit(i - 1) = ""
                    Me.m_AllGasData.Write.FullScale(i - 1) = 0
                    Me.m_AllGasData.Write.Degit(i - 1) = 0
                Else
                    Me.m_AllGasData.Write.GasName(i - 1) = CStr(dat.Substring(0, 4).Trim)
                    ' "VOL%" is lowered to "vol%", the spelling SetHeader produces when it reads
                    ' the flash header.
                    If CStr(dat.Substring(14, 4).Trim) = "VOL%" Then
                        Me.m_AllGasData.Write.Unit(i - 1) = CStr(dat.Substring(14, 4).Trim.ToLower)
                    Else
                        Me.m_AllGasData.Write.Unit(i - 1) = CStr(dat.Substring(14, 4).Trim)
                    End If
                    ' Full scale and digit are read back from the same 5-character columns they
                    ' were sent in.
                    Me.m_AllGasData.Write.FullScale(i - 1) = CSng(dat.Substring(4, 5).Trim)
                    Me.m_AllGasData.Write.Degit(i - 1) = CSng(dat.Substring(9, 5).Trim)
                End If
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' The destination is a single digit at position 10.
    ''' </summary>
    Public Overrides Function DestinationRead() As Integer
        Dim cmd As String
        Dim subcmd As String
        Dim data As String
        Dim RetBin As String
        Try
            Me.m_destination.Read = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            cmd = "UJ"
            subcmd = "R"
            data = ""
            RetBin = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If
            ' An ACK at position 10 means no value, so Read stays Nothing.
            If RetBin.Substring(10, 1) <> Chr(6) Then
                Me.m_destination.Read = CInt(RetBin.Substring(10, 1).Trim)
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' There is no Try block, so a conversion failure on the reply reaches the caller instead of
    ''' becoming -9. On success, Write and Read both hold the confirmed digit.
    ''' </summary>
    Public Overrides Function DestinationWrite(ByVal Destination As Integer) As Integer
        Me.m_destination.Write = Nothing

        Me.m_CommTimeOut = g_Setting.TimeOutA
        Dim cmd As String = "UJ"
        Dim subcmd As String = "W"
        Dim data As String = CStr(Destination)
        Dim RetBin As String = ""
        Dim ret As Integer

        Dim cntTry As Integer = 1
        Do
            ret = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If
            If data = RetBin.Substring(10, data.Length) Then
                Exit Do
            End If

            If cntTry > g_Setting.MaxRetry Then
                Return -5
            End If
            cntTry += 1
        Loop
        ' Only the first reply character is parsed, so multi-digit values do not round-trip here.
        Me.m_destination.Write = CInt(RetBin.Substring(10, 1).Trim)
        Me.m_destination.Read = Me.m_destination.Write

        Return 0
    End Function
    ''' <summary>
    ''' Same single-digit read as DestinationRead, using SJ.
    ''' </summary>
    Public Overrides Function AutoZeroRead() As Integer
        Dim cmd As String
        Dim subcmd As String
        Dim data As String
        Dim RetBin As String
        Try
            Me.m_AutoZero.Read = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SJ"
            subcmd = "R"
            data = ""
            RetBin = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)
            If ret <> 0 Then
                Return ret
            End If
            If RetBin.Substring(10, 1) <> Chr(6) Then
                Me.m_AutoZero.Read = CInt(RetBin.Substring(10, 1).Trim)
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Same echo-and-retry write as DestinationWrite with SJ. Exceptions also reach the caller, and
    ''' Read is set to the confirmed value.
    ''' </summary>
    Public Overrides Function AutoZeroWrite(ByVal AutoZero As Integer) As Integer
        Me.m_AutoZero.Write = Nothing

        Me.m_CommTimeOut = g_Setting.TimeOutA
        Dim cmd As String = "SJ"
        Dim subcmd As String = "W"
        Dim data As String = CStr(AutoZero)
        Dim RetBin As String = ""
        Dim ret As Integer

        Dim cntTry As Integer = 1
        Do
            ret = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If
            If data = RetBin.Substring(10, data.Length) Then
                Exit Do
            End If

            If cntTry > g_Setting.MaxRetry Then
                Return -5
            End If
            cntTry += 1
        Loop
        Me.m_AutoZero.Write = CInt(RetBin.Substring(10, 1).Trim)
        Me.m_AutoZero.Read = Me.m_AutoZero.Write

        Return 0
    End Function
    ''' <summary>
    ''' Same single-digit read as DestinationRead, using SG.
    ''' </summary>
    Public Overrides Function DemandZeroRead() As Integer
        Dim cmd As String
        Dim subcmd As String
        Dim data As String
        Dim RetBin As String
        Try
            Me.m_DemandZero.Read = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            cmd = "SG"
            subcmd = "R"
            data = ""
            RetBin = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)
            If ret <> 0 Then
                Return ret
            End If
            If RetBin.Substring(10, 1) <> Chr(6) Then
                Me.m_DemandZero.Read = CInt(RetBin.Substring(10, 1).Trim)
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Same echo-and-retry write as DestinationWrite with SG, and with no exception handler.
    ''' </summary>
    Public Overrides Function DemandZeroWrite(ByVal DemandZero As Integer) As Integer
        Me.m_DemandZero.Write = Nothing

        Me.m_CommTimeOut = g_Setting.TimeOutA
        Dim cmd As String = "SG"
        Dim subcmd As String = "W"
        Dim data As String = CStr(DemandZero)
        Dim RetBin As String = ""
        Dim ret As Integer

        Dim cntTry As Integer = 1
        Do
            ret = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If
            If data = RetBin.Substring(10, data.Length) Then
                Exit Do
            End If

            If cntTry > g_Setting.MaxRetry Then
                Return -5
            End If
            cntTry += 1
        Loop
        Me.m_DemandZero.Write = CInt(RetBin.Substring(10, 1).Trim)
        Me.m_DemandZero.Read = Me.m_DemandZero.Write

        Return 0
    End Function
    ''' <summary>
    ''' The reply carries a one-digit used flag at position 10, a comma, and a 4-character password
    ''' at position 12.
    ''' </summary>
    Public Overrides Function UserPasswordRead() As Integer
        Dim cmd As String
        Dim subcmd As String
        Dim data As String
        Dim RetBin As String
        Try
            Me.m_UserPassword.Read = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            cmd = "MP"
            subcmd = "R"
            data = ""
            RetBin = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)
            If ret <> 0 Then
                Return ret
            End If
            ' An ACK at position 10 leaves both fields unset while the call still returns 0.
            If RetBin.Substring(10, 1) <> Chr(6) Then
                Me.m_UserPassword.Read.Used = CInt(RetBin.Substring(10, 1).Trim)
                Me.m_UserPassword.Read.Passwd = CStr(RetBin.Substring(12, 4).Trim)

            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Writes the flag and password, resends until the whole string is echoed, then stores the
    ''' echoed fields in both Write and Read. There is no exception handler.
    ''' </summary>
    Public Overrides Function UserPasswordWrite(ByVal Used As Integer, ByVal Passwd As String) As Integer
        Me.m_UserPassword.Write = Nothing

        Me.m_CommTimeOut = g_Setting.TimeOutA
        Dim cmd As String = "MP"
        Dim subcmd As String = "W"
        ' Sent as flag, comma, password, for example "1,1234". The echo check compares the full
        ' string.
        Dim data As String = CStr(Used) & "," & Passwd
        Dim RetBin As String = ""
        Dim ret As Integer

        Dim cntTry As Integer = 1
        Do
            ret = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If
            If data = RetBin.Substring(10, data.Length) Then
                Exit Do
            End If

            If cntTry > g_Setting.MaxRetry Then
                Return -5
            End If
            cntTry += 1
        Loop
        Me.m_UserPassword.Write.Used = CInt(RetBin.Substring(10, 1).Trim)
        Me.m_UserPassword.Write.Passwd = CStr(RetBin.Substring(12, 4).Trim)
        Me.m_UserPassword.Read.Used = Me.m_UserPassword.Write.Used
        Me.m_UserPassword.Read.Passwd = Me.m_UserPassword.Write.Passwd

        Return 0
    End Function
    ''' <summary>
    ''' Sends the value once with JB and reports only the transport result. It performs no echo
    ''' check and stores no value.
    ''' </summary>
    Public Overrides Function DischargeWrite(ByVal dat As Integer) As Integer
        Try
            Me.m_UserPassword.Read = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "JB"
            Dim subcmd As String = "W"
            Dim data As String = CStr(dat)
            Dim RetBin As String = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' A one-digit value at position 10. As in the other bump reads here, BumpVer is set only after
    ''' a successful reply.
    ''' </summary>
    Public Overrides Function BumpRemainderRead() As Integer
        Try
            Me.m_BumpRemainder.Read = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "BJ"
            Dim subcmd As String = "R"
            Dim data As String = ""
            Dim RetBin As String = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If
            Me.m_BumpRemainder.Read = CInt(RetBin.Substring(10, 1).Trim)
            ' Reached only after the command succeeded and the digit parsed, since both earlier
            ' failures leave the method first.
            Me.BumpVer = True

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Uses the usual echo-and-retry pattern, but the confirmed value goes into Read and Write is
    ''' not set. There is no exception handler.
    ''' </summary>
    Public Overrides Function BumpRemainderWrite(ByVal BumpRemainder As Integer) As Integer
        Me.m_CommTimeOut = g_Setting.TimeOutA
        Dim cmd As String = "BJ"
        Dim subcmd As String = "W"
        Dim data As String = CStr(BumpRemainder)
        Dim RetBin As String = ""
        Dim ret As Integer

        Dim cntTry As Integer = 1
        Do
            ret = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If
            If data = RetBin.Substring(10, data.Length) Then
                Exit Do
            End If

            If cntTry > g_Setting.MaxRetry Then
                Return -5
            End If
            cntTry += 1
        Loop
        ' Read from the echo, so Read shows what the device accepted.
        Me.m_BumpRemainder.Read = CInt(RetBin.Substring(10, 1).Trim)

        Return 0
    End Function
    ''' <summary>
    ''' The limit arrives as four hex digits.
    ''' </summary>
    Public Overrides Function BumpLimitRead() As Integer
        Try
            Me.m_BumpLimit.Read = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "BK"
            Dim subcmd As String = "R"
            Dim data As String = ""
            Dim RetBin As String = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If
            ' Parsed as hex, so "001E" gives 30.
            Me.m_BumpLimit.Read = CInt("&H" & RetBin.Substring(10, 4).Trim)
            Me.BumpVer = True

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Sends the limit as hex and stores the echoed value in Read after the echo matches.
    ''' </summary>
    Public Overrides Function BumpLimitWrite(ByVal BumpLimit As Integer) As Integer
        Me.m_CommTimeOut = g_Setting.TimeOutA
        Dim cmd As String = "BK"
        Dim subcmd As String = "W"
        ' Four hex digits, so 30 becomes "001E".
        Dim data As String = Hex(BumpLimit).PadLeft(4, "0"C)
        Dim RetBin As String = ""
        Dim ret As Integer

        Dim cntTry As Integer = 1
        Do
            ret = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If
            If data = RetBin.Substring(10, data.Length) Then
                Exit Do
            End If

            If cntTry > g_Setting.MaxRetry Then
                Return -5
            End If
            cntTry += 1
        Loop
        Me.m_BumpLimit.Read = CInt("&H" & RetBin.Substring(10, 4).Trim)

        Return 0
    End Function
    ''' <summary>
    ''' A one-digit value at position 10, with BumpVer set on success.
    ''' </summary>
    Public Overrides Function BumpDueActRead() As Integer
        Try
            Me.m_BumpDueAct.Read = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "BL"
            Dim subcmd As String = "R"
            Dim data As String = ""
            Dim RetBin As String = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If
            Me.m_BumpDueAct.Read = CInt(RetBin.Substring(10, 1).Trim)
            Me.BumpVer = True

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Echo-and-retry write whose confirmed digit goes into Read.
    ''' </summary>
    Public Overrides Function BumpDueActWrite(ByVal BumpDueAct As Integer) As Integer
        Me.m_CommTimeOut = g_Setting.TimeOutA
        Dim cmd As String = "BL"
        Dim subcmd As String = "W"
        Dim data As String = CStr(BumpDueAct)
        Dim RetBin As String = ""
        Dim ret As Integer

        Dim cntTry As Integer = 1
        Do
            ret = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If
            If data = RetBin.Substring(10, data.Length) Then
                Exit Do
            End If

            If cntTry > g_Setting.MaxRetry Then
                Return -5
            End If
            cntTry += 1
        Loop
        Me.m_BumpDueAct.Read = CInt(RetBin.Substring(10, 1).Trim)

        Return 0
    End Function
    ''' <summary>
    ''' A one-digit value at position 10, with BumpVer set on success.
    ''' </summary>
    Public Overrides Function BumpFunctionRead() As Integer
        Try
            Me.m_BumpFunction.Read = Nothing

            Me.m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "BV"
            Dim subcmd As String = "R"
            Dim data As String = ""
            Dim RetBin As String = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If
            Me.m_BumpFunction.Read = CInt(RetBin.Substring(10, 1).Trim)
            Me.BumpVer = True

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Echo-and-retry write whose confirmed digit goes into Read.
    ''' </summary>
    Public Overrides Function BumpFunctionWrite(ByVal BumpFunction As Integer) As Integer
        Me.m_CommTimeOut = g_Setting.TimeOutA
        Dim cmd As String = "BV"
        Dim subcmd As String = "W"
        Dim data As String = CStr(BumpFunction)
        Dim RetBin As String = ""
        Dim ret As Integer

        Dim cntTry As Integer = 1
        Do
            ret = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If
            If data = RetBin.Substring(10, data.Length) Then
                Exit Do
            End If

            If cntTry > g_Setting.MaxRetry Then
                Return -5
            End If
            cntTry += 1
        Loop
        Me.m_BumpFunction.Read = CInt(RetBin.Substring(10, 1).Trim)

        Return 0
    End Function
    ''' <summary>
    ''' The reply holds four one-digit codes at positions 10, 12, 14 and 16. The first three are
    ''' table indexes turned into numbers, and codes outside a table fall back to its first entry.
    ''' The fourth is stored as it is.
    ''' </summary>
    Public Overrides Function BumpCondRead() As Integer
        Dim cmd As String
        Dim subcmd As String
        Dim data As String
        Dim RetBin As String
        Try
            ' A new structure is made first, so fields from an earlier call never survive a failed
            ' read.
            Me.m_BumpCond = New BaseCommunication.StructureCommandResponse22

            Me.m_CommTimeOut = g_Setting.TimeOutA
            cmd = "BU"
            subcmd = "R"
            data = ""
            RetBin = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)
            If ret <> 0 Then
                Return ret
            End If
            ' Maps code 0-3 to 30, 45, 60 or 90. Code 2 gives 60 and code 7 falls back to 30.
            Select Case CInt(RetBin.Substring(10, 1).Trim)
                Case 0
                    Me.m_BumpCond.BumpTime = 30
                Case 1
                    Me.m_BumpCond.BumpTime = 45
                Case 2
                    Me.m_BumpCond.BumpTime = 60
                Case 3
                    Me.m_BumpCond.BumpTime = 90
                Case Else
                    Me.m_BumpCond.BumpTime = 30
            End Select

            ' Maps code 0-4 to 10 through 50 in steps of 10.
            Select Case CInt(RetBin.Substring(12, 1).Trim)
                Case 0
                    Me.m_BumpCond.threshold = 10
                Case 1
                    Me.m_BumpCond.threshold = 20
                Case 2
                    Me.m_BumpCond.threshold = 30
                Case 3
                    Me.m_BumpCond.threshold = 40
                Case 4
                    Me.m_BumpCond.threshold = 50
                Case Else
                    Me.m_BumpCond.threshold = 10
            End Select
            ' Maps code 0 to 90 and code 1 to 120.
            Select Case CInt(RetBin.Substring(14, 1).Trim)
                Case 0
                    Me.m_BumpCond.BumpFailCalTime = 90
                Case 1
                    Me.m_BumpCond.BumpFailCalTime = 120
                Case Else
                    Me.m_BumpCond.BumpFailCalTime = 90
            End Select
            ' Stored without a table.
            Me.m_BumpCond.BumpFailCal = CInt(RetBin.Substring(16, 1).Trim)

            Me.BumpVer = True
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' The inverse of the BumpCondRead tables, so 60, 20, 120 and 1 become "2,1,1,1". A value
    ''' missing from a table adds nothing for that field: BumpTime 40 with the same other values
    ''' gives ",1,1,1", and the later fields shift position.
    ''' </summary>
    Public Overrides Function BumpCondWrite(ByVal BumpTime As Integer, ByVal threshold As Integer, ByVal BumpFailCalTime As Integer, ByVal BumpFailCal As Integer) As Integer

        Me.m_CommTimeOut = g_Setting.TimeOutA
        Dim cmd As String = "BU"
        Dim subcmd As String = "W"
        Dim ret As Integer
        Dim data As String = ""
        Dim RetBin As String = ""


        ' Starts the data with the first code and no comma. The later fields each add their own
        ' leading comma.
        Select Case BumpTime
            Case 30
                data = "0"
            Case 45
                data = "1"
            Case 60
                data = "2"
            Case 90
                data = "3"
        End Select

        Select Case threshold
            Case 10
                data &= ",0"
            Case 20
                data &= ",1"
            Case 30
                data &= ",2"
            Case 40
                data &= ",3"
            Case 50
                data &= ",4"
        End Select

        Select Case BumpFailCalTime
            Case 90
                data &= ",0"
            Case 120
                data &= ",1"
        End Select
        ' BumpFailCal is sent as its decimal text.
        data &= "," & BumpFailCal

        Dim cntTry As Integer = 1
        Do
            ret = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)
            If ret <> 0 Then
                Return ret
            End If
            If data = RetBin.Substring(10, data.Length) Then
                Exit Do
            End If

            If cntTry > g_Setting.MaxRetry Then
                Return -5
            End If
            cntTry += 1
        Loop

        ' Decodes the echo with the same tables as BumpCondRead, so m_BumpCond holds what the
        ' device confirmed.
        Select Case CInt(RetBin.Substring(10, 1).Trim)
            Case 0
                Me.m_BumpCond.BumpTime = 30
            Case 1
                Me.m_BumpCond.BumpTime = 45
            Case 2
                Me.m_BumpCond.BumpTime = 60
            Case 3
                Me.m_BumpCond.BumpTime = 90
            Case Else
                Me.m_BumpCond.BumpTime = 30
        End Select

        Select Case CInt(RetBin.Substring(12, 1).Trim)
            Case 0
                Me.m_BumpCond.threshold = 10
            Case 1
                Me.m_BumpCond.threshold = 20
            Case 2
                Me.m_BumpCond.threshold = 30
            Case 3
                Me.m_BumpCond.threshold = 40
            Case 4
                Me.m_BumpCond.threshold = 50
            Case Else
                Me.m_BumpCond.threshold = 10
        End Select
        Select Case CInt(RetBin.Substring(14, 1).Trim)
            Case 0
                Me.m_BumpCond.BumpFailCalTime = 90
            Case 1
                Me.m_BumpCond.BumpFailCalTime = 120
            Case Else
                Me.m_BumpCond.BumpFailCalTime = 90
        End Select
        Me.m_BumpCond.BumpFailCal = CInt(RetBin.Substring(16, 1).Trim)

        Return 0
    End Function
    ''' <summary>
    ''' Stores the device's last bump result per sensor as the TEST_NO 0 row of T_TESTLOG. An
    ''' existing row is updated, and otherwise a row is inserted with the given id.
    ''' </summary>
    Public Overrides Function LastBumpRead(ByVal id As Integer, ByVal logOleDB As OleDbCon) As Integer
        Try
            Me.m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "BO"
            Dim subcmd As String = "R"
            Dim data As String = ""
            Dim RetBin As String = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)

            If ret <> 0 Then
                Return ret
            End If
            ' Drops the 10-character header and the last four characters. What remains is
            ' comma-separated 22-character records, one per sensor in order.
            Dim allRead As String = RetBin.Substring(10, RetBin.Length - 10 - 4)
            Dim sNum As Integer = 1
            Do
                ' Sensor numbers count every record, empty ones included, so the third record
                ' always maps to SENSOR_NO 3.
                If allRead = "" Then Exit Do
                Dim iDx As Integer = InStr(allRead, ",")
                Dim Read As String
                If iDx > 0 Then
                    Read = allRead.Substring(0, iDx - 1)
                    allRead = Mid(allRead, iDx + 1)
                Else
                    Read = allRead
                    allRead = ""
                End If
                ' Twenty-two asterisks mark a sensor without a result, and that record is skipped.
                If Read <> "".PadRight(22, "*"C) Then
                    ' The first 12 characters are a yyMMddHHmmss stamp, converted by
                    ' yyMMddHHmmss2DateTime.
                    Dim newDate As Date = yyMMddHHmmss2DateTime(Read.Substring(0, 12))
                    Dim Judge As Single
                    Dim Concentration As Single
                    ' Two 5-character numeric fields follow at 12 and 17. A field that is not
                    ' numeric is stored as -101.
                    If IsNumeric(Read.Substring(12, 5).Trim) Then
                        Judge = CSng(Read.Substring(12, 5).Trim)
                    Else
                        Judge = -101
                    End If
                    If IsNumeric(Read.Substring(17, 5).Trim) Then
                        Concentration = CSng(Read.Substring(17, 5).Trim)
                    Else
                        Concentration = -101
                    End If
                    ' JUDGE is stored as True for every record read here.
                    Dim Sucess As Boolean = True

                    Dim sql As String
                    sql = "UPDATE T_TESTLOG"
                    sql &= " SET"
                    sql &= " TEST_DATE = " & logOleDB.Val2SqlStr(newDate)
                    sql &= " ,TEST_RESULT = " & logOleDB.Val2SqlStr(Judge)
                    sql &= " ,CONCENTRATION = " & logOleDB.Val2SqlStr(Concentration)
                    sql &= " ,JUDGE = " & logOleDB.Val2SqlStr(Sucess)
                    sql &= " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(Me.SerialNo)
                    sql &= " AND SENSOR_NO = " & logOleDB.Val2SqlStr(sNum)
                    sql &= " AND TEST_NO = 0"
                    ' The insert runs only when ExecuteSql reports 0 for the update, so each
                    ' serial and sensor keeps a single TEST_NO 0 row.
                    Dim ret2 As Integer = logOleDB.ExecuteSql(sql)
                    If ret2 = 0 Then
                        sql = "INSERT INTO T_TESTLOG ("
                        sql &= " ID, SERIAL_NO, SENSOR_NO, TEST_NO, TEST_DATE,"
                        sql &= " TEST_RESULT, CONCENTRATION, JUDGE, SEND_NO"
                        sql &= " ) VALUES ("
                        sql &= " " & logOleDB.Val2SqlStr(id)
                        sql &= " ," & logOleDB.Val2SqlStr(Me.SerialNo)
                        sql &= " ," & logOleDB.Val2SqlStr(sNum)
                        sql &= " ,0"
                        sql &= " ," & logOleDB.Val2SqlStr(newDate)
                        sql &= " ," & logOleDB.Val2SqlStr(Judge)
                        sql &= " ," & logOleDB.Val2SqlStr(Concentration)
                        sql &= " ," & logOleDB.Val2SqlStr(Sucess)
                        sql &= " ,0"
                        sql &= ")"
                        logOleDB.ExecuteSql(sql)
                    End If

                End If
                sNum += 1
            Loop
            ' Set after the whole list is processed, so a failure part-way leaves BumpVer
            ' unchanged.
            Me.BumpVer = True

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Starts a bump with D1 and fills four-element arrays from the reply. The judge digits are at
    ''' 10-13. For slot k, counting from 0, a 5-character result is at 15 + 12k and a 5-character
    ''' test value at 21 + 12k, so slot 1 uses positions 27 and 33.
    ''' </summary>
    Public Overrides Function BumpExec() As Integer
        Dim cmd As String
        Dim subcmd As String
        Dim data As String
        Dim RetBin As String
        Try
            ' New arrays on every call, so results from an earlier bump never mix with this one.
            Me.m_BumpResult.Read.judge = New Integer(3) {}
            Me.m_BumpResult.Read.result = New Single(3) {}
            Me.m_BumpResult.Read.test = New Single(3) {}
            Me.m_BumpResult.Read.execDate = New Date(3) {}



            Me.m_CommTimeOut = g_Setting.TimeOutA
            cmd = "D1"
            subcmd = "W"
            data = ""
            RetBin = ""
            Dim ret As Integer = Me.MakeCmdStrAndSendCmdStr(cmd, subcmd, data, EOT, RetBin, 10)
            If ret <> 0 Then
                Return ret
            End If
            Dim sNum As Integer
            For sNum = 1 To Me.SensorCmdCount
                ' One character per sensor, taken at consecutive positions.
                Me.m_BumpResult.Read.judge(sNum - 1) = CInt(RetBin.Substring(10 + (sNum - 1), 1))
                ' The 12-character step holds the 5-character result, the 5-character test value
                ' and their separators.
                Me.m_BumpResult.Read.result(sNum - 1) = CSng(RetBin.Substring(15 + (sNum - 1) * 12, 5))
                Me.m_BumpResult.Read.test(sNum - 1) = CSng(RetBin.Substring(21 + (sNum - 1) * 12, 5))
                ' Every sensor gets the date from the same 12 characters at position 63.
                Me.m_BumpResult.Read.execDate(sNum - 1) = yyMMddHHmmss2DateTime(RetBin.Substring(63, 12))
            Next sNum
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' Walks the interval-log region of a dump file in 256-byte pages. Each tagged log becomes
    ''' T_LOG_HEAD and T_EVENTLOG rows plus a trend file. NextOne moves to the next page, and a
    ''' False result from it ends the walk.
    ''' </summary>
    Public Overrides Function IntervalTrendFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer
        '
        ' IF sending data, read FLASH data and insert database
        '
        Dim adrCh As Long
        Dim adrCl As Long
        Dim adrC As Integer
        Dim Tfno As Integer
        Dim iSize As Integer
        Dim sAdrs As Long
        Dim eAdrs As Long
        Dim LoopCount As Integer
        Dim EventSave As Boolean
        Dim LogData() As Byte
        Dim Sample As Long

        Try
            ' Begin opens the transaction that the early return and the exception handler roll
            ' back and the normal exit commits.
            logOleDB.Begin()

            'Get Master Record for File I/O
            Call getAdderss(fpath, adrCh, adrCl, adrC)
            ' A start address of -1 or a count of 0 means there is nothing to read. The
            ' transaction is rolled back before the file is opened.
            If adrCh = -1 Or adrC = 0 Then
                logOleDB.RollbackSubTrans()

                Return False
            End If
            ' FreeFile picks an unused file number for the dump, and the outer Finally closes it.
            Tfno = FreeFile()
            FileOpen(Tfno, fpath, OpenMode.Binary, OpenAccess.Read)

            ' Pages are 256 bytes. sAdrs is the current page address that NextOne receives by
            ' reference.
            iSize = 256 ' #Register each reading
            sAdrs = adrCh ' Start Point
            eAdrs = adrCl + iSize - 1 ' End Point Record
            LoopCount = 0
            EventSave = False

            ' Loads the first page. Indexes into LogData are relative to that page.
            LogData = getFlashDump(Tfno, sAdrs, iSize)
            Do
                ' A log block starts with 0xEE 0xEE. The byte at +4 selects a header (0x00 or
                ' 0x40), a trailer (0x20-0x25 or 0x60-0x65), or, for any other value, the start of
                ' sample records.
                If LogData(LoopCount) = &HEE And LogData(LoopCount + 1) = &HEE Then ' Header Tag
                    Select Case LogData(LoopCount + 4)
                        ' Tag Type String
                        Case &H0, &H40

                            ' Log number from bytes 2 and 3, big-endian, so 0x01 0x02 gives 258.
                            Sample = LogData(LoopCount + 2) * 256& + LogData(LoopCount + 3)

                            'Clear Interval buffer
                            Call ClearIntervalBuffer()
                            'Set Interval Header
                            Call SetHeader(LogData, LoopCount, logOleDB, 0)
                            ' Only the first enabled sensor decides whether this log's records are
                            ' kept. If its head row already existed, the log counts as already
                            ' loaded.
                            Dim SenCount As Integer
                            For SenCount = 0 To m_SensorCount - 1
                                If GasLists(SenCount).Enabled Then Exit For
                            Next SenCount
                            ' EventSave carries that decision to the trailer and data branches
                            ' that follow.
                            If GasLists(SenCount).CanInsert Then
                                EventSave = True
                            Else
                                EventSave = False
                            End If
                        Case &H20 To &H25
                            ' Trailer summaries are written only for a log whose header was new.
                            ' The flag is cleared afterwards, so data before the next header is
                            ' skipped.
                            If EventSave Then
                                'Set Interval Trailer
                                Call SetTrailer(LogData, LoopCount, logOleDB)
                            Else
                                ' Read next record
                                If Not NextOne(adrC, Tfno, adrCl, sAdrs, LoopCount, iSize, LogData) Then Exit Do
                            End If
                            EventSave = False
                        Case &H60 To &H65
                            If EventSave Then
                                'Set Interval Trailer
                                Call SetTrailer(LogData, LoopCount, logOleDB)
                            Else
                                ' Read next record
                                If Not NextOne(adrC, Tfno, adrCl, sAdrs, LoopCount, iSize, LogData) Then Exit Do
                            End If
                            EventSave = False
                        Case Else
                            If EventSave Then
                                ' The trend file path is the data location's main name plus
                                ' "_Trend", then the folder SetHeader built, then the log name
                                ' with ".Dat".
                                Dim LogLocal As String = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & GasBase.FolderID & "\" & GasBase.Names & ".Dat"
                                Dim Tfno2 As Integer = FreeFile()
                                FileOpen(Tfno2, LogLocal, OpenMode.Binary, OpenAccess.Write)
                                Try
                                ' Skips the tag bytes. Records then follow in 4-byte steps,
                                ' because SetData always advances by 4.
                                LoopCount = LoopCount + 2
                                Do
                                    ' A new 0xEE 0xEE tag ends the sample run without loading a
                                    ' page.
                                    If LogData(LoopCount) = &HEE And LogData(LoopCount + 1) = &HEE Then Exit Do
                                    'Set Interval Data
                                    Call SetData(LogData, LoopCount, logOleDB, Tfno2)
                                    ' When the index passes the end of the page or reaches a 0xFF
                                    ' byte, the next page is loaded and parsing continues.
                                    If LoopCount > UBound(LogData) Then
                                        If Not NextOne(adrC, Tfno, adrCl, sAdrs, LoopCount, iSize, LogData) Then Exit Do
                                    ElseIf LogData(LoopCount) = &HFF Then
                                        If Not NextOne(adrC, Tfno, adrCl, sAdrs, LoopCount, iSize, LogData) Then Exit Do
                                    End If
                                Loop
                                Finally
                                    ' The trend file is closed even when SetData or NextOne
                                    ' throws.
                                    FileClose(Tfno2)
                                End Try
                            Else
                                If Not NextOne(adrC, Tfno, adrCl, sAdrs, LoopCount, iSize, LogData) Then Exit Do
                            End If
                    End Select
                Else
                    ' Bytes that do not start with a tag are not parsed, and the walk moves to the
                    ' next page.
                    If Not NextOne(adrC, Tfno, adrCl, sAdrs, LoopCount, iSize, LogData) Then Exit Do
                End If

                ' Runs after every branch, so a header or trailer that ends at the page edge or
                ' before 0xFF filler also moves on to the next page.
                If LoopCount > UBound(LogData) Then
                    If Not NextOne(adrC, Tfno, adrCl, sAdrs, LoopCount, iSize, LogData) Then Exit Do
                ElseIf LogData(LoopCount) = &HFF Then
                    If Not NextOne(adrC, Tfno, adrCl, sAdrs, LoopCount, iSize, LogData) Then Exit Do
                End If
            Loop
            ' Every row from this walk is committed together.
            logOleDB.CommitSubTrans()
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine( _
                AppLog.EnumLogMode.RELEASE, _
                ex.Message & vbNewLine & ex.StackTrace)
            ' On any exception the whole walk is undone and -9 is returned.
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            FileClose(Tfno)
        End Try
    End Function
    ''' <summary>
    ''' Parses a log header that starts at st on its 0xEE 0xEE tag into GasBase and GasLists, and
    ''' advances st past it. It builds the log name and trend folder, and for typ 0 or 1 creates a
    ''' T_LOG_HEAD row for each enabled sensor not yet loaded. typ 2 only parses and makes the
    ''' folder.
    ''' </summary>
    Public Function SetHeader(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon, ByVal typ As Integer) As Boolean
        ' Fixed layout after the tag: log number at +2, user ID at +5 (16 bytes), station ID at
        ' +21 (16), serial at +38 (20) and interval at +58.
        GasBase.LogNo = vData(st + 2) * 256& + vData(st + 3)
        ' A blank text field becomes dashes of the field's length, so the SQL and folder name
        ' never get an empty serial.
        GasBase.UserID = CType(IIf(Trim(logStr(vData, st + 5, 16)) = "", "----------------", logStr(vData, st + 5, 16)), String)
        GasBase.StationID = CType(IIf(Trim(logStr(vData, st + 21, 16)) = "", "----------------", logStr(vData, st + 21, 16)), String)
        GasBase.SerialNo = CType(IIf(Trim(logStr(vData, st + 38, 20)) = "", "--------------------", logStr(vData, st + 38, 20)), String)
        ' Interval, big-endian; 0x00 0x3C gives 60.
        GasBase.Interval = vData(st + 58) * 256& + vData(st + 59)
        ' Sensor blocks begin at +60.
        st = st + 60
        Dim cntr As Integer
        Dim uflag As Integer
        Do While True
            ' Each 26-byte sensor block starts with a byte in 0x02-0x07, 0x22-0x27 or 0x42-0x47,
            ' and its offset within that range gives the slot, so 0x43 is slot 1. Any other byte
            ' ends the list.
            Select Case vData(st)
                Case &H2 To &H7 : cntr = CInt(vData(st) - &H2)
                Case &H42 To &H47 : cntr = CInt(vData(st) - &H42)
                Case &H22 To &H27 : cntr = CInt(vData(st) - &H22)
                Case Else
                    GoTo Header2
            End Select
            GasLists(cntr).Names = Trim(logStr(vData, st + 1, 10))
            ' Byte +15 packs the decimal-point count into its low four bits and a unit code into
            ' its high four bits.
            uflag = vData(st + 15)
            GasLists(cntr).Points = (uflag And &H1) + (uflag And &H2) + (uflag And &H4) + (uflag And &H8)
            ' Shifts the high nibble down, so 0x21 gives 1 point and unit code 2, which is ppm.
            uflag = IIf((uflag And &H10) = &H10, 1, 0) + IIf((uflag And &H20) = &H20, 2, 0) + IIf((uflag And &H40) = &H40, 4, 0) + IIf((uflag And &H80) = &H80, 8, 0)
            Select Case uflag
                Case 0 : GasLists(cntr).Units = "vol%"
                Case 1 : GasLists(cntr).Units = "%LEL"
                Case 2 : GasLists(cntr).Units = "ppm"
                Case 3 : GasLists(cntr).Units = "ppb"
                Case Else : GasLists(cntr).Units = " "
            End Select
            ' Two-byte big-endian values scaled by the point count: 0x03 0xE8 with 1 point is 1000
            ' / 10 = 100.0.
            GasLists(cntr).FullScale = (CInt(vData(st + 11)) * &H100 + CInt(vData(st + 12))) / (10 ^ GasLists(cntr).Points)
            GasLists(cntr).Digit = (CInt(vData(st + 13)) * &H100 + CInt(vData(st + 14))) / (10 ^ GasLists(cntr).Points)
            ' The 0xDDDD, 0xFEFE and 0xFFFF pairs are stored as -121, -118 and -101 instead of a
            ' scaled value. The same mapping is repeated for Alarm, Stel and Twa.
            If vData(st + 16) = &HDD And vData(st + 17) = &HDD Then
                GasLists(cntr).Warning = -121
            ElseIf vData(st + 16) = &HFE And vData(st + 17) = &HFE Then
                GasLists(cntr).Warning = -118
            ElseIf vData(st + 16) = &HFF And vData(st + 17) = &HFF Then
                GasLists(cntr).Warning = -101
            Else
                GasLists(cntr).Warning = (CInt(vData(st + 16)) * &H100 + CInt(vData(st + 17))) / (10 ^ GasLists(cntr).Points)
            End If
            If vData(st + 18) = &HDD And vData(st + 19) = &HDD Then
                GasLists(cntr).Alarm = -121
            ElseIf vData(st + 18) = &HFE And vData(st + 19) = &HFE Then
                GasLists(cntr).Alarm = -118
            ElseIf vData(st + 18) = &HFF And vData(st + 19) = &HFF Then
                GasLists(cntr).Alarm = -101
            Else
                GasLists(cntr).Alarm = (CInt(vData(st + 18)) * &H100 + CInt(vData(st + 19))) / (10 ^ GasLists(cntr).Points)
            End If
            If vData(st + 20) = &HDD And vData(st + 21) = &HDD Then
                GasLists(cntr).Stel = -121
            ElseIf vData(st + 20) = &HFE And vData(st + 21) = &HFE Then
                GasLists(cntr).Stel = -118
            ElseIf vData(st + 20) = &HFF And vData(st + 21) = &HFF Then
                GasLists(cntr).Stel = -101
            Else
                GasLists(cntr).Stel = (CInt(vData(st + 20)) * &H100 + CInt(vData(st + 21))) / (10 ^ GasLists(cntr).Points)
            End If
            If vData(st + 22) = &HDD And vData(st + 23) = &HDD Then
                GasLists(cntr).Twa = -121
            ElseIf vData(st + 22) = &HFE And vData(st + 23) = &HFE Then
                GasLists(cntr).Twa = -118
            ElseIf vData(st + 22) = &HFF And vData(st + 23) = &HFF Then
                GasLists(cntr).Twa = -101
            Else
                GasLists(cntr).Twa = (CInt(vData(st + 22)) * &H100 + CInt(vData(st + 23))) / (10 ^ GasLists(cntr).Points)
            End If
            ' Only 0xDDDD is special for Ratio. Every other pair is scaled.
            If Not (vData(st + 24) = &HDD And vData(st + 25) = &HDD) Then
                GasLists(cntr).Ratio = (CInt(vData(st + 24)) * &H100 + CInt(vData(st + 25))) / (10 ^ GasLists(cntr).Points)
            Else
                GasLists(cntr).Ratio = -121
            End If

            ' Slots not named in the header stay disabled from ClearIntervalBuffer.
            GasLists(cntr).Enabled = True
            st = st + 26
        Loop
Header2:
        ' An optional block led by 0x08, 0x28 or 0x48 holds six unscaled two-byte limits in field
        ' order: LEL low and high, ppm low and high, vol low and high. 0xDDDD becomes -121.
        If (vData(st) = &H8 Or vData(st) = &H28 Or vData(st) = &H48) Then
            st = st + 1
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.LEL_lo = vData(st) * &H100 + CInt(vData(st + 1))
            Else
                GasBase.LEL_lo = -121
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.LEL_hi = vData(st) * &H100 + CInt(vData(st + 1))
            Else
                GasBase.LEL_hi = -121
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.ppm_lo = (CInt(vData(st)) * &H100 + CInt(vData(st + 1)))
            Else
                GasBase.ppm_lo = -121
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.ppm_hi = (CInt(vData(st)) * &H100 + CInt(vData(st + 1)))
            Else
                GasBase.ppm_hi = -121
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.vol_lo = (CInt(vData(st)) * &H100 + CInt(vData(st + 1)))
            Else
                GasBase.vol_lo = -121
            End If
            st = st + 2
            If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
                GasBase.vol_hi = (CInt(vData(st)) * &H100 + CInt(vData(st + 1)))
            Else
                GasBase.vol_hi = -121
            End If
            st = st + 2
        End If
        ' Skips one byte, then reads six date bytes with logDate.
        st = st + 1
        GasBase.Dates = logDate(vData, st)
        ' The first date byte, with "20" in front, names the year folder, and the second byte
        ' names the folder below it. Each is zero-padded to two digits.
        Dim YY As String = "20" & Strings.Right("0" & CStr(vData(st)), 2)
        Dim DD As String = Strings.Right("0" & CStr(vData(st + 1)), 2)
        st = st + 6

        ' The lunch-break flag follows the date.
        GasBase.LunchBreak = vData(st)
        st = st + 1
        ' typ 1, used by AlarmTrendFileRead, fixes 720 samples and uses the prefix AL, and typ 0
        ' uses IV. The suffix is the start date as 14 digits, because the sortable format without
        ' T, dashes and colons leaves yyyyMMddHHmmss. typ 2 leaves Names empty, and the writers
        ' test for that.
        If typ = 1 Then
            GasBase.Dcount = 720
            GasBase.Names = "AL" & Format(GasBase.Dates, "s").Replace("T", "").Replace("-", "").Replace(":", "")
        ElseIf typ = 0 Then
            GasBase.Names = "IV" & Format(GasBase.Dates, "s").Replace("T", "").Replace("-", "").Replace(":", "")
        Else
        End If

        ' The folder is serial, year and second date byte, with the serial passed through
        ' ValideName.
        GasBase.FolderID = ValideName(Trim(GasBase.SerialNo)) & "\" & YY & "\" & DD

        ' The folder is made under the trend root for every typ, before any row is written.
        If Not Directory.Exists(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & GasBase.FolderID) Then
            Directory.CreateDirectory(g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & GasBase.FolderID)
        End If

        ' typ 2 headers only give the event readers a date and serial, so no head rows are made
        ' for them.
        If typ <> 2 Then
            ' Taken once, so every sensor row from this header shares the same LOAD_DATE.
            Dim START_TIME As Date = Now

            For SenCount As Integer = 0 To m_SensorCount - 1

                If GasLists(SenCount).Enabled Then

                    Dim sql As String
                    sql = "SELECT COUNT(*) AS LOG_COUNT"
                    sql &= " FROM T_LOG_HEAD"
                    sql &= " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(GasBase.SerialNo)
                    sql &= " AND SENSOR_NO = " & logOleDB.Val2SqlStr(SenCount + 1)
                    sql &= " AND SAM_ID = " & logOleDB.Val2SqlStr(GasBase.Names)
                    ' A sensor whose serial, sensor number and SAM_ID already exist in T_LOG_HEAD
                    ' is marked not insertable. SetData and SetTrailer then leave its rows alone,
                    ' and the callers skip the log when it is the first enabled sensor.
                    If logOleDB.SelectSqlScalar(sql) = 0 Then
                        GasLists(SenCount).CanInsert = True
                        sql = "SELECT ID"
                        sql &= " FROM M_SENSOR"
                        sql &= " WHERE SENSOR = " & logOleDB.Val2SqlStr(GasLists(SenCount).Names)
                        sql &= " AND UNIT = " & logOleDB.Val2SqlStr(GasLists(SenCount).Units)
                        sql &= " AND FULLSCALE = " & logOleDB.Val2SqlStr(GasLists(SenCount).FullScale)
                        Dim sens_id As Integer = logOleDB.SelectSqlScalar(sql)

                        sql = "INSERT INTO T_LOG_HEAD ("
                        sql &= " ID, SERIAL_NO, SENSOR_NO, SAM_ID, SCALE,"
                        sql &= " DEGIT, SAM_INTERVAL, SAM_COUNT, TYPE, SAM_DATE, FOLDER,"
                        sql &= " [USER], STATION, LUNCH_BREAK, ALARM1, ALARM2, STEL, TWA,"
                        sql &= " AVGVAL, MINVAL, MAXVAL, MINDATE, MAXDATE,"
                        sql &= " LOAD_DATE"
                        sql &= " ) VALUES ("
                        ' ID here is the class member, not a parameter.
                        sql &= " " & logOleDB.Val2SqlStr(ID)
                        sql &= " ," & logOleDB.Val2SqlStr(GasBase.SerialNo)
                        sql &= " ," & logOleDB.Val2SqlStr(SenCount + 1)
                        sql &= " ," & logOleDB.Val2SqlStr(GasBase.Names)
                        sql &= " ," & logOleDB.Val2SqlStr(GasLists(SenCount).FullScale)
                        sql &= " ," & logOleDB.Val2SqlStr(GasLists(SenCount).Digit)
                        sql &= " ," & logOleDB.Val2SqlStr(GasBase.Interval)
                        sql &= " ," & logOleDB.Val2SqlStr(GasBase.Dcount)
                        sql &= " ," & logOleDB.Val2SqlStr(typ)
                        sql &= " ," & logOleDB.Val2SqlStr(GasBase.Dates)
                        sql &= " ," & logOleDB.Val2SqlStr(GasBase.FolderID)
                        sql &= " ," & logOleDB.Val2SqlStr(GasBase.UserID)
                        sql &= " ," & logOleDB.Val2SqlStr(GasBase.StationID)
                        sql &= " ," & logOleDB.Val2SqlStr(GasBase.LunchBreak)
                        sql &= " ," & logOleDB.Val2SqlStr(GasLists(SenCount).Warning)
                        sql &= " ," & logOleDB.Val2SqlStr(GasLists(SenCount).Alarm)
                        sql &= " ," & logOleDB.Val2SqlStr(GasLists(SenCount).Stel)
                        sql &= " ," & logOleDB.Val2SqlStr(GasLists(SenCount).Twa)
                        ' Average, minimum and maximum start as -1 with placeholder dates, and
                        ' SetTrailer fills them in later.
                        sql &= " ," & logOleDB.Val2SqlStr(-1)
                        sql &= " ," & logOleDB.Val2SqlStr(-1)
                        sql &= " ," & logOleDB.Val2SqlStr(-1)
                        sql &= " ," & logOleDB.Val2SqlStr(New Date(1900, 1, 1))
                        sql &= " ," & logOleDB.Val2SqlStr(New Date(1900, 1, 1))
                        sql &= " ," & logOleDB.Val2SqlStr(START_TIME)
                        sql &= ")"
                        logOleDB.ExecuteSql(sql)
                    Else
                        GasLists(SenCount).CanInsert = False
                    End If

                End If


            Next SenCount

        End If
        Return True
    End Function
    ''' <summary>
    ''' Parses one 4-byte record at st and always advances st by 4, even when an error jumps to
    ''' NotConcen, in which case it returns False. A flag byte at +2 below 0x80 means a run of
    ''' concentration samples; otherwise the record is an event.
    ''' </summary>
    Public Function SetData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As General.OleDbCon, ByVal Tfno As Integer) As Boolean
        Dim cnt As Integer
        Dim DatD As Single
        ' The next EVENT_NO is taken from the table on every call, or 1 when the table is empty.
        Dim sql As String = "SELECT MAX(EVENT_NO)+1 AS NEW_EVENT_NO"
        sql &= " FROM T_EVENTLOG"
        Dim oEvent As Object = logOleDB.SelectSqlScalar(sql)
        Dim idEvent As Integer
        If oEvent Is System.DBNull.Value Then
            idEvent = 1
        Else
            idEvent = CType(oEvent, Integer)
        End If

        ' The sensor index is the low four bits of byte +2, since the four masked terms add up to
        ' that byte And 0x0F.
        Dim SenCount As Integer = ((vData(st + 2) And &H1) + (vData(st + 2) And &H2) + (vData(st + 2) And &H4) + (vData(st + 2) And &H8))

        Dim success As Boolean = False

        ' From here on, any runtime error goes to NotConcen instead of raising to the caller.
        On Error GoTo NotConcen
        ' Bytes 0 and 1 hold the reading, and byte +3 is a repeat count.
        If vData(st + 2) < &H80 Then
            ' The same value is written count times, each one interval later. With Interval 60 and
            ' TimeCount going from 5 to 6, the sample is dated 360 s after GasBase.Dates.
            For cnt = 1 To vData(st + 3)
                TimeCount(SenCount) = TimeCount(SenCount) + 1
                Dim LogDate As Date = DateAdd("s", TimeCount(SenCount) * GasBase.Interval, GasBase.Dates)
                ' isConcentration returns 0 for a plain reading, which is then scaled. A non-zero
                ' result is stored as the value itself.
                Dim CalcResult As Integer = isConcentration(vData(st), vData(st + 1))
                If CalcResult = 0 Then
                    DatD = (CInt(vData(st)) * &H100 + CInt(vData(st + 1))) / (10 ^ GasLists(SenCount).Points)
                Else
                    DatD = CalcResult
                End If
                Call PutData(TimeCount(SenCount), Tfno, SenCount + 1, DatD, LogDate)
            Next cnt
        Else
            'Get minimum sensor count
            'Make Event log for each sensor
            Dim intI As Integer
            Dim intS As Integer
            ' Sensor nibble 15 applies the event to slots 0 through m_SensorCmdCount - 1. Any
            ' other value applies it to that one slot.
            If SenCount = 15 Then
                intI = 0
                intS = m_SensorCmdCount - 1
            Else
                intI = SenCount
                intS = SenCount
            End If
            For intC As Integer = intI To intS
                ' Only slots named in the header get event rows.
                If Not GasLists(intC).Names = "" Then

                    ' Bytes 0 and 1 are a seconds offset from the sensor's last sample time. Byte
                    ' +3 is stored as EVENT_ID.
                    Dim xTime As Long = (CInt(vData(st) * &H100) + CInt(vData(st + 1)))
                    Dim LogDate As Date = DateAdd("s", xTime + (TimeCount(intC) * GasBase.Interval), GasBase.Dates)
                    sql = "INSERT INTO T_EVENTLOG ("
                    sql &= " ID, SERIAL_NO, SENSOR_NO, EVENT_NO, EVENT_DATE,"
                    sql &= " EVENT_ID, TYPE, SAM_ID"
                    sql &= " ) VALUES ("
                    sql &= " " & logOleDB.Val2SqlStr(ID)
                    sql &= " ," & logOleDB.Val2SqlStr(GasBase.SerialNo)
                    sql &= " ," & logOleDB.Val2SqlStr(intC + 1)
                    sql &= " ," & logOleDB.Val2SqlStr(idEvent)
                    sql &= " ," & logOleDB.Val2SqlStr(LogDate)
                    sql &= " ," & logOleDB.Val2SqlStr(CType(vData(st + 3), Integer))
                    sql &= " ,0"
                    sql &= " ," & logOleDB.Val2SqlStr(GasBase.Names)
                    sql &= ")"
                    logOleDB.ExecuteSql(sql)

                    idEvent += 1

                    ' cntEvent counts distinct instants. An event at a new date, or one for a
                    ' sensor already listed at this date, adds one, while another sensor at the
                    ' same date only joins curGasNo. Events for slots 0 and then 1 at one time
                    ' count once; a repeat for slot 0 counts again.
                    If LogDate <> curDate Or InStr(curGasNo, CStr(intC)) > 0 Then
                        cntEvent += 1
                        curDate = LogDate
                        curGasNo = CStr(intC)
                    Else
                        curGasNo &= "," & CStr(intC)
                    End If


                End If
            Next intC
        End If

        ' SAM_COUNT is refreshed after every record, so a log cut short still has a count. Only
        ' sensors whose head row was created in this run are updated.
        If GasBase.Names <> "" Then
            For cnt = 1 To Me.m_SensorDataCount
                If GasLists(cnt - 1).Enabled And GasLists(cnt - 1).CanInsert Then

                    sql = "UPDATE T_LOG_HEAD SET "
                    sql &= " SAM_COUNT = " & CStr(TimeCount(cnt - 1) + cntEvent)
                    sql &= " WHERE ID = " & logOleDB.Val2SqlStr(ID)
                    sql &= " AND SERIAL_NO = " & logOleDB.Val2SqlStr(GasBase.SerialNo)
                    sql &= " AND SENSOR_NO = " & logOleDB.Val2SqlStr(cnt)
                    sql &= " AND SAM_ID = " & logOleDB.Val2SqlStr(GasBase.Names)
                    logOleDB.ExecuteSql(sql)

                End If
            Next cnt
        End If

        success = True
' An error after On Error lands here with success still False. st still moves by 4, so the
' caller's walk continues.
NotConcen:
        st = st + 4
        Return success
    End Function
    ''' <summary>
    ''' Reads the summary block after a trailer tag into GasLists and GasBase.Last. It then writes
    ''' averages, extremes, their dates, the closing date and SAM_COUNT to the head rows created for
    ''' this log.
    ''' </summary>
    Public Function SetTrailer(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon) As Boolean
        Dim cntr As Integer
        ' Skips the 4-byte tag header. Nineteen-byte sensor blocks led by 0x20-0x25 or 0x60-0x65
        ' follow until a 0x26 or 0x66 byte.
        st = st + 4
Trailer2:
        Do While True
            Select Case vData(st)
                Case &H20 To &H25 : cntr = CInt(vData(st) - &H20)
                Case &H60 To &H65 : cntr = CInt(vData(st) - &H60)
                Case &H26, &H66
                    GoTo Trailer4
            End Select
            ' Each block has the average at +1, the maximum at +3 with its date at +5, and the
            ' minimum at +11 with its date at +13. Values use the header's scaling and its -121,
            ' -118 and -101 codes.
            If vData(st + 1) = &HDD And vData(st + 2) = &HDD Then
                GasLists(cntr).Avr = -121
            ElseIf vData(st + 1) = &HFE And vData(st + 2) = &HFE Then
                GasLists(cntr).Avr = -118
            ElseIf vData(st + 1) = &HFF And vData(st + 2) = &HFF Then
                GasLists(cntr).Avr = -101
            Else
                GasLists(cntr).Avr = (CInt(vData(st + 1)) * &H100 + CInt(vData(st + 2))) / (10 ^ GasLists(cntr).Points)
            End If
            If vData(st + 3) = &HDD And vData(st + 4) = &HDD Then
                GasLists(cntr).Max = -121
            ElseIf vData(st + 3) = &HFE And vData(st + 4) = &HFE Then
                GasLists(cntr).Max = -118
            ElseIf vData(st + 3) = &HFF And vData(st + 4) = &HFF Then
                GasLists(cntr).Max = -101
            Else
                GasLists(cntr).Max = (CInt(vData(st + 3)) * &H100 + CInt(vData(st + 4))) / (10 ^ GasLists(cntr).Points)
            End If
            ' A date that starts 0xDD 0xDD is stored as the placeholder date.
            If Not (vData(st + 5) = &HDD And vData(st + 6) = &HDD) Then
                GasLists(cntr).MaxDate = logDate(vData, st + 5)
            Else
                GasLists(cntr).MaxDate = New Date(1900, 1, 1)
            End If
            If vData(st + 11) = &HDD And vData(st + 12) = &HDD Then
                GasLists(cntr).Min = -121
            ElseIf vData(st + 11) = &HFE And vData(st + 12) = &HFE Then
                GasLists(cntr).Min = -118
            ElseIf vData(st + 11) = &HFF And vData(st + 12) = &HFF Then
                GasLists(cntr).Min = -101
            Else
                GasLists(cntr).Min = (CInt(vData(st + 11)) * &H100 + CInt(vData(st + 12))) / (10 ^ GasLists(cntr).Points)
            End If
            If Not (vData(st + 13) = &HDD And vData(st + 14) = &HDD) Then
                GasLists(cntr).MinDate = logDate(vData, st + 13)
            Else
                GasLists(cntr).MinDate = New Date(1900, 1, 1)
            End If
            st = st + 19
        Loop
Trailer4:
        ' The closing date follows the end marker, and st then points just past its six bytes.
        st = st + 1
        If Not (vData(st) = &HDD And vData(st + 1) = &HDD) Then
            GasBase.Last = logDate(vData, st)
        Else
            GasBase.Last = New Date(1900, 1, 1)
        End If
        st = st + 6

        ' An empty Names, as left by a typ 2 header, skips every update.
        If GasBase.Names <> "" Then
            For cnt As Integer = 1 To Me.m_SensorDataCount
                If GasLists(cnt - 1).Enabled And GasLists(cnt - 1).CanInsert Then
                    Dim sql As String
                    sql = "UPDATE T_LOG_HEAD SET "
                    sql &= " SAM_COUNT = " & CStr(TimeCount(cnt - 1) + cntEvent)
                    sql &= ", AVGVAL = " & logOleDB.Val2SqlStr(GasLists(cnt - 1).Avr)
                    sql &= ", MINVAL = " & logOleDB.Val2SqlStr(GasLists(cnt - 1).Min)
                    sql &= ", MAXVAL = " & logOleDB.Val2SqlStr(GasLists(cnt - 1).Max)
                    sql &= ", MINDATE = " & logOleDB.Val2SqlStr(GasLists(cnt - 1).MinDate)
                    sql &= ", MAXDATE = " & logOleDB.Val2SqlStr(GasLists(cnt - 1).MaxDate)
                    sql &= ", SAM_CLOSE = " & logOleDB.Val2SqlStr(GasBase.Last)
                    sql &= " WHERE ID = " & logOleDB.Val2SqlStr(ID)
                    sql &= " AND SERIAL_NO = " & logOleDB.Val2SqlStr(GasBase.SerialNo)
                    sql &= " AND SENSOR_NO = " & logOleDB.Val2SqlStr(cnt)
                    sql &= " AND SAM_ID = " & logOleDB.Val2SqlStr(GasBase.Names)
                    logOleDB.ExecuteSql(sql)

                    Debug.WriteLine(GasBase.Names & " " & CStr(TimeCount(cnt - 1)) & " , " & CStr(cntEvent))

                End If
            Next cnt
        End If

    End Function
    ''' <summary>
    ''' Resets all per-log state before a new header is read. CanInsert and curGasNo keep their old
    ''' values, and SetHeader overwrites CanInsert for enabled sensors when typ is not 2.
    ''' </summary>
    Private Sub ClearIntervalBuffer()
        GasBase.Names = ""
        GasBase.LogNo = 0
        GasBase.Dates = New Date(1900, 1, 1)
        GasBase.Last = New Date(1900, 1, 1)
        GasBase.UserID = ""
        GasBase.StationID = ""
        GasBase.SerialNo = ""
        GasBase.FolderID = ""
        GasBase.Interval = 0
        GasBase.Sampling = 0
        GasBase.Dcount = 0
        GasBase.LunchBreak = 0
        GasBase.LEL_lo = 0
        GasBase.LEL_hi = 0
        GasBase.ppm_lo = 0
        GasBase.ppm_hi = 0
        GasBase.vol_lo = 0
        GasBase.vol_hi = 0
        ' Also zeroes TimeCount, so sample dates in the next log count from its own start.
        For x As Integer = 0 To 3
            GasLists(x).Names = ""
            GasLists(x).FullScale = 0
            GasLists(x).Digit = 0
            GasLists(x).Points = 0
            GasLists(x).Units = ""
            GasLists(x).Avr = 0
            GasLists(x).Max = 0
            GasLists(x).Min = 0
            GasLists(x).MaxDate = New Date(1900, 1, 1)
            GasLists(x).MinDate = New Date(1900, 1, 1)
            GasLists(x).Enabled = False
            GasLists(x).Warning = 0
            GasLists(x).Alarm = 0
            GasLists(x).Stel = 0
            GasLists(x).Twa = 0
            GasLists(x).Ratio = 0
            TimeCount(x) = 0
        Next x
        cntEvent = 0
        curDate = New Date(1900, 1, 1)

    End Sub
    ''' <summary>
    ''' Walks 0x3000-byte alarm headers from the address that getAlarmSp returns. For each new log
    ''' it reads that log's sample block and writes 720 samples around the alarm point to a trend
    ''' file. Only the alarm point itself becomes T_LOG rows.
    ''' </summary>
    Public Overrides Function AlarmTrendFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer
        Dim adrCh As Long
        Dim adrCl As Long
        Dim adrC As Integer
        Dim Tfno As Integer
        Dim sAdrs As Long
        Dim LogData() As Byte
        Dim LoopCount As Integer
        Dim Sample As Long
        Dim Num As Integer
        Dim Rec As Integer

        Try
            logOleDB.Begin()

            ' An address of -1 or a count of 0 means there are no alarm logs, so the transaction
            ' is rolled back and nothing is read.
            Call getAlarmSp(fpath, adrCh, adrCl, adrC)
            If adrCh = -1 Or adrC = 0 Then
                logOleDB.RollbackSubTrans()
                Return False
            End If

            Tfno = FreeFile()
            FileOpen(Tfno, fpath, OpenMode.Binary, OpenAccess.Read)

            sAdrs = adrCh
Rloop:
            ' The block is read again from the dump at sAdrs on every pass, and GoTo Rloop
            ' restarts here.
            LogData = getFlashDump(Tfno, sAdrs, 12288)
            LoopCount = 0
            If LogData(LoopCount) = &HEE And LogData(LoopCount + 1) = &HEE Then
                Sample = LogData(LoopCount + 2) * 256& + LogData(LoopCount + 3)
                Call ClearIntervalBuffer()
                Call SetHeader(LogData, LoopCount, logOleDB, 1)
                Dim SenCount As Integer
                For SenCount = 0 To m_SensorCount - 1
                    If GasLists(SenCount).Enabled Then Exit For
                Next SenCount

                ' The first enabled sensor decides whether the log is new, as in the interval
                ' reader.
                If GasLists(SenCount).CanInsert Then

                    Dim LogLocal As String = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & GasBase.FolderID & "\" & GasBase.Names & ".Dat"


                    Dim Tfno2 As Integer = FreeFile()
                    FileOpen(Tfno2, LogLocal, OpenMode.Binary, OpenAccess.Write)
                    Try
                        ' Sample blocks sit at 0x10000 + log number × 0x3000, so log 2 is at
                        ' 0x16000. Its records start at 0x180.
                        LogData = getFlashDump(Tfno, &H10000 + Sample * &H3000, 12288)
                        LoopCount = &H180
                        ' Num runs from -360 to 359, the offset in intervals from the header time.
                        ' Seven hundred twenty records of 16 bytes end at 0x180 + 0x2D00 = 0x2E80,
                        ' inside the 0x3000 block.
                        Num = -360
                        For Rec = 1 To 720
                            Call SetAlarmData(LogData, LoopCount, Num, logOleDB, Tfno2)

                            Num = Num + 1
                        Next Rec
                    Finally

                        FileClose(Tfno2)
                    End Try
                End If

            End If
            ' When adrC is not 3, headers are read up to adrCl. When adrC is 3, the walk continues
            ' to 0x2B000 and then restarts at 0x10000 with adrC set to -1, so the second pass
            ' stops at adrCl.
            If Not (adrC = 3) Then
                If sAdrs < adrCl Then
                    sAdrs = sAdrs + &H3000
                    GoTo Rloop
                End If
            Else
                If sAdrs < &H2B000 Then
                    sAdrs = sAdrs + &H3000
                    GoTo Rloop
                Else
                    sAdrs = &H10000
                    adrC = -1
                    GoTo Rloop
                End If
            End If
            logOleDB.CommitSubTrans()
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine( _
                AppLog.EnumLogMode.RELEASE, _
                ex.Message & vbNewLine & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            FileClose(Tfno)

        End Try
    End Function
    ''' <summary>
    ''' Parses one 16-byte alarm record at st: two lead bytes, then four two-byte readings for slots
    ''' 0-3. Every reading goes to the trend file through PutData, and only Apnt 0 also inserts
    ''' T_LOG rows.
    ''' </summary>
    Public Function SetAlarmData(ByVal vData() As Byte, ByRef st As Integer, ByVal Apnt As Integer, ByVal logOleDB As OleDbCon, ByVal Tfno As Integer) As Boolean
        Dim DatD As Single
        Dim Sample As Integer
        ' The next SAMPLE_NO comes from the table on each call and rises by one per insert within
        ' the call.
        Dim sql As String = "SELECT MAX(SAMPLE_NO)+1 AS NEW_SAMPLE_NO"
        sql &= " FROM T_LOG"
        Dim oSample As Object = logOleDB.SelectSqlScalar(sql)
        If oSample Is System.DBNull.Value Then
            Sample = 1
        Else
            Sample = CType(oSample, Integer)
        End If

        ' Read from the second lead byte. The loop below indexes slots with lc instead.
        Dim SenCount As Integer = vData(st + 1)
        st = st + 2
        Dim lc As Integer = 0
        For i As Integer = st To st + (8 - 1) Step 2

            Dim LogDate As Date
            TimeCount(lc) = TimeCount(lc) + 1
            ' Each reading is dated Apnt × Interval seconds from the header date, so Apnt -360
            ' with Interval 5 is 1800 s earlier.
            LogDate = DateAdd("s", Apnt * GasBase.Interval, GasBase.Dates)

            'Check convert sensor data
            Dim CalcResult As Integer = isConcentration(vData(i), vData(i + 1))
            If CalcResult = 0 Then
                DatD = (CInt(vData(i)) * &H100 + CInt(vData(i + 1))) / (10 ^ GasLists(lc).Points)
            Else
                DatD = CalcResult
            End If

            ' Only the reading at the alarm point is stored in the database. The other 719 records
            ' exist only in the trend file.
            If Apnt = 0 Then

                sql = "INSERT INTO T_LOG ("
                sql &= " ID, SERIAL_NO, SENSOR_NO, SAM_ID, SAMPLE_NO,"
                sql &= " SAM_DATE, VAL"
                sql &= " ) VALUES ("
                sql &= " " & logOleDB.Val2SqlStr(ID)
                sql &= " ," & logOleDB.Val2SqlStr(GasBase.SerialNo)
                sql &= " ," & logOleDB.Val2SqlStr(lc + 1)
                sql &= " ," & logOleDB.Val2SqlStr(GasBase.Names)
                sql &= " ," & logOleDB.Val2SqlStr(Sample)
                sql &= " ," & logOleDB.Val2SqlStr(LogDate)
                sql &= " ," & logOleDB.Val2SqlStr(DatD)
                sql &= ")"

                logOleDB.ExecuteSql(sql)
                Sample = Sample + 1
            End If

            Call PutData(TimeCount(lc), Tfno, lc + 1, DatD, LogDate)
            lc = lc + 1
        Next i
        ' Two lead bytes plus 14 here give 16 bytes per record, the step that the 720-record
        ' layout depends on.
        st = st + &HE
        Return True
    End Function
    ''' <summary>
    ''' Reads 256-byte pages from 0x50000 through 0x5FFFF. Each page that opens with 0xEE 0xEE holds
    ''' a header, parsed with typ 2 so no head rows are made, followed by two-byte event records up
    ''' to a 0xFF byte.
    ''' </summary>
    Public Overrides Function AlarmEventFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer
        Dim Tfno As Integer
        Dim LogData() As Byte
        Dim sAdrs As Long
        Dim Sample As Long
        Try
            logOleDB.Begin()

            Tfno = FreeFile()
            FileOpen(Tfno, fpath, OpenMode.Binary, OpenAccess.Read)

            LogData = getFlashDump(Tfno, &H58000, 2)
            If LogData(0) = &HFF And LogData(1) = &HFF Then
                sAdrs = &H50000
            Else
                sAdrs = &H58000
            End If
            sAdrs = &H50000
Rloop:
            ' Every page is read. Pages that do not start with the tag are passed over.
            LogData = getFlashDump(Tfno, sAdrs, 256)
            If LogData(0) = &HEE And LogData(1) = &HEE Then
                Sample = LogData(2) * 256& + LogData(3)

                Call ClearIntervalBuffer()
                Dim st As Integer = 0
                Call SetHeader(LogData, st, logOleDB, 2)
                ' Two bytes after the header are skipped before the event records start.
                st = st + 2
DarkLoop:
                Do While True
                    ' A record list must end with 0xFF. SetEventData advances st by 2 on each
                    ' call.
                    If LogData(st) = &HFF Then Exit Do
                    Call SetEventData(LogData, st, logOleDB)
                Loop
            End If

            sAdrs = sAdrs + &H100
            If sAdrs <= &H5FFFF Then GoTo Rloop

            logOleDB.CommitSubTrans()
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine( _
                AppLog.EnumLogMode.RELEASE, _
                ex.Message & vbNewLine & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            FileClose(Tfno)

        End Try
    End Function
    ''' <summary>
    ''' Byte st minus 0x6F gives SENSOR_NO, so 0x71 is sensor 2, and byte st + 1 is EVENT_ID. Every
    ''' event on a page takes the header date. A row with the same serial, sensor, TYPE 1, event and
    ''' date is not inserted a second time.
    ''' </summary>
    Public Function SetEventData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon) As Boolean

        Dim sql As String = "SELECT MAX(EVENT_NO)+1 AS NEW_EVENT_NO"
        sql &= " FROM T_EVENTLOG"
        Dim oEvent As Object = logOleDB.SelectSqlScalar(sql)
        Dim [Event] As Integer
        If oEvent Is System.DBNull.Value Then
            [Event] = 1
        Else
            [Event] = CType(oEvent, Integer)
        End If

        ' 0x70 maps to sensor 1.
        Dim SenCount As Integer = vData(st) - &H70 + 1
        Dim EvType As Integer = vData(st + 1)
        Dim LogDate As Date = GasBase.Dates
        ' The duplicate check lets the same dump be read again without adding rows twice.
        sql = "SELECT COUNT(*) AS LOG_COUNT"
        sql &= " FROM T_EVENTLOG"
        sql &= " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(GasBase.SerialNo)
        sql &= " AND SENSOR_NO = " & SenCount
        sql &= " AND TYPE = 1"
        sql &= " AND EVENT_ID = " & EvType
        ' Dates are written as # literals in yyyy-MM-dd HH:mm:ss form, built from the sortable
        ' format.
        sql &= " AND EVENT_DATE = #" & Format(LogDate, "s").Replace("T", " ") & "#"
        If logOleDB.SelectSqlScalar(sql) = 0 Then
            sql = "INSERT INTO T_EVENTLOG ("
            sql &= " ID, SERIAL_NO, SENSOR_NO, EVENT_NO, EVENT_DATE,"
            sql &= " EVENT_ID, TYPE"
            sql &= " ) VALUES ("
            sql &= " " & logOleDB.Val2SqlStr(ID)
            sql &= " ," & logOleDB.Val2SqlStr(GasBase.SerialNo)
            sql &= " ," & logOleDB.Val2SqlStr(SenCount)
            sql &= " ," & logOleDB.Val2SqlStr([Event])
            sql &= " ," & logOleDB.Val2SqlStr(LogDate)
            sql &= " ," & logOleDB.Val2SqlStr(EvType)
            sql &= " ,1"
            sql &= ")"
            logOleDB.ExecuteSql(sql)
            [Event] = [Event] + 1
        End If

        st = st + 2
        Return True
    End Function
    ''' <summary>
    ''' Same page walk as AlarmEventFileRead, over 0x60000 through 0x6FFFF, with records handed to
    ''' SetTroubleData.
    ''' </summary>
    Public Overrides Function FailureEventFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer
        Dim Tfno As Integer
        Dim LogData() As Byte
        Dim sAdrs As Long
        Dim Sample As Long
        Try
            logOleDB.Begin()

            Tfno = FreeFile()
            FileOpen(Tfno, fpath, OpenMode.Binary, OpenAccess.Read)

            LogData = getFlashDump(Tfno, &H68000, 2)
            If LogData(0) = &HFF And LogData(1) = &HFF Then
                sAdrs = &H60000
            Else
                sAdrs = &H68000
            End If
            sAdrs = &H60000
Rloop:
            LogData = getFlashDump(Tfno, sAdrs, 256)
            If LogData(0) = &HEE And LogData(1) = &HEE Then
                Sample = LogData(2) * 256& + LogData(3)

                Call ClearIntervalBuffer()
                Dim st As Integer = 0
                Call SetHeader(LogData, st, logOleDB, 2)
                st = st + 2
DarkLoop:
                Do While True
                    If LogData(st) = &HFF Then Exit Do
                    Call SetTroubleData(LogData, st, logOleDB)
                Loop
            End If

            sAdrs = sAdrs + &H100
            If sAdrs <= &H6FFFF Then GoTo Rloop

            logOleDB.CommitSubTrans()
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine( _
                AppLog.EnumLogMode.RELEASE, _
                ex.Message & vbNewLine & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            FileClose(Tfno)

        End Try
    End Function
    ''' <summary>
    ''' Same as SetEventData, except that a sensor byte of 0x7F, which maps to 16, is stored as
    ''' SENSOR_NO -1.
    ''' </summary>
    Public Function SetTroubleData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As OleDbCon) As Boolean
        Dim sql As String = "SELECT MAX(EVENT_NO)+1 AS NEW_EVENT_NO"
        sql &= " FROM T_EVENTLOG"
        Dim oEvent As Object = logOleDB.SelectSqlScalar(sql)
        Dim idEvent As Integer
        If oEvent Is System.DBNull.Value Then
            idEvent = 1
        Else
            idEvent = CType(oEvent, Integer)

        End If
        Dim SenCount As Integer = vData(st) - &H70 + 1

        ' -1 is the SENSOR_NO that the power-event reader also uses for records that belong to no
        ' sensor.
        If SenCount = 16 Then
            SenCount = -1
        End If

        Dim EvType As Integer = vData(st + 1)
        Dim LogDate As Date = GasBase.Dates
        sql = "SELECT COUNT(*) AS LOG_COUNT"
        sql &= " FROM T_EVENTLOG"
        sql &= " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(GasBase.SerialNo)
        sql &= " AND SENSOR_NO = " & SenCount
        sql &= " AND TYPE = 1"
        sql &= " AND EVENT_ID = " & EvType
        sql &= " AND EVENT_DATE = #" & Format(LogDate, "s").Replace("T", " ") & "#"
        If logOleDB.SelectSqlScalar(sql) = 0 Then
            sql = "INSERT INTO T_EVENTLOG ("
            sql &= " ID, SERIAL_NO, SENSOR_NO, EVENT_NO, EVENT_DATE,"
            sql &= " EVENT_ID, TYPE"
            sql &= " ) VALUES ("
            sql &= " " & logOleDB.Val2SqlStr(ID)
            sql &= " ," & logOleDB.Val2SqlStr(GasBase.SerialNo)
            sql &= " ," & logOleDB.Val2SqlStr(SenCount)
            sql &= " ," & logOleDB.Val2SqlStr(idEvent)
            sql &= " ," & logOleDB.Val2SqlStr(LogDate)
            sql &= " ," & logOleDB.Val2SqlStr(EvType)
            sql &= " ,1"
            sql &= ")"
            logOleDB.ExecuteSql(sql)
            idEvent = idEvent + 1
        End If
        st = st + 2
        Return True
    End Function
    ''' <summary>
    ''' Scans 256 pages from 0x0 to 0xFFFF. A page holds one record: a date read by logDate from
    ''' byte 2, and byte 8, where 1 is stored as EVENT_ID -11 and anything else as -12, with
    ''' SENSOR_NO -1.
    ''' </summary>
    Public Overrides Function PowerOnOffEventFileRead(ByVal id As Integer, ByVal logOleDB As OleDbCon, ByVal fpath As String) As Integer
        Dim Tfno As Integer
        Dim LogData() As Byte
        Dim sAdrs As Long
        Dim Sample As Long

        Try
            logOleDB.Begin()
            ' EVENT_NO is queried once and then counted up locally, unlike the per-record query in
            ' SetEventData.
            Dim sql As String = "SELECT MAX(EVENT_NO)+1 AS NEW_EVENT_NO"
            sql &= " FROM T_EVENTLOG"
            Dim oEvent As Object = logOleDB.SelectSqlScalar(sql)
            Dim idEvent As Integer
            If oEvent Is System.DBNull.Value Then
                idEvent = 1
            Else
                idEvent = CType(oEvent, Integer)
            End If

            Tfno = FreeFile()
            FileOpen(Tfno, fpath, OpenMode.Binary, OpenAccess.Read)

            LogData = getFlashDump(Tfno, &H8000, 2)
            If LogData(0) = &HFF And LogData(1) = &HFF Then
                sAdrs = &H0
            Else
                sAdrs = &H8000
            End If
            sAdrs = &H0
Rloop:
            LogData = getFlashDump(Tfno, sAdrs, 256)
            ' A page is skipped if either of its first two bytes is 0xFF.
            If Not (LogData(0) = &HFF) And Not (LogData(1) = &HFF) Then
                Sample = LogData(0) * 256& + LogData(1)

                Dim SenCount As Integer = -1
                Dim evDate As Date = logDate(LogData, 2)
                Dim EvType As Integer = CInt(IIf(LogData(8) = 1, -11, -12))

                sql = "SELECT COUNT(*) AS LOG_COUNT"
                sql &= " FROM T_EVENTLOG"
                ' Uses the device's SerialNo, because no header is parsed here.
                sql &= " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(SerialNo)
                sql &= " AND SENSOR_NO = " & SenCount
                sql &= " AND TYPE = 1"
                sql &= " AND EVENT_ID = " & EvType
                sql &= " AND EVENT_DATE = #" & Format(evDate, "s").Replace("T", " ") & "#"
                If logOleDB.SelectSqlScalar(sql) = 0 Then
                    sql = "INSERT INTO T_EVENTLOG ("
                    sql &= " ID, SERIAL_NO, SENSOR_NO, EVENT_NO, EVENT_DATE,"
                    sql &= " EVENT_ID, TYPE"
                    sql &= " ) VALUES ("
                    sql &= " " & logOleDB.Val2SqlStr(id)
                    sql &= " ," & logOleDB.Val2SqlStr(SerialNo)
                    sql &= " ," & logOleDB.Val2SqlStr(SenCount)
                    sql &= " ," & logOleDB.Val2SqlStr(idEvent)
                    sql &= " ," & logOleDB.Val2SqlStr(evDate)
                    sql &= " ," & logOleDB.Val2SqlStr(EvType)
                    sql &= " ,1"
                    sql &= ")"
                    logOleDB.ExecuteSql(sql)
                    idEvent = idEvent + 1
                End If


            End If

            sAdrs = sAdrs + &H100
            If sAdrs <= &HFFFF Then GoTo Rloop

            logOleDB.CommitSubTrans()
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine( _
                AppLog.EnumLogMode.RELEASE, _
                ex.Message & vbNewLine & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            FileClose(Tfno)

        End Try
    End Function
    ''' <summary>
    ''' Scans 256-byte pages from 0x70000 to 0x7FFFF. Each page that starts with 0xEE 0xEE gives a
    ''' header date and a list of calibration or test records, handed to SetCalData up to a 0xFF
    ''' byte.
    ''' </summary>
    Public Overrides Function CalibrationHistoryFileRead(ByVal id As Integer, _
            ByVal calDatePc As Date, _
            ByVal logOleDB As OleDbCon, _
            ByVal fpath As String) As Integer
        'Calibration log read
        Dim Tfno As Integer
        Dim LogData() As Byte
        Dim sAdrs As Long
        Dim Sample As Long
        Try
            logOleDB.Begin()

            Tfno = FreeFile()
            FileOpen(Tfno, fpath, OpenMode.Binary, OpenAccess.Read)

            LogData = getFlashDump(Tfno, &H78000, 2)
            If LogData(0) = &HFF And LogData(1) = &HFF Then
                sAdrs = &H70000
            Else
                sAdrs = &H78000
            End If
            sAdrs = &H70000
Rloop:
            LogData = getFlashDump(Tfno, sAdrs, 256)
            If LogData(0) = &HEE And LogData(1) = &HEE Then
                ' Updated for every tagged page, so it ends up holding the address of the last
                ' one.
                g_lastCalpage = sAdrs
                Sample = LogData(2) * 256& + LogData(3)

                Call ClearIntervalBuffer()
                Dim st As Integer = 0
                Call SetHeader(LogData, st, logOleDB, 2)
                st = st + 2
DarkLoop:
                Do While True
                    ' A second 0xEE 0xEE pair inside the record list is stepped over rather than
                    ' parsed as a record.
                    If (LogData(st) = &HEE) And (LogData(st + 1) = &HEE) Then
                        st += 2 'Skip broken data instead of dark area
                    End If
                    If LogData(st) = &HFF Then
                        Exit Do
                    End If
                    Call SetCalData(LogData, st, calDatePc, logOleDB)
                Loop
            End If

            sAdrs = sAdrs + &H100
            If sAdrs <= &H7FFFF Then GoTo Rloop

            logOleDB.CommitSubTrans()
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine( _
                AppLog.EnumLogMode.RELEASE, _
                ex.Message & vbNewLine & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9
        Finally
            FileClose(Tfno)

        End Try
    End Function
    ''' <summary>
    ''' A lead byte of 0x70 or above is a 6-byte test record for slot byte - 0x70; otherwise it is a
    ''' 5-byte calibration record for slot byte - 0x60. So 0x61 is a calibration for sensor 2 and
    ''' 0x72 a test for sensor 3. Both take the header date and are skipped when a matching row with
    ''' a non-zero number exists.
    ''' </summary>
    Public Function SetCalData(ByVal vData() As Byte, _
            ByRef st As Integer, _
            ByVal calDatePc As Date, _
            ByVal logOleDB As OleDbCon) As Boolean
        Dim Cal0 As Single
        Dim Cal1 As Single
        Dim LogDate As Date
        Dim DatM As Single
        Dim SenCount As Integer
        ' Sampling records the record kind, and it also decides the step applied to st at the end.
        If vData(st) >= &H70 Then
            SenCount = vData(st) - &H70
            GasBase.Sampling = 1
        Else
            SenCount = vData(st) - &H60
            GasBase.Sampling = 0
        End If
        Dim Dpoint As Integer = GasLists(SenCount).Points
        If Dpoint <> -101 Then

            If GasBase.Sampling = 0 Then
                'Zero Calibration (Calibration Histroy)
                Dim sql As String = "SELECT MAX(CAL_NO)+1 AS NEW_CAL_NO"
                sql &= " FROM T_CALLOG"
                Dim oCalNo As Object = logOleDB.SelectSqlScalar(sql)
                Dim Cal_No As Integer
                If oCalNo Is System.DBNull.Value Then
                    Cal_No = 1
                Else
                    Cal_No = CType(oCalNo, Integer)
                End If

                Dim bjudge As Boolean
                ' Before and after values use the sensor's point count, and 0xFEFE stores -1. An
                ' after value of 0xFEFE also sets JUDGE to False.
                If vData(st + 1) = &HFE And vData(st + 2) = &HFE Then
                    Cal0 = -1
                Else
                    Cal0 = (CInt(vData(st + 1)) * &H100 + CInt(vData(st + 2))) / (10 ^ Dpoint)
                End If
                If vData(st + 3) = &HFE And vData(st + 4) = &HFE Then
                    Cal1 = -1
                    bjudge = False
                Else
                    Cal1 = (CInt(vData(st + 3)) * &H100 + CInt(vData(st + 4))) / (10 ^ Dpoint)
                    bjudge = True
                End If

                'ADD Date & Time (CAL_DATE is not same all sensor)
                LogDate = GasBase.Dates
                sql = "SELECT COUNT(*) AS CALLOG_COUNT"
                sql &= " FROM T_CALLOG"
                sql &= " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(GasBase.SerialNo)
                sql &= " AND SENSOR_NO = " & logOleDB.Val2SqlStr(SenCount + 1)
                sql &= " AND CAL_DATE = #" & Format(LogDate, "s").Replace("T", " ") & "#"
                sql &= " AND CAL_NO <> 0"
                If logOleDB.SelectSqlScalar(sql) = 0 Then
                    sql = "INSERT INTO T_CALLOG ("
                    sql &= " ID, SERIAL_NO, SENSOR_NO, CAL_NO, CAL_DATE, CAL_DATE_PC,"
                    sql &= " BEFORE_CAL, AFTER_CAL, JUDGE, SEND_NO"
                    sql &= " ) VALUES ("
                    sql &= " " & logOleDB.Val2SqlStr(ID)
                    sql &= " ," & logOleDB.Val2SqlStr(GasBase.SerialNo)
                    sql &= " ," & logOleDB.Val2SqlStr(SenCount + 1)
                    sql &= " ," & logOleDB.Val2SqlStr(Cal_No)
                    sql &= " ," & logOleDB.Val2SqlStr(LogDate)
                    ' A calDatePc of Date.MinValue stores NULL in CAL_DATE_PC.
                    If calDatePc = Date.MinValue Then
                        sql &= " ,NULL"
                    Else
                        sql &= " ," & logOleDB.Val2SqlStr(calDatePc)
                    End If
                    sql &= " ," & logOleDB.Val2SqlStr(Cal0)
                    sql &= " ," & logOleDB.Val2SqlStr(Cal1)
                    sql &= " ," & logOleDB.Val2SqlStr(bjudge)
                    sql &= " ," & logOleDB.Val2SqlStr(SendNo)
                    sql &= ")"
                    logOleDB.ExecuteSql(sql)
                    Cal_No = Cal_No + 1
                End If
            Else
                'Test History
                Dim sql As String = "SELECT MAX(TEST_NO)+1 AS NEW_CAL_NO"
                sql &= " FROM T_TESTLOG"
                Dim oCalNo As Object = logOleDB.SelectSqlScalar(sql)
                Dim Cal_No As Integer
                If oCalNo Is System.DBNull.Value Then
                    Cal_No = 1
                Else
                    Cal_No = CType(oCalNo, Integer)
                End If
                'Data not found Insert
                If vData(st + 1) = &HFE And vData(st + 2) = &HFE Then
                    DatM = -1
                Else
                    DatM = (CInt(vData(st + 1)) * &H100 + CInt(vData(st + 2))) / (10 ^ Dpoint)
                End If
                If vData(st + 3) = &HFE And vData(st + 4) = &HFE Then
                    Cal1 = -1
                Else
                    Cal1 = (CInt(vData(st + 3)) * &H100 + CInt(vData(st + 4))) / (10 ^ Dpoint)
                End If
                'ADD TEST Date
                LogDate = GasBase.Dates
                ' Any other value at +5, including 0, gives False.
                Dim jdg As Boolean = IIf(vData(st + 5) = 1, True, False)
                sql = "SELECT COUNT(*) AS CALLOG_COUNT"
                sql &= " FROM T_TESTLOG"
                sql &= " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(GasBase.SerialNo)
                sql &= " AND SENSOR_NO = " & logOleDB.Val2SqlStr(SenCount + 1)
                sql &= " AND TEST_DATE = #" & Format(LogDate, "s").Replace("T", " ") & "#"
                sql &= " AND TEST_NO <> 0"
                If logOleDB.SelectSqlScalar(sql) = 0 Then
                    sql = "INSERT INTO T_TESTLOG"
                    sql &= " (ID, SERIAL_NO, SENSOR_NO, TEST_NO, TEST_DATE,"
                    sql &= " TEST_RESULT, CONCENTRATION, JUDGE, SEND_NO)"
                    sql &= " VALUES ("
                    sql &= " " & logOleDB.Val2SqlStr(ID)
                    sql &= " ," & logOleDB.Val2SqlStr(GasBase.SerialNo)
                    sql &= " ," & logOleDB.Val2SqlStr(SenCount + 1)
                    sql &= " ," & logOleDB.Val2SqlStr(Cal_No)
                    sql &= " ," & logOleDB.Val2SqlStr(LogDate)
                    sql &= " ," & logOleDB.Val2SqlStr(DatM)
                    sql &= " ," & logOleDB.Val2SqlStr(Cal1)
                    sql &= " ," & logOleDB.Val2SqlStr(jdg)
                    sql &= " ," & logOleDB.Val2SqlStr(SendNo)
                    sql &= ")"
                    logOleDB.ExecuteSql(sql)
                    Cal_No = Cal_No + 1
                End If

            End If
        End If
        ' st advances by the record length that Sampling selects, 5 or 6 bytes, even when the
        ' insert was skipped.
        If GasBase.Sampling = 0 Then
            st = st + 5
        Else
            st = st + 6
        End If
        Return True
    End Function
End Class
