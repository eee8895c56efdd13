' Shows a trend graph and list for one stored log record, chosen by the properties the caller sets
' before the form loads. The Load handler reads one header row per sensor from the log database
' and adds one graph point entry for each. It then looks up LEL values in a second database for
' %LEL sensors. Next it loads the measurement data, either from a .Dat file in a trend folder or
' from the database, and copies it into the list view. Finally it sets the margins, check boxes
' and X range from the loaded data. If there are no sensor rows, or the data load fails, the form
' closes itself.
Option Strict Off
Option Explicit On
Partial Public Class frmTrend
    Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Each property only stores its value in a backing field. They must all be set before the form
	''' loads, because the Load handler uses the fields for the query, the title and the icon.
	''' </summary>
	Public Property LogID() As Integer
		Get
			Return m_LogID
		End Get
		Set(ByVal Value As Integer)
			m_LogID = Value
		End Set
	End Property

	Public Property LogSerialNo() As String
		Get
			Return m_LogSerialNo
		End Get
		Set(ByVal Value As String)
			m_LogSerialNo = Value
		End Set
	End Property

	Public Property LogSamID() As String
		Get
			Return m_LogSamID
		End Get
		Set(ByVal Value As String)
			m_LogSamID = Value
		End Set
	End Property

	Public Property LogModel() As String
		Get
			Return m_LogModel
		End Get
		Set(ByVal Value As String)
			m_LogModel = Value
		End Set
	End Property

	''' <summary>
	''' Zero selects the interval icon and message String131 and always shows the event check boxes.
	''' Any other value selects the alarm icon and message String132.
	''' </summary>
	Public Property LogType() As Integer
		Get
			Return m_LogType
		End Get
		Set(ByVal Value As Integer)
			m_LogType = Value
		End Set
	End Property

	Public Property LogSamDate() As Date
		Get
			Return m_LogSamDate
		End Get
		Set(ByVal Value As Date)
			m_LogSamDate = Value
		End Set
	End Property
    
    ''' <summary>
    ''' The order matters: the LEL lookup needs the Unit and Caption values from the header query.
    ''' The list copy and the X range both need the data that GetLogDataFile or GetLogData loads.
    ''' </summary>
    Private Sub frmData_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim m_MinWindowSize As System.Drawing.Size
		
		Dim l_strMessage As String
		Dim l_blnCheck As Boolean
		
		Dim l_strSQL As String
        Dim l_RsTemp As System.Data.OleDb.OleDbDataReader
		
		Dim l_strOrgFile As String
		
		Dim l_strTrendFolder As String
		Dim l_OleDb As General.OleDbCon
        Dim l_SysDB As General.OleDbCon
		Dim l_intCount As Integer
		
		Dim l_strMsg As String
		
		'フォームの最小サイズを設定する
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		' The designer size at load time becomes the minimum, so the user can enlarge the form but
		' cannot shrink it below that size.
		m_MinWindowSize.Width = Me.Width
		m_MinWindowSize.Height = Me.Height
		Me.MinimumSize = m_MinWindowSize

        If m_LogType = 0 Then
            Me.Icon = New System.Drawing.Icon(Application.StartupPath & "\bmp\Interval.ico")
        Else
            Me.Icon = New System.Drawing.Icon(Application.StartupPath & "\bmp\Alarm.ico")
        End If

		'全てのフォントを変更
		Me.Font = mdlCalibrationStation.g_Setting.Font
		lhdHeader.Font = g_Setting.Font
		
		'ボタンイメージ設定
		Me.btnPrint.Image = New System.Drawing.Bitmap((Application.StartupPath & "\bmp\btnPrint.gif").Replace("\", "/"))
		Me.btnSave.Image = New System.Drawing.Bitmap((Application.StartupPath & "\bmp\btnSave.gif").Replace("\", "/"))
		Me.btnClipBoard.Image = New System.Drawing.Bitmap((Application.StartupPath & "\bmp\btnClipBoard.gif").Replace("\", "/"))
		Me.btnHeader.Image = New System.Drawing.Bitmap((Application.StartupPath & "\bmp\LogHeader.gif").Replace("\", "/"))
		Me.btnLeftRight.Image = New System.Drawing.Bitmap((Application.StartupPath & "\bmp\LogPlacement1.gif").Replace("\", "/"))
		Me.btnRightLeft.Image = New System.Drawing.Bitmap((Application.StartupPath & "\bmp\LogPlacement2.gif").Replace("\", "/"))
		Me.btnUpDown.Image = New System.Drawing.Bitmap((Application.StartupPath & "\bmp\LogPlacement3.gif").Replace("\", "/"))
		Me.btnDownUp.Image = New System.Drawing.Bitmap((Application.StartupPath & "\bmp\LogPlacement4.gif").Replace("\", "/"))
		Me.btnRestore.Image = New System.Drawing.Bitmap((Application.StartupPath & "\bmp\LogGraphRestore.gif").Replace("\", "/"))
		Me.btnPrevious.Image = New System.Drawing.Bitmap((Application.StartupPath & "\bmp\LogGraphPrevious.gif").Replace("\", "/"))
		
		'グラフリストの幅を設定する
		Me.pnlList.Width = Me.pnlListAndGraph.Width / 2
		
		'タイトルバー・ステータスバーにメッセージを表示
		If m_LogType = 0 Then
			l_strMessage = mdlCalibrationStation.g_ClsAppMessage.GetMessage("String131")
		Else
			l_strMessage = mdlCalibrationStation.g_ClsAppMessage.GetMessage("String132")
		End If
		Me.Text = m_LogModel & " " & l_strMessage
		' The title is the model, the chosen message, the serial number, and the sample date in
		' general "G" format.
		Me.Text = Me.Text & " " & m_LogSerialNo & " " & Format(m_LogSamDate, "G")
		
		'測定データのポイント数を設定する（100Byte）
		m_Graph.DataMagnification = DATABUFF
		
		l_OleDb = Nothing
		l_SysDB = Nothing
		
		'ポイントの数を求める
		
		l_intCount = 1
		' Each row overwrites this value, so only the folder of the last sensor row is kept. It
		' stays empty if no row supplies a folder.
		l_strTrendFolder = ""
		
		Try
			'接続
			l_OleDb = New General.OleDbCon(g_Setting.DataLocation, "DB_PASSWORD", 1000, 10)
			
			'項目定義をセットする。
            l_strSQL = "SELECT"
			
			l_strSQL = l_strSQL & " TH.SENSOR_NO, TH.SCALE, QS.SENSOR, QS.UNIT, QS.DIGIT, TH.FOLDER"
            l_strSQL = l_strSQL & " FROM T_LOG_HEAD AS TH, Q_SENSOR_L AS QS"
			
			l_strSQL = l_strSQL & " WHERE TH.ID = " & CStr(m_LogID)
            l_strSQL = l_strSQL & " AND TH.SAM_ID = '" & Replace(Me.m_LogSamID, "'", "''") & "'"
            l_strSQL = l_strSQL & " AND TH.ID = QS.ID"
            l_strSQL = l_strSQL & " AND TH.SENSOR_NO = QS.SENSOR_NO"
            ' Only Q_SENSOR_L rows with the same ID and SENSOR_NO and with SEND_NO 0 join to the
            ' header rows.
            l_strSQL = l_strSQL & " AND QS.SEND_NO = 0"
			
			l_strSQL = l_strSQL & " ORDER BY TH.SENSOR_NO"
			
			'クエリー実行
			l_RsTemp = l_OleDb.SelectSql(l_strSQL)
			
			Do While l_RsTemp.Read
				'グラフの各座標へ値を入れる
				
				m_Graph.PointDatas.Add(New General.Graph.PointData)
				
				m_Graph.PointDatas.Item(l_intCount - 1).SensorNo = l_RsTemp.GetValue(0)
				
				' The range comes from SCALE: the minimum is minus 0.1% of full scale and the
				' maximum is full scale, each multiplied by DataMagnification. For example, SCALE
				' 100 gives -0.1 and 100 times the magnification. Default, current and old bounds
				' start equal, so a restore returns to this range.
				m_Graph.PointDatas.Item(l_intCount - 1).DefMinY = -0.001 * l_RsTemp.GetValue(1) * m_Graph.DataMagnification
				m_Graph.PointDatas.Item(l_intCount - 1).DefMaxY = l_RsTemp.GetValue(1) * m_Graph.DataMagnification
				
				m_Graph.PointDatas.Item(l_intCount - 1).MinY = -0.001 * l_RsTemp.GetValue(1) * m_Graph.DataMagnification
				m_Graph.PointDatas.Item(l_intCount - 1).MaxY = l_RsTemp.GetValue(1) * m_Graph.DataMagnification
				
				m_Graph.PointDatas.Item(l_intCount - 1).OldMinY = -0.001 * l_RsTemp.GetValue(1) * m_Graph.DataMagnification
				m_Graph.PointDatas.Item(l_intCount - 1).OldMaxY = l_RsTemp.GetValue(1) * m_Graph.DataMagnification
				
				m_Graph.PointDatas.Item(l_intCount - 1).Caption = CStr(l_RsTemp.GetValue(2))
				m_Graph.PointDatas.Item(l_intCount - 1).Unit = CStr(l_RsTemp.GetValue(3))
				m_Graph.PointDatas.Item(l_intCount - 1).Digit = CSng(l_RsTemp.GetValue(4))
				
				l_strTrendFolder = mdlCalibrationStation.g_ClsStringHandler.DBNull2NullStr(l_RsTemp.GetValue(5))
				
				'データ項目数を更新
				l_intCount = l_intCount + 1
			Loop 
			
			l_RsTemp.Close()
			
			'データがない場合は、閉じる
			If l_intCount = 1 Then
				l_strMsg = mdlCalibrationStation.g_ClsAppMessage.GetMessage("Message035")
				MessageBox.Show(l_strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
				
				Me.Close()
				Exit Sub
			End If
		Finally 
			' The connection stays Nothing if the constructor threw, so the check avoids calling
			' Disconnect on Nothing.
			If (Not l_OleDb Is Nothing) Then
				l_OleDb.Disconnect()
			End If
		End Try
		
		
		'/*/*/*////追加分
		'Alarm Trend
		'チャート単位を、デジタル値からEGUに変換するため、他DBからLEL値を取得する
		'LELのみ
		
		Try
			'LEL値取得に必要な情報を、別DB（CsSysData.mdb）からDBオープン
            l_SysDB = New General.OleDbCon(mdlCalibrationStation.g_SysDataLocation, "DB_PASSWORD", 1000, 10)
			
			' The counter is reused as a 1-based loop variable, so every entry is addressed as
			' Item(l_intCount - 1).
			For l_intCount = 1 To m_Graph.PointDatas.Count
				
				' The comparison is an exact string match. Entries with any other unit keep
				' whatever LEL value they already had.
				If m_Graph.PointDatas.Item(l_intCount - 1).Unit = "%LEL" Then
					'SQL文作成　LEL値を取得するためのサブメソッド使用
					l_strSQL = "SELECT DISTINCT LEL FROM M_GAS WHERE SYMBOL = '" & Replace(m_Graph.PointDatas.Item(l_intCount - 1).Caption, "'", "''") & "' "
					
					'LEL値 - 現在（Sysdb）のLEL値をセット
					m_Graph.PointDatas.Item(l_intCount - 1).LEL = l_SysDB.SelectSqlScalar(l_strSQL)
				End If
			Next l_intCount
		Finally 
			If (Not l_SysDB Is Nothing) Then
				'切断する
                l_SysDB.Disconnect()
			End If
		End Try
		'/*/*/*////追加分――ここまで//////
		
		Me.pnlHC.Visible = False
		
		' A non-empty folder builds a path from the main file name of DataLocation, then
		' "_Trend\", the folder, a backslash, and the sample ID with ".Dat" added. For example,
		' folder A and sample ID S1 give "<main>_Trend\A\S1.Dat".
		If Not (l_strTrendFolder = "") Then
			
			l_strOrgFile = mdlCalibrationStation.g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & l_strTrendFolder & "\" & Me.m_LogSamID & ".Dat"
			l_blnCheck = GetLogDataFile(l_strOrgFile)
			
		Else
			
			l_blnCheck = GetLogData()
			
		End If
		
		' A False result from either loader closes the form before any graph setup happens.
		If l_blnCheck = False Then
			Me.Close()
			
			Exit Sub
		End If
		
		'グラフをログリストへコピー
		Call CopyLogDataFromGraphClsToListView()
		
		'グラフの座標等名称を設定する
		If m_Graph.PointDatas.Count = 4 Then
			m_Graph.MarginLeft = 75
			m_Graph.MarginRight = 75
		ElseIf m_Graph.PointDatas.Count = 3 Then 
			m_Graph.MarginLeft = 75
			m_Graph.MarginRight = 40
		ElseIf m_Graph.PointDatas.Count = 2 Then 
			m_Graph.MarginLeft = 75
			m_Graph.MarginRight = 20
		Else
			m_Graph.MarginLeft = 40
			m_Graph.MarginRight = 20
		End If
		
		m_Graph.MarginTop = 40
		m_Graph.MarginBottom = 40
		
		m_Graph.StrFormatYLabel.Alignment = System.Drawing.StringAlignment.Far 
		
		' There are four check boxes. Each is enabled, checked and captioned only if a matching
		' entry exists, and hidden otherwise. A fifth or later sensor gets no check box.
		If m_Graph.PointDatas.Count >= 1 Then
			Me.chkData0.Enabled = True
			Me.chkData0.Checked = True
			Me.chkData0.Text = m_Graph.PointDatas.Item(0).Caption
		Else
			
			Me.chkData0.Visible = False
			
		End If
		If m_Graph.PointDatas.Count >= 2 Then
			Me.chkData1.Enabled = True
			Me.chkData1.Checked = True
			Me.chkData1.Text = m_Graph.PointDatas(1).Caption
		Else
			
			Me.chkData1.Visible = False
			
		End If
		If m_Graph.PointDatas.Count >= 3 Then
			Me.chkData2.Enabled = True
			Me.chkData2.Checked = True
			Me.chkData2.Text = m_Graph.PointDatas.Item(2).Caption
		Else
			
			Me.chkData2.Visible = False
			
		End If
		If m_Graph.PointDatas.Count >= 4 Then
			Me.chkData3.Enabled = True
			Me.chkData3.Checked = True
			Me.chkData3.Text = m_Graph.PointDatas.Item(3).Caption
		Else
			
			Me.chkData3.Visible = False
			
		End If
		
		' Each of the first four axes gets its own fixed horizontal offset: 35, 70, -5 and -40.
		If m_Graph.PointDatas.Count >= 1 Then m_Graph.PointDatas.Item(0).PosX = 35
		If m_Graph.PointDatas.Count >= 2 Then m_Graph.PointDatas.Item(1).PosX = 70
		If m_Graph.PointDatas.Count >= 3 Then m_Graph.PointDatas.Item(2).PosX = -5
		If m_Graph.PointDatas.Count >= 4 Then m_Graph.PointDatas.Item(3).PosX = -40
		
		
		
		'ファイル準備ＯＫ　その段階でフォーム描画
		
		'最小・最大値に数値を与える。
		m_Graph.DefMinX = m_Graph.DataX(0)
		m_Graph.DefMaxX = m_Graph.DataX(m_Graph.DataUBound)
		
		m_Graph.MinX = m_Graph.DataX(0)
		m_Graph.MaxX = m_Graph.DataX(m_Graph.DataUBound)
		
		m_Graph.OldMinX = m_Graph.DataX(0)
		m_Graph.OldMaxX = m_Graph.DataX(m_Graph.DataUBound)
		
		m_Graph.OldValX = 0
		m_Graph.OldValY = 0
		
		m_DoNotExec = False
		
		'ボリュームグラフ　左下表示
		If Me.pnlHC.Visible = True Then
			Me.rdoVOL.Checked = True
		End If
		
		'Event表示
		If m_LogType = 0 Or g_Setting.ViewEventInAlarmTrend Then
			Me.chkOnlyEvent.Visible = True
			Me.chkEvent.Visible = True
		Else
			Me.chkOnlyEvent.Visible = False
			Me.chkEvent.Visible = False
		End If
		
	End Sub
End Class
