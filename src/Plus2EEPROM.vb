' Reads a device's stored calibration parameters over a serial link opened elsewhere, one text
' query per value, and exposes each as a read-only property. Every query goes through
' AccessBlockCOM, which locks, sends a command, waits briefly and returns whatever reply bytes
' arrived. Each getter cuts a fixed-offset slice from that reply, parses it and stores it in a
' private field. The EEPROMRead flag picks live device reads or those stored fields. Wavelength,
' coefficient and PD getters also fill the two tables returned at the end, and the PD table needs
' PDLIN, PDLFI and PDLST read live before any PDSXXX index.
Imports System.Threading

Public Class Plus2EEPROM
#Region "PRIVATE variable and LOCKERS"
    ''' <summary>
    ''' Every AccessBlockCOM call on this instance locks this object, so two threads sharing the
    ''' instance cannot interleave one command's write with another command's reply.
    ''' </summary>
    Private SerialComLock As New Object()
    ''' <summary>
    ''' Handle passed to every FT_ call. It is only stored here; this class never opens or closes
    ''' the device.
    ''' </summary>
    Private COMHDL As Integer = 0
    ''' <summary>
    ''' When False, each getter queries the device and overwrites its field. When True, getters
    ''' return the stored fields with no serial traffic. Starts False.
    ''' </summary>
    Private _eepromread As Boolean = False
    ''' <summary>
    ''' Holds the formatted text built by CALDU, not the raw reply.
    ''' </summary>
    Private _caldu As String = String.Empty
    ''' <summary>
    ''' Keeps the whole SN reply. The other string fields keep only their slice or an empty string.
    ''' </summary>
    Private _sn As String = String.Empty
    Private _headn As String = String.Empty
    Private _eprom As Integer = 0
    Private _sernu As String = String.Empty
    Private _kefun As Integer = 0
    Private _termi As String = String.Empty
    Private _wsens As Double = 0
    Private _opdac As Double = 0
    Private _pmsew As Double = 0
    Private _fsdac As Double = 0
    Private _fssch As Double = 0
    Private _kderp As Double = 0
    Private _hrapp As Double = 0
    Private _hoftf As Integer = 0
    Private _enomj As Double = 0
    Private _jsens As Double = 0
    Private _odacj As Double = 0
    Private _emsej As Double = 0
    Private _fsdaj As Double = 0
    Private _fsadj As Double = 0
    Private _fsscj As Double = 0
    Private _kdere As Double = 0
    Private _hrape As Double = 0
    Private _sthej As Double = 0
    Private _hofte As Integer = 0
    Private _pnomw As Double = 0
    Private _fsadc As Double = 0
    Private _visca As Integer = 0
    Private _cotea As Double = 0
    Private _coteb As Double = 0
    Private _pdlin As Integer = 0
    Private _pdlfi As Integer = 0
    Private _pdlst As Integer = 0
    ''' <summary>
    ''' Holds only the value from the most recent live PDSXXX read. Per-index values live in
    ''' LambdaCoeffsPD.
    ''' </summary>
    Private _pdsxxx As Integer = 0
    Private _l200 As Integer = 0
    Private _l266 As Integer = 0
    Private _l355 As Integer = 0
    Private _l532 As Integer = 0
    Private _l625 As Integer = 0
    Private _l700 As Integer = 0
    Private _l835 As Integer = 0
    Private _l925 As Integer = 0
    Private _l1064 As Integer = 0
    Private _l1310 As Integer = 0
    Private _l1480 As Integer = 0
    Private _l1550 As Integer = 0
    Private _l1625 As Integer = 0
    Private _l2100 As Integer = 0
    Private _l2940 As Integer = 0
    Private _l10600 As Integer = 0
    Private _cf200 As Double = 0
    Private _cf266 As Double = 0
    Private _cf355 As Double = 0
    Private _cf532 As Double = 0
    Private _cf625 As Double = 0
    Private _cf700 As Double = 0
    Private _cf835 As Double = 0
    Private _cf925 As Double = 0
    Private _cf1064 As Double = 0
    Private _cf1310 As Double = 0
    Private _cf1480 As Double = 0
    Private _cf1550 As Double = 0
    Private _cf1625 As Double = 0
    Private _cf2100 As Double = 0
    Private _cf2940 As Double = 0
    Private _cf10600 As Double = 0
    ''' <summary>
    ''' Sixteen rows, one per fixed wavelength. Column 0 is written by L200 through L10600 and
    ''' column 1 by CF200 through CF10600. Row n pairs the nth L property with the nth CF property,
    ''' but only after both have run live.
    ''' </summary>
    Private LambdaValCoeff(15, 1) As Double
    ''' <summary>
    ''' Starts with rows 0 to 65. A live PDLST read replaces it with a table sized from the PD
    ''' range. Column 0 gets the computed wavelength and column 1 the value read by PDSXXX.
    ''' </summary>
    Private LambdaCoeffsPD(65, 1) As Integer
    Private _sthfw As Double = 0
    Private _wtfit As Integer = 0
    Private _mtfit As Integer = 0
    Private _kder1 As Double = 0
    Private _kder2 As Double = 0
    Private _kder3 As Double = 0
    Private _t1 As Double = 0
    Private _t2 As Double = 0
    Private _t3 As Double = 0
    ''' <summary>
    ''' Digit from the last live PLUS2_Set_Gain read.
    ''' </summary>
    Private _selectedgain As Integer = 0
