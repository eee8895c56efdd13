' Reads and writes device records in the calibration database and manages device windows for the
' main form. Each database method opens its own connection, builds SQL with values quoted through
' Val2SqlStr, and disconnects in a Finally block. Errors go to the application log, and a generic
' message is added to the log list. Window work requested from other threads is passed to the
' form's thread with BeginInvoke.
Option Strict Off
Option Explicit On
Imports System
Imports System.Data.Common
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports CalibrationStation.General

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Returns the latest LOAD_DATE logged for the serial number, or the midnight default date when
	''' the serial has no rows; on an exception the function also returns the default Date.
	''' </summary>
	Private Function getLastLoadDate(ByVal SerialNo As String) As DateTime
		Dim strSQL As String
		Dim msg As String
        Dim dbCon As OleDbCon = Nothing
		Dim vT As Object
		Dim vLastLoadDate As Date
		
		vLastLoadDate = #12:00:00 AM#
		
        Try
            dbCon = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
            strSQL = "SELECT MAX(LOAD_DATE) AS LAST_LOAD_DATE"
            strSQL = strSQL & " FROM T_LOG_HEAD"
            strSQL = strSQL & " WHERE SERIAL_NO = " & dbCon.Val2SqlStr(SerialNo)
            vT = dbCon.SelectSqlScalar(strSQL)
			' MAX over zero matching rows yields DBNull, not an empty result, so it is mapped to
			' the default date before CDate can fail on it.
			If vT Is System.DBNull.Value Then
				vLastLoadDate = #12:00:00 AM#
			Else
				vLastLoadDate = CDate(vT)
			End If
			getLastLoadDate = vLastLoadDate
			Exit Function
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            msg = g_ClsAppMessage.GetMessage("Message000")
            WriteLogList(1, msg)
            Exit Function
        Finally
            If dbCon IsNot Nothing Then
                dbCon.Disconnect()
                dbCon = Nothing
            End If
        End Try
		
		
	End Function
	
	
	' This function checks wether the serial no is there in the conected
	' rack.If it has ,it will open up the respective window, if routine is on.
	'if it is maintanance / load mode there is no point on opening up and
	'CloseWindow. So send only if routine is running.
	
	Private Sub CheckDeviceWin(ByVal serialNo As String)
		' BeginInvoke queues the call on the form's UI thread and returns at once, so callers on
		' worker threads never touch the device form directly.
		BeginInvoke(New DelegateStr(AddressOf CheckDeviceWin_), serialNo)
	End Sub
	
	Private Sub CheckDeviceWin_(ByVal serialNo As String)
		Dim f As frmDevice
		f = GetDeviceFormBySerialNo(serialNo)
		If f Is Nothing = False Then
			' Only a form whose OK button is enabled is closed on eject.
			If f.btnOK.Enabled = True Then
				f.CloseByDeviceEject()
			End If
		End If
	End Sub
	
	Private Sub EnableMenuCheck()
		' OwnedForms is an empty array when no child window is open, so GetUpperBound(0) is -1;
		' menus and commands are re-enabled only then.
		If OwnedForms.GetUpperBound(0) < 0 Then
			EnableMenu(True)
			CommandEnable(0)
		End If
	End Sub
	
	
	''' <summary>
	''' Registers the device in T_DEVICE if its serial number is new, then stores the computed ID on
	''' the device. Returns 0 on success or ThreadAbortException, and -10 on any other error.
	''' </summary>
	Private Function PreInsertDeviceLog(ByVal dev As BaseDevice) As Integer
		Dim dbCon As OleDbCon = Nothing
		Dim strSQL As String
		Dim msg As String
		Dim lID As Integer
		
		Try
            dbCon = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
            dbCon.BeginTrans()

            Try
                'GET NEW_ID
                strSQL = "SELECT MAX(ID)+1 AS NEW_ID"
                strSQL = strSQL & " FROM T_DEVICE"
                ' An empty T_DEVICE makes MAX(ID)+1 return DBNull, so numbering starts at 1.
                If dbCon.SelectSqlScalar(strSQL) Is System.DBNull.Value Then
                    lID = 1
                Else
                    lID = CInt(dbCon.SelectSqlScalar(strSQL))
                End If
                'CHECK SERIAL_NO
                strSQL = "SELECT COUNT(*) AS NEW_ONE"
                strSQL = strSQL & " FROM T_DEVICE WHERE SERIAL_NO = " & dbCon.Val2SqlStr(dev.SerialNo)
                If dbCon.SelectSqlScalar(strSQL) = 0 Then
                    strSQL = "INSERT INTO T_DEVICE"
                    strSQL = strSQL & " (ID, SEND_NO, MODEL, SERIAL_NO, STATION, [USER], DATE_TIME, SNO, ROM_NO, LOAD_DATE, CRADLE)"
                    strSQL = strSQL & " VALUES ("
                    strSQL = strSQL & " " & lID & ""
                    ' SEND_NO starts at -1, and ROM_NO is filled with five spaces at first insert.
                    strSQL = strSQL & " ,-1"
                    strSQL = strSQL & " ," & dbCon.Val2SqlStr(dev.Model())
                    strSQL = strSQL & " ," & dbCon.Val2SqlStr(dev.SerialNo())
                    strSQL = strSQL & " ," & dbCon.Val2SqlStr(dev.StationID.Read)
                    strSQL = strSQL & " ," & dbCon.Val2SqlStr(dev.UserID.Read)
                    strSQL = strSQL & " ," & dbCon.Val2SqlStr(Now())
                    strSQL = strSQL & " ," & dbCon.Val2SqlStr(dev.TemporarySerialNumber().Read)
                    strSQL = strSQL & " ," & dbCon.Val2SqlStr("     ")
                    strSQL = strSQL & " ," & dbCon.Val2SqlStr(Now())
                    strSQL = strSQL & " ," & dbCon.Val2SqlStr(dev.CradleChannel)
                    strSQL = strSQL & ")"
                    dbCon.ExecuteSql(strSQL)
                End If
                ' The commit happens before the Finally disconnect, so the insert is committed
                ' before the connection closes.
                dbCon.CommitTrans()

                dev.ID = lID
            Finally
                If dbCon IsNot Nothing Then
                    dbCon.Disconnect()
                    dbCon = Nothing
                End If
            End Try

        Catch thread As ThreadAbortException
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            msg = g_ClsAppMessage.GetMessage("Message000")
            WriteLogList(1, msg)
            PreInsertDeviceLog = -10
        End Try
	End Function
End Class
