''' <summary>
''' Reads identification and calibration values from a head over a serial handle, one text command
''' per value, and keeps each parsed result in a private field. Each device-backed property follows
''' the same path: while EEPROMRead is False it sends a command such as "*SN:" through
''' AccessBlockCOM, cuts a fixed slice out of the reply and converts it; once a caller sets
''' EEPROMRead to True, the same property returns the stored value without touching the port. The L
''' and CF getters also write the two columns of LambdaValCoeff, and PDLIN, PDLFI, PDLST and the
''' indexed default property together size and fill LambdaCoeffsPD, so those have to be read in that
''' order before the arrays returned by LambdaCoefficients and LambdaCoefficientsPD are complete.
''' AccessBlockCOM holds a per-instance lock for each exchange, so getters called from several
''' threads on one instance take turns on the port.
''' </summary>
Public Class PcPlugV3EEPROM
    ''' <summary>
    ''' Handle passed unchanged to every purge, write, queue-status and read call; it is set only by
    ''' the constructor and is neither reopened nor closed in this class.
    ''' </summary>
    Private COMHDL As Integer = 0 ' Com PORT NUMBER
    ''' <summary>
    ''' Lock object owned by this instance; it orders exchanges made through this object only, so
    ''' another instance given the same handle is not held back by it.
    ''' </summary>
    Private SerialComLock As New Object

    ''' <summary>
    ''' Selects between querying the device (False) and returning the cached fields (True); the
    ''' cached fields start at zero or an empty string, so reading with True before any query gives
    ''' those initial values for most properties.
    ''' </summary>
    Private _eepromread As Boolean = False

    ''' <summary>
    ''' Only stores the handle; nothing is sent to the head until a property getter or
    ''' AccessBlockCOM itself is called.
    ''' </summary>
    Public Sub New(ByVal com_handle As Integer)
        COMHDL = com_handle
    End Sub

    ''' <summary>
    ''' Sends one command to the head and returns the reply bytes queued in the receive buffer
    ''' shortly afterwards. Every device query in this class goes through here. It waits for
    ''' SerialComLock so that two callers do not interleave their commands and replies on the
    ''' same handle.
    ''' </summary>
    Public Function AccessBlockCOM(ByVal Command As String, ByVal Spaces As Integer) As String

        Try
            ' Entering the lock before the inner Try means the Finally that releases it runs only
            ' once the lock is actually held.
            Threading.Monitor.Enter(SerialComLock)

            Try

                Dim bytesWritten As Integer = 0
                Dim read As String = ""
                Dim queuestatus As Integer = 0
                Dim bytesread As Integer = 0
                Dim intentos As Integer = 0

                ' Bytes left over from an earlier reply are dropped before the command is sent.
                FT_Purge(COMHDL, FT_PURGE_RX)
                ' Command.Length is passed as the byte count, which matches the byte length for
                ' the single-byte characters that make up every command sent by this class.
                FT_Status = FT_Write_String(COMHDL, Command, Command.Length, bytesWritten)


                ' The head has 50 ms to answer. Only the bytes queued at that moment are read, and
                ' the buffer is sized from FT_GetQueueStatus. Bytes that arrive later stay in the
                ' receive buffer until the next command purges them.
                Threading.Thread.Sleep(50)
                'Espera de 50ms para que se actualice el buffer de entrada//
                'La respuesta es mayor, por si el informe contiene mucho texto.//
                read = Space(Spaces)

                ''''Verifica el queue status (bytes en el buffer de entrada)//
                FT_Status = FT_GetQueueStatus(COMHDL, queuestatus)
                'Esto verifica el numero de bytes disponibles al leer del puerto com//
                read = Space(queuestatus)
                'verifica el numero de caracteres leidos y lso almacena en la variable//
                FT_Status = FT_Read_String(COMHDL, read, queuestatus, bytesread)


                ' With nothing queued the buffer is the empty string from Space(0), so a silent
                ' head lands here as well as one that answers only with spaces; this branch makes
                ' exactly one more attempt.
                If String.IsNullOrWhiteSpace(read) Then
                    ' Both directions are cleared so neither leftover reply bytes nor unsent
                    ' command bytes mix with the second attempt.
                    FT_Purge(COMHDL, FT_PURGE_RX)
                    FT_Purge(COMHDL, FT_PURGE_TX)
                    ' The message box is modal and is shown while SerialComLock is still held, so
                    ' any other thread calling AccessBlockCOM on this instance waits until the
                    ' user closes it; the retry is sent only after that.
                    MessageBox.Show("ERROR ACCESS BLOCK EEPROM")


                    ' The second attempt repeats the first one step for step; whatever it reads,
                    ' even another blank string, is returned without a further check or message.
                    FT_Status = FT_Write_String(COMHDL, Command, Command.Length, bytesWritten)


                    Threading.Thread.Sleep(50)
                    'Espera de 50ms para que se actualice el buffer de entrada//
                    'La respuesta es mayor, por si el informe contiene mucho texto.//
                    read = Space(Spaces)

                    ''''Verifica el queue status (bytes en el buffer de entrada)//
                    FT_Status = FT_GetQueueStatus(COMHDL, queuestatus)
                    'Esto verifica el numero de bytes disponibles al leer del puerto com//
                    read = Space(queuestatus)
                    'verifica el numero de caracteres leidos y lso almacena en la variable//
                    FT_Status = FT_Read_String(COMHDL, read, queuestatus, bytesread)

                End If


                ' The returned text holds only what was queued after the wait, so its length
                ' follows the head's timing; the property getters then cut fixed slices from it by
                ' offset.
                Return read

            Finally
                ' Releasing in Finally frees the lock even when a purge, write, read or the
                ' message box throws, so a single failure does not leave later callers blocked.
                Threading.Monitor.Exit(SerialComLock)
            End Try
        Catch ex As Threading.SynchronizationLockException
            ' Only a SynchronizationLockException is caught here; the function then reaches its
            ' end without a Return, so the caller receives Nothing. Other exceptions leave the
            ' function after the lock has been released.
            Console.WriteLine("A SynchronizationLockException occurred. Message:")
            Console.WriteLine(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Switch read by every device-backed getter. While it is False, every access sends a new
    ''' command, so reading one property twice costs two round trips of at least 50 ms each; set it
    ''' to True after a full read pass to serve later accesses from memory, and back to False to
    ''' query the head again.
    ''' </summary>
    Public Property EEPROMRead() As Boolean
        Get

            Return _eepromread
        End Get
        Set(ByVal value As Boolean)
            _eepromread = value

        End Set
    End Property

#Region "PcPlugV3 Variable variables"
    ''' <summary>
    ''' Unlike the other string properties, SN keeps the whole reply in _sn and cuts the six
    ''' characters at offsets 2 to 7 on every access, cached or not; a reply "0123456789" yields
    ''' "234567". The cut needs a reply of at least eight characters.
    ''' </summary>
    Public ReadOnly Property SN() As String
        Get
            If Not _eepromread Then
                _sn = AccessBlockCOM("*SN:", 4)
                Return _sn.Substring(2, 6)
            Else
                Return _sn.Substring(2, 6)
            End If

        End Get

    End Property
    ''' <summary>
    ''' Holds the raw reply of "*SN:", not the six-character result.
    ''' </summary>
    Private _sn As String = String.Empty

    ''' <summary>
    ''' On a non-empty reply, characters 2 to 9 are cut and stored, so the cached branch returns the
    ''' already-cut text rather than re-cutting it.
    ''' </summary>
    Public ReadOnly Property HEADN() As String
        Get
            If Not _eepromread Then
                _headn = AccessBlockCOM("*HEADN:", 7)
                ' An empty reply returns an empty string after the message.
                If String.IsNullOrEmpty(_headn) Then
                    MessageBox.Show("ERROR HEADN", "ERROR", MessageBoxButtons.OK)
                    _headn = String.Empty
                    Return _headn
                End If
                ' The eight-character cut needs at least ten characters in the reply;
                ' IsNullOrEmpty above lets a reply made only of spaces through to this line.
                _headn = _headn.Substring(2, 8)
                Return _headn
            Else
                Return _headn
            End If
        End Get

    End Property
    Private _headn As String = String.Empty

    ''' <summary>
    ''' Takes the two characters at offsets 3 and 4 and converts them with Convert.ToInt16, so a
    ''' reply "abc07" gives 7; non-numeric text in that slice makes the conversion throw.
    ''' </summary>
    Public ReadOnly Property EPROM() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*EPROM:", 7)
                If String.IsNullOrEmpty(datos) Then MessageBox.Show("ERROR EPROM", "ERROR", MessageBoxButtons.OK)
                datos = datos.Substring(3, 2)
                _eprom = Convert.ToInt16(datos)
                Return _eprom
            Else
                Return _eprom
            End If

        End Get
    End Property
    Private _eprom As Integer = 0
    ''' <summary>
    ''' Same pattern as HEADN but with six characters at offsets 2 to 7; an empty reply leaves
    ''' _sernu empty after the message.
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
                _sernu = _sernu.Substring(2, 6)
                Return _sernu
            Else
                ' _sernu keeps the six characters cut out by the fresh read.
                Return _sernu
            End If

        End Get
    End Property
    Private _sernu As String = String.Empty

    ''' <summary>
    ''' On an empty reply this getter returns the previous _kefun, which is 0 until a read succeeds,
    ''' instead of an empty value; otherwise the two characters at offsets 2 and 3 become an Int16,
    ''' so "ab12" gives 12.
    ''' </summary>
    Public ReadOnly Property KEFUN() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*KEFUN:", 7)
                If String.IsNullOrEmpty(datos) Then
                    MessageBox.Show("ERROR KEFUN", "ERROR", MessageBoxButtons.OK)
                    Return _kefun
                End If
                datos = datos.Substring(2, 2)
                _kefun = Convert.ToInt16(datos)
                Return _kefun
            Else
                Return _kefun
            End If

        End Get
    End Property
    Private _kefun As Integer = 0


    ''' <summary>
    ''' Keeps only the single character at offset 2, so a reply needs at least three characters.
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
                _termi = _termi.Substring(2, 1)
                Return _termi
            Else
                ' _termi keeps the single character cut out by the fresh read.
                Return _termi
            End If
        End Get

    End Property
    Private _termi As String = String.Empty

    ''' <summary>
    ''' Takes six characters at offsets 3 to 8 and rewrites them as a slash-separated string with
    ''' "20" inserted before the last two.
    ''' </summary>
    Public ReadOnly Property CALDU() As String
        Get
            If Not _eepromread Then
                _caldu = AccessBlockCOM("*CALDU:", 7)
                If String.IsNullOrEmpty(_caldu) Then MessageBox.Show("ERROR CALDU", "ERROR", MessageBoxButtons.OK)
                _caldu = _caldu.Substring(3, 6)
                ' Characters are picked by position: a slice "123456" becomes "12/34/2056". The
                ' cached field stores this formatted text, not the raw six characters.
                _caldu = _caldu(0) & _caldu(1) & "/" & _caldu(2) & _caldu(3) & "/20" & _caldu(4) & _caldu(5)
                Return _caldu
            Else
                Return _caldu
            End If
        End Get

    End Property
    Private _caldu As String = String.Empty

    ''' <summary>
    ''' InvariantCulture makes the parse expect a period as decimal separator whatever the machine's
    ''' locale; the eight characters at offsets 2 to 9, for example "12.34567", give 12.34567.
    ''' </summary>
    Public ReadOnly Property WSENS() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*WSENS:", 7)
                If String.IsNullOrEmpty(datos) Then MessageBox.Show("ERROR WSENS", "ERROR", MessageBoxButtons.OK)
                datos = datos.Substring(2, 8)
                _wsens = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _wsens
            Else
                Return _wsens
            End If

        End Get
    End Property
    Private _wsens As Double = 0

    ''' <summary>
    ''' Seven characters at offsets 2 to 8, parsed the same way as WSENS; the numeric getters below
    ''' differ from each other only in command, slice offset, slice length and target type.
    ''' </summary>
    Public ReadOnly Property PMSEW() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*PMSEW:", 7)
                If String.IsNullOrEmpty(datos) Then MessageBox.Show("ERROR PMSEW", "ERROR", MessageBoxButtons.OK)
                datos = datos.Substring(2, 7)
                _pmsew = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _pmsew
            Else
                Return _pmsew
            End If

        End Get
    End Property
    Private _pmsew As Double = 0

    Public ReadOnly Property FSSCH() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*FSSCH:", 7)
                If String.IsNullOrEmpty(datos) Then MessageBox.Show("ERROR FSSCH", "ERROR", MessageBoxButtons.OK)
                datos = datos.Substring(2, 7)
                _fssch = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _fssch
            Else
                Return _fssch
            End If
        End Get
    End Property
    Private _fssch As Double = 0

    ''' <summary>
    ''' Seven characters from offset 2 means a reply shorter than nine characters makes Substring
    ''' throw ArgumentOutOfRangeException before the parse is reached.
    ''' </summary>
    Public ReadOnly Property KDERP() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*KDERP:", 7)
                datos = datos.Substring(2, 7)
                _kderp = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _kderp
            Else
                Return _kderp
            End If
        End Get
    End Property
    Private _kderp As Double = 0

    Public ReadOnly Property HRAPP() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*HRAPP:", 7)
                datos = datos.Substring(2, 7)
                _hrapp = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _hrapp
            Else
                Return _hrapp
            End If
        End Get
    End Property
    Private _hrapp As Double = 0

    Public ReadOnly Property STHFW() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*STHFW:", 7)
                datos = datos.Substring(2, 7)
                _sthfw = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _sthfw
            Else
                Return _sthfw
            End If
        End Get
    End Property
    Private _sthfw As Double = 0

    ''' <summary>
    ''' The two characters at offsets 2 and 3 go through Double.Parse and then CInt, which rounds to
    ''' the nearest integer with ties going to the even value; "07" gives 7.
    ''' </summary>
    Public ReadOnly Property HOFTF() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*HOFTF:", 7)
                datos = datos.Substring(2, 2)
                _hoftf = CInt(Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture))
                Return _hoftf
            Else
                Return _hoftf
            End If
        End Get
    End Property
    Private _hoftf As Integer = 0

    Public ReadOnly Property ENOMJ() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*ENOMJ:", 7)
                datos = datos.Substring(2, 6)
                _enomj = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _enomj
            Else
                Return _enomj
            End If
        End Get
    End Property
    Private _enomj As Double = 0

    ''' <summary>
    ''' Nine characters at offsets 2 to 10, the longest slice in this region together with COTEA, so
    ''' the reply needs at least eleven characters.
    ''' </summary>
    Public ReadOnly Property JSENS() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*JSENS:", 7)
                datos = datos.Substring(2, 9)
                _jsens = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)

                Return _jsens
            Else
                Return _jsens
            End If
        End Get
    End Property
    Private _jsens As Double = 0

    Public ReadOnly Property EMSEJ() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*EMSEJ:", 7)
                datos = datos.Substring(2, 7)
                _emsej = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _emsej
            Else
                Return _emsej
            End If
        End Get
    End Property
    Private _emsej As Double = 0

    Public ReadOnly Property FSADJ() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*FSADJ:", 7)
                datos = datos.Substring(2, 7)
                _fsadj = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsadj
            Else
                Return _fsadj
            End If
        End Get
    End Property
    Private _fsadj As Double = 0

    Public ReadOnly Property FSSCJ() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*FSSCJ:", 7)
                datos = datos.Substring(2, 7)
                _fsscj = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsscj
            Else
                Return _fsscj
            End If
        End Get
    End Property
    Private _fsscj As Double = 0

    Public ReadOnly Property KDERE() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*KDERE:", 7)
                ' Eight characters at offsets 2 to 9, one more than KDERP, so the reply needs at
                ' least ten characters.
                datos = datos.Substring(2, 8)
                _kdere = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)

                Return _kdere
            Else
                Return _kdere
            End If
        End Get
    End Property
    Private _kdere As Double = 0

    Public ReadOnly Property HRAPE() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*HRAPE:", 7)
                datos = datos.Substring(2, 7)
                _hrape = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _hrape
            Else
                Return _hrape
            End If
        End Get

    End Property
    Private _hrape As Double = 0

    Public ReadOnly Property STHEJ() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*STHEJ:", 7)
                datos = datos.Substring(2, 8)
                _sthej = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)

                Return _sthej
            Else
                Return _sthej
            End If
        End Get
    End Property
    Private _sthej As Double = 0

    ''' <summary>
    ''' Reads the same two-character slice as HOFTF but through Convert.ToInt16, which accepts only
    ''' integer text, whereas HOFTF accepts anything Double.Parse does.
    ''' </summary>
    Public ReadOnly Property HOFTE() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*HOFTE:", 7)
                datos = datos.Substring(2, 2)
                _hofte = Convert.ToInt16(datos)
                Return _hofte
            Else
                Return _hofte
            End If
        End Get
    End Property
    Private _hofte As Integer = 0


    Public ReadOnly Property WTFIT() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*WTFIT:", 7)
                datos = datos.Substring(2, 2)
                _wtfit = Convert.ToInt16(datos)
                Return _wtfit
            Else
                Return _wtfit
            End If
        End Get
    End Property
    Private _wtfit As Integer = 0

    ''' <summary>
    ''' Unlike WTFIT and HOFTE, the two digits are taken from offsets 3 and 4.
    ''' </summary>
    Public ReadOnly Property MTFIT() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*MTFIT:", 7)
                datos = datos.Substring(3, 2)
                _mtfit = Convert.ToInt16(datos)
                Return _mtfit
            Else
                Return _mtfit
            End If
        End Get
    End Property
    Private _mtfit As Integer = 0

    Public ReadOnly Property COTEA() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*COTEA:", 7)
                datos = datos.Substring(2, 9)
                _cotea = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _cotea
            Else
                Return _cotea
            End If
        End Get
    End Property
    Private _cotea As Double = 0

    Public ReadOnly Property COTEB() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*COTEB:", 7)
                datos = datos.Substring(2, 8)
                _coteb = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _coteb
            Else
                Return _coteb
            End If
        End Get
    End Property
    Private _coteb As Double = 0

    Public ReadOnly Property PNOMW() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*PNOMW:", 7)
                datos = datos.Substring(2, 7)
                _pnomw = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)

                Return _pnomw
            Else
                Return _pnomw
            End If
        End Get
    End Property
    Private _pnomw As Double = 0

    Public ReadOnly Property FSADC() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*FSADC:", 7)
                datos = datos.Substring(2, 7)
                _fsadc = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsadc
            Else
                Return _fsadc
            End If
        End Get
    End Property
    Private _fsadc As Double = 0

    ''' <summary>
    ''' One character at offset 2 is converted with Convert.ToUInt16, so a digit gives 0 to 9 and
    ''' any other character throws; the result is widened into the Integer field.
    ''' </summary>
    Public ReadOnly Property VISCA() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*VISCA:", 7)
                datos = datos.Substring(2, 1)
                _visca = Convert.ToUInt16(datos)
                Return _visca
            Else
                Return _visca
            End If
        End Get
    End Property
    Private _visca As Integer = 0
