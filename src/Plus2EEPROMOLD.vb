' Reads stored values from a head over a serial link. It sends short text commands such as
' "*HEADN:" through a D2XX handle supplied by the caller, then slices a fixed run of characters
' out of each reply and parses it. Every property getter goes through AccessBlockCOM, which holds
' a per-instance lock so one command and its reply finish before the next command starts. Each
' value is kept in a private field, and the EEPROMRead switch chooses between querying the link
' and returning that field. The six CF getters also copy their values into the array that
' LambdaCoefficients returns, so they must be read fresh before that array holds anything but
' zeros.
Imports CustomPanelControl
Imports System.Threading
Imports System.Globalization

Public Class Plus2EEPROMOLD
    ''' <summary>
    ''' Lock taken by AccessBlockCOM for the whole write, wait and read, so replies to two threads
    ''' cannot interleave on the handle. It belongs to this instance only, so two instances built on
    ''' the same handle do not block each other.
    ''' </summary>
    Dim SerialComLock As New Object()
    ''' <summary>
    ''' Handle of a device opened elsewhere; this class only purges, writes and reads through it and
    ''' never opens or closes it.
    ''' </summary>
    Dim COMHDL As Integer = 0
    ''' <summary>
    ''' Backing field for EEPROMRead; it starts False, so the first getter calls always query the
    ''' head.
    ''' </summary>
    Dim _eepromread As Boolean = False
    Dim _headn As String = String.Empty
    Dim _eprom As Integer = 0
    Dim _sernu As String = String.Empty
    Dim _kefun As Integer = 0
    Dim _termi As String = String.Empty
    Dim _wsens As Double = 0.0
    Dim _opdac As Double = 0.0
    Dim _pmsew As Double = 0.0
    Dim _fsdac As Double = 0.0
    Dim _fssch As Double = 0.0
    Dim _kderp As Double = 0.0
    Dim _hrapp As Double = 0.0
    Dim _hoftf As Integer = 0
    Dim _enomj As Double = 0.0
    Dim _jsens As Double = 0.0
    Dim _odacj As Double = 0.0
    Dim _emsej As Double = 0.0
    Dim _fsdaj As Double = 0.0
    Dim _fsadj As Double = 0.0
    Dim _fsscj As Double = 0.0
    Dim _kdere As Double = 0.0
    Dim _hrape As Double = 0.0
    Dim _sthej As Double = 0.0
    Dim _hofte As Integer = 0
    Dim _pnomw As Double = 0.0
    Dim _fsadc As Double = 0.0
    Dim _visca As Integer = 0
    Dim _cotea As Double = 0.0
    Dim _coteb As Double = 0.0
    Dim _pdlin As Integer = 0
    Dim _pdlfi As Integer = 0
    Dim _pdlst As Integer = 0
    Dim _pdsxxx As Integer = 0
    Dim _sthfw As Double = 0.0
    Dim _wtfit As Integer = 0
    Dim _mtfit As Integer = 0
    Dim _cfco2 As Double = 0.0
    Dim _cferb As Double = 0.0
    Dim _cfyag As Double = 0.0
    Dim _cfld As Double = 0.0
    Dim _cfvis As Double = 0.0
    Dim _cfexc As Double = 0.0
    ''' <summary>
    ''' Six slots, indices 0 to 5, one per CF getter in the order CFCO2, CFERB, CFYAG, CFLD, CFVIS,
    ''' CFEXC; each slot stays 0.0 until its getter runs with the switch False.
    ''' </summary>
    Dim LambdaValCoeff(5) As Double

    ''' <summary>
    ''' Cache for PLUS2_Set_Gain, filled the same way as the fields above.
    ''' </summary>
    Dim _selectedgain As Integer = 0

    ''' <summary>
    ''' Only stores the handle; no command is sent until a getter runs.
    ''' </summary>
    Public Sub New(ByVal com_handle As Integer)
        COMHDL = com_handle
    End Sub
    ''' <summary>
    ''' Sends one command and returns, as a string, whatever reply bytes are queued 50 ms later.
    ''' Holding the lock across the whole exchange keeps one caller's purge, write and read from
    ''' mixing with another's. If the first reply is blank, it purges both directions, shows a
    ''' message and sends the command once more, returning the second reply as it is, even if blank.
    ''' On a SynchronizationLockException it logs the message and returns Nothing.
    ''' </summary>
    Public Function AccessBlockCOM(Command As String, Spaces As Integer) As String
        Try
            ' The call waits until the lock is free.
            Monitor.Enter(SerialComLock)
            Try
                ' Assigning Nothing to an Integer gives 0; these are out values filled by the
                ' driver calls.
                Dim COMY As Integer = Nothing
                Dim COMX As String = ""
                Dim RXBytes As Integer = Nothing
                Dim BytesRead As Integer = Nothing
                Dim COMQue As Integer = Nothing

                ' Bytes left over from an earlier reply are dropped before the command is sent.
                D2XX_Unit_NET.FT_Purge(COMHDL, D2XX_Unit_NET.FT_PURGE_RX)
                ' Writes Command.Length characters; COMY receives the count the driver reports as
                ' written, which is not checked.
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(COMHDL, Command, Command.Length, COMY)

                ' Fixed wait that lets the head answer before the queue is sampled; bytes arriving
                ' after this wait stay in the receive buffer until the purge at the start of the
                ' next call drops them.
                Thread.Sleep(50)
                COMX = Space(Spaces)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(COMHDL, COMQue)

                ' The buffer is sized from the queued byte count, so the reply length follows what
                ' the device sent. With 12 bytes queued, COMX becomes 12 spaces and FT_Read_String
                ' fills them; with nothing queued, COMX is empty and the retry below runs.
                COMX = Space(COMQue)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(COMHDL, COMX, COMQue, BytesRead)
                ' IsNullOrWhiteSpace is true for an empty buffer and for one made only of spaces,
                ' so both cases trigger the single retry.
                If String.IsNullOrWhiteSpace(COMX) Then
                    D2XX_Unit_NET.FT_Purge(COMHDL, D2XX_Unit_NET.FT_PURGE_RX)
                    D2XX_Unit_NET.FT_Purge(COMHDL, D2XX_Unit_NET.FT_PURGE_TX)
                    ' The message box is modal and runs while the lock is held, so any other
                    ' thread waiting in AccessBlockCOM stays blocked until the user dismisses it.
                    MessageBox.Show("ERROR ACCESS BLOCK EEPROM")
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(COMHDL, Command, Command.Length, COMY)
                    Thread.Sleep(50)
                    COMX = Space(Spaces)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(COMHDL, COMQue)
                    COMX = Space(COMQue)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(COMHDL, COMX, COMQue, BytesRead)
                End If
                Return COMX
            Finally
                ' Runs on every exit from the inner Try, including exceptions from the driver
                ' calls, so the lock is released however the exchange ends.
                Monitor.Exit(SerialComLock)
            End Try
        Catch e As SynchronizationLockException
            Console.WriteLine("A SynchronizationLockException occurred. Message:")
            Console.WriteLine(e.Message)
        End Try
    End Function
    ''' <summary>
    ''' Cache switch. While False, every getter below queries the head and stores the result. While
    ''' True, getters return the stored value without using the link. Read each needed value once
    ''' with this False before setting it True. Otherwise getters return field defaults (0, 0.0 or
    ''' an empty string).
    ''' </summary>
    Public Property EEPROMRead() As Boolean
        Get
            Return _eepromread
        End Get
        Set(value As Boolean)
            ' Setting the switch sends nothing; it only changes which branch every getter takes
            ' from then on.
            _eepromread = value
        End Set
    End Property
    Public ReadOnly Property HEADN() As String
        Get
            ' Each getter below follows this shape. With the switch False, it sends its command,
            ' slices a fixed range of the reply starting at index 2 unless noted, parses it,
            ' stores it and returns it. With the switch True, it returns the stored field without
            ' touching the link.
            If _eepromread = False Then
                _headn = AccessBlockCOM("*HEADN:", 7)

                ' On an empty reply, or Nothing, the getter returns an empty string after the
                ' message box.
                If String.IsNullOrEmpty(_headn) Then
                    MessageBox.Show("ERROR HEADN", "ERROR", MessageBoxButtons.OK)
                    _headn = String.Empty
                    Return _headn
                End If
                ' Keeps the eight characters after the first two, so the reply must be at least 10
                ' characters long or Substring throws ArgumentOutOfRangeException; for example, a
                ' reply "ab12345678" gives "12345678".
                _headn = _headn.Substring(2, 8)
                Return _headn
            Else
                Return _headn
            End If
        End Get
    End Property
    Public ReadOnly Property SERNU() As String
        Get
            If _eepromread = False Then
                _sernu = AccessBlockCOM("*SERNU:", 7)

                If String.IsNullOrEmpty(_sernu) Then
                    MessageBox.Show("ERROR SERNU", "ERROR", MessageBoxButtons.OK)
                    _sernu = String.Empty
                    Return _sernu
                End If
                ' Needs a reply of at least 8 characters; characters 2 to 7 become the stored
                ' value.
                _sernu = _sernu.Substring(2, 6)
                Return _sernu
            Else
                ' The stored value is the six characters sliced by the fresh read.
                Return _sernu
            End If
        End Get
    End Property
    Public ReadOnly Property KEFUN() As Integer
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*KEFUN:", 7)
                If String.IsNullOrEmpty(STRTEMP) Then
                    MessageBox.Show("ERROR KEFUN", "ERROR", MessageBoxButtons.OK)
                    ' Unlike the string getters, an empty reply keeps and returns the previously
                    ' stored value, which is 0 if no earlier read succeeded.
                    Return _kefun
                End If
                STRTEMP = STRTEMP.Substring(2, 2)
                ' Two characters parsed as a 16-bit integer and widened to Integer, so "07" gives
                ' 7; text that is not a number throws FormatException.
                _kefun = Convert.ToInt16(STRTEMP)
                Return _kefun
            Else
                Return _kefun
            End If
        End Get
    End Property
    Public ReadOnly Property TERMI() As String
        Get
            If _eepromread = False Then
                _termi = AccessBlockCOM("*TERMI:", 7)
                If String.IsNullOrEmpty(_termi) Then
                    MessageBox.Show("ERROR TERMI", "ERROR", MessageBoxButtons.OK)
                    _termi = String.Empty
                    Return _termi
                End If
                ' A single character, so the reply needs at least 3 characters.
                _termi = _termi.Substring(2, 1)
                Return _termi
            Else
                Return _termi
            End If
        End Get
    End Property
    Public ReadOnly Property WSENS() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*WSENS:", 7)
                ' This check only shows the message and execution continues, so an empty reply
                ' makes Substring throw and a Nothing reply throws NullReferenceException. The
                ' same holds for OPDAC, PMSEW, FSDAC and FSSCH.
                If String.IsNullOrEmpty(STRTEMP) Then MessageBox.Show("ERROR WSENS", "ERROR", MessageBoxButtons.OK)
                STRTEMP = STRTEMP.Substring(2, 8)
                ' Parsing with the invariant culture makes '.' the decimal separator on any
                ' machine locale, so the slice "12.34567" gives 12.34567.
                _wsens = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _wsens
            Else
                Return _wsens
            End If
        End Get
    End Property
    Public ReadOnly Property OPDAC() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*OPDAC:", 7)
                If String.IsNullOrEmpty(STRTEMP) Then MessageBox.Show("ERROR OPDAC", "ERROR", MessageBoxButtons.OK)
                ' Seven characters here, one fewer than WSENS, so the reply needs at least 9.
                STRTEMP = STRTEMP.Substring(2, 7)
                _opdac = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _opdac
            Else
                Return _opdac
            End If
        End Get
    End Property
    Public ReadOnly Property PMSEW() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*PMSEW:", 7)
                If String.IsNullOrEmpty(STRTEMP) Then MessageBox.Show("ERROR PMSEW", "ERROR", MessageBoxButtons.OK)
                STRTEMP = STRTEMP.Substring(2, 7)
                _pmsew = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _pmsew
            Else
                Return _pmsew
            End If
        End Get
    End Property
    Public ReadOnly Property FSDAC() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*FSDAC:", 7)
                If String.IsNullOrEmpty(STRTEMP) Then MessageBox.Show("ERROR FSDAC", "ERROR", MessageBoxButtons.OK)
                STRTEMP = STRTEMP.Substring(2, 7)
                _fsdac = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _fsdac
            Else
                Return _fsdac
            End If
        End Get
    End Property
    Public ReadOnly Property FSSCH() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*FSSCH:", 7)
                If String.IsNullOrEmpty(STRTEMP) Then MessageBox.Show("ERROR FSSCH", "ERROR", MessageBoxButtons.OK)
                STRTEMP = STRTEMP.Substring(2, 7)
                _fssch = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _fssch
            Else
                Return _fssch
            End If
        End Get
    End Property
    Public ReadOnly Property KDERP() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*KDERP:", 7)
                ' There is no empty check at all, so an empty or Nothing reply throws without any
                ' message. The same is true of every getter from here down to PLUS2_Set_Gain.
                STRTEMP = STRTEMP.Substring(2, 7)
                _kderp = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _kderp
            Else
                Return _kderp
            End If
        End Get
    End Property
    Public ReadOnly Property HRAPP() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*HRAPP:", 7)
                STRTEMP = STRTEMP.Substring(2, 7)
                _hrapp = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _hrapp
            Else
                Return _hrapp
            End If
        End Get
    End Property
    Public ReadOnly Property STHFW() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*STHFW:", 7)
                STRTEMP = STRTEMP.Substring(2, 7)
                _sthfw = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _sthfw
            Else
                Return _sthfw
            End If
        End Get
    End Property
    Public ReadOnly Property HOFTF() As Integer
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*HOFTF:", 7)
                ' Same two-digit parse as KEFUN, but here an empty reply throws instead of
                ' returning the stored value.
                STRTEMP = STRTEMP.Substring(2, 2)
                _hoftf = Convert.ToInt16(STRTEMP)
                Return _hoftf
            Else
                Return _hoftf
            End If
        End Get
    End Property
    Public ReadOnly Property ENOMJ() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*ENOMJ:", 7)
                ' Six characters, so the reply needs at least 8.
                STRTEMP = STRTEMP.Substring(2, 6)
                _enomj = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _enomj
            Else
                Return _enomj
            End If
        End Get
    End Property
    Public ReadOnly Property JSENS() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*JSENS:", 7)
                ' Nine characters, the widest slice in this class, so the reply needs at least 11.
                STRTEMP = STRTEMP.Substring(2, 9)
                _jsens = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _jsens
            Else
                Return _jsens
            End If
        End Get
    End Property
    Public ReadOnly Property ODACJ() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*ODACJ:", 7)
                STRTEMP = STRTEMP.Substring(2, 7)
                _odacj = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _odacj
            Else
                Return _odacj
            End If
        End Get
    End Property
    Public ReadOnly Property EMSEJ() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*EMSEJ:", 7)
                STRTEMP = STRTEMP.Substring(2, 7)
                _emsej = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _emsej
            Else
                Return _emsej
            End If
        End Get
    End Property
    Public ReadOnly Property FSDAJ() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*FSDAJ:", 7)
                STRTEMP = STRTEMP.Substring(2, 7)
                _fsdaj = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _fsdaj
            Else
                Return _fsdaj
            End If
        End Get
    End Property
    Public ReadOnly Property FSADJ() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*FSADJ:", 7)
                STRTEMP = STRTEMP.Substring(2, 7)
                _fsadj = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _fsadj
            Else
                Return _fsadj
            End If
        End Get
    End Property
    Public ReadOnly Property FSSCJ() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*FSSCJ:", 7)
                STRTEMP = STRTEMP.Substring(2, 7)
                _fsscj = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _fsscj
            Else
                Return _fsscj
            End If
        End Get
    End Property
    Public ReadOnly Property KDERE() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*KDERE:", 7)
                ' Eight characters, as for STHEJ, COTEA and COTEB, so the reply needs at least 10.
                STRTEMP = STRTEMP.Substring(2, 8)
                _kdere = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _kdere
            Else
                Return _kdere
            End If
        End Get
    End Property
    Public ReadOnly Property HRAPE() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*HRAPE:", 7)
                STRTEMP = STRTEMP.Substring(2, 7)
                _hrape = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _hrape
            Else
                Return _hrape
            End If
        End Get
    End Property
    Public ReadOnly Property STHEJ() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*STHEJ:", 7)
                STRTEMP = STRTEMP.Substring(2, 8)
                _sthej = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _sthej
            Else
                Return _sthej
            End If
        End Get
    End Property
    Public ReadOnly Property HOFTE() As Integer
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*HOFTE:", 7)
                STRTEMP = STRTEMP.Substring(2, 2)
                _hofte = Convert.ToInt16(STRTEMP)
                Return _hofte
            Else
                Return _hofte
            End If
        End Get
    End Property
    Public ReadOnly Property WTFIT() As Integer
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*WTFIT:", 7)
                STRTEMP = STRTEMP.Substring(2, 2)
                _wtfit = Convert.ToInt16(STRTEMP)
                Return _wtfit
            Else
                Return _wtfit
            End If
        End Get
    End Property
    Public ReadOnly Property MTFIT() As Integer
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*MTFIT:", 7)
                ' The only slice starting at index 3 rather than 2, so the reply needs at least 5
                ' characters.
                STRTEMP = STRTEMP.Substring(3, 2)
                _mtfit = Convert.ToInt16(STRTEMP)
                Return _mtfit
            Else
                Return _mtfit
            End If
        End Get
    End Property
    Public ReadOnly Property COTEA() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*COTEA:", 7)
                STRTEMP = STRTEMP.Substring(2, 8)
                _cotea = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _cotea
            Else
                Return _cotea
            End If
        End Get
    End Property
    Public ReadOnly Property COTEB() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*COTEB:", 7)
                STRTEMP = STRTEMP.Substring(2, 8)
                _coteb = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _coteb
            Else
                Return _coteb
            End If
        End Get
    End Property
    Public ReadOnly Property PNOMW() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*PNOMW:", 7)
                STRTEMP = STRTEMP.Substring(2, 7)
                _pnomw = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _pnomw
            Else
                Return _pnomw
            End If
        End Get
    End Property
    Public ReadOnly Property FSADC() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*FSADC:", 7)
                STRTEMP = STRTEMP.Substring(2, 7)
                _fsadc = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                Return _fsadc
            Else
                Return _fsadc
            End If
        End Get
    End Property
    Public ReadOnly Property VISCA() As Integer
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*VISCA:", 7)
                STRTEMP = STRTEMP.Substring(2, 1)
                ' A single character parsed as an unsigned 16-bit value and widened to Integer, so
                ' "3" gives 3.
                _visca = Convert.ToUInt16(STRTEMP)
                Return _visca
            Else
                Return _visca
            End If
        End Get
    End Property
    Public ReadOnly Property CFCO2() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*CFCO2:", 7)
                STRTEMP = STRTEMP.Substring(2, 6)
                _cfco2 = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                ' Also fills slot 0 of the coefficient array; a cached read leaves the slot as the
                ' last fresh read set it.
                LambdaValCoeff(0) = _cfco2
                Return _cfco2
            Else
                Return _cfco2
            End If
        End Get
    End Property
    Public ReadOnly Property CFERB() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*CFERB:", 7)
                STRTEMP = STRTEMP.Substring(2, 6)
                _cferb = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                LambdaValCoeff(1) = _cferb
                Return _cferb
            Else
                Return _cferb
            End If
        End Get
    End Property
    Public ReadOnly Property CFYAG() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*CFYAG:", 7)
                STRTEMP = STRTEMP.Substring(2, 6)
                _cfyag = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                LambdaValCoeff(2) = _cfyag
                Return _cfyag
            Else
                Return _cfyag
            End If
        End Get
    End Property
    Public ReadOnly Property CFLD() As Double
        Get
            If _eepromread = False Then
                ' The command text is "*CFLAD:", which differs from the property name; its value
                ' goes to slot 3.
                Dim STRTEMP As String = AccessBlockCOM("*CFLAD:", 7)
                STRTEMP = STRTEMP.Substring(2, 6)
                _cfld = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                LambdaValCoeff(3) = _cfld
                Return _cfld
            Else
                Return _cfld
            End If
        End Get
    End Property
    Public ReadOnly Property CFVIS() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*CFVIS:", 7)
                STRTEMP = STRTEMP.Substring(2, 6)
                _cfvis = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                LambdaValCoeff(4) = _cfvis
                Return _cfvis
            Else
                Return _cfvis
            End If
        End Get
    End Property
    Public ReadOnly Property CFEXC() As Double
        Get
            If _eepromread = False Then
                Dim STRTEMP As String = AccessBlockCOM("*CFEXC:", 7)
                STRTEMP = STRTEMP.Substring(2, 6)
                _cfexc = Double.Parse(STRTEMP, CultureInfo.InvariantCulture)
                ' Slot 5 is the last slot, so once all six CF getters have read fresh, every entry
                ' of LambdaCoefficients matches its field.
                LambdaValCoeff(5) = _cfexc
                Return _cfexc
            Else
                Return _cfexc
            End If
        End Get
    End Property

    Public ReadOnly Property PLUS2_Set_Gain() As Integer
        Get
            If _eepromread = False Then
                ' Uses the command "*X1D:" and, whatever the property name suggests, only reads.
                ' The value is the single character at index 1, so a reply whose second character
                ' is '2' gives 2.
                Dim STRTEMP As String = AccessBlockCOM("*X1D:", 1)
                STRTEMP = STRTEMP.Substring(1, 1)
                _selectedgain = Convert.ToInt16(STRTEMP)
                Return _selectedgain
            Else
                Return _selectedgain
            End If
        End Get
    End Property

    Public ReadOnly Property LambdaCoefficients As Double()
        Get
            ' Returns the array itself rather than a copy. A caller that changes an entry changes
            ' what later callers see, and later fresh CF reads overwrite that change.
            Return LambdaValCoeff
        End Get
    End Property


End Class