#End Region
    ''' <summary>
    ''' The handle must already refer to an open device. The constructor does no I/O.
    ''' </summary>
    Sub New(ByVal com_handle As Integer)
        COMHDL = com_handle
    End Sub
    ''' <summary>
    ''' Sends one command and returns the raw reply text, including any leading characters that the
    ''' getters later skip with their Substring offsets. The result holds only the bytes queued
    ''' after the 50 ms wait, so a slow or partial reply comes back short and the caller's Substring
    ''' then throws. If a SynchronizationLockException is caught, it is written to the console and
    ''' the function returns Nothing.
    ''' </summary>
    Public Function AccessBlockCOM(Command As String, Spaces As Integer) As String
        Try
            System.Threading.Monitor.Enter(SerialComLock)
            Try
                Dim n1 As Integer = 0
                Dim sResult_1 As String = ""
                Dim numberOfBytesAvailable As Integer = 0
                Dim numberOfBytesRead As Integer = 0
                Dim bytes_available As Integer = 0

                ' Bytes left over from an earlier reply are dropped before the command is sent.
                FT_Purge(COMHDL, FT_PURGE_RX)
                ' Each call's status lands in FT_Status. The method returns the reply text
                ' whatever that status is.
                FT_Status = FT_Write_String(COMHDL, Command, Command.Length, n1)
                ' This fixed 50 ms pause is the only wait for the reply. No read loop follows, so
                ' bytes arriving later stay in the receive buffer until the purge at the start of
                ' the next call.
                Thread.Sleep(50)
                sResult_1 = Space(Spaces)

                ' The reply buffer is sized to exactly the queued byte count. With nothing queued
                ' the buffer is an empty string, which the check below treats as no reply.
                FT_Status = FT_GetQueueStatus(COMHDL, bytes_available)
                sResult_1 = Space(bytes_available)
                FT_Status = FT_Read_String(COMHDL, sResult_1, bytes_available, numberOfBytesRead)

                ' Empty or all-space text counts as no reply. The same command is then sent once
                ' more with the same wait, and whatever that second attempt yields, even empty, is
                ' returned without another check.
                If String.IsNullOrWhiteSpace(sResult_1) Then
                    ' Both buffers are purged before the retry so leftovers from the first attempt
                    ' are dropped.
                    FT_Purge(COMHDL, FT_PURGE_RX)
                    FT_Purge(COMHDL, FT_PURGE_TX)
                    ' The modal box is shown while the lock is still held, so other callers on
                    ' this instance wait until the user dismisses it.
                    MessageBox.Show("ERROR ACCESS BLOCK EEPROM")
                    FT_Status = FT_Write_String(COMHDL, Command, Command.Length, n1)
                    Thread.Sleep(50)
                    sResult_1 = Space(Spaces)
                    FT_Status = FT_GetQueueStatus(COMHDL, bytes_available)
                    sResult_1 = Space(bytes_available)
                    FT_Status = FT_Read_String(COMHDL, sResult_1, bytes_available, numberOfBytesRead)
                End If
                ' Assigning to the function name sets the return value. The Finally still runs
                ' afterwards and releases the lock.
                AccessBlockCOM = sResult_1
            Finally
                System.Threading.Monitor.Exit(SerialComLock)
            End Try
        Catch sle As SynchronizationLockException
            Console.WriteLine("A SynchronizationLockException occurred. Message:")
            Console.WriteLine(sle.Message)
        End Try
    End Function

