''' <summary>
''' Models a sensor device that sits on a station channel. It inherits BaseCommunication and holds
''' the device's identity, its workflow status and one cached response object for each instrument
''' command. It also declares the abstract Read and Write operations that every concrete device
''' class must supply. Callers read and set plain values such as ID, Status, Station and the flow
''' limits through properties. The command response objects are exposed through getter-only
''' properties, so only this class or a subclass can assign those fields. Every abstract operation
''' except CheckComplete returns an Integer. The only concrete logic converts twelve-character
''' yyMMddHHmmss text into a DateTime.
''' </summary>
Public MustInherit Class BaseDevice
    Inherits BaseCommunication

    ''' <summary>
    ''' The values are explicit and do not follow declaration order. BumpFail = 8 and BumpSuccess =
    ''' 10 sit among the bump members, while CalibrationStandby = 5 is declared after them. Any code
    ''' that casts a status to or from Integer relies on these exact numbers, so renumbering a
    ''' member changes what a compared or converted number means.
    ''' </summary>
    Public Enum EnumStatus
        ''' <summary>
        ''' Standby is the value 0, which is what an EnumStatus field holds when it has no
        ''' initializer. m_Status and m_LastStatus therefore both start as Standby.
        ''' </summary>
        Standby = 0
        Download = 1
        BumpStandby = 2
        Bump = 3
        BumpError = 4
        ''' <summary>
        ''' The fail and success results take 8 to 11, interleaved with the calibration values. The
        ''' bump results are the even pair 8 and 10, and the calibration results are 9 and 11, so a
        ''' range test such as "value &gt;= 5" does not isolate calibration states.
        ''' </summary>
        BumpFail = 8
        BumpSuccess = 10
        CalibrationStandby = 5
        Calibration = 6
        CalibrationError = 7
        CalibrationFail = 9
        CalibrationSuccess = 11
        CommunicationError = 12
        ClearLogs = 13
        Discharge = 14
        BumpProcess = 15
        BumpEnd = 16
        Timeout = 17
        CalibrationProcess = 18
        CalibrationInterrupt = 19
        CalibrationEnd = 20
        GasOn = 21
        CalibrationStandbyFail = 22
    End Enum

#Region "device parameters"
#Region "device basic attributes"
    ''' <summary>
    ''' This is a Short with no initializer, so it reads 0 until a value is assigned through
    ''' CradleChannel.
    ''' </summary>
    Protected m_CradleChannel As Short
#End Region

#Region "device common parameters"
    ''' <summary>
    ''' The three counts start at 0 and have only getters. Outside code cannot change them; only
    ''' this class or a subclass can.
    ''' </summary>
    Protected m_SensorCount As Short = 0
    Protected m_SensorCmdCount As Short = 0
    Protected m_SensorDataCount As Short = 0
    ''' <summary>
    ''' There is no initializer, so Model returns Nothing until something assigns the field.
    ''' </summary>
    Protected m_Model As String
    Protected m_SerialNo As String = "" 'Item 7
    ''' <summary>
    ''' The field is stored as a Short, although the CalInterval property exchanges a Single.
    ''' </summary>
    Protected m_CalInterval As Short = 0
    ''' <summary>
    ''' The field starts at -1 rather than the Integer default of 0. A caller can tell it was never
    ''' assigned as long as real IDs are not -1.
    ''' </summary>
    Protected m_ID As Integer = -1
    ''' <summary>
    ''' Like m_ID, it starts at -1 and changes only through the SendNo setter or subclass code.
    ''' </summary>
    Protected m_SendNo As Integer = -1
    ''' <summary>
    ''' This is a reference that stays Nothing until assigned through Station. Nothing in this class
    ''' checks it.
    ''' </summary>
    Protected m_Station As BaseStation
    Protected m_IsSelected As Boolean = False
    ''' <summary>
    ''' There is no initializer, so it holds DateTime.MinValue until set.
    ''' </summary>
    Protected m_AutoPowerOffTime As DateTime
    Protected m_IsAutoPowerOff As Boolean = False
    Protected m_Downloaded As Boolean = False
    Protected m_Status As EnumStatus
    Protected m_LastStatus As EnumStatus

    ''' <summary>
    ''' The array starts as Nothing and is never created in this class. Sensor(idx) throws until an
    ''' array is assigned here.
    ''' </summary>
    Protected m_Sensor() As String 'Item 11
    Protected m_SensorBitNum As Integer

    ''' <summary>
    ''' These three flags have no initializer and so start False. Only their setters change them
    ''' here.
    ''' </summary>
    Protected m_BumpIsFail As Boolean
    Protected m_CalibrationIsFail As Boolean
    Protected m_BumpToCal As Boolean

    ''' <summary>
    ''' Both flow limits start at 0. The setters store any Integer without checking that MiniFlow
    ''' stays at or below MaxFlow.
    ''' </summary>
    Protected m_MiniFlow As Integer
    Protected m_MaxFlow As Integer


    ''' <summary>
    ''' The error code and its description are plain storage. No logic in this class sets or reads
    ''' them.
    ''' </summary>
    Protected m_err As Integer
    Protected m_ErrDescription As String
    ''' <summary>
    ''' This flag is explicitly False at construction and changes only through BumpVer.
    ''' </summary>
    Protected m_BumpVer As Boolean = False

    ''' <summary>
    ''' These three scratch values carry no meaning inside this class. They are only read and
    ''' written through their public properties.
    ''' </summary>
    Protected m_booleanTmp As Boolean
    Protected m_intTmp As Integer
    Protected m_datetimeTmp As DateTime
