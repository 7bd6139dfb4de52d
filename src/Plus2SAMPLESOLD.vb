Imports ORION.D2XX_Unit_NET
Imports System.IO


''' <summary>
''' Reads 23-byte frames from the device on a background thread and runs one of three pipelines
''' chosen by MeasureMode: power, energy or FIT. All three share buffer_campioni and
''' pointer_buff_campioni. Events and message boxes are raised on the reading thread or on timer
''' threads, never on the UI thread.
''' </summary>
Public Class Plus2SAMPLESOLD
    'Costanti generali
    Private Const BFR_DIM_AD_SAMPLE_POWER_METER As Integer = 128
    ''' <summary>
    ''' Half of the 128-sample window. Each window sum adds 64 samples, so emme1 covers the older
    ''' half and emme128 the newer half.
    ''' </summary>
    Private Const BFR_DIM_SAMPLE_POWER_METER2 As Integer = 64
    '---ORIGINALI----
    Private COMHDL As Integer               'Handle for the communication port with PLUS
    Private ReadDataThread As System.Threading.Thread = Nothing     'Thread used to read data
    Private ReadDataThreadflag As Boolean = False           'Flag used to start/stop ADC read thread (500Ksps)

    'Variabili per media 8 campioni FW
    Private _avgNumOfPoints As Integer = 8
    ''' <summary>
    ''' Power results waiting to be averaged into Sample. Sample changes only when the count equals
    ''' _avgNumOfPoints exactly. If that value is lowered below the count already held, Sample stops
    ''' updating until ResetAvg clears the list.
    ''' </summary>
    Private AvgPointsList As New List(Of Double)

    'Algoritmo 1 (mediato su 128 campioni)
    'Buffer di 129 interi dove memorizzare i campioni appena calcolati
    Private buffer_campioni(BFR_DIM_AD_SAMPLE_POWER_METER) As Integer
    'Puntatore al buffer nel quale scrivere il prossimo campione ricevuto. Di fatto
    'questo contiene sempre l'indice dell'elemento più vecchio nel buffer (che corrisponde
    'al primo campione ADC)
    Private pointer_buff_campioni As Integer = 0
    'Variabili necessarie a trasformare la somma integer in float
    Private emme1 As Double
    ''' <summary>
    ''' The names are crossed: calcolo_emme_n_128 fills emme1 from the older 64 samples, and
    ''' calcolo_emme_n_1 fills emme128 from the newer 64.
    ''' </summary>
    Private emme128 As Double = 0.0
    Private tmpf1 As Double
    Private tmpf2 As Double
    Private tmpf3 As Double
    Private base As Double
    'Var di temporizzazione con l'arrivo dei dati sul P445. Dice se il buffer buffer_campioni[] di
    'emme è pieno o no
    Private buffer_pieno As Int16 = 0
    'Viaggio dello scope per lo scambio dati in memoria con UserInterface
    Private _Plus2FormStatCTRL As StatisticsCTRL
    'Variabili
    Private _samplemultiplyfactor As Double = 1.0
    ''' <summary>
    ''' Divisor of every power result. Left at 0, results are infinite or NaN, so it must be set
    ''' before reading.
    ''' </summary>
    Private _powersensibility As Double = 0
    Private _energysensibility As Double = 0
    Private _energythreshold As Double = 0
    Private _spectralcoeff As Double = 1.0
    Private _fullscalepower As Double = 0
    Private _sample As Double = 0
    ''' <summary>
    ''' 1, 10 and 100 select a fixed ADC channel. 2 selects automatic ranging driven by AutoGain.
    ''' </summary>
    Private _selectedgain As Integer = 0
    Private _autogain As Integer = 1
    Private _temperature As Double = 0
    ''' <summary>
    ''' Linear temperature correction: factor = _cotea * Temperature + _coteb. With 0.002, 0.95 and
    ''' 25 degrees the factor is 1.0.
    ''' </summary>
    Private _cotea As Double = 0
    Private _coteb As Double = 0
    Private _kder As Double = 0
    Private _hrap As Double = 0
    Private _kdere As Double = 0
    Private _hrape As Double = 0
    Private a1 As Double = 0
    Private a2 As Double = 0
    Private a3 As Double = 0
    Private _measuremode As Integer = 1
    Private _acceleration As Boolean = True
    Private _overflow As Boolean = False
    Private _overload As Boolean = False
    Private _cool As Boolean = False
    Private _roundprecision As Integer = 0
    Private _fssch As Double = 0

    'Algoritmo 2
    Private Const BFR_DIM_AD_SAMPLE_NEW As Integer = 33
    Private Vfilt1(BFR_DIM_AD_SAMPLE_NEW) As Double
    Private Vfilt2(BFR_DIM_AD_SAMPLE_NEW) As Double
    Private Vfilt3(BFR_DIM_AD_SAMPLE_NEW) As Double
    Private pointer_buff_campioni_new As UShort = 0
    Private pointer_buff_campioni_new_meno1 As UShort = 32
    Private pointer_buff_campioni_new_meno32 As UShort = 1
    Private _status As String
    Private cond_samples_count As Integer
    Private conditioned_samples_array(7) As Double
    Private X1Saturated As Boolean = False
    Private X10Saturated As Boolean = False
    Private X100Saturated As Boolean = False


    '------------------------------------------------------------------------------------
    '------------------ENERGY---------------------------------------------------------------------------------------------------

    'Gestione energy
    'Array utilizzato per calcolare l'offset a zero dell energy
    'Il valore dell'array viene inserito di campione in campione e viene fatta la media dell'array per ottenere 
    'Il valore di offset da sottrarre al segnale ( viene sempre letto il valore mediato) per la misura di Energy
    Private EnergyOffsetArray(31) As Double
    Private EnergyOffsetSubArray(9) As Double
    Private EnergyOffsetCount As Integer = 0
    Private EnergyOffset As Double = 0
    Private EnergyAcqInProgress As Boolean = False
    Private EnergyIntegral As Double = 0
    'Lista dele campioni selezionati per la misura dell'energy ( superano la soglia Energy )
    Private EnergySamplesList As New List(Of Double)
    Private energy_peak As Double = 0

    'Gestione inibizione energy
    Private EnergyInibitionTimer As System.Timers.Timer
    Private _energyinibittime As Integer = 0
    Private EnergyInibFlag As Boolean = False

    Private EnergySample As Double = 0

    '------------------FIT---------------------------------------------------------------------------------------------------

    'Gestione threshold FIT
    Private _FITthreshold As Double = 0
    Private _FITInibitTime As Integer = 0
    Private _FITWaitForMeas As Integer = 0
    Private _FITMeasureTime As Integer = 0
    Private FITAcqInProgress As Boolean = False
    'Lista dei campioni ( filtrati con IIR) per la misura FIT
    Private FITSamplesList As New List(Of Double)
    'Timers
    Private FITTimerWait As System.Timers.Timer
    Private FITTImerMeasuring As System.Timers.Timer
    Private FITTImerInibition As System.Timers.Timer
    'Flags
    Private FITTimerWaitFlag As Boolean = True
    Private FITTimerMeasuringFlag As Boolean = True

    Private FITSample As Double = 0

    Private _FITactualsample As Double = 0
    Private UpdateStats As Boolean = True

    'Events
    Public Event HeadDisconnected()
    Public Event DeviceDisconnected()
    Public Event SetLedColorEnergy(Ledcolor As Integer, LedState As Integer, TextColor As Integer)
    Public Event SetLedColorFIT(Ledcolor As Integer, LedState As Boolean)

    Public WriteOnly Property AvgNumOfPoints As Integer
        Set(value As Integer)
            _avgNumOfPoints = value
        End Set
    End Property

    Public Property StatCTRL As StatisticsCTRL
        Get
            Return _Plus2FormStatCTRL
        End Get
        Set(ByVal value As StatisticsCTRL)
            _Plus2FormStatCTRL = value
        End Set
    End Property

    Public WriteOnly Property SampleMultiplyFactor As Double
        Set(ByVal value As Double)
            _samplemultiplyfactor = value
        End Set
    End Property
    Public WriteOnly Property PowerSensibility As Double
        Set(ByVal value As Double)
            _powersensibility = value
        End Set
    End Property
    Public WriteOnly Property KDERP As Double
        Set(ByVal value As Double)
            _kder = value
        End Set
    End Property
    Public WriteOnly Property HRAP As Double
        Set(ByVal value As Double)
            _hrap = value
        End Set
    End Property
    Public WriteOnly Property KDERE As Double
        Set(ByVal value As Double)
            _kdere = value
        End Set
    End Property
    Public WriteOnly Property HRAPE As Double
        Set(ByVal value As Double)
            _hrape = value
        End Set
    End Property
    Public WriteOnly Property FSSCH As Double
        Set(ByVal value As Double)
            _fssch = value
        End Set
    End Property
    Public WriteOnly Property EnergySensibility As Double
        Set(ByVal value As Double)
            _energysensibility = value
        End Set
    End Property
    Public WriteOnly Property EnergyThreshold As Double
        Set(ByVal value As Double)
            _energythreshold = value
        End Set
    End Property
    Public WriteOnly Property EnergyInibitTime As Integer
        Set(ByVal value As Integer)
            _energyinibittime = value
            ' The interval is in milliseconds, so seconds are multiplied by 1000. A value of 0 or
            ' less makes the Timer constructor throw ArgumentException. EnergyCycle enables this
            ' timer, so this must be set before ENERGY mode.
            EnergyInibitionTimer = New System.Timers.Timer(_energyinibittime * 1000)
            AddHandler EnergyInibitionTimer.Elapsed, AddressOf EnergyInibitionTimerElapsed
        End Set
    End Property
    Public WriteOnly Property FITThreshold As Double
        Set(ByVal value As Double)
            _FITthreshold = value
        End Set
    End Property
    ''' <summary>
    ''' As with EnergyInibitTime, each FIT time builds its own timer. All three FIT times must be
    ''' set before FIT mode, because FITCycle enables those timers.
    ''' </summary>
    Public WriteOnly Property FITInibitTime As Integer
        Set(ByVal value As Integer)
            _FITInibitTime = value
            FITTImerInibition = New System.Timers.Timer(_FITInibitTime * 1000)
            AddHandler FITTImerInibition.Elapsed, AddressOf FITInibitionElapsed
        End Set
    End Property
    Public WriteOnly Property FITWaitForMeas As Integer
        Set(ByVal value As Integer)
            _FITWaitForMeas = value
            FITTimerWait = New System.Timers.Timer(_FITWaitForMeas * 1000)
            AddHandler FITTimerWait.Elapsed, AddressOf FitWaitForMeasureElapsed
        End Set
    End Property
    Public WriteOnly Property FITMeasureTime As Integer
        Set(ByVal value As Integer)
            _FITMeasureTime = value
            FITTImerMeasuring = New System.Timers.Timer(_FITMeasureTime * 1000)
            AddHandler FITTImerMeasuring.Elapsed, AddressOf FitMeasuringElapsed
        End Set
    End Property
    Public Property FITActualSample As Double
        Set(ByVal value As Double)
            _FITactualsample = value
        End Set
        Get
            Return _FITactualsample
        End Get
    End Property
    Public WriteOnly Property FullScalePower As Double
        Set(ByVal value As Double)
            _fullscalepower = value
        End Set
    End Property
    Public WriteOnly Property SpectralCoeff As Double
        Set(ByVal value As Double)
            _spectralcoeff = value
        End Set
    End Property
    Public WriteOnly Property COTEA As Double
        Set(ByVal value As Double)
            _cotea = value
        End Set
    End Property
    Public WriteOnly Property COTEB As Double
        Set(ByVal value As Double)
            _coteb = value
        End Set
    End Property
    Public Property SelectedGain As Integer
        Get
            Return _selectedgain
        End Get
        Set(ByVal value As Integer)
            _selectedgain = value
        End Set
    End Property
    Public Property AutoGain As Integer
        Get
            Return _autogain
        End Get
        Set(ByVal value As Integer)
            _autogain = value
        End Set
    End Property
    Public Property Sample As Double
        Get
            Return _sample
        End Get
        Set(ByVal value As Double)
            ' Stored rounded to 5 decimal places, whichever pipeline writes it.
            _sample = Math.Round(value, 5)
        End Set
    End Property
    Public Property RoundPrecision As Integer
        Get
            Return _roundprecision
        End Get
        Set(ByVal value As Integer)
            _roundprecision = value
        End Set
    End Property
    Public Property Temperature As Double
        Get
            Return _temperature
        End Get
        Set(ByVal value As Double)
            _temperature = value
        End Set
    End Property
    Public Property Status As String
        Get
            Return _status
        End Get
        Set(ByVal value As String)
            _status = value
        End Set
    End Property
    Public Property MeasureMode As Integer
        Get
            Return _measuremode
        End Get
        Set(ByVal value As Integer)
            _measuremode = value
        End Set
    End Property
    Public Property Acceleration As Boolean
        Get
            Return _acceleration
        End Get
        Set(ByVal value As Boolean)
            _acceleration = value
        End Set
    End Property
    Public Property Overflow As Boolean
        Get
            Return _overflow
        End Get
        Set(ByVal value As Boolean)
            _overflow = value
        End Set
    End Property
    Public Property Overload As Boolean
        Get
            Return _overload
        End Get
        Set(ByVal value As Boolean)
            _overload = value
        End Set
    End Property
    Public Property Cool As Boolean
        Get
            Return _cool
        End Get
        Set(ByVal value As Boolean)
            _cool = value
        End Set
    End Property
    Private Enum LEDCOLOR
        GREEN = 1
        RED = 2
    End Enum

    Private Enum MEASMODE
        POWER = 1
        ENERGY = 2
        FIT = 3
    End Enum

    Public Sub New(ByVal com_handle As Integer)
        COMHDL = com_handle
        ReadDataThread = New System.Threading.Thread(AddressOf ReadData)
    End Sub

    Private FILE_NAME As String = "D:\Data.txt"

    'Per la frequency optimizer function
    Private objwriter As StreamWriter

    Private Sub ExitOnError()
        System.Windows.Forms.MessageBox.Show("WARNING! Communication with device lost!", _
                                             "CRTICAL ERROR", _
                                             System.Windows.Forms.MessageBoxButtons.OK, _
                                             System.Windows.Forms.MessageBoxIcon.Hand)
        RaiseEvent DeviceDisconnected()
    End Sub

    Public Sub StartReading(ByVal InitAlgo1flag As Boolean) 'Called directly by the FORM that needs data
        Dim CycleCount As Integer = 0
        Dim NumOfRead As Integer = 0
        Dim ErrNum As Integer = 0
        'Reset the buffer
        If (InitAlgo1flag = True) Then init_buffer_float()  'Reset variables each time the thread is started
        'Start ReadDataThread if not already started
        If ReadDataThread.ThreadState = Threading.ThreadState.Unstarted Then ReadDataThread.Start()
        'Restart ReadDataThread if already closed
        If (ReadDataThread.ThreadState And (Threading.ThreadState.Stopped Or Threading.ThreadState.Aborted)) <> 0 Then
            ' A stopped or aborted thread cannot be started again, so a new one is created. While
            ' the previous thread is still running or only abort-requested, neither branch matches
            ' and no thread starts.
            ReadDataThread = New Threading.Thread(AddressOf ReadData)
            ReadDataThread.Start()
        End If

    End Sub

    Public Sub StopReading() 'Called directly by the FORM that needs data
        Dim BytesWritten As Integer = 0
        ReadDataThreadflag = False
        ' Clearing the flag alone would not stop a thread blocked in a read, so the thread is also
        ' aborted.
        If ReadDataThread IsNot Nothing Then If ReadDataThread.IsAlive Then ReadDataThread.Abort()
        'Send the command
        FT_Status = FT_Write_String(COMHDL, "*COMMAND:", 9, BytesWritten)
        System.Threading.Thread.Sleep(500)
    End Sub

    ''' <summary>
    ''' Frame layout: byte 0 is "A". Bytes 1, 5 and 9 are the signs of the x1, x10 and x100 samples.
    ''' Bytes 2-4, 6-8 and 10-12 are their 24-bit big-endian magnitudes. Bytes 14-16 are temperature
    ''' digits and 18-22 are the status word as five decimal digits. Anything after byte 22 is
    ''' skipped up to "#".
    ''' </summary>
    Private Sub ReadData()
        Dim ByteData As Byte
        Dim ReadBuffer(22) As Byte
        Dim sample_0 As Integer = 0
        Dim sample_1 As Integer = 0
        Dim sample_2 As Integer = 0
        Dim eof_rx As Boolean = False
        Dim numofread As Integer = 0
        Dim gain_sample As Integer = 0
        'Vars for sending the command that starts data transmission
        Dim BytesWritten As Integer = 0
        Dim sending_byte As Integer = 0
        'Send the command that starts data transmission
        FT_Status = FT_Write_String(COMHDL, "*DATA:", 6, BytesWritten)
        'Read characters until the initial data char (semicolon) is encountered
        Do Until sending_byte = AscW(";")
            ' Bytes before ";" are reply text to "*DATA:". The byte right after ";" is also read
            ' and dropped before framing starts.
            FT_Status = FT_Read_Bytes(COMHDL, sending_byte, 1, numofread)
            If FT_Status <> FT_OK Or numofread = 0 Then
                ExitOnError()
                Exit Sub
            End If
        Loop
        'Read the first buffer byte and discard it

        FT_Status = FT_Read_Bytes(COMHDL, sending_byte, 1, numofread)
        ' Set only after the handshake, so StopReading clears it only once framing has begun.
        ReadDataThreadflag = True

        cond_samples_count = 0

        Do While ReadDataThreadflag 'Loop until signal from stop ADC - Budget 0,4% cpu Use
            Dim i As Integer = 0
            Do
                FT_Status = FT_Read_Bytes(COMHDL, ByteData, 1, numofread)
                If FT_Status <> FT_OK Then
                    ' A failed read ends the outer loop only after this frame is finished. The
                    ' bytes read so far are still parsed as a frame.
                    ReadDataThreadflag = False

                    RaiseEvent DeviceDisconnected()
                End If

                ' A frame must start with "A". Otherwise the stream is resynchronised by skipping
                ' to the next "#".
                If (i = 0 And (ByteData <> AscW("A"))) Then
                    GoTo GETANOTHER2END
                End If
                ReadBuffer(i) = ByteData                                                'Get the voltage value (pu) read by the ADC
                i = i + 1
            Loop While (i < 23)

            Try
                'Parse Temperature Byte
                Dim samples As Byte() = New Byte(1) {ReadBuffer(14), ReadBuffer(15)}
                Dim samples2 As Byte() = New Byte(0) {ReadBuffer(16)}
                ' Two integer digits plus a tenths digit: "2","3","5" gives 23.5. Non-digit bytes
                ' throw here, and Temperature keeps its previous value.
                Temperature = (System.Text.Encoding.ASCII.GetString(samples)) + (System.Text.Encoding.ASCII.GetString(samples2) * 0.1)
            Catch exc As Exception
            End Try

            Dim status() As Byte = New Byte() {ReadBuffer(18), ReadBuffer(19), ReadBuffer(20), ReadBuffer(21), ReadBuffer(22)} '55-59
            Dim statusstring As String = System.Text.Encoding.ASCII.GetString(status)

            Try

                ' Values above 32767 throw OverflowException and the status for this frame is
                ' ignored. For the same reason bit 15 is never seen.
                Dim DeviceStatusWord As UInt16 = Convert.ToInt16(statusstring)

                ' Left-padded to 16 characters, so StatusString(k) is bit 15-k. Index 15 is bit 0.
                Dim StatusBinaryString As String = Convert.ToString(CType(DeviceStatusWord, Int32), 2).PadLeft(16, "0")
                ManageStatus(StatusBinaryString)
            Catch ex As Exception

            End Try


            'Raw binary values read from ADCs

            'Parse ADC x1 sample
            sample_0 = ReadBuffer(2) * 65536 + ReadBuffer(3) * 256 + ReadBuffer(4)
            ' Sign and magnitude, not two's complement: "-" followed by 0x00 0x01 0x00 gives -256.
            If (ReadBuffer(1) = AscW("-")) Then
                sample_0 = -sample_0
            End If

            'Parse ADC x10 sample
            sample_1 = ReadBuffer(6) * 65536 + ReadBuffer(7) * 256 + ReadBuffer(8)
            If (ReadBuffer(5) = AscW("-")) Then
                sample_1 = -sample_1
            End If

            'Parse ADC x100 sample
            sample_2 = ReadBuffer(10) * 65536 + ReadBuffer(11) * 256 + ReadBuffer(12)
            If (ReadBuffer(9) = AscW("-")) Then
                sample_2 = -sample_2
            End If

            If MeasureMode = MEASMODE.ENERGY Then
                ' Forced on every frame, so ENERGY mode always uses automatic ranging, whatever
                ' gain was selected.
                SelectedGain = 2
            End If

            Select Case SelectedGain
                Case 1
                    ' Scales every channel to x100 units: a raw 5 on x1 equals 500 on x100. This
                    ' keeps buffer contents comparable across range changes.
                    gain_sample = sample_0 * 100 'Lookup table introdotta direttamente in FPGA
                Case 10
                    gain_sample = sample_1 * 10
                Case 100
                    gain_sample = sample_2
                Case 2
                    If (MeasureMode = MEASMODE.POWER) Then
                        If AutoGain = 1 Then
                            ' Stored before the saturation flags below are updated.
                            ' CambioScalaAutomatico therefore sees the previous frame's
                            ' X100Saturated.
                            memorizza_campione_power_meter(sample_0 * 100)
                        ElseIf AutoGain = 10 Then
                            memorizza_campione_power_meter(sample_1 * 10)
                        Else
                            memorizza_campione_power_meter(sample_2)
                        End If

                        ' A high magnitude byte equal to 1 is taken as that channel's saturation
                        ' mark.
                        If (ReadBuffer(10) = 1) Then
                            X100Saturated = True
                        Else
                            X100Saturated = False
                        End If
                        If (ReadBuffer(6) = 1) Then
                            X10Saturated = True
                        Else
                            X10Saturated = False
                        End If
                        If (ReadBuffer(2) = 1) Then
                            X1Saturated = True
                        Else
                            X1Saturated = False
                        End If

                    End If

                    If MeasureMode = MEASMODE.ENERGY Or MeasureMode = MEASMODE.FIT Then

                        ' Picks the most sensitive unsaturated channel. Any other combination
                        ' leaves gain_sample and AutoGain as they were on the previous frame.
                        If ReadBuffer(10) = 0 And ReadBuffer(6) = 0 And ReadBuffer(2) = 0 Then
                            gain_sample = sample_2
                            AutoGain = 100
                        End If


                        If ReadBuffer(10) = 1 And ReadBuffer(6) = 0 And ReadBuffer(2) = 0 Then
                            gain_sample = sample_1 * 10
                            AutoGain = 10
                        End If

                        If ReadBuffer(10) = 1 And ReadBuffer(6) = 1 And ReadBuffer(2) = 0 Then
                            gain_sample = sample_0 * 100
                            AutoGain = 1
                        End If

                    End If

            End Select

            'GestioneMisuraCampione
            If MeasureMode = MEASMODE.POWER And Overflow = False And SelectedGain <> 2 Then

                ' With SelectedGain 2 the sample was already stored above, so it is not stored
                ' twice.
                memorizza_campione_power_meter(gain_sample)

            End If

            If MeasureMode = MEASMODE.ENERGY And Overflow = False Then

                memorizza_campione_energia(gain_sample)
                ' Receives the value just computed, because calcolo_energia runs on every sample.
                EnergyCycle(EnergySample)

            End If

            If MeasureMode = MEASMODE.FIT And Overflow = False Then

                memorizza_campione_FIT(gain_sample)
                ' On the sample that wraps the buffer pointer, memorizza_campione_FIT computes
                ' nothing. FITCycle then receives the previous FITSample again.
                FITCycle(FITSample)

            End If

