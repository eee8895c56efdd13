' Exports the devices selected in the device list to an MDB file or to a set of CSV files,
' together with their sensor, calibration, test, sampling and event rows, and can remove the
' exported devices afterwards. The export button checks the selection and the target file, stores
' the file name in m_fileName, shows a waiting form and enables tmrWait. The tick handler then
' does the work, with m_import choosing between the import and export paths, and always closes the
' waiting form. DataReaderToOleDbWithNewID copies reader rows into another database, renumbering
' IDs and skipping log rows that already exist there.
Imports CalibrationStation.General
Imports System.IO

Partial Public Class frmConfig
	Inherits System.Windows.Forms.Form

#Region "Member Variable"
#End Region

#Region "GUI->System"
#Region "btnExport_Click"

	''' <summary>
	''' エクスポートボタンが押下された時の処理です.
	''' </summary>
	''' <remarks>
	''' </remarks>
	Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
		Try
			Dim message As String
			' With nothing selected, Message044 is shown and the method stops before any file
			' dialog opens.
			If(Me.lvwDevice.SelectedItems.Count=0) Then
				message = CalibrationStation.g_ClsAppMessage.GetMessage("Message044")
				MessageBox.Show(message,Application.ProductName,MessageBoxButtons.OK,MessageBoxIcon.Error)
				Return
			End If
			' When removal is requested, each selected serial number is looked up in the devices
			' of the station at address 1. If any one is found (index other than -1), the whole
			' export is refused with Message053.
			If(Me.chkRemove.Checked = True) Then
				For Each item As ListViewItem In Me.lvwDevice.SelectedItems
					If(CalibrationStation.g_Stations.ItemFromAddress(1).Devices.GetIndexBySerialNo(item.Text) <> -1) Then
						message = CalibrationStation.g_ClsAppMessage.GetMessage("Message053")
						MessageBox.Show(message,Application.ProductName,MessageBoxButtons.OK,MessageBoxIcon.Error)
						Return
					End If
				Next
			End If
			' If neither radio button is checked, exportFmt stays empty, no Case below matches,
			' and the dialog opens without a filter.
			Dim exportFmt As String = ""
			If Me.rboMDB.Checked Then
				exportFmt = "MDB"
			ElseIf Me.rboCSV.Checked Then
				exportFmt = "CSV"
			End If
			Dim sFileDialog As New SaveFileDialog
			sFileDialog.FileName = ""
			Select Case exportFmt
				Case "MDB"
					' Only MDB asks before overwriting. The CSV path never writes the chosen name
					' itself but derived names such as name_DEVICE, and it overwrites those with
					' FileMode.Create.
					sFileDialog.OverwritePrompt = True
					sFileDialog.Filter = "Data files (*.mdb)|*.mdb"
				Case "CSV"
					sFileDialog.OverwritePrompt = False
					sFileDialog.Filter = "CSV files (*.csv)|*.csv"
			End Select
			If sFileDialog.ShowDialog() = DialogResult.Cancel Then
				Return
			End If

			' Kept in a field because tmrWait_Tick, not this handler, reads it to do the export.
			m_fileName = sFileDialog.FileName

			''　ファイル選択ダイアログでDBファイルを選択した時は、中止メッセージを表示
			If m_fileName = g_Setting.DataLocation Then
				message = CalibrationStation.g_ClsAppMessage.GetMessage("Message099")
				MessageBox.Show(message,Application.ProductName,MessageBoxButtons.OK,MessageBoxIcon.Error)
				Return
			End If

			' The waiting form is owned by this form so it stays above it. m_import False selects
			' the export branch, and enabling the timer moves the work into tmrWait_Tick.
			Cursor.Current = Cursors.WaitCursor
			m_fmWaiting = New frmWaiting
			Me.AddOwnedForm(m_fmWaiting)
			m_fmWaiting.Show()
			m_import = False
			Me.tmrWait.Enabled = True
		Catch ex As Exception
			' Any failure is logged with its stack trace, and the user sees only the generic
			' Message000.
			g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
			Dim message As String = CalibrationStation.g_ClsAppMessage.GetMessage("Message000")
			MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return				'　異常終了
		End Try
	End Sub
#End Region

#Region "tmrWait_Tick"
	Private Sub tmrWait_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrWait.Tick
		Try
			' The timer is switched off first so that one button press leads to exactly one run of
			' the work.
			Me.tmrWait.Enabled = False
			If (m_import) Then
				' A nonzero result aborts without refreshing. Only -1 shows Message054; any other
				' nonzero value returns silently, and Finally still closes the waiting form.
				Dim ret As Integer = ImportDataFromMDB(m_fileName)
				If(ret<>0) Then
					If(ret=-1) Then
						Dim message As String = CalibrationStation.g_ClsAppMessage.GetMessage("Message054")
						MessageBox.Show(message,Application.ProductName,MessageBoxButtons.OK,MessageBoxIcon.Error)
					End If
					Return
				End If
				' After a successful import, both this form's list and the main form's device list
				' are rebuilt.
				Me.RefreshDeviceListForExport()
				CalibrationStation.g_MainForm.RefreshDeviceList()
				Dim message2 As String = CalibrationStation.g_ClsAppMessage.GetMessage("Message046")
				MessageBox.Show(message2,Application.ProductName,MessageBoxButtons.OK,MessageBoxIcon.Information)
			Else
				Dim serialNoStr As String = ""
				Dim deliminator As String = ""
				' Builds the quoted list used in the IN (...) clauses, doubling single quotes. For
				' example, items A1 and B'2 give 'A1','B''2'.
				For Each item As ListViewItem In Me.lvwDevice.SelectedItems
					serialNoStr = serialNoStr & deliminator & "'" & item.Text.Replace("'", "''") & "'"
					deliminator = ","
				Next
				' The format is read again from the radio buttons at tick time, not carried over
				' from the button handler.
				Dim exportFmt As String = ""
				If Me.rboMDB.Checked Then
					exportFmt = "MDB"
				ElseIf Me.rboCSV.Checked Then
					exportFmt = "CSV"
				End If
				Select Case exportFmt
					Case "MDB"
						ExportDataToMDB(serialNoStr, m_fileName)
						' Removal is done only on the MDB path. After removing the devices, both
						' lists are refreshed and the data file at g_Setting.DataLocation is
						' compacted.
						If(Me.chkRemove.Checked) Then
							RemoveDevice(serialNoStr)
							Me.RefreshDeviceListForExport()
							CalibrationStation.g_MainForm.RefreshDeviceList()
							'MDBの圧縮
							CalibrationStation.g_ClsOther.CompactMDB(g_Setting.DataLocation,"<DB_PASSWORD>")
						End If
					Case "CSV"
						ExportDataToCSV(serialNoStr, m_fileName)
				End Select
				Dim message As String = CalibrationStation.g_ClsAppMessage.GetMessage("Message047")
				MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
			End If
		Catch ex As Exception
			g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
			Dim message As String = CalibrationStation.g_ClsAppMessage.GetMessage("Message000")
			MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
		Finally
			' Runs on success, failure and early Return alike, so the waiting form created by the
			' button handler is always removed and disposed.
			Me.RemoveOwnedForm(m_fmWaiting)
			m_fmWaiting.Close()
			m_fmWaiting.Dispose()
			m_fmWaiting = Nothing
		End Try
	End Sub
#End Region

#Region "rboCSV_CheckedChanged"
	Private Sub rboCSV_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rboCSV.CheckedChanged
		' sender is typed Object, so Checked is resolved late-bound. Choosing CSV clears and
		' disables the removal option, because only the MDB path removes devices.
		If(sender.Checked=True) Then
			Me.chkRemove.Checked = False
			Me.chkRemove.Enabled = False
		End If
	End Sub
#End Region

#Region "rboMDB_CheckedChanged"
	Private Sub rboMDB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rboMDB.CheckedChanged
		' Choosing MDB re-enables the removal checkbox but leaves it unchecked.
		If(sender.Checked=True) Then
			Me.chkRemove.Enabled = True
		End If
	End Sub
#End Region
#End Region

#Region "Private Method"
#Region "ExportDataToCSV"

	''' <summary>
	''' 選択したデバイスをCSVファイルにエクスポートします.
	''' </summary>
	''' <param name="serialNoStr">エクスポートするデバイスのシリアル番号</param>
	''' <param name="fileName">ファイル名称</param>
	''' <remarks>
	''' </remarks>
	Private Sub ExportDataToCSV(ByVal serialNoStr As String,ByVal fileName As String)
		' Runs seven queries against the data file, each filtered by SERIAL_NO IN (serialNoStr),
		' and writes each result to its own CSV file. Each file name is made from the chosen
		' name's main part and extension with a table suffix in between. Exceptions propagate to
		' the caller. The connection is disconnected in Finally either way.
		Dim oleDb As OleDbCon = Nothing
		Try
			oleDb = New OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)

			Dim exportFileName As String
			Dim datReader As System.Data.OleDb.OleDbDataReader
			Dim sqlstr As String
			''　デバイステーブルの読込み
			sqlstr = "SELECT"
			sqlstr = sqlstr & " TD.ID, TD.SEND_NO, TD.MODEL, TD.SERIAL_NO, TD.SNO,"
			sqlstr = sqlstr & " TD.STATION, TD.USER, TD.DATE_TIME, TD.HC_PATTERN, TD.AL_PATTERN,"
			sqlstr = sqlstr & " TD.CAL_INTERVAL, TD.SAM_INTERVAL, TD.ID_DISP, TD.CAL_LIMIT_DISP, TD.CAL_LIMIT_TYPE,"
			sqlstr = sqlstr & " TD.LUNCH_BREAK, TD.ALARM_SILENCE, TD.BEEP, TD.LOG_OVERWRITE, TD.CONTRAST, TD.BACK_LIGHT_TIME,"
			sqlstr = sqlstr & " TD.FLOW_VOLUME, TD.ROM_NO, TD.SUM, TD.LOAD_DATE, TD.MEMO, TD.OPERATOR,"
			sqlstr = sqlstr & " TD.CRADLE, TD.CRADLE_ROM_NO, TD.CRADLE_SUM, TD.OXY_ALARM,"
			sqlstr = sqlstr & " TD.DESTINATION, TD.AUTOZERO, TD.DEMANDZERO, TD.USERPASSWD, TD.PASSWD"
			sqlstr = sqlstr & " FROM"
			sqlstr = sqlstr & " T_DEVICE AS TD"
			sqlstr = sqlstr & " WHERE"
			' serialNoStr must already be the quoted, comma-separated list built in tmrWait_Tick;
			' it is inserted into the SQL verbatim.
			sqlstr = sqlstr & " TD.SERIAL_NO IN (" & serialNoStr & ")"
			sqlstr = sqlstr & " ORDER BY TD.ID, TD.SEND_NO"
			' datReader is reused for each query. DataReaderToCSV closes each reader before the
			' next query opens another.
			datReader = oleDb.SelectSql(sqlstr)
			exportFileName =  g_ClsStringHandler.GetMainFileName(fileName) & "_DEVICE" & "." & g_ClsStringHandler.GetFileExtension(fileName)
			DataReaderToCSV(datReader, exportFileName)

			''　センサーテーブルの読込み
			sqlstr = "SELECT"
			sqlstr = sqlstr & " TS.ID, TS.SEND_NO, TS.SERIAL_NO, TS.SENSOR_NO, MS.SENSOR,"
			sqlstr = sqlstr & " MS.UNIT, TS.ENABLE, TS.ALARM1, TS.ALARM2, TS.TWA,"
			sqlstr = sqlstr & " TS.STEL, TS.CONCENTRATION, TS.CAL_ZERO_VAL, TS.CAL_FACTOR_VAL, TS.ZERO_CHASE"
			sqlstr = sqlstr & " FROM"
			' The LEFT JOIN keeps sensor rows that have no M_SENSOR match; their SENSOR and UNIT
			' come back null and are written as empty quoted fields.
			sqlstr = sqlstr & " T_SENSOR AS TS LEFT JOIN M_SENSOR AS MS ON TS.SENSOR_ID = MS.ID"
			sqlstr = sqlstr & " WHERE"
			sqlstr = sqlstr & " TS.SERIAL_NO IN (" & serialNoStr & ")"
			sqlstr = sqlstr & " ORDER BY TS.ID, TS.SEND_NO, TS.SENSOR_NO"
			datReader = oleDb.SelectSql(sqlstr)
			exportFileName =  g_ClsStringHandler.GetMainFileName(fileName) & "_SENSOR" & "." & g_ClsStringHandler.GetFileExtension(fileName)
			DataReaderToCSV(datReader, exportFileName)

			''　校正ログテーブルの読込み
			sqlstr = "SELECT"
			sqlstr = sqlstr & " TC.ID, TC.SERIAL_NO, TC.SENSOR_NO, TC.CAL_NO, TC.CAL_DATE,"
			sqlstr = sqlstr & " TC.BEFORE_CAL, TC.AFTER_CAL, TC.JUDGE, TC.SEND_NO"
			sqlstr = sqlstr & " FROM"
			sqlstr = sqlstr & " T_CALLOG AS TC"
			sqlstr = sqlstr & " WHERE"
			sqlstr = sqlstr & " TC.SERIAL_NO IN (" & serialNoStr & ")"
			sqlstr = sqlstr & " ORDER BY TC.ID, TC.SENSOR_NO"
			datReader = oleDb.SelectSql(sqlstr)
			exportFileName =  g_ClsStringHandler.GetMainFileName(fileName) & "_CALLOG" & "." & g_ClsStringHandler.GetFileExtension(fileName)
			DataReaderToCSV(datReader, exportFileName)

			''　チェックログテーブルの読込み
			sqlstr = "SELECT"
			sqlstr = sqlstr & " TT.ID, TT.SERIAL_NO, TT.SENSOR_NO, TT.TEST_NO, TT.TEST_DATE,"
			sqlstr = sqlstr & " TT.TEST_RESULT, TT.CONCENTRATION, TT.JUDGE, TT.SEND_NO, TT.THRESHOLD, TT.OPEN_TIME"
			sqlstr = sqlstr & " FROM"
			sqlstr = sqlstr & " T_TESTLOG AS TT"
			sqlstr = sqlstr & " WHERE"
			sqlstr = sqlstr & " TT.SERIAL_NO IN (" & serialNoStr & ")"
			sqlstr = sqlstr & " ORDER BY TT.ID, TT.SENSOR_NO"
			datReader = oleDb.SelectSql(sqlstr)
			exportFileName =  g_ClsStringHandler.GetMainFileName(fileName) & "_TESTLOG" & "." & g_ClsStringHandler.GetFileExtension(fileName)
			DataReaderToCSV(datReader, exportFileName)

			''　サンプリングデータヘッダーを読込み
			sqlstr = "SELECT"
			sqlstr = sqlstr & " TH.ID, TH.SERIAL_NO, TH.SENSOR_NO, TH.SAM_ID, TH.SCALE,"
			sqlstr = sqlstr & " TH.DEGIT, TH.SAM_INTERVAL, TH.SAM_COUNT, TH.TYPE, TH.SAM_DATE,"
			sqlstr = sqlstr & " TH.AVGVAL, TH.MINVAL, TH.MAXVAL, TH.MINDATE, TH.MAXDATE, TH.LOAD_DATE,"
			sqlstr = sqlstr & " TH.STATION, TH.USER, TH.SAM_CLOSE, TH.ALARM1, TH.ALARM2, TH.TWA, TH.STEL, TH.LUNCH_BREAK, TH.FOLDER"
			sqlstr = sqlstr & " FROM"
			sqlstr = sqlstr & " T_LOG_HEAD AS TH"
			sqlstr = sqlstr & " WHERE"
			sqlstr = sqlstr & " TH.SERIAL_NO IN (" & serialNoStr & ")"
			sqlstr = sqlstr & " ORDER BY TH.ID, TH.SENSOR_NO"
			datReader = oleDb.SelectSql(sqlstr)
			exportFileName =  g_ClsStringHandler.GetMainFileName(fileName) & "_LOG_HEAD" & "." & g_ClsStringHandler.GetFileExtension(fileName)
			DataReaderToCSV(datReader, exportFileName)

			''　サンプリングデータを読込み
			sqlstr = "SELECT"
			sqlstr = sqlstr & " TL.ID, TL.SERIAL_NO, TL.SENSOR_NO, TL.SAM_ID, TL.SAMPLE_NO,"
			sqlstr = sqlstr & " TL.SAM_DATE, TL.VAL, TL.STATE_EVENT, TL.STATE_CAL"
			sqlstr = sqlstr & " FROM"
			sqlstr = sqlstr & " T_LOG AS TL"
			sqlstr = sqlstr & " WHERE"
			sqlstr = sqlstr & " TL.SERIAL_NO IN (" & serialNoStr & ")"
			sqlstr = sqlstr & " ORDER BY TL.ID, TL.SENSOR_NO"
			datReader = oleDb.SelectSql(sqlstr)
			exportFileName =  g_ClsStringHandler.GetMainFileName(fileName) & "_LOG" & "." & g_ClsStringHandler.GetFileExtension(fileName)
			DataReaderToCSV(datReader, exportFileName)

			''　イベントデータを読込み
			sqlstr = "SELECT"
			sqlstr = sqlstr & " TE.ID, TE.SERIAL_NO, TE.SENSOR_NO, TE.EVENT_NO, TE.EVENT_DATE,"
			sqlstr = sqlstr & " ME.EVENT, TE.TYPE, TE.SAM_ID"
			sqlstr = sqlstr & " FROM"
			' The LEFT JOIN keeps events with no M_EVENT match, so EVENT is null for them.
			sqlstr = sqlstr & " T_EVENTLOG AS TE LEFT JOIN M_EVENT AS ME ON TE.EVENT_ID = ME.ID"
			sqlstr = sqlstr & " WHERE"
			sqlstr = sqlstr & " TE.SERIAL_NO IN (" & serialNoStr & ")"
			sqlstr = sqlstr & " ORDER BY TE.ID, TE.SENSOR_NO"
			datReader = oleDb.SelectSql(sqlstr)
			exportFileName =  g_ClsStringHandler.GetMainFileName(fileName) & "_EVENTLOG" & "." & g_ClsStringHandler.GetFileExtension(fileName)
			DataReaderToCSV(datReader, exportFileName)

		Finally
			If(oleDb IsNot Nothing) Then
				oleDb.Disconnect()
			End If
		End Try
	End Sub