#End Region
#Region "device basic parameters"
    '100 command
    Protected m_ZeroCalibration As StructureCommandResponse1 'Only this format can keep compatible with the communication response and real time view DGrid(3 logic)
    '101 command
    Protected m_GasCalibration As StructureCommandResponse1
    '102 command
    Protected m_SerialNumber As StructureCommandResponse3
    ''' <summary>
    ''' This field shares StructureCommandResponse3 with m_SerialNumber, m_StationID and m_UserID.
    ''' All four are exposed read-only.
    ''' </summary>
    Protected m_TemporarySerialNumber As StructureCommandResponse3
    '110.111 command
    Protected m_StationID As StructureCommandResponse3
    ''' <summary>
    ''' This field shares its response type with m_StationID, both under the 110/111 command note.
    ''' </summary>
    Protected m_UserID As StructureCommandResponse3
    '120 command
    Protected m_GasCombination As StructureCommandResponse7
    '125 Command
    Protected m_DateTime As StructureCommandResponse6
    '130,132,134,136 command
    Protected m_FirstAlarm As StructureCommandResponse2
    ''' <summary>
    ''' The second, STEL and TWA alarms use the same StructureCommandResponse2 type as m_FirstAlarm.
    ''' Each is exposed through its own getter.
    ''' </summary>
    Protected m_SecondAlarm As StructureCommandResponse2
    Protected m_STELAlarm As StructureCommandResponse2
    Protected m_TWAAlarm As StructureCommandResponse2
    ''' <summary>
    ''' This field also uses StructureCommandResponse2 and sits with the four alarm fields under the
    ''' same command note.
    ''' </summary>
    Protected m_AutoCALDensity As StructureCommandResponse2
    '141 command
    Protected m_FlammablePattern As StructureCommandResponse4
    '142 command
    Protected m_AlarmPattern As StructureCommandResponse5
    '143 command
    Protected m_CalibrationPeriod As StructureCommandResponse4
    ''' <summary>
    ''' This field uses StructureCommandResponse4 like m_CalibrationPeriod, which sits beside it
    ''' under the 143 note.
    ''' </summary>
    Protected m_IntervalTrendCycle As StructureCommandResponse4
    '144 command
    Protected m_IDVisibleOnOff As StructureCommandResponse5
    ''' <summary>
    ''' This field shares StructureCommandResponse5 with m_IDVisibleOnOff, next to it under the 144
    ''' note.
    ''' </summary>
    Protected m_CalibrationPeriodVisibleOnOff As StructureCommandResponse5
    '145 command
    Protected m_CalibrationPeriodCheckMethod As StructureCommandResponse4
    '146 command
    Protected m_LaunchBreakOnOff As StructureCommandResponse5
    ''' <summary>
    ''' The three on/off settings under the 146 note all use StructureCommandResponse5.
    ''' </summary>
    Protected m_AlarmSilenceOnOff As StructureCommandResponse5
    Protected m_ConfirmationBeepOnOff As StructureCommandResponse5
    '147 command
    Protected m_DataLogOverwriteOnOff As StructureCommandResponse5
    '310 command
    Protected m_LCDBacklightTime As StructureCommandResponse4
    '250 command
    Protected m_FlowRegulate As StructureCommandResponse4
    '400 command
    Protected m_NowDensityValue As StructureCommandResponse8
    '407 command
    Protected m_RomNumber As StructureCommandResponse9
    '500 Command
    Protected m_CradleRomNo As StructureCommandResponse9
    '600 command
    Protected m_SUMValue As StructureCommandResponse12
    '700 Command
    Protected m_CradleSUM As StructureCommandResponse12
    '650 command
    Protected m_ADValue As StructureCommandResponse10
    '404 command
    Protected m_DataLogClear As StructureCommandResponse11
    '406 command
    Protected m_PowerOff As StructureCommandResponse11
    '301 command		
    Protected m_DefaultSet As StructureCommandResponse11
    '303 command
    Protected m_SensorDataDefaultSet As StructureCommandResponse11
    '304 command
    Protected m_AlarmPointDefaultSet As StructureCommandResponse11
    '221 command
    Protected m_FlowValueConfirm As StructureCommandResponse12
    '311 command
    Protected m_LCDContrast As StructureCommandResponse4
    '170 comand
    Protected m_LastCalibration As StructureCommandResponse19
    '431 comand
    Protected m_AllGasData As StructureCommandResponse15
    '253 command
    Protected m_ZeroChase As StructureCommandResponse7
    '243 command
    Protected m_Complete As StructureCommandResponse18
    '225 command
    Protected m_ValvePump As StructureCommandResponse4
    '181 command
    Protected m_ZeroCalibrationResult As StructureCommandResponse1
    '161 command
    Protected m_OxyAlarmType As StructureCommandResponse4
    ''' <summary>
    ''' These fields follow the 161 note alongside m_OxyAlarmType, but they use several different
    ''' response types.
    ''' </summary>
    Protected m_destination As StructureCommandResponse4
    Protected m_AutoZero As StructureCommandResponse4
    Protected m_DemandZero As StructureCommandResponse4
    Protected m_UserPassword As StructureCommandResponse20
    ''' <summary>
    ''' Unlike its neighbours, this field has no public property. Only this class and its subclasses
    ''' can read it.
    ''' </summary>
    Protected m_DischargeWrite As StructureCommandResponse13
    '162 command
    Protected m_BumpRemainder As StructureCommandResponse4
    ''' <summary>
    ''' The bump remainder, limit, due-action and function settings all use
    ''' StructureCommandResponse4. The bump condition uses StructureCommandResponse22.
    ''' </summary>
    Protected m_BumpLimit As StructureCommandResponse4
    Protected m_BumpDueAct As StructureCommandResponse4
    Protected m_BumpFunction As StructureCommandResponse4
    Protected m_BumpCond As StructureCommandResponse22
    '163 command
    Protected m_LastBump As StructureCommandResponse23
    '232 command
    Protected m_BumpResult As StructureCommandResponse24

