' Rebuilds the device list view from the database and from the devices attached to station address
' 1. It saves the selected serial numbers and clears the list, then runs one query. The query
' joins each device with the earliest calibration-log and test-log dates of its sensors and adds
' one item per returned row. It then adds a placeholder item for each assigned cradle that has no
' attached device. Attached devices on cradles not enabled in AssignedCradles get their valve
' closed, are logged and are removed from the station's device collection. It then refreshes
' status, sorts, restores the earlier selection and autosizes columns; errors are logged and shown
' in a message box.
Option Strict Off
Option Explicit On 
Imports CalibrationStation.General
Imports System.Data.OleDb

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " デバイスリスト表示 "
    '==========================================================================
    '　機能： デバイスリスト表示
    '　引数： なし
    '　戻値： なし
    '　備考：
    '==========================================================================
    Public Sub RefreshDeviceList_()
        Dim sMsg As String
        Dim obj As Windows.Forms.Form
        Dim bOxyAlarm As Boolean
        Dim bDeviceBusy As Boolean
        Dim bCommandEnable As Boolean
        Dim item As ListViewItem
        Dim cn As General.OleDbCon
        Dim arSelectedList As ArrayList
        Dim colcnt As Integer

        Dim nLenID As Integer
        Dim nLenSendNo As Integer
        Dim nLenModel As Integer
        Dim nLenSerialNo As Integer
        Dim nLenSno As Integer
        Dim nLenStation As Integer
        Dim nLenUser As Integer
        Dim nLenDate As Integer
        Dim nLenHcPattern As Integer
        Dim nLenAlPattern As Integer
        Dim nLenCalInterval As Integer
        Dim nLenSamInterval As Integer
        Dim nLenIdDisp As Integer
        Dim nLenCalLimitDisp As Integer
        Dim nLenCalLimitType As Integer
        Dim nLenLunchBreak As Integer
        Dim nLenAlarmSilence As Integer
        Dim nLenBeep As Integer
        Dim nLenLogOverwrite As Integer
        Dim nLenContrast As Integer
        Dim nLenBackLightTime As Integer
        Dim nLenLoadDate As Integer
        Dim nLenTestLimit As Integer
        Dim nLenCalLimit As Integer
        Dim nLenDestination As Integer
        Dim nLenAutoZero As Integer
        Dim nLenDemandZero As Integer
        Dim bgColor As Color

        Dim i As Integer
        Dim sCradleAddress As String
        Dim dr As OleDbDataReader
        Dim sCradleChannel As String
        Dim nCradleAddress As Integer
        Dim lvi As ListViewItem
        Dim sCalLimitType As String
        Dim cd As BaseDevice
        Dim index As Integer
        Dim sStatusStr As String
        Dim sModel As String
        Dim sHcPattern As String
        Dim sAlPattern As String
        Dim sOxyAlarm As String
        Dim sTestLimit As String
        Dim sCalLimit As String
        Dim nOxyAlarm As Integer
        Dim sDestination As String
        Dim nUserPasswd As Integer
        Dim nPasswd As Integer

        Try
            '選択されているデバイスの情報を保存
            arSelectedList = New ArrayList
            ' Selection is saved by the text of subitem 1, the serial number, because Items.Clear
            ' discards the items themselves. The same subitem is compared again after the rebuild
            ' to reselect rows.
            For i = 0 To lvwDevice.SelectedIndices.Count - 1
                arSelectedList.Add(lvwDevice.SelectedItems(i).SubItems(1).Text)
            Next

            ' Suppresses redrawing while the list is cleared and refilled; it is paired with
            ' EndUpdate near the end of the method.
            lvwDevice.BeginUpdate()
            lvwDevice.Items.Clear()

            ' Stays False unless some returned row has a non-null OXY_ALARM value; when it is
            ' still False at the end, the oxygen alarm column is hidden.
            bOxyAlarm = False

            cn = Nothing
            Try
                ' The Finally block below disconnects this connection even if the query or the row
                ' loop throws; the exception then reaches the outer Catch.
                cn = New General.OleDbCon(g_Setting.DataLocation, "DB_PASSWORD_PLACEHOLDER", 1000, 10)

                'デバイスリストの情報を取得するSELECT文を作成
                sMsg = "SELECT"
                ' The columns selected here are found again by name with GetOrdinal further down,
                ' so renaming or removing one here also means changing that lookup.
                sMsg += " QD.ID, QD.SEND_NO, QD.MODEL, QD.SERIAL_NO, QD.SNO,"
                sMsg += " QD.STATION, QD.USER, QD.DATE_TIME, QD.HC_PATTERN, QD.AL_PATTERN,"
                sMsg += " QD.CAL_INTERVAL, QD.SAM_INTERVAL, QD.ID_DISP, QD.CAL_LIMIT_DISP, QD.CAL_LIMIT_TYPE,"
                sMsg += " QD.LUNCH_BREAK, QD.ALARM_SILENCE, QD.BEEP, QD.LOG_OVERWRITE, QD.CONTRAST, QD.BACK_LIGHT_TIME,"
                sMsg += " QD.LOAD_DATE, QT.MIN_LAST_TEST_DATE,"
                sMsg += " QC.MIN_LAST_CAL_DATE, QD.OXY_ALARM,"
                sMsg += " QD.DESTINATION, QD.AUTOZERO, QD.DEMANDZERO, QD.USERPASSWD, QD.PASSWD"
                sMsg += " FROM"
                ' Q_DEVICE is inner-joined to Q_DEVICE2 on ID, so only devices present in both
                ' tables are listed. The nested parentheses group the joins two at a time, the
                ' form Access-style SQL needs for chaining several joins.
                sMsg += " ((Q_DEVICE AS QD"
                sMsg += " INNER JOIN Q_DEVICE2 AS QD2 "
                sMsg += " ON (QD.ID = QD2.ID))"
                sMsg += " LEFT JOIN"
                ' For each serial number, this takes the earliest LAST_CAL_DATE over the sensors
                ' that Q_SENSOR links to the device. The device's date therefore follows its least
                ' recently calibrated sensor. The LEFT JOIN keeps devices with no log rows, which
                ' then give NULL for MIN_LAST_CAL_DATE.
                sMsg += " (SELECT QC.SERIAL_NO AS SERIAL_NO, MIN(LAST_CAL_DATE) AS MIN_LAST_CAL_DATE FROM Q_CALLOG QC ,Q_SENSOR QS, Q_DEVICE2 QD WHERE QD.ID = QS.ID AND QS.SERIAL_NO = QC.SERIAL_NO AND QS.SENSOR_NO = QC.SENSOR_NO GROUP BY QC.SERIAL_NO) AS QC"
                sMsg += " ON QD.SERIAL_NO = QC.SERIAL_NO)"
                sMsg += " LEFT JOIN"
                ' Same pattern as the calibration subquery, but over Q_TESTLOG. It yields the
                ' earliest LAST_TEST_DATE per serial number, or NULL when the device has no test
                ' log rows.
                sMsg += " (SELECT QT.SERIAL_NO AS SERIAL_NO, MIN(LAST_TEST_DATE) AS MIN_LAST_TEST_DATE FROM Q_TESTLOG QT ,Q_SENSOR QS, Q_DEVICE2 QD WHERE QD.ID = QS.ID AND QS.SERIAL_NO = QT.SERIAL_NO AND QS.SENSOR_NO = QT.SENSOR_NO GROUP BY QT.SERIAL_NO) AS QT"
                sMsg += " ON QD.SERIAL_NO = QT.SERIAL_NO"

                ' With the checkbox set, the query is limited to serial numbers of devices
                ' currently in station 1's collection; otherwise every device row in the tables is
                ' listed.
                If chkConnectedDevice.Checked Then
                    sMsg += " WHERE"

                    '接続済みのデバイスについてSELECT文の条件文を作成
                    If g_Stations.ItemFromAddress(1).Devices.Count > 0 Then
                        '1件目だけ処理を抜けるためのフラグを設定
                        Dim bFirst As Boolean = True
                        For Each cd In g_Stations.ItemFromAddress(1).Devices
                            '2件め以降はOR句を追加
                            If bFirst Then
                                bFirst = False
                            Else
                                sMsg += " OR"
                            End If

                            ' Doubling apostrophes keeps a serial number that contains one inside
                            ' the SQL string literal. Conditions are joined with OR, so two
                            ' devices A and B give " WHERE QD.SERIAL_NO = 'A' OR QD.SERIAL_NO =
                            ' 'B'".
                            sMsg = sMsg + " QD.SERIAL_NO = '" + Replace(cd.SerialNo, "'", "''") + "'"
                        Next
                    Else
                        'デバイスが1件も無い場合は該当するSERIAL_NOが無い条件文を作成
                        sMsg += " QD.SERIAL_NO = 'DummyDummyDummy'"
                    End If

                End If

                ' This ordering only fixes the order in which rows are added; lvwDevice.Sort later
                ' reorders the items.
                sMsg += " ORDER BY QD.SERIAL_NO ASC"

                ' The reader stays open during the row loop and is closed after it, before the
                ' connection is disconnected in Finally.
                dr = cn.SelectSql(sMsg)

                'カラムのインデックスを取得
                nLenID = dr.GetOrdinal("ID")
                ' Ordinals are resolved once by alias so that each row is read by position.
                ' GetOrdinal throws if an alias is missing from the SELECT list, which sends
                ' control to the outer Catch.
                nLenSendNo = dr.GetOrdinal("SEND_NO")
                nLenModel = dr.GetOrdinal("MODEL")
                nLenSerialNo = dr.GetOrdinal("SERIAL_NO")
                nLenSno = dr.GetOrdinal("SNO")
                nLenStation = dr.GetOrdinal("STATION")
                nLenUser = dr.GetOrdinal("USER")
                nLenDate = dr.GetOrdinal("DATE_TIME")
                nOxyAlarm = dr.GetOrdinal("OXY_ALARM")
                nLenHcPattern = dr.GetOrdinal("HC_PATTERN")
                nLenAlPattern = dr.GetOrdinal("AL_PATTERN")
                nLenCalInterval = dr.GetOrdinal("CAL_INTERVAL")
                nLenSamInterval = dr.GetOrdinal("SAM_INTERVAL")
                nLenIdDisp = dr.GetOrdinal("ID_DISP")
                nLenCalLimitDisp = dr.GetOrdinal("CAL_LIMIT_DISP")
                nLenCalLimitType = dr.GetOrdinal("CAL_LIMIT_TYPE")
                nLenLunchBreak = dr.GetOrdinal("LUNCH_BREAK")
                nLenAlarmSilence = dr.GetOrdinal("ALARM_SILENCE")
                nLenBeep = dr.GetOrdinal("BEEP")
                nLenLogOverwrite = dr.GetOrdinal("LOG_OVERWRITE")
                nLenContrast = dr.GetOrdinal("CONTRAST")
                nLenBackLightTime = dr.GetOrdinal("BACK_LIGHT_TIME")
                nLenLoadDate = dr.GetOrdinal("LOAD_DATE")
                nLenTestLimit = dr.GetOrdinal("MIN_LAST_TEST_DATE")
                nLenCalLimit = dr.GetOrdinal("MIN_LAST_CAL_DATE")
                nLenDestination = dr.GetOrdinal("DESTINATION")
                nLenAutoZero = dr.GetOrdinal("AUTOZERO")
                nLenDemandZero = dr.GetOrdinal("DEMANDZERO")
                nUserPasswd = dr.GetOrdinal("USERPASSWD")
                nPasswd = dr.GetOrdinal("PASSWD")

                ' These values carry across rows. sCradleChannel collects "address," for every
                ' attached device on an assigned cradle and is used after the loop to skip
                ' placeholder rows for cradles that are in use.
                sCalLimitType = ""
                lvi = Nothing
                sCradleChannel = ""
                sStatusStr = ""

                'データリーダーの読み込み
                Do While dr.Read()
                    '接続済みデバイス
                    cd = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(CStr(dr.GetValue(nLenSerialNo)))
                    ' The row's serial number is looked up among the attached devices. Nothing
                    ' means the device is known only from the database, and it is shown with the
                    ' address "N".
                    If Not cd Is Nothing Then
                        '設定ファイルで指定されたチャネル
                        If Mid(g_Setting.AssignedCradles, cd.CradleChannel, 1) = "1" Then
                            ' Mid is 1-based, so CradleChannel n checks the nth character of
                            ' AssignedCradles, while the displayed address is n - 1. With "1101",
                            ' channel 2 reads "1" and gets address "1"; channel 3 reads "0" and
                            ' takes the removal branch.
                            sCradleAddress = CStr(cd.CradleChannel - 1)
                            sStatusStr = GetStatusStr(cd.Status)
                            sCradleChannel = sCradleChannel + sCradleAddress + ","
                        Else
                            '設定ファイルで指定されていないバルブ
                            index = g_Stations.ItemFromAddress(1).Devices.GetIndexByCradleChannel(cd.CradleChannel)

                            'バルブを必ず閉じる
                            nCradleAddress = g_Stations.ItemFromAddress(1).ValvePumpWrite(cd.CradleChannel, 0)
                            ' A non-zero return from the valve write is logged with Message573 and
                            ' the 0-based address. The device is still removed either way.
                            If nCradleAddress <> 0 Then
                                sMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), CStr(cd.CradleChannel - 1), "", "")
                                WriteLogList(1, sMsg)
                            End If

                            ' Message094 is logged for each device dropped because its cradle is
                            ' not assigned.
                            sMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message094"), CStr(cd.CradleChannel - 1), "", "")
                            WriteLogList(1, sMsg)

                            ' The index was fetched before the valve write. Removing the device
                            ' means later refreshes treat this serial number as not attached.
                            g_Stations.ItemFromAddress(1).Devices.Remove(index)

                            ' Clearing cd makes the rest of this row take the unattached path: the
                            ' icon without an address, no busy check, and "[N]" as its text.
                            cd = Nothing
                            sCradleAddress = "N"
                        End If
                    Else
                        sCradleAddress = "N"
                    End If

                    'モデル
                    sModel = CStr(dr.GetValue(nLenModel))
                    ' The image index depends on the model and, for attached devices, on the
                    ' cradle status read with the 0-based address. Unattached rows get an empty
                    ' text and the model's base image.
                    If sModel = "GX-2001" Then
                        '接続済みデバイス
                        If Not cd Is Nothing Then
                            ' CInt on the address is only reached when cd is not Nothing, and cd
                            ' is cleared whenever the address is set to "N", so the string is
                            ' always numeric here.
                            If g_Stations.ItemFromAddress(1).CradleStatus(CInt(sCradleAddress)) = BaseStation.EnumStatus.STS_ERROR Then
                                lvi = New ListViewItem(sCradleAddress, 5)
                            ElseIf g_Stations.ItemFromAddress(1).CradleStatus(CInt(sCradleAddress)) = BaseStation.EnumStatus.STS_FAILURE Then
                                lvi = New ListViewItem(sCradleAddress, 8)
                            Else
                                lvi = New ListViewItem(sCradleAddress, 1)
                            End If
                        Else
                            lvi = New ListViewItem("", 0)
                        End If

                    ElseIf sModel = "GX-2003" Then
                        '接続済みデバイス
                        If Not cd Is Nothing Then
                            If g_Stations.ItemFromAddress(1).CradleStatus(CInt(sCradleAddress)) = BaseStation.EnumStatus.STS_ERROR Then
                                lvi = New ListViewItem(sCradleAddress, 6)
                            ElseIf g_Stations.ItemFromAddress(1).CradleStatus(CInt(sCradleAddress)) = BaseStation.EnumStatus.STS_FAILURE Then
                                lvi = New ListViewItem(sCradleAddress, 9)
                            Else
                                lvi = New ListViewItem(sCradleAddress, 3)
                            End If
                        Else
                            lvi = New ListViewItem("", 2)
                        End If

                    ElseIf sModel = "GX-2009" Then
                        '接続済みデバイス
                        If Not cd Is Nothing Then
                            If g_Stations.ItemFromAddress(1).CradleStatus(CInt(sCradleAddress)) = BaseStation.EnumStatus.STS_ERROR Then
                                lvi = New ListViewItem(sCradleAddress, 13)
                            ElseIf g_Stations.ItemFromAddress(1).CradleStatus(CInt(sCradleAddress)) = BaseStation.EnumStatus.STS_FAILURE Then
                                lvi = New ListViewItem(sCradleAddress, 12)
                            Else
                                lvi = New ListViewItem(sCradleAddress, 11)
                            End If
                        Else
                            lvi = New ListViewItem("", 10)
                        End If
                    End If

                    If Not dr.IsDBNull(nLenTestLimit) Then
                        ' Uses the earliest test date plus BumpTestInterval days, or the earliest
                        ' calibration date when there is no test date. For example, day 10 with an
                        ' interval of 30 gives day 40, formatted "G". AddDays on the Object from
                        ' GetValue is late-bound, which Option Strict Off permits.
                        sCalLimit = Format(dr.GetValue(nLenTestLimit).AddDays(g_Setting.BumpTestInterval), "G")
                    ElseIf Not dr.IsDBNull(nLenCalLimit) Then 'bump testのデータがNULLならば、cal testのデータから算出
                        sCalLimit = Format(dr.GetValue(nLenCalLimit).AddDays(g_Setting.BumpTestInterval), "G")
                    Else
                        sCalLimit = ""
                    End If

                    bgColor = Color.White
                    If Not dr.IsDBNull(nLenCalLimit) Then
                        ' Uses the earliest calibration date plus that device's own CAL_INTERVAL
                        ' in days. This value drives the orange and red background rules below;
                        ' with no calibration log it stays empty and no color is applied.
                        sTestLimit = Format(dr.GetValue(nLenCalLimit).AddDays(dr.GetValue(nLenCalInterval)), "G")
                    Else
                        sTestLimit = ""

                    End If

                    If Not dr.IsDBNull(nOxyAlarm) Then
                        ' A value of 1 gives "L-LL" and any other non-null value gives "L-H". Any
                        ' non-null value also keeps the oxygen alarm column visible.
                        If dr.GetValue(nOxyAlarm) = 1 Then
                            sOxyAlarm = "L-LL"
                        Else
                            sOxyAlarm = "L-H"
                        End If
                        bOxyAlarm = True
                    Else
                        sOxyAlarm = "-"
                    End If

                    If Not dr.IsDBNull(nLenHcPattern) Then
                        ' HC_PATTERN 0 to 2 map to localized strings, other numbers show "-", and
                        ' NULL shows an empty string, so an unknown value can be told apart from a
                        ' missing one.
                        Select Case CInt(dr.GetValue(nLenHcPattern))
                            Case 0
                                sHcPattern = g_ClsAppMessage.GetMessage("String201")

                            Case 1
                                sHcPattern = g_ClsAppMessage.GetMessage("String202")

                            Case 2
                                sHcPattern = g_ClsAppMessage.GetMessage("String203")

                            Case Else
                                sHcPattern = "-"
                        End Select
                    Else
                        sHcPattern = ""
                    End If

                    If Not dr.IsDBNull(nLenAlPattern) Then
                        ' CBool turns any non-zero value into True before it is converted to the
                        ' On/Off text.
                        sAlPattern = g_ClsStringHandler.Bool2OnOff(CBool(dr.GetValue(nLenAlPattern)))
                    Else
                        sAlPattern = ""
                    End If

                    If Not dr.IsDBNull(nLenCalLimitType) Then
                        ' CAL_LIMIT_TYPE values 0 to 2 map to localized strings, and NULL gives an
                        ' empty string.
                        Select Case CInt(dr.GetValue(nLenCalLimitType))
                            Case 0
                                sCalLimitType = g_ClsAppMessage.GetMessage("String221")
                            Case 1
                                sCalLimitType = g_ClsAppMessage.GetMessage("String222")
                            Case 2
                                sCalLimitType = g_ClsAppMessage.GetMessage("String223")
                        End Select
                    Else
                        sCalLimitType = ""
                    End If

                    '接続済みデバイス
                    If Not cd Is Nothing Then
                        If cd.Status = BaseDevice.EnumStatus.BumpStandby Or _
                            cd.Status = BaseDevice.EnumStatus.Bump Or _
                            cd.Status = BaseDevice.EnumStatus.CalibrationStandby Or _
                            cd.Status = BaseDevice.EnumStatus.Calibration Then
                            bDeviceBusy = True
                        End If
                    End If


