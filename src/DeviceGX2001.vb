''' <summary>
''' Configures a GX-2001 on top of DeviceGX2003: port from shared settings, four sensors, five
''' sensor commands, and m_Sensor sized to five.
''' </summary>
Public Class DeviceGX2001 : Inherits DeviceGX2003

    Public Sub New(ByVal cdlChannel As Short)
        MyBase.New(cdlChannel)

        PortName = mdlCalibrationStation.g_Setting.Port

        m_SensorCount = 4
        m_SensorCmdCount = 5
        m_SensorDataCount = 4

        m_Model = "GX-2001"

        m_CradleChannel = CdlChannel
        ReDim m_Sensor(0 To m_SensorCmdCount - 1)

    End Sub

End Class