#End Region
#End Region



    '==================Three parameters for public properties these need to be invoked by database device layer

#Region "device public properties"
    ''' <summary>
    ''' The getter and setter pass the Short value straight through with no range check.
    ''' </summary>
    Public Property CradleChannel() As Short
        Get
            Return m_CradleChannel
        End Get
        Set(ByVal Value As Short)
            m_CradleChannel = Value
        End Set
    End Property

    Public ReadOnly Property SensorCount() As Short
        Get
            Return m_SensorCount
        End Get
    End Property

    Public ReadOnly Property SensorCmdCount() As Short
        Get
            Return m_SensorCmdCount
        End Get
    End Property

    Public ReadOnly Property SensorDataCount() As Short
        Get
            Return m_SensorDataCount
        End Get
    End Property

    Public ReadOnly Property Model() As String
        Get
            Return m_Model
        End Get
    End Property

    ''' <summary>
    ''' This is a plain string, separate from the SerialNumber response object. Setting it does not
    ''' touch m_SerialNumber, and SerialNumberWrite does not change it here.
    ''' </summary>
    Public Property SerialNo() As String
        Get
            Return m_SerialNo
        End Get
        Set(ByVal Value As String)
            m_SerialNo = Value
        End Set
    End Property

    ''' <summary>
    ''' The property exchanges a Single, but the backing field is a Short. The setter converts with
    ''' VB's rounding to the nearest even number: 2.5 stores 2, 3.5 stores 4, and 7.2 stores 7. A
    ''' value outside -32768 to 32767 raises an OverflowException, and the getter returns the
    ''' rounded whole number.
    ''' </summary>
    Public Property CalInterval() As Single
        Get
            Return m_CalInterval
        End Get
        Set(ByVal Value As Single)
            m_CalInterval = Value
        End Set
    End Property

    ''' <summary>
    ''' The value is stored as given, including negatives, so -1 can be set back explicitly.
    ''' </summary>
    Public Property ID() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal Value As Integer)
            m_ID = Value
        End Set
    End Property

    Public Property SendNo() As Integer
        Get
            Return m_SendNo
        End Get
        Set(ByVal Value As Integer)
            m_SendNo = Value
        End Set
    End Property
    ''' <summary>
    ''' Assigning Nothing is accepted. The setter only stores the reference.
    ''' </summary>
    Public Property Station() As BaseStation
        Get
            Return m_Station
        End Get
        Set(ByVal Value As BaseStation)
            m_Station = Value
        End Set
    End Property


    Public Property AutoPowerOffTime() As DateTime
        Get
            Return m_AutoPowerOffTime
        End Get
        Set(ByVal Value As DateTime)
            m_AutoPowerOffTime = Value
        End Set
    End Property

    Public Property IsAutoPowerOff() As Boolean
        Get
            Return m_IsAutoPowerOff
        End Get
        Set(ByVal Value As Boolean)
            m_IsAutoPowerOff = Value
        End Set
    End Property
    Public Property Downloaded() As Boolean
        Get
            Return m_Downloaded
        End Get
        Set(ByVal Value As Boolean)
            m_Downloaded = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter overwrites m_Status only and leaves m_LastStatus alone. A caller that wants to
    ''' keep the previous state must copy Status into LastStatus before assigning a new one.
    ''' </summary>
    Public Property Status() As EnumStatus
        Get
            Return m_Status
        End Get
        Set(ByVal Value As EnumStatus)
            m_Status = Value
        End Set
    End Property
    ''' <summary>
    ''' This property is independent storage. Nothing here keeps it in step with Status.
    ''' </summary>
    Public Property LastStatus() As EnumStatus
        Get
            Return m_LastStatus
        End Get
        Set(ByVal Value As EnumStatus)
            m_LastStatus = Value
        End Set
    End Property
    Public Property BumpVer() As Boolean
        Get
            Return m_BumpVer
        End Get
        Set(ByVal Value As Boolean)
            m_BumpVer = Value
        End Set
    End Property

    ''' <summary>
    ''' This indexed property reads and writes m_Sensor(idx) directly. It throws a
    ''' NullReferenceException while m_Sensor is Nothing and an IndexOutOfRangeException for an idx
    ''' outside the array's bounds.
    ''' </summary>
    Public Property Sensor(ByVal idx As Integer) As String
        Get
            Return m_Sensor(idx)
        End Get
        Set(ByVal Value As String)
            m_Sensor(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' The value is stored and returned unchanged, with no check against m_SensorCount.
    ''' </summary>
    Public Property SensorBitNum() As Integer
        Get
            Return m_SensorBitNum
        End Get
        Set(ByVal Value As Integer)
            m_SensorBitNum = Value
        End Set
    End Property
    Public Property IsSelected() As Boolean
        Get
            Return m_IsSelected
        End Get
        Set(ByVal Value As Boolean)
            m_IsSelected = Value
        End Set
    End Property
    Public Property BumpIsFail() As Boolean
        Get
            Return m_BumpIsFail
        End Get
        Set(ByVal Value As Boolean)
            m_BumpIsFail = Value
        End Set
    End Property
    Public Property CalibrationIsFail() As Boolean
        Get
            Return m_CalibrationIsFail
        End Get
        Set(ByVal Value As Boolean)
            m_CalibrationIsFail = Value
        End Set
    End Property
    Public Property BumpToCal() As Boolean
        Get
            Return m_BumpToCal
        End Get
        Set(ByVal Value As Boolean)
            m_BumpToCal = Value
        End Set
    End Property

    Public Property MiniFlow() As Integer
        Get
            Return m_MiniFlow
        End Get
        Set(ByVal Value As Integer)
            m_MiniFlow = Value
        End Set
    End Property

    Public Property MaxFlow() As Integer
        Get
            Return m_MaxFlow
        End Get
        Set(ByVal Value As Integer)
            m_MaxFlow = Value
        End Set
    End Property


    ''' <summary>
    ''' The error code passes straight through. No member in this class interprets its value.
    ''' </summary>
    Public Property err() As Integer
        Get
            Return m_err
        End Get
        Set(ByVal Value As Integer)
            m_err = Value
        End Set
    End Property

    Public Property ErrDescription() As String
        Get
            Return m_ErrDescription
        End Get
        Set(ByVal Value As String)
            m_ErrDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' This generic Boolean holder, like intTmp and datetimeTmp below, has no effect on any other
    ''' member here.
    ''' </summary>
    Public Property booleanTmp() As Boolean
        Get
            Return m_booleanTmp
        End Get
        Set(ByVal Value As Boolean)
            m_booleanTmp = Value
        End Set
    End Property
    Public Property intTmp() As Integer
        Get
            Return m_intTmp
        End Get
        Set(ByVal Value As Integer)
            m_intTmp = Value
        End Set
    End Property
    Public Property datetimeTmp() As DateTime
        Get
            Return m_datetimeTmp
        End Get
        Set(ByVal Value As DateTime)
            m_datetimeTmp = Value
        End Set
    End Property

    ''' <summary>
    ''' This property and every response property after it have only a getter. Outside code cannot
    ''' replace the field, but it receives whatever object the field currently holds.
    ''' </summary>
    Public ReadOnly Property ZeroCalibration() As StructureCommandResponse1
        Get
            Return m_ZeroCalibration
        End Get
    End Property

    Public ReadOnly Property GasCalibration() As StructureCommandResponse1
        Get
            Return m_GasCalibration
        End Get
    End Property

    Public ReadOnly Property SerialNumber() As StructureCommandResponse3
        Get
            Return m_SerialNumber
        End Get
    End Property

    Public ReadOnly Property TemporarySerialNumber() As StructureCommandResponse3
        Get
            Return m_TemporarySerialNumber
        End Get
    End Property

    Public ReadOnly Property StationID() As StructureCommandResponse3
        Get
            Return m_StationID
        End Get
    End Property

    Public ReadOnly Property UserID() As StructureCommandResponse3
        Get
            Return m_UserID
        End Get
    End Property

    Public ReadOnly Property GasCombination() As StructureCommandResponse7
        Get
            Return m_GasCombination
        End Get
    End Property

    ''' <summary>
    ''' The property is named DateTime but returns the StructureCommandResponse6 field for the 125
    ''' command, not a System.DateTime value.
    ''' </summary>
    Public ReadOnly Property DateTime() As StructureCommandResponse6
        Get
            Return m_DateTime
        End Get
    End Property

    Public ReadOnly Property FirstAlarm() As StructureCommandResponse2
        Get
            Return m_FirstAlarm
        End Get
    End Property

    Public ReadOnly Property SecondAlarm() As StructureCommandResponse2
        Get
            Return m_SecondAlarm
        End Get
    End Property
    Public ReadOnly Property STELAlarm() As StructureCommandResponse2
        Get
            Return m_STELAlarm
        End Get
    End Property


    Public ReadOnly Property TWAAlarm() As StructureCommandResponse2
        Get
            Return m_TWAAlarm
        End Get
    End Property

    Public ReadOnly Property AutoCALDensity() As StructureCommandResponse2
        Get
            Return m_AutoCALDensity
        End Get
    End Property

    Public ReadOnly Property FlammablePattern() As StructureCommandResponse4
        Get
            Return m_FlammablePattern
        End Get
    End Property

    Public ReadOnly Property AlarmPattern() As StructureCommandResponse5
        Get
            Return m_AlarmPattern
        End Get
    End Property

    Public ReadOnly Property CalibrationPeriod() As StructureCommandResponse4
        Get
            Return m_CalibrationPeriod
        End Get
    End Property

    Public ReadOnly Property IntervalTrendCycle() As StructureCommandResponse4
        Get
            Return m_IntervalTrendCycle
        End Get
    End Property

    Public ReadOnly Property IDVisibleOnOff() As StructureCommandResponse5
        Get
            Return m_IDVisibleOnOff
        End Get
    End Property

    Public ReadOnly Property CalibrationPeriodVisibleOnOff() As StructureCommandResponse5
        Get
            Return m_CalibrationPeriodVisibleOnOff
        End Get
    End Property

    Public ReadOnly Property CalibrationPeriodCheckMethod() As StructureCommandResponse4
        Get
            Return m_CalibrationPeriodCheckMethod
        End Get
    End Property

    Public ReadOnly Property LaunchBreakOnOff() As StructureCommandResponse5
        Get
            Return m_LaunchBreakOnOff
        End Get
    End Property

    Public ReadOnly Property AlarmSilenceOnOff() As StructureCommandResponse5
        Get
            Return m_AlarmSilenceOnOff
        End Get
    End Property

    Public ReadOnly Property ConfirmationBeepOnOff() As StructureCommandResponse5
        Get
            Return m_ConfirmationBeepOnOff
        End Get
    End Property

    Public ReadOnly Property DataLogOverwriteOnOff() As StructureCommandResponse5
        Get
            Return m_DataLogOverwriteOnOff
        End Get
    End Property

    Public ReadOnly Property LCDBacklightTime() As StructureCommandResponse4
        Get
            Return m_LCDBacklightTime
        End Get
    End Property

    Public ReadOnly Property FlowRegulate() As StructureCommandResponse4
        Get
            Return m_FlowRegulate
        End Get
    End Property

    Public ReadOnly Property NowDensityValue() As StructureCommandResponse8
        Get
            Return m_NowDensityValue
        End Get
    End Property

    ''' <summary>
    ''' The cradle values come from the 500 and 700 command fields, and the device values from the
    ''' 407 and 600 ones. CradleRomNo shares StructureCommandResponse9 with RomNumber.
    ''' </summary>
    Public ReadOnly Property CradleRomNo() As StructureCommandResponse9
        Get
            Return m_CradleRomNo
        End Get
    End Property


    Public ReadOnly Property RomNumber() As StructureCommandResponse9
        Get
            Return m_RomNumber
        End Get
    End Property

    Public ReadOnly Property CradleSUM() As StructureCommandResponse12
        Get
            Return m_CradleSUM
        End Get
    End Property

    Public ReadOnly Property SUMValue() As StructureCommandResponse12
        Get
            Return m_SUMValue
        End Get
    End Property

    Public ReadOnly Property ADValue() As StructureCommandResponse10
        Get
            Return m_ADValue
        End Get
    End Property

    Public ReadOnly Property DataLogClear() As StructureCommandResponse11
        Get
            Return m_DataLogClear
        End Get
    End Property

    Public ReadOnly Property PowerOff() As StructureCommandResponse11
        Get
            Return m_PowerOff
        End Get
    End Property

    Public ReadOnly Property DefaultSet() As StructureCommandResponse11
        Get
            Return m_DefaultSet
        End Get
    End Property

    Public ReadOnly Property SensorDataDefaultSet() As StructureCommandResponse11
        Get
            Return m_SensorDataDefaultSet
        End Get
    End Property

    Public ReadOnly Property AlarmPointDefaultSet() As StructureCommandResponse11
        Get
            Return m_AlarmPointDefaultSet
        End Get
    End Property

    Public ReadOnly Property FlowValueConfirm() As StructureCommandResponse12
        Get
            Return m_FlowValueConfirm
        End Get
    End Property

    Public ReadOnly Property LCDContrast() As StructureCommandResponse4
        Get
            Return m_LCDContrast
        End Get
    End Property

    Public ReadOnly Property LastCalibration() As StructureCommandResponse19
        Get
            Return m_LastCalibration
        End Get
    End Property

    Public ReadOnly Property AllGasData() As StructureCommandResponse15
        Get
            Return m_AllGasData
        End Get
    End Property

    Public ReadOnly Property ZeroChase() As StructureCommandResponse7
        Get
            Return m_ZeroChase
        End Get
    End Property

    ''' <summary>
    ''' Although named Check, this property returns m_Complete, the 243 command field.
    ''' </summary>
    Public ReadOnly Property Check() As StructureCommandResponse18
        Get
            Return m_Complete
        End Get
    End Property

    Public ReadOnly Property ValvePump() As StructureCommandResponse4
        Get
            Return m_ValvePump
        End Get
    End Property

    Public ReadOnly Property ZeroCalibrationResult() As StructureCommandResponse1
        Get
            Return m_ZeroCalibrationResult
        End Get
    End Property

    Public ReadOnly Property OxyAlarmType() As StructureCommandResponse4
        Get
            Return m_OxyAlarmType
        End Get
    End Property
    Public ReadOnly Property Destination() As StructureCommandResponse4
        Get
            Return m_destination
        End Get
    End Property
    Public ReadOnly Property AutoZero() As StructureCommandResponse4
        Get
            Return m_AutoZero
        End Get
    End Property
    Public ReadOnly Property DemandZero() As StructureCommandResponse4
        Get
            Return m_DemandZero
        End Get
    End Property
    ''' <summary>
    ''' This property returns the StructureCommandResponse20 field that UserPasswordWrite pairs
    ''' with.
    ''' </summary>
    Public ReadOnly Property UserPassword() As StructureCommandResponse20
        Get
            Return m_UserPassword
        End Get
    End Property

    Public ReadOnly Property BumpRemainder() As StructureCommandResponse4
        Get
            Return m_BumpRemainder
        End Get
    End Property
    Public ReadOnly Property BumpLimit() As StructureCommandResponse4
        Get
            Return m_BumpLimit
        End Get
    End Property
    Public ReadOnly Property BumpDueAct() As StructureCommandResponse4
        Get
            Return m_BumpDueAct
        End Get
    End Property
    Public ReadOnly Property BumpFunction() As StructureCommandResponse4
        Get
            Return m_BumpFunction
        End Get
    End Property
    Public ReadOnly Property BumpCond() As StructureCommandResponse22
        Get
            Return m_BumpCond
        End Get
    End Property
    Public ReadOnly Property LastBump() As StructureCommandResponse23
        Get
            Return m_LastBump
        End Get
    End Property
    ''' <summary>
    ''' This is the last getter-only property. It exposes the 232 command field.
    ''' </summary>
    Public ReadOnly Property BumpResult() As StructureCommandResponse24
        Get
            Return m_BumpResult
        End Get
    End Property

#End Region

#Region "public functions"
#Region "basic functions"
#Region "BaseStation-Device"
#Region "Zero Calibration"
    ''' <summary>
    ''' The abstract operations start here. A concrete device class must override every one before
    ''' it can be created. Each one except CheckComplete returns an Integer, and this class attaches
    ''' no meaning to that number.
    ''' </summary>
    Public MustOverride Function ZeroCalibrationRead() As Integer
    Public MustOverride Function ZeroCalibrationWrite() As Integer
    Public MustOverride Function ZeroCalibrationCheck() As Integer
