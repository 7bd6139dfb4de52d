' Turns the byte stream that a device sends through the D2XX_Unit_NET calls on handle COMHDL into
' calibrated readings: continuous power, pulse energy and timed FIT averages. StartReading runs
' ReadData on a background thread. ReadData sends *DATA:, splits each 23-byte packet into
' temperature, status bits and three signed channel counts, and then dispatches by MeasureMode to
' the gain formulas (mode 1), EnergyCycle (mode 2) or FITCycle (mode 3). CalcAlgo3 keeps three
' filter rings and their pointers between calls, so the T, KDER, COTEB and sensibility properties
' and InitAlgo3 come before the first packet. Results leave through Sample, StatCTRL and events,
' while System.Timers callbacks on other threads flip the FIT flags. StopReading ends the thread,
' sends *COMMAND: and purges the receive buffer.
Imports System.Threading
Imports System.Timers

Public Class PLUS2_64_Samples
    ''' <summary>
    ''' Device handle that every D2XX_Unit_NET call uses; it is fixed at construction and also names
    ''' the text file.
    ''' </summary>
    Private COMHDL As Integer = 0
    Private ReadDataThread As Thread
    ''' <summary>
    ''' Keeps ReadData's packet loop running. ReadData sets it only after it has synchronised;
    ''' StopReading clears it, and so does ManageStatus when the head bit reads 0.
    ''' </summary>
    Private ReadDataThreadflag As Boolean = False
    Private _avgNumOfPoints As Integer = 8
    Private AvgPointsList As New List(Of Double)
    Private _samplemultiplyfactor As Double = 1.0
    Private _powersensibility As Double = 0.0
    Private _energysensibility As Double = 0.0
    Private _energythreshold As Double = 0.0
    Private _spectralcoeff As Double = 1.0
    Private _fullscalepower As Double = 0.0
    Private _sample As Double = 0
    Private _selectedgain As Integer = 0
    ''' <summary>
    ''' Channel used in auto gain (1, 10 or 100). CambioScalaAutomatico rewrites it after each
    ''' packet, so it picks the channel for the next packet.
    ''' </summary>
    Private _autogain As Integer = 1
    Private _temperature As Double = 0
    Private _t1 As Double = 0
    Private _t2 As Double = 0
    Private _t3 As Double = 0
    Private _kder1 As Double = 0
    Private _kder2 As Double = 0
    Private _kder3 As Double = 0
    Private _coteb As Double = 0
    ''' <summary>
    ''' Smoothing factors of CalcAlgo3's three stages, derived from _t1 to _t3 by
    ''' CalcAFactorsForAlgo3. Until InitAlgo3 runs they stay 0, and each stage then keeps its old
    ''' value, so the filter output stays at 0.
    ''' </summary>
    Private a1 As Double = 0
    Private a2 As Double = 0
    Private a3 As Double = 0
    ''' <summary>
    ''' 1, 2 and 3 select the ReadData branches for power, energy and FIT; the value also decides
    ''' which sensibility CalcAlgo3 divides by.
    ''' </summary>
    Private _measuremode As Integer = 1
    Private _acceleration As Boolean = True
    Private _overflow As Boolean = False
    Private _overload As Boolean = False
    Private _cool As Boolean = False
    Private _pnomw As Double = 0
    Private _fssch As Double = 0

    Private _Plus2_64FormStatCTRL As StatisticsCTRL   'variabile definita per aggiornamento dati su pannello delle statistiche

    Public Event HeadDisconnected()
    Public Event DeviceDisconnected()

    ''' <summary>
    ''' Upper bound of the filter arrays. The pointers below wrap after 32, so the ring they walk is
    ''' slots 0 to 32, which is 33 values.
    ''' </summary>
    Private Const BFR_DIM_AD_SAMPLE_NEW As Integer = 33
    ''' <summary>
    ''' Histories of CalcAlgo3's three filter stages, all indexed by the same three pointers;
    ''' InitAlgo3 sets them to zero.
    ''' </summary>
    Private Vfilt1(BFR_DIM_AD_SAMPLE_NEW) As Double
    Private Vfilt2(BFR_DIM_AD_SAMPLE_NEW) As Double
    Private Vfilt3(BFR_DIM_AD_SAMPLE_NEW) As Double
    ''' <summary>
    ''' Ring pointers: the write slot, the slot one behind it and the slot 32 behind it. They start
    ''' at 0, 32 and 1 because 0-1 and 0-32 wrap to 32 and 1 in a 33-slot ring, and they advance
    ''' together after each sample.
    ''' </summary>
    Private pointer_buff_campioni_new As UShort = 0
    Private pointer_buff_campioni_new_meno1 As UShort = 32
    Private pointer_buff_campioni_new_meno32 As UShort = 1
    Private _status As String
    Private cond_samples_count As Integer = 0               'Numero campioni condizionati(filtro media mobile / differenziatore)
    Private conditioned_samples_array(_avgNumOfPoints - 1) As Double    'Array che contiente i campioni condizionati(filtro media mobile, differenziatore)

    Private Enum LEDCOLOR
        GREEN = 1
        RED = 2
    End Enum

    ''' <summary>Gestione costanti per cattura energia</summary>
    ''' <remarks></remarks>
    Private EnergyOffsetArray(31) As Double
    ''' <summary>
    ''' Baseline for pulse energy: below-threshold samples slide through the 32-slot
    ''' EnergyOffsetArray, and when a pulse is measured its first ten slots are copied here and
    ''' averaged into EnergyOffset.
    ''' </summary>
    Private EnergyOffsetSubArray(9) As Double
    Private EnergyOffsetCount As Integer = 0
    Private EnergyOffset As Double = 0
    ''' <summary>
    ''' True from the first sample at or above _energythreshold until the first sample below it.
    ''' While it is True no baseline samples are stored.
    ''' </summary>
    Private EnergyAcqInProgress As Boolean = False
    ''' <summary>
    ''' Sum of the corrected samples of the current pulse; EnergyCycle divides it by 64 when the
    ''' pulse ends.
    ''' </summary>
    Private EnergyIntegral As Double = 0
    Private EnergySamplesList As New List(Of Double)
    Public Event SetLedColorEnergy(ByVal Ledcolor As Integer, ByVal LedState As Boolean)
    Public Event EnergyReady()
    Public Event EnergyTriggered()
    Public Event EnergyMeasureDone()

    ''' <summary>Gestione costanti per cattura FIT</summary>
    ''' <remarks></remarks>
    Private _FITthreshold As Double = 0
    Private _FITInibitTime As Integer = 0
    Private _FITWaitForMeas As Integer = 0
    Private _FITMeasureTime As Integer = 0

    ''' <summary>
    ''' Set to the FIT times multiplied by 64 alongside them; FITCycle computes its own collection
    ''' limit from _FITMeasureTime.
    ''' </summary>
    Private _FITInibitSamples As Integer = 0
    Private _FITWaitSamples As Integer = 0
    Private _FITMeasureSamples As Integer = 0

    Private FITAcqInProgress As Boolean = False
    Private FITSamplesList As New List(Of Double)
    Private FITTimerWait As Timers.Timer
    Private FITTImerMeasuring As System.Timers.Timer
    Private FITTImerInibition As System.Timers.Timer
    ''' <summary>
    ''' Both flags True means FIT is idle or waiting. The wait timer clears the first flag, the
    ''' measuring timer clears the second, and the inhibition timer sets both back. Those handlers
    ''' run on timer threads while FITCycle reads the flags on the reading thread.
    ''' </summary>
    Private FITTimerWaitFlag As Boolean = True
    Private FITTimerMeasuringFlag As Boolean = True
    Private _FITactualsample As Double = 0


    Public Event SetLedColorFIT(ByVal Ledcolor As Integer, ByVal LedState As Boolean)
    Public Event FitReady()
    Public Event FitTriggered()
    Public Event FitMeasDone_Wait()

    Public WriteOnly Property AvgNumOfPoints() As Integer
        Set(ByVal value As Integer)
            _avgNumOfPoints = value
        End Set
    End Property


    Private UpdateStats As Boolean = True
    Private FILE_NAME As String = "D:\Data.txt"
    ''' <summary>
    ''' Nothing when the file could not be created; every write, reopen and close first checks for
    ''' that.
    ''' </summary>
    Private objwriter As System.IO.StreamWriter
    Public _dataloggingclass As DataLogging
    Public Property DataLoggingClass() As DataLogging
        Get
            Return _dataloggingclass
        End Get
        Set(ByVal value As DataLogging)
            _dataloggingclass = value
        End Set
    End Property

    Public Property StatCTRL() As StatisticsCTRL   'definita per chiamare in scrittura la variabile _Plus2_64FormStatCTRL
        Get
            Return _Plus2_64FormStatCTRL
        End Get
        Set(ByVal value As StatisticsCTRL)
            _Plus2_64FormStatCTRL = value
        End Set
    End Property

    Public WriteOnly Property SampleMultiplyFactor() As Double
        Set(ByVal value As Double)
            _samplemultiplyfactor = value
        End Set
    End Property

    Public WriteOnly Property PowerSensibility() As Double
        Set(ByVal value As Double)
            _powersensibility = value
        End Set
    End Property

    Public WriteOnly Property EnergySensibility() As Double
        Set(ByVal value As Double)
            _energysensibility = value
        End Set
    End Property

    Public WriteOnly Property EnergyThreshold() As Double
        Set(ByVal value As Double)
            _energythreshold = value
        End Set
    End Property

    Public WriteOnly Property FITThreshold() As Double
        Set(ByVal value As Double)
            _FITthreshold = value
        End Set
    End Property

    ''' <summary>
    ''' Value in seconds: the interval is value*1000 ms, so 3 gives 3000 ms and 192 samples. Each
    ''' assignment builds a new timer with its handler. FITCycle enables this timer when a result is
    ''' shown, so it must be set before FIT mode runs.
    ''' </summary>
    Public WriteOnly Property FITInibitTime() As Integer
        Set(ByVal value As Integer)
            _FITInibitTime = value
            _FITInibitSamples = value * 64
            FITTImerInibition = New System.Timers.Timer(_FITInibitTime * 1000)
            AddHandler FITTImerInibition.Elapsed, AddressOf FITInibitionElapsed
        End Set
    End Property


    ''' <summary>
    ''' Same seconds-to-milliseconds rule; FITCycle enables this timer on the first reading at or
    ''' above _FITthreshold.
    ''' </summary>
    Public WriteOnly Property FITWaitForMeas() As Integer
        Set(ByVal value As Integer)
            _FITWaitForMeas = value
            _FITWaitSamples = value * 64
            FITTimerWait = New System.Timers.Timer(_FITWaitForMeas * 1000)
            AddHandler FITTimerWait.Elapsed, AddressOf FitWaitForMeasureElapsed
        End Set
    End Property

    ''' <summary>
    ''' Same rule; this timer bounds sample collection, and _FITMeasureTime*64 also caps the list in
    ''' FITCycle.
    ''' </summary>
    Public WriteOnly Property FITMeasureTime() As Integer
        Set(ByVal value As Integer)
            _FITMeasureTime = value
            _FITMeasureSamples = value * 64
            FITTImerMeasuring = New System.Timers.Timer(_FITMeasureTime * 1000)
            AddHandler FITTImerMeasuring.Elapsed, AddressOf FitMeasuringElapsed
        End Set
    End Property

    ''' <summary>
    ''' Latest FIT-mode reading. It is stored on every packet before the threshold test, so it stays
    ''' current while an average is pending.
    ''' </summary>
    Public Property FITActualSample() As Double
        Get
            Return _FITactualsample
        End Get
        Set(ByVal value As Double)
            _FITactualsample = value
        End Set
    End Property


    Public WriteOnly Property FullScalePower() As Double
        Set(ByVal value As Double)
            _fullscalepower = value
        End Set
    End Property

    Public WriteOnly Property SpectralCoeff() As Double
        Set(ByVal value As Double)
            _spectralcoeff = value
        End Set
    End Property

    Public WriteOnly Property T1() As Double
        Set(ByVal value As Double)
            _t1 = value
        End Set
    End Property

    Public WriteOnly Property T2() As Double
        Set(ByVal value As Double)
            _t2 = value
        End Set
    End Property

    Public WriteOnly Property T3() As Double
        Set(ByVal value As Double)
            _t3 = value
        End Set
    End Property

    Public WriteOnly Property KDER1() As Double
        Set(ByVal value As Double)
            _kder1 = value
        End Set
    End Property

    Public WriteOnly Property KDER2() As Double
        Set(ByVal value As Double)
            _kder2 = value
        End Set
    End Property

    Public WriteOnly Property KDER3() As Double
        Set(ByVal value As Double)
            _kder3 = value
        End Set
    End Property

    Public WriteOnly Property COTEB() As Double
        Set(ByVal value As Double)
            _coteb = value
        End Set
    End Property

    ''' <summary>
    ''' _pnomw and _fssch are read only by CambioScalaAutomatico, where they set the auto-gain
    ''' switching limits.
    ''' </summary>
    Public WriteOnly Property PNOMW() As Double
        Set(ByVal value As Double)
            _pnomw = value
        End Set
    End Property

    Public WriteOnly Property FSSCH() As Double
        Set(ByVal value As Double)
            _fssch = value
        End Set
    End Property

    ''' <summary>
    ''' 1, 10 and 100 fix the channel in mode 1, and 2 selects automatic gain; ManageStatus checks
    ''' overflow only for the three fixed values.
    ''' </summary>
    Public Property SelectedGain() As Integer
        Set(ByVal value As Integer)
            _selectedgain = value
        End Set
        Get
            Return _selectedgain
        End Get
    End Property

    Public Property AutoGain() As Integer
        Set(ByVal value As Integer)
            _autogain = value
        End Set
        Get
            Return _autogain
        End Get
    End Property

    Public Property Sample() As Double
        Get
            Return _sample
        End Get
        Set(ByVal value As Double)
            _sample = value
            ' Only mode 1 passes Sample to DataLoggingClass, which must therefore be set before
            ' power readings start. Every value, including the 0 set during an energy pulse, is
            ' also written to the text file, when it could be created.
            If _measuremode = 1 Then
                DataLoggingClass.Sample = _sample
            End If
            If objwriter IsNot Nothing Then objwriter.Write(_sample.ToString & vbNewLine)
        End Set
    End Property

    Public Property Temperature() As Double
        Get
            Return _temperature
        End Get
        Set(ByVal value As Double)
            _temperature = value
        End Set
    End Property

    Public Property Status() As String
        Get
            Return _status
        End Get
        Set(ByVal value As String)
            _status = value
        End Set
    End Property

    Public Property MeasureMode() As Integer
        Get
            Return _measuremode
        End Get
        Set(ByVal value As Integer)
            _measuremode = value
        End Set
    End Property

    Public Property Acceleration() As Boolean
        Get
            Return _acceleration
        End Get
        Set(ByVal value As Boolean)
            _acceleration = value
        End Set
    End Property

    ''' <summary>
    ''' ManageStatus sets it from the status bit of the selected channel. In modes 1 and 3 it blocks
    ''' new samples; mode 2 does not test it.
    ''' </summary>
    Public Property Overflow() As Boolean
        Get
            Return _overflow
        End Get
        Set(ByVal value As Boolean)
            _overflow = value
        End Set
    End Property

    Public Property Overload() As Boolean
        Get
            Return _overload
        End Get
        Set(ByVal value As Boolean)
            _overload = value
        End Set
    End Property

    ''' <summary>
    ''' Set from status bit 3; while it is True, no mode processes samples.
    ''' </summary>
    Public Property Cool() As Boolean
        Get
            Return _cool
        End Get
        Set(ByVal value As Boolean)
            _cool = value
        End Set
    End Property

    ''' <summary>
    ''' Creates the reading thread without starting it, so the Unstarted test in StartReading starts
    ''' it the first time.
    ''' </summary>
    Public Sub New(ByVal com_handle As Integer)
        COMHDL = com_handle
        ReadDataThread = New Thread(AddressOf ReadData)
        FILE_NAME = "D:\Data" & com_handle & ".txt" ' one file per open meter: two windows can't share one writer
        ' A PC without the folder (no D: drive) or without write access reads without the file.
        Try
            objwriter = New System.IO.StreamWriter(FILE_NAME)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Inizializza i parametri per l'algoritmo 3 e fa partire il ciclo infinito di lettura dati
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StartReading(ByVal InitAlgo3flag As Boolean)
        Dim BytesWritten As Integer = 0
        Dim EventStatus As Integer = 0
        Dim RxDWord As Integer = 0

        ' When InitAlgo3flag is False, the filter rings and a1 to a3 keep their values from the
        ' previous run. When it is True, they are recomputed from the current T1 to T3.
        If InitAlgo3flag Then
            InitAlgo3()     'Inizializzazione algoritmo 3
        End If
        ' After StopReading's Close, BaseStream is Nothing. The file is reopened in append mode so
        ' that earlier samples are kept; a writer that never opened stays Nothing.
        If objwriter IsNot Nothing AndAlso objwriter.BaseStream Is Nothing Then objwriter = New System.IO.StreamWriter(FILE_NAME, True)
        ' A Thread can start only once, so an unstarted thread is started here, and a stopped or
        ' aborted one is replaced by a new thread on ReadData.
        If ReadDataThread.ThreadState = System.Threading.ThreadState.Unstarted Then
            ReadDataThread.Start()
        End If
        ' ThreadState is a bit set, so the test masks for either the Stopped or the Aborted flag.
        If (ReadDataThread.ThreadState And (System.Threading.ThreadState.Stopped Or System.Threading.ThreadState.Aborted)) <> 0 Then
            ReadDataThread = New Thread(AddressOf ReadData)
            ReadDataThread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Clearing the flag lets ReadData leave its loop, and Abort ends the thread at once even
    ''' during a blocking read. Then *COMMAND: (9 characters) is sent and the file closed, and after
    ''' a 500 ms pause the receive buffer is purged.
    ''' </summary>
    Public Sub StopReading()
        Dim bytes_written As Integer = 0
        ReadDataThreadflag = False
        If Not ReadDataThread Is Nothing Then
            If ReadDataThread.IsAlive Then
                ReadDataThread.Abort()
            End If
        End If

        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(COMHDL, "*COMMAND:", 9, bytes_written)
        If objwriter IsNot Nothing Then objwriter.Close()
        System.Threading.Thread.Sleep(500)
        ' The stream's last binary frames are dropped: the next command's reply is read as a string,
        ' which under Mono cannot hold bytes that are no valid characters.
        D2XX_Unit_NET.FT_Purge(COMHDL, D2XX_Unit_NET.FT_PURGE_RX)
    End Sub

    ''' <summary>
    ''' Reads data cyclically from the device on a background thread, until reading is stopped.
    ''' </summary>
    ''' <remarks>This function scans the incoming bytes in order to detect the packet start character.
    ''' When it is detected, bytes are stored into a 23 sized buffer that holds all measure information.
    ''' Information is mapped as follows:
    ''' 
    ''' -           byte                        name
    ''' -           0                           packet start (always equal to 'A' aka 65)
    ''' -           1 / 2-3-4                   sign / X1 value
    ''' -           5 / 6-7-8                   sign / X10 value
    ''' -           9 / 10-11-12                sign / X100 value
    ''' -           14-15-16                    Temp (ASCII)
    ''' -           18-19-20-21-22              status value (ASCII)
    ''' 
    ''' Each line ends with '#'.
    ''' </remarks>
    Private Sub ReadData()
        Dim RxBuffer(22) As Byte                ' Read Buffer
        Dim RxChar As Byte                      ' Single byte read
        Dim RxDWord As Integer = 0              ' How many bytes were read?
        Dim procid As Double = 0
        Dim BytesReceived As Integer = 0        ' How many bytes were returned?
        Dim X1 As Single = 0
        Dim X10 As Single = 0
        Dim X100 As Single = 0
        Dim bool As Boolean = False
        Dim misura_watt As Double = 0
        Dim avg As Double = 0
        Dim power_sample As Double = 0
        Dim bytes_written As Integer = 0
        Dim EventStatus As Integer = 0
        Dim RxChar_iter As Integer = 0
        Dim StartiingFlag As Boolean = False

        Dim X1Saturated As Boolean = False
        Dim X10Saturated As Boolean = False
        Dim X100Saturated As Boolean = False

        ' Requests the stream with *DATA: (6 characters) before any byte is read.
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(COMHDL, "*DATA:", 6, bytes_written)

        ' Discards incoming bytes until one equals &H3B. A failed or empty read here shows the
        ' error and ends the thread before the packet loop starts.
        While (RxChar_iter <> &H3B)
            D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_Bytes(COMHDL, RxChar_iter, 1, RxDWord)
            If D2XX_Unit_NET.FT_Status <> D2XX_Unit_NET.FT_OK Or RxDWord = 0 Then
                ExitOnError()
                Return
            End If
        End While

        ' One more byte after the marker is consumed and not checked, so the packet search starts
        ' past it.
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_Bytes(COMHDL, RxChar_iter, 1, RxDWord)

        ReadDataThreadflag = True
        cond_samples_count = 0
        Do While ReadDataThreadflag    'Questo indica un ciclo infinito
            'Se non sono all'inizio della nuova misura cerco il carattere 'A' che indica l'inizio del pacchetto:
            For i = 0 To 22
                ' Reads one byte at a time. If the first byte is not 'A', the rest of the line is
                ' skipped at finceckA, so a partial line after synchronising is dropped rather
                ' than parsed.
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_Bytes(COMHDL, RxChar, 1, RxDWord)
                If D2XX_Unit_NET.FT_Status <> D2XX_Unit_NET.FT_OK Then
                    ExitOnError()
                    Return
                End If
                If (i = 0) And (RxChar <> &H41) Then
                    GoTo finceckA
                End If
                RxBuffer(i) = RxChar
            Next

            '1_Extracting temperature info
            Try
                Dim str_temp As Byte() = New Byte(1) {RxBuffer(14), RxBuffer(15)}
                Dim str_temp2 As Byte() = New Byte(0) {RxBuffer(16)}
                ' Bytes 14 and 15 are whole units and byte 16 is tenths, so "2","3","5" gives
                ' 23.5. If the conversion throws, the previous temperature is kept and the
                ' formulas use it.
                Me.Temperature = CDbl(System.Text.Encoding.ASCII.GetString(str_temp)) + CDbl(System.Text.Encoding.ASCII.GetString(str_temp2)) * 0.1
            Catch ex As Exception

            End Try

            '2_Extracting and converting Status Bytes
            Dim str_status As Byte() = New Byte(4) {RxBuffer(18), RxBuffer(19), RxBuffer(20), RxBuffer(21), RxBuffer(22)}
            Dim str_status_string As String = System.Text.Encoding.ASCII.GetString(str_status)

            Dim Status16bit As UShort
            Try
                ' Five ASCII digits give a number, which is written as 16 binary digits with the
                ' most significant first, so string index k is bit 15-k. For example "00001"
                ' becomes "0000000000000001", whose index 15 is the head bit ManageStatus tests.
                Status16bit = Convert.ToInt16(str_status_string)
            Catch ex As Exception
            End Try
            Dim statusstr As String = Convert.ToString(Status16bit, 2).PadLeft(16, "0"c)
            ManageStatus(statusstr)

            '3_Extracting channels data
            'Extracting X1 gain factor:
            X1 = RxBuffer(2) * 65536 + RxBuffer(3) * 256 + RxBuffer(4)
            ' Each channel is a 24-bit magnitude, high byte first, after a sign byte: bytes 1,0,2
            ' give 65538, negated when the sign byte is '-'. A high byte of exactly 1 is later
            ' read as that channel's saturation mark.
            If RxBuffer(1) = Asc("-") Then X1 = -X1
            'Extracting X10 gain factor:
            X10 = RxBuffer(6) * 65536 + RxBuffer(7) * 256 + RxBuffer(8)
            If RxBuffer(5) = Asc("-") Then X10 = -X10
            'Extracting X100 gain factor:
            X100 = RxBuffer(10) * 65536 + RxBuffer(11) * 256 + RxBuffer(12)
            If RxBuffer(9) = Asc("-") Then X100 = -X100

            If (MeasureMode = 1) Then
                If (Not Overflow And Not Cool) Then
                    Select Case SelectedGain
                        Case 1 'X1 gain selected
                            ' Fixed gains multiply the counts by 100, 10 or 1 so that all channels
                            ' share X100's scale before the common divisor. coteb_complete adds a
                            ' linear temperature term: with _coteb 0.9 it is 1.0 at 20 and 1.025
                            ' at 25. No filtering applies, and the result is rounded to five
                            ' decimals.
                            Dim phot As Double = (((X1 * 100) / (8000.0 * 1.171429)))
                            Dim coteb_complete As Double = _coteb + (1.0 - _coteb) / 20.0 * Temperature
                            Sample = Math.Round(phot * ((coteb_complete * _spectralcoeff) / _powersensibility), 5)
                        Case 10 'X10 gain selected
                            Dim phot As Double = (((X10 * 10) / (8000.0 * 1.171429)))
                            Dim coteb_complete As Double = _coteb + (1.0 - _coteb) / 20.0 * Temperature
                            Sample = Math.Round(phot * ((coteb_complete * _spectralcoeff) / _powersensibility), 5)
                        Case 100 'X100 gain
                            Dim phot As Double = (((X100 * 1) / (8000.0 * 1.171429)))
                            Dim coteb_complete As Double = _coteb + (1.0 - _coteb) / 20.0 * Temperature
                            Sample = Math.Round(phot * ((coteb_complete * _spectralcoeff) / _powersensibility), 5)
                        Case 2 'X Auto Gain selected
                            If AutoGain = 1 Then
                                ' The channel chosen after the previous packet goes through
                                ' CalcAlgo3, scaled to X100 units, so the filters receive one
                                ' scale whichever channel is read.
                                misura_watt = CalcAlgo3(X1 * 100) 'sample is multiplied * 100
                            ElseIf AutoGain = 10 Then
                                misura_watt = CalcAlgo3(X10 * 10)
                            Else
                                misura_watt = CalcAlgo3(X100)
                            End If

                            ' The saturation flags come from each channel's high byte, not from
                            ' the status bits that ManageStatus uses.
                            If RxBuffer(10) = 1 Then
                                X100Saturated = True
                            Else
                                X100Saturated = False
                            End If

                            If RxBuffer(6) = 1 Then
                                X10Saturated = True
                            Else
                                X10Saturated = False
                            End If

                            If RxBuffer(2) = 1 Then
                                X1Saturated = True
                            Else
                                X1Saturated = False
                            End If
                            ' The gain chosen here applies from the next packet; this packet's
                            ' filtered value is still the one shown.
                            CambioScalaAutomatico(misura_watt, X1Saturated, X10Saturated, X100Saturated)
                            Sample = misura_watt
                    End Select
                    ' StatCTRL must be assigned before mode 1 runs. Like Sample, it changes only
                    ' when neither Overflow nor Cool is set.
                    StatCTRL.StatLastSample = Sample ' Aggiorno le statistiche
                End If
            End If

            ' Picks the most sensitive channel whose high byte is not 1: X100, else X10 times 10,
            ' else X1 times 100. Any other combination, such as X10 marked with X100 unmarked,
            ' reuses misura_watt from the previous packet and leaves the filters unchanged. Energy
            ' mode runs even with Overflow set.
            If (MeasureMode = 2 And Not Cool) Then
                If RxBuffer(10) = 0 And RxBuffer(6) = 0 And RxBuffer(2) = 0 Then
                    misura_watt = CalcAlgo3(X100)
                End If
                If RxBuffer(10) = 1 And RxBuffer(6) = 0 And RxBuffer(2) = 0 Then
                    misura_watt = CalcAlgo3(X10 * 10)
                End If
                If RxBuffer(10) = 1 And RxBuffer(6) = 1 And RxBuffer(2) = 0 Then
                    misura_watt = CalcAlgo3(X1 * 100)
                End If
                EnergyCycle(misura_watt)
            End If

            ' Uses the same channel choice as energy mode, but Overflow also stops FIT samples.
            If (MeasureMode = 3 And Not Overflow And Not Cool) Then     'FIT Mode
                If RxBuffer(10) = 0 And RxBuffer(6) = 0 And RxBuffer(2) = 0 Then
                    misura_watt = CalcAlgo3(X100)
                End If
                If RxBuffer(10) = 1 And RxBuffer(6) = 0 And RxBuffer(2) = 0 Then
                    misura_watt = CalcAlgo3(X10 * 10)
                End If
                If RxBuffer(10) = 1 And RxBuffer(6) = 1 And RxBuffer(2) = 0 Then
                    misura_watt = CalcAlgo3(X1 * 100)
                End If
                FITCycle(misura_watt)
            End If
