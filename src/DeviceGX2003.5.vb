' Reads the interval trend log stored in the device one reply frame at a time and writes it to the
' log tables. Each sensor of a sample gets one T_LOG_HEAD row, each measured interval gets T_LOG
' rows, and each event gets a T_EVENTLOG or T_CALLOG row. Every frame is split into
' comma-separated records, and a record's two-character code picks how it is parsed. Serial
' number, sample ID, load time, interval and per-sensor scale carry over from record to record, so
' they must arrive before the data records of their sample. Writes run in a sub-transaction that
' is committed at each new sample and at the last frame, and rolled back on any failure.
Partial Public Class DeviceGX2003
    Inherits BaseDevice

    ''' <summary>
    ''' Returns 0 when the final frame has been stored, the nonzero code from
    ''' MakeCmdStrAndSendCmdStr if a request fails, or -9 if any exception is raised while parsing
    ''' or writing.
    ''' </summary>
    Public Overrides Function IntervalTrendDataRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon) As Integer
        'ログ格納機能により自動的にログデータをSQLに格納する
        m_CommTimeOut = g_Setting.TimeOutA

        Dim gidType As String = "DR" '機器IDタイプ

        Dim cmdCode As String = "R"

        ' Empty for the first request. After each frame that is not the last, it becomes Chr(&H6)
        ' to ask for the next frame.
        Dim subData As String = ""

        Dim resDat As String = ""
        Dim resData As String

        Dim sSerialNo As String = ""
        Dim sUsername As String = ""
        Dim sStation As String = ""

        Dim recvChars As String
        Dim recvSubChars As String

        Dim LoadTime As Date
        Dim EventDate As Date

        Dim iIntervalSec As Integer
        ' A value of -1 means the sensor sent no scale in the AC record. Header inserts, T_LOG
        ' inserts and SAM_COUNT updates are all skipped for such a sensor.
        Dim fScaleData(SensorCmdCount - 1) As Single
        Dim fSensorIntervalData(SensorCmdCount - 1) As Single
        ' Neither of these two values is changed in this method. Header rows are therefore
        ' inserted with 0 and "0", and SAM_COUNT is later overwritten by the UPDATE when the
        ' sample closes.
        Dim iLogSamCount As Integer = 0
        Dim sSamSum As String = "0"
        Dim fAvgData(SensorCmdCount - 1) As Single
        Dim fMinData(SensorCmdCount - 1) As Single
        Dim fMaxData(SensorCmdCount - 1) As Single
        Dim bMinDateDB(SensorCmdCount - 1) As Date
        Dim bMaxDateDB(SensorCmdCount - 1) As Date
        ' Stays empty until the first AD record, which keeps the SAM_COUNT update from running
        ' before any sample has been opened.
        Dim sNowSamID As String = ""
        Dim mSensorData(m_SensorDataCount - 1) As Single
        ' Starts at 1 and grows by one per continuous data record, so iSamplingCount - 1 is the
        ' number of data records stored for the current sample.
        Dim iSamplingCount As Integer = 1
        ' Counts how many times the event timestamp changes within a sample. It is added to the
        ' data record count when SAM_COUNT is written.
        Dim iStaCount As Integer = 0
        Dim keepDateTime As Date = Now
        ' Taken once per call, so every header row written by this call shares the same LOAD_DATE.
        Dim iLogDateNow As Date = Now
        ' True only when the current sample ID was not yet in T_LOG_HEAD for this serial number.
        ' It gates every insert, so a sample that was already read is skipped as a whole.
        Dim bAddLog As Boolean = False

        Dim sTmp As String
        Dim pos As Integer
        Dim iRet As Integer
        Dim ChkData As Single
        Dim iSensorNo As Integer
        Dim bDigit As Boolean
        Dim iSample_No As Integer
        Dim iEventNo As Integer
        Dim iCalNo As Integer
        Dim iEventID As Integer

        Dim sSql As String
        Dim objVal As Object

        Dim iSensorDataPos As Integer

        Dim State1 As Boolean
        Dim State2 As Boolean

        Dim Sensor1Data As Single
        Dim Sensor2Data As Single
        Dim bTmp As Boolean

        Try
            '★最新のサンプル_No取得
            sSql = "SELECT MAX(SAMPLE_NO)+1 AS NEW_SAMPLE_NO"
            sSql += " FROM T_LOG"
            objVal = logOleDB.SelectSqlScalar(sSql)
            If objVal Is DBNull.Value Then
                iSample_No = 1
            Else
                iSample_No = CType(objVal, Integer)
            End If

            '★イベントログナンバー取得
            sSql = "SELECT MAX(EVENT_NO)+1 AS NEW_EVENT_NO"
            sSql += " FROM T_EVENTLOG"
            objVal = logOleDB.SelectSqlScalar(sSql)
            If objVal Is DBNull.Value Then
                iEventNo = 1
            Else
                iEventNo = CType(objVal, Integer)
            End If

            '★キャリブレーションナンバー取得
            sSql = "SELECT MAX(CAL_NO)+1 AS NEW_CAL_NO"
            sSql += " FROM T_CALLOG"
            objVal = logOleDB.SelectSqlScalar(sSql)
            If objVal Is DBNull.Value Then
                iCalNo = 1
            Else
                iCalNo = CType(objVal, Integer)
            End If

            ' The sub-transaction is opened only after the number lookups. It is reopened after
            ' each commit at a sample boundary.
            logOleDB.Begin()

            Do
                '機器ログキャッチ
                iRet = MakeCmdStrAndSendCmdStr(gidType, cmdCode, subData, Chr(&H17), resDat, 10)
                ' Rolls back only what was written since the last commit. Samples committed at
                ' earlier AA boundaries stay in the database.
                If iRet <> 0 Then
                    logOleDB.RollbackSubTrans()
                    Return iRet
                End If

                '短文応答
                If resDat.Substring(10, 1) = Chr(&H6) Then
                    resData = "" 'データなし
                Else
                    ' Drops the 25-character header and the 4 trailing characters. For example, a
                    ' 60-character reply yields the 31 characters starting at index 25.
                    resData = resDat.Substring(25, resDat.Length - 25 - 4)
                End If

                '分割して応答を処理する
                Do
                    If resData = "" Then Exit Do
                    ' InStr is 1-based, so pos - 1 is the length of the record before the comma,
                    ' and Mid(resData, pos + 1) is the rest after it.
                    pos = InStr(resData, ",")
                    If pos > 0 Then
                        recvChars = resData.Substring(0, pos - 1)
                        resData = Mid(resData, pos + 1)
                    Else
                        recvChars = resData
                        resData = ""
                    End If
                    ' A record whose first two characters are not numeric raises here and ends the
                    ' whole read with -9.
                    iSensorNo = CType(recvChars.Substring(0, 2), Integer)
                    recvSubChars = recvChars.Substring(2, 2)

                    Select Case recvSubChars 'データ
                        Case "AA" 'サンプル開始
                            ' A new sample is starting. If the previous sample was being stored,
                            ' its header counts are finalized and its writes are committed first.
                            If sNowSamID <> "" And bAddLog = True Then
                                For iInsertCnt As Integer = 1 To m_SensorDataCount
                                    If fScaleData(iInsertCnt - 1) <> -1 Then
                                        sSql = "UPDATE T_LOG_HEAD SET "
                                        ' For example, five data records (iSamplingCount 6) and
                                        ' two distinct event times give SAM_COUNT = 6 - 1 + 2 = 7.
                                        sSql += " SAM_COUNT = " & iSamplingCount - 1 + iStaCount
                                        sSql += " WHERE ID = " & logOleDB.Val2SqlStr(id)
                                        sSql += " AND SERIAL_NO = " & logOleDB.Val2SqlStr(sSerialNo)
                                        sSql += " AND SENSOR_NO = " & logOleDB.Val2SqlStr(iInsertCnt)
                                        sSql += " AND SAM_ID = " & logOleDB.Val2SqlStr(sNowSamID)
                                        logOleDB.ExecuteSql(sSql)
                                    End If
                                Next
                                ' Committing and reopening here gives each sample its own
                                ' sub-transaction, so a later failure rolls back only the sample
                                ' in progress.
                                logOleDB.CommitSubTrans()
                                logOleDB.Begin()
                            End If

                            ' Counters and the event timestamp reference are reset per sample.
                            ' User and station are fixed 10-character fields.
                            iSamplingCount = 1
                            iStaCount = 0
                            keepDateTime = Now
                            sUsername = recvChars.Substring(4, 10)
                            sStation = recvChars.Substring(14, 10)
                        Case "AB" 'サンプル終了
                            ' The serial number must be read before the AD record, because the
                            ' duplicate check there and every insert use sSerialNo.
                            sSerialNo = recvChars.Substring(4, 12)
                            bDigit = CType(recvChars.Substring(16, 1), Boolean)
                        Case "AC" 'リアルタイムデータ
                            ' The AC record holds four sensor blocks, 13 characters apart. Each
                            ' block has a 5-character scale at offset 7, 20, 33 or 46 and a
                            ' 5-character value 5 characters later.
                            If recvChars.Substring(7, 5).Trim() <> "*****" And recvChars.Substring(7, 5).Trim <> "" Then 'センサー1測定データ
                                fScaleData(0) = CType(recvChars.Substring(7, 5).Trim(), Single)
                                fSensorIntervalData(0) = CType(recvChars.Substring(12, 5).Trim(), Single)
                            Else
                                ' Blank or "*****" marks the sensor as absent. -1 is the marker
                                ' tested before every write.
                                fScaleData(0) = -1
                                fSensorIntervalData(0) = -1
                            End If
                            If recvChars.Substring(20, 5).Trim() <> "*****" And recvChars.Substring(20, 5).Trim <> "" Then 'センサー2測定データ
                                fScaleData(1) = CType(recvChars.Substring(20, 5).Trim(), Single)
                                fSensorIntervalData(1) = CType(recvChars.Substring(25, 5).Trim(), Single)
                            Else
                                fScaleData(1) = -1
                                fSensorIntervalData(1) = -1
                            End If
                            If recvChars.Substring(33, 5).Trim() <> "*****" And recvChars.Substring(33, 5).Trim <> "" Then 'センサー3測定データ
                                fScaleData(2) = CType(recvChars.Substring(33, 5).Trim(), Single)
                                fSensorIntervalData(2) = CType(recvChars.Substring(38, 5).Trim(), Single)
                            Else
                                fScaleData(2) = -1
                                fSensorIntervalData(2) = -1
                            End If
                            If recvChars.Substring(46, 5).Trim() <> "*****" And recvChars.Substring(46, 5).Trim <> "" Then 'センサー4測定データ
                                fScaleData(3) = CType(recvChars.Substring(46, 5).Trim(), Single)
                                fSensorIntervalData(3) = CType(recvChars.Substring(51, 5).Trim(), Single)
                            Else
                                fScaleData(3) = -1
                                fSensorIntervalData(3) = -1
                            End If
                        Case "AD" 'インターバルトレンドデータスタート
                            ' LoadTime is the start of the trend sample. Every data and event time
                            ' below is an offset in seconds from it.
                            LoadTime = yyMMddHHmmss2DateTime(recvChars.Substring(4, 12))       'ロード日時
                            iIntervalSec = CType(recvChars.Substring(16, 4).Trim(), Integer)   '変更時間（秒）
                            ' Format "s" gives yyyy-MM-ddTHH:mm:ss, and stripping T, - and :
                            ' leaves 14 digits, so the ID is "IV" followed by yyyyMMddHHmmss.
                            sNowSamID = "IV" & Format(LoadTime, "s").Replace("T", "").Replace("-", "").Replace(":", "") 'サンプルID生成
                            sSql = "SELECT COUNT(*) AS LOG_COUNT"
                            sSql += " FROM T_LOG_HEAD"
                            sSql += " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(sSerialNo)
                            sSql += " AND SAM_ID = " & logOleDB.Val2SqlStr(sNowSamID)
                            ' If a header already exists for this serial number and sample ID,
                            ' bAddLog turns off, and the summary, data and event records up to the
                            ' next AD are ignored.
                            If logOleDB.SelectSqlScalar(sSql) = 0 Then
                                bAddLog = True
                            Else
                                bAddLog = False
                            End If
                        Case "AE", "AF", "AG", "AH", "AI"
                            If bAddLog = True Then
                                Select Case recvSubChars
                                    Case "AE"
                                        ' AF and AG both map to sensor 2, which splits its summary
                                        ' into a minimum record (AF) and a maximum record (AG).
                                        ' The other codes carry one sensor each.
                                        iSensorDataPos = 1
                                    Case "AF"
                                        iSensorDataPos = 2
                                    Case "AG"
                                        iSensorDataPos = 2
                                    Case "AH"
                                        iSensorDataPos = 3
                                    Case "AI"
                                        iSensorDataPos = 4
                                End Select

                                ' Same value codes are used in both fields: OVER becomes -2, FAIL
                                ' becomes -3, and blank or "*****" becomes -1. Any other text must
                                ' parse as a number or the read fails.
                                sTmp = recvChars.Substring(4, 5).Trim()
                                If sTmp = "OVER" Then
                                    fAvgData(iSensorDataPos - 1) = -2
                                ElseIf sTmp = "FAIL" Then
                                    fAvgData(iSensorDataPos - 1) = -3
                                ElseIf sTmp = "*****" Or sTmp = "" Then
                                    fAvgData(iSensorDataPos - 1) = -1
                                Else
                                    fAvgData(iSensorDataPos - 1) = CType(recvChars.Substring(4, 5).Trim(), Single)
                                End If
                                sTmp = recvChars.Substring(9, 5).Trim()
                                If sTmp = "OVER" Then
                                    ChkData = -2
                                ElseIf sTmp = "FAIL" Then
                                    ChkData = -3
                                ElseIf sTmp = "*****" Or sTmp = "" Then
                                    ChkData = -1
                                Else
                                    ChkData = CType(recvChars.Substring(9, 5).Trim(), Single)
                                End If

                                Select Case recvSubChars
                                    ' These records carry only a maximum and its 12-character
                                    ' yyMMddHHmmss time, so the minimum is stored as -1 with no
                                    ' date.
                                    Case "AE", "AH", "AI"
                                        fMinData(iSensorDataPos - 1) = -1 '測定なし
                                        fMaxData(iSensorDataPos - 1) = ChkData
                                        bMinDateDB(iSensorDataPos - 1) = Nothing
                                        If recvChars.Substring(14, 12) <> "************" And recvChars.Substring(14, 12).Trim() <> "" Then
                                            bMaxDateDB(iSensorDataPos - 1) = yyMMddHHmmss2DateTime(recvChars.Substring(14, 12))
                                        Else
                                            bMaxDateDB(iSensorDataPos - 1) = Nothing
                                        End If
                                    Case "AF"
                                        ' AF stores sensor 2's minimum and its time but inserts
                                        ' nothing, so the row written on AG can carry both minimum
                                        ' and maximum.
                                        fMinData(iSensorDataPos - 1) = ChkData
                                        If recvChars.Substring(14, 12) <> "************" And recvChars.Substring(14, 12).Trim() <> "" Then
                                            bMinDateDB(iSensorDataPos - 1) = yyMMddHHmmss2DateTime(recvChars.Substring(14, 12))
                                        Else
                                            bMinDateDB(iSensorDataPos - 1) = Nothing
                                        End If
                                    Case "AG"
                                        fMaxData(iSensorDataPos - 1) = ChkData
                                        If recvChars.Substring(14, 12) <> "************" And recvChars.Substring(14, 12).Trim() <> "" Then
                                            bMaxDateDB(iSensorDataPos - 1) = yyMMddHHmmss2DateTime(recvChars.Substring(14, 12))
                                        Else
                                            bMaxDateDB(iSensorDataPos - 1) = Nothing
                                        End If
                                End Select
                                Select Case recvSubChars
                                    ' AF is left out here. If AF does not come before AG in the
                                    ' same sample, sensor 2's row takes whatever minimum the
                                    ' arrays still hold.
                                    Case "AE", "AG", "AH", "AI"
                                        If fScaleData(iSensorDataPos - 1) <> -1 Then
                                            ' Values are positional, so their order must match the
                                            ' column list. SAM_COUNT is inserted as a placeholder
                                            ' and is corrected by the UPDATE when the sample
                                            ' closes.
                                            sSql = "INSERT INTO T_LOG_HEAD ("
                                            sSql += " ID, SERIAL_NO, [USER], STATION, LUNCH_BREAK, SENSOR_NO, SAM_ID, SCALE,"
                                            sSql += " DEGIT, SAM_INTERVAL, SAM_COUNT, TYPE, SAM_DATE,"
                                            sSql += " AVGVAL, MINVAL, MAXVAL, MINDATE, MAXDATE, LOAD_DATE"
                                            sSql += " ) VALUES ("
                                            sSql += " " & logOleDB.Val2SqlStr(id)
                                            sSql += " ," & logOleDB.Val2SqlStr(sSerialNo)
                                            sSql += " ," & logOleDB.Val2SqlStr(sUsername)
                                            sSql += " ," & logOleDB.Val2SqlStr(sStation)
                                            sSql += " ," & logOleDB.Val2SqlStr(bDigit)
                                            sSql += " ," & logOleDB.Val2SqlStr(iSensorDataPos)
                                            sSql += " ," & logOleDB.Val2SqlStr(sNowSamID)
                                            sSql += " ," & logOleDB.Val2SqlStr(fScaleData(iSensorDataPos - 1))
                                            sSql += " ," & logOleDB.Val2SqlStr(fSensorIntervalData(iSensorDataPos - 1))
                                            sSql += " ," & logOleDB.Val2SqlStr(iIntervalSec)
                                            sSql += " ," & logOleDB.Val2SqlStr(iLogSamCount)
                                            sSql += " ," & logOleDB.Val2SqlStr(sSamSum)
                                            sSql += " ," & logOleDB.Val2SqlStr(LoadTime)
                                            sSql += " ," & logOleDB.Val2SqlStr(fAvgData(iSensorDataPos - 1))
                                            sSql += " ," & logOleDB.Val2SqlStr(fMinData(iSensorDataPos - 1))
                                            sSql += " ," & logOleDB.Val2SqlStr(fMaxData(iSensorDataPos - 1))
                                            sSql += " ," & logOleDB.Val2SqlStr(bMinDateDB(iSensorDataPos - 1))
                                            sSql += " ," & logOleDB.Val2SqlStr(bMaxDateDB(iSensorDataPos - 1))
                                            sSql += " ," & logOleDB.Val2SqlStr(iLogDateNow)
                                            sSql += ")"
                                            logOleDB.ExecuteSql(sSql)
                                        End If
                                End Select
                            End If
                        Case "A0", "A1", "A2", "A3", "A4", "A5" 'イベントログ応答
                            If bAddLog = True Then '履歴が無ければ処理しない
                                ' A 30-character record is taken as a continuous data record. Any
                                ' other length is treated as an event record.
                                If recvChars.Length = 30 Then '連続データが出力されたと判断

                                    ' Four 5-character values follow at offsets 4, 9, 14 and 19,
                                    ' using the same OVER, FAIL and blank codes as the summary
                                    ' records.
                                    sTmp = recvChars.Substring(4, 5).Trim()
                                    If sTmp = "*****" Or sTmp = "" Then
                                        mSensorData(0) = -1
                                    Else
                                        If sTmp = "OVER" Then
                                            mSensorData(0) = -2
                                        ElseIf sTmp = "FAIL" Then
                                            mSensorData(0) = -3
                                        Else
                                            mSensorData(0) = CType(recvChars.Substring(4, 5).Trim(), Single)
                                        End If
                                    End If
                                    sTmp = recvChars.Substring(9, 5).Trim()
                                    If sTmp = "*****" Or sTmp = "" Then
                                        mSensorData(1) = -1
                                    Else
                                        If sTmp = "OVER" Then
                                            mSensorData(1) = -2
                                        ElseIf sTmp = "FAIL" Then
                                            mSensorData(1) = -3
                                        Else
                                            mSensorData(1) = CType(recvChars.Substring(9, 5).Trim(), Single)
                                        End If
                                    End If

                                    sTmp = recvChars.Substring(14, 5).Trim()

                                    If sTmp = "*****" Or sTmp = "" Then
                                        mSensorData(2) = -1
                                    Else
                                        If sTmp = "OVER" Then
                                            mSensorData(2) = -2
                                        ElseIf sTmp = "FAIL" Then
                                            mSensorData(2) = -3
                                        Else
                                            mSensorData(2) = CType(recvChars.Substring(14, 5).Trim(), Single)
                                        End If
                                    End If

                                    sTmp = recvChars.Substring(19, 5).Trim()

                                    If sTmp = "*****" Or sTmp = "" Then
                                        mSensorData(3) = -1
                                    Else
                                        If sTmp = "OVER" Then
                                            mSensorData(3) = -2
                                        ElseIf sTmp = "FAIL" Then
                                            mSensorData(3) = -3
                                        Else
                                            mSensorData(3) = CType(recvChars.Substring(19, 5).Trim(), Single)
                                        End If
                                    End If

                                    ' The two flag characters at offsets 24 and 25 are stored with
                                    ' every sensor's row for this interval.
                                    State1 = g_ClsStringHandler.OneZero2Bool(recvChars.Substring(24, 1))
                                    State2 = g_ClsStringHandler.OneZero2Bool(recvChars.Substring(25, 1))

                                    ' One T_LOG row is written per sensor that has a scale. All
                                    ' rows of one record share the same sample time.
                                    For iInsertCnt As Integer = 1 To m_SensorDataCount
                                        If fScaleData(iInsertCnt - 1) <> -1 Then
                                            sSql = "INSERT INTO T_LOG ("
                                            sSql += " ID, SERIAL_NO, SENSOR_NO, SAM_ID, SAMPLE_NO,"
                                            sSql += " SAM_DATE, VAL, STATE_EVENT, STATE_CAL"
                                            sSql += " ) VALUES ("
                                            sSql += " " & logOleDB.Val2SqlStr(id)
                                            sSql += " ," & logOleDB.Val2SqlStr(sSerialNo)
                                            sSql += " ," & logOleDB.Val2SqlStr(iInsertCnt)
                                            sSql += " ," & logOleDB.Val2SqlStr(sNowSamID)
                                            sSql += " ," & logOleDB.Val2SqlStr(iSample_No)
                                            ' The record's time is LoadTime plus interval times
                                            ' its position. With a 60 s interval, the first data
                                            ' record is at LoadTime + 60 s and the second at + 120
                                            ' s.
                                            sSql += " ," & logOleDB.Val2SqlStr(LoadTime.AddSeconds(iIntervalSec * iSamplingCount))
                                            sSql += " ," & logOleDB.Val2SqlStr(mSensorData(iInsertCnt - 1))
                                            sSql += " ," & logOleDB.Val2SqlStr(State1)
                                            sSql += " ," & logOleDB.Val2SqlStr(State2)
                                            sSql += ")"
                                            logOleDB.ExecuteSql(sSql)
                                        End If
                                        ' The number advances for every sensor slot, including
                                        ' skipped ones, so SAMPLE_NO has gaps where sensors are
                                        ' absent.
                                        iSample_No = iSample_No + 1
                                    Next

                                    iSamplingCount = iSamplingCount + 1
                                Else
                                    Select Case recvSubChars
                                        Case "A0", "A5"
                                            ' A0 and A5 events are not tied to a sensor, so they
                                            ' are stored with sensor number -1.
                                            iSensorDataPos = -1
                                        Case "A1"
                                            iSensorDataPos = 1
                                        Case "A2"
                                            iSensorDataPos = 2
                                        Case "A3"
                                            iSensorDataPos = 3
                                        Case "A4"
                                            iSensorDataPos = 4
                                    End Select

                                    ' The event time is counted from the last stored data interval
                                    ' plus a 4-character second offset. With a 60 s interval,
                                    ' iSamplingCount 3 and an offset of 15, it is LoadTime + 135
                                    ' s.
                                    EventDate = LoadTime.AddSeconds(iIntervalSec * (iSamplingCount - 1) + CType(recvChars.Substring(22, 4).Trim(), Integer))
                                    iEventID = CType(recvChars.Substring(4, 2).Trim(), Integer)

                                    ' Event ID 6 is stored as a calibration result in T_CALLOG
                                    ' instead of as an event.
                                    If iEventID = 6 Then 'キャリブレーション実行後のトレンドの変化
                                        Sensor1Data = CType(recvChars.Substring(12, 5).Trim(), Single)
                                        ' An after-value of FAIL is stored as -1, with JUDGE set
                                        ' to False. Otherwise JUDGE is True.
                                        If recvChars.Substring(17, 5).Trim() = "FAIL" Then
                                            Sensor2Data = -1
                                            bTmp = False
                                        Else
                                            Sensor2Data = CType(recvChars.Substring(17, 5).Trim(), Single)
                                            bTmp = True
                                        End If

                                        ' A calibration is stored only once per serial number,
                                        ' sensor and time. The date is written as a #yyyy-MM-dd
                                        ' HH:mm:ss# literal. This check and the insert use the
                                        ' SerialNo and SendNo members, not the sSerialNo parsed
                                        ' from the AB record.
                                        sSql = "SELECT COUNT(*) AS CALLOG_COUNT"
                                        sSql += " FROM T_CALLOG"
                                        sSql += " WHERE SERIAL_NO = " & logOleDB.Val2SqlStr(SerialNo)
                                        sSql += " AND SENSOR_NO = " & logOleDB.Val2SqlStr(iSensorDataPos)
                                        sSql += " AND CAL_DATE = #" & Format(EventDate, "s").Replace("T", " ") & "#"

                                        If logOleDB.SelectSqlScalar(sSql) = 0 Then
                                            sSql = "INSERT INTO T_CALLOG ("
                                            sSql += " ID, SERIAL_NO, SENSOR_NO, CAL_NO, CAL_DATE,"
                                            sSql += " BEFORE_CAL, AFTER_CAL, JUDGE, SEND_NO"
                                            sSql += " ) VALUES ("
                                            sSql += " " & logOleDB.Val2SqlStr(id)
                                            sSql += " ," & logOleDB.Val2SqlStr(SerialNo)
                                            sSql += " ," & logOleDB.Val2SqlStr(iSensorDataPos)
                                            sSql += " ," & logOleDB.Val2SqlStr(iCalNo)
                                            sSql += " ," & logOleDB.Val2SqlStr(EventDate)
                                            sSql += " ," & logOleDB.Val2SqlStr(Sensor1Data)
                                            sSql += " ," & logOleDB.Val2SqlStr(Sensor2Data)
                                            sSql += " ," & logOleDB.Val2SqlStr(bTmp)
                                            sSql += " ," & logOleDB.Val2SqlStr(SendNo)
                                            sSql += ")"

                                            logOleDB.ExecuteSql(sSql)
                                            ' CAL_NO advances only when a row is actually
                                            ' inserted, so skipped duplicates use up no number.
                                            iCalNo += 1
                                        End If
                                    Else
                                        sSql = "INSERT INTO T_EVENTLOG ("
                                        sSql += " ID, SERIAL_NO, SENSOR_NO, EVENT_NO, EVENT_DATE,"
                                        sSql += " EVENT_ID, TYPE, SAM_ID"
                                        sSql += " ) VALUES ("
                                        sSql += " " & logOleDB.Val2SqlStr(id)
                                        sSql += " ," & logOleDB.Val2SqlStr(sSerialNo)
                                        sSql += " ," & logOleDB.Val2SqlStr(iSensorDataPos)
                                        sSql += " ," & logOleDB.Val2SqlStr(iEventNo)
                                        sSql += " ," & logOleDB.Val2SqlStr(EventDate)
                                        sSql += " ," & logOleDB.Val2SqlStr(iEventID)
                                        ' Events from this read are always stored with TYPE 0 and
                                        ' linked to their sample through SAM_ID.
                                        sSql += " ,0"
                                        sSql += " ," & logOleDB.Val2SqlStr(sNowSamID)
                                        sSql += ")"
                                        logOleDB.ExecuteSql(sSql)
                                        iEventNo += 1
                                    End If

                                    ' Only changes against the previous event time are counted, so
                                    ' consecutive events with the same timestamp add one to
                                    ' SAM_COUNT. Because keepDateTime is reset to Now at AA, the
                                    ' first event of a sample always counts unless it falls
                                    ' exactly on Now.
                                    If EventDate <> keepDateTime Then
                                        iStaCount += 1
                                        keepDateTime = EventDate
                                    End If
                                End If
                            End If
                    End Select
                Loop
                ' An EOT as the last character of the reply marks the final frame. Its sample is
                ' closed the same way as at an AA record.
                If Right(resDat, 1) = Chr(&H4) Then
                    If sNowSamID <> "" And bAddLog = True Then
                        For iInsertCnt As Integer = 1 To m_SensorDataCount
                            If fScaleData(iInsertCnt - 1) <> -1 Then
                                sSql = "UPDATE T_LOG_HEAD SET "
                                sSql += " SAM_COUNT = " & iSamplingCount - 1 + iStaCount
                                sSql += " WHERE ID = " & logOleDB.Val2SqlStr(id)
                                sSql += " AND SERIAL_NO = " & logOleDB.Val2SqlStr(sSerialNo)
                                sSql += " AND SENSOR_NO = " & logOleDB.Val2SqlStr(iInsertCnt)
                                sSql += " AND SAM_ID = " & logOleDB.Val2SqlStr(sNowSamID)
                                logOleDB.ExecuteSql(sSql)
                            End If
                        Next
                    End If
                    ' The commit also runs when nothing was added, which closes the
                    ' sub-transaction that is still open.
                    logOleDB.CommitSubTrans()
                    Exit Do
                End If
                ' Any other frame is acknowledged, and the next request then fetches the following
                ' frame.
                subData = Chr(&H6)
            Loop

            Return 0

        Catch ex As Exception
            ' The error is logged, the current sub-transaction is undone, and -9 is returned.
            ' Samples already committed are kept.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            logOleDB.RollbackSubTrans()
            Return -9
        End Try
    End Function
End Class
