' Shows and maintains one device record, identified by m_ID. The Load handler runs first: it reads
' the device's model and ROM numbers, builds the sensor-setting table, its view and its grid
' style, then fills m_DtbSensorNo through setSensorPosition before RefreshDevice runs. The order
' matters because the Zero Chase column and the sensor queries both depend on the model and ROM
' values read at the start. m_DtbSensorSetting, m_DvwSensorSetting and the m_DtbSensorNo array are
' shared form state that other members of the partial class also read. The Closing handler asks
' the user to confirm when m_IsModify or m_IsModifyComment is set.
Partial Public Class frmDevice
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read-only access to m_ID, the key the Load handler uses to select the device row from
    ''' Q_DEVICE.
    ''' </summary>
    Public ReadOnly Property Id() As Integer
        Get
            Return m_ID
        End Get
    End Property


#Region "Write into form"

#Region "Initial Write"
    ''' <summary>
    ''' Steps run in a fixed order. The device query must finish before the Zero Chase width is
    ''' chosen and before setSensorPosition, and the table, view and style must exist before
    ''' RefreshDevice and the icon and title lines, which read the header text boxes afterwards.
    ''' </summary>
    Private Sub frmInstrumentSummary_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Cursor.Current = Cursors.WaitCursor

        '*** Minimum size
        MinimumSize = New Size(Width, Height)

        '*** Font
        Font = g_Setting.Font

        '*** View Logs
        btnViewLogs.Image = New System.Drawing.Bitmap((Application.StartupPath & "\bmp\MainLog.gif").Replace("\", "/"))

        ' Clearing and re-adding fixes the visible tabs and their order (parameter setting, then
        ' sensor setting); any other page placed in the designer is dropped from the control.
        tabInstrument.TabPages.Clear()
        tabInstrument.TabPages.Add(tpgParameterSetting)
        tabInstrument.TabPages.Add(tpgSensorSetting)

        ' Starts as Nothing so the Finally block disconnects only a connection that was actually
        ' created.
        Dim sqlCon As General.OleDbCon = Nothing
        Dim Model As String
        Dim RomNo As String
        Dim CradleRomNo As String

        Try
            ' This query uses the device data location; setSensorPosition opens a separate
            ' connection on g_SysDataLocation.
            sqlCon = New General.OleDbCon(g_Setting.DataLocation, "<password>", 1000, 10)

            Dim sqlDtr As OleDb.OleDbDataReader
            Dim sqlStr As String

            '*** Get model, serial no, rom no and cradle rom no
            sqlStr = "SELECT MODEL" & _
                ", ROM_NO" & _
                ", CRADLE_ROM_NO" & _
                " FROM Q_DEVICE" & _
                " WHERE ID = " & m_ID
            sqlDtr = sqlCon.SelectSql(sqlStr)
            sqlDtr.Read()
            ' The column order follows the SELECT list: 0 is MODEL, 1 is ROM_NO and 2 is
            ' CRADLE_ROM_NO, each assigned to a String.
            Model = sqlDtr.GetValue(0)
            RomNo = sqlDtr.GetValue(1)
            CradleRomNo = sqlDtr.GetValue(2)

        Finally
            '*** Disconnect
            If Not (sqlCon Is Nothing) Then sqlCon.Disconnect()

        End Try

        '*** Sensor setting data grid
        m_DtbSensorSetting.TableName = "Sensor Setting"
        ' Clear removes rows only. The Columns.Add calls that follow have no existence check, and
        ' adding a name that already exists raises DuplicateNameException, so the schema is built
        ' once per table instance.
        m_DtbSensorSetting.Clear()
        m_DtbSensorSetting.Columns.Add("Sensor ID", GetType(System.Int16))
        m_DtbSensorSetting.Columns.Add("SensorFullName", GetType(System.String))
        m_DtbSensorSetting.Columns.Add("1st Alarm", GetType(System.String))
        m_DtbSensorSetting.Columns.Add("2nd Alarm", GetType(System.String))
        m_DtbSensorSetting.Columns.Add("TWA Alarm", GetType(System.String))
        m_DtbSensorSetting.Columns.Add("STEL Alarm", GetType(System.String))
        m_DtbSensorSetting.Columns.Add("Concentration", GetType(System.String))
        m_DtbSensorSetting.Columns.Add("Last Calibration", GetType(System.String))
        m_DtbSensorSetting.Columns.Add("Last Bump Test", GetType(System.String))
        m_DtbSensorSetting.Columns.Add("Zero Chase", GetType(System.Boolean))
        m_DtbSensorSetting.Columns.Add("Cal Zero Val", GetType(System.Single))
        m_DtbSensorSetting.Columns.Add("Cal Factor Val", GetType(System.Single))
        m_DtbSensorSetting.Columns.Add("Sensor", GetType(System.String))
        m_DtbSensorSetting.Columns.Add("Sensor No", GetType(System.Int16))
        m_DtbSensorSetting.Columns.Add("FullScale", GetType(System.Single))
        m_DtbSensorSetting.Columns.Add("Digit", GetType(System.Single))
        m_DtbSensorSetting.Columns.Add("Unit", GetType(System.String))

        '*** Data binding for sensor setting
        m_DvwSensorSetting.Table = m_DtbSensorSetting
        ' With AllowNew off, the grid shows no blank append row; rows come only from code.
        m_DvwSensorSetting.AllowNew = False
        ' An empty data member binds the grid directly to the view, not to a child list.
        dgdSensorSetting.SetDataBinding(m_DvwSensorSetting, "")

        '*** Data grid table style
        Dim dtsNew As New DataGridTableStyle
        Dim dgtbNew As DataGridTextBoxColumn
        Dim dgdbNew As DataGridBoolColumn

        '*** Data grid details
        dtsNew.AllowSorting = False
        ' Making the whole style read-only keeps every column non-editable in the grid, whatever
        ' each column's own ReadOnly setting.
        dtsNew.ReadOnly = True
        dtsNew.RowHeadersVisible = False

        '*** Add data grid column
        '*** Sensor ID
        dgtbNew = New General.xDataGridTextBoxColumn
        dgtbNew.MappingName = "Sensor ID"
        ' A width of 0 hides the column but keeps its value in the row for code to read. The later
        ' calculation and lookup columns use the same approach.
        dgtbNew.Width = 0
        dgtbNew.ReadOnly = True
        dtsNew.GridColumnStyles.Add(dgtbNew)
        '*** Sensor Full Name
        dgtbNew = New General.xDataGridTextBoxColumn
        dgtbNew.MappingName = "SensorFullName"
        dgtbNew.HeaderText = g_ClsAppMessage.GetMessage("String041")
        ' The visible text columns are given a width of 1 pixel here; this handler does not widen
        ' them afterwards.
        dgtbNew.Width = 1
        dgtbNew.ReadOnly = True
        ' NullText makes DBNull cells show "---", the same text as the placeholder row in the
        ' sensor choice tables.
        dgtbNew.NullText = "---"
        dtsNew.GridColumnStyles.Add(dgtbNew)
        '*** 1st Alarm
        dgtbNew = New General.xDataGridTextBoxColumn
        dgtbNew.MappingName = "1st Alarm"
        dgtbNew.HeaderText = g_ClsAppMessage.GetMessage("String042")
        dgtbNew.Width = 1
        dgtbNew.Alignment = HorizontalAlignment.Right
        dgtbNew.NullText = "---"
        dtsNew.GridColumnStyles.Add(dgtbNew)
        '*** 2nd Alarm
        dgtbNew = New General.xDataGridTextBoxColumn
        dgtbNew.MappingName = "2nd Alarm"
        dgtbNew.HeaderText = g_ClsAppMessage.GetMessage("String043")
        dgtbNew.Width = 1
        dgtbNew.Alignment = HorizontalAlignment.Right
        dgtbNew.NullText = "---"
        dtsNew.GridColumnStyles.Add(dgtbNew)
        '*** TWA Alarm
        dgtbNew = New General.xDataGridTextBoxColumn
        dgtbNew.MappingName = "TWA Alarm"
        dgtbNew.HeaderText = g_ClsAppMessage.GetMessage("String044")
        dgtbNew.Width = 1
        dgtbNew.Alignment = HorizontalAlignment.Right
        dgtbNew.NullText = "---"
        dtsNew.GridColumnStyles.Add(dgtbNew)
        '*** STEL Alarm
        dgtbNew = New General.xDataGridTextBoxColumn
        dgtbNew.MappingName = "STEL Alarm"
        dgtbNew.HeaderText = g_ClsAppMessage.GetMessage("String045")
        dgtbNew.Width = 1
        dgtbNew.Alignment = HorizontalAlignment.Right
        dgtbNew.NullText = "---"
        dtsNew.GridColumnStyles.Add(dgtbNew)
        '*** Concentration
        dgtbNew = New General.xDataGridTextBoxColumn
        dgtbNew.MappingName = "Concentration"
        dgtbNew.HeaderText = g_ClsAppMessage.GetMessage("String046")
        dgtbNew.Width = 1
        dgtbNew.Alignment = HorizontalAlignment.Right
        dgtbNew.NullText = "---"
        dtsNew.GridColumnStyles.Add(dgtbNew)
        '*** Last Calibration
        dgtbNew = New General.xDataGridTextBoxColumn
        dgtbNew.MappingName = "Last Calibration"
        dgtbNew.HeaderText = g_ClsAppMessage.GetMessage("String049")
        dgtbNew.Width = 1
        dgtbNew.Alignment = HorizontalAlignment.Left
        dgtbNew.ReadOnly = True
        dgtbNew.NullText = "---"
        dtsNew.GridColumnStyles.Add(dgtbNew)
        '*** Last Bump Test
        dgtbNew = New General.xDataGridTextBoxColumn
        dgtbNew.MappingName = "Last Bump Test"
        dgtbNew.HeaderText = g_ClsAppMessage.GetMessage("String513")
        dgtbNew.Width = 1
        dgtbNew.Alignment = HorizontalAlignment.Left
        dgtbNew.ReadOnly = True
        dgtbNew.NullText = "---"
        dtsNew.GridColumnStyles.Add(dgtbNew)
        ' The only column here that is not the General text type. With AllowNull off, the check
        ' box has two states instead of three.
        dgdbNew = New DataGridBoolColumn
        dgdbNew.MappingName = "Zero Chase"
        dgdbNew.HeaderText = g_ClsAppMessage.GetMessage("String052")
        dgdbNew.Alignment = HorizontalAlignment.Center
        dgdbNew.AllowNull = False
        dtsNew.GridColumnStyles.Add(dgdbNew)

        ' The column is already in the style by reference, so setting its width after Add still
        ' applies. For GX-2001 or GX-2009 it is hidden with a blank header; any other model gets
        ' 100 pixels.
        If Model = "GX-2001" Or Model = "GX-2009" Then
            dgdbNew.HeaderText = ""
            dgdbNew.Width = 0
        Else
            dgdbNew.Width = 100
        End If

        '*** Hide data for calculation
        dgtbNew = New General.xDataGridTextBoxColumn
        dgtbNew.MappingName = "Cal Zero Val"
        dgtbNew.Width = 0
        dgtbNew.Alignment = HorizontalAlignment.Right
        dgtbNew.ReadOnly = True
        dtsNew.GridColumnStyles.Add(dgtbNew)

        '*** Hide data for calculation
        dgtbNew = New General.xDataGridTextBoxColumn
        dgtbNew.MappingName = "Cal Factor Val"
        dgtbNew.Width = 0
        dgtbNew.Alignment = HorizontalAlignment.Right
        dgtbNew.ReadOnly = True
        dtsNew.GridColumnStyles.Add(dgtbNew)
        '*** Sensor
        dgtbNew = New General.xDataGridTextBoxColumn
        dgtbNew.MappingName = "Sensor"
        dgtbNew.Width = 0
        dgtbNew.ReadOnly = True
        dtsNew.GridColumnStyles.Add(dgtbNew)
        '*** FullScale
        dgtbNew = New General.xDataGridTextBoxColumn
        dgtbNew.MappingName = "FullScale"
        dgtbNew.Width = 0
        dgtbNew.ReadOnly = True
        dtsNew.GridColumnStyles.Add(dgtbNew)
        '*** Digit
        dgtbNew = New General.xDataGridTextBoxColumn
        dgtbNew.MappingName = "Digit"
        dgtbNew.Width = 0
        dgtbNew.ReadOnly = True
        dtsNew.GridColumnStyles.Add(dgtbNew)
        '*** Unit
        dgtbNew = New General.xDataGridTextBoxColumn
        dgtbNew.MappingName = "Unit"
        dgtbNew.Width = 0
        dgtbNew.ReadOnly = True
        dtsNew.GridColumnStyles.Add(dgtbNew)
        '*** Sensor No
        dgtbNew = New General.xDataGridTextBoxColumn
        dgtbNew.MappingName = "Sensor No"
        dgtbNew.Width = 0
        dgtbNew.ReadOnly = True
        dtsNew.GridColumnStyles.Add(dgtbNew)
        ' Add returns the new style's index. Mapping it to "Sensor Setting", the DataTable's name,
        ' makes the grid apply this style when showing m_DtbSensorSetting.
        Dim intTableCount As Integer = dgdSensorSetting.TableStyles.Add(dtsNew)
        dgdSensorSetting.TableStyles.Item(intTableCount).MappingName = m_DtbSensorSetting.TableName

        '*** Sensor No
        setSensorPosition(Model, RomNo, CradleRomNo)

        '*** Sensor list
        dgdSensorSetting.Controls.Add(cboSensor)

        ' Runs only after the table schema, grid style, sensor lists and cboSensor are in place.
        RefreshDevice()


        ' When m_IsBumpVer is False, the second page of the GX-2009 options tab is removed and
        ' that page is not shown.
        If Not m_IsBumpVer Then
            tabOptionGX2009.Controls.Remove(tabOptionGX2009p2)
        End If

        '*** Icon
        If Me.txtHeaderModel.Text = "GX-2001" Then
            ' The icon is chosen from the header model text after RefreshDevice; any other model
            ' keeps the form's existing icon.
            Me.Icon = New System.Drawing.Icon(Application.StartupPath & "\bmp\GX2001.ico")
        ElseIf Me.txtHeaderModel.Text = "GX-2003" Then
            Me.Icon = New System.Drawing.Icon(Application.StartupPath & "\bmp\GX2003.ico")
        ElseIf Me.txtHeaderModel.Text = "GX-2009" Then
            Me.Icon = New System.Drawing.Icon(Application.StartupPath & "\bmp\GX2009.ico")
        End If

        '*** Title
        Me.Text = Me.txtHeaderSerialNo.Text

        '*** Status
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Replaces each slot of m_DtbSensorNo (indices 0 to UBound) with a new table of the sensors
    ''' allowed at that position for the model and ROM numbers. Each table starts with a "---" row
    ''' whose other fields are null. The array must already be dimensioned; only its upper bound is
    ''' read here.
    ''' </summary>
    Public Sub setSensorPosition(ByVal model As String, ByVal romno As String, ByVal cradle_romno As String)
        '*** General, connection open
        Dim sqlCon As General.OleDbCon = New General.OleDbCon(g_SysDataLocation, "<password>", 1000, 10)

        Dim sqlDtrSensor As OleDb.OleDbDataReader = Nothing
        Dim dtrSensorRow As DataRow
        Dim i As Integer
        Dim sqlStr As String

        Try
        For i = 0 To UBound(m_DtbSensorNo)

            '*** Get sensor position data
            sqlStr = "SELECT AL.SENSOR, AL.FULLSCALE, AL.UNIT, AL.ID, AL.DIGIT"
            sqlStr += " FROM M_ALARMDEF AL, M_SENSORPOS SP"
            sqlStr += " WHERE "
            sqlStr += " AL.ID = SP.ID"
            sqlStr += " AND SP.MODEL = '" & Replace(model, "'", "''") & "'"
            ' Both ROM comparisons are text comparisons, not numeric ones. For example, '10' <=
            ' '9' is true because '1' sorts before '9'.
            sqlStr += " AND SP.ROM_NO <= '" & Replace(romno, "'", "''") & "'"
            sqlStr += " AND SP.CRADLE_ROM_NO <= '" & Replace(cradle_romno, "'", "''") & "'"

            ' The pattern places a '1' at character i+1 of POSITION. For i = 0, "1%" is padded to
            ' length 2 and stays "1%". For i = 1 it becomes "_1%", and for i = 2 it becomes
            ' "__1%", so each index matches rows whose position string has '1' at that character.
            Dim pos As String = "1%".PadLeft(i + 2, CChar("_"))
            sqlStr += " AND SP.[POSITION] LIKE '" & pos & "'"

            '*** Get data reader
            sqlDtrSensor = sqlCon.SelectSql(sqlStr)

            '*** Set the structure of data table
            m_DtbSensorNo(i) = New DataTable
            With m_DtbSensorNo(i)
                .TableName = "SensorNo" & i
                .Columns.Add("SensorFullName", GetType(System.String))
                .Columns.Add("Sensor ID", GetType(System.Int16))
                .Columns.Add("Sensor", GetType(System.String))
                .Columns.Add("FullScale", GetType(System.Single))
                .Columns.Add("Unit", GetType(System.String))
                .Columns.Add("Digit", GetType(System.Single))
                .Clear()
            End With

            ' The leading placeholder row gives every position a "no sensor" choice ahead of the
            ' queried sensors.
            dtrSensorRow = m_DtbSensorNo(i).NewRow
            dtrSensorRow.Item("SensorFullName") = "---"
            m_DtbSensorNo(i).Rows.Add(dtrSensorRow)

            '*** Set Data to table
            Do While sqlDtrSensor.Read()
                dtrSensorRow = m_DtbSensorNo(i).NewRow
                ' The display text is the sensor name, then "(", then the full scale formatted by
                ' DigitToFormat using the DIGIT column, then the unit and ")". The raw values also
                ' go into separate columns for later calculation.
                dtrSensorRow.Item("SensorFullName") = sqlDtrSensor.GetValue(0) & "(" & g_ClsOther.DigitToFormat(sqlDtrSensor.GetValue(1), sqlDtrSensor.GetValue(4)) & sqlDtrSensor.GetValue(2) & ")"
                dtrSensorRow.Item("Sensor") = sqlDtrSensor.GetValue(0)
                dtrSensorRow.Item("FullScale") = sqlDtrSensor.GetValue(1)
                dtrSensorRow.Item("Unit") = sqlDtrSensor.GetValue(2)
                dtrSensorRow.Item("Sensor ID") = sqlDtrSensor.GetValue(3)
                dtrSensorRow.Item("Digit") = sqlDtrSensor.GetValue(4)
                m_DtbSensorNo(i).Rows.Add(dtrSensorRow)
            Loop
            ' The reader is closed on each pass before the next SelectSql runs on the same
            ' connection. The Finally block may close the last reader again, and closing an
            ' already closed OleDbDataReader raises no error.
            sqlDtrSensor.Close()
        Next

        Finally
        '*** Close connection
        If Not (sqlDtrSensor Is Nothing) Then sqlDtrSensor.Close()
        ' Runs on both the normal and the exception path, so the connection opened at the top of
        ' this method is always disconnected.
        sqlCon.Disconnect()
        sqlCon = Nothing
        End Try

    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Any pending change, to the settings or to the comment, triggers a confirmation. Cancel keeps
    ''' the form open; OK lets it close without saving anything here.
    ''' </summary>
    Private Sub frmDevice_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim strMessage As String
        Dim objDialogResult As DialogResult

        If m_IsModify Or m_IsModifyComment Then
            strMessage = g_ClsAppMessage.GetMessage("Message056")
            objDialogResult = MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If objDialogResult = DialogResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