#Region "PLUS2 SET GAIN AND OFFSET"
    ''' <summary>
    ''' Switching between live reads (False) and stored values (True). Setting it True before the
    ''' getters have run live once makes them return field defaults: 0 for numbers and empty text
    ''' for strings. Setting it back to False does not clear the stored values; each is replaced
    ''' only when its getter next runs.
    ''' </summary>
    Public Property EEPROMRead As Boolean
        Get
            Return _eepromread
        End Get
        Set(value As Boolean)
            _eepromread = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other string getters, SN cuts characters 2 to 7 from the stored reply on every
    ''' call, cached calls included.
    ''' </summary>
    Public ReadOnly Property SN As String
        Get
            ' The empty-reply message box does not stop the getter. An empty or short reply then
            ' makes Substring throw ArgumentOutOfRangeException, and Nothing makes it throw
            ' NullReferenceException. The same applies to every getter below except KEFUN, HEADN,
            ' SERNU and TERMI, which return after the message box.
            If _eepromread = False Then
                _sn = AccessBlockCOM("*SN:", 4)
                Return _sn.Substring(2, 6)
            Else
                Return _sn.Substring(2, 6)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns eight characters from offset 2 and caches that slice. On an empty reply it caches
    ''' empty text, so later cached reads also return empty until a live read succeeds.
    ''' </summary>
    Public ReadOnly Property HEADN As String
        Get
            If _eepromread = False Then
                _headn = AccessBlockCOM("*HEADN:", 7)
                If String.IsNullOrEmpty(_headn) Then
                    MessageBox.Show("ERROR HEADN", "ERROR", MessageBoxButtons.OK)
                    _headn = String.Empty
                    Return _headn
                End If
                _headn = _headn.Substring(2, 8)
                Return _headn
            Else
                Return _headn
            End If
        End Get
    End Property
    ''' <summary>
    ''' Two characters from offset 3 are parsed as a decimal Int16. For example, the slice "07"
    ''' gives 7, and a non-digit character throws FormatException.
    ''' </summary>
    Public ReadOnly Property EPROM As Integer
        Get
            If _eepromread = False Then
                Dim str_eprom As String = AccessBlockCOM("*EPROM:", 7)
                If String.IsNullOrEmpty(str_eprom) Then
                    MessageBox.Show("ERROR EPROM", "ERROR", MessageBoxButtons.OK)
                End If
                str_eprom = str_eprom.Substring(3, 2)
                _eprom = Convert.ToInt16(str_eprom)
                Return _eprom
            Else
                Return _eprom
            End If

        End Get
    End Property
    Public ReadOnly Property SERNU As String
        Get
            If _eepromread = False Then
                ' The 6 characters from offset 2 are what gets cached, so cached and fresh reads
                ' return the same text.
                _sernu = AccessBlockCOM("*SERNU:", 7)
                If String.IsNullOrEmpty(_sernu) Then
                    MessageBox.Show("ERROR SERNU", "ERROR", MessageBoxButtons.OK)
                    _sernu = String.Empty
                    Return _sernu
                End If
                _sernu = _sernu.Substring(2, 6)
                Return _sernu
            Else
                Return _sernu
            End If
        End Get
    End Property
    ''' <summary>
    ''' On an empty reply it returns the previously stored value, or 0 if there is none, instead of
    ''' throwing. Otherwise two characters from offset 2 are parsed as a decimal integer.
    ''' </summary>
    Public ReadOnly Property KEFUN As Integer
        Get
            If _eepromread = False Then
                Dim str_kefun As String = AccessBlockCOM("*KEFUN:", 7)
                If String.IsNullOrEmpty(str_kefun) Then
                    MessageBox.Show("ERROR KEFUN", "ERROR", MessageBoxButtons.OK)
                    Return _kefun
                End If
                str_kefun = str_kefun.Substring(2, 2)
                _kefun = Convert.ToInt16(str_kefun)
                Return _kefun
            Else
                Return _kefun
            End If
        End Get
    End Property
    Public ReadOnly Property TERMI As String
        Get
            If _eepromread = False Then
                ' Only the single character at offset 2 is returned. That character is what gets
                ' cached, so both branches return the same text.
                _termi = AccessBlockCOM("*TERMI:", 7)
                If String.IsNullOrEmpty(_termi) Then
                    MessageBox.Show("ERROR TERMI", "ERROR", MessageBoxButtons.OK)
                    _termi = String.Empty
                    Return _termi
                End If
                _termi = _termi.Substring(2, 1)
                Return _termi
            Else
                Return _termi
            End If
        End Get
    End Property
    ''' <summary>
    ''' Six characters from offset 3 are rearranged with separators. Characters c0 to c5 become
    ''' "c0c1/c2c3/20c4c5", and that formatted text is what cached reads return.
    ''' </summary>
    Public ReadOnly Property CALDU As String
        Get
            If _eepromread = False Then
                _caldu = AccessBlockCOM("*CALDU:", 7)
                If String.IsNullOrEmpty(_caldu) Then
                    MessageBox.Show("ERROR CALDU", "ERROR", MessageBoxButtons.OK)
                End If
                _caldu = _caldu.Substring(3, 6)
                ' Indexing positions 0 to 5 is always in range here, because Substring(3, 6) has
                ' already thrown if the reply is shorter than nine characters.
                _caldu = _caldu(0) & _caldu(1) & "/" & _caldu(2) & _caldu(3) & "/20" & _caldu(4) & _caldu(5)
                Return _caldu
            Else
                Return _caldu
            End If
        End Get
    End Property
    ''' <summary>
    ''' Eight characters from offset 2. Parsing with the invariant culture makes a period the
    ''' decimal separator whatever the system locale. Double.Parse also accepts surrounding spaces,
    ''' a sign or an exponent inside the slice.
    ''' </summary>
    Public ReadOnly Property WSENS As Double
        Get
            If _eepromread = False Then
                Dim str_wsens As String = AccessBlockCOM("*WSENS:", 7)
                If String.IsNullOrEmpty(str_wsens) Then
                    MessageBox.Show("ERROR WSENS", "ERROR", MessageBoxButtons.OK)
                End If
                str_wsens = str_wsens.Substring(2, 8)
                _wsens = Double.Parse(str_wsens, System.Globalization.CultureInfo.InvariantCulture)
                Return _wsens
            Else
                Return _wsens
            End If
        End Get

    End Property
    ''' <summary>
    ''' Same pattern as WSENS with a seven-character slice. Slice widths differ per parameter and
    ''' must match the reply layout; otherwise digits are cut off or a following character makes the
    ''' parse throw.
    ''' </summary>
    Public ReadOnly Property OPDAC As Double
        Get
            If _eepromread = False Then
                Dim str_opdac As String = AccessBlockCOM("*OPDAC:", 7)
                If String.IsNullOrEmpty(str_opdac) Then
                    MessageBox.Show("ERROR OPDAC", "ERROR", MessageBoxButtons.OK)
                End If
                str_opdac = str_opdac.Substring(2, 7)
                _opdac = Double.Parse(str_opdac, System.Globalization.CultureInfo.InvariantCulture)
                Return _opdac
            Else
                Return _opdac
            End If
        End Get

    End Property
    Public ReadOnly Property PMSEW As Double
        Get
            If _eepromread = False Then
                Dim str_pmsew As String = AccessBlockCOM("*PMSEW:", 7)
                If String.IsNullOrEmpty(str_pmsew) Then
                    MessageBox.Show("ERROR PMSEW", "ERROR", MessageBoxButtons.OK)
                End If
                str_pmsew = str_pmsew.Substring(2, 7)
                _pmsew = Double.Parse(str_pmsew, System.Globalization.CultureInfo.InvariantCulture)
                Return _pmsew
            Else
                Return _pmsew
            End If
        End Get

    End Property
    Public ReadOnly Property FSDAC As Double
        Get
            If _eepromread = False Then
                Dim str_fsdac As String = AccessBlockCOM("*FSDAC:", 7)
                If String.IsNullOrEmpty(str_fsdac) Then
                    MessageBox.Show("ERROR FSDAC", "ERROR", MessageBoxButtons.OK)
                End If
                str_fsdac = str_fsdac.Substring(2, 7)
                _fsdac = Double.Parse(str_fsdac, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsdac
            Else
                Return _fsdac
            End If
        End Get

    End Property
    Public ReadOnly Property FSSCH As Double
        Get
            If _eepromread = False Then
                Dim str_fssch As String = AccessBlockCOM("*FSSCH:", 7)
                If String.IsNullOrEmpty(str_fssch) Then
                    MessageBox.Show("ERROR FSSCH", "ERROR", MessageBoxButtons.OK)
                End If
                str_fssch = str_fssch.Substring(2, 7)
                _fssch = Double.Parse(str_fssch, System.Globalization.CultureInfo.InvariantCulture)
                Return _fssch
            Else
                Return _fssch
            End If
        End Get

    End Property
    Public ReadOnly Property KDERP As Double
        Get
            If _eepromread = False Then
                Dim str_kderp As String = AccessBlockCOM("*KDERP:", 7)
                str_kderp = str_kderp.Substring(2, 7)
                _kderp = Double.Parse(str_kderp, System.Globalization.CultureInfo.InvariantCulture)
                Return _kderp
            Else
                Return _kderp
            End If
        End Get

    End Property
    Public ReadOnly Property HRAPP As Double
        Get
            If _eepromread = False Then
                Dim str_hrapp As String = AccessBlockCOM("*HRAPP:", 7)
                str_hrapp = str_hrapp.Substring(2, 7)
                _hrapp = Double.Parse(str_hrapp, System.Globalization.CultureInfo.InvariantCulture)
                Return _hrapp
            Else
                Return _hrapp
            End If
        End Get

    End Property
    Public ReadOnly Property STHFW As Double
        Get
            If _eepromread = False Then
                Dim str_sthfw As String = AccessBlockCOM("*STHFW:", 7)
                str_sthfw = str_sthfw.Substring(2, 7)
                _sthfw = Double.Parse(str_sthfw, System.Globalization.CultureInfo.InvariantCulture)
                Return _sthfw
            Else
                Return _sthfw
            End If
        End Get

    End Property
    ''' <summary>
    ''' The two-character slice is parsed as a Double and then rounded by CInt, so "5." still gives
    ''' 5. CInt rounds halves to even, so ".5" gives 0. HOFTE, WTFIT and MTFIT use Convert.ToInt16
    ''' instead and reject a decimal point.
    ''' </summary>
    Public ReadOnly Property HOFTF As Integer
        Get
            If _eepromread = False Then
                Dim str_hoftf As String = AccessBlockCOM("*HOFTF:", 7)
                str_hoftf = str_hoftf.Substring(2, 2)
                _hoftf = CInt(Double.Parse(str_hoftf, System.Globalization.CultureInfo.InvariantCulture))
                Return _hoftf
            Else
                Return _hoftf
            End If
        End Get
    End Property
    Public ReadOnly Property ENOMJ As Double
        Get
            If _eepromread = False Then
                Dim str_enomj As String = AccessBlockCOM("*ENOMJ:", 7)
                str_enomj = str_enomj.Substring(2, 6)
                _enomj = Double.Parse(str_enomj, System.Globalization.CultureInfo.InvariantCulture)
                Return _enomj
            Else
                Return _enomj
            End If
        End Get

    End Property
    ''' <summary>
    ''' Nine-character slice from offset 2, so the reply must be at least eleven characters long.
    ''' </summary>
    Public ReadOnly Property JSENS As Double
        Get
            If _eepromread = False Then
                Dim str_jsens As String = AccessBlockCOM("*JSENS:", 7)
                str_jsens = str_jsens.Substring(2, 9)
                _jsens = Double.Parse(str_jsens, System.Globalization.CultureInfo.InvariantCulture)
                Return _jsens
            Else
                Return _jsens
            End If
        End Get
    End Property
    Public ReadOnly Property ODACJ As Double
        Get
            If _eepromread = False Then
                Dim str_odacj As String = AccessBlockCOM("*ODACJ:", 7)
                str_odacj = str_odacj.Substring(2, 7)
                _odacj = Double.Parse(str_odacj, System.Globalization.CultureInfo.InvariantCulture)
                Return _odacj
            Else
                Return _odacj
            End If
        End Get
    End Property
    Public ReadOnly Property EMSEJ As Double
        Get
            If _eepromread = False Then
                Dim str_emsej As String = AccessBlockCOM("*EMSEJ:", 7)
                str_emsej = str_emsej.Substring(2, 7)
                _emsej = Double.Parse(str_emsej, System.Globalization.CultureInfo.InvariantCulture)
                Return _emsej
            Else
                Return _emsej
            End If
        End Get
    End Property
    Public ReadOnly Property FSDAJ As Double
        Get
            If _eepromread = False Then
                Dim str_fsdaj As String = AccessBlockCOM("*FSDAJ:", 7)
                str_fsdaj = str_fsdaj.Substring(2, 7)
                _fsdaj = Double.Parse(str_fsdaj, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsdaj
            Else
                Return _fsdaj
            End If
        End Get

    End Property
    Public ReadOnly Property FSADJ As Double
        Get
            If _eepromread = False Then
                Dim str_fsadj As String = AccessBlockCOM("*FSADJ:", 7)
                str_fsadj = str_fsadj.Substring(2, 7)
                _fsadj = Double.Parse(str_fsadj, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsadj
            Else
                Return _fsadj
            End If
        End Get

    End Property
    Public ReadOnly Property FSSCJ As Double
        Get
            If _eepromread = False Then
                Dim str_fsscj As String = AccessBlockCOM("*FSSCJ:", 7)
                str_fsscj = str_fsscj.Substring(2, 7)
                _fsscj = Double.Parse(str_fsscj, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsscj
            Else
                Return _fsscj
            End If
        End Get

    End Property
    Public ReadOnly Property KDERE As Double
        Get
            If _eepromread = False Then
                Dim str_kdere As String = AccessBlockCOM("*KDERE:", 7)
                str_kdere = str_kdere.Substring(2, 8)
                _kdere = Double.Parse(str_kdere, System.Globalization.CultureInfo.InvariantCulture)
                Return _kdere
            Else
                Return _kdere
            End If
        End Get

    End Property
    Public ReadOnly Property HRAPE As Double
        Get
            If _eepromread = False Then
                Dim str_hrape As String = AccessBlockCOM("*HRAPE:", 7)
                str_hrape = str_hrape.Substring(2, 7)
                _hrape = Double.Parse(str_hrape, System.Globalization.CultureInfo.InvariantCulture)
                Return _hrape
            Else
                Return _hrape
            End If
        End Get

    End Property
    Public ReadOnly Property STHEJ As Double
        Get
            If _eepromread = False Then
                Dim str_sthej As String = AccessBlockCOM("*STHEJ:", 7)
                str_sthej = str_sthej.Substring(2, 8)
                _sthej = Double.Parse(str_sthej, System.Globalization.CultureInfo.InvariantCulture)
                Return _sthej
            Else
                Return _sthej
            End If
        End Get

    End Property
    ''' <summary>
    ''' Two characters from offset 2 parsed as a decimal Int16; a decimal point or letter throws
    ''' FormatException.
    ''' </summary>
    Public ReadOnly Property HOFTE As Integer
        Get
            If _eepromread = False Then
                Dim str_hofte As String = AccessBlockCOM("*HOFTE:", 7)
                str_hofte = str_hofte.Substring(2, 2)
                _hofte = Convert.ToInt16(str_hofte)
                Return _hofte
            Else
                Return _hofte
            End If
        End Get
    End Property
    Public ReadOnly Property WTFIT As Integer
        Get
            If _eepromread = False Then
                Dim str_wtfit As String = AccessBlockCOM("*WTFIT:", 7)
                str_wtfit = str_wtfit.Substring(2, 2)
                _wtfit = Convert.ToInt16(str_wtfit)
                Return _wtfit
            Else
                Return _wtfit
            End If
        End Get
    End Property
    ''' <summary>
    ''' Unlike WTFIT, the two-character slice starts at offset 3.
    ''' </summary>
    Public ReadOnly Property MTFIT As Integer
        Get
            If _eepromread = False Then
                Dim str_matfit As String = AccessBlockCOM("*MTFIT:", 7)
                str_matfit = str_matfit.Substring(3, 2)
                _mtfit = Convert.ToInt16(str_matfit)
                Return _mtfit
            Else
                Return _mtfit
            End If
        End Get
    End Property
    ''' <summary>
    ''' Nine characters from offset 2, one wider than COTEB's slice. A sign or exponent in the text
    ''' is accepted by the invariant-culture parse.
    ''' </summary>
    Public ReadOnly Property COTEA As Double
        Get
            If _eepromread = False Then
                Dim str_cotea As String = AccessBlockCOM("*COTEA:", 7)
                str_cotea = str_cotea.Substring(2, 9)
                _cotea = Double.Parse(str_cotea, System.Globalization.CultureInfo.InvariantCulture)
                Return _cotea
            Else
                Return _cotea
            End If
        End Get

    End Property
    Public ReadOnly Property COTEB As Double
        Get
            If _eepromread = False Then
                Dim str_coteb As String = AccessBlockCOM("*COTEB:", 7)
                str_coteb = str_coteb.Substring(2, 8)
                _coteb = Double.Parse(str_coteb, System.Globalization.CultureInfo.InvariantCulture)
                Return _coteb
            Else
                Return _coteb
            End If
        End Get

    End Property
    Public ReadOnly Property PNOMW As Double
        Get
            If _eepromread = False Then
                Dim str_pnomw As String = AccessBlockCOM("*PNOMW:", 7)
                str_pnomw = str_pnomw.Substring(2, 7)
                _pnomw = Double.Parse(str_pnomw, System.Globalization.CultureInfo.InvariantCulture)
                Return _pnomw
            Else
                Return _pnomw
            End If
        End Get

    End Property
    Public ReadOnly Property FSADC As Double
        Get
            If _eepromread = False Then
                Dim str_fsadc As String = AccessBlockCOM("*FSADC:", 7)
                str_fsadc = str_fsadc.Substring(2, 7)
                _fsadc = Double.Parse(str_fsadc, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsadc
            Else
                Return _fsadc
            End If
        End Get

    End Property
    ''' <summary>
    ''' One character at offset 2 is parsed as UInt16, so only a digit 0 to 9 is accepted, and a
    ''' lone minus sign or a letter throws. The result is widened to Integer.
    ''' </summary>
    Public ReadOnly Property VISCA As Integer
        Get
            If _eepromread = False Then
                Dim str_visca As String = AccessBlockCOM("*VISCA:", 7)
                str_visca = str_visca.Substring(2, 1)
                _visca = Convert.ToUInt16(str_visca)
                Return _visca
            Else
                Return _visca
            End If
        End Get
    End Property
#End Region
#Region "PLUS2 SET PD ARRAY"
    ''' <summary>
    ''' Five characters from offset 3 are parsed as UInt16, so 0 to 65535 are accepted and a minus
    ''' sign throws. A live read also stores the value in row 0, column 0 of LambdaValCoeff. Cached
    ''' reads leave the table untouched.
    ''' </summary>
    Public ReadOnly Property L200 As Integer
        Get
            If _eepromread = False Then
                Dim str_l200 As String = AccessBlockCOM("*L200:", 6)
                str_l200 = str_l200.Substring(3, 5)
                _l200 = Convert.ToUInt16(str_l200)
                LambdaValCoeff(0, 0) = _l200
                Return _l200
            Else
                Return _l200
            End If

        End Get
    End Property
    Public ReadOnly Property L266 As Integer
        Get
            If _eepromread = False Then
                Dim str_l266 As String = AccessBlockCOM("*L266:", 6)
                str_l266 = str_l266.Substring(3, 5)
                _l266 = Convert.ToUInt16(str_l266)
                LambdaValCoeff(1, 0) = _l266
                Return _l266
            Else
                Return _l266
            End If

        End Get
    End Property
    Public ReadOnly Property L355 As Integer
        Get
            If _eepromread = False Then
                Dim str_l355 As String = AccessBlockCOM("*L355:", 6)
                str_l355 = str_l355.Substring(3, 5)
                _l355 = Convert.ToUInt16(str_l355)
                LambdaValCoeff(2, 0) = _l355
                Return _l355
            Else
                Return _l355
            End If

        End Get
    End Property
    Public ReadOnly Property L532 As Integer
        Get
            If _eepromread = False Then
                Dim str_l532 As String = AccessBlockCOM("*L532:", 6)
                str_l532 = str_l532.Substring(3, 5)
                _l532 = Convert.ToUInt16(str_l532)
                LambdaValCoeff(3, 0) = _l532
                Return _l532
            Else
                Return _l532
            End If

        End Get
    End Property
    Public ReadOnly Property L625 As Integer
        Get
            If _eepromread = False Then
                Dim str_l625 As String = AccessBlockCOM("*L625:", 6)
                str_l625 = str_l625.Substring(3, 5)
                _l625 = Convert.ToUInt16(str_l625)
                LambdaValCoeff(4, 0) = _l625
                Return _l625
            Else
                Return _l625
            End If

        End Get
    End Property
    Public ReadOnly Property L700 As Integer
        Get
            If _eepromread = False Then
                Dim str_l700 As String = AccessBlockCOM("*L700:", 6)
                str_l700 = str_l700.Substring(3, 5)
                _l700 = Convert.ToUInt16(str_l700)
                LambdaValCoeff(5, 0) = _l700
                Return _l700
            Else
                Return _l700
            End If

        End Get
    End Property
    Public ReadOnly Property L835 As Integer
        Get
            If _eepromread = False Then
                Dim str_l835 As String = AccessBlockCOM("*L835:", 6)
                str_l835 = str_l835.Substring(3, 5)
                _l835 = Convert.ToUInt16(str_l835)
                LambdaValCoeff(6, 0) = _l835
                Return _l835
            Else
                Return _l835
            End If

        End Get
    End Property
    Public ReadOnly Property L925 As Integer
        Get
            If _eepromread = False Then
                Dim str_l925 As String = AccessBlockCOM("*L925:", 6)
                str_l925 = str_l925.Substring(3, 5)
                _l925 = Convert.ToUInt16(str_l925)
                LambdaValCoeff(7, 0) = _l925
                Return _l925
            Else
                Return _l925
            End If

        End Get
    End Property
    ''' <summary>
    ''' From here the command is one character longer and the Spaces argument grows with it, but the
    ''' reply slice keeps offset 3 and width 5.
    ''' </summary>
    Public ReadOnly Property L1064 As Integer
        Get
            If _eepromread = False Then
                Dim str_l1064 As String = AccessBlockCOM("*L1064:", 7)
                str_l1064 = str_l1064.Substring(3, 5)
                _l1064 = Convert.ToUInt16(str_l1064)
                LambdaValCoeff(8, 0) = _l1064
                Return _l1064
            Else
                Return _l1064
            End If

        End Get
    End Property
    Public ReadOnly Property L1310 As Integer
        Get
            If _eepromread = False Then
                Dim str_l1310 As String = AccessBlockCOM("*L1310:", 7)
                str_l1310 = str_l1310.Substring(3, 5)
                _l1310 = Convert.ToUInt16(str_l1310)
                LambdaValCoeff(9, 0) = _l1310
                Return _l1310
            Else
                Return _l1310
            End If

        End Get
    End Property
    Public ReadOnly Property L1480 As Integer
        Get
            If _eepromread = False Then
                Dim str_l1480 As String = AccessBlockCOM("*L1480:", 7)
                str_l1480 = str_l1480.Substring(3, 5)
                _l1480 = Convert.ToUInt16(str_l1480)
                LambdaValCoeff(10, 0) = _l1480
                Return _l1480
            Else
                Return _l1480
            End If

        End Get
    End Property
    Public ReadOnly Property L1550 As Integer
        Get
            If _eepromread = False Then
                Dim str_l1550 As String = AccessBlockCOM("*L1550:", 7)
                str_l1550 = str_l1550.Substring(3, 5)
                _l1550 = Convert.ToUInt16(str_l1550)
                LambdaValCoeff(11, 0) = _l1550
                Return _l1550
            Else
                Return _l1550
            End If

        End Get
    End Property
    Public ReadOnly Property L1625 As Integer
        Get
            If _eepromread = False Then
                Dim str_l1625 As String = AccessBlockCOM("*L1625:", 7)
                str_l1625 = str_l1625.Substring(3, 5)
                _l1625 = Convert.ToUInt16(str_l1625)
                LambdaValCoeff(12, 0) = _l1625
                Return _l1625
            Else
                Return _l1625
            End If

        End Get
    End Property
    Public ReadOnly Property L2100 As Integer
        Get
            If _eepromread = False Then
                Dim str_l2100 As String = AccessBlockCOM("*L2100:", 7)
                str_l2100 = str_l2100.Substring(3, 5)
                _l2100 = Convert.ToUInt16(str_l2100)
                LambdaValCoeff(13, 0) = _l2100
                Return _l2100
            Else
                Return _l2100
            End If

        End Get
    End Property
    Public ReadOnly Property L2940 As Integer
        Get
            If _eepromread = False Then
                Dim str_l2940 As String = AccessBlockCOM("*L2940:", 7)
                str_l2940 = str_l2940.Substring(3, 5)
                _l2940 = Convert.ToUInt16(str_l2940)
                LambdaValCoeff(14, 0) = _l2940
                Return _l2940
            Else
                Return _l2940
            End If

        End Get
    End Property
    ''' <summary>
    ''' Fills row 15, the last row of LambdaValCoeff.
    ''' </summary>
    Public ReadOnly Property L10600 As Integer
        Get
            If _eepromread = False Then
                Dim str_l10600 As String = AccessBlockCOM("*L10600:", 8)
                str_l10600 = str_l10600.Substring(3, 5)
                _l10600 = Convert.ToUInt16(str_l10600)
                LambdaValCoeff(15, 0) = _l10600
                Return _l10600
            Else
                Return _l10600
            End If

        End Get
    End Property

    ''' <summary>
    ''' Six characters from offset 3 are parsed with the invariant culture and stored in row 0,
    ''' column 1, beside the L200 value.
    ''' </summary>
    Public ReadOnly Property CF200 As Double
        Get
            If _eepromread = False Then
                Dim str_cf200 As String = AccessBlockCOM("*CF200:", 7)
                str_cf200 = str_cf200.Substring(3, 6)
                _cf200 = Double.Parse(str_cf200, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(0, 1) = _cf200
                Return _cf200
            Else
                Return _cf200
            End If

        End Get
    End Property
    Public ReadOnly Property CF266 As Double
        Get
            If _eepromread = False Then
                Dim str_cf266 As String = AccessBlockCOM("*CF266:", 7)
                str_cf266 = str_cf266.Substring(3, 6)
                _cf266 = Double.Parse(str_cf266, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(1, 1) = _cf266
                Return _cf266
            Else
                Return _cf266
            End If

        End Get
    End Property
    Public ReadOnly Property CF355 As Double
        Get
            If _eepromread = False Then
                Dim str_cf355 As String = AccessBlockCOM("*CF355:", 7)
                str_cf355 = str_cf355.Substring(3, 6)
                _cf355 = Double.Parse(str_cf355, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(2, 1) = _cf355
                Return _cf355
            Else
                Return _cf355
            End If

        End Get
    End Property
    Public ReadOnly Property CF532 As Double
        Get
            If _eepromread = False Then
                Dim str_cf532 As String = AccessBlockCOM("*CF532:", 7)
                str_cf532 = str_cf532.Substring(3, 6)
                _cf532 = Double.Parse(str_cf532, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(3, 1) = _cf532
                Return _cf532
            Else
                Return _cf532
            End If

        End Get
    End Property
    Public ReadOnly Property CF625 As Double
        Get
            If _eepromread = False Then
                Dim str_cf625 As String = AccessBlockCOM("*CF625:", 7)
                str_cf625 = str_cf625.Substring(3, 6)
                _cf625 = Double.Parse(str_cf625, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(4, 1) = _cf625
                Return _cf625
            Else
                Return _cf625
            End If

        End Get
    End Property
    Public ReadOnly Property CF700 As Double
        Get
            If _eepromread = False Then
                Dim str_cf700 As String = AccessBlockCOM("*CF700:", 7)
                str_cf700 = str_cf700.Substring(3, 6)
                _cf700 = Double.Parse(str_cf700, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(5, 1) = _cf700
                Return _cf700
            Else
                Return _cf700
            End If

        End Get
    End Property
    Public ReadOnly Property CF835 As Double
        Get
            If _eepromread = False Then
                Dim str_cf835 As String = AccessBlockCOM("*CF835:", 7)
                str_cf835 = str_cf835.Substring(3, 6)
                _cf835 = Double.Parse(str_cf835, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(6, 1) = _cf835
                Return _cf835
            Else
                Return _cf835
            End If

        End Get
    End Property
    Public ReadOnly Property CF925 As Double
        Get
            If _eepromread = False Then
                Dim str_cf925 As String = AccessBlockCOM("*CF925:", 7)
                str_cf925 = str_cf925.Substring(3, 6)
                _cf925 = Double.Parse(str_cf925, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(7, 1) = _cf925
                Return _cf925
            Else
                Return _cf925
            End If

        End Get
    End Property
    ''' <summary>
    ''' The command text names no wavelength. Only the row it fills, 8, pairs it with L1064. CF1310
    ''' through CF10600 likewise rely on their row index to match the L properties.
    ''' </summary>
    Public ReadOnly Property CF1064 As Double
        Get
            If _eepromread = False Then
                Dim str_cf1064 As String = AccessBlockCOM("*CFLYAG:", 8)
                str_cf1064 = str_cf1064.Substring(3, 6)
                _cf1064 = Double.Parse(str_cf1064, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(8, 1) = _cf1064
                Return _cf1064
            Else
                Return _cf1064
            End If

        End Get
    End Property
    Public ReadOnly Property CF1310 As Double
        Get
            If _eepromread = False Then
                Dim str_cf1310 As String = AccessBlockCOM("*CFIR1:", 7)
                str_cf1310 = str_cf1310.Substring(3, 6)
                _cf1310 = Double.Parse(str_cf1310, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(9, 1) = _cf1310
                Return _cf1310
            Else
                Return _cf1310
            End If

        End Get
    End Property
    Public ReadOnly Property CF1480 As Double
        Get
            If _eepromread = False Then
                Dim str_cf1480 As String = AccessBlockCOM("*CFIR2:", 7)
                str_cf1480 = str_cf1480.Substring(3, 6)
                _cf1480 = Double.Parse(str_cf1480, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(10, 1) = _cf1480
                Return _cf1480
            Else
                Return _cf1480
            End If

        End Get
    End Property
    Public ReadOnly Property CF1550 As Double
        Get
            If _eepromread = False Then
                Dim str_cf1550 As String = AccessBlockCOM("*CFIR3:", 7)
                str_cf1550 = str_cf1550.Substring(3, 6)
                _cf1550 = Double.Parse(str_cf1550, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(11, 1) = _cf1550
                Return _cf1550
            Else
                Return _cf1550
            End If

        End Get
    End Property
    Public ReadOnly Property CF1625 As Double
        Get
            If _eepromread = False Then
                Dim str_cf1625 As String = AccessBlockCOM("*CFIR4:", 7)
                str_cf1625 = str_cf1625.Substring(3, 6)
                _cf1625 = Double.Parse(str_cf1625, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(12, 1) = _cf1625
                Return _cf1625
            Else
                Return _cf1625
            End If

        End Get
    End Property
    Public ReadOnly Property CF2100 As Double
        Get
            If _eepromread = False Then
                Dim str_cf2100 As String = AccessBlockCOM("*CFHLY:", 7)
                str_cf2100 = str_cf2100.Substring(3, 6)
                _cf2100 = Double.Parse(str_cf2100, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(13, 1) = _cf2100
                Return _cf2100
            Else
                Return _cf2100
            End If

        End Get
    End Property
    Public ReadOnly Property CF2940 As Double
        Get
            If _eepromread = False Then
                Dim str_cf2940 As String = AccessBlockCOM("*CFERY:", 7)
                str_cf2940 = str_cf2940.Substring(3, 6)
                _cf2940 = Double.Parse(str_cf2940, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(14, 1) = _cf2940
                Return _cf2940
            Else
                Return _cf2940
            End If

        End Get
    End Property

    ''' <summary>
    ''' Eight-character command. It fills row 15, the same row as L10600.
    ''' </summary>
    Public ReadOnly Property CF10600 As Double
        Get
            If _eepromread = False Then
                Dim str_cf10600 As String = AccessBlockCOM("*CFLCO2:", 8)
                str_cf10600 = str_cf10600.Substring(3, 6)
                _cf10600 = Double.Parse(str_cf10600, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(15, 1) = _cf10600
                Return _cf10600
            Else
                Return _cf10600
            End If

        End Get
    End Property
#End Region
#Region "PLUS2 SET KDER 0.1-3"
    ''' <summary>
    ''' Six characters from offset 3. KDER1 through KDER3 feed no table; their values live only in
    ''' their own fields.
    ''' </summary>
    Public ReadOnly Property KDER1 As Double
        Get
            If _eepromread = False Then
                Dim str_kder1 As String = AccessBlockCOM("*KDER1:", 7)
                str_kder1 = str_kder1.Substring(3, 6)
                _kder1 = Double.Parse(str_kder1, System.Globalization.CultureInfo.InvariantCulture)
                Return _kder1
            Else
                Return _kder1
            End If
        End Get
    End Property
    Public ReadOnly Property KDER2 As Double
        Get
            If _eepromread = False Then
                Dim str_kder2 As String = AccessBlockCOM("*KDER2:", 7)
                str_kder2 = str_kder2.Substring(3, 6)
                _kder2 = Double.Parse(str_kder2, System.Globalization.CultureInfo.InvariantCulture)
                Return _kder2
            Else
                Return _kder2
            End If
        End Get
    End Property
    Public ReadOnly Property KDER3 As Double
        Get
            If _eepromread = False Then
                Dim str_kder3 As String = AccessBlockCOM("*KDER3:", 7)
                str_kder3 = str_kder3.Substring(3, 6)
                _kder3 = Double.Parse(str_kder3, System.Globalization.CultureInfo.InvariantCulture)
                Return _kder3
            Else
                Return _kder3
            End If
        End Get
    End Property
    ''' <summary>
    ''' Seven characters from offset 3, so the reply must be at least ten characters long. T1
    ''' through T3 share this layout.
    ''' </summary>
    Public ReadOnly Property T1 As Double
        Get
            If _eepromread = False Then
                Dim str_t1 As String = AccessBlockCOM("*T1:", 4)
                str_t1 = str_t1.Substring(3, 7)
                _t1 = Double.Parse(str_t1, System.Globalization.CultureInfo.InvariantCulture)
                Return _t1
            Else
                Return _t1
            End If
        End Get
    End Property
    Public ReadOnly Property T2 As Double
        Get
            If _eepromread = False Then
                Dim str_t2 As String = AccessBlockCOM("*T2:", 4)
                str_t2 = str_t2.Substring(3, 7)
                _t2 = Double.Parse(str_t2, System.Globalization.CultureInfo.InvariantCulture)
                Return _t2
            Else
                Return _t2
            End If
        End Get
    End Property
    Public ReadOnly Property T3 As Double
        Get
            If _eepromread = False Then
                Dim str_t3 As String = AccessBlockCOM("*T3:", 4)
                str_t3 = str_t3.Substring(3, 7)
                _t3 = Double.Parse(str_t3, System.Globalization.CultureInfo.InvariantCulture)
                Return _t3
            Else
                Return _t3
            End If
        End Get
    End Property
#End Region
#Region "PLUS2 SET PDSXXX VS LAMBDA"
    'Parameter "PDLIN=XXXX" (“Pd Lambda Initial”) defines the wavelength (in nm) corresponding to
    'the first PD sensitivity coefficient. The XXX parameter codifies the discretized wavelength,
    'between 200 a 27000 counts.
    'To show the Pd Lambda Initial value we use “*PDLIN:” command
    Public ReadOnly Property PDLIN As Integer
        Get
            ' Five characters from offset 3 are parsed as Int16, so a value above 32767 throws
            ' OverflowException. The stored value feeds PDLST's table size and PDSXXX's wavelength
            ' formula.
            If _eepromread = False Then
                Dim str_pdlin As String = AccessBlockCOM("*PDLIN:", 7)
                str_pdlin = str_pdlin.Substring(3, 5)
                _pdlin = Convert.ToInt16(str_pdlin)
                Return _pdlin
            Else
                Return _pdlin
            End If
        End Get
    End Property

    'Parameter "PDLFI=XXXXX" (“Pd Lambda Final”) defines the wavelength (in nm) corresponding to
    'the last PD sensitivity coefficient in the array. The XXX parameter codifies the discretized wavelength
    'between 200 a 27000 counts.
    'To show the Pd Lambda Final value we use “*PDLFI:”command
    Public ReadOnly Property PDLFI As Integer
        Get
            ' PDLST uses this stored value to size the table, so PDLFI must be read live first.
            ' Otherwise the size comes from the previous value, which starts at 0.
            If _eepromread = False Then
                Dim str_pdlfi As String = AccessBlockCOM("*PDLFI:", 7)
                str_pdlfi = str_pdlfi.Substring(3, 5)
                _pdlfi = Convert.ToInt16(str_pdlfi)
                Return _pdlfi
            Else
                Return _pdlfi
            End If
        End Get
    End Property

    'Parameter "PDLST=XXXX" (“Pd Lambda Step”) defines the wavelengths difference (in counts) between
    'two consecutive PD sensitivity coefficients.
    'To show the Pd Lambda Step value use “*PDLST:” command

    Public ReadOnly Property PDLST As Integer
        Get
            If _eepromread = False Then
                Dim str_pdlst As String = AccessBlockCOM("*PDLST:", 7)
                str_pdlst = str_pdlst.Substring(3, 5)
                _pdlst = Convert.ToInt16(str_pdlst)
                ' The division is floating-point, and CInt rounds to nearest with halves to even.
                ' For example, PDLIN 200, PDLFI 1000 and step 10 give 80, so rows 0 to 80; with
                ' step 30, 800 / 30 = 26.67 gives 27. A step of 0 makes the quotient infinite, and
                ' CInt throws OverflowException.
                Dim dim1 As Integer = CInt((_pdlfi - _pdlin) / _pdlst)
                ' ReDim without Preserve drops every stored PD row. PDSXXX reads must therefore
                ' come after the PDLST read that sizes the table, and a later live PDLST read
                ' wipes them.
                ReDim LambdaCoeffsPD(dim1, 1)
                Return _pdlst
            Else
                Return _pdlst
            End If
        End Get
    End Property

    ''' <summary>
    ''' Default property, so instance(i) reads PD value i. The index must lie within the rows
    ''' created by the last live PDLST read, or 0 to 65 before any such read. Otherwise the table
    ''' write or read throws IndexOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property PDSXXX(ByVal index As Integer) As Integer
        Get

            If _eepromread = False Then
                ' The format pads to at least three digits, so 5 becomes "*PDS005:" and 123
                ' becomes "*PDS123:", while 1234 keeps all four digits.
                Dim str_pdsXXX As String = "*PDS" & index.ToString("#000") & ":"
                Dim str_pdsvaluesxxx As String = AccessBlockCOM(str_pdsXXX, 7)
                ' The value sits at offset 7 of this reply, later than in the other getters, and
                ' is five characters wide.
                str_pdsvaluesxxx = str_pdsvaluesxxx.Substring(7, 5)
                ' Convert.ToInt32 here, unlike the Int16 parses elsewhere, so negative values and
                ' values above 32767 are accepted.
                _pdsxxx = Convert.ToInt32(str_pdsvaluesxxx)
                ' Wavelength comes from the stored start and step, not from the reply. For
                ' example, with PDLIN 200 and PDLST 10, index 5 gives 200 + 10 * 5 = 250.
                LambdaCoeffsPD(index, 0) = (_pdlin + _pdlst * index)
                LambdaCoeffsPD(index, 1) = _pdsxxx
                Return _pdsxxx
            Else
                ' Cached reads return this index's table entry. _pdsxxx would give only the last
                ' value read live.
                Return LambdaCoeffsPD(index, 1)
            End If
        End Get
    End Property
#End Region
#Region "PLUS2 REQUEST GAIN"
    ''' <summary>
    ''' Sends "*X1D:" and parses the one character at offset 1 as a digit, so the reply must be at
    ''' least two characters long. The query is the only thing written to the device.
    ''' </summary>
    Public ReadOnly Property PLUS2_Set_Gain As Integer
        Get
            If _eepromread = False Then
                Dim str_gain As String = AccessBlockCOM("*X1D:", 1)
                str_gain = str_gain.Substring(1, 1)
                _selectedgain = Convert.ToInt16(str_gain)
                Return _selectedgain
            Else
                Return _selectedgain
            End If

        End Get

    End Property
#End Region
    ''' <summary>
    ''' Returns the array itself, not a copy. Callers see later live L and CF reads, and changes a
    ''' caller makes show up here too.
    ''' </summary>
    Public ReadOnly Property LambdaCoefficients As Double(,)
        Get

            Return LambdaValCoeff

        End Get

    End Property
    ''' <summary>
    ''' Returns the current array. After a live PDLST read runs ReDim, a reference taken earlier
    ''' still points to the old array.
    ''' </summary>
    Public ReadOnly Property LambdaCoefficientsPD As Integer(,)
        Get

            Return LambdaCoeffsPD

        End Get

    End Property
End Class