#End Region

#Region "Lambda Vals"
    ''' <summary>
    ''' Each L getter reads the five characters at offsets 3 to 7 as an unsigned 16-bit integer, so
    ''' "01234" gives 1234, and copies the value into column 0 of its own LambdaValCoeff row; text
    ''' outside 0 to 65535 makes Convert.ToUInt16 throw.
    ''' </summary>
    Public ReadOnly Property L200() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*L200:", 6)
                datos = datos.Substring(3, 5)
                _l200 = Convert.ToUInt16(datos)
                ' The Integer is widened to Double on assignment. The row keeps 0 until this
                ' getter runs with EEPROMRead False, because the cached branch never writes the
                ' array.
                LambdaValCoeff(0, 0) = _l200

                Return _l200
            Else
                Return _l200
            End If
        End Get
    End Property
    Public ReadOnly Property L266() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*L266:", 6)
                datos = datos.Substring(3, 5)
                _l266 = Convert.ToUInt16(datos)
                LambdaValCoeff(1, 0) = _l266
                Return _l266
            Else
                Return _l266
            End If
        End Get
    End Property
    Public ReadOnly Property L355() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*L355:", 6)
                datos = datos.Substring(3, 5)
                _l355 = Convert.ToUInt16(datos)
                LambdaValCoeff(2, 0) = _l355
                Return _l355
            Else
                Return _l355
            End If
        End Get
    End Property
    Public ReadOnly Property L532() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*L532:", 6)
                datos = datos.Substring(3, 5)
                _l532 = Convert.ToUInt16(datos)
                LambdaValCoeff(3, 0) = _l532
                Return _l532
            Else
                Return _l532
            End If
        End Get
    End Property
    Public ReadOnly Property L625() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*L625:", 6)
                datos = datos.Substring(3, 5)
                _l625 = Convert.ToUInt16(datos)
                LambdaValCoeff(4, 0) = _l625
                Return _l625
            Else
                Return _l625
            End If
        End Get
    End Property
    Public ReadOnly Property L700() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*L700:", 6)
                datos = datos.Substring(3, 5)
                _l700 = Convert.ToUInt16(datos)
                LambdaValCoeff(5, 0) = _l700
                Return _l700
            Else
                Return _l700
            End If
        End Get
    End Property
    Public ReadOnly Property L835() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*L835:", 6)
                datos = datos.Substring(3, 5)
                _l835 = Convert.ToUInt16(datos)
                LambdaValCoeff(6, 0) = _l835
                Return _l835
            Else
                Return _l835
            End If
        End Get
    End Property
    Public ReadOnly Property L925() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*L925:", 6)
                datos = datos.Substring(3, 5)
                _l925 = Convert.ToUInt16(datos)
                LambdaValCoeff(7, 0) = _l925
                Return _l925
            Else
                Return _l925
            End If
        End Get
    End Property
    ''' <summary>
    ''' The longer command name needs no change in the slice: offsets 3 to 7 are used by every L
    ''' getter.
    ''' </summary>
    Public ReadOnly Property L1064() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*L1064:", 7)
                datos = datos.Substring(3, 5)
                _l1064 = Convert.ToUInt16(datos)
                LambdaValCoeff(8, 0) = _l1064
                Return _l1064
            Else
                Return _l1064
            End If
        End Get
    End Property
    Public ReadOnly Property L1310() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*L1310:", 7)
                datos = datos.Substring(3, 5)
                _l1310 = Convert.ToUInt16(datos)
                LambdaValCoeff(9, 0) = _l1310
                Return _l1310
            Else
                Return _l1310
            End If
        End Get
    End Property
    Public ReadOnly Property L1480() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*L1480:", 7)
                datos = datos.Substring(3, 5)
                _l1480 = Convert.ToUInt16(datos)
                LambdaValCoeff(10, 0) = _l1480
                Return _l1480
            Else
                Return _l1480
            End If
        End Get
    End Property
    Public ReadOnly Property L1550() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*L1550:", 7)
                datos = datos.Substring(3, 5)
                _l1550 = Convert.ToUInt16(datos)
                LambdaValCoeff(11, 0) = _l1550
                Return _l1550
            Else
                Return _l1550
            End If
        End Get
    End Property
    Public ReadOnly Property L1625() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*L1625:", 7)
                datos = datos.Substring(3, 5)
                _l1625 = Convert.ToUInt16(datos)
                LambdaValCoeff(12, 0) = _l1625
                Return _l1625
            Else
                Return _l1625
            End If
        End Get
    End Property
    Public ReadOnly Property L2100() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*L2100:", 7)
                datos = datos.Substring(3, 5)
                _l2100 = Convert.ToUInt16(datos)
                LambdaValCoeff(13, 0) = _l2100
                Return _l2100
            Else
                Return _l2100
            End If
        End Get
    End Property
    Public ReadOnly Property L2940() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*L2940:", 7)
                datos = datos.Substring(3, 5)
                _l2940 = Convert.ToUInt16(datos)
                LambdaValCoeff(14, 0) = _l2940
                Return _l2940
            Else
                Return _l2940
            End If
        End Get
    End Property
    ''' <summary>
    ''' Row 15 is the last row LambdaValCoeff has, so the sixteen L getters fill column 0 one row
    ''' each, from row 0 for L200 to row 15 for L10600.
    ''' </summary>
    Public ReadOnly Property L10600() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*L10600:", 8)
                datos = datos.Substring(3, 5)
                _l10600 = Convert.ToUInt16(datos)
                LambdaValCoeff(15, 0) = _l10600
                Return _l10600
            Else
                Return _l10600
            End If
        End Get
    End Property
    ''' <summary>
    ''' Cached values returned by the L getters when EEPROMRead is True, each starting at 0.
    ''' </summary>
    Private _l200 As Integer = 0, _l266 As Integer = 0 _
        , _l355 As Integer = 0, _l532 As Integer = 0 _
        , _l625 As Integer = 0, _l700 As Integer = 0 _
        , _l835 As Integer = 0, _l925 As Integer = 0 _
        , _l1064 As Integer = 0, _l1310 As Integer = 0 _
         , _l1480 As Integer = 0, _l1550 As Integer = 0 _
         , _l1625 As Integer = 0, _l2100 As Integer = 0 _
         , _l2940 As Integer = 0, _l10600 As Integer = 0

    ''' <summary>
    ''' Each CF getter parses six characters at offsets 3 to 8 with the invariant culture and stores
    ''' the result in column 1 of the same row its L counterpart uses, so row 0 pairs L200 with
    ''' CF200.
    ''' </summary>
    Public ReadOnly Property CF200() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*CF200:", 7)
                datos = datos.Substring(3, 6)
                _cf200 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(0, 1) = _cf200

                Return _cf200
            Else
                Return _cf200
            End If
        End Get
    End Property
    Public ReadOnly Property CF266() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*CF266:", 7)
                datos = datos.Substring(3, 6)
                _cf266 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(1, 1) = _cf266

                Return _cf266
            Else
                Return _cf266
            End If
        End Get
    End Property
    Public ReadOnly Property CF355() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*CF355:", 7)
                datos = datos.Substring(3, 6)
                _cf355 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(2, 1) = _cf355

                Return _cf355
            Else
                Return _cf355
            End If
        End Get
    End Property
    Public ReadOnly Property CF532() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*CF532:", 7)
                datos = datos.Substring(3, 6)
                _cf532 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(3, 1) = _cf532

                Return _cf532
            Else
                Return _cf532
            End If
        End Get
    End Property
    Public ReadOnly Property CF625() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*CF625:", 7)
                datos = datos.Substring(3, 6)
                _cf625 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(4, 1) = _cf625

                Return _cf625
            Else
                Return _cf625
            End If
        End Get
    End Property
    Public ReadOnly Property CF700() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*CF700:", 7)
                datos = datos.Substring(3, 6)
                _cf700 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(5, 1) = _cf700

                Return _cf700
            Else
                Return _cf700
            End If
        End Get
    End Property
    Public ReadOnly Property CF835() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*CF835:", 7)
                datos = datos.Substring(3, 6)
                _cf835 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(6, 1) = _cf835

                Return _cf835
            Else
                Return _cf835
            End If
        End Get
    End Property
    Public ReadOnly Property CF925() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*CF925:", 7)
                datos = datos.Substring(3, 6)
                _cf925 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(7, 1) = _cf925

                Return _cf925
            Else
                Return _cf925
            End If
        End Get
    End Property
    Public ReadOnly Property CF1064() As Double
        Get
            If Not _eepromread Then
                ' The command text here does not follow the CF-plus-number form of the getters
                ' above, but the value still lands in row 8, beside L1064.
                Dim datos As String = AccessBlockCOM("*CFLYAG:", 8)
                datos = datos.Substring(3, 6)
                _cf1064 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(8, 1) = _cf1064

                Return _cf1064
            Else
                Return _cf1064
            End If
        End Get
    End Property
    Public ReadOnly Property CF1310() As Double
        Get
            If Not _eepromread Then
                ' This and the next three getters also send commands without the number in their
                ' name and fill rows 9 to 12 in order.
                Dim datos As String = AccessBlockCOM("*CFIR1:", 7)
                datos = datos.Substring(3, 6)
                _cf1310 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(9, 1) = _cf1310

                Return _cf1310
            Else
                Return _cf1310
            End If
        End Get
    End Property
    Public ReadOnly Property CF1480() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*CFIR2:", 7)
                datos = datos.Substring(3, 6)
                _cf1480 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(10, 1) = _cf1480

                Return _cf1480
            Else
                Return _cf1480
            End If
        End Get
    End Property
    Public ReadOnly Property CF1550() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*CFIR3:", 7)
                datos = datos.Substring(3, 6)
                _cf1550 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(11, 1) = _cf1550

                Return _cf1550
            Else
                Return _cf1550
            End If
        End Get
    End Property
    Public ReadOnly Property CF1625() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*CFIR4:", 7)
                datos = datos.Substring(3, 6)
                _cf1625 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(12, 1) = _cf1625

                Return _cf1625
            Else
                Return _cf1625
            End If
        End Get
    End Property
    Public ReadOnly Property CF2100() As Double
        Get
            If Not _eepromread Then
                ' Fills row 13; the CF2940 getter below fills row 14 the same way.
                Dim datos As String = AccessBlockCOM("*CFHLY:", 7)
                datos = datos.Substring(3, 6)
                _cf2100 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(13, 1) = _cf2100

                Return _cf2100
            Else
                Return _cf2100
            End If
        End Get
    End Property
    Public ReadOnly Property CF2940() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*CFERY:", 7)
                datos = datos.Substring(3, 6)
                _cf2940 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(14, 1) = _cf2940

                Return _cf2940
            Else
                Return _cf2940
            End If
        End Get
    End Property
    Public ReadOnly Property CF10600() As Double
        Get
            If Not _eepromread Then
                ' Row 15 column 1 completes the table; reading all sixteen L and sixteen CF
                ' getters with EEPROMRead False fills all thirty-two cells.
                Dim datos As String = AccessBlockCOM("*CFLCO2:", 8)
                datos = datos.Substring(3, 6)
                _cf10600 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                LambdaValCoeff(15, 1) = _cf10600

                Return _cf10600
            Else
                Return _cf10600
            End If
        End Get
    End Property

    ''' <summary>
    ''' Cached values returned by the CF getters when EEPROMRead is True, each starting at 0.
    ''' </summary>
    Private _cf200 As Double = 0, _cf266 As Double = 0 _
        , _cf355 As Double = 0, _cf532 As Double = 0 _
        , _cf625 As Double = 0, _cf700 As Double = 0 _
        , _cf835 As Double = 0, _cf925 As Double = 0 _
        , _cf1064 As Double = 0, _cf1310 As Double = 0 _
         , _cf1480 As Double = 0, _cf1550 As Double = 0 _
         , _cf1625 As Double = 0, _cf2100 As Double = 0 _
         , _cf2940 As Double = 0, _cf10600 As Double = 0

    'Define el arreglo multidimensional de 16 filas x 2 columnas que contendra las//
    'Calibraciones de los Shifters y los coeficientes de atenuacion//
    Private LambdaValCoeff(15, 1) As Double

