' Reads and writes per-sensor alarm levels, auto-calibration densities and two pattern settings on
' the device, and copies its calibration history into the T_CALLOG table. Each exchange first sets
' m_CommTimeOut from g_Setting.TimeOutA, then goes through MakeCmdStrAndSendCmdStr with a
' two-letter command and "R" or "W". Per-sensor replies carry five-character fields starting at
' offset 10, one every six characters, with "*****" stored as -1. Writes send that same layout and
' resend until the device echoes it back, then store the echo in the Write half of the matching m_
' member. Writes read m_AllGasData.Write, so gas names and digit settings must be filled for every
' sensor first. Methods return 0 on success, a nonzero send result unchanged, -5 when a write's
' echo never matches, or -9 on any exception.
Imports CalibrationStation.General

Partial Public Class DeviceGX2003
    Inherits BaseDevice

    ''' <summary>
    ''' Fetches the first alarm level of every sensor with command A1 and stores them in
    ''' m_FirstAlarm.Read, one element per sensor in sensor order.
    ''' </summary>
    Public Overrides Function FirstAlarmRead() As Integer
        Try
            ' ReDim without Preserve replaces the array with zeros, so a call that fails part-way
            ' leaves zeros or partly filled values, never the previous reading.
            ReDim m_FirstAlarm.Read.SensorValue(SensorCmdCount - 1)

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "A1"
            Dim ctrl As String = "R"
            Dim val As String = ""
            Dim recStr As String = ""
            ' recStr receives the device reply; any nonzero result from the send routine goes back
            ' to the caller as is, before any parsing.
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, ctrl, val, ChrW(4), recStr, 10)
            If ret <> 0 Then Return ret

            For i As Integer = 1 To SensorCmdCount
                ' Field i starts at 10 + (i - 1) * 6 and is five characters wide, leaving one
                ' separator character between fields: sensor 1 is at 10-14, sensor 2 at 16-20,
                ' sensor 3 at 22-26. A reply too short for SensorCmdCount fields makes Substring
                ' throw, which ends in -9.
                Dim sensorVal As String = recStr.Substring(10 + ((i - 1) * 6), 5).Trim
                ' Five asterisks mark a sensor with no value and are stored as -1, the same marker
                ' the write methods accept for "no value".
                If sensorVal = "*****" Then
                    m_FirstAlarm.Read.SensorValue(i - 1) = -1
                Else
                    ' The trimmed text is converted implicitly to Single; text that is not a
                    ' number throws and the method returns -9.
                    m_FirstAlarm.Read.SensorValue(i - 1) = sensorVal
                End If
            Next i

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sets the first alarm level of every sensor with command A1 W. sensorValue is indexed by
    ''' sensor from 0, and an entry of -1 sends the no-value placeholder.
    ''' </summary>
    Public Overrides Function FirstAlarmWrite(ByVal sensorValue() As Single) As Integer
        Try
            ReDim m_FirstAlarm.Write.SensorValue(SensorCmdCount - 1)

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "A1"
            Dim ctrl As String = "W"
            Dim val As String = ""
            Dim val1 As String = ""
            For i As Integer = 0 To SensorCmdCount - 1
                ' A sensor without a gas name always gets "*****", whatever sensorValue holds, and
                ' sensorValue(i) is not read for it.
                If m_AllGasData.Write.GasName(i) = "" Then
                    val += val1 & "*****"
                Else
                    If sensorValue(i) = -1 Then
                        val += val1 & "*****"
                    Else
                        ' The value is formatted with the sensor's digit setting from
                        ' m_AllGasData.Write.Degit, then padded on the left to five characters.
                        ' For example, a three-character result becomes two spaces plus those
                        ' three characters.
                        Dim setValue As String = g_ClsOther.DigitToFormat(sensorValue(i), m_AllGasData.Write.Degit(i))
                        val += val1 & setValue.PadLeft(5)
                    End If
                End If
                ' The separator is empty before the first field and a comma after it, so three
                ' sensors give three five-character fields joined by commas, 17 characters in all.
                val1 = ","
            Next i
            Dim recStr As String = ""
            Dim tryCount As Integer = 1
            Do
                ' A failed send returns at once without retrying; only a reply that does not echo
                ' the payload is resent.
                Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, ctrl, val, ChrW(4), recStr, 10)
                If ret <> 0 Then Return ret

                ' The device is expected to echo the exact payload starting at offset 10 of its
                ' reply; any difference in spacing or formatting counts as a mismatch.
                If val = recStr.Substring(10, val.Length) Then Exit Do
                ' The check comes after the send, so up to MaxRetry + 1 attempts are made. With
                ' MaxRetry = 2, the third mismatch leaves tryCount at 3, which is more than 2, and
                ' the method returns -5.
                If tryCount > g_Setting.MaxRetry Then
                    Return -5
                End If
                tryCount += 1
            Loop

            ' The stored values come from the device's echo, parsed the same way as a read, rather
            ' than from the sensorValue argument.
            For i As Integer = 1 To SensorCmdCount
                Dim sensorVal As String = recStr.Substring(10 + ((i - 1) * 6), 5).Trim
                If sensorVal = "*****" Then
                    m_FirstAlarm.Write.SensorValue(i - 1) = -1
                Else
                    m_FirstAlarm.Write.SensorValue(i - 1) = sensorVal
                End If
            Next i

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Same exchange and reply layout as FirstAlarmRead, but uses command A2 and stores the results
    ''' in m_SecondAlarm.Read.
    ''' </summary>
    Public Overrides Function SecondAlarmRead() As Integer
        Try
            ReDim m_SecondAlarm.Read.SensorValue(SensorCmdCount - 1)

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "A2"
            Dim ctrl As String = "R"
            Dim val As String = ""
            Dim recStr As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, ctrl, val, ChrW(4), recStr, 10)
            If ret <> 0 Then Return ret

            For i As Integer = 1 To SensorCmdCount
                Dim sensorVal As String = recStr.Substring(10 + ((i - 1) * 6), 5).Trim
                If sensorVal = "*****" Then
                    m_SecondAlarm.Read.SensorValue(i - 1) = -1
                Else
                    m_SecondAlarm.Read.SensorValue(i - 1) = sensorVal
                End If
            Next i

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Same payload building and echo retry as FirstAlarmWrite, but uses command A2 and fills
    ''' m_SecondAlarm.Write from the echo.
    ''' </summary>
    Public Overrides Function SecondAlarmWrite(ByVal sensorValue() As Single) As Integer
        Try
            ReDim m_SecondAlarm.Write.SensorValue(SensorCmdCount - 1)

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "A2"
            Dim ctrl As String = "W"
            Dim val As String = ""
            Dim val1 As String = ""
            For i As Integer = 0 To SensorCmdCount - 1
                If m_AllGasData.Write.GasName(i) = "" Then
                    val += val1 & "*****"
                Else
                    If sensorValue(i) = -1 Then
                        val += val1 & "*****"
                    Else
                        Dim setValue As String = g_ClsOther.DigitToFormat(sensorValue(i), m_AllGasData.Write.Degit(i))
                        val += val1 & setValue.PadLeft(5)
                    End If
                End If
                val1 = ","
            Next i
            Dim recStr As String = ""
            Dim tryCount As Integer = 1
            Do
                Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, ctrl, val, ChrW(4), recStr, 10)
                If ret <> 0 Then Return ret

                If val = recStr.Substring(10, val.Length) Then Exit Do
                If tryCount > g_Setting.MaxRetry Then
                    Return -5
                End If
                tryCount += 1
            Loop

            For i As Integer = 1 To SensorCmdCount
                Dim sensorVal As String = recStr.Substring(10 + ((i - 1) * 6), 5).Trim
                If sensorVal = "*****" Then
                    m_SecondAlarm.Write.SensorValue(i - 1) = -1
                Else
                    m_SecondAlarm.Write.SensorValue(i - 1) = sensorVal
                End If
            Next i

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads with command AS into m_STELAlarm.Read, using the same six-character field stride and
    ''' "*****" = -1 rule as the other alarm reads.
    ''' </summary>
    Public Overrides Function STELAlarmRead() As Integer
        Try
            ReDim m_STELAlarm.Read.SensorValue(SensorCmdCount - 1)

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "AS"
            Dim ctrl As String = "R"
            Dim val As String = ""
            Dim recStr As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, ctrl, val, ChrW(4), recStr, 10)
            If ret <> 0 Then Return ret

            For i As Integer = 1 To SensorCmdCount
                Dim sensorVal As String = recStr.Substring(10 + ((i - 1) * 6), 5).Trim
                If sensorVal = "*****" Then
                    m_STELAlarm.Read.SensorValue(i - 1) = -1
                Else
                    m_STELAlarm.Read.SensorValue(i - 1) = sensorVal
                End If
            Next i

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes with command AS. The payload rules, the retry limit of MaxRetry + 1 attempts and the
    ''' -5 result are the same as in FirstAlarmWrite.
    ''' </summary>
    Public Overrides Function STELAlarmWrite(ByVal sensorValue() As Single) As Integer
        Try
            ReDim m_STELAlarm.Write.SensorValue(SensorCmdCount - 1)

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "AS"
            Dim ctrl As String = "W"
            Dim val As String = ""
            Dim val1 As String = ""
            For i As Integer = 0 To SensorCmdCount - 1
                If m_AllGasData.Write.GasName(i) = "" Then
                    val += val1 & "*****"
                Else
                    If sensorValue(i) = -1 Then
                        val += val1 & "*****"
                    Else
                        Dim setValue As String = g_ClsOther.DigitToFormat(sensorValue(i), m_AllGasData.Write.Degit(i))
                        val += val1 & setValue.PadLeft(5)
                    End If
                End If
                val1 = ","
            Next i
            Dim recStr As String = ""
            Dim tryCount As Integer = 1
            Do
                Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, ctrl, val, ChrW(4), recStr, 10)
                If ret <> 0 Then Return ret

                If val = recStr.Substring(10, val.Length) Then Exit Do
                If tryCount > g_Setting.MaxRetry Then
                    Return -5
                End If
                tryCount += 1
            Loop

            For i As Integer = 1 To SensorCmdCount
                Dim sensorVal As String = recStr.Substring(10 + ((i - 1) * 6), 5).Trim
                If sensorVal = "*****" Then
                    m_STELAlarm.Write.SensorValue(i - 1) = -1
                Else
                    m_STELAlarm.Write.SensorValue(i - 1) = sensorVal
                End If
            Next i

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads with command AW into m_TWAAlarm.Read, one five-character field per sensor from offset
    ''' 10.
    ''' </summary>
    Public Overrides Function TWAAlarmRead() As Integer
        Try
            ReDim m_TWAAlarm.Read.SensorValue(SensorCmdCount - 1)

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "AW"
            Dim ctrl As String = "R"
            Dim val As String = ""
            Dim recStr As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, ctrl, val, ChrW(4), recStr, 10)
            If ret <> 0 Then Return ret

            For i As Integer = 1 To SensorCmdCount
                Dim sensorVal As String = recStr.Substring(10 + ((i - 1) * 6), 5).Trim
                If sensorVal = "*****" Then
                    m_TWAAlarm.Read.SensorValue(i - 1) = -1
                Else
                    m_TWAAlarm.Read.SensorValue(i - 1) = sensorVal
                End If
            Next i

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes with command AW and stores the device's echo in m_TWAAlarm.Write.
    ''' </summary>
    Public Overrides Function TWAAlarmWrite(ByVal sensorValue() As Single) As Integer
        Try
            ReDim m_TWAAlarm.Write.SensorValue(SensorCmdCount - 1)

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "AW"
            Dim ctrl As String = "W"
            Dim val As String = ""
            Dim val1 As String = ""
            For i As Integer = 0 To SensorCmdCount - 1
                If m_AllGasData.Write.GasName(i) = "" Then
                    val += val1 & "*****"
                Else
                    If sensorValue(i) = -1 Then
                        val += val1 & "*****"
                    Else
                        Dim setValue As String = g_ClsOther.DigitToFormat(sensorValue(i), m_AllGasData.Write.Degit(i))
                        val += val1 & setValue.PadLeft(5)
                    End If
                End If
                val1 = ","
            Next i
            Dim recStr As String = ""
            Dim tryCount As Integer = 1
            Do
                Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, ctrl, val, ChrW(4), recStr, 10)
                If ret <> 0 Then Return ret

                If val = recStr.Substring(10, val.Length) Then Exit Do
                If tryCount > g_Setting.MaxRetry Then
                    Return -5
                End If
                tryCount += 1
            Loop

            For i As Integer = 1 To SensorCmdCount
                Dim sensorVal As String = recStr.Substring(10 + ((i - 1) * 6), 5).Trim
                If sensorVal = "*****" Then
                    m_TWAAlarm.Write.SensorValue(i - 1) = -1
                Else
                    m_TWAAlarm.Write.SensorValue(i - 1) = sensorVal
                End If
            Next i

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Pulls the calibration history of one sensor block by block with command IH and inserts each
    ''' record not already logged into T_CALLOG, together with id, SerialNo, SendNo and the given
    ''' PC-side date.
    ''' </summary>
    Public Overrides Function CalibrationHistoryRead(ByVal id As Integer, ByVal sensorNo As Integer, _
            ByVal calDatePc As Date, ByVal logOleDB As OleDbCon) As Integer
        m_CommTimeOut = g_Setting.TimeOutA
        Dim tmpDate As Date
        Dim tmpBC As Single
        Dim tmpAC As Single
        Dim tmpJudge As Boolean

        Dim cmd As String = "IH"
        Dim ctrl As String = "R"
        Dim val As String = sensorNo
        Dim recStr As String = ""
        Dim ret As Integer

        Dim newCalNo As Integer
        Dim strSQL As String
        Dim objTemp As Object
        Try
            ' MAX over an empty table gives NULL and NULL + 1 stays NULL, so the DBNull branch
            ' starts numbering at 1.
            strSQL = "SELECT MAX(CAL_NO)+1 AS NEW_CAL_NO"
            strSQL = strSQL & " FROM T_CALLOG"
            objTemp = logOleDB.SelectSqlScalar(strSQL)
            If objTemp Is System.DBNull.Value = True Then
                newCalNo = 1
            Else
                newCalNo = CInt(objTemp)
            End If

            Do
                Dim tmpNo As Integer
                Dim strTemp As String
                Dim strTemp1 As String

                ' The first request sends only the sensor number; later passes send the sensor
                ' number plus an ACK, which asks for the next block.
                ret = MakeCmdStrAndSendCmdStr(cmd, ctrl, val, ChrW(23), recStr, 10)
                If ret <> 0 Then Return ret

                ' An ACK at offset 10, in place of data, means this block has no records.
                If recStr.Substring(10, 1) = ChrW(6) Then
                    strTemp = ""
                Else
                    ' Drops the first 25 characters and the last 4 of the reply, which leaves only
                    ' the comma-separated records.
                    strTemp = recStr.Substring(25, recStr.Length - 25 - 4)
                End If
                ' Each record needs at least 24 characters. A remainder shorter than that,
                ' including the empty string left after the last record, ends parsing of this
                ' block.
                Do Until strTemp.Length < 24
                    tmpNo = InStr(strTemp, ",")
                    If tmpNo > 0 Then
                        strTemp1 = strTemp.Substring(0, tmpNo - 1)
                        strTemp = Mid(strTemp, tmpNo + 1)
                    Else
                        strTemp1 = strTemp
                        strTemp = ""
                    End If
                    ' Record layout: characters 0-1 are skipped, 2-13 hold a yyMMddHHmmss
                    ' timestamp, 14-18 the value before calibration, and 19-23 the value after
                    ' calibration or FAIL.
                    tmpDate = yyMMddHHmmss2DateTime(strTemp1.Substring(2, 12))
                    tmpBC = strTemp1.Substring(14, 5).Trim
                    ' A failed calibration is stored with AFTER_CAL = -1 and JUDGE = False; any
                    ' other text must convert to Single, or the method returns -9.
                    If strTemp1.Substring(19, 5).Trim = "FAIL" Then
                        tmpAC = -1
                        tmpJudge = False
                    Else
                        tmpAC = strTemp1.Substring(19, 5).Trim
                        tmpJudge = True
                    End If
                    ' Skips records already logged for this serial number, sensor and calibration
                    ' timestamp. Rows with CAL_NO 0 are not counted here, so reading the same
                    ' history again adds nothing new.
                    strSQL = "SELECT COUNT(*) AS CALLOG_COUNT"
                    strSQL = strSQL & " FROM T_CALLOG"
                    strSQL = strSQL & " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(SerialNo)
                    strSQL = strSQL & " AND SENSOR_NO = " & logOleDB.Val2SqlStr(sensorNo)
                    ' The timestamp is written as yyyy-MM-dd HH:mm:ss between # signs, which is
                    ' the form the database expects for a date literal.
                    strSQL = strSQL & " AND CAL_DATE = #" & Format(tmpDate, "s").Replace("T", " ") & "#"
                    strSQL = strSQL & " AND CAL_NO <> 0"
                    If logOleDB.SelectSqlScalar(strSQL) = 0 Then
                        strSQL = "INSERT INTO T_CALLOG ("
                        strSQL = strSQL & " ID, SERIAL_NO, SENSOR_NO, CAL_NO, CAL_DATE, CAL_DATE_PC,"
                        strSQL = strSQL & " BEFORE_CAL, AFTER_CAL, JUDGE, SEND_NO"
                        strSQL = strSQL & " ) VALUES ("
                        strSQL = strSQL & " " & logOleDB.Val2SqlStr(id)
                        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(SerialNo)
                        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(sensorNo)
                        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(newCalNo)
                        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(tmpDate)
                        ' The default Date value means no PC-side date was given, so CAL_DATE_PC
                        ' is stored as NULL.
                        If calDatePc = #12:00:00 AM# Then
                            strSQL = strSQL & " ,NULL"
                        Else
                            strSQL = strSQL & " ," & logOleDB.Val2SqlStr(calDatePc)
                        End If
                        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(tmpBC)
                        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(tmpAC)
                        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(tmpJudge)
                        strSQL = strSQL & " ," & logOleDB.Val2SqlStr(SendNo)
                        strSQL = strSQL & ")"
                        logOleDB.ExecuteSql(strSQL)
                        ' The number only moves forward when a row is actually inserted, so new
                        ' rows get consecutive CAL_NO values starting from the table's maximum +
                        ' 1.
                        newCalNo = newCalNo + 1
                    End If
                Loop
                ' A reply ending in EOT is the last block; otherwise the device is acknowledged
                ' and the loop requests the next block.
                If Right(recStr, 1) = ChrW(4) Then
                    Exit Do
                Else
                    val = sensorNo & "," & ChrW(6)
                End If
            Loop
        Catch ex As Exception
            ' There is no rollback, so rows inserted before the exception stay in T_CALLOG.
            Return -9
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Reads auto-calibration densities with command SA into m_AutoCALDensity.Read, using the same
    ''' field layout as the alarm reads.
    ''' </summary>
    Public Overrides Function AutoCALDensityRead() As Integer
        Try
            ReDim m_AutoCALDensity.Read.SensorValue(SensorCmdCount - 1)

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "SA"
            Dim ctrl As String = "R"
            Dim val As String = ""
            Dim recStr As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, ctrl, val, ChrW(4), recStr, 10)
            If ret <> 0 Then Return ret

            For i As Integer = 1 To SensorCmdCount
                Dim sensorVal As String = recStr.Substring(10 + ((i - 1) * 6), 5).Trim
                If sensorVal = "*****" Then
                    m_AutoCALDensity.Read.SensorValue(i - 1) = -1
                Else
                    m_AutoCALDensity.Read.SensorValue(i - 1) = sensorVal
                End If
            Next i

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes auto-calibration densities with command SA, with the same echo check and retry limit
    ''' as the alarm writes.
    ''' </summary>
    Public Overrides Function AutoCALDensityWrite(ByVal sensorValue() As Single) As Integer
        Try
            ReDim m_AutoCALDensity.Write.SensorValue(SensorCmdCount - 1)

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "SA"
            Dim ctrl As String = "W"
            Dim val As String = ""
            Dim val1 As String = ""
            For i As Integer = 0 To SensorCmdCount - 1
                ' Or evaluates both sides, so sensorValue(i) is read even for sensors without a
                ' gas name. The array must therefore have an element for every sensor; a shorter
                ' one makes the method return -9.
                If m_AllGasData.Write.GasName(i) = "" Or sensorValue(i) = -1 Then
                    val += val1 & "*****"
                Else
                    Dim setValue As String = g_ClsOther.DigitToFormat(sensorValue(i), m_AllGasData.Write.Degit(i))
                    val += val1 & setValue.PadLeft(5)
                End If
                val1 = ","
            Next i
            Dim recStr As String = ""
            Dim tryCount As Integer = 1
            Do
                Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, ctrl, val, ChrW(4), recStr, 10)
                If ret <> 0 Then Return ret

                If val = recStr.Substring(10, val.Length) Then Exit Do
                If tryCount > g_Setting.MaxRetry Then
                    Return -5
                End If
                tryCount += 1
            Loop

            For i As Integer = 1 To SensorCmdCount
                Dim sensorVal As String = recStr.Substring(10 + ((i - 1) * 6), 5).Trim
                If sensorVal = "*****" Then
                    m_AutoCALDensity.Write.SensorValue(i - 1) = -1
                Else
                    m_AutoCALDensity.Write.SensorValue(i - 1) = sensorVal
                End If
            Next i

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the one-character flammable pattern with command LP into m_FlammablePattern.Read.
    ''' </summary>
    Public Overrides Function FlammablePatternRead() As Integer
        Try
            ' Resetting to Nothing first means a failed call or an empty reply leaves the default
            ' value, not a stale one.
            m_FlammablePattern.Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "LP"
            Dim ctrl As String = "R"
            Dim val As String = ""
            Dim recStr As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, ctrl, val, ChrW(4), recStr, 10)
            If ret <> 0 Then Return ret

            ' An ACK at offset 10 means the device sent no value. Any other character must convert
            ' with CInt, or the method returns -9.
            If recStr.Substring(10, 1) <> ChrW(6) Then
                m_FlammablePattern.Read = CInt(recStr.Substring(10, 1).Trim)
            End If

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Sends the flammable pattern with command LP W and resends until the device echoes it back.
    ''' </summary>
    Public Overrides Function FlammablePatternWrite(ByVal flammablePattern As Integer) As Integer
        Try
            m_FlammablePattern.Write = Nothing

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "LP"
            Dim ctrl As String = "W"
            ' The integer is converted implicitly to its decimal text, and that text is what the
            ' echo check compares against.
            Dim val As String = flammablePattern
            Dim recStr As String = ""
            Dim tryCount As Integer = 1
            Do
                Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, ctrl, val, ChrW(4), recStr, 10)
                If ret <> 0 Then Return ret

                If val = recStr.Substring(10, val.Length) Then Exit Do
                If tryCount > g_Setting.MaxRetry Then
                    Return -5
                End If
                tryCount += 1
            Loop

            ' Only the first echoed character is parsed. Read is set to the same value, so a later
            ' use does not need another LP read to see it.
            m_FlammablePattern.Write = CInt(recStr.Substring(10, 1).Trim)
            m_FlammablePattern.Read = m_FlammablePattern.Write

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Reads the alarm pattern with command AP; Nothing is stored first, so an ACK-only reply
    ''' leaves the default.
    ''' </summary>
    Public Overrides Function AlarmPatternRead() As Integer
        Try
            m_AlarmPattern.Read = Nothing

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmd As String = "AP"
            Dim ctrl As String = "R"
            Dim val As String = ""
            Dim recStr As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmd, ctrl, val, ChrW(4), recStr, 10)
            If ret <> 0 Then Return ret

            If recStr.Substring(10, 1) <> ChrW(6) Then
                ' The single character at offset 10 is passed to g_ClsStringHandler.OneZero2Bool,
                ' and its result becomes m_AlarmPattern.Read.
                m_AlarmPattern.Read = g_ClsStringHandler.OneZero2Bool(recStr.Substring(10, 1))
            End If

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

End Class
