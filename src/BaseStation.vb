''' <summary>
''' Models a station that holds numbered cradles and the devices docked in them. The nested
''' deviceCollection stores BaseDevice objects, links each added device back to its owning station,
''' and offers linear lookups by cradle channel, serial number or ID. Per-cradle state lives in
''' parallel arrays that share one zero-based cradle index. Each numbered command has a field
''' exposed read-only, alongside MustOverride Read/Write functions for the same command that every
''' concrete station must supply. ConvertUnit is a separate helper that scales values between two
''' units and looks up gas and alarm tables in the system database.
''' </summary>
Public MustInherit Class BaseStation : Inherits BaseCommunication

    ''' <summary>
    ''' Typed wrapper over CollectionBase; m_Station is set only in the constructor and is stamped
    ''' onto each device as it is added, so every device added here points at the same station.
    ''' </summary>
    Public Class deviceCollection : Inherits CollectionBase
        Private m_Station As BaseStation
        Public Sub New(ByVal station As BaseStation)
            Me.m_Station = station
        End Sub

        ''' <summary>
        ''' Returns the zero-based position from List.Add, then sets the device's Station so the
        ''' device can reach its owner; removing the device later does not clear that link.
        ''' </summary>
        Public Function Add(ByVal device As BaseDevice) As Integer
            Dim value As Integer = List.Add(device)
            device.Station = Me.m_Station
            Return value
        End Function

        Public Sub Remove(ByVal idx As Integer)
            ' Out-of-range indexes, including any index on an empty list, are ignored instead of
            ' raising an error.
            If idx > Count - 1 Or idx < 0 Then Exit Sub
            List.RemoveAt(idx)
        End Sub

        Public Sub RemoveByID(ByVal id As Integer)
            ' GetIndexByID returns -1 when no device matches, so an unknown ID leaves the list
            ' unchanged; with duplicate IDs only the first match is removed.
            Dim idx As Integer = GetIndexByID(id)
            If Not idx < 0 Then List.RemoveAt(idx)
        End Sub

        Default Public ReadOnly Property Item(ByVal idx As Integer) As BaseDevice
            Get
                ' Unlike Remove, this does no range check, so CollectionBase throws
                ' ArgumentOutOfRangeException for a bad index.
                Return CType(List.Item(idx), BaseDevice)
            End Get
        End Property

        Public ReadOnly Property ItemByCradleChannel(ByVal channel As Integer) As BaseDevice
            Get
                ' Linear scan that returns the first device on the channel, or Nothing when none
                ' matches; the serial number and ID lookups below follow the same rule.
                For Each item As BaseDevice In List
                    If item.CradleChannel = channel Then
                        Return item
                    End If
                Next
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property ItemBySerialNo(ByVal serialNo As String) As BaseDevice
            Get
                For Each item As BaseDevice In List
                    If item.SerialNo = serialNo Then
                        Return item
                    End If
                Next
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property ItemByID(ByVal id As String) As BaseDevice
            Get
                For Each item As BaseDevice In List
                    If item.ID = id Then
                        Return item
                    End If
                Next
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property GetIndexByCradleChannel(ByVal channel As Integer) As Integer
            Get
                Dim I As Integer
                ' Counts 1 to Count and reads I - 1, so the returned position is zero-based; an
                ' empty list skips the loop and yields -1. Example: a match on the third device
                ' returns 2.
                For I = 1 To List.Count
                    If List.Item(I - 1).CradleChannel = channel Then
                        Return I - 1
                    End If
                Next
                Return -1
            End Get
        End Property

        Public ReadOnly Property GetIndexBySerialNo(ByVal serialNo As String) As Integer
            Get
                Dim I As Integer
                For I = 1 To List.Count
                    If List.Item(I - 1).SerialNo = serialNo Then
                        Return I - 1
                    End If
                Next
                Return -1
            End Get
        End Property

        Public ReadOnly Property GetIndexByID(ByVal id As Integer) As Integer
            Get
                Dim I As Integer
                For I = 1 To List.Count
                    ' List.Item returns Object, so the id member is resolved late, at run time;
                    ' the -1 result is what RemoveByID treats as no match.
                    If List.Item(I - 1).id = id Then
                        Return I - 1
                    End If
                Next
                Return -1
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Values run 0 to 4 in declaration order, so an element of m_CradleStatus that was never set
    ''' reads as STS_NORMAL.
    ''' </summary>
    Public Enum EnumStatus
        STS_NORMAL
        STS_ERROR
        STS_RESET
        STS_COPY
        STS_FAILURE
    End Enum

    Public Enum EnumErrString
        ''' <summary>
        ''' DuplicateSerialNo is pinned to -1, so Standby takes the next value, 0, which is also
        ''' what a freshly allocated m_CradleErrString element holds.
        ''' </summary>
        DuplicateSerialNo = -1
        [Standby]
    End Enum

    ''' <summary>
    ''' OFF is 0 and OFF_TIMEOUT is 7; CradleLEDWrite takes one of these values per cradle.
    ''' </summary>
    Public Enum EnumLED
        [OFF]
        [GREEN]
        [RED]
        [ORANGE]
        [BLINK_GREEN]
        [BLINK_RED]
        [BLINK_ORANGE]
        [OFF_TIMEOUT]
    End Enum

