' Waits for devices to confirm a memory transfer by polling the station at address 1.
' DeviceMemoryUpdate flushes one device, then repeatedly calls DeviceMemoryTransmitConfirmRead and
' checks DeviceMemoryTransmitConfirm.Read until it is True or ten minutes pass. UpdateCheck does
' the same for a batch, visiting each pending device in turn and lowering a shared count until
' none remain. Both sleep before every read, 30 seconds for GX-2001 and one second otherwise, and
' both test the confirm flag only after a read call.
Option Strict Off
Option Explicit On

Imports CalibrationStation.General
Imports System.Threading

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Gives ERROR_SUCCESS once confirmed, ERROR_FAIL if the flush fails or the deadline passes,
    ''' and COMMUNICATION_ERROR if a confirm read fails with anything other than a timeout.
    ''' </summary>
    Public Function DeviceMemoryUpdate(ByVal dev As BaseDevice) As Integer

        Dim EndTime As Date
        Dim Res As Integer
        Dim msg As String

        Try
            ' Polling starts only after a successful flush, so a failed flush returns at once
            ' without waiting.
            Res = dev.FlushMemoryDataUpdate
            If Res <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS Then
                msg = g_ClsAppMessage.GetMessage("Message061")
                g_MainForm.WriteLogList(AppLog.EnumLogMode.RELEASE, msg)
                Return BaseCommunication.EnumErrorCode.ERROR_FAIL
            End If


            'Waiting loop
            EndTime = DateAndTime.Now.AddMinutes(10)
            ' The sleep comes before the read, so even an instant confirmation costs one sleep. A
            ' GX-2001 gets about 20 reads in ten minutes, other models about 600.
            While DateAndTime.Now < EndTime

                If dev.Model = "GX-2001" Then
                    Thread.Sleep(30000)
                Else
                    Thread.Sleep(1000)
                End If

                Res = g_Stations.ItemFromAddress(1).DeviceMemoryTransmitConfirmRead(dev.CradleChannel)

                ' BaseCommunication.EnumErrorCode.ERROR_TIMEOUT means keep waiting, not failure.
                If Res <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS And Res <> BaseCommunication.EnumErrorCode.ERROR_TIMEOUT Then
                    msg = g_ClsAppMessage.GetMessage("Message061")
                    g_MainForm.WriteLogList(AppLog.EnumLogMode.RELEASE, msg)
                    Return General.EnumResult.COMMUNICATION_ERROR
                End If

                ' The flag is also checked after a timeout result, and a False flag keeps the loop
                ' going.
                With g_Stations.ItemFromAddress(1).DeviceMemoryTransmitConfirm
                    If .Read = True Then
                        Return BaseCommunication.EnumErrorCode.ERROR_SUCCESS
                    End If
                End With
            End While

            Return BaseCommunication.EnumErrorCode.ERROR_FAIL

        Catch ThreadEx As System.Threading.ThreadAbortException
            Throw ThreadEx
        Catch Ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.Release, Ex.Message & vbCrLf & Ex.StackTrace)
            Throw Ex
        End Try

    End Function
    ''' <summary>
    ''' Polls pending devices until DevCnt reaches zero. DevCnt is ByRef so the caller sees what is
    ''' left, and devices still pending at the timeout get General.EnumResult.TIMEOUT.
    ''' </summary>
    Private Function UpdateCheck(ByRef DevCnt As Integer) As Integer

        Dim dev As BaseDevice
        Dim EndTime As Date
        Dim Res As Integer
        Dim msg As String

        ' There is one deadline for the whole batch, not one per device.
        EndTime = DateAndTime.Now.AddMinutes(10)
        While DevCnt <> 0

            ' The deadline is tested only between passes, so a started pass runs to its end. With
            ' three pending GX-2001 devices, a pass takes at least 90 seconds.
            If DateAndTime.Now >= EndTime Then
                For Each dev In g_Stations.ItemFromAddress(1).Devices
                    ' Only devices still pending are marked TIMEOUT. Devices that finished or
                    ' failed keep their err.
                    If dev.err = BaseCommunication.EnumErrorCode.ERROR_SUCCESS And dev.booleanTmp = True Then dev.err = General.EnumResult.TIMEOUT
                Next
                msg = g_ClsAppMessage.GetMessage("Message576")
                WriteLogList(AppLog.EnumLogMode.RELEASE, msg)
                Return BaseCommunication.EnumErrorCode.ERROR_FAIL
            End If

            For Each dev In g_Stations.ItemFromAddress(1).Devices

                Try

                    ' A device is pending only while both conditions hold.
                    If dev.err = BaseCommunication.EnumErrorCode.ERROR_SUCCESS And dev.booleanTmp = True Then

                        If dev.Model = "GX-2001" Then
                            Thread.Sleep(30000)
                        Else
                            Thread.Sleep(1000)
                        End If

                        ' Unlike DeviceMemoryUpdate, a timeout result here counts as a failure.
                        Res = g_Stations.ItemFromAddress(1).DeviceMemoryTransmitConfirmRead(dev.CradleChannel)

                        If Res <> BaseCommunication.EnumErrorCode.ERROR_SUCCESS Then
                            msg = g_ClsAppMessage.GetMessage("Message061")
                            WriteLogList(AppLog.EnumLogMode.RELEASE, msg)
                            dev.err = General.EnumResult.COMMUNICATION_ERROR
                            ' The vbObjectError + 513 number tells the handler below that this error is
                            ' already logged, so err stays General.EnumResult.COMMUNICATION_ERROR rather than becoming
                            ' General.EnumResult.SYSTEM_ERROR.
                            Err.Raise(vbObjectError + 513, , msg)
                        End If

                        With g_Stations.ItemFromAddress(1).DeviceMemoryTransmitConfirm
                            If .Read = True Then
                                ' Clearing booleanTmp takes the device out of later passes and out
                                ' of timeout marking.
                                dev.booleanTmp = False
                                DevCnt -= 1
                            End If
                        End With

                    End If

                Catch ex As Exception
                    If Err.Number <> vbObjectError + 513 Then
                        dev.err = General.EnumResult.SYSTEM_ERROR
                        dev.ErrDescription = "UpdateCheck() " & ex.Message
                    End If
                    ' Any failure also drops the device from the count, and its err is no longer
                    ' BaseCommunication.EnumErrorCode.ERROR_SUCCESS, so later passes skip it.
                    DevCnt -= 1
                End Try

            Next
        End While

        ' Success only means the count reached zero, and individual devices may still carry errors
        ' in err.
        Return BaseCommunication.EnumErrorCode.ERROR_SUCCESS

    End Function

End Class
