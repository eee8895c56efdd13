' Reads values from and sends commands to a device, one method per two-letter command, each passed
' to MakeCmdStrAndSendCmdStr with "R" or "W" and empty data. Each method first sets m_CommTimeOut
' from g_Setting.TimeOutA, then cuts fixed-position fields out of the reply into the Read or Write
' part of an m_ member. Reply fields start at character 10; an ACK there means "no data" for read
' commands and "accepted" for write commands. Every method returns the send call's nonzero code
' unchanged, -9 on any exception (short replies and unparsable fields included), and 0 otherwise.
' FlashMemoryDumpRead repeats the exchange, answering each chunk with ACK until a reply ends in
' EOT, and writes the payload to a file.
Option Strict Off
Option Explicit On
Imports System.IO

Partial Public Class DeviceGX2003
    Inherits BaseDevice
	
	
    ' ========================================================================
    '   NowDensityValueRead
    '   機能：Now 濃度値を取得する
    '   備考：Read専用
    ' ========================================================================
    Public Overrides Function NowDensityValueRead() As Integer
        Dim TmpCmd As String
        Dim TmpData As String
        Dim TmpReadData As String
        Dim TmpRcvData As String
        Dim RtnCode As Integer
        Dim Token As String
        Dim i As Integer

        Try
            ' ReDim without Preserve replaces the array before anything is sent, so every early
            ' exit leaves SensorCmdCount zeroed entries rather than readings from an earlier call.
            ReDim m_NowDensityValue.Read.SensorValue(SensorCmdCount - 1)

            ' --------------------------------------------------------------------
            ' 通信タイムアウト値設定
            ' --------------------------------------------------------------------
            m_CommTimeOut = g_Setting.TimeOutA

            ' --------------------------------------------------------------------
            ' コマンドを生成する
            ' --------------------------------------------------------------------
            TmpCmd = "DN"

            ' --------------------------------------------------------------------
            ' コマンドを送信してDEVICE電文を受信する
            ' --------------------------------------------------------------------
            TmpReadData = "R"
            TmpData = ""
            TmpRcvData = ""

            ' The reply is read from TmpRcvData afterwards, so this call must hand the received
            ' text back through that argument.
            RtnCode = MakeCmdStrAndSendCmdStr(TmpCmd, TmpReadData, TmpData, EOT, TmpRcvData, 10)
            If (RtnCode <> 0) Then
                NowDensityValueRead = RtnCode
                Exit Function
            End If

            ' --------------------------------------------------------------------
            ' 受信データを確認する
            ' --------------------------------------------------------------------
            If (TmpRcvData.Substring(10, 1) <> ACK) Then
                ' A reply without ACK at offset 10 is taken to carry readings. Each sensor has a
                ' 6-character slot starting at offset 10: 5 value characters and one separator.
                ' For example, sensor 3 is read from Substring(22, 5). A reply shorter than the
                ' last slot throws, and the method returns -9.
                For i = 1 To SensorCmdCount

                    Token = TmpRcvData.Substring(10 + ((i - 1) * 6), 5).Trim
                    ' "*****" is stored as -1 and "FAIL" as -3. Any other token goes through CSng,
                    ' so a non-numeric token throws and the method returns -9, with earlier slots
                    ' already filled.
                    If (Token = "*****") Then
                        m_NowDensityValue.Read.SensorValue(i - 1) = -1
                    ElseIf (Token = "FAIL") Then
                        m_NowDensityValue.Read.SensorValue(i - 1) = -3
                    Else
                        m_NowDensityValue.Read.SensorValue(i - 1) = CSng(Token)
                    End If

                Next

            Else
                ' An ACK where data should be returns -5 and leaves the array zero-filled from the
                ' ReDim above.
                NowDensityValueRead = -5
                Exit Function
            End If

            NowDensityValueRead = 0

        Catch ex As Exception
            NowDensityValueRead = -9

        End Try
    End Function

    ' ========================================================================
    '   RomNumberRead
    '   機能：内蔵センサーのROM番号を取得する
    '   備考：Read専用
    ' ========================================================================
    Public Overrides Function RomNumberRead() As Integer
        Dim TmpCmd As String
        Dim TmpData As String
        Dim TmpReadData As String
        Dim TmpRcvData As String
        Dim RtnCode As Integer

        Try
            ' The sensor ROM number is cleared first, so a failed exchange leaves Nothing.
            ' m_CradleRomNo is not reset here and keeps its previous value on failure.
            m_RomNumber.Read = Nothing

            ' --------------------------------------------------------------------
            ' 通信タイムアウト値設定
            ' --------------------------------------------------------------------
            m_CommTimeOut = g_Setting.TimeOutA

            ' --------------------------------------------------------------------
            ' コマンドを生成する
            ' --------------------------------------------------------------------
            TmpCmd = "VP"

            ' --------------------------------------------------------------------
            ' コマンドを送信してDEVICE電文を受信する
            ' --------------------------------------------------------------------
            TmpReadData = "R"
            TmpData = ""
            TmpRcvData = ""

            RtnCode = MakeCmdStrAndSendCmdStr(TmpCmd, TmpReadData, TmpData, EOT, TmpRcvData, 10)
            If (RtnCode <> 0) Then
                RomNumberRead = RtnCode
                Exit Function
            End If

            ' --------------------------------------------------------------------
            ' センサー部のROM番号を取得する
            ' --------------------------------------------------------------------
            m_RomNumber.Read = TmpRcvData.Substring(10, 5).Trim

            ' --------------------------------------------------------------------
            ' クレードルのROM番号を取得する
            ' --------------------------------------------------------------------
            If (TmpRcvData.Length = 25) Then
                ' Only a reply of exactly 25 characters carries the second ROM number, at
                ' characters 16 to 20. Any other length stores the placeholder "-----" instead.
                m_CradleRomNo.Read = TmpRcvData.Substring(16, 5).Trim
            Else
                m_CradleRomNo.Read = "-----"
            End If

            RomNumberRead = 0

        Catch ex As Exception
            RomNumberRead = -9

        End Try
    End Function

    ' ========================================================================
    '   SUMValueRead
    '   機能：SUM値を取得する
    '   備考：Read専用
    ' ========================================================================
    Public Overrides Function SUMValueRead() As Integer
        Dim TmpCmd As String
        Dim TmpData As String
        Dim TmpReadData As String
        Dim TmpRcvData As String
        Dim RtnCode As Integer

        Try
            ' The value is reset to 0 before sending, so a failed exchange leaves 0 rather than a
            ' stale sum. The cradle sum is not reset.
            m_SUMValue.Read = 0

            ' --------------------------------------------------------------------
            ' 通信タイムアウト値設定
            ' --------------------------------------------------------------------
            m_CommTimeOut = g_Setting.TimeOutA

            ' --------------------------------------------------------------------
            ' コマンドを生成する
            ' --------------------------------------------------------------------
            TmpCmd = "VS"

            ' --------------------------------------------------------------------
            ' コマンドを送信してDEVICE電文を受信する
            ' --------------------------------------------------------------------
            TmpReadData = "R"
            TmpData = ""
            TmpRcvData = ""

            RtnCode = MakeCmdStrAndSendCmdStr(TmpCmd, TmpReadData, TmpData, EOT, TmpRcvData, 10)
            If (RtnCode <> 0) Then
                SUMValueRead = RtnCode
                Exit Function
            End If

            ' --------------------------------------------------------------------
            ' 受信データを確認する
            ' --------------------------------------------------------------------
            If (TmpRcvData.Substring(10, 1) <> ACK) Then

                ' The 4-character field at offset 10 is parsed as hexadecimal only when Model is
                ' GX-2003 or GX-2009. For example, "1A2F" becomes &H1A2F = 6703.
                If (Model = "GX-2003") Or _
                   (Model = "GX-2009") Then
                    m_SUMValue.Read = CInt("&H" & TmpRcvData.Substring(10, 4).Trim)

                Else
                    ' &H10000 (65536) is one more than the largest 4-digit hex value, FFFF
                    ' (65535). It therefore cannot be mistaken for a parsed sum and marks "no
                    ' value" throughout this method.
                    m_SUMValue.Read = &H10000
                End If

                ' --------------------------------------------------------------------
                ' クレードルのSUM値取得
                ' --------------------------------------------------------------------
                If (TmpRcvData.Length = 23) Then
                    ' Only a reply of exactly 23 characters carries the cradle sum, as 4 hex
                    ' characters at offset 15. Other lengths get the 65536 marker.
                    m_CradleSUM.Read = CInt("&H" & TmpRcvData.Substring(15, 4).Trim)
                Else
                    m_CradleSUM.Read = &H10000
                End If

            Else
                ' An ACK reply carries no sums, so both values get the marker. The method still
                ' returns 0.
                m_SUMValue.Read = &H10000

                ' --------------------------------------------------------------------
                ' クレードルのSUM値
                ' --------------------------------------------------------------------
                m_CradleSUM.Read = &H10000

            End If

            SUMValueRead = 0

        Catch ex As Exception
            SUMValueRead = -9

        End Try
    End Function

    ' ========================================================================
    '   ADValueRead
    '   機能：A/D値を取得する
    '   備考：Read専用
    ' ========================================================================
    Public Overrides Function ADValueRead() As Integer
        Dim TmpCmd As String
        Dim TmpData As String
        Dim TmpReadData As String
        Dim TmpRcvData As String
        Dim RtnCode As Integer
        Dim TmpCh As String

        Try
            ' All eight channels are zeroed first, so a blank field, or an exception partway
            ' through parsing, leaves later channels at 0.
            m_ADValue.Read.Ch0 = 0
            m_ADValue.Read.Ch1 = 0
            m_ADValue.Read.Ch2 = 0
            m_ADValue.Read.Ch3 = 0
            m_ADValue.Read.Ch4 = 0
            m_ADValue.Read.Ch5 = 0
            m_ADValue.Read.Ch6 = 0
            m_ADValue.Read.Ch7 = 0

            ' --------------------------------------------------------------------
            ' 通信タイムアウト値設定
            ' --------------------------------------------------------------------
            m_CommTimeOut = g_Setting.TimeOutA

            ' --------------------------------------------------------------------
            ' コマンドを生成する
            ' --------------------------------------------------------------------
            TmpCmd = "HA"

            ' --------------------------------------------------------------------
            ' コマンドを送信してDEVICE電文を受信する
            ' --------------------------------------------------------------------
            TmpReadData = "R"
            TmpData = ""
            TmpRcvData = ""

            RtnCode = MakeCmdStrAndSendCmdStr(TmpCmd, TmpReadData, TmpData, EOT, TmpRcvData, 10)
            If (RtnCode <> 0) Then
                ADValueRead = RtnCode
                Exit Function
            End If

            ' --------------------------------------------------------------------
            ' 受信データを確認する
            ' --------------------------------------------------------------------
            ' Ch0
            TmpCh = TmpRcvData.Substring(10, 4).Trim
            ' Each channel is 4 hex characters on a 5-character stride from offset 10, so Ch7 sits
            ' at 45 to 48. The reply must be at least 49 characters, or Substring throws and the
            ' method returns -9. A field that is all spaces trims to "" and is skipped, keeping
            ' its 0.
            If (TmpCh <> "") Then m_ADValue.Read.Ch0 = CInt("&H" & TmpCh)

            ' Ch1
            TmpCh = TmpRcvData.Substring(15, 4).Trim
            If (TmpCh <> "") Then m_ADValue.Read.Ch1 = CInt("&H" & TmpCh)

            ' Ch2
            TmpCh = TmpRcvData.Substring(20, 4).Trim
            If (TmpCh <> "") Then m_ADValue.Read.Ch2 = CInt("&H" & TmpCh)

            ' Ch3
            TmpCh = TmpRcvData.Substring(25, 4).Trim
            If (TmpCh <> "") Then m_ADValue.Read.Ch3 = CInt("&H" & TmpCh)

            ' Ch4
            TmpCh = TmpRcvData.Substring(30, 4).Trim
            If (TmpCh <> "") Then m_ADValue.Read.Ch4 = CInt("&H" & TmpCh)

            ' Ch5
            TmpCh = TmpRcvData.Substring(35, 4).Trim
            If (TmpCh <> "") Then m_ADValue.Read.Ch5 = CInt("&H" & TmpCh)

            ' Ch6
            TmpCh = TmpRcvData.Substring(40, 4).Trim
            If (TmpCh <> "") Then m_ADValue.Read.Ch6 = CInt("&H" & TmpCh)

            ' Ch7
            TmpCh = TmpRcvData.Substring(45, 4).Trim
            If (TmpCh <> "") Then m_ADValue.Read.Ch7 = CInt("&H" & TmpCh)

            ADValueRead = 0

        Catch ex As Exception
            ADValueRead = -9

        End Try
    End Function

    ' ========================================================================
    '   DataLogClearWrite
    '   機能：データログをクリアする
    '   備考：Write専用
    ' ========================================================================
    Public Overrides Function DataLogClearWrite() As Integer
        Dim TmpCmd As String
        Dim TmpData As String
        Dim TmpReadData As String
        Dim TmpRcvData As String
        Dim RtnCode As Integer

        Try
            ' The flag starts False, so it is only True when the device answered with ACK in this
            ' call.
            m_DataLogClear.Write = False

            ' --------------------------------------------------------------------
            ' 通信タイムアウト値設定
            ' --------------------------------------------------------------------
            m_CommTimeOut = g_Setting.TimeOutA

            ' --------------------------------------------------------------------
            ' コマンドを生成する
            ' --------------------------------------------------------------------
            TmpCmd = "XC"

            ' --------------------------------------------------------------------
            ' コマンドを送信してDEVICE電文を受信する
            ' --------------------------------------------------------------------
            TmpReadData = "W"
            TmpData = ""
            TmpRcvData = ""

            RtnCode = MakeCmdStrAndSendCmdStr(TmpCmd, TmpReadData, TmpData, EOT, TmpRcvData, 10)
            If (RtnCode <> 0) Then
                DataLogClearWrite = RtnCode
                Exit Function
            End If

            ' --------------------------------------------------------------------
            ' 受信データを確認する
            ' --------------------------------------------------------------------
            If (TmpRcvData.Substring(10, 1) = ACK) Then
                ' A reply without ACK still returns 0 with the flag False. Callers must check
                ' m_DataLogClear.Write, not just the return code, to know the clear was accepted.
                m_DataLogClear.Write = True
            Else
                m_DataLogClear.Write = False
            End If

            DataLogClearWrite = 0

        Catch ex As Exception
            DataLogClearWrite = -9

        End Try
    End Function

    ' ========================================================================
    '   PowerOffWrite
    '   機能：強制的に電源をOFFにする
    '   備考：Write専用
    ' ========================================================================
    Public Overrides Function PowerOffWrite() As Integer
        Dim TmpCmd As String
        Dim TmpData As String
        Dim TmpReadData As String
        Dim TmpRcvData As String
        Dim RtnCode As Integer

        Try
            ' As with the log clear, the return code only reports the exchange. Whether the
            ' command was accepted is in m_PowerOff.Write.
            m_PowerOff.Write = False

            ' --------------------------------------------------------------------
            ' 通信タイムアウト値設定
            ' --------------------------------------------------------------------
            m_CommTimeOut = g_Setting.TimeOutA

            ' --------------------------------------------------------------------
            ' コマンドを生成する
            ' --------------------------------------------------------------------
            TmpCmd = "RO"

            ' --------------------------------------------------------------------
            ' コマンドを送信してDEVICE電文を受信する
            ' --------------------------------------------------------------------
            TmpReadData = "W"
            TmpData = ""
            TmpRcvData = ""

            RtnCode = MakeCmdStrAndSendCmdStr(TmpCmd, TmpReadData, TmpData, EOT, TmpRcvData, 10)
            If (RtnCode <> 0) Then
                PowerOffWrite = RtnCode
                Exit Function
            End If

            ' --------------------------------------------------------------------
            ' 受信データを確認する
            ' --------------------------------------------------------------------
            If (TmpRcvData.Substring(10, 1) = ACK) Then
                ' ACK at offset 10 is the only reply taken as accepted; any other character leaves
                ' the flag False.
                m_PowerOff.Write = True
            Else
                m_PowerOff.Write = False
            End If

            PowerOffWrite = 0

        Catch ex As Exception
            PowerOffWrite = -9

        End Try
    End Function

    ' ========================================================================
    '   FlashMemoryDumpRead
    '   機能：フラッシュメモリーの内容を読み出す
    '   備考：Read専用
    ' ========================================================================
    Public Overrides Function FlashMemoryDumpRead(ByVal filename As String) As Integer
        Dim TmpCmd As String
        Dim TmpData As String
        Dim TmpReadData As String
        Dim TmpRcvData As String
        Dim RtnCode As Integer
        Dim TmpStr As String
        Dim Pos As Integer
        Dim TmpStr2 As String
        Dim fsW As FileStream
        Dim tsW As StreamWriter

        Try
            ' --------------------------------------------------------------------
            ' 通信タイムアウト値設定
            ' --------------------------------------------------------------------
            m_CommTimeOut = g_Setting.TimeOutA

            ' --------------------------------------------------------------------
            ' 記録ファイルを作成する
            ' --------------------------------------------------------------------
            TmpCmd = "EP"
            TmpReadData = "R"
            TmpData = ""
            TmpRcvData = ""

            ' Open File
            fsW = New FileStream(filename, FileMode.Create)
            ' FileMode.Create above truncates an existing file. Encoding.Default writes in the
            ' system's default code page. AutoFlush pushes each Write to the file, so data
            ' received before an early exit is kept.
            tsW = New StreamWriter(fsW, System.Text.Encoding.Default)
            tsW.AutoFlush = True

            ' --------------------------------------------------------------------
            ' コマンドを送信してDEVICE電文を受信する
            ' --------------------------------------------------------------------
            Do
                ' Each chunk is requested with ETB as the terminator argument. TmpData is empty on
                ' the first pass and ACK on every later pass.
                RtnCode = MakeCmdStrAndSendCmdStr(TmpCmd, TmpReadData, TmpData, ETB, TmpRcvData, 10)
                If (RtnCode <> 0) Then
                    ' Closing the StreamWriter also closes the FileStream under it, so the file is
                    ' released on a communication error. Chunks already written stay in the file.
                    tsW.Close()
                    FlashMemoryDumpRead = RtnCode
                    Exit Function
                End If

                ' --------------------------------------------------------------------
                ' 受信データを確認する
                ' --------------------------------------------------------------------
                If (TmpRcvData.Substring(10, 1) = ACK) Then
                    ' An ACK reply contributes no data. The exchange still repeats unless that
                    ' reply ends in EOT.
                    TmpStr = ""
                Else
                    ' The payload starts at offset 25, and the last 4 characters are dropped. For
                    ' example, a 40-character reply yields 11 characters, at positions 25 to 35. A
                    ' reply shorter than 29 characters makes the length negative, which throws and
                    ' ends in -9.
                    TmpStr = TmpRcvData.Substring(25, TmpRcvData.Length - 25 - 4)
                End If

                ' 受信データからデータ部を抜き出し、記録ファイルに出力する
                Do
                    If (TmpStr = "") Then Exit Do

                    ' InStr and Mid count from 1 while Substring counts from 0. With Pos as the
                    ' comma's 1-based position, Substring(0, Pos - 1) takes the text before the
                    ' comma and Mid(TmpStr, Pos + 1) the text after it.
                    Pos = InStr(TmpStr, ",")
                    If (Pos > 0) Then
                        TmpStr2 = TmpStr.Substring(0, Pos - 1)
                        TmpStr = Mid(TmpStr, Pos + 1)
                    Else
                        TmpStr2 = TmpStr
                        TmpStr = ""
                    End If

                    ' The pieces are written with no separator, so the commas are removed from the
                    ' file. For example, "0A,1B,2C" becomes "0A1B2C", and a trailing comma just
                    ' ends the inner loop.
                    tsW.Write(TmpStr2)
                Loop

                ' 受信データからすべてのデータを取得した場合は終了する
                If (Right(TmpRcvData, 1) = EOT) Then Exit Do

                ' ACK is sent as the data of the next request to ask for the following chunk. The
                ' loop runs until a reply's last character is EOT.
                TmpData = ACK
            Loop

            ' Close File
            tsW.Close()
            ' The writer and stream are dropped after closing, so the Catch below cannot close
            ' them a second time.
            tsW = Nothing
            fsW = Nothing
            FlashMemoryDumpRead = 0

        Catch ex As Exception
            ' The writer is closed when it exists, which also closes the stream. The stream is
            ' closed on its own only when the writer was never created.
            If (tsW IsNot Nothing) Then
                tsW.Close()
            ElseIf (fsW IsNot Nothing) Then
                fsW.Close()
            End If
            FlashMemoryDumpRead = -9

        End Try
    End Function
End Class