#End Region

#Region "PD Coeffs"

    ''' <summary>
    ''' The three KDER getters share one pattern: six characters at offsets 3 to 8 parsed as an
    ''' invariant-culture Double, with no array write.
    ''' </summary>
    Public ReadOnly Property KDER1() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*KDER1:", 7)
                datos = datos.Substring(3, 6)
                _kder1 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _kder1
            Else
                Return _kder1
            End If
        End Get
    End Property
    Private _kder1 As Double = 0

    Public ReadOnly Property KDER2() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*KDER2:", 7)
                datos = datos.Substring(3, 6)
                _kder2 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _kder2
            Else
                Return _kder2
            End If
        End Get
    End Property
    Private _kder2 As Double = 0

    Public ReadOnly Property KDER3() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*KDER3:", 7)
                datos = datos.Substring(3, 6)
                _kder3 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _kder3
            Else
                Return _kder3
            End If
        End Get
    End Property
    Private _kder3 As Double = 0

    ''' <summary>
    ''' The command is four characters long, yet the value is cut from offsets 3 to 9, so the reply
    ''' needs at least ten characters.
    ''' </summary>
    Public ReadOnly Property T1() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*T1:", 4)
                datos = datos.Substring(3, 7)
                _t1 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _t1
            Else
                Return _t1
            End If
        End Get
    End Property
    Private _t1 As Double = 0

    Public ReadOnly Property T2() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*T2:", 4)
                datos = datos.Substring(3, 7)
                _t2 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _t2
            Else
                Return _t2
            End If
        End Get
    End Property
    Private _t2 As Double = 0

    Public ReadOnly Property T3() As Double
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*T3:", 4)
                datos = datos.Substring(3, 7)
                _t3 = Double.Parse(datos, System.Globalization.CultureInfo.InvariantCulture)
                Return _t3
            Else
                Return _t3
            End If
        End Get
    End Property
    Private _t3 As Double = 0


