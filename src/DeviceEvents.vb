' The program's event types and the structures the device windows share.

#Region "Device window events (StartForm handles them)"
''' <summary>
''' Declares the delegate signatures for events that device windows raise toward StartForm and that
''' MainForm raises, plus two structures shared by the device windows. Most of the device-window
''' delegates carry the sensor serial as a string, so one handler can serve every open window and
''' still tell which device raised the event.
''' </summary>
Public Delegate Sub MeClosedEventHandler(ByVal SensorSerial As String)
Public Delegate Sub Device_DisconnectedEventHandler(ByVal SensorSerial As String)
Public Delegate Sub HighligthInStartEventHandler(ByVal SensorSerial As String)
Public Delegate Sub Head_DisconnectedEventHandler(ByVal SensorSerial As String)
Public Delegate Sub Device_TurnedOffEventHandler()
Public Delegate Sub SetMiniatureDataEventHandler(ByVal measuremode As Integer)
''' <summary>
''' Carries the device serial like the events above (an older copy took the Integer handle).
''' </summary>
Public Delegate Sub FormClosedDeviceInsertedEventHandler(ByVal device As String)
#End Region

#Region "MainForm events"
Public Delegate Sub ChangeDisplayModeEventHandler(ByVal DisplayMode As Integer)
Public Delegate Sub OffsetEventHandler(ByVal OffsetActive As Boolean)
Public Delegate Sub ZeroADCEventHandler()
Public Delegate Sub ChangeRangeEventHandler(ByVal Range As Integer)
Public Delegate Sub ShowEEPROMFormEventHandler()
Public Delegate Sub ShowEditLambdaFormEventHandler()
Public Delegate Sub LambdaSelectedEventHandler(ByVal Lambda As String)
Public Delegate Sub ChangeStatDurationEventHandler(ByVal Duration As Integer)
Public Delegate Sub ChangeStatModeEventHandler(ByVal Mode As Integer)
Public Delegate Sub SaveStatEventHandler()
Public Delegate Sub StopSaveStatEventHandler()
Public Delegate Sub SetPowerModeEventHandler()
Public Delegate Sub SetEnergyModeEventHandler()
Public Delegate Sub SetFitModeEventHandler()
Public Delegate Sub SetAccelerationModeEventHandler(ByVal AccelerationMode As Integer)
Public Delegate Sub SaveSettingsEventHandler()
Public Delegate Sub LessDecimalsEventHandler()
Public Delegate Sub MoreDecimalsEventHandler()
Public Delegate Sub AreaDensityEventHandler(ByVal Activate As Boolean)
Public Delegate Sub StartLoggingEventHandler(ByVal LoggingSampleRate As Integer, ByVal TimedLogDuration As Integer)
Public Delegate Sub StopLoggingEventHandler()
Public Delegate Sub ChangeMulFactorEventHandler(ByVal MulFactor As Double)
Public Delegate Sub CalDueCHBX_ChangedEventHandler(ByVal Checked As Boolean)
Public Delegate Sub SetProcessLimitsEventHandler(ByVal LimitMax As Double, ByVal LimitMin As Double, ByVal LimitsChanged As Boolean)
#End Region

#Region "Public Structures"

Public Structure LASTENERGYFITSAMPLE
    Public samplevalue As Double
    Public gain As Integer
End Structure

''' <summary>
''' One flag per bit of the status word, in order from bit 0 upward.
''' </summary>
Public Structure PLUS2STATUS
    ''' <summary>
    ''' Because a field's position gives its bit, a status word of 129 (bits 0 and 7) sets
    ''' TestaPresente and Overflow. Inserting or moving a field shifts every flag after it.
    ''' </summary>
    Public TestaPresente As Boolean
    Public TermiPresente As Boolean
    Public CalFatta As Boolean
    Public AllarmeCool As Boolean
    Public CaricaBattCollegato As Boolean
    Public BatteriaInCarica As Boolean
    Public Overload As Boolean
    Public Overflow As Boolean
    Public ReadyFit As Boolean
    Public TriggeredFit As Boolean
    Public WaitFit As Boolean
    ''' <summary>
    ''' Notused11 and Notused15 hold bits 11 and 15 so that the fields after them keep their
    ''' positions; removing Notused11 would move OverflowG3 to bit 11.
    ''' </summary>
    Public Notused11 As Boolean
    ''' <summary>
    ''' Bits 12 to 14 are three further overflow flags, separate from Overflow at bit 7.
    ''' </summary>
    Public OverflowG3 As Boolean
    Public OverflowG30 As Boolean
    Public OverflowG300 As Boolean
    Public Notused15 As Boolean
End Structure

#End Region
