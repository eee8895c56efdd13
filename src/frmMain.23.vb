' Part of the main form: delegate signatures, status and device-image enums, private data
' structures, and ExecuteAlternately. ExecuteAlternately runs on a command thread and alternates
' calibration and bump runs. Before each wait it marks the devices that were selected in the
' device list as standby for the next run, then refreshes the list. Runs are spaced
' g_LoadTestInterval seconds apart, and m_Polling is set back to True when the loop ends.
Option Strict Off
Option Explicit On 

Imports System.Threading
Imports cs = CalibrationStation.CommonConst
Imports CalibrationStation.General
Imports CalibrationStation.PID
Imports GESDK
Imports System.Drawing.Printing
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
    Delegate Sub DelegateStr(ByVal s As String)
    Delegate Sub DelegateNone()
    Delegate Sub DelegateBoolean(ByVal b As Boolean)
    Delegate Sub DelegateShort(ByVal s As Short)
    Delegate Function DelegateSolenoidSignal(ByVal Name As String, ByVal sig As Signal.EnumSignal) As Signal.EnumSignal

    ''' <summary>
    ''' POWER_OFF is -1 and RESET is 0; the remaining members count up from 1.
    ''' </summary>
    Enum EnumStatus
        POWER_OFF = -1
		RESET = 0
		STANDBY
		POLLING_STOPPED
		BUMP
        CALIBRATION
        DOWNLOAD
        CANCEL
        CLEARLOG
        DISCHARGE
        COMMAND
        COMMAND_SNO
        COMMUNICATION
        FIRMWARE_UPDATE
        INITIALIZE
    End Enum

    Private Enum EnumDeviceImage
        GX2001_0 = 0
        GX2001_1 = 1
        GX2003_0 = 2
        GX2003_1 = 3
        CRADLE = 4
        GX2001_E = 5
        GX2003_E = 6
        CRADLE_E = 7
        GX2001_F = 8
        GX2003_F = 9
        GX2009_0 = 10
        GX2009_1 = 11
        GX2009_F = 12
        GX2009_E = 13
    End Enum
    Private Sub ExecuteAlternately()
        Dim scanned_Date As Date
        Dim know_date As Date = Now
        Dim ObjMember As New ArrayList
        Dim i As Integer, j As Integer
        Dim IsChecked As Boolean = True
        Dim rec As Integer
        Dim item As ListViewItem
        Dim b As BaseDevice


        Try
            ' The parity of rec chooses the process: odd starts a calibration, even starts a bump,
            ' so a thread whose name contains "FromCal" begins with calibration.
            If InStr(m_CommandThread.Name, "FromCal") > 0 Then
                rec = 1
            Else
                rec = 0
            End If

            ' Serial numbers of the selected rows are captured once, so later selection changes do
            ' not alter which devices are marked.
            For j = 0 To Me.lvwDevice.SelectedIndices.Count - 1
                ObjMember.Add(Me.lvwDevice.SelectedItems(j).SubItems(1).Text)
            Next
            While True

                ' know_date starts at Now, so the first process starts at once; each later one is
                ' due g_LoadTestInterval seconds after the previous start, for example 600 gives
                ' ten minutes.
                If Now >= know_date Then
                    IsChecked = True
                    'bump
                    If rec Mod 2 = 1 Then
                        StartCalibrationProcess()
                    Else
                        StartBumpProcess(False)
                    End If
                    scanned_Date = Now
                    know_date = scanned_Date.AddSeconds(g_LoadTestInterval)
                    ' rec is advanced before marking, so the standby status set below matches the
                    ' next process: after a bump (rec 0 to 1) devices become CalibrationStandby.
                    rec += 1
                End If
                ' A negative interval stops the loop, but only after one process has already
                ' started.
                If g_LoadTestInterval < 0 Then
                    Exit While
                End If
                If IsChecked Then
                    IsChecked = False
                    For Each item In Me.lvwDevice.Items
                        For i = 1 To ObjMember.Count
                            If ObjMember(i - 1) = item.SubItems(1).Text Then
                                ' Devices are looked up only on the station with address 1.
                                b = g_Stations.ItemFromAddress(1).Devices.ItemBySerialNo(item.SubItems(1).Text)
                                If b IsNot Nothing Then
                                    If rec Mod 2 = 1 Then
                                        b.Status = BaseDevice.EnumStatus.CalibrationStandby
                                    Else
                                        b.Status = BaseDevice.EnumStatus.BumpStandby
                                    End If
                                End If
                                Exit For
                            End If
                        Next i

                    Next
                    Call RefreshDeviceListStatus()
                End If
                
                ' The loop re-checks the schedule about once per second.
                Thread.Sleep(1000)
                If Not m_Polling Then
                End If

            End While
        Catch exp As ThreadAbortException
        Catch exp As Exception
            ' A ThreadAbortException ends the loop silently; any other error is logged with its
            ' stack trace and reported in a message box.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, exp.Message & vbCrLf & exp.StackTrace)
            Dim message As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every exit path, so polling is resumed even after an error or abort.
            m_Polling = True
        End Try

    End Sub
    Private Structure StructureSolenoidInfo
        Dim name As String
        Dim solenoidNo As Integer
        Dim gasBitNum As Integer
        Dim open As Integer
        Dim experation As Date
        Dim concentration() As Single
    End Structure
    Private Structure StructureCal
        Dim sensorNo As Short
        Dim cal_date As Date
        Dim judge As Boolean
        Dim beforeCal As Single
        Dim afterCal As Single
    End Structure

    Private Structure PrintAttr
        Dim Width As Single
        Dim StrFormat As StringFormat

    End Structure

End Class