#End Region

#Region "Puntos para el calculo de la calibracion fina"

    ''' <summary>
    ''' Start value for the point table; PDLST and the indexed property both read _pdlin, so this
    ''' getter has to run first with EEPROMRead False.
    ''' </summary>
    Public ReadOnly Property PDLIN() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*PDLIN:", 7)
                datos = datos.Substring(3, 5)
                _pdlin = Convert.ToInt16(datos)
                Return _pdlin
            Else
                Return _pdlin
            End If
        End Get
    End Property
    Private _pdlin As Integer = 0

    ''' <summary>
    ''' End value used only by PDLST's row count, so it must be read before PDLST.
    ''' </summary>
    Public ReadOnly Property PDLFI() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*PDLFI:", 7)
                datos = datos.Substring(3, 5)
                _pdlfi = Convert.ToInt16(datos)
                Return _pdlfi
            Else
                Return _pdlfi
            End If
        End Get
    End Property
    Private _pdlfi As Integer = 0

    ''' <summary>
    ''' Besides returning the step, this getter resizes LambdaCoeffsPD from the start and end values
    ''' already stored. With start 400, end 1100 and step 20, (1100 - 400) / 20 = 35 gives rows 0 to
    ''' 35; with step 30 the quotient 23.33 rounds to 23. A zero step makes the division non-finite,
    ''' and CInt then throws.
    ''' </summary>
    Public ReadOnly Property PDLST() As Integer
        Get
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*PDLST:", 7)
                datos = datos.Substring(3, 5)
                _pdlst = Convert.ToInt16(datos)

                'Calcula el numero de Filas PDs=PDSXXXX:
                'Filas=(PDIFIN-PDIINIC)/PDLST
                Dim PdsNum As Integer = CInt((_pdlfi - _pdlin) / (_pdlst))

                'Redimensional las filas del Arreglo para coincidir con el numero de Filas PDSXXXX//
                'Columnas=2
                ReDim LambdaCoeffsPD(PdsNum, 1)


                ' ReDim without Preserve creates a new zero-filled array, so point values read
                ' before this call are lost, and an array reference taken earlier from
                ' LambdaCoefficientsPD no longer sees new writes.
                Return _pdlst

            Else
                Return _pdlst
            End If

        End Get
    End Property
    Private _pdlst As Integer = 0

    'Punto para obtener la lista de los punto para el calculo de la calibracion fina//

    Default Public ReadOnly Property PDSXXX(ByVal index As Integer) As Integer
        Get
            ' Indexed default property, so instance(i) reads point i; with EEPROMRead False it
            ' queries the head and records the point in row i of LambdaCoeffsPD, and with True it
            ' returns column 1 of that row.
            If Not _eepromread Then
                ' The "#000" format pads to at least three digits: index 7 sends "*PDS007:", and
                ' index 123 sends "*PDS123:".
                Dim command As String = "*PDS" & index.ToString("#000") & ":"
                Dim datos As String = AccessBlockCOM(command, 7)
                ' Five characters at offsets 7 to 11, so the reply must be at least twelve
                ' characters long.
                datos = datos.Substring(7, 5)
                ' Convert.ToInt32 is used here, unlike the Int16 conversions of the start, end and
                ' step values, so a point value may exceed 32767.
                _pdsxxx = Convert.ToInt32(datos)
                'Guarda cada uno de los puntos para calcular el ajuste en el arreglo//

                LambdaCoeffsPD(index, 0) = _pdlin + _pdlst * index
                ' Column 0, written just above, gets the point position start + step × index, for
                ' example 400 + 20 × 3 = 460 for index 3; column 1 gets the value just read. The
                ' index must lie within the rows set by PDLST, or within 0 to 65 before PDLST
                ' runs, or the array access throws IndexOutOfRangeException.
                LambdaCoeffsPD(index, 1) = _pdsxxx


                Return _pdsxxx
            Else
                ' The cached branch reads the array instead of _pdsxxx, so each index returns its
                ' own stored value rather than the last one queried.
                Return LambdaCoeffsPD(index, 1)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Holds only the most recently queried point; per-index values live in LambdaCoeffsPD.
    ''' </summary>
    Private _pdsxxx As Integer = 0

    'Guarda el numero de ganancias de la Matriz de Calibracion Electronica//

    Public ReadOnly Property PLUS2_Set_Gain() As Integer
        Get
            ' A one-character slice at offset 1 is converted to Int16, so the reply needs at least
            ' two characters.
            If Not _eepromread Then
                Dim datos As String = AccessBlockCOM("*X1D:", 1)
                datos = datos.Substring(1, 1)
                _selectedgain = Convert.ToInt16(datos)
                Return _selectedgain
            Else
                Return _selectedgain
            End If
        End Get
    End Property
    Private _selectedgain As Integer = 0


#End Region

#Region "Lambda Coeffs"
    ''' <summary>
    ''' Returns the field itself; arrays are reference types, so the caller sees later writes from
    ''' the L and CF getters, and any change the caller makes lands in this object's table too.
    ''' </summary>
    Public ReadOnly Property LambdaCoefficients() As Double(,)
        Get
            Return LambdaValCoeff
        End Get
    End Property

    ''' <summary>
    ''' Starts with 66 rows; the first PDLST read with EEPROMRead False replaces it with an array
    ''' sized from the start, end and step values.
    ''' </summary>
    Private LambdaCoeffsPD(65, 1) As Integer

    ''' <summary>
    ''' Same reference behaviour as LambdaCoefficients, but only until PDLST's ReDim swaps in a new
    ''' array object.
    ''' </summary>
    Public ReadOnly Property LambdaCoefficientsPD() As Integer(,)
        Get
            Return LambdaCoeffsPD
        End Get

    End Property
#End Region


End Class
