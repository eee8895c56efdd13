' Downloads alarm trend logs and alarm event records from the device and writes them into the log
' database, and also sends three commands that reset device settings to their defaults. Both read
' methods follow the same pattern. They send a command and cut the payload out of the reply at
' fixed offsets. They split it on commas into records made of a two-digit count, a two-letter code
' and fixed-width fields. They keep answering with ACK until a reply frame ends in EOT. Every
' exchange first sets m_CommTimeOut from g_Setting.TimeOutA. The write methods report success only
' through the Write flag of their settings object.
Partial Public Class DeviceGX2003
    Inherits BaseDevice

#Region " 警報趨勢功能 "

    ''' <summary>
    ''' Returns 0 on success, the nonzero code from MakeCmdStrAndSendCmdStr if a send fails, or -9
    ''' after any exception. In both failure cases the open transaction is rolled back. Blocks
    ''' already committed at a BA boundary stay in the database.
    ''' </summary>
    Public Overrides Function AlarmTrendDataRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon) As Integer

        Dim strCmdType As String
        Dim strFuncMode As String
        Dim strData As String
        Dim intRet As Integer

        Dim strRcvStr As String
        Dim strCol As String

        Dim strTmp As String
        Dim intcol As Integer
        Dim nDcnt As Integer

        Dim iCnt As Integer
        Dim strRcvCmd As String

        Dim strModel As String
        Dim strMfgDate As String
        Dim strSerialNo As String
        Dim strFWVer As String

        Dim strSamID As String
        Dim nSaveNo As Integer
        Dim bSaveNow As Boolean
        Dim dtStart As Date
        Dim strType As String
        Dim dtSample As Date

        Dim strFnNo As String
        Dim intSenNo As Integer
        Dim intCalNo As Integer
        Dim strEU As String
        Dim sngScale() As Single
        Dim sngDegit() As Single
        Dim bSate As Boolean
        Dim intSamCount As Integer
        Dim strStationCode As String
        Dim strChanID, strSensorType, strSenSN As String

        Dim dtLoadDate As Date
        Dim n As Integer

        Dim strTmpStr, strTmpStr2 As String
        Dim strTmpDate As Date
        Dim intTmpRate, intTmpTimeS As Integer
        Dim sngTmpVal As Single
        Dim bTmpBool As Boolean
        Dim bTmpBool1, bTmpBool2 As Boolean
        Dim strTmpVal As String

        Dim intResetSampleNo As Integer
        Dim intCalCount As Integer

        Dim strSQL As String
        Dim objRecCount As Object

        ' The same timeout is used for every frame of the multi-frame exchange below.
        m_CommTimeOut = g_Setting.TimeOutA

        strCmdType = "DJ"
        strFuncMode = "R"
        strData = ""

        strRcvStr = ""
        strCol = ""

        strModel = ""
        strMfgDate = ""
        strSerialNo = ""
        strFWVer = ""

        strStationCode = ""
        strChanID = ""
        strSensorType = ""
        strSenSN = ""

        ' Only indices 0 to 3 are filled, by the BC record. A value of -1 in sngScale marks a
        ' sensor with no channel.
        ReDim sngScale(SensorCmdCount - 1)
        ReDim sngDegit(SensorCmdCount - 1)

        ' Stored in the TYPE column of every header row written here.
        strType = "1"
        ' Captured once, so all header rows from this download share the same LOAD_DATE.
        dtLoadDate = Now()
        strSamID = ""
        intSamCount = 0
        intCalCount = 0
        bSaveNow = False

        Try
            'A.讀取樣本編號最大值+1
            strSQL = "SELECT MAX(SAMPLE_NO)+1 AS NEW_SAMPLE_NO"
            strSQL &= " FROM T_LOG"
            ' Sample numbers continue from the largest already in T_LOG. An empty table gives
            ' DBNull, so numbering then starts at 1.
            objRecCount = logOleDB.SelectSqlScalar(strSQL)
            If objRecCount Is System.DBNull.Value Then
                intResetSampleNo = 1
            Else
                intResetSampleNo = objRecCount
            End If

            'B.開始取得資料
            logOleDB.Begin()

            Do
                'B-1.取得警報趨勢資料
                intRet = MakeCmdStrAndSendCmdStr(strCmdType, strFuncMode, strData, ChrW(&H17), strRcvStr, 10)
                If intRet <> 0 Then
                    logOleDB.RollbackSubTrans()
                    AlarmTrendDataRead = intRet
                    Exit Function
                End If

                'B-2.解Header
                If strRcvStr.Substring(10, 1) = ChrW(6) Then
                    strCol = ""
                Else
                    strCol = strRcvStr.Substring(25, strRcvStr.Length - 25 - 4)
                End If

                Do While strCol <> ""
                    'B-3.先將字串分解
                    intcol = InStr(strCol, ",")
                    If intcol > 0 Then
                        strTmp = strCol.Substring(0, intcol - 1)
                        strCol = Mid(strCol, intcol + 1)
                    Else
                        strTmp = strCol
                        strCol = ""
                    End If

                    'B-4.再解析字串
                    iCnt = CInt(strTmp.Substring(0, 2))
                    strRcvCmd = strTmp.Substring(2, 2)
                    Select Case strRcvCmd
                        ' BA opens a new block. If the previous block was being saved, its final
                        ' row count is written to each active sensor's header and committed before
                        ' the next block begins.
                        Case "BA"
                            If strSamID <> "" And bSaveNow = True Then
                                For n = 1 To 4
                                    If sngScale(n - 1) <> -1 Then
                                        strSQL = "UPDATE T_LOG_HEAD SET "
                                        strSQL &= " SAM_COUNT = " & intSamCount
                                        strSQL &= " WHERE ID = " & logOleDB.Val2SqlStr(id)
                                        strSQL &= " AND SERIAL_NO = " & logOleDB.Val2SqlStr(strSerialNo)
                                        strSQL &= " AND SENSOR_NO = " & logOleDB.Val2SqlStr(n)
                                        strSQL &= " AND SAM_ID = " & logOleDB.Val2SqlStr(strSamID)
                                        logOleDB.ExecuteSql(strSQL)
                                    End If
                                Next
                                ' Committing per block keeps the blocks already finished even if a
                                ' later block fails.
                                logOleDB.CommitSubTrans()
                                logOleDB.Begin()
                            End If
                            ' Both counters are per block. intSamCount counts rows that held data,
                            ' and intCalCount counts every time slot.
                            intSamCount = 0
                            intCalCount = 0

                            ' Two 10-character fields at offsets 4 and 14. In the header insert
                            ' they fill the [USER] and STATION columns, in that order.
                            strStationCode = strTmp.Substring(4, 10)
                            strChanID = strTmp.Substring(14, 10)
                        Case "BB"
                            ' The serial is 12 characters. The 4 characters at offset 17 become
                            ' the initial SAM_COUNT of each header row. The BA update later
                            ' overwrites it with the count actually stored.
                            strSerialNo = strTmp.Substring(4, 12)
                            nDcnt = CInt(strTmp.Substring(17, 4).Trim)
                        Case "BC"
                            ' Each sensor has a 13-character group starting at 7, 20, 33 and 46,
                            ' holding a 5-character scale followed by a 5-character digit value. A
                            ' group that is blank or "*****" is marked -1, so no header row or
                            ' count update is written for it. The strings are converted implicitly
                            ' to Single.
                            If strTmp.Substring(7, 5).Trim <> "*****" And strTmp.Substring(7, 5).Trim <> "" Then
                                sngScale(0) = strTmp.Substring(7, 5).Trim
                                sngDegit(0) = strTmp.Substring(12, 5).Trim
                            Else
                                sngScale(0) = -1
                                sngDegit(0) = -1
                            End If
                            If strTmp.Substring(20, 5).Trim <> "*****" And strTmp.Substring(20, 5).Trim <> "" Then
                                sngScale(1) = strTmp.Substring(20, 5).Trim
                                sngDegit(1) = strTmp.Substring(25, 5).Trim
                            Else
                                sngScale(1) = -1
                                sngDegit(1) = -1
                            End If
                            If strTmp.Substring(33, 5).Trim <> "*****" And strTmp.Substring(33, 5).Trim <> "" Then
                                sngScale(2) = strTmp.Substring(33, 5).Trim
                                sngDegit(2) = strTmp.Substring(38, 5).Trim
                            Else
                                sngScale(2) = -1
                                sngDegit(2) = -1
                            End If
                            If strTmp.Substring(46, 5).Trim <> "*****" And strTmp.Substring(46, 5).Trim <> "" Then
                                sngScale(3) = strTmp.Substring(46, 5).Trim
                                sngDegit(3) = strTmp.Substring(51, 5).Trim
                            Else
                                sngScale(3) = -1
                                sngDegit(3) = -1
                            End If
                        Case "BD"
                            ' The start time is 12 characters in yyMMddHHmmss form.
                            dtStart = yyMMddHHmmss2DateTime(strTmp.Substring(4, 12))
                            ' The interval is hexadecimal. For example, "  3C" trims to "3C" and
                            ' becomes 60, which is later used as seconds.
                            intTmpRate = CInt("&H" & strTmp.Substring(16, 4).Trim)
                            ' Removing the separators from the sortable format gives "AL" followed
                            ' by 14 digits in yyyyMMddHHmmss order. Together with the serial, this
                            ' identifies the log.
                            strSamID = "AL" & Format(dtStart, "s").Replace("T", "").Replace("-", "").Replace(":", "")

                            'LogTitle
                            '當開始儲存LOG時，檢查一下DB是否已經有儲存該次LOG，DB有紀錄的話則不能再儲存一次，否則會導致檢查發生時會多顯示一次相同的檢查記錄
                            strSQL = "SELECT COUNT(*) AS LOG_COUNT"
                            strSQL &= " FROM T_LOG_HEAD"
                            strSQL &= " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(strSerialNo)
                            strSQL &= " AND SAM_ID = " & logOleDB.Val2SqlStr(strSamID)
                            ' Headers are written only the first time a given serial and SAM_ID is
                            ' seen. If one exists already, bSaveNow stays False, so this block's
                            ' B0 rows and its count update are skipped, which prevents duplicate
                            ' records.
                            If logOleDB.SelectSqlScalar(strSQL) = 0 Then
                                ' Loops over m_SensorDataCount entries, skipping any marked -1 by
                                ' the BC record.
                                For n = 1 To Me.m_SensorDataCount
                                    If sngScale(n - 1) <> -1 Then
                                        '[LogHead]
                                        strSQL = "INSERT INTO T_LOG_HEAD ("
                                        strSQL &= " ID, SERIAL_NO, [USER], STATION, SENSOR_NO, SAM_ID, SCALE,"
                                        strSQL &= " DEGIT, SAM_INTERVAL, SAM_COUNT, TYPE, SAM_DATE,"
                                        strSQL &= " AVGVAL, MINVAL, MAXVAL, MINDATE, MAXDATE, LOAD_DATE"
                                        strSQL &= " ) VALUES ("
                                        strSQL &= " " & logOleDB.Val2SqlStr(id)
                                        strSQL &= " ," & logOleDB.Val2SqlStr(strSerialNo)
                                        strSQL &= " ," & logOleDB.Val2SqlStr(strStationCode)
                                        strSQL &= " ," & logOleDB.Val2SqlStr(strChanID)
                                        strSQL &= " ," & logOleDB.Val2SqlStr(n)
                                        strSQL &= " ," & logOleDB.Val2SqlStr(strSamID)
                                        strSQL &= " ," & logOleDB.Val2SqlStr(sngScale(n - 1))
                                        strSQL &= " ," & logOleDB.Val2SqlStr(sngDegit(n - 1))
                                        strSQL &= " ," & logOleDB.Val2SqlStr(intTmpRate)
                                        strSQL &= " ," & logOleDB.Val2SqlStr(nDcnt)
                                        strSQL &= " ," & logOleDB.Val2SqlStr(strType)
                                        strSQL &= " ," & logOleDB.Val2SqlStr(dtStart)
                                        ' AVGVAL, MINVAL, MAXVAL, MINDATE and MAXDATE are left
                                        ' NULL here.
                                        strSQL &= " ,NULL"
                                        strSQL &= " ,NULL"
                                        strSQL &= " ,NULL"
                                        strSQL &= " ,NULL"
                                        strSQL &= " ,NULL"
                                        strSQL &= " ," & logOleDB.Val2SqlStr(dtLoadDate)
                                        strSQL &= ")"
                                        logOleDB.ExecuteSql(strSQL)
                                    End If
                                Next
                                ' The header keeps the original start time, but data rows are
                                ' timed from a point 360 intervals earlier. With a rate of 60,
                                ' that is 21600 seconds, or 6 hours, before the start.
                                dtStart = dtStart.AddSeconds(-intTmpRate * 360)
                                bSaveNow = True
                            Else
                                bSaveNow = False
                            End If
                        Case "B0"
                            If bSaveNow = True Then
                                ' A field that is all asterisks or blank inserts nothing.
                                ' intCalCount still advances, so the later rows keep their correct
                                ' time slots.
                                If strTmp.Substring(4, 20).Trim <> "".PadLeft(20, CChar("*")) And strTmp.Substring(4, 20).Trim <> "" Then
                                    ' The character at offset 24 goes to STATE_EVENT and the one
                                    ' at offset 25 goes to STATE_CAL, shared by all four sensor
                                    ' rows.
                                    bTmpBool2 = g_ClsStringHandler.OneZero2Bool(strTmp.Substring(24, 1))
                                    bTmpBool1 = g_ClsStringHandler.OneZero2Bool(strTmp.Substring(25, 1))

                                    ' A row is inserted for each of the four sensors, whatever
                                    ' that sensor's scale.
                                    For n = 1 To 4
                                        ' The sensor values are 5 characters each, at offsets 4,
                                        ' 9, 14 and 19.
                                        strTmpVal = strTmp.Substring((n - 1) * 5 + 4, 5).Trim
                                        Select Case strTmpVal
                                            ' Sentinels written to VAL: -2 for OVER, -3 for FAIL
                                            ' and -1 for blank or "*****". Any other text is
                                            ' converted to Single and may throw if it is not
                                            ' numeric.
                                            Case "OVER"
                                                sngTmpVal = -2
                                            Case "FAIL"
                                                sngTmpVal = -3
                                            Case "*****", ""
                                                sngTmpVal = -1
                                            Case Else
                                                sngTmpVal = strTmp.Substring((n - 1) * 5 + 4, 5).Trim
                                        End Select

                                        '[LogData]
                                        strSQL = "INSERT INTO T_LOG ("
                                        strSQL &= " ID, SERIAL_NO, SENSOR_NO, SAM_ID, SAMPLE_NO,"
                                        strSQL &= " SAM_DATE, VAL, STATE_EVENT, STATE_CAL"
                                        strSQL &= " ) VALUES ("
                                        strSQL &= " " & logOleDB.Val2SqlStr(id)
                                        strSQL &= " ," & logOleDB.Val2SqlStr(strSerialNo)
                                        strSQL &= " ," & logOleDB.Val2SqlStr(n)
                                        strSQL &= " ," & logOleDB.Val2SqlStr(strSamID)
                                        strSQL &= " ," & logOleDB.Val2SqlStr(intResetSampleNo)
                                        ' The time of a slot is the shifted start plus rate ×
                                        ' slot. With a rate of 60 and intCalCount of 3, that is
                                        ' the shifted start plus 180 seconds.
                                        strSQL &= " ," & logOleDB.Val2SqlStr(dtStart.AddSeconds(intTmpRate * intCalCount))
                                        strSQL &= " ," & logOleDB.Val2SqlStr(sngTmpVal)
                                        strSQL &= " ," & logOleDB.Val2SqlStr(bTmpBool2)
                                        strSQL &= " ," & logOleDB.Val2SqlStr(bTmpBool1)
                                        strSQL &= ")"
                                        logOleDB.ExecuteSql(strSQL)

                                        ' Each inserted value row gets its own SAMPLE_NO, so four
                                        ' numbers are used per data row.
                                        intResetSampleNo += 1
                                    Next
                                    intSamCount += 1
                                End If
                                intCalCount += 1
                            End If
                    End Select
                Loop

                ' EOT as the last character marks the final frame. The open block gets its row
                ' count and is committed. Any other ending means more frames follow.
                If Right(strRcvStr, 1) = ChrW(4) Then
                    If strSamID <> "" And bSaveNow = True Then
                        For n = 1 To 4
                            If sngScale(n - 1) <> -1 Then
                                strSQL = "UPDATE T_LOG_HEAD SET "
                                strSQL &= " SAM_COUNT = " & intSamCount
                                strSQL &= " WHERE ID = " & logOleDB.Val2SqlStr(id)
                                strSQL &= " AND SERIAL_NO = " & logOleDB.Val2SqlStr(strSerialNo)
                                strSQL &= " AND SENSOR_NO = " & logOleDB.Val2SqlStr(n)
                                strSQL &= " AND SAM_ID = " & logOleDB.Val2SqlStr(strSamID)
                                logOleDB.ExecuteSql(strSQL)
                            End If
                        Next
                    End If
                    logOleDB.CommitSubTrans()
                    Exit Do
                Else
                    ' ACK asks the device for the next frame on the next pass of the loop.
                    strData = ChrW(6)
                End If
            Loop

            AlarmTrendDataRead = 0
        Catch ex As Exception
            ' The error is logged before the rollback, so the cause is recorded even though this
            ' block's rows are discarded.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            AlarmTrendDataRead = -9
        End Try
    End Function

    ''' <summary>
    ''' Sends UX with mode W and no data, then sets m_DefaultSet.Write to True only if offset 10 of
    ''' the reply is ACK. The flag is cleared first, so it stays False after a failed send or an
    ''' exception. Returns the send code, 0, or -9.
    ''' </summary>
    Public Overrides Function DefaultSetWrite() As Integer
        Dim strCmdType As String
        Dim strFuncMode As String
        Dim strData As String
        Dim strRcvStr As String
        Dim intRet As Integer

        Try
            m_DefaultSet.Write = False

            m_CommTimeOut = g_Setting.TimeOutA

            strCmdType = "UX"
            strFuncMode = "W"
            strData = ""

            strRcvStr = ""

            ' EOT is passed here, unlike the ETB used by the multi-frame reads.
            intRet = MakeCmdStrAndSendCmdStr(strCmdType, strFuncMode, strData, ChrW(4), strRcvStr, 10)
            If intRet <> 0 Then
                DefaultSetWrite = intRet
                Exit Function
            End If

            ' A reply that is not ACK still returns 0. Callers must check the Write flag to tell
            ' whether the device accepted the command.
            If strRcvStr.Substring(10, 1) = ChrW(6) Then
                m_DefaultSet.Write = True
            Else
                m_DefaultSet.Write = False
            End If

            DefaultSetWrite = 0
        Catch ex As Exception
            DefaultSetWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Same exchange as DefaultSetWrite, using command UD, with the result stored in
    ''' m_SensorDataDefaultSet.Write.
    ''' </summary>
    Public Overrides Function SensorDataDefaultSetWrite() As Integer
        Dim strCmdType As String
        Dim strFuncMode As String
        Dim strData As String
        Dim strRcvStr As String
        Dim intRet As Integer

        Try
            m_SensorDataDefaultSet.Write = False

            m_CommTimeOut = g_Setting.TimeOutA

            strCmdType = "UD"
            strFuncMode = "W"
            strData = ""

            strRcvStr = ""

            intRet = MakeCmdStrAndSendCmdStr(strCmdType, strFuncMode, strData, ChrW(4), strRcvStr, 10)
            If intRet <> 0 Then
                SensorDataDefaultSetWrite = intRet
                Exit Function
            End If

            If strRcvStr.Substring(10, 1) = ChrW(6) Then
                m_SensorDataDefaultSet.Write = True
            Else
                m_SensorDataDefaultSet.Write = False
            End If

            SensorDataDefaultSetWrite = 0
        Catch ex As Exception
            SensorDataDefaultSetWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' Same exchange as DefaultSetWrite, using command UP, with the result stored in
    ''' m_AlarmPointDefaultSet.Write.
    ''' </summary>
    Public Overrides Function AlarmPointDefaultSetWrite() As Integer

        Dim strCmdType As String
        Dim strFuncMode As String
        Dim strData As String
        Dim strRcvStr As String
        Dim intRet As Integer

        Try
            m_AlarmPointDefaultSet.Write = False

            m_CommTimeOut = g_Setting.TimeOutA

            strCmdType = "UP"
            strFuncMode = "W"
            strData = ""

            strRcvStr = ""

            intRet = MakeCmdStrAndSendCmdStr(strCmdType, strFuncMode, strData, ChrW(4), strRcvStr, 10)
            If intRet <> 0 Then
                AlarmPointDefaultSetWrite = intRet
                Exit Function
            End If

            If strRcvStr.Substring(10, 1) = ChrW(6) Then
                m_AlarmPointDefaultSet.Write = True
            Else
                m_AlarmPointDefaultSet.Write = False
            End If

            AlarmPointDefaultSetWrite = 0
        Catch ex As Exception
            AlarmPointDefaultSetWrite = -9
        End Try
    End Function