#End Region
#Region "Gas Calibration"
    Public MustOverride Function GasCalibrationRead() As Integer
    ''' <summary>
    ''' Two write forms exist for gas calibration. One takes a Boolean per sensor, and the other,
    ''' GasCalibrationWrite2, takes a Single value per sensor.
    ''' </summary>
    Public MustOverride Function GasCalibrationWrite(ByVal isExec() As Boolean) As Integer
    Public MustOverride Function GasCalibrationWrite2(ByVal sensorValue() As Single) As Integer
    Public MustOverride Function GasCalibrationCheck2() As Integer
#End Region
#Region "Last Calibration"
    ''' <summary>
    ''' The history and event readers take a device id and a General.OleDbCon. This class does not
    ''' use either argument itself.
    ''' </summary>
    Public MustOverride Function LastCalibrationHistoryRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon) As Integer
    Public MustOverride Function LastCalibrationRead() As Integer
#End Region

#Region "Serial Number"
    Public MustOverride Function SerialNumberRead() As Integer
    Public MustOverride Function SerialNumberWrite(ByVal sno As String) As Integer
#End Region
#Region "Temporary Serial Number"
    ''' <summary>
    ''' Unlike SerialNumberRead, this read takes a Short type argument. Its meaning is set by the
    ''' overriding class.
    ''' </summary>
    Public MustOverride Function TemporarySerialNumberRead(ByVal type As Short) As Integer
    Public MustOverride Function TemporarySerialNumberWrite(ByVal sno As String) As Integer

