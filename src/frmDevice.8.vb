' Validates and saves the settings edited on this device form, handling a memo-only change
' separately from a full device save. The OK handler stops at the first failed check with a
' message and leaves the form open. Otherwise it asks for confirmation and, on Yes, shows a
' waiting form and enables tmrSave; it does not write the device itself. The tick handler does
' that work once the click handler has returned, then disposes the waiting form, reports the
' result, refreshes the main device list and closes. Both handlers share m_IsModify,
' m_IsModifyComment and m_fmWaiting, and both flags are cleared before each intended close.
Option Explicit On

Imports CalibrationStation.Components.Cls
Imports CalibrationStation.General

Partial Public Class frmDevice
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Checks run in a fixed order: memo-only handling first, then the device lookup, then the
    ''' header fields, then the sensor count, then each sensor row. Any failure returns early, so
    ''' later checks only ever see data that passed the earlier ones.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim b1stIsEarly As Boolean
        ' Used only by the isHC call in the per-sensor range check.
        Dim clsDeviceUnit As ConvertUnit = New ConvertUnit()

        Try

            '------------------------
            'If Memo changed 
            '--------------------------
            If m_IsModifyComment = True Then
                ' A memo that was edited and then restored to its original text counts as
                ' unchanged, so it does not trigger a save prompt.
                If txtMemo.Text = m_OrgMemo Then
                    m_IsModifyComment = False
                End If
            End If

            '------------------------
            'If not modify 
            '--------------------------
            If m_IsModify = False And m_IsModifyComment = False Then
                ' With nothing changed, the form closes without asking anything.
                Me.Close()
                Return
            End If

            '-------------------------
            'If modify Memo only  
            '------------------------
            If m_IsModify = False And m_IsModifyComment = True Then
                Dim strMsg As String
                Dim result As DialogResult

                ' The memo-only path uses the same confirmation as a full save. Cancel keeps the
                ' form open. No discards the edit and closes. Case Else, which includes Yes,
                ' writes only the comment log.
                strMsg = g_ClsAppMessage.GetMessage("Message005")
                result = MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

                Select Case result
                    Case DialogResult.Cancel
                        Return

                    Case DialogResult.No

                        m_IsModify = False
                        m_IsModifyComment = False
                        Me.Close()

                    Case Else

                        ' A nonzero result is treated as failure. The flags stay set and the form
                        ' stays open, so the user can press OK again.
                        If Me.InsertCommentLog() <> 0 Then
                            strMsg = g_ClsAppMessage.GetMessage("Message567")
                            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

                        Else
                            m_IsModify = False
                            m_IsModifyComment = False
                            Me.Close()
                        End If

                End Select

                ' Keeps a memo-only change from reaching the device lookup and validation below.
                Return

            End If


            Dim deviceinfo As BaseDevice
            ' The device is found at station address 1 by the header serial number. If it is not
            ' there, control passes to CloseByDeviceEject and none of the checks below run.
            deviceinfo = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(txtHeaderSerialNo.Text)

            If (deviceinfo Is Nothing) Then
                Call CloseByDeviceEject()
                Exit Sub
            End If

            '----------------------
            'Error Check 1
            '----------------------
            If txtSerialNo.Text = "" Then
                Dim strMsg As String
                strMsg = g_ClsAppMessage.GetMessage("Message026")
                MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            '----------------------
            'Error Check2
            '----------------------
            If txtStationID.Text = "" Then
                Dim strMsg As String
                strMsg = g_ClsAppMessage.GetMessage("Message027")
                MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            '----------------------
            'Error Check3
            '----------------------
            If txtUserID.Text = "" Then
                Dim strMsg As String
                strMsg = g_ClsAppMessage.GetMessage("Message028")
                MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Dim drvSensorSetting As DataRow
            Dim intUseSensorCount As Integer
            intUseSensorCount = 0
            ' Rows whose SensorFullName is "---" are unused slots. They are skipped both here and
            ' in the per-sensor loop. Example: with 4 rows and one "---", the count is 3. A device
            ' whose SensorCount is 2 then fails with Message060, and a count of 0 fails with
            ' Message098.
            For Each drvSensorSetting In m_DtbSensorSetting.Rows
                If drvSensorSetting("SensorFullName") <> "---" Then
                    intUseSensorCount += 1
                End If
            Next

            '----------------------
            'Error Check4
            '----------------------
            If intUseSensorCount > deviceinfo.SensorCount Then
                Dim strMsg As String
                strMsg = g_ClsAppMessage.GetMessage("Message060")
                MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            '----------------------
            'Error Check5
            '----------------------
            If intUseSensorCount = 0 Then
                Dim strMsg As String

                strMsg = g_ClsAppMessage.GetMessage("Message098")
                MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

                Exit Sub
            End If

            Dim strSensorCode As String
            Dim strUnit As String

            ' Each used row is checked in turn, and the loop exits at the first row that fails.
            For Each drvSensorSetting In m_DtbSensorSetting.Rows
                '------------------------------------------
                'Comment except SensorFullName is not "---"
                '------------------------------------------
                If drvSensorSetting("SensorFullName") <> "---" Then

                    strSensorCode = drvSensorSetting("Sensor")
                    strUnit = drvSensorSetting("Unit")
                    '----------------------
                    'Error Check8-1
                    '----------------------
                    If Not (drvSensorSetting("1st Alarm") Is DBNull.Value) And Not (drvSensorSetting("2nd Alarm") Is DBNull.Value) Then
                        If strSensorCode = "OXY" Then
                            If Me.txtHeaderModel.Text = "GX-2009" Then
                                b1stIsEarly = Me.rdoL_LL2009.Checked
                            Else
                                b1stIsEarly = Me.rdoL_LL.Checked
                            End If

                            If b1stIsEarly Then
                                If CType(drvSensorSetting("1st Alarm"), Single) < CType(drvSensorSetting("2nd Alarm"), Single) Then
                                    Dim strMsg As String

                                    strMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message596"), strSensorCode, strUnit, "")
                                    MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Exit Sub
                                End If

                            Else
                                If CType(drvSensorSetting("1st Alarm"), Single) > CType(drvSensorSetting("2nd Alarm"), Single) Then
                                    Dim strMsg As String

                                    strMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message074"), strSensorCode, strUnit, "")
                                    MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Exit Sub
                                End If

                            End If

                        Else

                            ' For sensors other than OXY, the 1st alarm may equal the 2nd but must
                            ' not exceed it. For example, 60 then 50 fails.
                            If CType(drvSensorSetting("1st Alarm"), Single) > CType(drvSensorSetting("2nd Alarm"), Single) Then
                                Dim strMsg As String

                                strMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message074"), strSensorCode, strUnit, "")
                                MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Sub
                            End If
                        End If

                    End If
                    '----------------------
                    'Error Check8-2
                    '----------------------
                    If drvSensorSetting("Concentration") Is DBNull.Value AndAlso Me.txtHeaderModel.Text <> "GX-2009" Then
                        Dim strMsg As String
                        strMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message575"), g_ClsAppMessage.GetMessage("String046"), "", "")
                        MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If

                    '---------------------------------------------------
                    '1st alarm setting range check for O2.
                    '---------------------------------------------------
                    If strSensorCode = "OXY" Then
                        If Not (drvSensorSetting("1st Alarm") Is DBNull.Value) Then
                            If Not (drvSensorSetting("Concentration") Is DBNull.Value) AndAlso _
                                CType(drvSensorSetting("Concentration"), Single) > CType(drvSensorSetting("1st Alarm"), Single) Then
                                Dim strMsg As String

                                strMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message075"), CType(drvSensorSetting("Sensor"), String), g_ClsAppMessage.GetMessage("String042"), "")
                                MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Sub
                            End If
                        End If

                        '---------------------------------------------------
                        '1st alarm setting range check for other sensors.
                        '---------------------------------------------------
                    Else
                        ' For other sensors, a present Concentration must be at least the 1st
                        ' alarm. For example, concentration 50 with 1st alarm 60 gives Message081.
                        ' The check is skipped entirely when isHC returns 2 for this code and unit
                        ' and FullScale is 100.
                        If clsDeviceUnit.isHC(strSensorCode, strUnit) = 2 AndAlso
                            CType(drvSensorSetting("FullScale"), Integer) = 100 Then
                            'do nothing
                        Else
                            If Not (drvSensorSetting("1st Alarm") Is DBNull.Value) Then
                                If Not (drvSensorSetting("Concentration") Is DBNull.Value) AndAlso _
                                    CType(drvSensorSetting("Concentration"), Single) < CType(drvSensorSetting("1st Alarm"), Single) Then
                                    Dim strMsg As String

                                    strMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message081"), CType(drvSensorSetting("Sensor"), String), g_ClsAppMessage.GetMessage("String042"), "")
                                    MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Exit Sub
                                End If
                            End If
                        End If

                    End If

                End If
            Next

            Dim strMsg2 As String
            Dim result2 As DialogResult

            ' This is the final confirmation for a full save. No discards the changes and closes,
            ' and Cancel keeps editing. The flags are not cleared on Yes, because tmrSave_Tick
            ' clears them after the save.
            strMsg2 = g_ClsAppMessage.GetMessage("Message005")
            result2 = MessageBox.Show(strMsg2, Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)


            Select Case result2
                Case DialogResult.Cancel
                    Return

                Case DialogResult.No

                    m_IsModify = False
                    m_IsModifyComment = False
                    Me.Close()

                Case Else
                    ' The waiting form is owned by this form so that it stays above it. It is
                    ' disposed in tmrSave_Tick.
                    Cursor.Current = Cursors.WaitCursor
                    m_fmWaiting = New frmWaiting
                    Me.AddOwnedForm(m_fmWaiting)
                    m_fmWaiting.Show()
                    tmrSave.Enabled = True
            End Select

        Catch ex As Exception
            ' Any exception is logged with its stack trace at RELEASE level and shown as the
            ' generic Message000, and the form stays open.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            Dim strMsg As String
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Runs the save that btnOK_Click deferred. The timer is switched off first so that one OK
    ''' press leads to one save.
    ''' </summary>
    Private Sub tmrSave_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrSave.Tick

        Dim strMsg As String

        Try
            tmrSave.Enabled = False
            Dim deviceinfo As BaseDevice
            ' The device is looked up again here rather than carried over from the click. It may
            ' be Nothing, and that case is handled after the save call.
            deviceinfo = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(txtHeaderSerialNo.Text)

            ' Message082 is written to the main log list before the save is attempted.
            strMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message082"), txtHeaderSerialNo.Text, "", "")
            g_MainForm.WriteLogList(1, strMsg)

            Dim ret As Integer
            ' A result of 0 means success. The values -1, -2 and -3 each map to their own error
            ' message below.
            ret = SettingDeviceAndInsertDeviceLog(deviceinfo)

            ' The waiting form is disposed before any result is reported, whether the save
            ' succeeded or not.
            m_fmWaiting.Dispose()

            If ret <> 0 Then
                Select Case ret
                    Case -1
                        strMsg = g_ClsAppMessage.GetMessage("Message061")

                    Case -2
                        strMsg = g_ClsAppMessage.GetMessage("Message059")

                    Case -3
                        strMsg = g_ClsAppMessage.GetMessage("Message025")
                End Select
                MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

            Else
                ' On success, a missing device is logged with Message072, using both the header
                ' and the form serial numbers. A found device is logged with Message083, and its
                ' AutoPowerOffTime is set to now plus WaitingTimeForAutoPowerOff seconds; for
                ' example, a setting of 60 gives one minute from now.
                If deviceinfo Is Nothing Then
                    strMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message072"), txtHeaderSerialNo.Text, txtSerialNo.Text, "")
                    g_MainForm.WriteLogList(1, strMsg)

                Else
                    strMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message083"), txtHeaderSerialNo.Text, "", "")
                    g_MainForm.WriteLogList(1, strMsg)
                    deviceinfo.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)

                End If

            End If
            ' The device list is refreshed and the form closes after both success and a reported
            ' failure. The flags are cleared first, as on every intended close.
            g_MainForm.RefreshDeviceList()

            m_IsModify = False
            m_IsModifyComment = False
            Me.Close()

        Catch ex As Exception
            ' An exception here skips the refresh and close and only logs it and shows Message000.
            ' The timer is already off, so the save does not repeat.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)

            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

End Class
