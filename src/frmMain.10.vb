Option Strict Off
Option Explicit On

Imports CalibrationStation.General
Imports System.Threading

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    Public Function DeviceMemoryUpdate(ByVal dev As BaseDevice) As Integer

        Dim EndTime As Date
        Dim Res As Integer
        Dim msg As String

        Try
            Res = dev.FlushMemoryDataUpdate
            If Res <> RTN_OK Then
                msg = g_ClsAppMessage.GetMessage("Message061")
                g_MainForm.WriteLogList(Severity.ERR, msg)
                Return RTN_ERR
            End If


            'Waiting loop
            EndTime = DateAndTime.Now.AddMinutes(10)
            While DateAndTime.Now < EndTime

                If dev.Model = "GX-2001" Then
                    ' GX-2001 is polled every 30 s, so at most about 20 polls fit in ten minutes.
                    Thread.Sleep(30000)
                Else
                    Thread.Sleep(1000)
                End If

                Res = g_Stations.ItemFromAddress(STATION_ADDR).DeviceMemoryTransmitConfirmRead(dev.CradleChannel)

                ' RTN_NOCHG means keep waiting, not failure.
                If Res <> RTN_OK And Res <> RTN_NOCHG Then
                    msg = g_ClsAppMessage.GetMessage("Message061")
                    g_MainForm.WriteLogList(Severity.ERR, msg)
                    Return RTN_ERR_RESP
                End If

                With g_Stations.ItemFromAddress(STATION_ADDR).DeviceMemoryTransmitConfirm
                    If .Read = True Then
                        Return RTN_OK
                    End If
                End With
            End While

            Return RTN_ERR

        Catch ThreadEx As System.Threading.ThreadAbortException
            Throw ThreadEx
        Catch Ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.Release, Ex.Message & vbCrLf & Ex.StackTrace)
            Throw Ex
        End Try

    End Function
    ''' <summary>
    ''' Polls pending devices until DevCnt reaches zero. DevCnt is ByRef so the caller sees what is
    ''' left, and devices still pending at the timeout get RTN_ERR_TIMEOUT.
    ''' </summary>
    Private Function UpdateCheck(ByRef DevCnt As Integer) As Integer

        Dim dev As BaseDevice
        Dim EndTime As Date
        Dim Res As Integer
        Dim msg As String

        EndTime = DateAndTime.Now.AddMinutes(10)
        While DevCnt <> 0

            ' The limit is checked only between passes, and each pending device adds its own
            ' sleep, so a pass can run past ten minutes.
            If DateAndTime.Now >= EndTime Then
                For Each dev In g_Stations.ItemFromAddress(STATION_ADDR).Devices
                    If dev.err = RTN_OK And dev.booleanTmp = True Then dev.err = RTN_ERR_TIMEOUT
                Next
                msg = g_ClsAppMessage.GetMessage("Message576")
                WriteLogList(Severity.ERR, msg)
                Return RTN_ERR
            End If

            For Each dev In g_Stations.ItemFromAddress(STATION_ADDR).Devices

                Try

                    If dev.err = RTN_OK And dev.booleanTmp = True Then

                        If dev.Model = "GX-2001" Then
                            Thread.Sleep(30000)
                        Else
                            Thread.Sleep(1000)
                        End If

                        Res = g_Stations.ItemFromAddress(STATION_ADDR).DeviceMemoryTransmitConfirmRead(dev.CradleChannel)

                        If Res <> RTN_OK Then
                            msg = g_ClsAppMessage.GetMessage("Message061")
                            WriteLogList(Severity.ERR, msg)
                            dev.err = RTN_ERR_RESP
                            ' The LNG_ERR number tells the handler below that this error is
                            ' already logged, so err stays RTN_ERR_RESP rather than becoming
                            ' RTN_ERR_CRITICAL.
                            Err.Raise(LNG_ERR, , msg)
                        End If

                        With g_Stations.ItemFromAddress(STATION_ADDR).DeviceMemoryTransmitConfirm
                            If .Read = True Then
                                dev.booleanTmp = False
                                DevCnt -= 1
                            End If
                        End With

                    End If

                Catch ex As Exception
                    If Err.Number <> LNG_ERR Then
                        dev.err = RTN_ERR_CRITICAL
                        dev.ErrDescription = "UpdateCheck() " & ex.Message
                    End If
                    ' Any failure also drops the device from the count, and its err is no longer
                    ' RTN_OK, so later passes skip it.
                    DevCnt -= 1
                End Try

            Next
        End While

        Return RTN_OK

    End Function

End Class