' The end of a good frame and the resync after a bad start byte both land here. If ByteData is
' already "#", no byte is read.
GETANOTHER2END:
            Do Until ByteData = AscW("#")
                FT_Status = FT_Read_Bytes(COMHDL, ByteData, 1, numofread)
                If FT_Status <> FT_OK Then
                    ExitOnError()
                    ReadDataThreadflag = False
                    Exit Do
                End If
                ' After ExitOnError both loops end once the message box is closed.
                If numofread = 0 Then
                    ExitOnError()
                    ReadDataThreadflag = False
                    Exit Do
                End If
            Loop

            'Update variaibles
            eof_rx = True


        Loop

    End Sub

    Public Sub ResetAvg()
        AvgPointsList.Clear()
    End Sub

    ''' <summary>
    ''' Power path: stores one sample in the 128-entry ring. Index 128 of the array is never
    ''' written.
    ''' </summary>
    Private Sub memorizza_campione_power_meter(ByVal campione As Integer)
        'Salva il campione dentro buffer_campioni[pointer_buff_campioni]
        buffer_campioni(pointer_buff_campioni) = campione

        'Incremento pointer_buff_campioni in modo circolare
        If pointer_buff_campioni >= BFR_DIM_AD_SAMPLE_POWER_METER - 1 Then
            pointer_buff_campioni = 0
            ' buffer_pieno is 1 only on the write that wraps the pointer to 0. No power result is
            ' produced for that one sample in 128.
            buffer_pieno = 1        'Flag per attivazione funch. calcola_media_n_128. Il buffer è pieno
        Else
            pointer_buff_campioni += 1
            buffer_pieno = 0    'Flag per attivazione funct. calcola_media_n_128. Il buffer non è ancora pieno
        End If

        If buffer_pieno = 0 Then calcola_potenza_power_meter()

    End Sub

    Private Sub calcola_potenza_power_meter()
        Dim result_pwr As Double = 0

        calcolo_emme_n_128()
        calcolo_emme_n_1()


        ' tmpf1 is the size of the change between the two halves. The added 0.1 keeps it positive,
        ' so the ratio and logarithm below are defined.
        If (emme1 > emme128) Then           'EMME1 = emme precedenti all'ultimo IRQ, EMME128 = emme dell'ultimo IRQ
            tmpf1 = emme1 - emme128
        Else
            tmpf1 = emme128 - emme1
        End If
        tmpf1 += 0.1

        tmpf2 = tmpf1 * 0.1
        tmpf2 += emme128

        ' The logarithm needs tmpf2/tmpf1 > 0. Otherwise the newer-half value is used without
        ' correction.
        If (tmpf2 > 0) Then
            common_calc_function()
            result_pwr = base
        Else
            result_pwr = emme128
        End If

        result_pwr = result_pwr / _powersensibility

        Dim tempcoeff As Double = _cotea * Temperature + _coteb
        result_pwr *= tempcoeff * _spectralcoeff

        ' Range switching acts on each unaveraged result. The new AutoGain takes effect from the
        ' next frame.
        If SelectedGain = 2 Then CambioScalaAutomatico(result_pwr)

        ' StatLastSample gets every result, while Sample gets only every _avgNumOfPoints-th
        ' average.
        StatCTRL.StatLastSample = result_pwr

        AvgPointsList.Add(result_pwr)

        If AvgPointsList.Count = _avgNumOfPoints Then
            Sample = AvgPointsList.Average()
            AvgPointsList.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Switches only between x10 and x100, never back to x1. The threshold is a tenth of _fssch.
    ''' </summary>
    Private Sub CambioScalaAutomatico(ByVal MisuraWatt As Double)
        Dim soglia As Double = 0

        soglia = _fssch / 10.0

        Select Case AutoGain
            Case 1                                               'Siamo su x1
                ' Leaves x1 on the first call, whatever the reading.
                AutoGain = 10
            Case 10                                                  'Siamo su x10
                ' Hysteresis: with _fssch 10, switching up happens below 0.8 and switching down
                ' above 0.9. Readings in between do not toggle the range.
                If MisuraWatt < (0.8 * soglia) And X100Saturated = False Then
                    AutoGain = 100
                End If
            Case 100                                               'Siamo su x100
                If MisuraWatt > (0.9 * soglia) Or X100Saturated = True Then
                    AutoGain = 10
                End If
        End Select
    End Sub

    'Funzione comune alla calcola_potenza_power_meter e calcola_potenza_FIT
    Private Sub common_calc_function()
        ' With acceleration off the result is emme128 alone. With it on, base =
        ' (tmpf2/tmpf1)^_hrap * _kder * (emme128 - emme1) + emme128. Example: emme1 0.5, emme128
        ' 1.0, _hrap 1, _kder 1 gives about 1.883.
        If (_acceleration = False) Then                                         'L'acceleration funziona solo su x100
            base = 0
        Else
            base = tmpf2 / tmpf1
            base = Math.Log(base)
            base = base * (_hrap)                          'Prodotto ln del rapporto e hpwr

            base = Math.Exp(base)
            tmpf3 = emme128 - emme1
            tmpf3 = tmpf3 * (_kder)
            base = base * tmpf3
        End If
        base = base + emme128
    End Sub

    ''' <summary>
    ''' Energy state: below threshold shows green. Rising samples raise energy_peak. The first
    ''' non-rising sample above threshold publishes the peak and starts inhibition. Samples 0.5,
    ''' 0.8, 0.7 above threshold publish 0.8.
    ''' </summary>
    Private Sub EnergyCycle(ByVal energysample As Double)

        'Tutto in un'unica funzione ( analogo a plus1 )

        'Spegni LED FIT e via
        If energysample < _energythreshold And EnergyInibFlag = False Then
            ' A sample below threshold leaves energy_peak as it is. The next pulse is compared
            ' against that held peak.
            RaiseEvent SetLedColorEnergy(LEDCOLOR.GREEN, 1, 1)
            Exit Sub
        End If

        'Enegy > soglia e non in acquisizione - Segnalazione AUTORANGING
        'Accendi il led e memorizza nuovo campione energia
        If energysample >= _energythreshold And EnergyAcqInProgress = False Then
            RaiseEvent SetLedColorEnergy(LEDCOLOR.RED, 1, 2)

            'Energy > Soglia e acq del peak in corso, verifica se la energy > picco
            If energysample > energy_peak Then
                ' Still rising, so nothing is published yet.
                energy_peak = energysample
                EnergyAcqInProgress = False
                Exit Sub
            Else
                EnergyAcqInProgress = True
            End If

            'Energy > soglia e acq del peak in corso, verifica se la energy > picco
            'Se il picco viene superato consideriamo la misura come valida e avviamo
            'il timer di inibizione per il successivo campionamento
            If EnergyAcqInProgress = True Then

                ' From here until the inhibition timer fires, no branch of EnergyCycle matches, so
                ' samples are ignored.
                Sample = energy_peak
                StatCTRL.StatLastSample = energy_peak
                RaiseEvent SetLedColorEnergy(LEDCOLOR.RED, 1, 1)

                EnergyInibitionTimer.Enabled = True
                EnergyInibFlag = True
                Exit Sub
            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread while ReadData runs on its own thread. It disables the timer,
    ''' so each start fires once.
    ''' </summary>
    Private Sub EnergyInibitionTimerElapsed(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        EnergyInibitionTimer.Enabled = False
        ' The only place energy_peak is cleared.
        energy_peak = 0
        EnergyInibFlag = False
        EnergyAcqInProgress = False
        RaiseEvent SetLedColorEnergy(LEDCOLOR.GREEN, 1, 1)
    End Sub

    ''' <summary>
    ''' Unlike the power and FIT paths, energy is computed on every sample, including the one that
    ''' wraps the pointer.
    ''' </summary>
    Private Sub memorizza_campione_energia(ByVal campione As Integer)

        'Salva nuovo campione e incremento il pointer:
        buffer_campioni(pointer_buff_campioni) = campione
        If pointer_buff_campioni >= BFR_DIM_AD_SAMPLE_POWER_METER - 1 Then pointer_buff_campioni = 0 Else pointer_buff_campioni += 1

        'Energy appartiene al file filter.cpp
        calcolo_energia()

    End Sub


    'Funzione energia
    Private Sub calcolo_energia()
        ' The same estimate as the power path, but it uses _hrape and _kdere and applies the
        ' correction regardless of Acceleration.
        Dim misura As Double = 0

        calcolo_emme_n_128()
        calcolo_emme_n_1()

        If (emme1 > emme128) Then
            tmpf1 = emme1 - emme128
        Else
            tmpf1 = emme128 - emme1
        End If

        tmpf1 += 0.1
        tmpf2 = tmpf1 * 0.1
        tmpf2 += emme128

        If (tmpf2 > 0) Then
            base = tmpf2 / tmpf1
            base = Math.Log(base)
            base = base * (_hrape)
            base = Math.Exp(base)
            tmpf3 = emme128 - emme1
            tmpf3 = tmpf3 * (_kdere)
            base = base * tmpf3
            base = base + emme128
            misura = base
        Else
            misura = emme128
        End If

        ' _energysensibility defaults to 0, so it must be set before ENERGY mode.
        misura = misura / _energysensibility

        Dim tempcoeff As Double = _cotea * Temperature + _coteb

        misura *= tempcoeff * _spectralcoeff
        EnergySample = misura
    End Sub


    Private Sub memorizza_campione_FIT(ByVal campione As Integer)


        'Salva il campione dentro buffer_campioni[pointer_buff_campioni]
        buffer_campioni(pointer_buff_campioni) = campione

        'Incremento pointer_buff_campioni in modo circolare
        If pointer_buff_campioni >= BFR_DIM_AD_SAMPLE_POWER_METER - 1 Then
            pointer_buff_campioni = 0
            buffer_pieno = 1                'Flag per attivazione funch. calcola_media_n_128. Il buffer è pieno
        Else
            pointer_buff_campioni += 1
            buffer_pieno = 0    'Flag per attivazione funct. calcola_media_n_128. Il buffer non è ancora pieno
        End If

        ' On the wrapping sample FITSample is not recomputed.
        If buffer_pieno = 0 Then calcola_potenza_FIT()

    End Sub

    ''' <summary>
    ''' //Si occupa di chiamare le seguenti funzioni:
    '''     calcolo_emme_n_128()            //Somma gli ultimi 128 campioni
    '''     calcolo_emme_n_1()              //Somma gli ultimi 128 campioni meno 1
    '''     common_calc_function()
    '''  e in output ritorna la potenza media
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub calcola_potenza_FIT()
        Dim t2 As Double = 0

        calcolo_emme_n_128()
        calcolo_emme_n_1()

        If (emme1 > emme128) Then
            tmpf1 = emme1 - emme128
        Else
            tmpf1 = emme128 - emme1
        End If

        tmpf1 += 0.1

        tmpf2 = tmpf1 * 0.1
        tmpf2 += emme128

        If (tmpf2 > 0) Then
            common_calc_function()
            t2 = base
        Else
            t2 = emme128
        End If

        t2 = t2 / _powersensibility

        Dim tempcoeff As Double = _cotea * Temperature + _coteb
        t2 *= tempcoeff * _spectralcoeff
        FITSample = t2


    End Sub


    ''' <summary>
    ''' FIT state comes from two flags. Both True means idle or waiting. Wait False with Measuring
    ''' True means collecting. Both False means showing the average until inhibition ends. Only the
    ''' timer handlers change the flags.
    ''' </summary>
    Private Sub FITCycle(ByVal FITsample As Double)

        FITActualSample = FITsample

        'Potenza < soglia e FIMER di attesa del timer non attivi (il FIMER di attesa va  inizializzato alla partenza della misura e self-disabilita allo scadere dello stesso)
        If FITsample < _FITthreshold And FITTimerWaitFlag = True And FITTimerMeasuringFlag = True Then
            ' UpdateStats is re-armed only here. If power is still above threshold when inhibition
            ' ends, the next average does not reach StatCTRL.
            UpdateStats = True
            'Siamo sotto soglia. Il file seguente fa iniziare la misura
            RaiseEvent SetLedColorFIT(LEDCOLOR.GREEN, True)
            Exit Sub
        End If

        'Potenza maggiore della soglia - Avvio del conteggio delle misure
        If FITsample >= _FITthreshold And FITTimerWaitFlag = True Then
            ' Once started, the wait timer keeps running even if power drops below threshold.
            ' Measurement then starts anyway.
            If FITTimerWait.Enabled = False Then FITTimerWait.Enabled = True
            ' 3 is outside LEDCOLOR and is passed as is.
            RaiseEvent SetLedColorFIT(3, True)
            Exit Sub
        End If

        'Timer di attesa della misura scaduto. Effettuo la media per la misura per _FITMeasureTime secondi
        If FITTimerWaitFlag = False And FITTimerMeasuringFlag = True Then
            If FITTImerMeasuring.Enabled = False Then FITTImerMeasuring.Enabled = True
            'Carico i campioni in memoria. Allocata in fase di inizializzazione con (uint16)Base->PlusDeviceParams->FITTime*300... ovvero 3/misura/s per _FITTIme secondi
            If FITSamplesList.Count <= _FITMeasureTime * BFR_DIM_SAMPLE_POWER_METER2 Then FITSamplesList.Add(FITsample)
            Exit Sub
        End If

        'Terminato il conteggio, visualizzo la media e attivo FIMER di inibizione
        If FITTimerWaitFlag = False And FITTimerMeasuringFlag = False Then
            'Avvio il timer di inibizione della nuova misura      
            If FITTImerInibition.Enabled = False Then FITTImerInibition.Enabled = True
            ' Recomputed on each sample until inhibition ends. The collecting branch adds one
            ' sample as it starts the timer; the list is empty only once inhibition has ended.
            SyncLock FITSamplesList
                If FITSamplesList.Count > 0 Then Sample = FITSamplesList.Average()
            End SyncLock
            If UpdateStats = True Then
                StatCTRL.StatLastSample = Sample
                UpdateStats = False
            End If
            RaiseEvent SetLedColorFIT(LEDCOLOR.RED, True)
            Exit Sub
        End If


    End Sub

    Private Sub FitWaitForMeasureElapsed(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        FITTimerWait.Enabled = False
        FITTimerWaitFlag = False
    End Sub

    Private Sub FitMeasuringElapsed(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        FITTImerMeasuring.Enabled = False
        FITTimerMeasuringFlag = False
    End Sub

    ''' <summary>
    ''' Returns FIT to idle and drops the collected samples.
    ''' </summary>
    Private Sub FITInibitionElapsed(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        FITTImerInibition.Enabled = False
        SyncLock FITSamplesList
            FITSamplesList.Clear()
        End SyncLock
        FITTimerWaitFlag = True
        FITTimerMeasuringFlag = True
    End Sub

    ''' <summary>
    ''' Sums the 64 samples starting at the pointer, which holds the oldest sample.
    ''' </summary>
    Private Sub calcolo_emme_n_128()
        Dim emme_n As Integer = 0
        Dim i As Int16 = 0

        If pointer_buff_campioni <= BFR_DIM_SAMPLE_POWER_METER2 Then         '64

            i = pointer_buff_campioni

            While i < pointer_buff_campioni + BFR_DIM_SAMPLE_POWER_METER2
                emme_n = emme_n + buffer_campioni(i)
                i += 1
            End While
        Else

            'Primo ciclo tra pointer e DIM_AD_SAMPLE
            i = pointer_buff_campioni

            While i < BFR_DIM_AD_SAMPLE_POWER_METER
                emme_n = emme_n + buffer_campioni(i)
                i += 1
            End While


            'Secondo ciclo tra 0 e pointer - DIM_AD_SAMPLE/2
            i = 0

            ' With the pointer at 100 this adds 100-127 and 0-35: 28 + 36 = 64 samples.
            While i < pointer_buff_campioni - BFR_DIM_SAMPLE_POWER_METER2
                emme_n = emme_n + buffer_campioni(i)
                i += 1
            End While
        End If

        ' Divides by 128*32768/7, about 599186, although 64 samples are summed. 64 samples of 9362
        ' give about 1.0.
        emme1 = emme_n / (128 * 32768 / 7)

    End Sub

    ''' <summary>
    ''' Sums the 64 samples just before the pointer, the newest ones. With the pointer at 10 this
    ''' adds 74-127 and 0-9.
    ''' </summary>
    Private Sub calcolo_emme_n_1()
        Dim emme_n As Integer = 0
        Dim i As Int16 = 0

        If pointer_buff_campioni >= BFR_DIM_SAMPLE_POWER_METER2 Then
            i = pointer_buff_campioni - BFR_DIM_SAMPLE_POWER_METER2
            While i < pointer_buff_campioni
                emme_n = emme_n + buffer_campioni(i)
                i += 1
            End While
        Else
            i = pointer_buff_campioni + BFR_DIM_SAMPLE_POWER_METER2
            While i < BFR_DIM_AD_SAMPLE_POWER_METER
                emme_n = emme_n + buffer_campioni(i)
                i += 1
            End While
            i = 0
            While i < pointer_buff_campioni
                emme_n = emme_n + buffer_campioni(i)
                i += 1
            End While
        End If
        emme128 = emme_n / (128 * 32768 / 7)
    End Sub

    ''' <summary>
    ''' Clears only the shared ring. AvgPointsList, energy and FIT state are kept.
    ''' </summary>
    Private Sub init_buffer_float()
        'Resetta buff_camp e puntatori relativi
        Array.Clear(buffer_campioni, 0, buffer_campioni.Length)
        pointer_buff_campioni = 0
        buffer_pieno = 0
    End Sub

    ''' <summary>
    ''' Rounds to a fixed fraction of full scale: 1/5,000,000 on x100, 1/500,000 on x10, otherwise
    ''' 1/50,000. With full scale 10 the steps are 2e-6, 2e-5 and 2e-4. A full scale of 0 gives NaN.
    ''' </summary>
    Private Function Arrotonda(ByVal Number As Double)
        Dim ReturnedNumber As Double = 0
        Dim ProcessedNumber As Double = 0

        ProcessedNumber = Number / _fullscalepower

        If SelectedGain = 100 Then
            ProcessedNumber = Math.Round((ProcessedNumber) * 5000000) / 5000000
        ElseIf SelectedGain = 10 Then
            ProcessedNumber = Math.Round((ProcessedNumber) * 500000) / 500000
        Else
            ProcessedNumber = Math.Round((ProcessedNumber) * 50000) / 50000
        End If

        ReturnedNumber = ProcessedNumber * _fullscalepower

        Return ReturnedNumber
    End Function

    ''' <summary>
    ''' Bit map: bit 0 is head present. Bits 12, 13 and 14 are overflow on x1, x10 and x100. Bit 6
    ''' is overload and bit 3 is cool.
    ''' </summary>
    Private Sub ManageStatus(ByVal StatusString)
        'Testa scollegata se ricevo 0
        If StatusString(15) = "0" Then
            ' The message box blocks this reading thread until closed. The loop ends after the
            ' current frame.
            ReadDataThreadflag = False
            System.Windows.Forms.MessageBox.Show("WARNING! Sensor head has been disconnected from electronics!", _
                                                 "CRTICAL ERROR", _
                                                 System.Windows.Forms.MessageBoxButtons.OK, _
                                                 System.Windows.Forms.MessageBoxIcon.Hand)
            RaiseEvent HeadDisconnected()
        End If

        ' Only the bit of the selected fixed gain counts.
        If (SelectedGain = 1 And StatusString(3) = "1") Then
            Overflow = True
        ElseIf (SelectedGain = 10 And StatusString(2) = "1") Then
            Overflow = True
        ElseIf (SelectedGain = 100 And StatusString(1) = "1") Then
            Overflow = True
        Else
            ' With SelectedGain 2 no case matches, so Overflow is always False in automatic
            ' ranging. In ENERGY mode this holds from the second frame on.
            Overflow = False
        End If

        'Set overload flag
        If String.Compare(StatusString(9), "1") = 0 Then
            Overload = True
        Else
            Overload = False
        End If

        'Set cool flag
        If String.Compare(StatusString(12), "1") = 0 Then
            Cool = True
        Else
            Cool = False
        End If

    End Sub
End Class
