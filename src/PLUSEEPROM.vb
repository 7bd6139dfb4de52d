Imports System.Threading

''' <summary>
''' Reads the sensor head's EEPROM fields one command per property, parsing each reply and caching
''' it in a private field.
''' </summary>
Public Class PLUSEEPROM

    '''' V1.00--> COMENZAR
    '''' V1.01--> CAMBIO 26/01/11----> Classe per a llegir les dades de l'EEPROM del PLUS
    ''''    Es NECESSARI que la variable WTFIT estigui entre 0 i 3 (ptfit 1 a 4), sino no és considera no inicialitat
    ''''    S'ha eliminat la variable CCADC ja que ara es caclula a partir de les dades SMSEW, SSSCH i FSSCH
    ''''    S'ha creat la variable HOFTF (punt inicial del factor de temperatura F) que substitueix a HOFTE, doncs no 
    ''''      es un valor desat en el EEPROM de la placa anterior
    ''''    Les variables que tenen que estar entre 0 i 3 son:
    ''''          SELECTEDGAIN           (FPGA)
    ''''          WTFIT                  (EEPROM)
    ''''    26/09/13 --> Canvis: Treball amb dades de EEPROM

    ''''## EEPROM SELECTION COMMANDS

    ''''    *HEADN:          ->	READ HEAD/BLOCK TYPE “PWN20501”			 -STRING
    ''''    *SERNU:          ->	READ SENSOR SERIAL NUMBER “7675”			 -STRING
    ''''    *KEFUN:          ->	READ SENSOR TYPE			 -INTEGER
    ''''    *TERMI:          ->	READ OUTPUT TERMINAL “0” OR “7”			 -STRING
    ''''    *WSENS:          ->	READ MAXIMUM SENSITIVITY NEWTON METER“12.345”		 -DOUBLE
    ''''    *PMSEW:          ->	READ MAXIMUM SENSITIVITY MV/VOLT•NEWTON METER“0.123”	 -DOUBLE
    ''''    *FSSCH:          ->	READ FULL SCALE AT REFERENCE TEMPERATURE 20ºC“12.345”	 -DOUBLE
    ''''    *STHFW:          ->	READ RANGE & SENSITIVITY THERMAL COEFFICIENT %/ºC“-0.300”	-DOUBLE
    ''''    *HOFTF:          ->	READ REFERENCE TEMPERATURE “20”			 -INTEGER


    ''''    *ENOMJ:          ->	READ ORIGINAL EXCITATION NOMINAL  VOLTAGE“10”		 -DOUBLE
    ''''    *JSENS:          ->	READ EXCITATION SENS VALUE 			-DOUBLE
    ''''    *EMSEJ:          ->	READ EXCITATION SENS MESUREMENT“5.00123”			-DOUBLE
    ''''    *FSADJ:          ->	READ EXCITATION FULL SCALE  VOLTAGE“5.012”        -DOUBLE
    ''''    *FSSCJ:          ->	READ EXCITATION FULL SCALE SENSITIVITY“123.012”	-DOUBLE
    ''''    *STHEJ:          ->	READ EXCITATION SENS % COEFFICIENT  ºC.			 -DOUBLE
    ''''    *HOFTE:          ->	READ EXCITATION REFERENCE TEMPERATURE “9325”		 -INTEGER
    ''''    *WTFIT:          ->	READ NO. OF POINTS BETWEEN TEMPERATURE CORRECTION“3”	 -INTEGER
    ''''    *MTFIT:          ->	READ NO. OF EXCITATION MODULES BETWEEN TEMPERATURE CORR“3”-INTEGER
    ''''    *PNOMW:          ->	READ SENSOR ACTIVE POWER“12.345”			 -DOUBLE
    ''''    *FSADC:          ->	READ NOMINAL GAIN OFFSET FACTOR“1.042”			 -DOUBLE
    ''''    *VISCA:          ->	READ ANALOG OUTPUT SELECTION			 -INTEGER

    Private SerialComLock As New Object()

    ''' <summary>
    ''' D2XX handle used by every FT_ call, set only in the constructor.
    ''' </summary>
    Private COMHDL As Integer = 0
    Private _eepromread As Boolean = False

    ''' <summary>
    ''' Cached values, one per EEPROM command, filled by the matching getter while EEPROMRead is
    ''' False.
    ''' </summary>
    Private _headn As String = String.Empty
    Private _eprom As Integer = 0
    Private _sernu As String = String.Empty
    Private _kefun As Integer = 0
    Private _termi As String = String.Empty
    Private _wsens As Double = 0
    Private _pmsew As Double = 0
    Private _fssch As Double = 0
    Private _hoftf As Integer = 0
    Private _enomj As Double = 0
    Private _jsens As Double = 0
    Private _emsej As Double = 0
    Private _fsadj As Double = 0
    Private _fsscj As Double = 0
    Private _kdere As Double = 0
    Private _hrape As Double = 0
    Private _sthej As Double = 0
    Private _hofte As Integer = 0
    Private _pnomw As Double = 0
    Private _fsadc As Double = 0
    Private _visca As Integer = 0
    Private _sthfw As Double = 0
    Private _wtfit As Integer = 0
    Private _mtfit As Integer = 0
    Private _selectedgain As Integer = 0

    Public Sub New(ByVal com_handle As Integer)
        COMHDL = com_handle
    End Sub

    ''' <summary>
    ''' Sends Command, waits 50 ms, then reads whatever bytes are queued at that moment. Spaces only
    ''' sizes a first buffer that is replaced by one sized from the queue count, so the device sets
    ''' the reply length. A blank reply purges both buffers, shows a message and sends the command a
    ''' second time.
    ''' </summary>
    Public Function AccessBlockCOM(ByVal Command As String, ByVal Spaces As Int32) As String


        ''''  Los datos de la COM estan guardados en variables globales USB_Data_RX y USB_Data_RX_Length

        '''' Hacemos un Lock para that el punto de acceso serie de este hilo sea el único que se ejecute
        '''' Ss trata de SynchronizationLockException

        Try
            ' Waits until the lock gets released.
            Monitor.Enter(SerialComLock)
            Try
                Dim BytesWritten As Integer = 0
                Dim USB_Read As String = ""
                Dim QSBytes As Integer = 0
                Dim Reading As Integer = 0
                Dim EventStatus As Integer = 0

                '''' GENERACION de Y EJECUCION COMANDO SERIE------------------------------------------------------------
                FT_Status = Orion.FT_Write_String(COMHDL, Command, Command.Length, BytesWritten) 'Send command to read
                ' This pause is the only wait for the reply, because the queue is read once. Bytes
                ' that arrive after it are not part of this reply.
                Thread.Sleep(50) 'wait for control repeat to complete

                '''' RECEPCION DE TRAMA DE DATOS----------------------------------------------
                USB_Read = Space(Spaces)
                'Create a longer space character string due to the fact that the queue, potentially, could have more than 23 bytes
                'Obtain number of bytes in the reception buffer
                FT_Status = Orion.FT_GetQueueStatus(COMHDL, QSBytes)
                ' The buffer is exactly QSBytes spaces, so an empty queue gives an empty string,
                ' which the check below treats like an all-space reply.
                USB_Read = Space(QSBytes)

                'Read QSBytes from the device
                FT_Status = Orion.FT_Read_String(COMHDL, USB_Read, QSBytes, Reading)

                If String.IsNullOrWhiteSpace(USB_Read) Then
                    ' Purging both directions before resending drops stray bytes from the first
                    ' attempt so they are not read into the second reply.
                    FT_Purge(COMHDL, FT_PURGE_RX)
                    FT_Purge(COMHDL, FT_PURGE_TX)

                    ' The message box is modal, so this call waits inside the lock until the user
                    ' closes it, and only then resends.
                    MessageBox.Show("ERROR ACCESS BLOCK EEPROM")
                    FT_Status = Orion.FT_Write_String(COMHDL, Command, Command.Length, BytesWritten) 'Send command to read
                    Thread.Sleep(50) 'wait for control repeat to complete

                    '''' RECEPCION DE TRAMA DE DATOS----------------------------------------------
                    USB_Read = Space(Spaces)
                    'Create a longer space character string due to the fact that the queue, potentially, could have more than 23 bytes
                    'Obtain number of bytes in the reception buffer
                    FT_Status = Orion.FT_GetQueueStatus(COMHDL, QSBytes)
                    USB_Read = Space(QSBytes)

                    'Read QSBytes from the device
                    FT_Status = Orion.FT_Read_String(COMHDL, USB_Read, QSBytes, Reading)
                End If

                ' After a resend, the second reply is returned without being checked again, even
                ' if blank.
                Return USB_Read
            Finally
                ' Ensure that the lock is released.
                Monitor.Exit(SerialComLock)
            End Try
        Catch ex As SynchronizationLockException
            ' Only SynchronizationLockException is caught. It is written to the console and the
            ' function then returns Nothing.
            Console.WriteLine("A SynchronizationLockException occurred. Message:")
            Console.WriteLine(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Cache switch. While False, every getter sends its command and stores the parsed value. Once
    ''' True, getters return the stored fields without touching the device, so setting it before any
    ''' read returns the initial empty strings and zeros.
    ''' </summary>
    Public Property EEPROMRead() As Boolean
        Get
            Return _eepromread
        End Get
        Set(ByVal value As Boolean)
            _eepromread = value
        End Set
    End Property

    ''''    *HEADN:          ->	READ HEAD/BLOCK TYPE “PWN20501”			 -STRING
    Public ReadOnly Property [HEADN]() As String
        Get
            If Not _eepromread Then

                _headn = AccessBlockCOM("*HEADN:", 7)
                If (String.IsNullOrEmpty(_headn) OrElse _headn.Length < 8) Then
                    MessageBox.Show("ERROR HEADN", "ERROR", MessageBoxButtons.OK)
                    Return _headn
                End If

                ' A reply shorter than 8 characters shows the message and is returned as is.
                ' Only these 8 characters are stored, so a cached read returns the same
                ' string.
                _headn = _headn.Substring(0, 8)
                Return _headn
            Else
                Return _headn
            End If
        End Get
    End Property

    ''''    *SERNU:          ->	READ SENSOR SERIAL NUMBER “7675”			 -STRING
    Public ReadOnly Property [SERNU]() As String
        Get
            If Not _eepromread Then

                _sernu = AccessBlockCOM("*SERNU:", 7)
                If (String.IsNullOrEmpty(_sernu)) Then
                    MessageBox.Show("ERROR SERNU", "ERROR", MessageBoxButtons.OK)
                    _sernu = String.Empty
                    Return _sernu
                End If

                ' Needs at least 6 characters in the reply. The field keeps the same 6 characters
                ' for cached reads.
                _sernu = _sernu.Substring(0, 6)
                Return _sernu
            Else
                Return _sernu
            End If
        End Get
    End Property

    ''''    *KEFUN:          ->	READ SENSOR TYPE			 -INTEGER
    Public ReadOnly Property [KEFUN]() As Integer
        Get
            If Not _eepromread Then
                Dim Value As String
                Value = AccessBlockCOM("*KEFUN:", 7)
                If (String.IsNullOrEmpty(Value)) Then
                    MessageBox.Show("ERROR KEFUN", "ERROR", MessageBoxButtons.OK)
                    Return _kefun
                End If
                ' Only the first character is parsed, so the type is one digit 0 to 9. A non-digit
                ' throws FormatException.
                Value = Value.Substring(0, 1)
                _kefun = System.Convert.ToInt16(Value)
                Return _kefun
            Else
                Return _kefun
            End If
        End Get
    End Property

    ''''    *TERMI:          ->	READ OUTPUT TERMINAL “0” OR “7”			 -STRING
    Public ReadOnly Property [TERMI]() As String
        Get
            If Not _eepromread Then

                _termi = AccessBlockCOM("*TERMI:", 7)
                If (String.IsNullOrEmpty(_termi)) Then
                    MessageBox.Show("ERROR TERMI", "ERROR", MessageBoxButtons.OK)
                    _termi = String.Empty
                    Return _termi
                End If

                ' Only the first character is stored and returned, so cached reads return the
                ' same character.
                _termi = _termi.Substring(0, 1)
                Return _termi
            Else
                Return _termi
            End If
        End Get
    End Property

    ''''    *WSENS:          ->	READ MAXIMUM SENSITIVITY NEWTON METER“12.345”		 -DOUBLE
    Public ReadOnly Property [WSENS]() As Double
        Get
            If Not _eepromread Then

                Dim Value As String
                Value = AccessBlockCOM("*WSENS:", 7)
                If (String.IsNullOrEmpty(Value)) Then MessageBox.Show("ERROR WSENS", "ERROR", MessageBoxButtons.OK)
                ' Drops the reply's final character before parsing. For example, "12.345" plus one
                ' trailing character parses to 12.345. An empty reply makes Remove throw.
                Value = Value.Remove(Value.Length - 1)
                ' InvariantCulture keeps '.' as the decimal separator whatever the Windows
                ' regional settings, so "12.345" is never read as 12345.
                _wsens = Double.Parse(Value, System.Globalization.CultureInfo.InvariantCulture)
                Return _wsens
            Else
                Return _wsens
            End If
        End Get
    End Property

    ''''    *PMSEW:          ->	READ MAXIMUM SENSITIVITY MV/VOLT•NEWTON METER“0.123”	 -DOUBLE
    Public ReadOnly Property [PMSEW]() As Double
        Get
            If Not _eepromread Then
                Dim Value As String
                Value = AccessBlockCOM("*PMSEW:", 7)
                If (String.IsNullOrEmpty(Value)) Then MessageBox.Show("ERROR PMSEW", "ERROR", MessageBoxButtons.OK)
                Value = Value.Remove(Value.Length - 1)
                _pmsew = Double.Parse(Value, System.Globalization.CultureInfo.InvariantCulture)
                Return _pmsew
            Else
                Return _pmsew
            End If
        End Get
    End Property

    ''''    *FSSCH:          ->	READ FULL SCALE AT REFERENCE TEMPERATURE 20ºC“12.345”	 -DOUBLE
    Public ReadOnly Property [FSSCH]() As Double
        Get
            If Not _eepromread Then
                Dim Value As String
                Value = AccessBlockCOM("*FSSCH:", 7)
                If (String.IsNullOrEmpty(Value)) Then MessageBox.Show("ERROR FSSCH", "ERROR", MessageBoxButtons.OK)
                Value = Value.Remove(Value.Length - 1)
                _fssch = Double.Parse(Value, System.Globalization.CultureInfo.InvariantCulture)
                Return _fssch
            Else
                Return _fssch
            End If
        End Get
    End Property

    ''''    *STHFW:          ->	READ RANGE & SENSITIVITY THERMAL COEFFICIENT %/ºC“-0.012”	-DOUBLE
    Public ReadOnly Property [STHFW]() As Double
        Get
            If Not _eepromread Then
                Dim Value As String
                Value = AccessBlockCOM("*STHFW:", 7)
                ' Unlike the getters above, there is no message on an empty reply. Remove(-1)
                ' throws ArgumentOutOfRangeException instead.
                Value = Value.Remove(Value.Length - 1)
                _sthfw = Double.Parse(Value, System.Globalization.CultureInfo.InvariantCulture)
                Return _sthfw
            Else
                Return _sthfw
            End If
        End Get
    End Property

    ''''    *HOFTF:          ->	READ REFERENCE TEMPERATURE “20”			 -INTEGER
    Public ReadOnly Property [HOFTF]() As Integer
        Get
            If Not _eepromread Then

                Dim Value As String
                Value = AccessBlockCOM("*HOFTF:", 7)
                Value = Value.Remove(Value.Length - 1)
                ' Convert.ToInt16 accepts -32768 to 32767. A larger value throws
                ' OverflowException, and text with a decimal point throws FormatException.
                _hoftf = Convert.ToInt16(Value)
                Return _hoftf
            Else
                Return _hoftf
            End If
        End Get
    End Property

    ''''    *ENOMJ:          ->	READ ORIGINAL EXCITATION NOMINAL  VOLTAGE“5.123”		 -DOUBLE
    Public ReadOnly Property [ENOMJ]() As Double
        Get
            If Not _eepromread Then
                Dim Value As String
                Value = AccessBlockCOM("*ENOMJ:", 7)
                Value = Value.Remove(Value.Length - 1)
                _enomj = Double.Parse(Value, System.Globalization.CultureInfo.InvariantCulture)
                Return _enomj
            Else
                Return _enomj
            End If
        End Get
    End Property

    ''''    *JSENS:          ->	READ EXCITATION SENS VALUE
    Public ReadOnly Property [JSENS]() As Double
        Get
            If Not _eepromread Then
                Dim Value As String
                Value = AccessBlockCOM("*JSENS:", 7)
                Value = Value.Remove(Value.Length - 1)
                _jsens = Double.Parse(Value, System.Globalization.CultureInfo.InvariantCulture)
                Return _jsens
            Else
                Return _jsens
            End If
        End Get
    End Property

    ''''    *EMSEJ:          ->	READ EXCITATION SENS MESUREMENT“No Offset: 0000  Offsetted 1:2056  Offsetted 2:4027  Inverted:5555”	-DOUBLE
    Public ReadOnly Property [EMSEJ]() As Double
        Get
            If Not _eepromread Then
                Dim Value As String
                Value = AccessBlockCOM("*EMSEJ:", 7)
                Value = Value.Remove(Value.Length - 1)
                _emsej = Double.Parse(Value, System.Globalization.CultureInfo.InvariantCulture)
                Return _emsej
            Else
                Return _emsej
            End If
        End Get
    End Property

    ''''    *FSADJ:          ->	READ EXCITATION FULL SCALE  VOLTAGE“5.012”		-DOUBLE
    Public ReadOnly Property [FSADJ]() As Double
        Get
            If Not _eepromread Then
                Dim Value As String
                Value = AccessBlockCOM("*FSADJ:", 7)
                Value = Value.Remove(Value.Length - 1)
                _fsadj = Double.Parse(Value, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsadj
            Else
                Return _fsadj
            End If
        End Get
    End Property

    ''''    *FSSCJ:          ->	READ EXCITATION FULL SCALE SENSITIVITY“123.012”	 -DOUBLE
    Public ReadOnly Property [FSSCJ]() As Double
        Get
            If Not _eepromread Then
                Dim Value As String
                Value = AccessBlockCOM("*FSSCJ:", 7)
                Value = Value.Remove(Value.Length - 1)
                _fsscj = Double.Parse(Value, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsscj
            Else
                Return _fsscj
            End If
        End Get
    End Property

    ''''    *STHEJ:          ->	READ EXCITATION SENS % COEFFICIENT  ºC.			 -DOUBLE
    Public ReadOnly Property [STHEJ]() As Double
        Get
            If Not _eepromread Then
                Dim Value As String
                Value = AccessBlockCOM("*STHEJ:", 7)
                Value = Value.Remove(Value.Length - 1)
                _sthej = Double.Parse(Value, System.Globalization.CultureInfo.InvariantCulture)
                Return _sthej
            Else
                Return _sthej
            End If
        End Get
    End Property

    ''''    *HOFTE:          ->	READ EXCITATION REFERENCE TEMPERATURE “9325”		 -INTEGER
    Public ReadOnly Property [HOFTE]() As Integer
        Get
            If Not _eepromread Then

                Dim Value As String
                Value = AccessBlockCOM("*HOFTE:", 7)
                Value = Value.Remove(Value.Length - 1)
                ' A stored value such as "9325" fits Int16. Values above 32767 throw.
                _hofte = Convert.ToInt16(Value)
                Return _hofte
            Else
                Return _hofte
            End If
        End Get
    End Property

    ''''    *WTFIT:          ->	READ NO. OF POINTS BETWEEN TEMPERATURE CORRECTION“3”	 -INTEGER
    Public ReadOnly Property [WTFIT]() As Integer
        Get
            If Not _eepromread Then

                Dim Value As String
                Value = AccessBlockCOM("*WTFIT:", 7)
                Value = Value.Remove(Value.Length - 1)

                ' The class header requires WTFIT between 0 and 3. This getter does not check the
                ' range, so callers must.
                _wtfit = Convert.ToInt16(Value)

                Return _wtfit
            Else
                Return _wtfit
            End If
        End Get
    End Property

    ''''    *MTFIT:          ->	READ NO. OF EXCITATION MODULES BETWEEN TEMPERATURE CORR“3”-INTEGER
    Public ReadOnly Property [MTFIT]() As Integer
        Get
            If Not _eepromread Then

                Dim Value As String
                Value = AccessBlockCOM("*MTFIT:", 7)
                Value = Value.Remove(Value.Length - 1)

                ' A parse failure is swallowed and _mtfit keeps its previous value, 0 on the first
                ' read. Remove above still throws on an empty reply.
                Try
                    _mtfit = Convert.ToInt16(Value)
                Catch ex As Exception

                End Try

                Return _mtfit
            Else
                Return _mtfit
            End If
        End Get
    End Property

    ''''    *PNOMW:          ->	READ SENSOR ACTIVE POWER “2345”			 -DOUBLE
    Public ReadOnly Property [PNOMW]() As Double
        Get
            If Not _eepromread Then
                Dim Value As String
                Value = AccessBlockCOM("*PNOMW:", 7)
                Value = Value.Remove(Value.Length - 1)
                _pnomw = Double.Parse(Value, System.Globalization.CultureInfo.InvariantCulture)
                Return _pnomw
            Else
                Return _pnomw
            End If
        End Get
    End Property

    ''''    *FSADC:          ->	READ NOMINAL GAIN OFFSET FACTOR				 -DOUBLE
    Public ReadOnly Property [FSADC]() As Double
        Get
            If Not _eepromread Then
                Dim Value As String
                Value = AccessBlockCOM("*FSADC:", 7)
                Value = Value.Remove(Value.Length - 1)
                _fsadc = Double.Parse(Value, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsadc
            Else
                Return _fsadc
            End If
        End Get
    End Property

    ''''    *VISCA:          ->	READ ANALOG OUTPUT SELECTION			 -INTEGER
    Public ReadOnly Property [VISCA]() As Integer
        Get
            If Not _eepromread Then

                Dim Value As String
                Value = AccessBlockCOM("*VISCA:", 7)
                Value = Value.Remove(Value.Length - 1)

                ' ToUInt16 throws OverflowException for negative values and accepts up to 65535
                ' before widening to Integer.
                _visca = Convert.ToUInt16(Value)

                Return _visca
            Else
                Return _visca
            End If
        End Get
    End Property

End Class
