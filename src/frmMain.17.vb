' Logs sensor test results to a test-log table and turns the form's background polling on or off.
' Enabling is refused while certain owned dialogs are open; otherwise ReviewProgramStatus sets the
' form status from the station's device states before polling is flagged on. Disabling only
' proceeds while the polling thread is running its cradle-check command: it aborts the thread and
' starts a fresh one. checkStatus scans the devices of the station at address 1.
Imports VB = Microsoft.VisualBasic

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

    Private Sub Testrec(ByVal threshold As Single, _
                               ByVal openB As Integer, _
                               ByVal judge As Boolean, _
                               ByVal nowconcentration As Single, _
                               ByVal concentration As Single, _
                               ByVal testDate As System.DateTime, _
                               ByVal testDatePc As System.DateTime, _
                               ByVal senserIdx As Integer, _
                               ByRef logOleDB As General.OleDbCon, _
                               ByRef dev As BaseDevice)

        Dim intTestNo As Integer
        Dim obj As Object
        Dim sql As String

        ' The new test number is one past the table's highest, so a maximum of 41 gives 42; on an
        ' empty table MAX yields NULL, which becomes 1.
        sql = "SELECT MAX(TEST_NO)+1 AS NEW_CAL_NO"
        sql = sql & " FROM T_TESTLOG"
        obj = logOleDB.SelectSqlScalar(sql)
        If obj Is DBNull.Value Then
            intTestNo = 1
        Else
            intTestNo = CInt(obj)
        End If
        sql = "INSERT INTO T_TESTLOG"
        sql = sql & " (ID, SERIAL_NO, SENSOR_NO, TEST_NO, TEST_DATE, TEST_DATE_PC,"
        sql = sql & " TEST_RESULT, CONCENTRATION, JUDGE, SEND_NO, THRESHOLD, OPEN_TIME)"
        sql = sql & " VALUES ("
        sql = sql & " " & logOleDB.Val2SqlStr(dev.ID)
        sql = sql & " ," & logOleDB.Val2SqlStr(dev.SerialNo)
        ' Sensor numbers are stored 1-based, so index 0 is written as 1.
        sql = sql & " ," & logOleDB.Val2SqlStr(senserIdx + 1)
        sql = sql & " ," & logOleDB.Val2SqlStr(intTestNo)
        sql = sql & " ," & logOleDB.Val2SqlStr(testDate)
        sql = sql & " ," & logOleDB.Val2SqlStr(testDatePc)
        ' TEST_RESULT receives the current reading (nowconcentration), while CONCENTRATION
        ' receives the concentration argument.
        sql = sql & " ," & logOleDB.Val2SqlStr(nowconcentration)
        sql = sql & " ," & logOleDB.Val2SqlStr(concentration)
        sql = sql & " ," & logOleDB.Val2SqlStr(judge)
        sql = sql & " ," & logOleDB.Val2SqlStr(dev.SendNo)
        sql = sql & " ," & logOleDB.Val2SqlStr(threshold)
        sql = sql & " ," & logOleDB.Val2SqlStr(openB)
        sql = sql & ")"
        logOleDB.ExecuteSql(sql)

    End Sub

    Public Function PollingEnable(ByVal IsEnable As Boolean) As Integer
        Dim frm As Form, cb As Boolean
        If IsEnable Then
            ' Returns -1 without changing polling state if a solenoid, cylinder or config form is
            ' owned, or a device form still has OK enabled.
            For Each frm In OwnedForms
                If TypeOf frm Is frmSolenoid Or TypeOf frm Is frmCylinder Or TypeOf frm Is frmConfig Then
                    Return -1
                ElseIf TypeOf frm Is frmDevice Then
                    If DirectCast(frm, frmDevice).btnOK.Enabled Then
                        Return -1
                    End If
                End If
            Next
            ' Commands are re-enabled only when no device is downloading, but m_Polling is set
            ' True in both cases.
            cb = ReviewProgramStatus()
            If cb Then
                CommandEnable(0)
            End If
            m_Polling = True
        Else
            ' Any other thread name or command returns -2 with nothing changed. After the abort,
            ' m_Polling is cleared before a new thread named Polling is started.
            If m_PollingThread.Name = "Polling" And m_PollingThreadCommand = "CradleCheck" Then
                m_PollingThread.Abort()
                m_Polling = False
                m_PollingThread = New System.Threading.Thread(AddressOf Polling)

                m_PollingThread.IsBackground = True
                m_PollingThread.Name = "Polling"
                m_PollingThread.Start()
                CommandEnable(-1)
                Status = EnumStatus.POLLING_STOPPED
                SetPortSignal = False
            Else
                Return -2
            End If
        End If
        Return 0
    End Function

    Public Function checkStatus(ByVal sts As BaseDevice.EnumStatus) As Boolean
        Dim bdev As BaseDevice


        checkStatus = False
        ' Returns True at the first matching device; an empty device list gives False.
        For Each bdev In g_Stations.ItemFromAddress(1).Devices
            If bdev.Status = sts Then
                checkStatus = True
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' True means standby, False means a download is in progress.
    ''' </summary>
    Private Function ReviewProgramStatus() As Boolean
        If checkStatus(BaseDevice.EnumStatus.Download) Then
            Status = EnumStatus.DOWNLOAD
            Return False
        Else
            Status = EnumStatus.STANDBY
            Return True
        End If
    End Function

End Class
