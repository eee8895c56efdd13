' Sends read, write and check commands to the device and decodes its replies for zero chase, the
' valve pump, zero-calibration results and the oxygen alarm type. Each method builds a two-letter
' command code with a type letter ("R", "W" or "C") and passes it to MakeCmdStrAndSendCmdStr,
' which fills a response string. The method then takes one character per value from that response,
' starting at index 10. It stores the decoded result in inherited m_ fields, which callers read
' after a zero return. A nonzero code from the send call is returned unchanged, a caught exception
' becomes -9, and exhausted write retries become -5.
Partial Public Class DeviceGX2003
    Inherits BaseDevice

    Public Overrides Function ZeroChaseRead() As Integer

        Try
            ' ReDim without Preserve resets every flag to False, so a failed call or an ACK-only
            ' reply leaves no stale values from an earlier call; the array holds SensorCmdCount
            ' entries.
            ReDim m_ZeroChase.Read.Sensor(SensorCmdCount - 1)

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmdCode As String = "UZ"
            Dim typ As String = "R"
            Dim dat As String = ""
            Dim resDat As String = ""

            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdCode, typ, dat, ChrW(4), resDat, 10)
            If ret <> 0 Then
                Return ret
            End If

            ' An ACK at index 10 means the reply carries no sensor data, so the flags stay False.
            ' Otherwise the character at index 10 + (i - 1) holds sensor i: with three sensors,
            ' characters 10, 11 and 12 map to Sensor(0), Sensor(1) and Sensor(2).
            If resDat.Substring(10, 1) <> ACK Then
                For i As Integer = 1 To SensorCmdCount Step 1
                    Dim str1 As String = resDat.Substring(10 + ((i - 1) * 1), 1).Trim
                    m_ZeroChase.Read.Sensor(i - 1) = g_ClsStringHandler.OneZero2Bool(str1)
                Next i
            End If
            Return 0

        Catch ex As Exception
            ' A reply shorter than 10 + SensorCmdCount characters makes Substring throw, and that
            ' exception ends here as -9.
            Return -9
        End Try

    End Function

    Public Overrides Function ZeroChaseWrite(ByVal sensorValue() As Boolean) As Integer

        Try
            ReDim m_ZeroChase.Write.Sensor(SensorCmdCount - 1)
            m_CommTimeOut = g_Setting.TimeOutA
            Dim i As Integer
            Dim retValue As String = ""
            Dim Dat As String = ""
            Dim cmdCode As String = "UZ"
            Dim typ As String = "W"

            ' Builds one character per sensor in index order; sensorValue must have at least
            ' SensorCmdCount entries, or the indexer throws and the method returns -9.
            For i = 0 To SensorCmdCount - 1
                Dat = Dat & g_ClsStringHandler.Bool2OneZero(sensorValue(i))
            Next i

            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdCode, typ, Dat, ChrW(4), retValue, 10)
            If ret <> 0 Then
                Return ret
            End If


            ' Decodes the reply the same way as ZeroChaseRead, from index 10 onward, into the
            ' Write array, but with no ACK check, so every position must hold a character.
            For i = 1 To SensorCmdCount Step 1
                m_ZeroChase.Write.Sensor(i - 1) = g_ClsStringHandler.OneZero2Bool(retValue.Substring(10 + ((i - 1) * 1), 1))
            Next i

            Return 0
        Catch ex As Exception
            Return -9
        End Try


    End Function

    Public Overrides Function CheckComplete(ByVal cmd As String) As Boolean

        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim typ As String = "C"
            Dim Dat As String = ""
            Dim retValue As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, typ, Dat, ChrW(4), retValue, 10)

            ' Keeps the raw send result beside the flag so a caller can see why completion was
            ' False; Complete is True only when the send returns 0, and no part of the reply is
            ' inspected.
            m_Complete.Ret = ret
            If ret = 0 Then
                m_Complete.Complete = True
            Else
                m_Complete.Complete = False
            End If
            Return m_Complete.Complete
        Catch ex As Exception
            ' An exception returns False without updating m_Complete, so its fields may still hold
            ' the previous call's values.
            Return False
        End Try

    End Function

    Public Overrides Function ValvePumpRead() As Integer

        Try
            ' Cleared first so that a failed exchange leaves 0 rather than the last value read.
            m_ValvePump.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmdCode As String = "BP"
            Dim dat As String = ""
            Dim typ As String = ""
            Dim resDat As String = ""
            typ = "R"

            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdCode, typ, dat, ChrW(4), resDat, 10)
            If ret <> 0 Then
                Return ret
            End If
            ' Only the single character at index 10 is used, so the value is one digit; a
            ' non-digit or a blank that trims to empty makes CInt throw, and the method returns
            ' -9.
            m_ValvePump.Read = CInt(resDat.Substring(10, 1).Trim)

            Return 0

        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Overrides Function ValvePumpWrite(ByVal value As Integer) As Integer

        Try
            m_ValvePump.Write = 0

            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmdCode As String = "BP"
            Dim dat As String = ""
            Dim typ As String = ""
            Dim resDat As String = ""
            ' CStr gives the decimal text of value, e.g. 1 becomes "1"; a multi-digit or negative
            ' value sends several characters, while only the reply's character at index 10 is read
            ' back.
            dat = CStr(value)
            typ = "W"

            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdCode, typ, dat, ChrW(4), resDat, 10)
            If ret <> 0 Then
                Return ret
            End If

            m_ValvePump.Write = CInt(resDat.Substring(10, 1).Trim)


            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Overrides Function ZeroCalibrationResultRead() As Integer
        Try

            ' Reset before the exchange, so a failed call leaves every entry False.
            ReDim m_ZeroCalibration.Write.SensorIsOK(SensorCmdCount - 1)

            m_CommTimeOut = g_Setting.TimeOutA
            Dim i As Integer
            Dim cmdCode As String
            Dim typ As String
            Dim dat As String
            Dim resDat As String
            cmdCode = "SI"
            typ = "R"
            dat = ""
            resDat = ""

            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdCode, typ, dat, ChrW(4), resDat, 10)
            If ret <> 0 Then
                Return ret
            End If
            ' Each SensorIsOK entry is the negation of the decoded character at index 10 + (i -
            ' 1), so a sensor counts as OK when OneZero2Bool returns False for its character.
            For i = 1 To SensorCmdCount Step 1
                m_ZeroCalibration.Write.SensorIsOK(i - 1) = Not g_ClsStringHandler.OneZero2Bool(resDat.Substring(10 + ((i - 1) * 1), 1))
            Next i
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Overrides Function OxyAlarmTypeRead() As Integer
        Try
            m_OxyAlarmType.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmdCode As String = "AT"
            Dim dat As String = ""
            Dim typ As String = ""
            Dim resDat As String = ""
            typ = "R"

            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdCode, typ, dat, ChrW(4), resDat, 10)
            If ret <> 0 Then
                Return ret
            End If
            ' Same ACK rule as ZeroChaseRead: an ACK at index 10 leaves the value at 0.
            If resDat.Substring(10, 1) <> ACK Then
                m_OxyAlarmType.Read = CInt(resDat.Substring(10, 1).Trim)
            End If
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Overrides Function OxyAlarmTypeWrite(ByVal OxyAlarmType As Integer) As Integer
        ' There is no Try block here, so a short reply or a non-digit echo raises an exception to
        ' the caller instead of returning -9.
        m_OxyAlarmType.Write = 0

        m_CommTimeOut = g_Setting.TimeOutA

        Dim cmdCode As String = "AT"
        Dim dat As String = ""
        Dim typ As String = ""
        Dim resDat As String = ""
        typ = "W"
        Dim cnt As Integer
        dat = CStr(OxyAlarmType)

        cnt = 1
        ' Resends until the reply echoes dat starting at index 10, and cnt counts attempts. With
        ' MaxRetry = 2, a third mismatch (cnt = 3 > 2) returns -5, so there are at most MaxRetry +
        ' 1 sends. A nonzero send result ends the loop at once.
        Do
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdCode, typ, dat, ChrW(4), resDat, 10)
            If ret <> 0 Then
                Return ret
            End If
            If dat = resDat.Substring(10, dat.Length) Then
                Exit Do
            Else
                If cnt > g_Setting.MaxRetry Then
                    Return -5
                End If
            End If
            cnt = cnt + 1
        Loop

        m_OxyAlarmType.Write = CInt(resDat.Substring(10, 1).Trim)
        ' On success the Read field is set to the confirmed written value, so it reflects the new
        ' setting without another exchange.
        m_OxyAlarmType.Read = m_OxyAlarmType.Write

        Return 0
    End Function

    Public Overrides Function DestinationRead() As Integer
        MsgBox("no function !!")
    End Function
    Public Overrides Function DestinationWrite(ByVal Destination As Integer) As Integer
        MsgBox("no function !!")
    End Function
    Public Overrides Function AutoZeroRead() As Integer
        MsgBox("no function !!")
    End Function
    Public Overrides Function AutoZeroWrite(ByVal AutoZero As Integer) As Integer
        MsgBox("no function !!")
    End Function
    Public Overrides Function DemandZeroRead() As Integer
    End Function
    Public Overrides Function DemandZeroWrite(ByVal DemandZero As Integer) As Integer
    End Function
    Public Overrides Function UserPasswordRead() As Integer
    End Function
    Public Overrides Function UserPasswordWrite(ByVal Used As Integer, ByVal Passwd As String) As Integer
    End Function

    Public Overrides Function DischargeWrite(ByVal dat As Integer) As Integer

    End Function

    Public Overrides Function IntervalTrendFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer

    End Function
    Public Overrides Function AlarmTrendFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer

    End Function

    Public Overrides Function AlarmEventFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer

    End Function
    Public Overrides Function FailureEventFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer

    End Function
    Public Overrides Function CalibrationHistoryFileRead(ByVal id As Integer, ByVal calDatePc As Date, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer

    End Function
    Public Overrides Function PowerOnOffEventFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer

    End Function

    Public Overrides Function BumpRemainderRead() As Integer

    End Function
    Public Overrides Function BumpRemainderWrite(ByVal BumpRemainder As Integer) As Integer

    End Function
    Public Overrides Function BumpLimitRead() As Integer

    End Function
    Public Overrides Function BumpLimitWrite(ByVal BumpLimit As Integer) As Integer

    End Function

    Public Overrides Function BumpDueActRead() As Integer

    End Function
    Public Overrides Function BumpDueActWrite(ByVal BumpDueAct As Integer) As Integer

    End Function

    Public Overrides Function BumpFunctionRead() As Integer

    End Function
    Public Overrides Function BumpFunctionWrite(ByVal BumpFunction As Integer) As Integer

    End Function

    Public Overrides Function BumpCondRead() As Integer

    End Function
    Public Overrides Function BumpCondWrite( _
        ByVal BumpTime As Integer, _
        ByVal threshold As Integer, _
        ByVal BumpFailCalTime As Integer, _
        ByVal BumpFailCal As Integer _
        ) As Integer

    End Function

    Public Overrides Function LastBumpRead( _
        ByVal id As Integer, _
        ByVal logOleDB As CalibrationStation.General.OleDbCon _
        ) As Integer

    End Function
    Public Overrides Function BumpExec() As Integer

    End Function

End Class