#End Region
#Region "Station ID"
    Public MustOverride Function StationIDRead() As Integer
    Public MustOverride Function StationIDWrite(ByVal sid As String) As Integer
#End Region
#Region "UserID"
    Public MustOverride Function UserIDRead() As Integer
    Public MustOverride Function UserIDWrite(ByVal uid As String) As Integer
#End Region
#Region "Gas Combination"
    Public MustOverride Function GasCombinationRead() As Integer
    ''' <summary>
    ''' The combination is passed as exactly five Booleans, one per parameter, independent of
    ''' m_SensorCount.
    ''' </summary>
    Public MustOverride Function GasCombinationWrite(ByVal Sensor1 As Boolean, ByVal Sensor2 As Boolean, ByVal Sensor3 As Boolean, ByVal Sensor4 As Boolean, ByVal Sensor5 As Boolean) As Integer
#End Region
#Region "Date/Time"
    Public MustOverride Function DateTimeRead() As Integer
    Public MustOverride Function DateTimeWrite(ByVal dateTimeData As DateTime) As Integer
#End Region
#Region "FirstAlarm"
    Public MustOverride Function FirstAlarmRead() As Integer
    ''' <summary>
    ''' The first, second, STEL, TWA and AutoCALDensity writes all take one Single array of sensor
    ''' values.
    ''' </summary>
    Public MustOverride Function FirstAlarmWrite(ByVal sensorValue() As Single) As Integer
