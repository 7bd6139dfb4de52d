' Reads stored values from a device over a D2XX serial handle, one text command per value, and
' keeps each result in a private field. Every property getter, while EEPROMRead is False, sends
' its "*NAME:" command through AccessBlockCOM, cuts a fixed-width field at a fixed offset from the
' raw reply, parses it into its field and returns it. While EEPROMRead is True, the getter returns
' that field without any traffic. The L and CF getters also fill the two columns of
' LambdaValCoeff, and PDLST sizes LambdaCoeffsPD, which the indexed PDSXXX getter then fills.
' PDLIN and PDLFI must be read before PDLST, and all three before PDSXXX, because the later
' getters compute from the earlier fields. AccessBlockCOM holds a lock around each command and its
' reply, so getters called from different threads on one instance take turns on the link.
Imports System
Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
''' <summary>
''' One instance is tied to one handle for its lifetime. The constructor only stores that handle, so
''' a new instance starts with EEPROMRead False, every field at its default and both tables
''' unfilled.
''' </summary>
Public Class PLUS2_64_EEPROM
    ''' <summary>
    ''' AccessBlockCOM locks this around each write-wait-read cycle. It belongs to the instance, so
    ''' two instances built on the same handle do not wait for each other.
    ''' </summary>
    Dim SerialComLock As New Object
    ''' <summary>
    ''' Set only by New and passed unchanged to every D2XX_Unit_NET call in AccessBlockCOM.
    ''' </summary>
    Dim COMHDL As Integer = 0 'Handler al puerto COM
    ''' <summary>
    ''' Chooses between the two branches of every getter. False sends a command and overwrites the
    ''' field; True returns the field as last stored.
    ''' </summary>
    Private _eepromread As Boolean = False
    ''' <summary>
    ''' Holds the text built by CALDU, with slashes added, not the six raw characters from the
    ''' reply.
    ''' </summary>
    Private _caldu As String = String.Empty
    Private _sn As String = String.Empty
    Private _headn As String = String.Empty
    Private _eprom As Integer = 0
    Private _sernu As String = String.Empty
    Private _kefun As Integer = 0
    Private _termi As String = String.Empty
    Private _wsens As Double = 0.0
    Private _opdac As Double = 0.0
    Private _pmsew As Double = 0.0
    Private _fsdac As Double = 0.0
    Private _fssch As Double = 0.0
    Private _kderp As Double = 0.0
    Private _hrapp As Double = 0.0
    Private _hoftf As Integer = 0
    Private _enomj As Double = 0.0
    Private _jsens As Double = 0.0
    Private _odacj As Double = 0.0
    Private _emsej As Double = 0.0
    Private _fsdaj As Double = 0.0
    Private _fsadj As Double = 0.0
    Private _fsscj As Double = 0.0
    Private _kdere As Double = 0.0
    Private _hrape As Double = 0.0
    Private _sthej As Double = 0.0
    Private _hofte As Integer = 0
    Private _pnomw As Double = 0.0
    Private _fsadc As Double = 0.0
    Private _visca As Integer = 0
    Private _cotea As Double = 0.0
    Private _coteb As Double = 0.0
    Private _pdlin As Integer = 0
    Private _pdlfi As Integer = 0
    Private _pdlst As Integer = 0
    Private _pdsxxx As Integer = 0
    ''' <summary>
    ''' Each _l field below and its matching _cf field mirror column 0 and column 1 of one
    ''' LambdaValCoeff row. The getter writes the field and the table cell in the same call, so they
    ''' agree after a live read.
    ''' </summary>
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
    Private _cf200 As Double = 0.0
    Private _cf266 As Double = 0.0
    Private _cf355 As Double = 0.0
    Private _cf532 As Double = 0.0
    Private _cf625 As Double = 0.0
    Private _cf700 As Double = 0.0
    Private _cf835 As Double = 0.0
    Private _cf925 As Double = 0.0
    Private _cf1064 As Double = 0.0
    Private _cf1310 As Double = 0.0
    Private _cf1480 As Double = 0.0
    Private _cf1550 As Double = 0.0
    Private _cf1625 As Double = 0.0
    Private _cf2100 As Double = 0.0
    Private _cf2940 As Double = 0.0
    Private _cf10600 As Double = 0.0
    ''' <summary>
    ''' Sixteen rows by two columns, row 0 for L200/CF200 up to row 15 for L10600/CF10600, in
    ''' declaration order. Column 0 gets the L value and column 1 the CF value. A row is complete
    ''' only after both of its getters have run with EEPROMRead False; untouched cells stay 0.
    ''' </summary>
    Private LambdaValCoeff(15, 1) As Double
    ''' <summary>
    ''' Starts with 66 rows, indices 0 to 65, but PDLST replaces it with a freshly sized array.
    ''' Column 0 holds the value computed from PDLIN and PDLST for each index, and column 1 the
    ''' value read by PDSXXX.
    ''' </summary>
    Private LambdaCoeffsPD(65, 1) As Integer
    Private _sthfw As Double = 0.0
    Private _wtfit As Integer = 0
    Private _mtfit As Integer = 0
    Private _kder1 As Double = 0.0
    Private _kder2 As Double = 0.0
    Private _kder3 As Double = 0.0
    Private _t1 As Double = 0.0
    Private _t2 As Double = 0.0
    Private _t3 As Double = 0.0
    ''' <summary>
    ''' Cached result of PLUS2_Set_Gain.
    ''' </summary>
    Private _selectedgain As Integer = 0
    ''' <summary>
    ''' Sends one command string and returns the raw text that has arrived within about 50 ms, with
    ''' nothing removed; each getter cuts its own field out of that text. Only one thread at a time
    ''' runs the write-wait-read cycle for this instance. If the reply is empty or all whitespace,
    ''' the command is sent once more and the second reply is returned as it is, even if it is empty
    ''' too.
    ''' </summary>
    Public Function AccessBlockCOM(Command As String, Spaces As Integer) As String
        Try
            'Esta sección se usará 
            'exclusivamente por un hilo en cada instante, la captura de
            'las interrupciones viene serializada y gestionada desde aquí
            'para evitar problemas de concurrencia
            Monitor.Enter(SerialComLock)

            ' The inner Finally releases the lock on every way out of this block, the Return as
            ' well as any exception thrown by the D2XX calls, so one failed read does not leave
            ' later callers blocked.
            Try

                Dim Bytes_Written As Integer = 0
                Dim raw_Results As String = ""
                Dim Bytes_in_Queue As Integer = 0
                Dim Bytes_Read As Integer = 0
                Dim modelstringifblank As Integer = 0


                ' Bytes left over from an earlier reply are dropped before the command is sent.
                D2XX_Unit_NET.FT_Purge(COMHDL, D2XX_Unit_NET.FT_PURGE_RX)
                ' Writes all Command.Length characters, for example 7 for "*HEADN:". No terminator
                ' is appended here.
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(COMHDL, Command, Command.Length, Bytes_Written)
                ' The reply is read once, after this fixed pause, so the head must have queued its
                ' whole answer within 50 ms. Bytes that arrive later stay in the receive queue
                ' until the next command purges them.
                Thread.Sleep(50)
                ' This buffer is replaced two statements later by one sized to the queue count, so
                ' the Spaces argument neither limits nor pads the reply.
                raw_Results = Space(Spaces)
                ' Bytes_in_Queue is how many bytes had arrived after the pause. It can be 0, which
                ' yields an empty string below.
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(COMHDL, Bytes_in_Queue)
                raw_Results = Space(Bytes_in_Queue)
                ' Reads exactly the queued count into the buffer, so the reply's length equals
                ' what arrived, not a fixed size the getters could rely on.
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(COMHDL, raw_Results, Bytes_in_Queue, Bytes_Read)
                ' Covers both an empty queue and a reply of only spaces or line breaks. Any other
                ' content, however short, is returned without a retry.
                If String.IsNullOrWhiteSpace(raw_Results) Then
                    ' Both queues are cleared before the retry, so neither stale input nor unsent
                    ' output mixes into the second exchange.
                    D2XX_Unit_NET.FT_Purge(COMHDL, D2XX_Unit_NET.FT_PURGE_RX)
                    D2XX_Unit_NET.FT_Purge(COMHDL, D2XX_Unit_NET.FT_PURGE_TX)
                    ' The message box is modal and is shown while the lock is still held. Other
                    ' threads calling AccessBlockCOM on this instance wait until the user closes
                    ' it, and the resend happens only after that.
                    MessageBox.Show("ERROR ACCESS BLOCK EEPROM")
                    ' The retry repeats the same write, pause, query and read once; nothing checks
                    ' its result.
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(COMHDL, Command, Command.Length, Bytes_Written)
                    Thread.Sleep(50)
                    raw_Results = Space(Spaces)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(COMHDL, Bytes_in_Queue)
                    raw_Results = Space(Bytes_in_Queue)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(COMHDL, raw_Results, Bytes_in_Queue, Bytes_Read)

                End If
                ' Returned unchanged, including any leading characters before the value and any
                ' trailing bytes. The callers depend on each value sitting at a fixed offset.
                Return raw_Results
            Finally
                Monitor.Exit(SerialComLock)
            End Try
        Catch e As SynchronizationLockException
            ' A SynchronizationLockException from the lock calls is only written to the console;
            ' the function then ends without a Return and yields Nothing. Any other exception
            ' passes to the caller after the lock is released.
            Console.WriteLine("A SynchronizationLockException occurred. Message:")
            Console.WriteLine(e.Message)
        End Try
    End Function
    ''' <summary>
    ''' Callers read every property once with this False, then set it True. Setting it True first
    ''' makes the getters return the initial defaults.
    ''' </summary>
    Public Property EEPROMRead As Boolean
        Get
            Return _eepromread
        End Get
        Set(value As Boolean)
            ' Setting False again makes the next read of any property go back to the device and
            ' overwrite its cached field.
            _eepromread = value
        End Set
    End Property
    ''' <summary>
    ''' _sn keeps the six characters from position 2 of the reply, and both branches return them.
    ''' </summary>
    Public ReadOnly Property SN As String
        Get
            ' Each call made while the flag is False sends the command again; the cached value is
            ' used only once the flag is True.
            If _eepromread = False Then
                _sn = AccessBlockCOM("*SN:", 4)
                ' Nothing checks for an empty reply here. A reply shorter than 8 characters makes
                ' Substring throw, and _sn then keeps the raw reply text assigned just above.
                _sn = _sn.Substring(2, 6)
                Return _sn
            Else
                Return _sn
            End If
        End Get
    End Property
    ''' <summary>
    ''' _headn keeps the eight characters from position 2 of the reply, and both branches return
    ''' them. A reply that is not empty must be at least 10 characters long.
    ''' </summary>
    Public ReadOnly Property HEADN As String
        Get
            If _eepromread = False Then
                _headn = AccessBlockCOM("*HEADN:", 7)
                ' This check reports an empty reply and returns an empty string. The checks of
                ' SERNU, KEFUN and TERMI return too. The other similar checks below only report
                ' it; execution continues, and Substring then throws ArgumentOutOfRangeException.
                If String.IsNullOrEmpty(_headn) Then
                    MessageBox.Show("ERROR HEADN", "ERROR", MessageBoxButtons.OK)
                    _headn = String.Empty
                    Return _headn
                End If
                ' With a 10-character reply, this keeps everything except its first two
                ' characters.
                _headn = _headn.Substring(2, 8)
                Return _headn
            Else
                Return _headn
            End If
        End Get
    End Property
    Public ReadOnly Property EPROM As Integer
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*EPROM:", 7)
                If String.IsNullOrEmpty(tmp) Then MessageBox.Show("ERROR EPROM", "ERROR", MessageBoxButtons.OK)
                ' Unlike most integer fields, this value starts at index 3, not 2. The two
                ' characters are parsed as a 16-bit integer, so "07" gives 7 and a non-numeric
                ' pair throws FormatException.
                tmp = tmp.Substring(3, 2)
                _eprom = Convert.ToInt16(tmp)
                Return _eprom
            Else
                Return _eprom
            End If
        End Get
    End Property
    ''' <summary>
    ''' _sernu keeps the six characters from position 2 of the reply, and both branches return them.
    ''' </summary>
    Public ReadOnly Property SERNU As String
        Get
            If _eepromread = False Then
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
    Public ReadOnly Property KEFUN As Integer
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*KEFUN:", 7)
                If String.IsNullOrEmpty(tmp) Then
                    MessageBox.Show("ERROR KEFUN", "ERROR", MessageBoxButtons.OK)
                    ' On an empty reply this returns the previously stored _kefun, which is 0 on a
                    ' fresh instance, instead of clearing it the way HEADN, SERNU and TERMI clear
                    ' their strings.
                    Return _kefun
                End If
                ' Two characters from index 2, for example "12" giving 12.
                tmp = tmp.Substring(2, 2)
                _kefun = Convert.ToInt16(tmp)
                Return _kefun
            Else
                Return _kefun
            End If
        End Get
    End Property
    ''' <summary>
    ''' _termi keeps the single character at position 2 of the reply, and both branches return it.
    ''' </summary>
    Public ReadOnly Property TERMI As String
        Get
            If _eepromread = False Then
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
    Public ReadOnly Property CALDU As String
        Get
            If _eepromread = False Then
                _caldu = AccessBlockCOM("*CALDU:", 7)
                If String.IsNullOrEmpty(_caldu) Then MessageBox.Show("ERROR CALDU", "ERROR", MessageBoxButtons.OK)
                ' Six characters from index 3, so the reply must be at least 9 characters long.
                _caldu = _caldu.Substring(3, 6)
                ' Rearranges the six characters in pairs, so "abcdef" becomes "ab/cd/20ef". The
                ' result is 10 characters long and is what the cached branch returns afterwards.
                _caldu = _caldu(0) & _caldu(1) & "/" & _caldu(2) & _caldu(3) & "/20" & _caldu(4) & _caldu(5)
                Return _caldu
            Else
                Return _caldu
            End If
        End Get
    End Property
    Public ReadOnly Property WSENS As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*WSENS:", 7)
                If String.IsNullOrEmpty(tmp) Then MessageBox.Show("ERROR WSENS", "ERROR", MessageBoxButtons.OK)
                tmp = tmp.Substring(2, 8)
                ' InvariantCulture makes '.' the decimal point whatever the machine's locale. This
                ' overload also accepts surrounding spaces and ',' as a group separator, so a
                ' padded field such as " 1.23456" parses.
                _wsens = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _wsens
            Else
                Return _wsens
            End If
        End Get
    End Property
    Public ReadOnly Property OPDAC As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*OPDAC:", 7)
                If String.IsNullOrEmpty(tmp) Then MessageBox.Show("ERROR OPDAC", "ERROR", MessageBoxButtons.OK)
                ' Same layout as WSENS but one character narrower: seven characters from index 2.
                ' PMSEW, FSDAC and FSSCH below cut the same width.
                tmp = tmp.Substring(2, 7)
                _opdac = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _opdac
            Else
                Return _opdac
            End If
        End Get
    End Property
    Public ReadOnly Property PMSEW As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*PMSEW:", 7)
                If String.IsNullOrEmpty(tmp) Then MessageBox.Show("ERROR PMSEW", "ERROR", MessageBoxButtons.OK)
                tmp = tmp.Substring(2, 7)
                _pmsew = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _pmsew
            Else
                Return _pmsew
            End If
        End Get
    End Property
    Public ReadOnly Property FSDAC As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*FSDAC:", 7)
                If String.IsNullOrEmpty(tmp) Then MessageBox.Show("ERROR FSDAC", "ERROR", MessageBoxButtons.OK)
                tmp = tmp.Substring(2, 7)
                _fsdac = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _fsdac
            Else
                Return _fsdac
            End If
        End Get
    End Property
    Public ReadOnly Property FSSCH As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*FSSCH:", 7)
                If String.IsNullOrEmpty(tmp) Then MessageBox.Show("ERROR FSSCH", "ERROR", MessageBoxButtons.OK)

                tmp = tmp.Substring(2, 7)
                _fssch = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _fssch
            Else
                Return _fssch
            End If
        End Get
    End Property
    Public ReadOnly Property KDERP As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*KDERP:", 7)
                ' This getter and every one after it have no empty-reply check. A reply shorter
                ' than offset plus width makes Substring throw before any message is shown, and
                ' the backing field keeps its previous value.
                tmp = tmp.Substring(2, 7)
                _kderp = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _kderp
            Else
                Return _kderp
            End If
        End Get
    End Property
    Public ReadOnly Property HRAPP As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*HRAPP:", 7)
                ' Seven characters from index 2, the same cut as KDERP.
                tmp = tmp.Substring(2, 7)
                _hrapp = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _hrapp
            Else
                Return _hrapp
            End If
        End Get
    End Property

    Public ReadOnly Property STHFW As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*STHFW:", 7)
                tmp = tmp.Substring(2, 7)
                _sthfw = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _sthfw
            Else
                Return _sthfw
            End If
        End Get
    End Property

    Public ReadOnly Property HOFTF As Integer
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*HOFTF:", 7)
                tmp = tmp.Substring(2, 2)
                ' The text is parsed as a Double and converted implicitly to Integer on
                ' assignment, which rounds halves to even, so ".5" gives 0 and "07" gives 7. HOFTE
                ' below parses the same kind of field with Convert.ToInt16 instead.
                _hoftf = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _hoftf
            Else
                Return _hoftf
            End If
        End Get
    End Property
    Public ReadOnly Property ENOMJ As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*ENOMJ:", 7)
                ' Six characters from index 2, one fewer than most Double fields here.
                tmp = tmp.Substring(2, 6)
                _enomj = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _enomj
            Else
                Return _enomj
            End If
        End Get
    End Property
    Public ReadOnly Property JSENS As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*JSENS:", 7)
                ' Nine characters from index 2. Together with COTEA, this is the widest field read
                ' at offset 2.
                tmp = tmp.Substring(2, 9)
                _jsens = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _jsens
            Else
                Return _jsens
            End If
        End Get
    End Property
    Public ReadOnly Property ODACJ As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*ODACJ:", 7)
                ' Seven characters from index 2. EMSEJ, FSDAJ, FSADJ, FSSCJ and HRAPE use the same
                ' cut.
                tmp = tmp.Substring(2, 7)
                _odacj = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _odacj
            Else
                Return _odacj
            End If
        End Get
    End Property
    Public ReadOnly Property EMSEJ As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*EMSEJ:", 7)
                tmp = tmp.Substring(2, 7)
                _emsej = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _emsej
            Else
                Return _emsej
            End If
        End Get
    End Property
    Public ReadOnly Property FSDAJ As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*FSDAJ:", 7)
                tmp = tmp.Substring(2, 7)
                _fsdaj = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _fsdaj
            Else
                Return _fsdaj
            End If
        End Get
    End Property
    Public ReadOnly Property FSADJ As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*FSADJ:", 7)
                tmp = tmp.Substring(2, 7)
                _fsadj = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _fsadj
            Else
                Return _fsadj
            End If
        End Get
    End Property
    Public ReadOnly Property FSSCJ As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*FSSCJ:", 7)
                tmp = tmp.Substring(2, 7)
                _fsscj = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _fsscj
            Else
                Return _fsscj
            End If
        End Get
    End Property

    Public ReadOnly Property KDERE As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*KDERE:", 7)
                ' Eight characters from index 2, one wider than the seven-character fields around
                ' it, so the reply must be at least 10 characters long.
                tmp = tmp.Substring(2, 8)
                _kdere = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _kdere
            Else
                Return _kdere
            End If
        End Get
    End Property
    Public ReadOnly Property HRAPE As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*HRAPE:", 7)
                tmp = tmp.Substring(2, 7)
                _hrape = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _hrape
            Else
                Return _hrape
            End If
        End Get
    End Property
    Public ReadOnly Property STHEJ As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*STHEJ:", 7)
                ' Eight characters from index 2, the same cut as KDERE.
                tmp = tmp.Substring(2, 8)
                _sthej = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _sthej
            Else
                Return _sthej
            End If
        End Get
    End Property
    Public ReadOnly Property HOFTE As Integer
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*HOFTE:", 7)
                tmp = tmp.Substring(2, 2)
                ' Two characters from index 2 parsed with Convert.ToInt16. It accepts a sign and
                ' surrounding spaces, so " 5" and "-5" both parse, while "5." throws
                ' FormatException.
                _hofte = Convert.ToInt16(tmp)
                Return _hofte
            Else
                Return _hofte
            End If
        End Get
    End Property
    Public ReadOnly Property WTFIT As Integer
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*WTFIT:", 7)
                ' Same two-character cut as HOFTE, starting at index 2.
                tmp = tmp.Substring(2, 2)
                _wtfit = Convert.ToInt16(tmp)
                Return _wtfit
            Else
                Return _wtfit
            End If
        End Get
    End Property
    Public ReadOnly Property MTFIT As Integer
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*MTFIT:", 7)
                ' Starts at index 3 rather than 2, unlike WTFIT just above, so the two getters
                ' expect their values at different positions in the reply.
                tmp = tmp.Substring(3, 2)
                _mtfit = Convert.ToInt16(tmp)
                Return _mtfit
            Else
                Return _mtfit
            End If
        End Get
    End Property
    Public ReadOnly Property COTEA As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*COTEA:", 7)
                ' Nine characters from index 2; COTEB below takes eight.
                tmp = tmp.Substring(2, 9)
                _cotea = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _cotea
            Else
                Return _cotea
            End If
        End Get
    End Property
    Public ReadOnly Property COTEB As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*COTEB:", 7)
                tmp = tmp.Substring(2, 8)
                _coteb = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _coteb
            Else
                Return _coteb
            End If
        End Get
    End Property
    Public ReadOnly Property PNOMW As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*PNOMW:", 7)
                ' Seven characters from index 2, as for FSADC below.
                tmp = tmp.Substring(2, 7)
                _pnomw = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _pnomw
            Else
                Return _pnomw
            End If
        End Get
    End Property
    Public ReadOnly Property FSADC As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*FSADC:", 7)
                tmp = tmp.Substring(2, 7)
                _fsadc = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _fsadc
            Else
                Return _fsadc
            End If
        End Get
    End Property
    Public ReadOnly Property VISCA As Integer
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*VISCA:", 7)
                tmp = tmp.Substring(2, 1)
                ' A single character at index 2 parsed as an unsigned 16-bit value, so only a
                ' digit 0 to 9 is accepted; anything else throws FormatException.
                _visca = Convert.ToUInt16(tmp)
                Return _visca
            Else
                Return _visca
            End If
        End Get
    End Property
    Public ReadOnly Property L200 As Integer
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*L200:", 6)
                ' Five characters from index 3 parsed as UInt16, so "00532" gives 532. Values
                ' above 65535 throw OverflowException.
                tmp = tmp.Substring(3, 5)
                _l200 = Convert.ToUInt16(tmp)
                ' Stored as 532.0 in row 0, column 0 of LambdaValCoeff. The row index, not the
                ' property name, is what pairs this value with CF200.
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
                Dim tmp As String
                tmp = AccessBlockCOM("*L266:", 6)
                tmp = tmp.Substring(3, 5)
                _l266 = Convert.ToUInt16(tmp)
                ' Row 1. Each L getter writes its own fixed row, 0 for L200 through 15 for L10600,
                ' in the order the fields are declared.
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
                Dim tmp As String
                tmp = AccessBlockCOM("*L355:", 6)
                tmp = tmp.Substring(3, 5)
                _l355 = Convert.ToUInt16(tmp)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*L532:", 6)
                tmp = tmp.Substring(3, 5)
                _l532 = Convert.ToUInt16(tmp)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*L625:", 6)
                tmp = tmp.Substring(3, 5)
                _l625 = Convert.ToUInt16(tmp)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*L700:", 6)
                tmp = tmp.Substring(3, 5)
                _l700 = Convert.ToUInt16(tmp)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*L835:", 6)
                tmp = tmp.Substring(3, 5)
                _l835 = Convert.ToUInt16(tmp)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*L925:", 6)
                tmp = tmp.Substring(3, 5)
                _l925 = Convert.ToUInt16(tmp)
                LambdaValCoeff(7, 0) = _l925
                Return _l925
            Else
                Return _l925
            End If
        End Get
    End Property
    Public ReadOnly Property L1064 As Integer
        Get
            If _eepromread = False Then
                Dim tmp As String
                ' The command is one character longer than for the three-digit L getters, yet the
                ' value is still cut from index 3 of the reply.
                tmp = AccessBlockCOM("*L1064:", 7)
                tmp = tmp.Substring(3, 5)
                _l1064 = Convert.ToUInt16(tmp)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*L1310:", 7)
                tmp = tmp.Substring(3, 5)
                _l1310 = Convert.ToUInt16(tmp)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*L1480:", 7)
                tmp = tmp.Substring(3, 5)
                _l1480 = Convert.ToUInt16(tmp)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*L1550:", 7)
                tmp = tmp.Substring(3, 5)
                _l1550 = Convert.ToUInt16(tmp)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*L1625:", 7)
                tmp = tmp.Substring(3, 5)
                _l1625 = Convert.ToUInt16(tmp)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*L2100:", 7)
                tmp = tmp.Substring(3, 5)
                _l2100 = Convert.ToUInt16(tmp)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*L2940:", 7)
                tmp = tmp.Substring(3, 5)
                _l2940 = Convert.ToUInt16(tmp)
                LambdaValCoeff(14, 0) = _l2940
                Return _l2940
            Else
                Return _l2940
            End If
        End Get
    End Property
    Public ReadOnly Property L10600 As Integer
        Get
            If _eepromread = False Then
                Dim tmp As String
                ' The longest L command. The cut is still five characters from index 3, and the
                ' value is stored in row 15, the last row.
                tmp = AccessBlockCOM("*L10600:", 8)
                tmp = tmp.Substring(3, 5)
                _l10600 = Convert.ToUInt16(tmp)
                LambdaValCoeff(15, 0) = _l10600
                Return _l10600
            Else
                Return _l10600
            End If
        End Get
    End Property
    Public ReadOnly Property CF200 As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*CF200:", 7)
                ' Six characters from index 3 parsed as Double with InvariantCulture, for example
                ' "0.9876" giving 0.9876.
                tmp = tmp.Substring(3, 6)
                _cf200 = Double.Parse(tmp, CultureInfo.InvariantCulture)
                ' Column 1 of row 0, beside L200's value in column 0.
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
                Dim tmp As String
                tmp = AccessBlockCOM("*CF266:", 7)
                tmp = tmp.Substring(3, 6)
                _cf266 = Double.Parse(tmp, CultureInfo.InvariantCulture)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*CF355:", 7)
                tmp = tmp.Substring(3, 6)
                _cf355 = Double.Parse(tmp, CultureInfo.InvariantCulture)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*CF532:", 7)
                tmp = tmp.Substring(3, 6)
                _cf532 = Double.Parse(tmp, CultureInfo.InvariantCulture)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*CF625:", 7)
                tmp = tmp.Substring(3, 6)
                _cf625 = Double.Parse(tmp, CultureInfo.InvariantCulture)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*CF700:", 7)
                tmp = tmp.Substring(3, 6)
                _cf700 = Double.Parse(tmp, CultureInfo.InvariantCulture)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*CF835:", 7)
                tmp = tmp.Substring(3, 6)
                _cf835 = Double.Parse(tmp, CultureInfo.InvariantCulture)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*CF925:", 7)
                tmp = tmp.Substring(3, 6)
                _cf925 = Double.Parse(tmp, CultureInfo.InvariantCulture)
                LambdaValCoeff(7, 1) = _cf925
                Return _cf925
            Else
                Return _cf925
            End If
        End Get
    End Property
    Public ReadOnly Property CF1064 As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                ' The command text differs from the property name; row 8, shared with L1064, is
                ' what ties the result to L1064's row.
                tmp = AccessBlockCOM("*CFLYAG:", 8)
                tmp = tmp.Substring(3, 6)
                _cf1064 = Double.Parse(tmp, CultureInfo.InvariantCulture)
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
                Dim tmp As String
                ' Row 9, shared with L1310. This getter and the next three send numbered commands
                ' rather than the number in the property name.
                tmp = AccessBlockCOM("*CFIR1:", 7)
                tmp = tmp.Substring(3, 6)
                _cf1310 = Double.Parse(tmp, CultureInfo.InvariantCulture)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*CFIR2:", 7)
                tmp = tmp.Substring(3, 6)
                _cf1480 = Double.Parse(tmp, CultureInfo.InvariantCulture)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*CFIR3:", 7)
                tmp = tmp.Substring(3, 6)
                _cf1550 = Double.Parse(tmp, CultureInfo.InvariantCulture)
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
                Dim tmp As String
                tmp = AccessBlockCOM("*CFIR4:", 7)
                tmp = tmp.Substring(3, 6)
                _cf1625 = Double.Parse(tmp, CultureInfo.InvariantCulture)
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
                Dim tmp As String
                ' Row 13, shared with L2100. Here too the command text does not come from the
                ' property name.
                tmp = AccessBlockCOM("*CFHLY:", 7)
                tmp = tmp.Substring(3, 6)
                _cf2100 = Double.Parse(tmp, CultureInfo.InvariantCulture)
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
                Dim tmp As String
                ' Row 14, shared with L2940.
                tmp = AccessBlockCOM("*CFERY:", 7)
                tmp = tmp.Substring(3, 6)
                _cf2940 = Double.Parse(tmp, CultureInfo.InvariantCulture)
                LambdaValCoeff(14, 1) = _cf2940
                Return _cf2940
            Else
                Return _cf2940
            End If
        End Get
    End Property
    Public ReadOnly Property CF10600 As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                ' An eight-character command. The value goes to row 15, beside L10600, which
                ' completes the table.
                tmp = AccessBlockCOM("*CFLCO2:", 8)
                tmp = tmp.Substring(3, 6)
                _cf10600 = Double.Parse(tmp, CultureInfo.InvariantCulture)
                LambdaValCoeff(15, 1) = _cf10600
                Return _cf10600
            Else
                Return _cf10600
            End If
        End Get
    End Property
    Public ReadOnly Property KDER1 As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*KDER1:", 7)
                ' Six characters from index 3, the same cut as the CF fields, but nothing is
                ' written to LambdaValCoeff.
                tmp = tmp.Substring(3, 6)
                _kder1 = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _kder1
            Else
                Return _kder1
            End If
        End Get
    End Property
    Public ReadOnly Property KDER2 As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*KDER2:", 7)
                tmp = tmp.Substring(3, 6)
                _kder2 = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _kder2
            Else
                Return _kder2
            End If
        End Get
    End Property
    Public ReadOnly Property KDER3 As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*KDER3:", 7)
                tmp = tmp.Substring(3, 6)
                _kder3 = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _kder3
            Else
                Return _kder3
            End If
        End Get
    End Property
    Public ReadOnly Property T1 As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                ' A four-character command. Seven characters are taken from index 3, so the reply
                ' must be at least 10 characters long.
                tmp = AccessBlockCOM("*T1:", 4)
                tmp = tmp.Substring(3, 7)
                _t1 = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _t1
            Else
                Return _t1
            End If
        End Get
    End Property
    Public ReadOnly Property T2 As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*T2:", 4)
                ' Same cut as T1.
                tmp = tmp.Substring(3, 7)
                _t2 = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _t2
            Else
                Return _t2
            End If
        End Get
    End Property
    Public ReadOnly Property T3 As Double
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*T3:", 4)
                tmp = tmp.Substring(3, 7)
                _t3 = Double.Parse(tmp, CultureInfo.InvariantCulture)
                Return _t3
            Else
                Return _t3
            End If
        End Get
    End Property
    Public ReadOnly Property PDLIN As Integer
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*PDLIN:", 7)
                ' Five characters from index 3 parsed as a signed 16-bit integer, so "00400" gives
                ' 400 and anything above 32767 throws OverflowException. PDLST and PDSXXX use this
                ' stored value, so it must be read first.
                tmp = tmp.Substring(3, 5)
                _pdlin = Convert.ToInt16(tmp)
                Return _pdlin
            Else
                Return _pdlin
            End If
        End Get
    End Property
    Public ReadOnly Property PDLFI As Integer
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*PDLFI:", 7)
                tmp = tmp.Substring(3, 5)
                ' Same cut as PDLIN. PDLST uses this stored value together with PDLIN to size the
                ' table.
                _pdlfi = Convert.ToInt16(tmp)
                Return _pdlfi
            Else
                Return _pdlfi
            End If
        End Get
    End Property
    Public ReadOnly Property PDLST As Integer
        Get
            If _eepromread = False Then
                Dim tmp As String
                tmp = AccessBlockCOM("*PDLST:", 7)
                tmp = tmp.Substring(3, 5)
                _pdlst = Convert.ToInt16(tmp)
                ' The / operator divides as Double, and the assignment rounds to the nearest
                ' Integer, halves to even. With PDLIN 400, PDLFI 1100 and PDLST 10 this gives 70;
                ' with PDLST 15 it gives 46.67, rounded to 47. A step of 0 makes the quotient
                ' infinite or undefined, which the conversion rejects with OverflowException.
                Dim BuffSize As Integer = (_pdlfi - _pdlin) / _pdlst
                ' ReDim without Preserve creates a new zero-filled array with BuffSize+1 rows, 71
                ' for the 70 above, so valid PDSXXX indices run from 0 to BuffSize. Any array a
                ' caller got earlier from LambdaCoefficientsPD still refers to the old one.
                ReDim LambdaCoeffsPD(BuffSize, 1)
                Return _pdlst
            Else
                Return _pdlst
            End If
        End Get
    End Property
    ''' <summary>
    ''' The per-index values are kept in LambdaCoefficientsPD. _pdsxxx holds only the one read last,
    ''' and with EEPROMRead set each index returns its own value from that table.
    ''' </summary>
    Public Default ReadOnly Property PDSXXX(index As Integer) As Integer
        Get
            If _eepromread = False Then
                ' "#000" pads to at least three digits: index 7 gives "*PDS007:", 123 gives
                ' "*PDS123:", and 1234 keeps all four digits.
                Dim pdscom As String = "*PDS" & index.ToString("#000") & ":"
                Dim tmp As String
                tmp = AccessBlockCOM(pdscom, 7)
                ' The value sits later than in the other replies: five characters from index 7, so
                ' the reply must be at least 12 characters long. Convert.ToInt32 turns "01234"
                ' into 1234.
                tmp = tmp.Substring(7, 5)
                _pdsxxx = Convert.ToInt32(tmp)
                ' Column 0 is computed, not read: with PDLIN 400 and PDLST 10, index 3 stores 430.
                ' An index beyond the size set by PDLST throws IndexOutOfRangeException here,
                ' after the reply has been read and _pdsxxx already updated.
                LambdaCoeffsPD(index, 0) = _pdlin + (_pdlst * index)
                LambdaCoeffsPD(index, 1) = _pdsxxx
                Return _pdsxxx
            Else
                ' Only the table is consulted here, so an index never read live returns 0, and an
                ' index beyond the table's size throws.
                Return LambdaCoeffsPD(index, 1)
            End If
        End Get
    End Property
    Public ReadOnly Property PLUS2_Set_Gain As Integer
        Get
            If _eepromread = False Then
                Dim tmp As String
                ' Uses a different command form from the other getters.
                tmp = AccessBlockCOM("*X1D:", 1)
                ' Only the single character at index 1 is kept, so the reply must be at least 2
                ' characters long; a digit there such as "3" gives 3.
                tmp = tmp.Substring(1, 1)
                _selectedgain = Convert.ToInt16(tmp)
                Return _selectedgain
            Else
                Return _selectedgain
            End If
        End Get
    End Property
    Public ReadOnly Property LambdaCoefficients() As Double(,)
        Get
            ' Returns the instance's own array, not a copy. Changes a caller makes to it show up
            ' in later reads here, and later live L or CF reads show up through the caller's
            ' reference.
            Return LambdaValCoeff
        End Get
    End Property
    Public ReadOnly Property LambdaCoefficientsPD() As Integer(,)
        Get
            ' Also returns the live array. After PDLST re-sizes it, callers must fetch it again to
            ' see the new table.
            Return LambdaCoeffsPD
        End Get
    End Property

    Public Sub New(com_handle As Integer)
        ' The handle is stored as given; nothing here opens, checks or reads from it, so the first
        ' getter call is the first traffic on the link.
        COMHDL = com_handle
    End Sub
End Class