#Region "Member variables"
    Protected m_Address As Integer
    Protected m_StationName As String
    Protected m_CradleCount As Short
    Protected m_SolenoidCount As Short
    Protected m_CylinderCount As Short
    ''' <summary>
    ''' Shared, so one counter is common to every instance of every derived station type.
    ''' </summary>
    Protected Shared m_Cnt As Integer = 0

    ''' <summary>
    ''' Parallel per-cradle arrays indexed by the same zero-based cradle index; they are declared
    ''' without a size, so they must be allocated before the indexed properties below are read or
    ''' written.
    ''' </summary>
    Protected m_CradleStatus() As EnumStatus
    Protected m_CradleErrString() As EnumErrString
    Protected m_CradleSerialNo() As String
    Protected m_CradleErrorCount() As Short

    ''' <summary>
    ''' Field initializers run after the base constructor, so Me already refers to the station being
    ''' built when the collection captures it.
    ''' </summary>
    Protected m_Devices As New deviceCollection(Me)
#End Region

#Region "0: Electromagnetic_Valve Control"
    Protected m_ElectromagneticValveControl As StructureCommandResponse3
#End Region

#Region "1: Cradle_Timeout(A) Control"
    Protected m_CradleTimeoutAControl As StructureCommandResponse16
#End Region

#Region "2: Assigned_Cradle Control"
    Protected m_AssignedCradleControl As StructureCommandResponse3
#End Region

#Region "3: Device_Connection Confirm"
    Protected m_DeviceConnectionConfirm As StructureCommandResponse9
#End Region

#Region "4: LED ON/OFF"
    Protected m_LEDOnOff As StructureCommandResponse14
#End Region