#Region "ListViewにデバイス情報表示"
                    With lvi
                        If sCradleAddress <> "N" Then
                            ' The first column shows the bracketed address with the status text,
                            ' or "[N]", followed by the serial number on a new line.
                            .Text = "[" & sCradleAddress & "] " & sStatusStr & vbNewLine & dr.GetValue(nLenSerialNo)
                        Else
                            .Text = "[N]" & vbNewLine & dr.GetValue(nLenSerialNo)
                        End If
                        ' Subitem 1 must stay the serial number, because the selection restore at
                        ' the end of this method matches on SubItems(1).
                        .SubItems.Add(dr.GetValue(nLenSerialNo))
                        .SubItems.Add(sCradleAddress)
                        .SubItems.Add("")
                        .SubItems.Add(dr.GetValue(nLenModel))
                        .SubItems.Add(dr.GetValue(nLenStation))
                        .SubItems.Add(dr.GetValue(nLenUser))
                        .SubItems.Add(Format(dr.GetValue(nLenDate), "G"))
                        .SubItems.Add(sCalLimit)
                        .SubItems.Add(sTestLimit)

                        ' Each of the three model branches here adds three subitems, and each
                        ' branch below adds thirteen. This keeps the load date, ID and send number
                        ' in the same columns for every model.
                        If dr.GetValue(nLenModel) = "GX-2003" Then
                            .SubItems.Add(sOxyAlarm)
                            .SubItems.Add(sHcPattern)
                            .SubItems.Add(sAlPattern)
                        ElseIf dr.GetValue(nLenModel) = "GX-2009" Then
                            .SubItems.Add(sOxyAlarm)
                            .SubItems.Add("-")
                            .SubItems.Add(sAlPattern)
                        ElseIf dr.GetValue(nLenModel) = "GX-2001" Then
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                        End If
                        .SubItems.Add(g_ClsStringHandler.DBNull2NullStr(dr.GetValue(nLenCalInterval)))
                        .SubItems.Add(g_ClsStringHandler.DBNull2NullStr(dr.GetValue(nLenSamInterval)))
                        If dr.GetValue(nLenModel) = "GX-2003" Then
                            .SubItems.Add(g_ClsStringHandler.Bool2OnOff(CBool(dr.GetValue(nLenIdDisp))))
                            .SubItems.Add(g_ClsStringHandler.Bool2OnOff(CBool(dr.GetValue(nLenCalLimitDisp))))
                            .SubItems.Add(sCalLimitType)
                            .SubItems.Add(g_ClsStringHandler.Bool2OnOff(CBool(dr.GetValue(nLenLunchBreak))))

                            .SubItems.Add(g_ClsStringHandler.Bool2OnOff(CBool(dr.GetValue(nLenAlarmSilence))))
                            .SubItems.Add(g_ClsStringHandler.Bool2OnOff(CBool(dr.GetValue(nLenBeep))))
                            .SubItems.Add(g_ClsStringHandler.Bool2OnOff(CBool(dr.GetValue(nLenLogOverwrite))))
                            .SubItems.Add(g_ClsStringHandler.DBNull2NullStr(dr.GetValue(nLenContrast)))
                            .SubItems.Add(g_ClsStringHandler.DBNull2NullStr(dr.GetValue(nLenBackLightTime)))
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                        ElseIf dr.GetValue(nLenModel) = "GX-2009" Then
                            .SubItems.Add("-")
                            .SubItems.Add(g_ClsStringHandler.Bool2OnOff(CBool(dr.GetValue(nLenCalLimitDisp))))
                            .SubItems.Add(sCalLimitType)
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add(g_ClsStringHandler.Bool2OnOff(CBool(dr.GetValue(nLenLogOverwrite))))
                            .SubItems.Add("-")
                            .SubItems.Add(g_ClsStringHandler.DBNull2NullStr(dr.GetValue(nLenBackLightTime)))
                            ' DESTINATION 0 selects String226 and any other value selects
                            ' String227.
                            If dr.GetValue(nLenDestination) = 0 Then
                                sDestination = g_ClsAppMessage.GetMessage("String226")
                            Else
                                sDestination = g_ClsAppMessage.GetMessage("String227")
                            End If
                            .SubItems.Add(sDestination)
                            .SubItems.Add(g_ClsStringHandler.Bool2OnOff(CBool(dr.GetValue(nLenAutoZero))))
                            .SubItems.Add(g_ClsStringHandler.Bool2OnOff(CBool(dr.GetValue(nLenDemandZero))))
                            .SubItems.Add(g_ClsStringHandler.Bool2OnOff(CBool(dr.GetValue(nUserPasswd))))
                        ElseIf dr.GetValue(nLenModel) = "GX-2001" Then
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                            .SubItems.Add("-")
                        End If

                        ' The last three subitems are the load date in general format, the ID and
                        ' the send number.
                        .SubItems.Add(Format(dr.GetValue(nLenLoadDate), "G"))
                        .SubItems.Add(dr.GetValue(nLenID))
                        .SubItems.Add(dr.GetValue(nLenSendNo))

                        ' A row turns orange from ReCalibrationNotice days before the limit and
                        ' red once the limit has passed; the red check runs second and wins. With
                        ' the limit on day 100 and a notice of 7: day 95 is orange, day 101 is
                        ' red, day 90 is unchanged. CDate parses the "G" text back with the
                        ' current culture.
                        If sTestLimit <> "" Then
                            If Now > CDate(sTestLimit).AddDays(-g_Setting.ReCalibrationNotice) Then
                                '（校正期限-校正の再通知日数(日)）から校正期限を超過するまで「オレンジ色」
                                lvi.BackColor = System.Drawing.Color.Orange
                            End If
                            If Now > CDate(sTestLimit) Then
                                '校正期限を過ぎた機器の背景を「赤色」
                                lvi.BackColor = System.Drawing.Color.Red
                            End If
                        End If
                    End With