#End Region
#Region "SecondAlarm"
    Public MustOverride Function SecondAlarmRead() As Integer
    Public MustOverride Function SecondAlarmWrite(ByVal sensorValue() As Single) As Integer
#End Region
#Region "STELAlarm"
    Public MustOverride Function STELAlarmRead() As Integer
    Public MustOverride Function STELAlarmWrite(ByVal sensorValue() As Single) As Integer
#End Region
#Region "TWAAlarm"
    Public MustOverride Function TWAAlarmRead() As Integer
    Public MustOverride Function TWAAlarmWrite(ByVal sensorValue() As Single) As Integer
#End Region

#Region "Calibration History"
    ''' <summary>
    ''' This reader takes a sensor number and a PC-side calibration date in addition to the id and
    ''' the OleDbCon.
    ''' </summary>
    Public MustOverride Function CalibrationHistoryRead(ByVal id As Integer, ByVal sensorNo As Integer, ByVal calDatePc As DateTime, ByVal logOleDB As General.OleDbCon) As Integer
    ''' <summary>
    ''' The File variant drops the sensor number and adds an fpath string. The interval trend, alarm
    ''' trend, alarm event, failure event and power on/off event readers follow the same pattern.
    ''' </summary>
    Public MustOverride Function CalibrationHistoryFileRead(ByVal id As Integer, ByVal calDatePc As DateTime, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer
#End Region
#Region "AutoCALDensity"
    Public MustOverride Function AutoCALDensityRead() As Integer
    Public MustOverride Function AutoCALDensityWrite(ByVal sensorValue() As Single) As Integer
#End Region
#Region "FlammablePattern"
    Public MustOverride Function FlammablePatternRead() As Integer
    ''' <summary>
    ''' This setting and the other numeric settings below take a plain Integer. Any range check
    ''' would be in the overriding class.
    ''' </summary>
    Public MustOverride Function FlammablePatternWrite(ByVal flammablePattern As Integer) As Integer
#End Region
#Region "AlarmPattern"
    Public MustOverride Function AlarmPatternRead() As Integer
    ''' <summary>
    ''' The on/off writes take one Boolean each. The matching Read functions take no parameters.
    ''' </summary>
    Public MustOverride Function AlarmPatternWrite(ByVal isOn As Boolean) As Integer
#End Region
#Region "Calibration Period"
    Public MustOverride Function CalibrationPeriodRead() As Integer
    Public MustOverride Function CalibrationPeriodWrite(ByVal calibrationPeriod As Integer) As Integer
#End Region
#Region "Interval Trend Cycle"
    Public MustOverride Function IntervalTrendCycleRead() As Integer
    Public MustOverride Function IntervalTrendCycleWrite(ByVal intervalTrendCycle As Integer) As Integer
#End Region
#Region "ID Visible On/Off"
    Public MustOverride Function IDVisibleOnOffRead() As Integer
    Public MustOverride Function IDVisibleOnOffWrite(ByVal isOn As Boolean) As Integer
#End Region
#Region "Calibration Period Visible On/Off"
    Public MustOverride Function CalibrationPeriodVisibleOnOffRead() As Integer
    Public MustOverride Function CalibrationPeriodVisibleOnOffWrite(ByVal isOn As Boolean) As Integer
#End Region
#Region "Calibration Period Check Method"
    Public MustOverride Function CalibrationPeriodCheckMethodRead() As Integer
    Public MustOverride Function CalibrationPeriodCheckMethodWrite(ByVal checkMethod As Integer) As Integer
#End Region
#Region "Launch Break On/Off"
    Public MustOverride Function LaunchBreakOnOffRead() As Integer
    Public MustOverride Function LaunchBreakOnOffWrite(ByVal isOn As Boolean) As Integer

#End Region
#Region "Alarm Silence On/Off"
    Public MustOverride Function AlarmSilenceOnOffRead() As Integer
    Public MustOverride Function AlarmSilenceOnOffWrite(ByVal isOn As Boolean) As Integer
#End Region
#Region "Confirmation Beep On/Off"
    Public MustOverride Function ConfirmationBeepOnOffRead() As Integer
    Public MustOverride Function ConfirmationBeepOnOffWrite(ByVal isOn As Boolean) As Integer
#End Region
#Region "Data Log Overwrite On/Off"
    Public MustOverride Function DataLogOverwriteOnOffRead() As Integer
    Public MustOverride Function DataLogOverwriteOnOffWrite(ByVal isOn As Boolean) As Integer
#End Region
#Region "LCD Backlight Time"
    Public MustOverride Function LCDBacklightTimeRead() As Integer
    Public MustOverride Function LCDBacklightTimeWrite(ByVal time As Integer) As Integer
#End Region
#Region "FlowRegulate"
    Public MustOverride Function FlowRegulateRead() As Integer
    Public MustOverride Function FlowRegulateWrite(ByVal flow As Integer) As Integer
#End Region
#Region "Now Density Value"
    ''' <summary>
    ''' The read-only operations for density, ROM number, SUM value, AD value and flow confirmation
    ''' have no Write counterpart in this class.
    ''' </summary>
    Public MustOverride Function NowDensityValueRead() As Integer
#End Region
#Region "ROM Number"
    Public MustOverride Function RomNumberRead() As Integer
#End Region
#Region "SUM Value"
    Public MustOverride Function SUMValueRead() As Integer
#End Region
#Region "AD Value"
    Public MustOverride Function ADValueRead() As Integer
#End Region
#Region "Data Log Clear"
    ''' <summary>
    ''' The data log clear, power off and default-set writes take no arguments.
    ''' </summary>
    Public MustOverride Function DataLogClearWrite() As Integer
#End Region
#Region "PowerOff"
    Public MustOverride Function PowerOffWrite() As Integer
#End Region
#Region "FlashMemoryDump"
    ''' <summary>
    ''' This dump read takes only a filename and no id or database connection.
    ''' </summary>
    Public MustOverride Function FlashMemoryDumpRead(ByVal filename As String) As Integer
#End Region
#Region "Interval Trend Data"
    Public MustOverride Function IntervalTrendDataRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon) As Integer
#End Region
#Region "Interval Trend File Write"
    Public MustOverride Function IntervalTrendFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer
#End Region
#Region "Alarm Trend Data"
    Public MustOverride Function AlarmTrendDataRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon) As Integer
#End Region
#Region "Alarm Trend File Write"
    Public MustOverride Function AlarmTrendFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer
#End Region
#Region "Default Set"
    Public MustOverride Function DefaultSetWrite() As Integer
#End Region
#Region "Sensor Data Default Set"
    Public MustOverride Function SensorDataDefaultSetWrite() As Integer
#End Region
#Region "Alarm PointDefault Set"
    Public MustOverride Function AlarmPointDefaultSetWrite() As Integer
#End Region
#Region "Alarm Event"
    Public MustOverride Function AlarmEventRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon) As Integer
#End Region
#Region "Alarm Event File"
    Public MustOverride Function AlarmEventFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer
#End Region
#Region "Failure Event"
    Public MustOverride Function FailureEventRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon) As Integer
#End Region
#Region "Failure Event File"
    Public MustOverride Function FailureEventFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer
#End Region
#Region "Power On/Off Event"
    Public MustOverride Function PowerOnOffEventRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon) As Integer
#End Region
#Region "Power On/Off Event"
    Public MustOverride Function PowerOnOffEventFileRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon, ByVal fpath As String) As Integer
#End Region

#Region "FlowValueConfirm"
    Public MustOverride Function FlowValueConfirmRead() As Integer
#End Region
#Region "LCD Contrast"
    Public MustOverride Function LCDContrastRead() As Integer
    Public MustOverride Function LCDContrastWrite(ByVal contrast As Integer) As Integer
#End Region

#Region "All Gas Data"
    Public MustOverride Function AllGasDataRead() As Integer
    ''' <summary>
    ''' The gas table is written as one strUse string plus four separate string arrays for gas,
    ''' unit, full scale and digit.
    ''' </summary>
    Public MustOverride Function AllGasDataWrite(ByVal strUse As String, ByVal gas() As String, ByVal unit() As String, ByVal fullscale() As String, ByVal digit() As String) As Integer
#End Region
#Region "Flush Memory Data Update"
    ''' <summary>
    ''' This update takes no arguments and has no Read partner.
    ''' </summary>
    Public MustOverride Function FlushMemoryDataUpdate() As Integer
#End Region
#Region "Zero Chase"
    Public MustOverride Function ZeroChaseRead() As Integer
    Public MustOverride Function ZeroChaseWrite(ByVal sensorValue() As Boolean) As Integer
#End Region


#Region "complete"
    ''' <summary>
    ''' This is the only abstract member that returns a Boolean. It takes the command as a String.
    ''' </summary>
    Public MustOverride Function CheckComplete(ByVal cmd As String) As Boolean
#End Region

#Region "ValvePump"
    Public MustOverride Function ValvePumpRead() As Integer
    Public MustOverride Function ValvePumpWrite(ByVal value As Integer) As Integer
#End Region
#Region "ZeroCalibrationResult"
    Public MustOverride Function ZeroCalibrationResultRead() As Integer
#End Region
#Region "OxyAlarmType"
    Public MustOverride Function OxyAlarmTypeRead() As Integer
    Public MustOverride Function OxyAlarmTypeWrite(ByVal OxyAlarmType As Integer) As Integer
#End Region
#Region "Destination"
    Public MustOverride Function DestinationRead() As Integer
    Public MustOverride Function DestinationWrite(ByVal Destination As Integer) As Integer
#End Region
#Region "AutoZero"
    Public MustOverride Function AutoZeroRead() As Integer
    Public MustOverride Function AutoZeroWrite(ByVal AutoZero As Integer) As Integer
#End Region
#Region "DemandZero"
    Public MustOverride Function DemandZeroRead() As Integer
    Public MustOverride Function DemandZeroWrite(ByVal DemandZero As Integer) As Integer
#End Region
#Region "user password"
    Public MustOverride Function UserPasswordRead() As Integer
    ''' <summary>
    ''' The password write takes a Used flag as an Integer together with the password text.
    ''' </summary>
    Public MustOverride Function UserPasswordWrite(ByVal Used As Integer, ByVal Passwd As String) As Integer
#End Region
#Region "discharge"
    ''' <summary>
    ''' The discharge write takes a single Integer and has no matching Read function.
    ''' </summary>
    Public MustOverride Function DischargeWrite(ByVal dat As Integer) As Integer
#End Region
#Region "bump remainder"
    Public MustOverride Function BumpRemainderRead() As Integer
    Public MustOverride Function BumpRemainderWrite(ByVal BumpRemainder As Integer) As Integer
#End Region
#Region "bump limit"
    Public MustOverride Function BumpLimitRead() As Integer
    Public MustOverride Function BumpLimitWrite(ByVal BumpLimit As Integer) As Integer
#End Region
#Region "bump due act"
    Public MustOverride Function BumpDueActRead() As Integer
    Public MustOverride Function BumpDueActWrite(ByVal BumpDueAct As Integer) As Integer
#End Region
#Region "bump function"
    Public MustOverride Function BumpFunctionRead() As Integer
    Public MustOverride Function BumpFunctionWrite(ByVal BumpFunction As Integer) As Integer
#End Region
#Region "bump condition"
    Public MustOverride Function BumpCondRead() As Integer
    ''' <summary>
    ''' The bump condition is written as four Integers: bump time, threshold, fail-calibration time
    ''' and fail-calibration.
    ''' </summary>
    Public MustOverride Function BumpCondWrite(ByVal BumpTime As Integer, ByVal threshold As Integer, ByVal BumpFailCalTime As Integer, ByVal BumpFailCal As Integer) As Integer
#End Region
#Region "last bump"
    ''' <summary>
    ''' Unlike the other bump members, the last-bump read takes an id and an OleDbCon.
    ''' </summary>
    Public MustOverride Function LastBumpRead(ByVal id As Integer, ByVal logOleDB As General.OleDbCon) As Integer
#End Region
#Region "bump exec"
    ''' <summary>
    ''' The bump run takes no arguments and returns the same Integer result form as the other
    ''' operations.
    ''' </summary>
    Public MustOverride Function BumpExec() As Integer
#End Region

#End Region

#End Region
#End Region

#Region "private functions"
    ''' <summary>
    ''' The function has no access modifier, so VB makes it Public despite the region name. It reads
    ''' fixed two-character fields from positions 0, 2, 4, 6, 8 and 10. Characters after the twelfth
    ''' are ignored. Input shorter than twelve characters throws an ArgumentOutOfRangeException from
    ''' Substring, and Nothing throws a NullReferenceException.
    ''' </summary>
    Function yyMMddHHmmss2DateTime(ByVal dateTimeStr As String) As DateTime
        ' The year is built by prefixing "20", so only the years 2000 to 2099 can result. A first
        ' pair of 99 gives 2099 and 05 gives 2005, and no input yields a year in the 1900s.
        Dim year As String = "20" & dateTimeStr.Substring(0, 2)
        Dim month As String = dateTimeStr.Substring(2, 2)
        Dim day As String = dateTimeStr.Substring(4, 2)
        Dim hour As String = dateTimeStr.Substring(6, 2)
        Dim min As String = dateTimeStr.Substring(8, 2)
        Dim sec As String = dateTimeStr.Substring(10, 2)

        ' CInt throws an InvalidCastException for non-numeric pairs. The DateTime constructor
        ' throws an ArgumentOutOfRangeException for a month above 12, an hour above 23, a day
        ' beyond the month's length and similar values. The result has DateTimeKind.Unspecified.
        Dim rtn As New DateTime(CInt(year), CInt(month), CInt(day), CInt(hour), CInt(min), CInt(sec))
        Return rtn
    End Function

#End Region

End Class