#Region "5: Cradle LED"
    ''' <summary>
    ''' Ten elements, 0 to 9; the CradleLED property maps cradle numbers 1 to 10 onto them.
    ''' </summary>
    Protected m_CradleLED(9) As StructureCommandResponse4
#End Region

#Region "8: Device_Memory Transmit Confirm"
    Protected m_DeviceMemoryTransmitConfirm As StructureCommandResponse17
#End Region

#Region "62: Balve Pomp"
    Protected m_ValvePump As StructureCommandResponse4
#End Region

#Region "63: Flow Value Threshold"
    Protected m_FlowValueThreshold As StructureCommandResponse21
#End Region

#Region "99: D/M Reset"
    Protected m_DMReset As StructureCommandResponse11
#End Region

#Region "100: Check_Complete(confirm completion)"
    Protected m_Complete As StructureCommandResponse18
#End Region


#Region "Properties"
    Public ReadOnly Property Address() As Integer
        Get
            Return m_Address
        End Get
    End Property
    Public ReadOnly Property StationName() As String
        Get
            Return m_StationName
        End Get
    End Property
    Public ReadOnly Property CradleCount() As Short
        Get
            Return m_CradleCount
        End Get
    End Property

    Public ReadOnly Property SolenoidCount() As Short
        Get
            Return m_SolenoidCount
        End Get
    End Property

    Public ReadOnly Property CylinderCount() As Short
        Get
            Return m_CylinderCount
        End Get
    End Property

    ''' <summary>
    ''' No bounds check: idx is the zero-based cradle index and must lie within the allocated array,
    ''' as for the three indexed properties that follow.
    ''' </summary>
    Public Property CradleStatus(ByVal idx As Integer) As EnumStatus
        Get
            Return m_CradleStatus(idx)
        End Get
        Set(ByVal Value As EnumStatus)
            m_CradleStatus(idx) = Value
        End Set
    End Property

    Public Property CradleErrString(ByVal idx As Integer) As EnumErrString
        Get
            Return m_CradleErrString(idx)
        End Get
        Set(ByVal Value As EnumErrString)
            m_CradleErrString(idx) = Value
        End Set
    End Property

    Public Property CradleSerialNo(ByVal idx As Integer) As String
        Get
            Return m_CradleSerialNo(idx)
        End Get
        Set(ByVal Value As String)
            m_CradleSerialNo(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' Being the default property, station(i) on a BaseStation reads or writes the error count of
    ''' cradle index i.
    ''' </summary>
    Default Public Property CradleErrorCount(ByVal idx As Integer) As Short
        Get
            Return m_CradleErrorCount(idx)
        End Get
        Set(ByVal Value As Short)
            m_CradleErrorCount(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the collection does not update Station on its devices; each device keeps the
    ''' station that its collection was built with.
    ''' </summary>
    Public Property Devices() As deviceCollection
        Get
            Return Me.m_Devices
        End Get
        Set(ByVal Value As deviceCollection)
            Me.m_Devices = Value
        End Set
    End Property

#Region "0: Electromagnetic_Valve Control"
    Public ReadOnly Property ElectromagneticValveControl() As StructureCommandResponse3
        Get
            Return m_ElectromagneticValveControl
        End Get
    End Property
#End Region

#Region "1: Cradle_Timeout(A) Control"
    Public ReadOnly Property CradleTimeoutAControl() As StructureCommandResponse16
        Get
            Return m_CradleTimeoutAControl
        End Get
    End Property
#End Region

#Region "2: Assigned_Cradle Control"
    Public ReadOnly Property AssignedCradleControl() As StructureCommandResponse3
        Get
            Return m_AssignedCradleControl
        End Get
    End Property
#End Region

#Region "3: Device_Connection Confirm"
    Public ReadOnly Property DeviceConnectionConfirm() As StructureCommandResponse9
        Get
            Return m_DeviceConnectionConfirm
        End Get
    End Property
#End Region

#Region "4: LED ON/OFF"
    Public ReadOnly Property LEDOnOff() As StructureCommandResponse14
        Get
            Return m_LEDOnOff
        End Get
    End Property
#End Region

#Region "5: Cradle LED"
    Public ReadOnly Property CradleLED(ByVal Cradle As Integer) As StructureCommandResponse4
        Get
            ' Cradle is one-based: cradle 1 reads element 0 and cradle 10 reads element 9, while 0
            ' or 11 throws IndexOutOfRangeException.
            Return m_CradleLED(Cradle - 1)
        End Get
    End Property
#End Region

#Region "8: Device_Memory Transmit Confirm"
    Public ReadOnly Property DeviceMemoryTransmitConfirm() As StructureCommandResponse17
        Get
            Return m_DeviceMemoryTransmitConfirm
        End Get
    End Property
#End Region

#Region "62: Balve Pomp"
    Public ReadOnly Property ValvePump() As StructureCommandResponse4
        Get
            Return m_ValvePump
        End Get
    End Property
#End Region

#Region "63: Flow Value Threshold"
    Public ReadOnly Property FlowValueThreshold() As StructureCommandResponse21
        Get
            Return m_FlowValueThreshold
        End Get
    End Property
#End Region

#Region "99: D/M Reset"
    Public ReadOnly Property DMReset() As StructureCommandResponse11
        Get
            Return m_DMReset
        End Get
    End Property
#End Region

#Region "100: Check_Complete(confirm completion)"
    Public ReadOnly Property [Check]() As StructureCommandResponse18
        Get
            Return m_Complete
        End Get
    End Property
#End Region

#End Region

#Region "Methods"

#Region "0: Electromagnetic_Valve Control"
    ''' <summary>
    ''' Each numbered command has abstract Read and/or Write functions returning Integer that every
    ''' concrete station must implement; the ones taking cradleChannel address a single cradle.
    ''' </summary>
    Public MustOverride Function ElectromagneticValveControlRead() As Integer
    Public MustOverride Function ElectromagneticValveControlWrite(ByVal valveOpenFlag As String) As Integer
#End Region

#Region "1: Cradle_Timeout(A) Control"
    Public MustOverride Function CradleTimeoutAControlRead() As Integer
    Public MustOverride Function CradleTimeoutAControlWrite(ByVal valveTimeOutA As Short, ByVal valveTimeOutB As Short) As Integer
#End Region

#Region "2: Assigned_Cradle Control"
    Public MustOverride Function AssignedCradleControlRead() As Integer
    Public MustOverride Function AssignedCradleControlWrite(ByVal valvePollingFlag As String) As Integer
#End Region

#Region "3: Device_Connection Confirm"
    Public MustOverride Function DeviceConnectionConfirmRead(ByVal cradleChannel As Integer) As Integer
#End Region

#Region "4: LED ON/OFF"
    Public MustOverride Function LEDOnOffWrite(ByVal LED1 As Short, ByVal LED2 As Short) As Integer
#End Region

#Region "5: Cradle LED"
    Public MustOverride Function CradleLEDRead(ByVal Cradle As Integer) As Integer
    Public MustOverride Function CradleLEDWrite(ByVal Cradle As Integer, ByVal Led As EnumLED) As Integer
#End Region

#Region "8: Device_Memory Transmit Confirm"
    Public MustOverride Function DeviceMemoryTransmitConfirmRead(ByVal cradleChannel As Integer) As Integer
#End Region

#Region "62: Balve Pomp"
    Public MustOverride Function ValvePumpRead(ByVal cradleChannel As Integer) As Integer
    Public MustOverride Function ValvePumpWrite(ByVal cradleChannel As Integer, ByVal value As Integer) As Integer
#End Region

#Region "63: Flow Value Threshold"
    Public MustOverride Function FlowValueThresholdRead(ByVal cradleChannel As Integer) As Integer
#End Region

#Region "99: D/M Reset"
    Public MustOverride Function DMResetWrite(ByVal cradleChannel As Integer) As Integer
#End Region

#Region "100: Check_Complete(confirm completion)"
    ''' <summary>
    ''' Unlike the other commands, this returns Boolean and takes the command text in cmd.
    ''' </summary>
    Public MustOverride Function CheckComplete(ByVal cradleChannel As Integer, ByVal cmd As String) As Boolean
