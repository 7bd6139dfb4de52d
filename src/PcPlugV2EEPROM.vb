' Reads identification and calibration values from a device over a D2XX serial handle, one text
' command per property. When EEPROMRead is False, each getter sends its command through
' AccessBlockCOM, cuts a fixed slice from the reply, parses it into a backing field and returns
' it. When EEPROMRead is True, the getter returns the stored field and does no I/O. The L* and CF*
' getters also fill the two columns of LambdaValCoeff, and PDLIN, PDLFI, PDLST and PDSXXX build
' LambdaCoeffsPD; both arrays are exposed directly. PDLIN and PDLFI must be read before PDLST,
' PDLST before any PDSXXX, and the caller then sets EEPROMRead to True so that later gets come
' from the cache.
Imports System.Globalization
Imports System.Threading

Public Class PcPlugV2EEPROM

    ''' <summary>
    ''' Per-instance lock taken by AccessBlockCOM, so exchanges made through this instance from any
    ''' thread happen one at a time. Separate instances built on the same handle each have their own
    ''' lock and are not serialized against each other.
    ''' </summary>
    Private SerialComLock As New Object
    ''' <summary>
    ''' Handle passed to every purge, write and read call. Only the constructor assigns it, and this
    ''' class never opens or closes it.
    ''' </summary>
    Private COMHDL As Integer = 0

    ''' <summary>
    ''' Cache switch read by every getter. While False, each get talks to the device. While True,
    ''' each get returns the value stored by the last live read, or the field's initial value if no
    ''' live read has happened.
    ''' </summary>
    Private _eepromread As Boolean = False

    ''' <summary>
    ''' Within this class only this setter changes the flag. Setting it to True after one full pass
    ''' freezes all values. Setting it back to False makes the next get of each property query the
    ''' device again.
    ''' </summary>
    Public Property EEPROMRead() As Boolean
        Get
            Return _eepromread
        End Get
        Set(ByVal value As Boolean)
            _eepromread = value
        End Set
    End Property

#Region "PRIVATE MEMBERS"

    ''' <summary>
    ''' The string fields hold the sliced reply text, or, for CALDU, the reformatted text. The
    ''' numeric fields hold parsed values, and all of them keep their initial zero or empty value
    ''' until their getter runs live.
    ''' </summary>
    Private _caldu As String = String.Empty
    Private _headn As String = String.Empty
    Private _eprom As Integer = 0
    Private _sernu As String = String.Empty
    Private _kefun As Integer = 0
    Private _termi As String = String.Empty
    Private _wsens As Double = 0.0
    Private _pmsew As Double = 0.0
    Private _fssch As Double = 0.0
    Private _fsadj As Double = 0.0
    Private _kderp As Double = 0.0
    Private _hrapp As Double = 0.0
    Private _hoftf As Integer = 0
    Private _enomj As Double = 0.0
    Private _jsens As Double = 0.0
    Private _emsej As Double = 0.0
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

    ''' <summary>
    ''' First wavelength, last wavelength and step read by PDLIN, PDLFI and PDLST. PDLST and PDSXXX
    ''' take these three values from the fields, so the fields must already hold the device's
    ''' values.
    ''' </summary>
    Private _pdlin As Integer = 0
    Private _pdlfi As Integer = 0
    Private _pdlst As Integer = 0
    Private _pdsxxx As Integer = 0


    ''' <summary>
    ''' Integers read by L200 through L10600. Each live read also copies its value into column 0 of
    ''' LambdaValCoeff, at the row given by its position in this list.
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

    ''' <summary>
    ''' Doubles read by CF200 through CF10600. Each live read also copies its value into column 1 of
    ''' LambdaValCoeff, at the same row as the matching L field.
    ''' </summary>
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
    ''' Sixteen rows by two columns, rows 0 through 15. Column 0 comes from the L getters and column
    ''' 1 from the CF getters. A row is complete only after both of its getters have run live,
    ''' because cached gets never write to the array.
    ''' </summary>
    Private LambdaValCoeff(15, 1) As Double
    ''' <summary>
    ''' Starts with 66 rows, indexes 0 through 65. PDLST replaces it with an array sized from the
    ''' wavelength range, and PDSXXX fills one row per index as wavelength and value.
    ''' </summary>
    Private LambdaCoeffsPD(65, 1) As Integer
    Private _sthfw As Double = 0.0
    Private _wtfit As Integer = 0
    Private _mtfit As Integer = 0
    Private _selectedgain As Integer = 0