finceckA:
            ' Advances to the '#' that ends the line, both after a parsed packet and after a
            ' rejected start byte. A failed or empty read here ends the thread through
            ' ExitOnError.
            While RxChar <> &H23
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_Bytes(COMHDL, RxChar, 1, RxDWord)
                '0x23 is # and is the end of the line
                If D2XX_Unit_NET.FT_Status <> D2XX_Unit_NET.FT_OK Then
                    ExitOnError()
                    Return
                End If

                If RxDWord = 0 Then  'no byte received
                    ExitOnError()
                    Return
                End If
            End While
        Loop
    End Sub



    ''' <summary>
    ''' Each caller returns right after this call, which ends the reading thread; the message box
    ''' therefore opens on that thread.
    ''' </summary>
    Private Sub ExitOnError()
        MessageBox.Show("WARNING! Communication with device lost!", "CRTICAL ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        RaiseEvent DeviceDisconnected()
    End Sub

    Public Sub ResetAvg()
        AvgPointsList.Clear()
    End Sub

    ''' <summary>
    ''' Switching has hysteresis: moving to a higher gain needs the reading below 80% of a limit,
    ''' and moving back needs it above 90% or a saturated channel. The X10/X100 limit is _fssch/10
    ''' when _pnomw exceeds 6*_fssch, else _pnomw/10. For example, with _fssch 1 and _pnomw 10 the
    ''' limit is 0.1: at gain 10 a reading of 0.05 moves to 100, and at gain 100 a reading above
    ''' 0.09 goes back to 10.
    ''' </summary>
    Private Sub CambioScalaAutomatico(ByVal MisuraWatt As Double, ByVal X1Saturated As Boolean, ByVal X10Saturated As Boolean, ByVal X100Saturated As Boolean)
        Dim soglia_up_x1 As Double = 0
        If _pnomw > 6 * _fssch Then
            soglia_up_x1 = _fssch / 10
        Else
            soglia_up_x1 = _pnomw / 10
        End If

        Select Case AutoGain
            Case 1
                If (MisuraWatt < 0.8 * (_fssch)) And (X10Saturated = False) Then
                    AutoGain = 10
                Else
                    'Siamo già a massimo guadagno
                End If
            Case 10
                If (MisuraWatt < 0.8 * soglia_up_x1) And (X100Saturated = False) Then
                    AutoGain = 100
                ElseIf ((MisuraWatt > 0.9 * _fssch) Or (X10Saturated = True)) Then
                    AutoGain = 1
                End If
            Case 100
                If ((MisuraWatt > 0.9 * soglia_up_x1) Or (X100Saturated = True)) Then
                    AutoGain = 10
                Else
                    'Siamo già al minimo guadagno
                End If
        End Select
    End Sub

    Private Sub EnergyCycle(ByVal energysample As Double)
        ' Three states follow EnergyAcqInProgress: idle samples below threshold build the
        ' baseline, every sample at or above threshold is integrated, and the first sample below
        ' threshold during a pulse closes it.
        If energysample < _energythreshold And Not EnergyAcqInProgress Then     'To avoid oscillations
            EnergySamplesList.Clear()
            EnergyIntegral = 0
            ' EnergyOffsetCount rises to 31 and then stays there. Each later sample is written to
            ' slot 31 and the array shifts left by one, so the most recent samples stay in arrival
            ' order with the oldest in slot 0.
            EnergyOffsetArray(EnergyOffsetCount) = energysample
            If EnergyOffsetCount = EnergyOffsetArray.Count - 1 Then
                System.Array.Copy(EnergyOffsetArray, 1, EnergyOffsetArray, 0, EnergyOffsetArray.Count - 1)
            End If
            If EnergyOffsetCount = EnergyOffsetArray.Count - 1 Then
                EnergyOffsetCount = EnergyOffsetArray.Count - 1
            Else
                EnergyOffsetCount += 1
            End If
            RaiseEvent SetLedColorEnergy(LEDCOLOR.GREEN, True)
            RaiseEvent EnergyReady()
        Else
            If energysample >= _energythreshold Then         'if we are currently measuring within a valid pulse:
                EnergyAcqInProgress = True
                ' The baseline is the mean of slots 0 to 9, the oldest stored samples, recomputed
                ' on every pulse sample. Slots that were never filled hold 0 and count in that
                ' mean.
                System.Array.Copy(EnergyOffsetArray, 0, EnergyOffsetSubArray, 0, 10)
                EnergyOffset = EnergyOffsetSubArray.Average
                ' Removes the baseline and adds half the threshold: with threshold 0.2, baseline
                ' 0.01 and reading 1.0, the result is 1.0 - 0.01 + 0.1 = 1.09. Each term is
                ' rounded to five decimals before it is summed; the list keeps the unrounded
                ' value.
                Dim correctedSample As Double = energysample - EnergyOffset + (_energythreshold / 2.0)
                EnergyIntegral += Math.Round(correctedSample, 5)

                EnergySamplesList.Add(correctedSample)

                Sample = 0                      'Se durante la misurazione prevedo di far apparire 0 nel display e non il valore dell'integrale, anche perchè il campione andrebbe ricalcolato in un ciclo for e in real time, che non potrebbe essere eseguito in iterazione della frequenza di campionamento(10ms)
                RaiseEvent SetLedColorEnergy(LEDCOLOR.RED, True)
                RaiseEvent EnergyTriggered()
            Else
                If energysample < _energythreshold And EnergyAcqInProgress Then
                    'This is in the case of the sample is below the energy threshold and the measurement is in progress. It means that we are exiting from the pulse, and need to calculate the
                    'value of the integral
                    Dim energy_power As Double = EnergyIntegral / 64 / _fullscalepower
                    ' Energy is the integral divided by 64. It is rounded to steps of 1/500000 of
                    ' _fullscalepower and then scaled back, so integral 128 with full scale 2
                    ' gives 128/64/2 = 1 and Sample becomes 2.
                    energy_power = Math.Round((energy_power * 500000)) / 500000.0

                    Sample = energy_power * _fullscalepower
                    StatCTRL.StatLastSample = Sample
                    ' Aggiorno le statistiche

                    EnergyAcqInProgress = False
                    ' The baseline starts again from empty after each pulse, so the next pulse is
                    ' measured against samples taken after this one.
                    EnergyOffsetCount = 0
                    System.Array.Clear(EnergyOffsetArray, 0, EnergyOffsetArray.Count)
                    System.Array.Clear(EnergyOffsetSubArray, 0, EnergyOffsetSubArray.Count)
                    RaiseEvent SetLedColorEnergy(LEDCOLOR.RED, False)
                    RaiseEvent EnergyMeasureDone()
                End If
            End If
        End If

    End Sub



    ''' <summary>
    ''' State machine on the FIT flags. It shows ready while both flags are True and the reading is
    ''' below _FITthreshold, and a reading at or above the threshold starts the wait timer. After
    ''' that timer elapses, samples are collected until the measuring timer elapses. Then the
    ''' average is shown and the inhibition timer runs; its handler clears the list and sets both
    ''' flags back.
    ''' </summary>
    Private Sub FITCycle(ByVal FITsample As Double)
        FITActualSample = FITsample
        If FITsample < _FITthreshold And FITTimerWaitFlag And FITTimerMeasuringFlag Then
            UpdateStats = True
            RaiseEvent SetLedColorFIT(LEDCOLOR.GREEN, True)
            RaiseEvent FitReady()
        Else
            ' Once the wait timer is running, a later reading below threshold shows ready again
            ' but does not stop the timer, so collection still follows.
            If FITsample >= _FITthreshold And FITTimerWaitFlag Then
                If Not FITTimerWait.Enabled Then
                    FITTimerWait.Enabled = True
                End If
                ' Colour 3 is not part of LEDCOLOR; subscribers receive it unchanged.
                RaiseEvent SetLedColorFIT(3, True)
                RaiseEvent FitTriggered()
            Else
                If Not FITTimerWaitFlag And FITTimerMeasuringFlag Then
                    If Not FITTImerMeasuring.Enabled Then
                        FITTImerMeasuring.Enabled = True
                    End If
                    ' Every reading, including one below threshold, is added while Count is at
                    ' most _FITMeasureTime*64, so 2 seconds allow up to 129 entries.
                    If Not (FITSamplesList.Count > (_FITMeasureTime) * 64) Then
                        FITSamplesList.Add(FITsample)
                    End If
                Else
                    If Not FITTimerWaitFlag And Not FITTimerMeasuringFlag Then
                        If Not FITTImerInibition.Enabled Then
                            FITTImerInibition.Enabled = True
                        End If
                        ' The collecting branch adds one sample as it starts the measuring timer;
                        ' the list is empty only once inhibition has ended.
                        SyncLock FITSamplesList
                            If FITSamplesList.Count > 0 Then Sample = FITSamplesList.Average
                        End SyncLock
                        ' Only the ready branch sets UpdateStats back to True, so each FIT cycle
                        ' passes one value to the statistics even though this branch runs on every
                        ' packet during inhibition.
                        If UpdateStats Then
                            StatCTRL.StatLastSample = Sample
                            ' Aggiorno statistiche solo una volta ( altrimenti vengono valutati piu volte i valori)
                            UpdateStats = False
                        End If
                        RaiseEvent SetLedColorFIT(LEDCOLOR.RED, True)
                        RaiseEvent FitMeasDone_Wait()
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Runs on a thread-pool thread. Disabling the timer makes it fire once per trigger, and
    ''' clearing the flag moves FITCycle into collection on its next packet.
    ''' </summary>
    Private Sub FitWaitForMeasureElapsed(ByVal source As Object, ByVal e As ElapsedEventArgs)
        FITTimerWait.Enabled = False
        FITTimerWaitFlag = False
    End Sub

    ''' <summary>
    ''' Ends collection; on its next packet FITCycle enters the result and inhibition branch.
    ''' </summary>
    Private Sub FitMeasuringElapsed(ByVal source As Object, ByVal e As ElapsedEventArgs)
        FITTImerMeasuring.Enabled = False
        FITTimerMeasuringFlag = False
    End Sub

    ''' <summary>
    ''' Restores the idle state: the list is emptied under the same lock FITCycle holds while
    ''' averaging, and then both flags become True, so the next reading at or above threshold starts
    ''' a new cycle.
    ''' </summary>
    Private Sub FITInibitionElapsed(ByVal source As Object, ByVal e As ElapsedEventArgs)
        FITTImerInibition.Enabled = False
        SyncLock FITSamplesList
            FITSamplesList.Clear()
        End SyncLock
        FITTimerWaitFlag = True
        FITTimerMeasuringFlag = True
    End Sub
    ''' <summary>
    ''' StatusString is ReadData's 16-character binary text, where index k is bit 15-k. A '0' at
    ''' index 15 stops the loop after this packet and raises HeadDisconnected. Indexes 3, 2 and 1
    ''' mark overflow for gains 1, 10 and 100, index 9 sets Overload and index 12 sets Cool. Any
    ''' other SelectedGain, such as 2, clears Overflow.
    ''' </summary>
    Private Sub ManageStatus(ByVal StatusString)
        Status = StatusString
        If StatusString(15) = "0" Then      'Miniplug is disconnected from the Head
            ReadDataThreadflag = False
            MessageBox.Show("WARNING! Sensor head has been disconnected from electronics!", "CRTICAL ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            RaiseEvent HeadDisconnected()
        End If

        If (SelectedGain = 1) And (StatusString(3) = "1") Then        'X1 is saturated
            Overflow = True
        ElseIf (SelectedGain = 10) And (StatusString(2) = "1") Then   'X10 is saturated
            Overflow = True
        ElseIf (SelectedGain = 100) And (StatusString(1) = "1") Then  'X100 is saturated
            Overflow = True
        Else
            Overflow = False
        End If

        If CStr(StatusString(9)) = "1" Then               'Overload is equal to SELF TEST bit in Status String
            Overload = True
        Else
            Overload = False
        End If

        If CStr(StatusString(12)) = "1" Then              'Overtemperature
            Cool = True
        Else
            Cool = False
        End If
    End Sub

    ''' <summary>
    ''' Recomputes a1 to a3 and zeroes all three rings, so no earlier history enters der1 to der3.
    ''' The pointers keep their positions; with every slot at 0, only their spacing matters.
    ''' </summary>
    Private Sub InitAlgo3()
        CalcAFactorsForAlgo3()
        System.Array.Clear(Vfilt1, 0, Vfilt1.Length)
        System.Array.Clear(Vfilt2, 0, Vfilt2.Length)
        System.Array.Clear(Vfilt3, 0, Vfilt3.Length)
    End Sub

    Private Sub CalcAFactorsForAlgo3()
        ' a = π/(32·t + π) is the factor of one exponential smoothing step. t = 0 gives 1, which
        ' passes the input straight through, t = π/32 gives 0.5, and a larger t gives a smaller
        ' factor and a slower response.
        a1 = Math.PI / ((32 * _t1) + Math.PI)
        a2 = Math.PI / ((32 * _t2) + Math.PI)
        a3 = Math.PI / ((32 * _t3) + Math.PI)
    End Sub

    Private Function CalcAlgo3(ByVal SampleBit As Single) As Double
        Dim retvalue As Double = 0
        Dim coteb_complete As Double = _coteb + (1.0 - _coteb) / 20.0 * Temperature
        Dim phot As Double = (SampleBit / (8000.0 * 1.171429))

        'New computation
        Vfilt1(pointer_buff_campioni_new) = Vfilt1(pointer_buff_campioni_new_meno1) + a1 * (phot - Vfilt1(pointer_buff_campioni_new_meno1))
        Dim der1 As Double = (Vfilt1(pointer_buff_campioni_new) - Vfilt1(pointer_buff_campioni_new_meno32)) * 2
        Vfilt2(pointer_buff_campioni_new) = Vfilt2(pointer_buff_campioni_new_meno1) + a2 * (phot - Vfilt2(pointer_buff_campioni_new_meno1))
        Dim der2 As Double = (Vfilt2(pointer_buff_campioni_new) - Vfilt2(pointer_buff_campioni_new_meno32)) * 2
        Dim syn As Double = (Vfilt1(pointer_buff_campioni_new) + (_kder1 * der1) + (_kder2 * der2))
        Vfilt3(pointer_buff_campioni_new) = Vfilt3(pointer_buff_campioni_new_meno1) + a3 * (syn - Vfilt3(pointer_buff_campioni_new_meno1))
        Dim der3 As Double = (Vfilt3(pointer_buff_campioni_new) - Vfilt3(pointer_buff_campioni_new_meno32)) * 2

        Dim derder As Double = Vfilt3(pointer_buff_campioni_new) + (_kder3 * der3)

        'Set pointer to the NEW value
        If (pointer_buff_campioni_new < 32) Then
            pointer_buff_campioni_new += 1
        Else
            pointer_buff_campioni_new = 0
        End If

        'Set pointer to the OLD-1 value
        If (pointer_buff_campioni_new_meno1 < 32) Then
            pointer_buff_campioni_new_meno1 += 1
        Else
            pointer_buff_campioni_new_meno1 = 0
        End If

        'Set pointer to the OLD-32 value
        If (pointer_buff_campioni_new_meno32 < 32) Then
            pointer_buff_campioni_new_meno32 += 1
        Else
            pointer_buff_campioni_new_meno32 = 0
        End If

        ' Energy mode returns syn without the third stage, scaled by _energysensibility. Other
        ' modes return the stage-1 value or derder, depending on Acceleration, scaled by
        ' _powersensibility. Both results are rounded to five decimals.
        If MeasureMode = 2 Then 'derivative equation used in the case of energy measure
            retvalue = syn
        Else
            If Acceleration = False Then
                ' The pointers have moved on: the _meno1 slot holds the value just computed.
                retvalue = Vfilt1(pointer_buff_campioni_new_meno1)
            Else
                retvalue = derder
            End If
            Return Math.Round(retvalue * ((coteb_complete * _spectralcoeff) / _powersensibility), 5)
        End If
        Return Math.Round(retvalue * ((coteb_complete * _spectralcoeff) / _energysensibility), 5)
    End Function

End Class