#End Region

                    ' The item is added only after all its subitems and its color are set.
                    lvwDevice.Items.Add(lvi)
                Loop

                ' Closing the reader here frees the connection before the cradle loop and before
                ' Disconnect in Finally.
                dr.Close()

                '未接続クレードル
                For i = 1 To g_Stations.ItemFromAddress(1).CradleCount
                    '設定ファイルで指定されたチャネル
                    If Mid(g_Setting.AssignedCradles, i, 1) = "1" Then
                        ' For each assigned cradle i (1-based), a placeholder is added when its
                        ' 0-based address was not collected in sCradleChannel. Its image depends
                        ' only on whether the cradle status is STS_ERROR.
                        If InStr(sCradleChannel, CStr(i - 1)) = 0 Then
                            If g_Stations.ItemFromAddress(1).CradleStatus(i - 1) = BaseStation.EnumStatus.STS_ERROR Then
                                lvi = New ListViewItem("", 7)
                            Else
                                lvi = New ListViewItem("", 4)
                            End If

                            '未接続クレードル
                            With lvi
                                ' Placeholder rows put the address in subitem 2 and "CRADLE" in
                                ' the model column. Every other subitem is "-", including the
                                ' serial number.
                                .Text = "[" + CStr(i - 1) + "]"
                                .SubItems.Add("-")
                                .SubItems.Add(CStr(i - 1))
                                .SubItems.Add("-")
                                .SubItems.Add("CRADLE")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                                .SubItems.Add("-")
                            End With

                            lvwDevice.Items.Add(lvi)
                        End If
                    End If
                Next i

            Finally
                ' Runs whether or not the query or the loops threw, so the connection is released
                ' before any error is reported.
                If Not cn Is Nothing Then
                    cn.Disconnect()
                    cn = Nothing
                End If
            End Try

            'デバイスリストのステータス表示を更新
            RefreshDeviceListStatus()

            'チャンネル順にソート
            lvwDevice.Sort()

            ' CommandEnable(-1) is called only when one of the solenoid, cylinder, config or
            ' status forms is among the owned forms.
            bCommandEnable = False

            For Each obj In OwnedForms
                If TypeOf obj Is frmSolenoid _
                    Or TypeOf obj Is frmCylinder _
                    Or TypeOf obj Is frmConfig _
                    Or TypeOf obj Is frmStatus Then
                    bCommandEnable = True
                End If
            Next obj

            'コマンドボタンの使用、不使用を設定
            If bCommandEnable Then CommandEnable(-1)

            '更新前に選択されていたデバイスを再選択
            For Each item In lvwDevice.Items
                ' For each item, the saved serial numbers are scanned and the item is selected on
                ' the first match; Exit For stops the scan for that item only.
                For i = 1 To arSelectedList.Count
                    '選択されていたデバイスが見つかった
                    If arSelectedList(i - 1) = item.SubItems(1).Text Then
                        '選択済みにする
                        item.Selected = True
                        Exit For
                    End If
                Next i
            Next

            arSelectedList = Nothing

            'カラム幅の自動調整
            lvwDevice.Columns(0).Width = 0

            ' Column 0 is set to width 0, and the others use -2, which asks the list view to
            ' autosize each column.
            For colcnt = 1 To lvwDevice.Columns.Count - 1
                lvwDevice.Columns(colcnt).Width = -2
            Next

            If bOxyAlarm = False Then
                ' This runs after the autosizing, so the oxygen alarm column's zero width is not
                ' overwritten.
                lvwDevice.Columns(chdOxyAlarm.Index).Width = 0
            End If

            ' Ends the update started before Items.Clear; the list redraws once with all rows.
            lvwDevice.EndUpdate()
            lvwDevice.Refresh()

            Cursor.Current = Cursors.Default

        Catch ex As Exception
            ' The message and stack trace go to the application log, and the user sees only the
            ' generic Message000 text.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + vbNewLine + ex.StackTrace)
            sMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(sMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
