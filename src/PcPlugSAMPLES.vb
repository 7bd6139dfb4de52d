' Polls a measuring device through a D2XX device handle and keeps its latest power sample, status
' flags, temperature and cooling water flow in fields that callers read through properties. A 200
' ms timer calls ReadData, which sends text commands through AccessBlockCOM and decodes each
' reply, handing the status byte to ManageStatus to set the flags. AccessBlockCOM runs every
' exchange under one lock, so timer ticks and outside callers never interleave commands on the
' handle. Create the object with an open handle, set StatCTRL and SelectedGain, then call
' StartReading; StopReading halts polling.
Imports ORION.D2XX_Unit_NET
Imports System.Globalization
Imports System.Windows.Forms
Imports System.Threading
Imports System.Timers

Public Class PcPlugSAMPLES

    ''' <summary>
    ''' Held for the whole write, wait and read of one command in AccessBlockCOM, so each reply is
    ''' read by the caller that sent its command.
    ''' </summary>
    Private SerialComLock As New Object
    ''' <summary>
    ''' Device handle passed to every FT_ call; only the constructor sets it.
    ''' </summary>
    Private COMHDL As Int32 = 0

    Private temperaturelist(8) As Double
    Private tempcounter As Integer = 0
    Private _fssch As Double = 0.0
    Private _termistor As Boolean = True

    Private ReadDataThread As Thread
    Private ReadDataThreadflag As Boolean = False

    Private _PcPlugFormStatCTRL As StatisticsCTRL

    Private _sample As Double = 0.0
    ''' <summary>
    ''' ReadData decodes samples only for gains 1 and 10; any other value leaves Sample at its
    ''' previous reading.
    ''' </summary>
    Private _selectedgain As Integer = 0
    Private _autogain As Integer = 1
    Private _temperature As Double = 0.0
    ''' <summary>
    ''' In FIT mode ReadData skips the sample request and only polls status and temperature.
    ''' </summary>
    Private _measuremode As Integer = MEASMODE.POWER
    Private _overflow As Boolean = False
    Private _cool As Boolean = False
    Private _roundprecision As Integer = 0
    Private _zeroingdone As Boolean = False
    Private _measurerunning As Boolean = False
    Private _waitbeforenewmeasure As Boolean = False
    Private _status As String
    Private _lsec As Double = 0.0
    Private _coveropen As Boolean = False

    Private Enum MEASMODE As Integer
        POWER = 1
        ENERGY = 2
        FIT = 3
    End Enum

    Public Event DeviceDisconnected()

    Public Property StatCTRL() As StatisticsCTRL
        Get
            Return _PcPlugFormStatCTRL
        End Get
        Set(ByVal value As StatisticsCTRL)
            _PcPlugFormStatCTRL = value
        End Set
    End Property

    'Gain value of the powermeter
    Public Property SelectedGain() As Integer
        Get
            Return _selectedgain
        End Get
        Set(ByVal value As Integer)
            _selectedgain = value
        End Set
    End Property

    'Autogain status
    Public Property AutoGain() As Integer
        Get
            Return _autogain
        End Get
        Set(ByVal value As Integer)
            _autogain = value
        End Set
    End Property

    'Last Power sample measured by power meter
    Public ReadOnly Property Sample() As Double
        Get
            Return _sample
        End Get
    End Property

    'Round precision of the measure
    Public Property RoundPrecision() As Integer
        Get
            Return _roundprecision
        End Get
        Set(ByVal value As Integer)
            _roundprecision = value
        End Set
    End Property

    'Module Temperature
    Public Property Temperature() As Double
        Get
            Return _temperature
        End Get
        Set(ByVal value As Double)
            _temperature = value
        End Set
    End Property

    'Power meter current status 
    Public Property Status() As String
        Get
            Return _status
        End Get
        Set(ByVal value As String)
            _status = value
        End Set
    End Property

    'Mode select 
    Public Property MeasureMode() As Integer
        Get
            Return _measuremode
        End Get
        Set(ByVal value As Integer)
            _measuremode = value
        End Set
    End Property

    'Overflow status
    Public Property Overflow() As Boolean
        Get
            Return _overflow
        End Get
        Set(ByVal value As Boolean)
            _overflow = value
        End Set
    End Property

    'Cooling status
    Public Property Cool() As Boolean
        Get
            Return _cool
        End Get
        Set(ByVal value As Boolean)
            _cool = value
        End Set
    End Property

    'Zeroing status
    Public ReadOnly Property ZeroingDone() As Boolean
        Get
            Return _zeroingdone
        End Get
    End Property

    'Measure running status
    Public ReadOnly Property MeasureRunning() As Boolean
        Get
            Return _measurerunning
        End Get
    End Property

    'New measure status
    Public ReadOnly Property WaitBeforeNewMeasure() As Boolean
        Get
            Return _waitbeforenewmeasure
        End Get
    End Property

    'Calorimeter cooling water flow, l/s
    Public ReadOnly Property LSEC() As Double
        Get
            Return _lsec
        End Get
    End Property

    'Calorimeter cover status
    Public ReadOnly Property CoverOpen() As Boolean
        Get
            Return _coveropen
        End Get
    End Property

    'Writing file definitions
    Private FILE_NAME As String = "D:\Data.txt"
    Private objwriter As System.IO.StreamWriter

    Public WriteOnly Property FSSCH() As Double
        Set(ByVal value As Double)
            _fssch = value
        End Set
    End Property

    Public WriteOnly Property TERMI() As Boolean
        Set(ByVal value As Boolean)
            _termistor = value
        End Set
    End Property

    'Set reading timer
    Dim Readingtimer As System.Timers.Timer

    ''' <summary>
    ''' The timer starts disabled until StartReading. Timers.Timer raises Elapsed on thread-pool
    ''' threads, so ticks can overlap when one takes longer than 200 ms; the lock keeps their serial
    ''' exchanges apart.
    ''' </summary>
    Public Sub New(ByVal com_handle As Int32)

        'Setup serial line communication
        COMHDL = com_handle

        'Setup reading timer
        Readingtimer = New Timers.Timer(200)

        'Setup timer event
        AddHandler Readingtimer.Elapsed, AddressOf ReadData


    End Sub

    Public Sub StartReading()

        'Start reading timer
        Readingtimer.Enabled = True

    End Sub

    Public Sub StopReading()

        'Stop reading timer
        Readingtimer.Enabled = False
        ' Elapsed handlers that have already started keep running after Enabled is set False; the
        ' pause delays the return while such a tick's exchanges, each with a 50 ms reply wait, go
        ' on.
        System.Threading.Thread.Sleep(500)

    End Sub

    Private Sub ReadData()

        Dim ReadWriteValue As Integer = 0

        ' Any parse failure or Nothing reply throws here and is swallowed, so the tick ends early,
        ' the fields keep their earlier values and the next tick tries again.
        Try

            ' In POWER mode StatCTRL must be assigned before reading starts; otherwise the
            ' statistics update throws, the empty catch absorbs it, and status and temperature are
            ' not read on that tick.
            If MeasureMode = MEASMODE.POWER Or MeasureMode = MEASMODE.ENERGY Then

                'Ask for measured sample
                Dim SampleStr As String = AccessBlockCOM("*OUTPM:", 7)
                ' Drops the reply's final character so that only the number is left to convert.
                SampleStr = SampleStr.Substring(0, SampleStr.Length - 1)

                'Sample covert
                Select Case _selectedgain
                    Case 1
                        _sample = Convert.ToDouble(SampleStr, CultureInfo.InvariantCulture)
                    Case 10
                        ' At gain 10 the device value is scaled down, for example a reply of 1234
                        ' becomes 123.4.
                        _sample = Convert.ToDouble(SampleStr, CultureInfo.InvariantCulture) / 10
                End Select

                'Update statistics
                If MeasureMode = MEASMODE.POWER Then StatCTRL.StatLastSample = _sample

            End If

            'Ask for status
            Dim StatusStr As String = AccessBlockCOM("*STATUS:", 8)
            ' The first three characters are the status byte in decimal; for example "005" gives
            ' 5, which the next line turns into "00000101".
            Dim StatusUintValue As UInt16 = Convert.ToInt16(StatusStr.Substring(0, 3))
            Dim StatusbitValue As String = Convert.ToString(StatusUintValue, 2).PadLeft(8, "0")

            'Status bit management
            ManageStatus(StatusbitValue)

            ' A calorimeter sends its cooling water flow (l/s) after the three status digits.
            If StatusStr.Length > 4 Then _lsec = Double.Parse(StatusStr.Substring(3, StatusStr.Length - 4), CultureInfo.InvariantCulture)

            'Ask for temperature
            If _termistor Then

                ' The reply, minus its final character, is in tenths of a degree: "253" gives
                ' 25.3.
                Dim TempStr As String = AccessBlockCOM("*TEMP:", 6)
                TempStr = TempStr.Substring(0, TempStr.Length - 1)
                _temperature = Double.Parse(TempStr, CultureInfo.InvariantCulture) / 10

            End If

        Catch ex As Exception

        End Try

    End Sub

    'Status update with value read by polling
    Private Sub ManageStatus(ByVal StatusString)

        'Is ZEROING done?
        If String.Compare(StatusString(7), "1") = 0 Then

            ' After padding, index 7 is the least significant bit, so bit 0 reports zeroing, and
            ' each lower index is the next higher bit, down to index 1 for bit 6.
            _zeroingdone = True

        Else

            _zeroingdone = False

        End If

        'Is AVERAGING running?
        If String.Compare(StatusString(6), "1") = 0 Then

            _measurerunning = True

        Else

            _measurerunning = False

        End If

        '******************************
        'Is MEASURE ***over***? END OF THREAD
        '******************************

        If String.Compare(StatusString(5), "0") = 0 Then

            ' Cleared only when bit 2 reads 0; nothing in this class sets it back to True.
            ReadDataThreadflag = False

        End If

        'Is COOLING running?
        If String.Compare(StatusString(4), "1") = 0 Then

            ' Goes through the property setter, which only stores the field.
            Cool = True

        Else

            Cool = False

        End If

        'Is WAIT BEFORE NEW MEASURE running?
        If String.Compare(StatusString(3), "1") = 0 Then

            _waitbeforenewmeasure = True

        Else

            _waitbeforenewmeasure = False

        End If

        'Is the calorimeter's COVER open?
        If String.Compare(StatusString(2), "1") = 0 Then

            _coveropen = True

        Else

            _coveropen = False

        End If

        'Is OVERFLOW running?
        If String.Compare(StatusString(1), "1") = 0 Then

            Overflow = True

        Else

            Overflow = False

        End If

    End Sub

    ''' <summary>
    ''' Sends one command and returns the device's raw reply, including its final character. It
    ''' returns Nothing when the lock cannot be taken within 500 ms or when a write or read reports
    ''' a non-zero FT status.
    ''' </summary>
    Public Function AccessBlockCOM(ByVal Command As String, ByVal Spaces As Integer) As String

        Try

            'LOCK COM SEQUENCE
            If Not Monitor.TryEnter(SerialComLock, 500) Then Return Nothing
            ' The Finally also runs on the Exit Function paths, so the lock is released after a
            ' lost connection.
            Try

                Dim ReadWriteValue As Integer = 0
                Dim ValueStr As String = ""

                Dim numbytes As Integer = 0   ' use to fill ft_write_string
                Dim BytesReceived As Integer = 0
                Dim BytesWritten As Integer = 0

                ' ReadWriteValue receives the number of bytes written.
                FT_Status = FT_Write_String(COMHDL, Command, Command.Length, ReadWriteValue)

                'Wait response
                Thread.Sleep(50)

                'Check connection
                If FT_Status <> 0 Then

                    'Stop reading timer
                    Readingtimer.Enabled = False

                    'Show message
                    MessageBox.Show("WARNING! Communication with device lost!", "CRTICAL ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' MessageBox.Show blocks this thread while the lock is still held, so
                    ' concurrent callers time out on TryEnter and get Nothing until the box is
                    ' dismissed; the event is raised only afterwards.
                    RaiseEvent DeviceDisconnected()
                    Exit Function

                End If

                'Prepare reading buffer
                ValueStr = Space(Spaces)
                ' The read length comes from the bytes the driver has queued after the 50 ms wait,
                ' replacing the buffer sized from Spaces.
                FT_Status = FT_GetQueueStatus(COMHDL, BytesReceived)

                'Read input buffer
                ValueStr = Space(BytesReceived)
                ' numbytes receives how many bytes were actually read into ValueStr.
                FT_Status = FT_Read_String(COMHDL, ValueStr, BytesReceived, numbytes)

                'Check connection
                If FT_Status <> 0 Then

                    'Stop reading timer
                    Readingtimer.Enabled = False

                    'Show message
                    MessageBox.Show("WARNING! Communication with device lost!", "CRTICAL ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    RaiseEvent DeviceDisconnected()
                    Exit Function

                End If

                'Return value
                Return ValueStr

            Finally

                'Release lock
                Monitor.Exit(SerialComLock)
            End Try
        Catch e As SynchronizationLockException
            ' Monitor.Exit throws this exception when the lock is not held. The function then
            ' returns Nothing.
            Console.WriteLine("A SynchronizationLockException occurred. Message:")
            Console.WriteLine(e.Message)
        End Try


    End Function
End Class