#End Region

    ''' <summary>
    ''' Sends one command and returns whatever reply has arrived 50 ms later, all while holding
    ''' SerialComLock. If the first reply is empty or whitespace, it purges both queues, shows a
    ''' message and sends the command once more. Its result then feeds the fixed Substring slices
    ''' used by the getters.
    ''' </summary>
    Public Function AccessBlockCOM(ByVal Command As String, ByVal Spaces As Integer) As String

        ' Only SynchronizationLockException is caught here. Any other exception, whether from the
        ' D2XX calls or from MessageBox, passes to the caller after the lock is released.
        Try
            ' Enter the critical section of code
            Monitor.Enter(SerialComLock)

            ' The Finally is entered only after Monitor.Enter has returned. The lock is therefore
            ' released exactly once, on both the Return path and the exception path.
            Try
                Dim bytesWritten As Integer = 0
                Dim myreadstring As String = ""
                Dim txbytes As Integer = 0, rxbytes As Integer = 0, eventstatus As Integer = 0

                ' Bytes left over from an earlier reply are dropped before the command is sent.
                D2XX_Unit_NET.FT_Purge(COMHDL, FT_PURGE_RX)
                ' The status of each call goes into FT_Status, and each call overwrites the
                ' previous one. The whole command string is written in one call.
                FT_Status = D2XX_Unit_NET.FT_Write_String(COMHDL, Command, Command.Length, bytesWritten)
                ' The pause gives the device time to answer before the queue is sampled. Bytes
                ' that arrive after this point are not read here, and the RX purge at the start of
                ' the next exchange discards them.
                Thread.Sleep(50)
                myreadstring = Space(Spaces)
                ' FT_GetQueueStatus reports how many bytes are waiting to be read. That count goes
                ' into txbytes, and the buffer is sized to it so the read takes exactly what has
                ' arrived. A count of zero gives an empty buffer, which sends control into the
                ' retry branch below.
                FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(COMHDL, txbytes)
                myreadstring = Space(txbytes)
                FT_Status = D2XX_Unit_NET.FT_Read_String(COMHDL, myreadstring, txbytes, rxbytes)

                ' Retry path. The message box is modal and is shown while the lock is still held,
                ' so other threads using this instance wait until it is closed. The second reply
                ' is returned as it is, so it can still be empty.
                If String.IsNullOrWhiteSpace(myreadstring) Then
                    D2XX_Unit_NET.FT_Purge(COMHDL, FT_PURGE_RX)
                    D2XX_Unit_NET.FT_Purge(COMHDL, FT_PURGE_TX)

                    MessageBox.Show("ERROR ACCESS BLOCK EEPROM")
                    ''sending again the same command

                    FT_Status = D2XX_Unit_NET.FT_Write_String(COMHDL, Command, Command.Length, bytesWritten)
                    Thread.Sleep(50)
                    myreadstring = Space(Spaces)
                    FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(COMHDL, txbytes)
                    myreadstring = Space(txbytes)
                    FT_Status = D2XX_Unit_NET.FT_Read_String(COMHDL, myreadstring, txbytes, rxbytes)

                End If

                ' The Return runs inside the Try, and the Finally below still runs before control
                ' leaves the function.
                Return myreadstring
                ' Exit the critical section of code
            Finally

                Monitor.Exit(SerialComLock)

            End Try
        Catch syncLockEx As SynchronizationLockException

            ' Display exception information
            Console.WriteLine("A SynchronizationLockException occurred. Message:")
            ' After this handler the function ends without a Return, so the caller receives
            ' Nothing.
            Console.WriteLine(syncLockEx.Message)

        End Try

    End Function

    ''' <summary>
    ''' Returns the eight characters starting at index 2 of the reply, so a reply must have at least
    ''' 10 characters. The cached path returns that slice, or an empty string after a failed read.
    ''' </summary>
    Public ReadOnly Property HEADN() As String
        Get
            If Not _eepromread Then
                _headn = AccessBlockCOM("*HEADN:", 7)
                If String.IsNullOrEmpty(_headn) Then
                    ' An empty reply, or Nothing, returns an empty string after the message. A
                    ' reply that is too short makes the Substring below throw to the caller.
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
    ''' Takes the two characters at index 3 of the reply and converts them with Convert.ToInt16. For
    ''' example, the slice "07" gives 7. The reply must have at least 5 characters.
    ''' </summary>
    Public ReadOnly Property EPROM() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*EPROM:", 7)
                If String.IsNullOrEmpty(temputfstring) Then
                    MessageBox.Show("ERROR EPROM", "ERROR", MessageBoxButtons.OK)
                End If
                temputfstring = temputfstring.Substring(3, 2)
                _eprom = Convert.ToInt16(temputfstring)
                Return _eprom
            Else
                Return _eprom

            End If
        End Get
    End Property

    ''' <summary>
    ''' The reply must have at least 8 characters for the six-character slice taken below.
    ''' </summary>
    Public ReadOnly Property SERNU() As String
        Get
            If Not _eepromread Then
                _sernu = AccessBlockCOM("*SERNU:", 7)
                If String.IsNullOrEmpty(_sernu) Then
                    MessageBox.Show("ERROR SERNU", "ERROR", MessageBoxButtons.OK)
                    _sernu = String.Empty
                    Return _sernu
                End If
                ' _sernu keeps the six characters from index 2, so cached gets return the same
                ' text.
                _sernu = _sernu.Substring(2, 6)
                Return _sernu
            Else
                Return _sernu
            End If
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other numeric getters, an empty reply returns the previous _kefun unchanged,
    ''' which is 0 before any successful read. Otherwise the two characters at index 2 are converted
    ''' with Convert.ToInt16.
    ''' </summary>
    Public ReadOnly Property KEFUN() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*KEFUN:", 7)
                If String.IsNullOrEmpty(temputfstring) Then
                    MessageBox.Show("ERROR KEFUN", "ERROR", MessageBoxButtons.OK)
                    Return _kefun
                End If
                temputfstring = temputfstring.Substring(2, 2)
                _kefun = Convert.ToInt16(temputfstring)
                Return _kefun
            Else
                Return _kefun
            End If
        End Get
    End Property

    ''' <summary>
    ''' The reply must have at least 3 characters, since one character is read at index 2.
    ''' </summary>
    Public ReadOnly Property TERMI() As String
        Get
            If Not _eepromread Then
                _termi = AccessBlockCOM("*TERMI:", 7)
                If String.IsNullOrEmpty(_termi) Then
                    MessageBox.Show("ERROR TERMI", "ERROR", MessageBoxButtons.OK)
                    _termi = String.Empty
                    Return _termi
                End If
                ' _termi keeps only the single character at index 2, which is returned, cached
                ' or not.
                _termi = _termi.Substring(2, 1)
                Return _termi
            Else
                Return _termi
            End If
        End Get
    End Property

    ''' <summary>
    ''' Drops the first three characters of the reply and builds a date-like text from the next six.
    ''' For example, remaining characters "abcdef" become "ab/cd/20ef", with the "20" always
    ''' inserted. The reply must have at least 9 characters, and the cached value is the reformatted
    ''' text.
    ''' </summary>
    Public ReadOnly Property CALDU() As String
        Get
            If Not _eepromread Then
                _caldu = AccessBlockCOM("*CALDU:", 7)
                If String.IsNullOrEmpty(_caldu) Then
                    MessageBox.Show("ERROR CALDU", "ERROR", MessageBoxButtons.OK)
                End If
                ' The slice keeps everything from index 3 to the end. Any characters after the
                ' sixth are then dropped by the line below.
                _caldu = _caldu.Substring(3, _caldu.Length - 3)
                _caldu = _caldu(0) & _caldu(1) & "/" & _caldu(2) & _caldu(3) & "/20" & _caldu(4) & _caldu(5)

                Return _caldu
            Else
                Return _caldu
            End If
        End Get
    End Property

    ''' <summary>
    ''' Keeps everything between the first two characters and the last one. For example, a
    ''' 10-character reply gives the 7 characters at indexes 2 through 8. The text is parsed with
    ''' the invariant culture, so '.' is the decimal point whatever the machine's locale.
    ''' </summary>
    Public ReadOnly Property WSENS() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*WSENS:", 7)
                If String.IsNullOrEmpty(temputfstring) Then
                    MessageBox.Show("ERROR WSENS", "ERROR", MessageBoxButtons.OK)
                End If
                ' Length minus 3 is the count left after dropping two leading characters and one
                ' trailing character. A reply shorter than 3 characters makes the count negative,
                ' and Substring throws ArgumentOutOfRangeException.
                temputfstring = temputfstring.Substring(2, temputfstring.Length - 3)
                _wsens = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _wsens
            Else
                Return _wsens
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same slicing and invariant-culture parsing as WSENS: characters from index 2 up to, but not
    ''' including, the last one.
    ''' </summary>
    Public ReadOnly Property PMSEW() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*PMSEW:", 7)
                If String.IsNullOrEmpty(temputfstring) Then
                    MessageBox.Show("ERROR PMSEW", "ERROR", MessageBoxButtons.OK)
                End If
                temputfstring = temputfstring.Substring(2, temputfstring.Length - 3)
                _pmsew = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _pmsew
            Else
                Return _pmsew
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same slicing and parsing as WSENS.
    ''' </summary>
    Public ReadOnly Property FSSCH() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*FSSCH:", 7)
                If String.IsNullOrEmpty(temputfstring) Then
                    MessageBox.Show("ERROR FSSCH", "ERROR", MessageBoxButtons.OK)
                End If
                temputfstring = temputfstring.Substring(2, temputfstring.Length - 3)
                _fssch = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _fssch
            Else
                Return _fssch
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same slicing and parsing as WSENS, without the message for an empty reply.
    ''' </summary>
    Public ReadOnly Property KDERP() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*KDERP:", 7)
                temputfstring = temputfstring.Substring(2, temputfstring.Length - 3)
                _kderp = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _kderp
            Else
                Return _kderp
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same slicing and parsing as WSENS, without the message for an empty reply.
    ''' </summary>
    Public ReadOnly Property HRAPP() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*HRAPP:", 7)
                temputfstring = temputfstring.Substring(2, temputfstring.Length - 3)
                _hrapp = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _hrapp
            Else
                Return _hrapp
            End If
        End Get
    End Property

    ''' <summary>
    ''' Takes a fixed seven characters from index 2 instead of cutting to the last character. The
    ''' reply needs at least 9 characters, and anything after index 8 is ignored.
    ''' </summary>
    Public ReadOnly Property STHFW() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*STHFW:", 7)
                temputfstring = temputfstring.Substring(2, 7)
                _sthfw = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _sthfw
            Else
                Return _sthfw
            End If
        End Get
    End Property

    ''' <summary>
    ''' Two characters from index 2 are parsed as a Double and then converted with CInt, which
    ''' rounds to the nearest whole number, halves to even. For example, " 7" parses to 7.0 and
    ''' gives 7.
    ''' </summary>
    Public ReadOnly Property HOFTF() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*HOFTF:", 7)
                temputfstring = temputfstring.Substring(2, 2)
                _hoftf = CInt(Double.Parse(temputfstring, CultureInfo.InvariantCulture))
                Return _hoftf
            Else
                Return _hoftf
            End If
        End Get
    End Property

    ''' <summary>
    ''' Six characters from index 2, parsed with the invariant culture. The reply must have at least
    ''' 8 characters.
    ''' </summary>
    Public ReadOnly Property ENOMJ() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*ENOMJ:", 7)
                temputfstring = temputfstring.Substring(2, 6)
                _enomj = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _enomj
            Else
                Return _enomj
            End If
        End Get
    End Property

    ''' <summary>
    ''' Nine characters from index 2, so the reply must have at least 11 characters.
    ''' </summary>
    Public ReadOnly Property JSENS() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*JSENS:", 7)
                temputfstring = temputfstring.Substring(2, 9)
                _jsens = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _jsens
            Else
                Return _jsens
            End If
        End Get
    End Property

    ''' <summary>
    ''' Seven characters from index 2, parsed with the invariant culture.
    ''' </summary>
    Public ReadOnly Property EMSEJ() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*EMSEJ:", 7)
                temputfstring = temputfstring.Substring(2, 7)
                _emsej = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _emsej
            Else
                Return _emsej
            End If
        End Get
    End Property

    ''' <summary>
    ''' Seven characters from index 2, parsed with the invariant culture.
    ''' </summary>
    Public ReadOnly Property FSADJ() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*FSADJ:", 7)
                temputfstring = temputfstring.Substring(2, 7)
                _fsadj = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _fsadj
            Else
                Return _fsadj
            End If
        End Get
    End Property

    ''' <summary>
    ''' Seven characters from index 2, parsed with the invariant culture.
    ''' </summary>
    Public ReadOnly Property FSSCJ() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*FSSCJ:", 7)
                temputfstring = temputfstring.Substring(2, 7)
                _fsscj = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _fsscj
            Else
                Return _fsscj
            End If
        End Get
    End Property

    ''' <summary>
    ''' Eight characters from index 2, so the reply must have at least 10 characters.
    ''' </summary>
    Public ReadOnly Property KDERE() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*KDERE:", 8)
                temputfstring = temputfstring.Substring(2, 8)
                _kdere = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _kdere
            Else
                Return _kdere
            End If
        End Get
    End Property

    ''' <summary>
    ''' Seven characters from index 2, parsed with the invariant culture.
    ''' </summary>
    Public ReadOnly Property HRAPE() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*HRAPE:", 8)
                temputfstring = temputfstring.Substring(2, 7)
                _hrape = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _hrape
            Else
                Return _hrape
            End If
        End Get
    End Property

    ''' <summary>
    ''' Eight characters from index 2, parsed with the invariant culture.
    ''' </summary>
    Public ReadOnly Property STHEJ() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*STHEJ:", 7)
                temputfstring = temputfstring.Substring(2, 8)
                _sthej = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _sthej
            Else
                Return _sthej
            End If
        End Get
    End Property

    ''' <summary>
    ''' Unlike HOFTF, the two characters go straight to Convert.ToInt16. Text that is valid for a
    ''' Double but not for an integer, such as "7.", throws FormatException here.
    ''' </summary>
    Public ReadOnly Property HOFTE() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*HOFTE:", 7)
                temputfstring = temputfstring.Substring(2, 2)
                _hofte = Convert.ToInt16(temputfstring)
                Return _hofte
            Else
                Return _hofte
            End If
        End Get
    End Property

    ''' <summary>
    ''' Two characters from index 2, converted with Convert.ToInt16.
    ''' </summary>
    Public ReadOnly Property WTFIT() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*WTFIT:", 7)

                temputfstring = temputfstring.Substring(2, 2)
                _wtfit = Convert.ToInt16(temputfstring)
                Return _wtfit
            Else
                Return _wtfit
            End If
        End Get
    End Property

    ''' <summary>
    ''' Two characters from index 3, one position later than WTFIT, converted with Convert.ToInt16.
    ''' </summary>
    Public ReadOnly Property MTFIT() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*MTFIT:", 7)

                temputfstring = temputfstring.Substring(3, 2)
                _mtfit = Convert.ToInt16(temputfstring)
                Return _mtfit
            Else
                Return _mtfit

            End If
        End Get
    End Property

    ''' <summary>
    ''' Nine characters from index 2, so the reply must have at least 11 characters.
    ''' </summary>
    Public ReadOnly Property COTEA() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*COTEA:", 7)
                temputfstring = temputfstring.Substring(2, 9)
                _cotea = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _cotea
            Else
                Return _cotea
            End If
        End Get
    End Property

    ''' <summary>
    ''' Eight characters from index 2, parsed with the invariant culture.
    ''' </summary>
    Public ReadOnly Property COTEB() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*COTEB:", 7)
                temputfstring = temputfstring.Substring(2, 8)
                _coteb = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _coteb
            Else
                Return _coteb
            End If
        End Get
    End Property

    ''' <summary>
    ''' Seven characters from index 2, parsed with the invariant culture.
    ''' </summary>
    Public ReadOnly Property PNOMW() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*PNOMW:", 7)
                temputfstring = temputfstring.Substring(2, 7)
                _pnomw = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _pnomw
            Else
                Return _pnomw
            End If
        End Get
    End Property

    ''' <summary>
    ''' Seven characters from index 2, parsed with the invariant culture.
    ''' </summary>
    Public ReadOnly Property FSADC() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*FSADC:", 7)
                temputfstring = temputfstring.Substring(2, 7)
                _fsadc = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                Return _fsadc
            Else
                Return _fsadc
            End If
        End Get
    End Property

    ''' <summary>
    ''' One character at index 2 goes through Convert.ToUInt16, so a digit gives a value from 0 to
    ''' 9.
    ''' </summary>
    Public ReadOnly Property VISCA() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*VISCA:", 7)
                temputfstring = temputfstring.Substring(2, 1)
                _visca = Convert.ToUInt16(temputfstring)
                Return _visca
            Else
                Return _visca
            End If
        End Get
    End Property

    ''' <summary>
    ''' Five characters from index 3 go through Convert.ToUInt16, which accepts 0 through 65535; a
    ''' negative value throws OverflowException. A live read also stores the value in LambdaValCoeff
    ''' row 0, column 0. The L getters that follow repeat this pattern for rows 1 through 15.
    ''' </summary>
    Public ReadOnly Property L200() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*L200:", 6)
                temputfstring = temputfstring.Substring(3, 5)
                _l200 = Convert.ToUInt16(temputfstring)
                LambdaValCoeff(0, 0) = _l200
                Return _l200
            Else
                Return _l200
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 1 of column 0.
    ''' </summary>
    Public ReadOnly Property L266() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*L266:", 6)
                temputfstring = temputfstring.Substring(3, 5)
                _l266 = Convert.ToUInt16(temputfstring)
                LambdaValCoeff(1, 0) = _l266
                Return _l266
            Else
                Return _l266
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 2 of column 0.
    ''' </summary>
    Public ReadOnly Property L355() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*L355:", 6)
                temputfstring = temputfstring.Substring(3, 5)
                _l355 = Convert.ToUInt16(temputfstring)
                LambdaValCoeff(2, 0) = _l355
                Return _l355
            Else
                Return _l355
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 3 of column 0.
    ''' </summary>
    Public ReadOnly Property L532() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*L532:", 6)
                temputfstring = temputfstring.Substring(3, 5)
                _l532 = Convert.ToUInt16(temputfstring)
                LambdaValCoeff(3, 0) = _l532
                Return _l532
            Else
                Return _l532
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 4 of column 0.
    ''' </summary>
    Public ReadOnly Property L625() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*L625:", 6)
                temputfstring = temputfstring.Substring(3, 5)
                _l625 = Convert.ToUInt16(temputfstring)
                LambdaValCoeff(4, 0) = _l625
                Return _l625
            Else
                Return _l625
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 5 of column 0.
    ''' </summary>
    Public ReadOnly Property L700() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*L700:", 6)
                temputfstring = temputfstring.Substring(3, 5)
                _l700 = Convert.ToUInt16(temputfstring)
                LambdaValCoeff(5, 0) = _l700
                Return _l700
            Else
                Return _l700
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 6 of column 0.
    ''' </summary>
    Public ReadOnly Property L835() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*L835:", 6)
                temputfstring = temputfstring.Substring(3, 5)
                _l835 = Convert.ToUInt16(temputfstring)
                LambdaValCoeff(6, 0) = _l835
                Return _l835
            Else
                Return _l835
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 7 of column 0.
    ''' </summary>
    Public ReadOnly Property L925() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*L925:", 6)
                temputfstring = temputfstring.Substring(3, 5)
                _l925 = Convert.ToUInt16(temputfstring)
                LambdaValCoeff(7, 0) = _l925
                Return _l925
            Else
                Return _l925
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 8 of column 0. The command is one character longer than the earlier ones, but the slice
    ''' is still five characters from index 3.
    ''' </summary>
    Public ReadOnly Property L1064() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*L1064:", 7)
                temputfstring = temputfstring.Substring(3, 5)
                _l1064 = Convert.ToUInt16(temputfstring)
                LambdaValCoeff(8, 0) = _l1064
                Return _l1064
            Else
                Return _l1064
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 9 of column 0.
    ''' </summary>
    Public ReadOnly Property L1310() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*L1310:", 7)
                temputfstring = temputfstring.Substring(3, 5)
                _l1310 = Convert.ToUInt16(temputfstring)
                LambdaValCoeff(9, 0) = _l1310
                Return _l1310
            Else
                Return _l1310
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 10 of column 0.
    ''' </summary>
    Public ReadOnly Property L1480() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*L1480:", 7)
                temputfstring = temputfstring.Substring(3, 5)
                _l1480 = Convert.ToUInt16(temputfstring)
                LambdaValCoeff(10, 0) = _l1480
                Return _l1480
            Else
                Return _l1480
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 11 of column 0.
    ''' </summary>
    Public ReadOnly Property L1550() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*L1550:", 7)
                temputfstring = temputfstring.Substring(3, 5)
                _l1550 = Convert.ToUInt16(temputfstring)
                LambdaValCoeff(11, 0) = _l1550
                Return _l1550
            Else
                Return _l1550
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 12 of column 0.
    ''' </summary>
    Public ReadOnly Property L1625() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*L1625:", 7)
                temputfstring = temputfstring.Substring(3, 5)
                _l1625 = Convert.ToUInt16(temputfstring)
                LambdaValCoeff(12, 0) = _l1625
                Return _l1625
            Else
                Return _l1625
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 13 of column 0.
    ''' </summary>
    Public ReadOnly Property L2100() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*L2100:", 7)
                temputfstring = temputfstring.Substring(3, 5)
                _l2100 = Convert.ToUInt16(temputfstring)
                LambdaValCoeff(13, 0) = _l2100
                Return _l2100
            Else
                Return _l2100
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 14 of column 0.
    ''' </summary>
    Public ReadOnly Property L2940() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*L2940:", 7)
                temputfstring = temputfstring.Substring(3, 5)
                _l2940 = Convert.ToUInt16(temputfstring)
                LambdaValCoeff(14, 0) = _l2940
                Return _l2940
            Else
                Return _l2940
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 15 of column 0, the last row of LambdaValCoeff.
    ''' </summary>
    Public ReadOnly Property L10600() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*L10600:", 8)
                temputfstring = temputfstring.Substring(3, 5)
                _l10600 = Convert.ToUInt16(temputfstring)
                LambdaValCoeff(15, 0) = _l10600
                Return _l10600
            Else
                Return _l10600
            End If
        End Get
    End Property

    ''' <summary>
    ''' Six characters from index 3 are parsed with the invariant culture and stored in
    ''' LambdaValCoeff row 0, column 1, next to L200's value. The other CF getters repeat this for
    ''' rows 1 through 15.
    ''' </summary>
    Public ReadOnly Property CF200() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*CF200:", 7)
                temputfstring = temputfstring.Substring(3, 6)
                _cf200 = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                LambdaValCoeff(0, 1) = _cf200
                Return _cf200
            Else
                Return _cf200
            End If

        End Get
    End Property

    ''' <summary>
    ''' Row 1 of column 1.
    ''' </summary>
    Public ReadOnly Property CF266() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*CF266:", 7)
                temputfstring = temputfstring.Substring(3, 6)
                _cf266 = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                LambdaValCoeff(1, 1) = _cf266
                Return _cf266
            Else
                Return _cf266
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 2 of column 1.
    ''' </summary>
    Public ReadOnly Property CF355() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*CF355:", 7)
                temputfstring = temputfstring.Substring(3, 6)
                _cf355 = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                LambdaValCoeff(2, 1) = _cf355
                Return _cf355
            Else
                Return _cf355
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 3 of column 1.
    ''' </summary>
    Public ReadOnly Property CF532() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*CF532:", 7)
                temputfstring = temputfstring.Substring(3, 6)
                _cf532 = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                LambdaValCoeff(3, 1) = _cf532
                Return _cf532
            Else
                Return _cf532
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 4 of column 1.
    ''' </summary>
    Public ReadOnly Property CF625() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*CF625:", 7)
                temputfstring = temputfstring.Substring(3, 6)
                _cf625 = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                LambdaValCoeff(4, 1) = _cf625
                Return _cf625
            Else
                Return _cf625
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 5 of column 1.
    ''' </summary>
    Public ReadOnly Property CF700() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*CF700:", 7)
                temputfstring = temputfstring.Substring(3, 6)
                _cf700 = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                LambdaValCoeff(5, 1) = _cf700
                Return _cf700
            Else
                Return _cf700
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 6 of column 1.
    ''' </summary>
    Public ReadOnly Property CF835() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*CF835:", 7)
                temputfstring = temputfstring.Substring(3, 6)
                _cf835 = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                LambdaValCoeff(6, 1) = _cf835
                Return _cf835
            Else
                Return _cf835
            End If
        End Get
    End Property

    ''' <summary>
    ''' Row 7 of column 1.
    ''' </summary>
    Public ReadOnly Property CF925() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*CF925:", 7)
                temputfstring = temputfstring.Substring(3, 6)
                _cf925 = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                LambdaValCoeff(7, 1) = _cf925
                Return _cf925
            Else
                Return _cf925
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sends "*CFLYAG:" rather than a command built from the number in the property name, and fills
    ''' row 8, which is the row L1064 uses.
    ''' </summary>
    Public ReadOnly Property CF1064() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*CFLYAG:", 8)
                temputfstring = temputfstring.Substring(3, 6)
                _cf1064 = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                LambdaValCoeff(8, 1) = _cf1064
                Return _cf1064
            Else
                Return _cf1064
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sends "*CFIR1:" and fills row 9, which is the row L1310 uses.
    ''' </summary>
    Public ReadOnly Property CF1310() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*CFIR1:", 7)
                temputfstring = temputfstring.Substring(3, 6)
                _cf1310 = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                LambdaValCoeff(9, 1) = _cf1310
                Return _cf1310
            Else
                Return _cf1310
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sends "*CFIR2:" and fills row 10, which is the row L1480 uses.
    ''' </summary>
    Public ReadOnly Property CF1480() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*CFIR2:", 7)
                temputfstring = temputfstring.Substring(3, 6)
                _cf1480 = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                LambdaValCoeff(10, 1) = _cf1480
                Return _cf1480
            Else
                Return _cf1480
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sends "*CFIR3:" and fills row 11, which is the row L1550 uses.
    ''' </summary>
    Public ReadOnly Property CF1550() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*CFIR3:", 7)
                temputfstring = temputfstring.Substring(3, 6)
                _cf1550 = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                LambdaValCoeff(11, 1) = _cf1550
                Return _cf1550
            Else
                Return _cf1550
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sends "*CFIR4:" and fills row 12, which is the row L1625 uses.
    ''' </summary>
    Public ReadOnly Property CF1625() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*CFIR4:", 7)
                temputfstring = temputfstring.Substring(3, 6)
                _cf1625 = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                LambdaValCoeff(12, 1) = _cf1625
                Return _cf1625
            Else
                Return _cf1625
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sends "*CFHLY:" and fills row 13, which is the row L2100 uses.
    ''' </summary>
    Public ReadOnly Property CF2100() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*CFHLY:", 7)
                temputfstring = temputfstring.Substring(3, 6)
                _cf2100 = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                LambdaValCoeff(13, 1) = _cf2100
                Return _cf2100
            Else
                Return _cf2100
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sends "*CFERY:" and fills row 14, which is the row L2940 uses.
    ''' </summary>
    Public ReadOnly Property CF2940() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*CFERY:", 7)
                temputfstring = temputfstring.Substring(3, 6)
                _cf2940 = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                LambdaValCoeff(14, 1) = _cf2940
                Return _cf2940
            Else
                Return _cf2940
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sends "*CFLCO2:" and fills row 15, the last row, which is the row L10600 uses.
    ''' </summary>
    Public ReadOnly Property CF10600() As Double
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*CFLCO2:", 8)
                temputfstring = temputfstring.Substring(3, 6)
                _cf10600 = Double.Parse(temputfstring, CultureInfo.InvariantCulture)
                LambdaValCoeff(15, 1) = _cf10600
                Return _cf10600
            Else
                Return _cf10600
            End If
        End Get
    End Property

    ''' <summary>
    ''' Five characters from index 3, converted with Convert.ToInt16. The result becomes the
    ''' starting wavelength that PDLST uses for the row count and PDSXXX uses for column 0.
    ''' </summary>
    Public ReadOnly Property PDLIN() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*PDLIN:", 7)
                temputfstring = temputfstring.Substring(3, 5)
                _pdlin = Convert.ToInt16(temputfstring)
                Return _pdlin
            Else
                Return _pdlin
            End If
        End Get
    End Property

    ''' <summary>
    ''' Five characters from index 3. The result is the upper end of the range that PDLST divides by
    ''' the step.
    ''' </summary>
    Public ReadOnly Property PDLFI() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*PDLFI:", 7)
                temputfstring = temputfstring.Substring(3, 5)
                _pdlfi = Convert.ToInt16(temputfstring)
                Return _pdlfi
            Else
                Return _pdlfi
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reads the step and resizes LambdaCoeffsPD from the current _pdlin and _pdlfi. Reading it
    ''' before PDLIN and PDLFI sizes the array from their zero values, so the step must be read
    ''' after them.
    ''' </summary>
    Public ReadOnly Property PDLST() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                Dim numberofpdlambdacoeff As Integer
                temputfstring = AccessBlockCOM("*PDLST:", 7)
                temputfstring = temputfstring.Substring(3, 5)
                _pdlst = Convert.ToInt16(temputfstring)
                ' The / operator divides as Double, and CInt rounds the result. For example, PDLIN
                ' 400, PDLFI 1100 and step 10 give 700 / 10 = 70, so the array gets rows 0 through
                ' 70. A step of 0 yields an infinite or NaN result, and CInt throws
                ' OverflowException.
                numberofpdlambdacoeff = CInt((_pdlfi - _pdlin) / _pdlst)
                ' ReDim without Preserve creates a new zero-filled array and drops every row
                ' PDSXXX has already written. It must therefore run before the PDS reads.
                ReDim LambdaCoeffsPD(numberofpdlambdacoeff, 1)
                Return _pdlst
            Else
                Return _pdlst
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reads one stored sample by index and records it in LambdaCoeffsPD as a wavelength and value
    ''' pair. The index must be within the bounds set by PDLST, or the array writes throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public ReadOnly Property PDSXXX(ByVal index As Integer) As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                Dim tempreq As String
                ' The "#000" format pads to at least three digits. For example, index 5 gives
                ' "*PDS005:" and index 42 gives "*PDS042:"; an index of 1000 or more is written in
                ' full.
                tempreq = "*PDS" & index.ToString("#000") & ":"
                temputfstring = AccessBlockCOM(tempreq, 7)
                ' The value is the five characters from index 7, so the reply must have at least
                ' 12 characters. It is converted with Convert.ToInt32.
                temputfstring = temputfstring.Substring(7, 5)
                _pdsxxx = Convert.ToInt32(temputfstring)
                ' The wavelength is derived, not read. For example, PDLIN 400 and step 10 give 400
                ' + 10 * 5 = 450 for index 5.
                LambdaCoeffsPD(index, 0) = _pdlin + (_pdlst * index)
                LambdaCoeffsPD(index, 1) = _pdsxxx
                ' _pdsxxx holds only the last index read. With EEPROMRead True, each index
                ' returns its own value from LambdaCoeffsPD.
                Return _pdsxxx
            Else
                ' The cached path reads the array instead of a field, so it returns 0 for any
                ' index never read live since the last PDLST resize.
                Return LambdaCoeffsPD(index, 1)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sends "*X1D:" and converts the single character at index 1 of the reply. The cached path
    ''' returns the last gain read.
    ''' </summary>
    Public ReadOnly Property PLUS2_Set_Gain() As Integer
        Get
            If Not _eepromread Then
                Dim temputfstring As String
                temputfstring = AccessBlockCOM("*X1D:", 1)
                temputfstring = temputfstring.Substring(1, 1)
                _selectedgain = Convert.ToInt16(temputfstring)
                Return _selectedgain
            Else
                Return _selectedgain

            End If

        End Get
    End Property

    ''' <summary>
    ''' Returns the live array, not a copy, so a caller's writes change the values this class holds.
    ''' </summary>
    Public ReadOnly Property LambdaCoefficients() As Double(,)
        Get
            Return (Me.LambdaValCoeff)
        End Get
    End Property

    ''' <summary>
    ''' Returns the current array reference. A later live PDLST replaces that reference, so an array
    ''' obtained earlier does not see rows filled after the resize.
    ''' </summary>
    Public ReadOnly Property LambdaCoefficientsPD() As Integer(,)
        Get
            Return (Me.LambdaCoeffsPD)
        End Get
    End Property


    ''' <summary>
    ''' Every exchange uses the handle stored here. It has to be ready for the D2XX purge, write and
    ''' read calls before any getter runs live.
    ''' </summary>
    Public Sub New(ByVal com_handle As Integer)

        Me.COMHDL = com_handle
    End Sub

End Class