#End Region

#Region "DataReaderToCSV"

	''' <summary>
	''' データリーダーをCSVファイルに書込みます.
	''' </summary>
	''' <param name="datReader">データを読込むデータリーダー</param>
	''' <param name="fileName">書込みを行うCSVファイル</param>
	''' <remarks>
	''' </remarks>
	Private Sub DataReaderToCSV(ByVal datReader As System.Data.OleDb.OleDbDataReader,ByVal fileName As String)
		' FileMode.Create truncates an existing file. Encoding.Default writes in the system's ANSI
		' code page rather than UTF-8.
		Dim file As New FileStream(fileName,FileMode.Create)
		Dim sw As New StreamWriter(file, System.Text.Encoding.Default)
		Dim delimiter As String = ""
		''　フィールド名をCSVに書込み
		For i As Integer = 0 To datReader.FieldCount - 1
			sw.Write(delimiter)
			' The header row holds every column name in double quotes, in reader order.
			sw.Write("""" & datReader.GetName(i) & """")
			delimiter  = ","
		Next
		sw.Write(ControlChars.NewLine)
		''　レコードをCSVに書込み
		Do While datReader.Read
			delimiter = ""
			For i As Integer = 0 To datReader.FieldCount - 1
				sw.Write(delimiter)
				' Nulls are written as "" so that every row keeps the same number of fields as the
				' header.
				If datReader.IsDBNull(i) Then
					sw.Write("""""")
				Else
					If(datReader.GetFieldType(i).FullName="System.String") Then
						' Strings are quoted with embedded quotes doubled. For example, the text
						' ab"c is written as "ab""c".
						sw.Write("""" & CStr(datReader.GetValue(i)).Replace("""", """""") & """")
					Else
						If(datReader.GetFieldType(i).FullName="System.DateTime") Then
							' Format "s" gives the sortable pattern yyyy-MM-ddTHH:mm:ss; replacing
							' T with a space gives yyyy-MM-dd HH:mm:ss without quotes.
							sw.Write(Format(datReader.GetValue(i),"s").Replace("T"," "))
						Else
							' Other types go through CStr unquoted, which follows the current
							' culture (for example the decimal separator).
							sw.Write(CStr(datReader.GetValue(i)))
						End If
					End If
				End If
				delimiter = ","
			Next
			sw.Write(ControlChars.NewLine)
		Loop
		' Closing the writer also closes the underlying FileStream; the reader is closed here
		' rather than by the caller.
		datReader.Close()
		sw.Close()
	End Sub
#End Region

#Region "DataReaderToOleDbWithNewID"

	''' <summary>
	''' データリーダーをデータベースに書き込みます.
	''' </summary>
	''' <param name="tblName">データベーステーブル名称</param>
	''' <param name="datReader">書込み対象のデータリーダー</param>
	''' <param name="dstOleDB">書込み先のデータベースコネクション</param>
	''' <param name="idAry">新規IDの元となったID一覧</param>
	''' <param name="offsetID">新規IDの元となったID一覧のオフセットID</param>
	''' <remarks>
	''' </remarks>
	Private Sub DataReaderToOleDbWithNewID(ByVal tblName As String, ByVal datReader As System.Data.OleDb.OleDbDataReader, ByVal dstOleDB As OleDbCon, ByVal idAry As ArrayList, ByVal offsetID As Integer)
		' Inserts every reader row into the table tblName on dstOleDB. The reader must have a
		' SERIAL_NO column. For the five log tables, a row is first looked up by its key columns
		' and inserted only when no match exists. Other tables always insert. The ID column is
		' replaced by a new number based on idAry and offsetID, and dstOleDB stays open for the
		' caller.
		Dim i As Integer
		Dim insertFlag As Boolean
		Dim idxSerialNo As Integer = datReader.GetOrdinal("SERIAL_NO")
		Dim idxSensorNo As Integer
		Dim idxDateTime As Integer
		Dim idxCalNo As Integer
		Dim idxSamplingID As Integer
		Dim idxEventType As Integer
		Dim delimiter As String
		Dim sqlstr As String
		' Column ordinals for the duplicate-check keys are resolved once, before the loop. Each
		' log table must contain the columns named here, or GetOrdinal throws.
		If tblName = "T_CALLOG" Or tblName = "T_TESTLOG" Or tblName = "T_LOG_HEAD" Or tblName = "T_LOG" Or tblName = "T_EVENTLOG" Then
			Select Case tblName
				Case "T_CALLOG"
					idxSensorNo = datReader.GetOrdinal("SENSOR_NO")
					idxDateTime = datReader.GetOrdinal("CAL_DATE")
					idxCalNo = datReader.GetOrdinal("CAL_NO")
				Case "T_TESTLOG"
					idxSensorNo = datReader.GetOrdinal("SENSOR_NO")
					idxDateTime = datReader.GetOrdinal("TEST_DATE")
				Case "T_LOG_HEAD"
					idxSensorNo = datReader.GetOrdinal("SENSOR_NO")
					idxSamplingID = datReader.GetOrdinal("SAM_ID")
				Case "T_LOG"
					idxSensorNo = datReader.GetOrdinal("SENSOR_NO")
					idxDateTime = datReader.GetOrdinal("SAM_DATE")
					idxSamplingID = datReader.GetOrdinal("SAM_ID")
				Case "T_EVENTLOG"
					idxSensorNo = datReader.GetOrdinal("SENSOR_NO")
					idxDateTime = datReader.GetOrdinal("EVENT_DATE")
					idxEventType = datReader.GetOrdinal("TYPE")
					idxSamplingID = datReader.GetOrdinal("SAM_ID")
			End Select
		End If
		' Set True before the loop and never changed for non-log tables, so every one of their
		' rows is inserted.
		insertFlag = True
		Do While datReader.Read
			If tblName = "T_CALLOG" Or tblName = "T_TESTLOG" Or tblName = "T_LOG_HEAD" Or tblName = "T_LOG" Or tblName = "T_EVENTLOG" Then
				sqlstr = "SELECT COUNT(*)"
				sqlstr = sqlstr & " FROM " & tblName
				sqlstr = sqlstr & " WHERE SERIAL_NO = " & dstOleDB.Val2SqlStr(datReader.GetValue(idxSerialNo))
				Select Case tblName
					Case "T_CALLOG"
						sqlstr = sqlstr & " AND SENSOR_NO = " & dstOleDB.Val2SqlStr(datReader.GetValue(idxSensorNo))
						sqlstr = sqlstr & " AND CAL_DATE = " & dstOleDB.Val2SqlStr(datReader.GetValue(idxDateTime))
						sqlstr = sqlstr & " AND CAL_NO = " & dstOleDB.Val2SqlStr(datReader.GetValue(idxCalNo))
					Case "T_TESTLOG"
						sqlstr = sqlstr & " AND SENSOR_NO = " & dstOleDB.Val2SqlStr(datReader.GetValue(idxSensorNo))
						sqlstr = sqlstr & " AND TEST_DATE = " & dstOleDB.Val2SqlStr(datReader.GetValue(idxDateTime))
					Case "T_LOG_HEAD"
						sqlstr = sqlstr & " AND SENSOR_NO = " & dstOleDB.Val2SqlStr(datReader.GetValue(idxSensorNo))
						sqlstr = sqlstr & " AND SAM_ID = " & dstOleDB.Val2SqlStr(datReader.GetValue(idxSamplingID))
					Case "T_LOG"
						sqlstr = sqlstr & " AND SENSOR_NO = " & dstOleDB.Val2SqlStr(datReader.GetValue(idxSensorNo))
						sqlstr = sqlstr & " AND SAM_DATE = " & dstOleDB.Val2SqlStr(datReader.GetValue(idxDateTime))
						sqlstr = sqlstr & " AND SAM_ID = " & dstOleDB.Val2SqlStr(datReader.GetValue(idxSamplingID))
					Case "T_EVENTLOG"
						sqlstr = sqlstr & " AND EVENT_DATE = " & dstOleDB.Val2SqlStr(datReader.GetValue(idxDateTime))
						sqlstr = sqlstr & " AND TYPE = " & dstOleDB.Val2SqlStr(datReader.GetValue(idxEventType))
						sqlstr = sqlstr & " AND SENSOR_NO = " & dstOleDB.Val2SqlStr(datReader.GetValue(idxSensorNo))
						sqlstr = sqlstr & " AND SAM_ID = " & dstOleDB.Val2SqlStr(datReader.GetValue(idxSamplingID))
				End Select
				' A COUNT of 0 means no row with the same key values exists in the destination
				' yet. Any other count skips this row, so running the same import twice adds no
				' duplicate log rows.
				If dstOleDB.SelectSqlScalar(sqlstr) = 0 Then
					insertFlag = True
				Else
					insertFlag = False
				End If
			End If
			If insertFlag = True Then
				sqlstr = "INSERT INTO " & tblName
				sqlstr = sqlstr & " ("
				delimiter = ""
				For i = 0 To datReader.FieldCount - 1
					sqlstr = sqlstr & delimiter
					' Column names come from the reader and are bracketed, so the destination
					' table must have columns with the same names.
					sqlstr = sqlstr & " [" & datReader.GetName(i) & "]"
					delimiter = ","
				Next
				sqlstr = sqlstr & ")"
				sqlstr = sqlstr & " VALUES ("
				delimiter = ""
				For i = 0 To datReader.FieldCount - 1
					sqlstr = sqlstr & delimiter
					If datReader.GetName(i) = "ID" Then
						' The new ID is the old ID's position in idAry plus offsetID. For example,
						' with idAry {7, 12, 30} and offsetID 100, old ID 12 becomes 101. An ID
						' missing from idAry gives IndexOf -1, so offsetID - 1. IndexOf matches
						' with Equals, so the boxed type must match too.
						sqlstr = sqlstr & " " & idAry.IndexOf(datReader.GetValue(i)) + offsetID
					Else
						' Every non-ID value goes through dstOleDB.Val2SqlStr to become SQL
						' literal text.
						sqlstr = sqlstr & " " & dstOleDB.Val2SqlStr(datReader.GetValue(i))
					End If
					delimiter = ","
				Next
				sqlstr = sqlstr & ")"
				dstOleDB.ExecuteSql(sqlstr)
			End If
		Loop
		' Only the reader is closed here; the destination connection is left open.
		datReader.Close()
	End Sub
#End Region
#End Region
End Class