#End Region

#End Region

End Class
''' <summary>
''' Stateless helper; each database function opens its own connection and disconnects it in Finally,
''' even when the query throws.
''' </summary>
Public Class ConvertUnit
    ''' <summary>
    ''' Multiplies by exLimit, while LEL2VOL divides by it, so the two undo each other. Example: vol
    ''' 2 with exLimit 50 gives 100, and LEL2VOL(100, 50) gives 2. Because these are Single values,
    ''' an exLimit of 0 makes LEL2VOL return infinity or NaN instead of throwing.
    ''' </summary>
    Public Function VOL2LEL(ByVal vol As Single, ByVal exLimit As Single) As Single
        Return vol * exLimit
    End Function

    Public Function LEL2VOL(ByVal lel As Single, ByVal exLimit As Single) As Single
        Return lel / exLimit
    End Function

    Public Function isHC(ByVal GasName As String, ByVal unit As String) As Short
        Dim strSql As String
        Dim OleCon As General.OleDbCon = Nothing

        Try
            OleCon = New General.OleDbCon(g_SysDataLocation, "<db-password>", 1000, 10)

            ' Apostrophes in both inputs are doubled so that they stay inside the SQL string
            ' literals.
            strSql = "SELECT COUNT(*) FROM M_GAS WHERE LEL > 0 AND SYMBOL ='" & Replace(GasName, "'", "''") & "' AND UNIT ='" & Replace(unit, "'", "''") & "'"

            ' Assigning to the function name stores the row count; only zero versus non-zero
            ' matters below.
            isHC = CType(OleCon.SelectSqlScalar(strSql), Short)

            If isHC = 0 Then Return 0
            ' A match reports 1 when unit equals %LEL and 2 for any other unit; when no row
            ' matches, the function has already returned 0.
            If unit = "%LEL" Then
                Return 1
            Else
                Return 2
            End If
        Finally
            If Not OleCon Is Nothing Then
                OleCon.Disconnect()
                OleCon = Nothing
            End If
        End Try

    End Function

    Public Function PairHC(ByVal GasName As String, ByVal unit As String) As Short
        Dim strSql As String
        Dim OleRead As OleDb.OleDbDataReader
        Dim OleCon As General.OleDbCon = Nothing

        ' -1 remains the result when no row matches.
        PairHC = -1
        Try
            OleCon = New General.OleDbCon(g_SysDataLocation, "<db-password>", 1000, 10)

            ' Looks for an alarm definition with the same sensor but a different unit; with
            ' several matches only the first row read is used, and no ORDER BY fixes which row
            ' that is.
            strSql = "SELECT ID FROM M_ALARMDEF WHERE SENSOR ='" & Replace(GasName, "'", "''") & "' AND UNIT <>'" & Replace(unit, "'", "''") & "'"

            OleRead = OleCon.SelectSql(strSql)

            If OleRead.Read Then
                ' GetValue returns Object, which is converted to Short on assignment.
                PairHC = OleRead.GetValue(0)
            End If
            OleRead.Close()

            Return PairHC
        Finally
            If Not OleCon Is Nothing Then
                OleCon.Disconnect()
                OleCon = Nothing
            End If
        End Try

    End Function

End Class
