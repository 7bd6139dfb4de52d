' Polls a measuring device over a D2XX serial handle every 200 ms and caches its latest power
' sample, status flags and temperature for other code to read. Each timer tick runs ReadData,
' which sends up to three text queries through AccessBlockCOM. AccessBlockCOM serializes every
' exchange on one lock, so overlapping ticks cannot interleave bytes on the port. ReadData hands
' the status reply to ManageStatus, which turns its bits into the Boolean properties and raises
' HeadDisconnected. Callers construct with a handle, set StatCTRL and SelectedGain, then call
' StartReading and StopReading.
Imports System.IO
Imports System.Threading
Imports System.Timers

Public Class PLUSSAMPLES
    ''' <summary>
    ''' Guards every write/read pair in AccessBlockCOM; held for at most one command plus its 50 ms
    ''' reply wait.
    ''' </summary>
    Private SerialComLock As New Object
    ''' <summary>
    ''' Device handle passed unchanged to each D2XX_Unit_NET call.
    ''' </summary>
    Private COMHDL As New Integer
    Private temperaturelist(8) As Double, tempcounter As Integer
    ''' <summary>
    ''' When False, ReadData skips the temperature query and Temperature keeps its last value.
    ''' </summary>
    Private _termistor As Boolean = True
    ''' <summary>
    ''' ReadData only acts on POWER; any other mode skips the sample query.
    ''' </summary>
    Private Enum MEASMODE
        POWER = 1
        ENERGY = 2
        FIT = 3
    End Enum
    Private ReadDataThread As System.Threading.Thread
    Private ReadDataThreadflag As Boolean = False

    Private _PcPlugFormStatCTRL As StatisticsCTRL
    Property StatCTRL() As StatisticsCTRL
        Set(ByVal value As StatisticsCTRL)
            _PcPlugFormStatCTRL = value
        End Set
        Get
            Return _PcPlugFormStatCTRL
        End Get
    End Property
    Private _sample As Double = 0
    ''' <summary>
    ''' ReadData only handles 1 and 10; any other value leaves the previous sample in place.
    ''' </summary>
    Private _selectedgain As Integer = 0
    Property SelectedGain() As Integer
        Set(ByVal value As Integer)
            _selectedgain = value
        End Set
        Get
            Return _selectedgain
        End Get
    End Property
    Private _autogain As Integer = 1
    Property AutoGain() As Integer
        Set(ByVal value As Integer)
            _autogain = value
        End Set
        Get
            Return _autogain
        End Get
    End Property
    ReadOnly Property Sample() As Double
        Get
            Return _sample
        End Get
    End Property
    Private _temperature As Double = 0
    Private _measuremode As Integer = MEASMODE.POWER
    Private _overflow As Boolean = False
    Private _cool As Boolean = False
    Private _roundprecision As Integer = 0
    Private _zeroingdone As Boolean = False
    Private _measurerunning As Boolean = False
    Private _waitbeforenewmeasure As Boolean = False
    Public Event HeadDisconnected()
    Public Event DeviceDisconnected()

    Property RoundPrecision() As Integer
        Set(ByVal value As Integer)
            _roundprecision = value
        End Set
        Get
            Return _roundprecision
        End Get
    End Property

    Property Temperature() As Double
        Set(ByVal value As Double)
            _temperature = value
        End Set
        Get
            Return _temperature
        End Get
    End Property
    Private _status As String
    Property Status() As String
        Set(ByVal value As String)
            _status = value
        End Set
        Get
            Return _status
        End Get
    End Property

    Property MeasureMode() As Integer
        Set(ByVal value As Integer)
            _measuremode = value
        End Set
        Get
            Return _measuremode
        End Get
    End Property

    Property Overflow() As Boolean
        Set(ByVal value As Boolean)
            _overflow = value
        End Set
        Get
            Return _overflow
        End Get
    End Property

    Property Cool() As Boolean
        Set(ByVal value As Boolean)
            _cool = value
        End Set
        Get
            Return _cool
        End Get
    End Property

    ReadOnly Property ZeroingDone() As Boolean
        Get
            Return _zeroingdone
        End Get
    End Property

    ReadOnly Property MeasureRunning() As Boolean
        Get
            Return _measurerunning
        End Get
    End Property

    ReadOnly Property WaitBeforeNewMeasure() As Boolean
        Get
            Return _waitbeforenewmeasure
        End Get
    End Property

    WriteOnly Property TERMI() As Boolean
        Set(ByVal value As Boolean)
            _termistor = value
        End Set
    End Property

    ' Write To File Stuff
    Dim FILE_NAME As String = "D:\Data.txt"
    Dim objwriter As StreamWriter

    ' Reading Timer
    Private Readingtimer As System.Timers.Timer

    Sub New(ByVal com_handle As Integer)
        Me.COMHDL = com_handle
        ' Elapsed runs ReadData on a thread-pool thread, so a slow tick can overlap the next one;
        ' the lock in AccessBlockCOM keeps them apart.
        Me.Readingtimer = New System.Timers.Timer(200)
        AddHandler Me.Readingtimer.Elapsed, AddressOf ReadData

    End Sub

    Sub StartReading()
        Me.Readingtimer.Enabled = True
    End Sub

    Sub StopReading()
        Me.Readingtimer.Enabled = False
        ' Disabling the timer does not stop a ReadData call already running; the 500 ms pause
        ' blocks the caller while such a call can finish.
        System.Threading.Thread.Sleep(500)
    End Sub

    Private Sub ReadData()
        Dim idx As Integer = 0

        Try

            '***********************************
            ' POWER READING
            '***********************************
            If Me.MeasureMode = MEASMODE.POWER Then
                ' The reply ends with one terminator character, removed before parsing with
                ' invariant culture (dot as decimal separator).
                Dim readstring As String = AccessBlockCOM("*OUTPM:", 7)
                ' Rimozione ultimo carattere
                readstring = readstring.Substring(0, readstring.Length - 1)

                ' Sample Power 
                Select Case _selectedgain

                    Case 1
                        _sample = Double.Parse(readstring, System.Globalization.CultureInfo.InvariantCulture)
                    Case 10
                        ' At gain 10 the device value is scaled down, e.g. "125.0" becomes 12.5.
                        _sample = Double.Parse(readstring, System.Globalization.CultureInfo.InvariantCulture) / 10
                End Select
                If Me.MeasureMode = MEASMODE.POWER Then
                    ' StatCTRL must be assigned before power polling starts; otherwise this throws
                    ' and the rest of the tick is skipped.
                    StatCTRL.StatLastSample = _sample
                End If
            End If


            '****************************************************
            ' STATUS READING
            '****************************************************
            Dim statusrecvstring As String = AccessBlockCOM("*STATUS:", 8)
            ' Only the first three characters are used, read as a decimal number, e.g. "005" gives
            ' 5.
            Dim statusrecv As UInt16 = Convert.ToInt16(statusrecvstring.Substring(0, 3))
            ' Gives 8 binary digits, most significant first, so 5 becomes "00000101"; ManageStatus
            ' reads index 7 as the lowest bit.
            Dim StatusBinary As String = Convert.ToString(statusrecv, 2).PadLeft(8, "0"c)
            ManageStatus(StatusBinary)

            '***********************************************************
            ' TEMPERATURE READING
            '***********************************************************
            If _termistor = True Then
                Dim rtemp As String = AccessBlockCOM("*TEMP:", 6)
                rtemp = rtemp.Substring(0, rtemp.Length - 1)
                Dim readtemperature As Double = Double.Parse(rtemp, System.Globalization.CultureInfo.InvariantCulture)
                ' The device reports tenths of a degree: "253" becomes 25.3.
                _temperature = readtemperature / 10
            End If
        Catch ex As Exception
            ' Any failure, including a Nothing reply from AccessBlockCOM, ends this tick; the next
            ' tick retries from the start.
            idx += 1

        End Try
    End Sub

    ''' <summary>
    ''' Each index maps one bit of the 8-digit string to a flag. With "00000101", zeroing is done,
    ''' no measure is running and the head is present. Index 2 and index 0 are not read.
    ''' </summary>
    Private Sub ManageStatus(ByVal StatusString)

        ' ZEROING DONE
        If String.Compare(StatusString(7), "1") = 0 Then
            _zeroingdone = True
        Else
            _zeroingdone = False
        End If

        ' MEASURE RUNNING 
        If String.Compare(StatusString(6), "1") = 0 Then
            _measurerunning = True
        Else
            _measurerunning = False
        End If

        ' HEAD DISCONNECTED
        If String.Compare(StatusString(5), "0") = 0 Then
            ' A 0 bit means the head is absent, so this event fires on every tick until the head
            ' reports back.
            ReadDataThreadflag = False
            RaiseEvent HeadDisconnected()
        End If

        ' COOL
        If String.Compare(StatusString(4), "1") = 0 Then
            Cool = True
        Else
            Cool = False
        End If

        ' WAIT NEW MEASURE
        If String.Compare(StatusString(3), "1") = 0 Then
            _waitbeforenewmeasure = True
        Else
            _waitbeforenewmeasure = False
        End If

        ' OVERFLOW
        If String.Compare(StatusString(1), "1") = 0 Then
            ' Index 1 is the second-highest bit (value 64).
            Overflow = True
        Else
            Overflow = False
        End If


    End Sub

    ' Implementazione con lock
    Function AccessBlockCOM(ByVal Command As String, ByVal Spaces As Integer) As String
        Try

            ' If another exchange holds the lock for 500 ms, the function returns Nothing without
            ' touching the port.
            If Not Monitor.TryEnter(SerialComLock, 500) Then
                Exit Function
            End If
            Try
                ' Variable for D2XX Access
                Dim BytesWritten As Integer = 0
                Dim StrReaded As String = ""
                Dim BytesAvailable As Integer = 0
                Dim BytesReaded As Integer = 0
                ' Variable for Reading
                Dim idx As Integer = 0

                ' Current command writing
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(COMHDL, Command, Command.Length, BytesWritten)
                ' Gives the device time to queue its reply before the queue size is checked.
                Thread.Sleep(50)

                StrReaded = Space(Spaces)

                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(COMHDL, BytesAvailable)
                ' The read buffer is sized to whatever bytes are queued, so a partial or late
                ' reply is returned as is.
                StrReaded = Space(BytesAvailable)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(COMHDL, StrReaded, BytesAvailable, BytesReaded)

                ' Any non-zero status from the read is treated as a lost device; the caller then
                ' gets Nothing.
                If D2XX_Unit_NET.FT_Status <> 0 Then
                    RaiseEvent DeviceDisconnected()
                    Exit Function
                End If

                Return StrReaded
            Finally
                ' Esco dal lock
                Monitor.Exit(SerialComLock)
            End Try
        Catch syncEx As SynchronizationLockException
            ' Raised only if Monitor.Exit runs without the lock held; the function then returns
            ' Nothing.
            Console.WriteLine("A SynchronizationLockException occurred. Message:")
            Console.WriteLine(syncEx.Message)
        End Try
    End Function


End Class
