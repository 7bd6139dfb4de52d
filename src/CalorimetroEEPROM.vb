''' <summary>
''' Reads named values from a device's EEPROM over a serial handle by sending text commands of the
''' form "*KEY:" and parsing each reply. Every property getter goes through AccessBlockCOM, which
''' holds a lock, purges stale input, writes the command, waits 50 ms, reads whatever bytes are
''' queued, and retries once on a blank reply. Each getter keeps its result in a private field:
''' while EEPROMRead is False it queries the device and updates that field, and once EEPROMRead is
''' True it returns the stored field without touching the port. The intended order is therefore to
''' read every needed property with EEPROMRead False, then set it True to work from the stored
''' values. The CFWL and NOML getters also fill the LambdaCoeff and LambdaNames arrays that
''' LambdaCoefficients and Lambda_Names expose.
''' </summary>
Public Class CalorimetroEEPROM
    ' Esta clase se utiliza para acceder a los datos de la eeprom del calorimetro
    ' declaramos el objeto de bloqueo
    Private SerialComLock As Object = New Object
    ''' <summary>
    ''' Port handle given to the constructor and passed to every purge, write, queue-status and read
    ''' call; this class never opens or closes the port itself.
    ''' </summary>
    Private COMHDL As Integer = 0
    'propiedad
    Private _eepromread As Boolean = False
    ''' <summary>
    ''' Stored results, one per EEPROM key; only the matching property getter writes each field, and
    ''' it does so only on a fresh read while EEPROMRead is False.
    ''' </summary>
    Private _headn As String = String.Empty
    Private _sernu As String = String.Empty
    Private _kefun As Integer = 0
    Private _termi As String = String.Empty
    Private _wsens As Double = 0
    Private _pmsew As Double = 0
    Private _fssch As Double = 0
    Private _kderp As Double = 0
    Private _hrapp As Double = 0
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
    Private _tempa As Double = 0
    Private _tempb As Double = 0
    Private _sthfw As Double = 0
    Private _wtfit As Integer = 0
    Private _mtfit As Integer = 0

    ''' <summary>
    ''' Five coefficients, each also copied into LambdaCoeff at index 0 to 4 by the CFWL getter that
    ''' reads it.
    ''' </summary>
    Private _cfwl1 As Double = 0
    Private _cfwl2 As Double = 0
    Private _cfwl3 As Double = 0
    Private _cfwl4 As Double = 0
    Private _cfwl5 As Double = 0

    ''' <summary>
    ''' Five name strings, each also copied into LambdaNames at index 0 to 4 by the matching NOML
    ''' getter.
    ''' </summary>
    Private _noml1 As String = String.Empty
    Private _noml2 As String = String.Empty
    Private _noml3 As String = String.Empty
    Private _noml4 As String = String.Empty
    Private _noml5 As String = String.Empty

    ''' <summary>
    ''' Both arrays hold five slots, indices 0 to 4. A slot is set only when its CFWL or NOML getter
    ''' does a fresh read, so until then coefficients stay 0 and names stay Nothing.
    ''' </summary>
    Private LambdaCoeff(0 To 4) As Double
    Private LambdaNames(0 To 4) As String

    Private _selectedgain As Integer = 0

    ''' <summary>
    ''' Only stores the handle; no device traffic happens until a property is read.
    ''' </summary>
    Public Sub New(ByVal com_handle As Integer)
        ' este constructor requiere el argumento com_handle que determina el objeto del puerto serie al cual se accederá
        COMHDL = com_handle
    End Sub
    ''' <summary>
    ''' Sends Command and returns the raw reply text. If SynchronizationLockException is caught, the
    ''' function ends without a Return, so the caller receives Nothing.
    ''' </summary>
    Function AccessBlockCOM(ByVal Command As String, ByVal Spaces As Integer) As String
        ' Esta funcion retorna los valores correspondientes al pedido eeprom del calorimetro

        Try
            ' Holds one write/read pair per caller at a time, so replies to commands from
            ' different callers on the same handle do not mix. A caller waits until the lock is
            ' free.
            Threading.Monitor.Enter(SerialComLock)
            ' The inner Try/Finally makes sure the lock taken just above is released on every
            ' path, including the Return and any exception thrown by the serial calls.
            Try
                ' Aqui se transmite el comando y se lee la respuesta
                Dim BytesWriten As Integer = 0
                Dim answer As String = ""
                Dim Num_Bytes As Integer = 0
                Dim BytesRead As Integer = 0
                Dim BytesWriten_1 As Integer = 0
                ' Bytes left over from an earlier reply are dropped before the command is sent.
                FT_Purge(COMHDL, FT_PURGE_RX)
                ' enviamos el comando de bloqueo
                FT_Status = FT_Write_String(COMHDL, Command, Command.Length, BytesWriten)
                ' The 50 ms pause gives the device time to answer; only bytes that have arrived by
                ' the end of the pause are counted and read, so a slower reply is cut short.
                Threading.Thread.Sleep(50)
                answer = Space(Spaces)
                ' The queue status call reports how many received bytes are waiting, and the
                ' buffer below is resized to exactly that count, replacing the Spaces-sized
                ' buffer.
                FT_Status = FT_GetQueueStatus(COMHDL, Num_Bytes)
                answer = Space(Num_Bytes)
                ' Reads exactly Num_Bytes characters into answer. When nothing arrived, Num_Bytes
                ' is 0 and answer is an empty string, which the next check treats as a failure.
                FT_Status = FT_Read_String(COMHDL, answer, Num_Bytes, BytesRead)
                ' A reply made only of spaces counts as blank too, as does an empty reply. The
                ' retry clears both the receive and transmit buffers, shows a message, then
                ' repeats the write, wait and read exactly once.
                If String.IsNullOrWhiteSpace(answer) Then
                    FT_Purge(COMHDL, FT_PURGE_RX)
                    FT_Purge(COMHDL, FT_PURGE_TX)
                    ' MessageBox.Show is modal, so the lock stays held and other callers on this
                    ' object wait until the message is dismissed.
                    MessageBox.Show("ERROR ACCESS BLOCK EEPROM")
                    FT_Status = FT_Write_String(COMHDL, Command, Command.Length, BytesWriten)
                    Threading.Thread.Sleep(50)
                    answer = Space(Spaces)
                    FT_Status = FT_GetQueueStatus(COMHDL, Num_Bytes)
                    answer = Space(Num_Bytes)
                    FT_Status = FT_Read_String(COMHDL, answer, Num_Bytes, BytesRead)
                End If

                ' After the single retry the reply is returned whether or not it is still blank;
                ' callers have to check for an empty result.
                Return answer
            Finally
                Threading.Monitor.Exit(SerialComLock)
            End Try
        Catch ex As Threading.SynchronizationLockException
            Console.WriteLine("A SynchronizationLockException occurred. Message:")
            Console.WriteLine(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Cache switch shared by all getters. False makes each getter query the device; True makes
    ''' each one return its stored field. Nothing in this class changes it, so the caller decides
    ''' when the cache is in use.
    ''' </summary>
    Public Property EEPROMRead() As Boolean
        Get
            Return _eepromread
        End Get
        Set(ByVal value As Boolean)
            _eepromread = value
        End Set
    End Property
    Public ReadOnly Property HEADN() As String
        Get
            ' A fresh read stores and returns only the first 8 characters of the reply, so the
            ' cached branch returns the same string.
            If _eepromread = False Then
                _headn = AccessBlockCOM("*HEADN:", 7)
                ' IsNullOrEmpty also covers the Nothing returned after a lock exception. The field
                ' is reset to an empty string, so a later cached read returns empty as well.
                If String.IsNullOrEmpty(_headn) Then
                    MessageBox.Show("ERROR HEADN", "ERROR", MessageBoxButtons.OK)
                    _headn = String.Empty
                    Return _headn
                End If
                ' A reply shorter than 8 characters, but not empty, makes Substring throw.
                _headn = _headn.Substring(0, 8)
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
                ' Same failure handling as HEADN: the field becomes an empty string and is
                ' returned.
                If String.IsNullOrEmpty(_sernu) Then
                    MessageBox.Show("ERROR SERNU", "ERROR", MessageBoxButtons.OK)
                    _sernu = String.Empty
                    Return _sernu
                End If
                ' This branch stores and returns the first 6 characters, as the cached branch
                ' does. A reply shorter than 6 characters throws here.
                _sernu = _sernu.Substring(0, 6)
                Return _sernu
            Else
                Return _sernu
            End If
        End Get
    End Property
    Public ReadOnly Property KEFUN() As Integer
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*KEFUN:", 7)
                If String.IsNullOrEmpty(answer) Then
                    MessageBox.Show("ERROR KEFUN", "ERROR", MessageBoxButtons.OK)
                    ' On a blank reply the previously stored value is returned unchanged, which is
                    ' 0 if KEFUN was never read successfully.
                    Return _kefun
                End If
                ' Only the first character is converted, so a reply starting "27" yields 2.
                ' Convert.ToInt16 throws FormatException if that character is not a digit.
                answer = answer.Substring(0, 1)
                _kefun = Convert.ToInt16(answer)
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
                ' On a blank reply the stored field is cleared to an empty string and returned.
                If String.IsNullOrEmpty(_termi) Then
                    MessageBox.Show("ERROR TERMI", "ERROR", MessageBoxButtons.OK)
                    _termi = String.Empty
                    Return _termi
                End If
                ' Stores and returns the first character only, as the cache does.
                _termi = _termi.Substring(0, 1)
                Return _termi
            Else
                Return _termi
            End If
        End Get
    End Property

    Public ReadOnly Property WSENS() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*WSENS:", 7)
                If String.IsNullOrEmpty(answer) Then MessageBox.Show("ERROR WSENS", "ERROR", MessageBoxButtons.OK)
                ' Remove drops the final character of the reply, so a reply of "12.5X" leaves
                ' "12.5" to parse.
                answer = answer.Remove(answer.Length - 1)
                ' Parsing with InvariantCulture makes "." the decimal separator whatever the
                ' system locale is, so "12.5" gives 12.5 and not 125.
                _wsens = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                Return _wsens
            Else
                Return _wsens
            End If
        End Get
    End Property
    Public ReadOnly Property PMSEW() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*PMSEW:", 7)
                If String.IsNullOrEmpty(answer) Then MessageBox.Show("ERROR PMSEW", "ERROR", MessageBoxButtons.OK)
                answer = answer.Remove(answer.Length - 1)
                ' Same trailing-character removal and invariant parse as WSENS.
                _pmsew = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                Return _pmsew
            Else
                Return _pmsew
            End If
        End Get
    End Property
    ''' <summary>
    ''' Once EEPROMRead is True this returns the stored value of 12 without any port traffic.
    ''' </summary>
    Public ReadOnly Property FSSCH() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*FSSCH:", 7)
                _fssch = 12
                Return _fssch
            Else
                Return _fssch
            End If
        End Get
    End Property
    Public ReadOnly Property KDERP() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*KDERP:", 7)
                ' This getter and the following numeric ones have no blank-reply check, so an
                ' empty or Nothing reply makes Remove throw before parsing.
                answer = answer.Remove(answer.Length - 1)
                _kderp = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                Return _kderp
            Else
                Return _kderp
            End If
        End Get
    End Property
    Public ReadOnly Property HRAPP() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*HRAPP:", 7)
                answer = answer.Remove(answer.Length - 1)
                _hrapp = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                Return _hrapp
            Else
                Return _hrapp
            End If
        End Get
    End Property
    Public ReadOnly Property STHFW() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*STHFW:", 7)
                answer = answer.Remove(answer.Length - 1)
                _sthfw = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                Return _sthfw
            Else
                Return _sthfw
            End If
        End Get
    End Property
    ''' <summary>
    ''' Integer-valued keys are parsed with Convert.ToInt16, so the text must fit the range -32768
    ''' to 32767 or OverflowException is thrown; the result is widened to Integer.
    ''' </summary>
    Public ReadOnly Property HOFTF() As Integer
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*HOFTF:", 7)
                answer = answer.Remove(answer.Length - 1)
                ' Leading and trailing spaces are accepted by the conversion, but any other
                ' non-digit text throws FormatException.
                _hoftf = Convert.ToInt16(answer)
                Return _hoftf
            Else
                Return _hoftf
            End If
        End Get
    End Property
    ''' <summary>
    ''' Same trailing-character removal and invariant-culture parse as the other Double-valued keys.
    ''' </summary>
    Public ReadOnly Property ENOMJ() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*ENOMJ:", 7)
                answer = answer.Remove(answer.Length - 1)
                _enomj = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                Return _enomj
            Else
                Return _enomj
            End If
        End Get
    End Property
    Public ReadOnly Property JSENS() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*JSENS:", 7)
                answer = answer.Remove(answer.Length - 1)
                _jsens = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                Return _jsens
            Else
                Return _jsens
            End If
        End Get
    End Property
    Public ReadOnly Property EMSEJ() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*EMSEJ:", 7)
                answer = answer.Remove(answer.Length - 1)
                _emsej = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                Return _emsej
            Else
                Return _emsej
            End If
        End Get
    End Property
    Public ReadOnly Property FSADJ() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*FSADJ:", 7)
                answer = answer.Remove(answer.Length - 1)
                _fsadj = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsadj
            Else
                Return _fsadj
            End If
        End Get
    End Property
    Public ReadOnly Property FSSCJ() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*FSSCJ:", 7)
                answer = answer.Remove(answer.Length - 1)
                _fsscj = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsscj
            Else
                Return _fsscj
            End If
        End Get
    End Property
    Public ReadOnly Property KDERE() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*KDERE:", 7)
                answer = answer.Remove(answer.Length - 1)
                _kdere = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                Return _kdere
            Else
                Return _kdere
            End If
        End Get
    End Property
    Public ReadOnly Property HRAPE() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*HRAPE:", 7)
                answer = answer.Remove(answer.Length - 1)
                _hrape = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                Return _hrape
            Else
                Return _hrape
            End If
        End Get
    End Property
    Public ReadOnly Property STHEJ() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*STHEJ:", 7)
                answer = answer.Remove(answer.Length - 1)
                _sthej = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                Return _sthej
            Else
                Return _sthej
            End If
        End Get
    End Property
    ''' <summary>
    ''' Parsed like HOFTF, so the value must fit a 16-bit signed integer.
    ''' </summary>
    Public ReadOnly Property HOFTE() As Integer
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*HOFTE:", 7)
                answer = answer.Remove(answer.Length - 1)
                _hofte = Convert.ToInt16(answer)
                Return _hofte
            Else
                Return _hofte
            End If
        End Get
    End Property
    Public ReadOnly Property WTFIT() As Integer
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*WTFIT:", 7)
                answer = answer.Remove(answer.Length - 1)
                _wtfit = Convert.ToInt16(answer)
                Return _wtfit
            Else
                Return _wtfit
            End If
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other integer keys, a conversion failure here is caught and ignored.
    ''' </summary>
    Public ReadOnly Property MTFIT() As Integer
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*MTFIT:", 7)
                answer = answer.Remove(answer.Length - 1)
                Try
                    ' If the conversion throws, _mtfit keeps its previous value, which is 0 if it
                    ' was never set, and that value is returned below.
                    _mtfit = Convert.ToInt16(answer)
                Catch ex As Exception

                End Try

                Return _mtfit
            Else
                Return _mtfit
            End If
        End Get
    End Property
    ''' <summary>
    ''' Same read, trim and invariant parse as the other Double-valued keys; TEMPB below follows the
    ''' same steps.
    ''' </summary>
    Public ReadOnly Property TEMPA() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*TEMPA:", 7)
                answer = answer.Remove(answer.Length - 1)
                _tempa = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                Return _tempa
            Else
                Return _tempa
            End If
        End Get
    End Property
    Public ReadOnly Property TEMPB() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*TEMPB:", 7)
                answer = answer.Remove(answer.Length - 1)
                _tempb = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                Return _tempb
            Else
                Return _tempb
            End If
        End Get
    End Property
    Public ReadOnly Property PNOMW() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*PNOMW:", 7)
                answer = answer.Remove(answer.Length - 1)
                _pnomw = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                Return _pnomw
            Else
                Return _pnomw
            End If
        End Get
    End Property
    Public ReadOnly Property FSADC() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*FSADC:", 7)
                answer = answer.Remove(answer.Length - 1)
                _fsadc = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsadc
            Else
                Return _fsadc
            End If
        End Get
    End Property
    ''' <summary>
    ''' VISCA is the only key converted with ToUInt16: its text must be between 0 and 65535, so a
    ''' reply such as "-1" throws OverflowException.
    ''' </summary>
    Public ReadOnly Property VISCA() As Integer
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*VISCA:", 7)
                answer = answer.Remove(answer.Length - 1)
                ' The unsigned 16-bit result always fits in Integer, so the widening assignment
                ' cannot overflow.
                _visca = Convert.ToUInt16(answer)
                Return _visca
            Else
                Return _visca
            End If
        End Get
    End Property
    Public ReadOnly Property CFWL1() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*CFWL1:", 7)
                answer = answer.Remove(answer.Length - 1)
                _cfwl1 = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                ' Copying into slot 0 is what makes the value visible through LambdaCoefficients;
                ' on a cached read the slot is not touched again.
                LambdaCoeff(0) = _cfwl1
                Return _cfwl1
            Else
                Return _cfwl1
            End If
        End Get
    End Property
    Public ReadOnly Property CFWL2() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*CFWL2:", 7)
                answer = answer.Remove(answer.Length - 1)
                _cfwl2 = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                ' Slot 1 of LambdaCoeff; the CFWL getters each write a fixed slot, so reading them
                ' in any order fills the same positions.
                LambdaCoeff(1) = _cfwl2
                Return _cfwl2
            Else
                Return _cfwl2
            End If
        End Get
    End Property
    Public ReadOnly Property CFWL3() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*CFWL3:", 7)
                answer = answer.Remove(answer.Length - 1)
                _cfwl3 = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                LambdaCoeff(2) = _cfwl3
                Return _cfwl3
            Else
                Return _cfwl3
            End If
        End Get
    End Property
    Public ReadOnly Property CFWL4() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*CFWL4:", 7)
                answer = answer.Remove(answer.Length - 1)
                _cfwl4 = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                LambdaCoeff(3) = _cfwl4
                Return _cfwl4
            Else
                Return _cfwl4
            End If
        End Get
    End Property
    Public ReadOnly Property CFWL5() As Double
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*CFWL5:", 7)
                answer = answer.Remove(answer.Length - 1)
                _cfwl5 = Double.Parse(answer, System.Globalization.CultureInfo.InvariantCulture)
                LambdaCoeff(4) = _cfwl5
                Return _cfwl5
            Else
                Return _cfwl5
            End If
        End Get
    End Property
    ''' <summary>
    ''' The name is the raw reply minus its last character; no trimming or parsing is done, so
    ''' padding in the reply stays in the name.
    ''' </summary>
    Public ReadOnly Property NOML1() As String
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*NOML1:", 7)
                _noml1 = answer.Remove(answer.Length - 1)
                ' Slot 0 of LambdaNames pairs with slot 0 of LambdaCoeff, written by CFWL1.
                LambdaNames(0) = _noml1
                Return _noml1
            Else
                Return _noml1
            End If

        End Get
    End Property
    Public ReadOnly Property NOML2() As String
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*NOML2:", 7)
                _noml2 = answer.Remove(answer.Length - 1)
                LambdaNames(1) = _noml2
                Return _noml2
            Else
                Return _noml2
            End If

        End Get
    End Property
    Public ReadOnly Property NOML3() As String
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*NOML3:", 7)
                _noml3 = answer.Remove(answer.Length - 1)
                LambdaNames(2) = _noml3
                Return _noml3
            Else
                Return _noml3
            End If

        End Get
    End Property
    Public ReadOnly Property NOML4() As String
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*NOML4:", 7)
                _noml4 = answer.Remove(answer.Length - 1)
                LambdaNames(3) = _noml4
                Return _noml4
            Else
                Return _noml4
            End If

        End Get
    End Property
    Public ReadOnly Property NOML5() As String
        Get
            If _eepromread = False Then
                Dim answer As String = AccessBlockCOM("*NOML5:", 7)
                _noml5 = answer.Remove(answer.Length - 1)
                ' Slot 4 of LambdaNames, paired with the coefficient that CFWL5 stores in
                ' LambdaCoeff(4).
                LambdaNames(4) = _noml5
                Return _noml5
            Else
                Return _noml5
            End If

        End Get
    End Property

    ''' <summary>
    ''' Returns the class's own array, not a copy, so a caller that changes an element changes what
    ''' later callers see. Its entries are filled only by fresh CFWL1 to CFWL5 reads.
    ''' </summary>
    Public ReadOnly Property LambdaCoefficients() As Double()
        Get
            Return LambdaCoeff
        End Get
    End Property
    ''' <summary>
    ''' Also returns the internal array itself; entries stay Nothing until the matching NOML getter
    ''' has done a fresh read.
    ''' </summary>
    Public ReadOnly Property Lambda_Names() As String()
        Get
            Return LambdaNames
        End Get
    End Property
End Class