#End Region

#Region " 警報事件 "

    ''' <summary>
    ''' Reads alarm events frame by frame and inserts one T_EVENTLOG row per new C1 to C4 record. No
    ''' transaction is opened, so each insert takes effect immediately. Returns the send error code
    ''' or -9. On normal completion the function value stays at its Integer default of 0.
    ''' </summary>
    Public Overrides Function AlarmEventRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon) As Integer

        Dim strCmdType As String
        Dim strFuncMode As String
        Dim strData As String
        Dim intRet As Integer

        Dim strRcvStr As String
        Dim strCol As String
        Dim strTmp As String

        Dim intcol As Integer
        Dim iCnt As Integer
        Dim strRcvCmd As String

        Dim strSensorNo As String
        Dim dtEventDate As Date
        Dim intEventID As Integer
        Dim strSerialNo As String
        Dim intEventNo As Integer
        Dim intNewEventNo As Integer

        Dim strTmpStr As String
        Dim intAlarmOrder As Integer

        Dim strSQL As String
        Dim objRecCount As Object

        m_CommTimeOut = g_Setting.TimeOutA

        strCmdType = "VE"
        strFuncMode = "R"
        strData = ""

        strRcvStr = ""
        strCol = ""
        strSensorNo = ""
        strSerialNo = ""

        Try
            ' Event numbers continue from the largest in T_EVENTLOG, starting at 1 when the table
            ' is empty.
            strSQL = "SELECT MAX(EVENT_NO)+1 AS NEW_EVENT_NO"
            strSQL &= " FROM T_EVENTLOG"
            objRecCount = logOleDB.SelectSqlScalar(strSQL)
            If objRecCount Is System.DBNull.Value Then
                intNewEventNo = 1
            Else
                intNewEventNo = objRecCount
            End If

            Do
                intRet = MakeCmdStrAndSendCmdStr(strCmdType, strFuncMode, strData, ChrW(&H17), strRcvStr, 10)
                If intRet <> 0 Then
                    AlarmEventRead = intRet
                    Exit Function
                End If

                ' Same frame layout as the trend read: ACK at offset 10 means no records,
                ' otherwise the payload runs from offset 25 and excludes the last 4 characters.
                If strRcvStr.Substring(10, 1) = ChrW(6) Then
                    strCol = ""
                Else
                    strCol = strRcvStr.Substring(25, strRcvStr.Length - 25 - 4)
                End If

                Do While strCol <> ""
                    intcol = InStr(strCol, ",")
                    If intcol > 0 Then
                        strTmp = strCol.Substring(0, intcol - 1)
                        strCol = Mid(strCol, intcol + 1)
                    Else
                        strTmp = strCol
                        strCol = ""
                    End If

                    ' A non-numeric count raises an exception, which ends the read with -9. Rows
                    ' already inserted are kept.
                    iCnt = CInt(strTmp.Substring(0, 2))
                    strRcvCmd = strTmp.Substring(2, 2)
                    Select Case strRcvCmd
                        ' CA and CC records are accepted and ignored.
                        Case "CA"

                        Case "CB"
                            ' The CB serial and the CD date must come before the C1 to C4 records
                            ' they apply to, because those records use whatever values were parsed
                            ' last.
                            strSerialNo = strTmp.Substring(4, 12) '每一次的警報紀錄都會帶出來，所以該值不斷會被更新，直到Record End 標準碼

                        Case "CC"

                        Case "CD"
                            dtEventDate = yyMMddHHmmss2DateTime(strTmp.Substring(4, 12))

                        ' The record code gives the sensor number, for example C3 stores SENSOR_NO
                        ' 3.
                        Case "C1", "C2", "C3", "C4"
                            strSensorNo = strRcvCmd

                            Select Case strSensorNo
                                Case "C1"
                                    intAlarmOrder = 1
                                Case "C2"
                                    intAlarmOrder = 2
                                Case "C3"
                                    intAlarmOrder = 3
                                Case "C4"
                                    intAlarmOrder = 4
                            End Select

                            strSQL = "SELECT COUNT(*) AS LOG_COUNT"
                            strSQL &= " FROM T_EVENTLOG"
                            strSQL &= " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(strSerialNo)
                            strSQL &= " AND SENSOR_NO = " & CInt(intAlarmOrder)
                            strSQL &= " AND TYPE = 1"
                            ' Format "s" gives a date like yyyy-MM-ddTHH:mm:ss. Swapping the T for
                            ' a space and wrapping it in # makes a date literal, so the same event
                            ' is never inserted twice.
                            strSQL &= " AND EVENT_DATE = #" & Format(dtEventDate, "s").Replace("T", " ") & "#"
                            If logOleDB.SelectSqlScalar(strSQL) = 0 Then
                                ' The two characters at offset 4 are stored as EVENT_ID. The
                                ' running intNewEventNo supplies EVENT_NO.
                                intEventNo = CInt(strTmp.Substring(4, 2).Trim)

                                strSQL = "INSERT INTO T_EVENTLOG ("
                                strSQL &= " ID, SERIAL_NO, SENSOR_NO, EVENT_NO, EVENT_DATE,"
                                strSQL &= " EVENT_ID, TYPE"
                                strSQL &= " ) VALUES ("
                                strSQL &= " " & logOleDB.Val2SqlStr(id)
                                strSQL &= " ," & logOleDB.Val2SqlStr(strSerialNo)
                                strSQL &= " ," & logOleDB.Val2SqlStr(intAlarmOrder)
                                strSQL &= " ," & logOleDB.Val2SqlStr(intNewEventNo)
                                strSQL &= " ," & logOleDB.Val2SqlStr(dtEventDate)
                                strSQL &= " ," & logOleDB.Val2SqlStr(intEventNo)
                                strSQL &= " ,1"
                                strSQL &= ")"
                                logOleDB.ExecuteSql(strSQL)
                                ' Advanced only after an actual insert, so skipped duplicates use
                                ' up no event numbers.
                                intNewEventNo += 1
                            End If
                    End Select
                Loop

                ' EOT ends the download. Otherwise ACK requests the next frame.
                If Right(strRcvStr, 1) = ChrW(4) Then
                    Exit Do
                Else
                    strData = ChrW(6)
                End If
            Loop

        Catch ex As Exception
            ' Unlike the trend read, the exception is not logged here.
            AlarmEventRead = -9
        End Try

    End Function

#End Region

End Class
