' Maps a sensor ID to an index in a device's sensor command list, and runs the manual bump test
' for devices on station address 1. The button handler checks the selection and station state,
' marks the chosen devices BumpStandby, and asks for confirmation. On confirmation it starts a
' background thread running ExecuteManualBump, or ExecuteAlternately when a positive interval and
' alternate mode are set. StartBumpProcess serializes runs on m_LockBGProcess, runs ExecuteBump
' and restores STANDBY and m_Polling afterwards. m_selectedDeviceIDAry carries the chosen serial
' numbers from the UI thread to the worker loop.
Option Strict Off
Option Explicit On 

Imports System.Threading
Imports CalibrationStation.General


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Builds "SENSOR(UNIT)" from the M_SENSOR row whose ID is BitNumPos and returns the first
    ''' index whose dev.Sensor text equals it. For example, SENSOR "CO" and UNIT "ppm" give
    ''' "CO(ppm)". It returns -1 when no row exists or no entry matches.
    ''' </summary>
    Public Function getSensorCmdIdx(ByVal BitNumPos As Short, ByVal dev As BaseDevice) As Short
        Dim drTmp As OleDb.OleDbDataReader
        Dim clsODB As OleDbCon = Nothing


        Dim sql As String = "SELECT SENSOR, UNIT "
        sql = sql & " FROM M_SENSOR"
        sql = sql & " WHERE ID = " & CStr(BitNumPos)
        Dim sSensor As String
        Dim iTmp As Short

        Try
            clsODB = New OleDbCon(g_Setting.DataLocation, MDB_PASSWORD, SQL_RETRY_INTERVAL, SQL_RETRY_TIMES)
            drTmp = clsODB.SelectSql(sql)
            ' When no row exists, the reader is closed before returning -1. The Finally block
            ' still disconnects on every return path.
            If Not drTmp.Read Then
                drTmp.Close()
                Return -1
            End If

            sSensor = drTmp.GetValue(0) & "(" & drTmp.GetValue(1) & ")"
            drTmp.Close()

            ' When SensorCmdCount is 0 the loop body never runs and the result is -1.
            For iTmp = 0 To dev.SensorCmdCount - 1
                If dev.Sensor(iTmp) = sSensor Then
                    Return iTmp
                End If
            Next

            Return -1

        Catch ex As Exception
            ' Exceptions go back to the caller unchanged, after Finally has released the
            ' connection.
            Throw ex
        Finally
            If Not clsODB Is Nothing Then
                clsODB.Disconnect()
                clsODB = Nothing
            End If
        End Try
    End Function


#Region " Bump Process "

    ''' <summary>
    ''' Errors from ManualBump are logged with their stack trace and shown as a generic message.
    ''' They are not rethrown.
    ''' </summary>
    Private Sub btnBump_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBump.Click
        Try
            ManualBump()

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            Dim sMsg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(sMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    Private Sub ManualBump()
        Dim iIdx As Integer
        Dim dev As BaseDevice
        Dim iDevIdx As Integer
        Dim litem As ListViewItem
        Dim sMsg As String
        Dim IsPass As Boolean = False

        If lvwDevice.SelectedItems.Count = 0 Then
            'please pick up at least one unit to start tst process 說明：請至少選擇一台進行測試
            sMsg = g_ClsAppMessage.GetMessage("Message044")
            MessageBox.Show(sMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ' No bump is started while any device on the station is waiting for or running a bump or
        ' calibration, so only one such run is active at a time.
        For Each dev In g_Stations.ItemFromAddress(1).Devices
            If dev.Status = BaseDevice.EnumStatus.BumpStandby Or _
              dev.Status = BaseDevice.EnumStatus.Bump Or _
              dev.Status = BaseDevice.EnumStatus.CalibrationStandby Or _
              dev.Status = BaseDevice.EnumStatus.Calibration Then
                sMsg = g_ClsAppMessage.GetMessage("Message052")
                MessageBox.Show(sMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
        Next


        For Each litem In lvwDevice.SelectedItems

            ' Devices are looked up by the serial number in the second list column.
            dev = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(litem.SubItems(1).Text)
            If Not dev Is Nothing Then

                ' Devices in Download are deselected instead of queued, so they drop out of
                ' SelectedItems for the cancel path and the serial snapshot.
                If dev.Status <> BaseDevice.EnumStatus.Download Then

                    m_EnableAutoProcess = False
                    ' The previous status is kept in intTmp so a cancel can restore it.
                    dev.intTmp = dev.Status
                    dev.Status = BaseDevice.EnumStatus.BumpStandby
                    IsPass = True

                Else
                    litem.Selected = False
                End If

            End If

        Next

        ' IsPass stays False when every selected item was unknown or downloading.
        If Not IsPass Then
            'sorry,no any unit choose load test.
            sMsg = g_ClsAppMessage.GetMessage("Message076")
            MessageBox.Show(sMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        'Are you sure to start Bump Process?
        sMsg = g_ClsAppMessage.GetMessage("Message033")

        If MessageBox.Show(sMsg, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then


            ' On cancel, only devices still in BumpStandby get their saved status back, and auto
            ' processing is re-enabled.
            For Each litem In lvwDevice.SelectedItems

                dev = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(litem.SubItems(1).Text)
                If Not dev Is Nothing Then
                    If dev.Status = BaseDevice.EnumStatus.BumpStandby Then
                        dev.Status = dev.intTmp

                    End If
                End If

            Next

            RefreshDeviceListStatus()
            m_EnableAutoProcess = True

        Else

            PollingEnable(False)

            ' These serial numbers let ExecuteManualBump re-mark the same devices as BumpStandby
            ' before every later round.
            m_selectedDeviceIDAry.Clear()
            For iIdx = 0 To lvwDevice.SelectedIndices.Count - 1
                m_selectedDeviceIDAry.Add(lvwDevice.SelectedItems(iIdx).SubItems(1).Text)
            Next


            ' Alternate mode needs both a positive interval and the alternate flag. Any other
            ' setting uses ExecuteManualBump.
            If g_LoadTestInterval > 0 And g_LoadTestAlternately = True Then

                m_CommandThread = New Thread(AddressOf ExecuteAlternately)
                m_CommandThread.Name = "ExecuteAlternatelyFromBump"
                m_CommandThread.IsBackground = True
                m_CommandThread.Start()


            Else
                m_CommandThread = New Thread(AddressOf ExecuteManualBump)
                m_CommandThread.Name = "ExecuteManualBump"
                m_CommandThread.IsBackground = True
                m_CommandThread.Start()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs StartBumpProcess whenever the due time is reached, then schedules the next run
    ''' g_LoadTestInterval seconds later. For example, with 60 a run at t is followed by one at
    ''' about t+60, and the loop wakes every second. A negative interval gives a single run. The
    ''' loop also ends once m_Polling is False.
    ''' </summary>
    Private Sub ExecuteManualBump()
        Dim LastTimeLoadTest As Date = Now
        Dim blnDoProcess As Boolean = True
        Dim litem As ListViewItem
        Dim iDevIdx As Integer
        Dim sMsg As String
        Dim dev As BaseDevice


        Try

            While (True)

                If Now >= LastTimeLoadTest Then
                    blnDoProcess = True
                    ' chkAuto.Checked is passed as the calibration flag for this run.
                    StartBumpProcess(chkAuto.Checked)
                    LastTimeLoadTest = Now.AddSeconds(g_LoadTestInterval)
                End If

                If g_LoadTestInterval < 0 Then Exit While

                ' After each run, every list item whose serial is in the snapshot is set back to
                ' BumpStandby so the next round tests it again.
                If blnDoProcess Then
                    blnDoProcess = False
                    For Each litem In lvwDevice.Items

                        For iDevIdx = 1 To m_selectedDeviceIDAry.Count
                            If m_selectedDeviceIDAry(iDevIdx - 1) = litem.SubItems(1).Text Then
                                dev = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(litem.SubItems(1).Text)
                                If Not dev Is Nothing Then dev.Status = BaseDevice.EnumStatus.BumpStandby
                                Exit For
                            End If
                        Next

                    Next

                    RefreshDeviceListStatus()
                End If


                Thread.Sleep(1000)

                If m_Polling = False Then Exit While
            End While


        Catch ex1 As ThreadAbortException
            Return
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            sMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(sMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        Finally
            ' m_Polling is set back to True on every exit, including abort and error.
            m_Polling = True
        End Try

    End Sub

    ''' <summary>
    ''' Runs a single bump, using the calibration-after-failure setting. Errors go to the log list
    ''' instead of a message box.
    ''' </summary>
    Private Sub ExecuteAutoBump()
        Try
            StartBumpProcess(g_Setting.CalibrationAfterTestFailure)

        Catch ex1 As ThreadAbortException
            Return

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
            Dim sMsg As String = g_ClsAppMessage.GetMessage("Message000")
            WriteLogList(1, sMsg)
            Return
        End Try

    End Sub

    Private Sub StartBumpProcess(ByVal IsCalibration As Boolean)

        ' The lock makes a second caller wait until the current background process finishes.
        SyncLock m_LockBGProcess

            Dim iStationResult As Integer
            Dim iRetVal As Short
            Dim dev As BaseDevice

            Try
                Status = EnumStatus.BUMP
                iRetVal = 1
                ' BackProcess_ui runs on the UI thread; 1 shows the busy state.
                Invoke(New DelegateShort(AddressOf BackProcess_ui), New Object() {iRetVal}) 'Display Busy Button

                'Display Bump Begin  time to Screen 
                StatusButtonText(2)
                iStationResult = ExecuteBump(IsCalibration)

                ' On a nonzero station result, devices still in Bump become BumpError. Every
                ' device on the station gets a new auto power-off time.
                If iStationResult <> 0 Then

                    For Each dev In g_Stations.ItemFromAddress(1).Devices
                        If dev.Status = BaseDevice.EnumStatus.Bump Then
                            dev.Status = BaseDevice.EnumStatus.BumpError
                        End If
                        dev.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                    Next
                End If

                StatusButtonText(0)

            Catch ex1 As ThreadAbortException
                ' -2 marks an aborted thread, so Finally passes 0 to BackProcess_ui. Normal
                ' completion and other errors pass -1.
                iStationResult = -2

            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.CrLf & ex.StackTrace)
                Dim sMsg As String = g_ClsAppMessage.GetMessage("Message000")
                WriteLogList(1, sMsg)

            Finally
                Status = EnumStatus.STANDBY

                If iStationResult = -2 Then
                    iRetVal = 0
                Else
                    iRetVal = -1
                End If

                Invoke(New DelegateShort(AddressOf BackProcess_ui), New Object() {iRetVal}) 'Display Button
                m_Polling = True

            End Try

        End SyncLock


    End Sub

#End Region


End Class
