' Talks to a gas detector over a text command protocol through MakeCmdStrAndSendCmdStr, one method
' per two-letter command head with a flag of R, W or C. Replies are parsed by fixed character
' offsets counted from offset 10 onward, and the results go into the m_ member structures or into
' the OleDb log tables T_EVENTLOG and T_CALLOG. Every method sets m_CommTimeOut from
' g_Setting.TimeOutA before sending, passes on the helper's error code unchanged and returns -9 on
' any exception. The two event readers fetch multi-block replies by answering each block with ACK
' until a block ends in EOT. GasCalibrationWrite2 formats values with m_AllGasData.Read.Degit, so
' AllGasDataRead must have run first; GasCalibrationCheck2 fills the SensorIsOK array that
' GasCalibrationWrite2 only resets.
Option Strict Off
Option Explicit On
Imports CalibrationStation.General

Partial Public Class DeviceGX2003
    Inherits BaseDevice

    '事件內容讀取
    Public Overrides Function FailureEventRead(ByVal id As Integer, ByVal logOleDB As OleDbCon) As Integer
        ' The timeout is set before the first send, so every block of the multi-block read uses
        ' the same limit.
        m_CommTimeOut = g_Setting.TimeOutA
        Dim Head As String = "TV"
        Dim Flag As String = "R"
        Dim Send As String = ""
        Dim Receive As String = "", BodyIdx As Integer
        Dim Body As String, SubBody As String, iRet As Integer
        Dim EventDate As DateTime, BodySensorNo As Integer
        Dim SensorNo As Integer, NewEventNo As Integer
        Dim Tmp As Integer
        Dim EventType As String
        Dim SerialNo As String = "", SqlCmd As String
        Dim MaxEventNo As Object
        Try
            ' MAX(EVENT_NO)+1 is DBNull on an empty table, so numbering then starts at 1; a table
            ' whose highest number is 41 starts this run at 42.
            SqlCmd = "SELECT MAX(EVENT_NO)+1 AS NEW_EVENT_NO"
            SqlCmd += " FROM T_EVENTLOG"
            MaxEventNo = logOleDB.SelectSqlScalar(SqlCmd)
            If MaxEventNo Is DBNull.Value Then
                NewEventNo = 1
            Else
                NewEventNo = CInt(MaxEventNo)
            End If
            ' Each pass fetches one block. The first request sends an empty body and later ones
            ' send ACK to ask for the next block. The read stops only when a reply ends in
            ' EOT. Chr(23) goes where single-reply commands pass EOT.
            Do
                ' Receive is filled with the whole reply, including its header and the 4-character
                ' trailer, and every offset below counts from its first character.
                iRet = MakeCmdStrAndSendCmdStr(Head, Flag, Send, Chr(23), Receive, 10)
                If iRet <> EnumErrorCode.ERROR_SUCCESS Then
                    FailureEventRead = iRet
                    Exit Function
                End If
                ' A reply with ACK at offset 10 holds no records. Otherwise the records run
                ' from offset 25 up to the 4-character trailer. For example, a 60-character reply
                ' gives 31 characters of records.
                If Receive.Substring(10, 1) = ACK Then
                    SubBody = ""
                Else
                    ' A reply shorter than 29 characters makes this Substring throw, and the
                    ' method then returns -9.
                    SubBody = Receive.Substring(25, Receive.Length - 25 - 4)
                End If
                ' Records are separated by commas. InStr is 1-based, so BodyIdx - 1 is the length
                ' of the first record and Mid from BodyIdx + 1 skips the comma; the last record
                ' has no comma and empties SubBody.
                Do While SubBody <> ""
                    BodyIdx = InStr(SubBody, ",")
                    If BodyIdx > 0 Then
                        Body = SubBody.Substring(0, BodyIdx - 1)
                        SubBody = Mid(SubBody, BodyIdx + 1)
                    Else
                        Body = SubBody : SubBody = ""
                    End If
                    ' Under Option Strict Off the two characters are converted implicitly to
                    ' Integer, and non-numeric text throws. The value is not used again in this
                    ' method.
                    BodySensorNo = Body.Substring(0, 2)
                    ' Characters 2-3 choose the record type. DB and DD records only set SerialNo
                    ' and EventDate, and a later D1-D5 record is logged with the latest values
                    ' seen before it. Those values can come from an earlier block, because the
                    ' variables keep their values across the outer loop.
                    EventType = Body.Substring(2, 2)
                    Select Case EventType
                        ' DA and DC records are consumed and ignored.
                        Case "DA"
                        Case "DB"                                           '感測元配件：品號
                            SerialNo = Body.Substring(4, 12).Trim
                        Case "DC"
                        Case "DD"                                           '時間
                            EventDate = yyMMddHHmmss2DateTime(Body.Substring(4, 12))
                        ' D1-D4 map to sensors 1-4. D5 maps to -1, the same sensor number
                        ' PowerOnOffEventRead uses for every row it writes.
                        Case "D1", "D2", "D3", "D4", "D5"
                            Select Case EventType
                                Case "D1"
                                    SensorNo = 1
                                Case "D2"
                                    SensorNo = 2
                                Case "D3"
                                    SensorNo = 3
                                Case "D4"
                                    SensorNo = 4
                                Case "D5"
                                    SensorNo = -1
                            End Select
                            ' The same serial, sensor, type 1 and timestamp mean the event is
                            ' already logged, so reading the device again adds no duplicate rows.
                            SqlCmd = "SELECT COUNT(*) AS LOG_COUNT"
                            SqlCmd += " FROM T_EVENTLOG"
                            ' Single quotes in the serial are doubled so they stay inside the SQL
                            ' string literal.
                            SqlCmd += " WHERE SERIAL_NO = '" & Replace(SerialNo, "'", "''") & "'"
                            SqlCmd += " AND SENSOR_NO = " & SensorNo
                            SqlCmd += " AND TYPE = 1"
                            ' Format "s" gives yyyy-MM-ddTHH:mm:ss. Replacing the T with a space
                            ' and wrapping the result in # gives the date literal that this SQL
                            ' dialect compares against EVENT_DATE.
                            SqlCmd += " AND EVENT_DATE = #" & Format(EventDate, "s").Replace("T", " ") & "#"
                            If logOleDB.SelectSqlScalar(SqlCmd) = 0 Then
                                ' The two characters after the type code are the event id; " 7"
                                ' trims to 7. A blank field makes CInt throw, which ends the
                                ' method with -9.
                                Tmp = CInt(Body.Substring(4, 2).Trim)
                                SqlCmd = "INSERT INTO T_EVENTLOG ("
                                SqlCmd += " ID, SERIAL_NO, SENSOR_NO, EVENT_NO, EVENT_DATE,"
                                SqlCmd += " EVENT_ID, TYPE"
                                SqlCmd += " ) VALUES ("
                                SqlCmd += " " & logOleDB.Val2SqlStr(id)
                                SqlCmd += " ," & logOleDB.Val2SqlStr(SerialNo)
                                SqlCmd += " ," & logOleDB.Val2SqlStr(SensorNo)
                                SqlCmd += " ," & logOleDB.Val2SqlStr(NewEventNo)
                                SqlCmd += " ," & logOleDB.Val2SqlStr(EventDate)
                                SqlCmd += " ," & logOleDB.Val2SqlStr(Tmp)
                                SqlCmd += " ,1"                                        '歷史紀錄：0、即時紀錄：1
                                SqlCmd += ")"
                                logOleDB.ExecuteSql(SqlCmd)
                                ' The number advances only after an insert, so skipped duplicates
                                ' leave no gaps, and numbering continues across blocks.
                                NewEventNo += 1
                            End If
                    End Select
                Loop
                ' The loop ends only when the last character is EOT. Otherwise Send becomes ACK
                ' and stays ACK for every later request, which asks the device for the next block.
                If Right(Receive, 1) = EOT Then Exit Do
                Send = ACK
            Loop
        Catch ex As Exception
            ' An exception ends the read with -9, and rows inserted before it stay in the table.
            FailureEventRead = -9
        End Try
    End Function

    '開/關機紀錄讀取
    Public Overrides Function PowerOnOffEventRead(ByVal id As Integer, ByVal logOleDB As OleDbCon) As Integer
        ' The same block protocol and event numbering are used here, but with command head DO.
        m_CommTimeOut = g_Setting.TimeOutA
        Dim Head As String = "DO"
        Dim Flag As String = "R"
        Dim Send As String = ""
        Dim Receive As String = "", BodyIdx As Integer
        Dim Body As String, SubBody As String, iRet As Integer
        Dim EventDate As DateTime
        Dim SensorNo As Integer, NewEventNo As Integer
        Dim PowerOnOffEvent As Integer
        Dim SqlCmd As String
        Dim MaxEventNo As Object
        Try
            SqlCmd = "SELECT MAX(EVENT_NO)+1 AS NEW_EVENT_NO"
            SqlCmd += " FROM T_EVENTLOG"
            ' MAX+1 is DBNull on an empty table, so numbering starts at 1; otherwise it continues
            ' after the highest stored EVENT_NO.
            MaxEventNo = logOleDB.SelectSqlScalar(SqlCmd)
            If MaxEventNo Is DBNull.Value Then
                NewEventNo = 1
            Else
                NewEventNo = CInt(MaxEventNo)
            End If
            Do
                iRet = MakeCmdStrAndSendCmdStr(Head, Flag, Send, Chr(23), Receive, 10)
                If iRet <> EnumErrorCode.ERROR_SUCCESS Then
                    PowerOnOffEventRead = iRet
                    Exit Function
                End If
                If Receive.Substring(10, 1) = ACK Then
                    SubBody = ""
                Else
                    ' Records run from offset 25 to just before the 4-character trailer. A reply
                    ' with ACK at offset 10 has no records.
                    SubBody = Receive.Substring(25, Receive.Length - 25 - 4)
                End If
                Do While SubBody <> ""
                    BodyIdx = InStr(SubBody, ",")
                    If BodyIdx > 0 Then
                        Body = SubBody.Substring(0, BodyIdx - 1)
                        SubBody = Mid(SubBody, BodyIdx + 1)
                    Else
                        Body = SubBody : SubBody = ""
                    End If
                    ' Each record carries its own yyMMddHHmmss timestamp at characters 4-15, so
                    ' these replies need no separate time record.
                    EventDate = yyMMddHHmmss2DateTime(Body.Substring(4, 12))

                    ' Every power record is stored with sensor -1, and the duplicate check below
                    ' matches on that value.
                    SensorNo = -1
                    ' Characters 16-19 equal to "1111" store EVENT_ID -11; any other value stores
                    ' -12.
                    If Body.Substring(16, 4).Trim = "1111" Then
                        PowerOnOffEvent = -11
                    Else
                        PowerOnOffEvent = -12
                    End If

                    SqlCmd = "SELECT COUNT(*) AS LOG_COUNT"
                    SqlCmd += " FROM T_EVENTLOG"
                    ' SerialNo is not set in this method, so the check and the insert use whatever
                    ' class-level serial it holds when the method is called.
                    SqlCmd += " WHERE SERIAL_NO = '" & Replace(SerialNo, "'", "''") & "'"
                    SqlCmd += " AND SENSOR_NO = " & SensorNo
                    SqlCmd += " AND TYPE = 1"
                    SqlCmd += " AND EVENT_DATE = #" & Format(EventDate, "s").Replace("T", " ") & "#"
                    ' An event is inserted only when no row with the same serial, sensor -1, type
                    ' 1 and timestamp exists.
                    If logOleDB.SelectSqlScalar(SqlCmd) = 0 Then
                        SqlCmd = "INSERT INTO T_EVENTLOG ("
                        SqlCmd += " ID, SERIAL_NO, SENSOR_NO, EVENT_NO, EVENT_DATE,"
                        SqlCmd += " EVENT_ID, TYPE"
                        SqlCmd += " ) VALUES ("
                        SqlCmd += " " & logOleDB.Val2SqlStr(id)
                        SqlCmd += " ," & logOleDB.Val2SqlStr(SerialNo)
                        SqlCmd += " ," & logOleDB.Val2SqlStr(SensorNo)
                        SqlCmd += " ," & logOleDB.Val2SqlStr(NewEventNo)
                        SqlCmd += " ," & logOleDB.Val2SqlStr(EventDate)
                        SqlCmd += " ," & logOleDB.Val2SqlStr(PowerOnOffEvent)
                        SqlCmd += " ,1"                                        '歷史紀錄：0、即時紀錄：1
                        SqlCmd += ")"
                        logOleDB.ExecuteSql(SqlCmd)
                        ' The number advances only on insert, so the event numbers stay
                        ' consecutive.
                        NewEventNo += 1
                    End If
                Loop
                ' An EOT at the end stops the read. Otherwise the next request sends ACK to get
                ' the next block.
                If Right(Receive, 1) = EOT Then Exit Do
                Send = ACK
            Loop
        Catch ex As Exception
            PowerOnOffEventRead = -9
        End Try
    End Function

    '吸引流量設定確認讀取
    Public Overrides Function FlowValueConfirmRead() As Integer
        Try
            ' Read is reset to 0 first, so a failed exchange leaves 0 rather than the previous
            ' reading.
            m_FlowValueConfirm.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Head As String = "DD"
            Dim Flag As String = "R"
            Dim Send As String = "", Receive As String = ""
            Dim iRet As Integer
            ' EOT is passed as the terminator because this command gets a single reply.
            iRet = MakeCmdStrAndSendCmdStr(Head, Flag, Send, EOT, Receive, 10)
            If iRet <> EnumErrorCode.ERROR_SUCCESS Then
                FlowValueConfirmRead = iRet
                Exit Function
            End If
            ' Three characters at offset 10 are trimmed and converted, so " 50" gives 50.
            ' Non-numeric text throws and returns -9.
            m_FlowValueConfirm.Read = CInt(Receive.Substring(10, 3).Trim)
            FlowValueConfirmRead = EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            FlowValueConfirmRead = -9
        End Try
    End Function

    'LCD顯示亮度讀取
    Public Overrides Function LCDContrastRead() As Integer
        Try
            ' Read is reset to 0 first, so a failed or ACK-only reply leaves 0.
            m_LCDContrast.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Head As String = "UL"
            Dim Flag As String = "R"
            Dim Send As String = "", Receive As String = ""
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(Head, Flag, Send, EOT, Receive, 10)
            If iRet <> EnumErrorCode.ERROR_SUCCESS Then
                LCDContrastRead = iRet
                Exit Function
            End If
            If Receive.Substring(10, 1) <> ACK Then
                ' Two hex digits, so "1F" gives 31. A reply with ACK leaves the value at 0.
                m_LCDContrast.Read = CInt("&H" & Receive.Substring(10, 2).Trim)
            End If
            LCDContrastRead = EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            LCDContrastRead = -9
        End Try
    End Function

    'LCD顯示亮度設定
    Public Overrides Function LCDContrastWrite(ByVal contrast As Integer) As Integer
        Try
            ' Write is reset to 0 first, so a failed exchange leaves 0.
            m_LCDContrast.Write = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Head As String = "UL"
            Dim Flag As String = "W"
            ' The contrast is sent as hex padded to two digits: 31 gives "1F" and 5 gives "05".
            ' Values above 255 give three or more digits and are not cut.
            Dim Send As String = Hex(contrast).PadLeft(2, "0"c)
            Dim Receive As String = ""
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(Head, Flag, Send, EOT, Receive, 10)
            If iRet <> EnumErrorCode.ERROR_SUCCESS Then
                LCDContrastWrite = iRet
                Exit Function
            End If
            ' The value the device returns at offset 10 is parsed as two hex digits and kept in
            ' Write, where callers can compare it with the requested contrast.
            m_LCDContrast.Write = CInt("&H" & Receive.Substring(10, 2).Trim)
            LCDContrastWrite = EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            LCDContrastWrite = -9
        End Try
    End Function

    '校正值設定
    Public Overrides Function GasCalibrationWrite2(ByVal sensorValue() As Single) As Integer
        Try
            ' SensorIsOK is replaced with an all-False array of SensorCmdCount entries. This
            ' method does not set it again; GasCalibrationCheck2 does.
            m_GasCalibration.Write.SensorIsOK = New Boolean(SensorCmdCount - 1) {}
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Head As String = "S2"
            Dim Flag As String = "W"
            Dim Send As String = "", Send2 As String = "", SendTemp As String
            Dim Insert As String = ""
            Dim Receive As String = ""
            Dim i As Integer, iRet As Integer
            ' The body is a 0/1 mask with one character per sensor, a comma, then one
            ' comma-separated 5-character value per sensor. A sensor value of -1 gives mask 0 and
            ' "*****". With three sensors and the first set to -1, the body is "011,*****,v,v",
            ' where each v is padded to five characters.
            For i = 0 To SensorCmdCount - 1
                If sensorValue(i) = -1 Then
                    ' Insert is empty on the first pass, so the value list has no leading comma.
                    ' After the loop it is ",", which joins the mask to the value list.
                    Send += "0" : Send2 += Insert + "*****"
                Else
                    ' Degit must already be sized and filled by AllGasDataRead. An empty array
                    ' throws here and returns -9. Values longer than five characters are not cut.
                    Send += "1" : SendTemp = mdlCalibrationStation.g_ClsOther.DigitToFormat(sensorValue(i), m_AllGasData.Read.Degit(i))
                    Send2 += Insert + SendTemp.PadLeft(5)
                End If
                Insert = ","
            Next i : Send += Insert + Send2
            iRet = MakeCmdStrAndSendCmdStr(Head, Flag, Send, EOT, Receive, 10)
            If iRet <> EnumErrorCode.ERROR_SUCCESS Then
                GasCalibrationWrite2 = iRet
                Exit Function
            End If
            GasCalibrationWrite2 = EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            GasCalibrationWrite2 = -9
        End Try
    End Function

    '校正值判定
    Public Overrides Function GasCalibrationCheck2() As Integer
        Try
            ' The array is rebuilt with all entries False, so a failed exchange leaves every
            ' sensor marked not OK.
            m_GasCalibration.Write.SensorIsOK = New Boolean(SensorCmdCount - 1) {}
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Head As String = "S2"
            Dim Flag As String = "C"
            Dim Send As String = "", Receive As String = ""
            Dim iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(Head, Flag, Send, EOT, Receive, 10)
            If iRet <> EnumErrorCode.ERROR_SUCCESS Then
                GasCalibrationCheck2 = iRet
                Exit Function
            End If
            Dim SensorIndex As Integer
            ' One character per sensor starting at offset 10, so sensor 3 is at offset 12. Each
            ' entry stores the negation of OneZero2Bool for that character.
            For SensorIndex = 1 To SensorCmdCount
                m_GasCalibration.Write.SensorIsOK(SensorIndex - 1) = Not g_ClsStringHandler.OneZero2Bool(Receive.Substring(10 + (SensorIndex - 1) * 1, 1))
            Next SensorIndex
            GasCalibrationCheck2 = EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            GasCalibrationCheck2 = -9
        End Try
    End Function

    '上次校正紀錄讀取
    Public Overrides Function LastCalibrationHistoryRead(ByVal id As Integer, ByVal logOleDB As OleDbCon) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Head As String = "SO"
            Dim Flag As String = "R"
            Dim Send As String = ""
            Dim Receive As String = ""
            Dim i As Integer, iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(Head, Flag, Send, EOT, Receive, 10)
            If iRet <> EnumErrorCode.ERROR_SUCCESS Then
                LastCalibrationHistoryRead = iRet
                Exit Function
            End If
            Dim Body As String, SubBody As String
            Dim CalDate As DateTime, Before As Single, After As Single
            Dim Judge As Boolean
            ' The body runs from offset 10 up to the 4-character trailer and holds one
            ' comma-separated 22-character record per sensor.
            Body = Receive.Substring(10, Receive.Length - 10 - 4)
            Dim BodyIdx As Integer
            ' i counts sensors from 1 and advances for every record, blank or not, so each record
            ' keeps its own sensor number.
            i = 1
            Dim SqlCmd As String
            Do While Body <> ""
                BodyIdx = InStr(Body, ",")
                If BodyIdx > 0 Then
                    SubBody = Body.Substring(0, BodyIdx - 1)
                    Body = Mid(Body, BodyIdx + 1)
                Else
                    SubBody = Body : Body = ""
                End If
                ' Twenty-two asterisks mean the sensor has no calibration on record; nothing is
                ' written for it.
                If SubBody <> "".PadRight(22, "*"c) Then
                    ' The record holds a 12-character yyMMddHHmmss date, then 5 characters of the
                    ' before value and 5 of the after value. The two values are converted
                    ' implicitly to Single. Judge is always stored as True.
                    CalDate = yyMMddHHmmss2DateTime(SubBody.Substring(0, 12))
                    Before = SubBody.Substring(12, 5).Trim
                    After = SubBody.Substring(17, 5).Trim
                    Judge = True
                    ' This is an upsert of the CAL_NO 0 row for this serial and sensor. When
                    ' ExecuteSql returns 0 for the update, a new row is inserted with CAL_NO 0 and
                    ' SEND_NO 0.
                    SqlCmd = "UPDATE T_CALLOG"
                    SqlCmd += " SET"
                    SqlCmd += " CAL_DATE = " & logOleDB.Val2SqlStr(CalDate)
                    SqlCmd += " ,BEFORE_CAL = " & logOleDB.Val2SqlStr(Before)
                    SqlCmd += " ,AFTER_CAL = " & logOleDB.Val2SqlStr(After)
                    SqlCmd += " ,JUDGE = " & logOleDB.Val2SqlStr(Judge)
                    SqlCmd += " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(SerialNo)
                    SqlCmd += " AND SENSOR_NO = " & logOleDB.Val2SqlStr(i)
                    SqlCmd += " AND CAL_NO = 0"
                    If logOleDB.ExecuteSql(SqlCmd) = 0 Then
                        SqlCmd = "INSERT INTO T_CALLOG ("
                        SqlCmd += " ID, SERIAL_NO, SENSOR_NO, CAL_NO, CAL_DATE,"
                        SqlCmd += " BEFORE_CAL, AFTER_CAL, JUDGE, SEND_NO"
                        SqlCmd += " ) VALUES ("
                        SqlCmd += " " & logOleDB.Val2SqlStr(id)
                        SqlCmd += " ," & logOleDB.Val2SqlStr(SerialNo)
                        SqlCmd += " ," & logOleDB.Val2SqlStr(i)
                        SqlCmd += " ,0"
                        SqlCmd += " ," & logOleDB.Val2SqlStr(CalDate)
                        SqlCmd += " ," & logOleDB.Val2SqlStr(Before)
                        SqlCmd += " ," & logOleDB.Val2SqlStr(After)
                        SqlCmd += " ," & logOleDB.Val2SqlStr(Judge)
                        SqlCmd += " ,0"
                        SqlCmd += ")"
                        logOleDB.ExecuteSql(SqlCmd)
                    End If
                End If
                i += 1
            Loop
        Catch ex As Exception
            LastCalibrationHistoryRead = -9
        End Try
    End Function

    '上次校正紀錄讀取
    Public Overrides Function LastCalibrationRead() As Integer
        Try
            ' The three arrays are resized to SensorCmdCount before the exchange, so a failed read
            ' leaves them at that size.
            ReDim m_LastCalibration.Read.Before(SensorCmdCount - 1)
            ReDim m_LastCalibration.Read.After(SensorCmdCount - 1)
            ReDim m_LastCalibration.Read.CalDate(SensorCmdCount - 1)
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Head As String = "SO"
            Dim Flag As String = "R"
            Dim Send As String = ""
            Dim Receive As String = ""
            Dim i As Integer, iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(Head, Flag, Send, EOT, Receive, 10)
            If iRet <> EnumErrorCode.ERROR_SUCCESS Then
                LastCalibrationRead = iRet
                Exit Function
            End If
            Dim SubBody As String
            For i = 1 To SensorCmdCount
                ' Records are at a fixed stride of 23 characters, 22 of data plus a comma. Sensor
                ' 3 starts at 10 + 2 * 23 = 56.
                SubBody = Receive.Substring(10 + (i - 1) * 23, 22)
                If SubBody = "".PadRight(22, "*"c) Then
                    ' A sensor with no record gets a placeholder date and zero before and after
                    ' values, so every entry of the arrays is set.
                    m_LastCalibration.Read.CalDate(i - 1) = #1/1/2003#
                    m_LastCalibration.Read.Before(i - 1) = 0
                    m_LastCalibration.Read.After(i - 1) = 0
                Else
                    m_LastCalibration.Read.CalDate(i - 1) = yyMMddHHmmss2DateTime(SubBody.Substring(0, 12))
                    m_LastCalibration.Read.Before(i - 1) = SubBody.Substring(12, 5).Trim
                    m_LastCalibration.Read.After(i - 1) = SubBody.Substring(17, 5).Trim
                End If
            Next i
            LastCalibrationRead = EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            LastCalibrationRead = -9
        End Try
    End Function

    '全部項目設定讀取
    Public Overrides Function AllGasDataRead() As Integer
        Try
            ' Both the Read and Write arrays are resized to SensorCmdCount, because the loop below
            ' fills both sides.
            ReDim m_AllGasData.Read.GasName(SensorCmdCount - 1)
            ReDim m_AllGasData.Read.Unit(SensorCmdCount - 1)
            ReDim m_AllGasData.Read.FullScale(SensorCmdCount - 1)
            ReDim m_AllGasData.Read.Degit(SensorCmdCount - 1)
            ReDim m_AllGasData.Write.GasName(SensorCmdCount - 1)
            ReDim m_AllGasData.Write.Unit(SensorCmdCount - 1)
            ReDim m_AllGasData.Write.FullScale(SensorCmdCount - 1)
            ReDim m_AllGasData.Write.Degit(SensorCmdCount - 1)
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Head As String = "GJ"
            Dim Flag As String = "R"
            Dim Send As String = ""
            Dim Receive As String = ""
            Dim i As Integer, iRet As Integer
            iRet = MakeCmdStrAndSendCmdStr(Head, Flag, Send, EOT, Receive, 10)
            If iRet <> EnumErrorCode.ERROR_SUCCESS Then
                AllGasDataRead = iRet
                Exit Function
            End If
            Dim SubBody As String
            For i = 1 To SensorCmdCount
                ' Records are 18 characters at a stride of 19; sensor 2 starts at offset 29. The
                ' layout is name 0-3, full scale 4-8, Degit 9-13 and unit 14-17.
                SubBody = Receive.Substring(10 + (i - 1) * 19, 18)
                If SubBody = "".PadRight(18, "*"c) Then
                    m_AllGasData.Read.GasName(i - 1) = ""
                    m_AllGasData.Read.Unit(i - 1) = ""
                    m_AllGasData.Read.FullScale(i - 1) = 0
                    m_AllGasData.Read.Degit(i - 1) = 0
                Else
                    m_AllGasData.Read.GasName(i - 1) = SubBody.Substring(0, 4).Trim
                    ' Only "VOL%" is lowercased, to "vol%"; other units are kept as sent.
                    If SubBody.Substring(14, 4).Trim = "VOL%" Then
                        m_AllGasData.Read.Unit(i - 1) = SubBody.Substring(14, 4).Trim.ToLower
                    Else
                        m_AllGasData.Read.Unit(i - 1) = SubBody.Substring(14, 4).Trim
                    End If
                    m_AllGasData.Read.FullScale(i - 1) = SubBody.Substring(4, 5).Trim
                    m_AllGasData.Read.Degit(i - 1) = SubBody.Substring(9, 5).Trim
                End If
                ' Write is set to a copy of Read, so a later AllGasDataWrite or display starts
                ' from the device's current settings.
                m_AllGasData.Write.GasName(i - 1) = m_AllGasData.Read.GasName(i - 1)
                m_AllGasData.Write.Unit(i - 1) = m_AllGasData.Read.Unit(i - 1)
                m_AllGasData.Write.FullScale(i - 1) = m_AllGasData.Read.FullScale(i - 1)
                m_AllGasData.Write.Degit(i - 1) = m_AllGasData.Read.Degit(i - 1)
            Next i
            AllGasDataRead = EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            AllGasDataRead = -9
        End Try
    End Function

    '全部項目設定寫入
    Public Overrides Function AllGasDataWrite(ByVal strUse As String, ByVal gas() As String, ByVal unit() As String, ByVal fullscale() As String, ByVal digit() As String) As Integer
        Try
            ReDim m_AllGasData.Write.GasName(SensorCmdCount - 1)
            ReDim m_AllGasData.Write.Unit(SensorCmdCount - 1)
            ReDim m_AllGasData.Write.FullScale(SensorCmdCount - 1)
            ReDim m_AllGasData.Write.Degit(SensorCmdCount - 1)
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Head As String = "GJ"
            Dim Flag As String = "W"
            Dim Send As String = "", Insert As String
            Dim Receive As String = ""
            Dim i As Integer, iRet As Integer
            ' strUse comes first. Each gas then adds a comma and an 18-character record: name
            ' padded right to 4, full scale and digit padded left to 5, and unit padded right to
            ' 4. This is the layout AllGasDataRead parses. The loop follows the bounds of gas, so
            ' the other three arrays need at least as many entries.
            Send = strUse : Insert = ","
            For i = 0 To gas.GetUpperBound(0)
                Send += Insert + gas(i).PadRight(4)
                Send += fullscale(i).PadLeft(5)
                Send += digit(i).PadLeft(5)
                Send += unit(i).PadRight(4)
                Insert = ","
            Next i
            iRet = MakeCmdStrAndSendCmdStr(Head, Flag, Send, EOT, Receive, 10)
            If iRet <> EnumErrorCode.ERROR_SUCCESS Then
                AllGasDataWrite = iRet
                Exit Function
            End If
            Dim SubBody As String
            For i = 1 To SensorCmdCount
                ' The echoed settings start at offset 16 instead of 10 but keep the 19-character
                ' stride; sensor 2 starts at offset 35. They go into Write only, so Read keeps the
                ' values from the last AllGasDataRead.
                SubBody = Receive.Substring(16 + (i - 1) * 19, 18)
                If SubBody = "".PadRight(18, "*"c) Then
                    m_AllGasData.Write.GasName(i - 1) = ""
                    m_AllGasData.Write.Unit(i - 1) = ""
                    m_AllGasData.Write.FullScale(i - 1) = 0
                    m_AllGasData.Write.Degit(i - 1) = 0
                Else
                    m_AllGasData.Write.GasName(i - 1) = SubBody.Substring(0, 4).Trim
                    If SubBody.Substring(14, 4).Trim = "VOL%" Then
                        m_AllGasData.Write.Unit(i - 1) = SubBody.Substring(14, 4).Trim.ToLower
                    Else
                        m_AllGasData.Write.Unit(i - 1) = SubBody.Substring(14, 4).Trim
                    End If
                    m_AllGasData.Write.FullScale(i - 1) = SubBody.Substring(4, 5).Trim
                    m_AllGasData.Write.Degit(i - 1) = SubBody.Substring(9, 5).Trim
                End If
            Next i
            AllGasDataWrite = EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            AllGasDataWrite = -9
        End Try
    End Function

    '清除資料更新
    Public Overrides Function FlushMemoryDataUpdate() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim Head As String = "DW"
            Dim Flag As String = "W"
            Dim Send As String = ""
            Dim Receive As String = ""
            Dim iRet As Integer
            ' The DW command is sent with an empty body, and only the result code is checked; the
            ' reply content is not read.
            iRet = MakeCmdStrAndSendCmdStr(Head, Flag, Send, EOT, Receive, 10)
            If iRet <> EnumErrorCode.ERROR_SUCCESS Then
                FlushMemoryDataUpdate = iRet
                Exit Function
            End If
            FlushMemoryDataUpdate = EnumErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            FlushMemoryDataUpdate = -9
        End Try
    End Function

End Class
