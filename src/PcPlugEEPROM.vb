''' <summary>
''' Reads named calibration and identification values from a device over a D2XX serial handle,
''' sending one text command per value and caching each result in a private field. Every public
''' getter goes through AccessBlockCOM, which holds a per-instance lock while it purges the receive
''' queue, writes the command, waits 50 ms, reads whatever bytes are queued and, on a blank reply,
''' shows a dialog and sends the command once more. EEPROMRead is the shared switch: while it is
''' False, each getter queries the device and overwrites its field, and once a caller sets it True,
''' every getter returns the stored field without touching the port. The CFWL and NOML getters also
''' copy their results into two five-slot arrays, which LambdaCoefficients and Lambda_Names expose.
''' </summary>
Public Class PcPlugEEPROM

    ''' <summary>
    ''' The lock belongs to this instance, so it only serializes exchanges made through this object.
    ''' Each AccessBlockCOM call holds it from the first purge to the final read, so one command's
    ''' reply cannot be read by another caller's exchange.
    ''' </summary>
    Private SerialComLock As New Object
    ''' <summary>
    ''' The constructor stores the device handle here, and every D2XX call receives it unchanged; it
    ''' is 0 until then.
    ''' </summary>
    Private COMHDL As Integer = 0
    ''' <summary>
    ''' This is the shared gate for every value getter: False means query the device on each read,
    ''' and True means return the field as last stored. No getter in this class changes it; only the
    ''' EEPROMRead setter does.
    ''' </summary>
    Private _eepromread As Boolean = False
    Private _headn As String = String.Empty
    Private _eprom As Integer = Nothing
    Private _sernu As String = String.Empty
    ''' <summary>
    ''' Numeric fields start as Nothing, which for Integer and Double is 0. A getter served from the
    ''' cache before it has ever read, or one that returns early on an empty reply, therefore yields
    ''' 0.
    ''' </summary>
    Private _kefun As Integer = Nothing
    Private _termi As String = String.Empty
    Private _wsens As Double = Nothing
    Private _pmsew As Double = Nothing
    Private _fssch As Double = Nothing
    Private _kderp As Double = Nothing
    Private _hrapp As Double = Nothing
    Private _hoftf As Integer = Nothing
    Private _enomj As Double = Nothing
    Private _jsens As Double = Nothing
    Private _emsej As Double = Nothing
    Private _fsadj As Double = Nothing
    Private _fsscj As Double = Nothing
    Private _kdere As Double = Nothing
    Private _hrape As Double = Nothing
    Private _sthej As Double = Nothing
    Private _hofte As Integer = Nothing
    Private _pnomw As Double = Nothing
    Private _fsadc As Double = Nothing
    Private _visca As Integer = Nothing
    Private _tempa As Double = Nothing
    Private _tempb As Double = Nothing
    Private _pdlin As Integer = Nothing
    Private _pdlfi As Integer = Nothing
    Private _pdlst As Integer = Nothing
    Private _pdsxxx As Integer = Nothing
    Private _sthfw As Double = Nothing
    Private _wtfit As Integer = Nothing
    Private _mtfit As Integer = Nothing
    Private _cfwl1 As Double = Nothing
    Private _cfwl2 As Double = Nothing
    Private _cfwl3 As Double = Nothing
    Private _cfwl4 As Double = Nothing
    Private _cfwl5 As Double = Nothing
    Private _noml1 As String = String.Empty
    Private _noml2 As String = String.Empty
    Private _noml3 As String = String.Empty
    Private _noml4 As String = String.Empty
    Private _noml5 As String = String.Empty

    ''' <summary>
    ''' Slots 0 to 4 are filled only by CFWL1 to CFWL5, in that order, and only when they query the
    ''' device. A slot stays 0 until its getter has run with EEPROMRead False.
    ''' </summary>
    Private LambdaCoeff(0 To 4) As Double
    ''' <summary>
    ''' NOML1 to NOML5 fill this in the same slot order. An unread slot stays Nothing, because a new
    ''' String array starts with null entries.
    ''' </summary>
    Private LambdaNames(0 To 4) As String
    Private _selectedgain As Integer = Nothing



    ''' <summary>
    ''' Only the handle is stored here; no port traffic happens until a getter or AccessBlockCOM is
    ''' called.
    ''' </summary>
    Public Sub New(ByVal com_handle As Integer)
        COMHDL = com_handle
    End Sub

    ''' <summary>
    ''' Sends one command and returns the raw reply text, including its final character, which most
    ''' getters then drop before parsing.
    ''' </summary>
    Public Function AccessBlockCOM(ByVal Command As String, ByVal Spaces As Integer) As String
        Try
            ' A caller waits until any other exchange on the same handle has finished, so the
            ' exchange below always runs with the lock held.
            System.Threading.Monitor.Enter(Me.SerialComLock)

            Try
                Dim BytesWritten As Integer = 0
                Dim BytesReadBuff As String = ""
                Dim BytesToRead As Integer = 0
                Dim BytesRead As Integer = 0
                Dim Timeout As Integer = 0

                ' Bytes left over from an earlier reply are dropped before the command is sent.
                D2XX_Unit_NET.FT_Purge(COMHDL, FT_PURGE_RX)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(COMHDL, Command, Command.Length, BytesWritten)
                ' This fixed 50 ms wait is all the time the device gets to answer. Only bytes
                ' already queued after it are read, so a slower or longer reply is cut short, and
                ' its remainder is purged at the start of the next exchange.
                System.Threading.Thread.Sleep(50)
                BytesReadBuff = Space(Spaces)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(COMHDL, BytesToRead)
                ' The buffer is sized from the queue count just read, so the returned string has
                ' exactly the queued length. With nothing queued it is an empty string, which
                ' leads into the retry branch below.
                BytesReadBuff = Space(BytesToRead)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(COMHDL, BytesReadBuff, BytesToRead, BytesRead)

                ' A reply made only of spaces also counts as blank. Both queues are purged, and
                ' the modal dialog then blocks this thread until it is dismissed, with the lock
                ' still held.
                If (String.IsNullOrWhiteSpace(BytesReadBuff)) Then
                    D2XX_Unit_NET.FT_Purge(COMHDL, FT_PURGE_RX)
                    D2XX_Unit_NET.FT_Purge(COMHDL, FT_PURGE_TX)

                    MessageBox.Show("ERROR ACCESS BLOCK EEPROM")

                    ' The retry reuses the same command and the same 50 ms wait, and it happens
                    ' only once. Nothing checks the second reply, so it is returned even if it is
                    ' also empty or blank.
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(COMHDL, Command, Command.Length, BytesWritten)
                    System.Threading.Thread.Sleep(50)
                    BytesReadBuff = Space(Spaces)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(COMHDL, BytesToRead)
                    BytesReadBuff = Space(BytesToRead)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(COMHDL, BytesReadBuff, BytesToRead, BytesRead)
                End If


                Return BytesReadBuff
            Finally
                ' This runs on every exit, including the Return above, so the lock is released
                ' even when a D2XX call throws.
                System.Threading.Monitor.Exit(Me.SerialComLock)
            End Try
        Catch ex As System.Threading.SynchronizationLockException
            Console.WriteLine("A SynchronizationLockException occurred. Message:")
            Console.WriteLine(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Setting True makes every getter return its stored field without port traffic. Setting False
    ''' makes the next read of each getter query the device again and overwrite its field.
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
            If Not _eepromread Then
                ' The stored field keeps at most the first 8 characters of the reply, the same
                ' value that is returned once EEPROMRead is True.
                _headn = AccessBlockCOM("*HEADN:", 7)
                If String.IsNullOrEmpty(_headn) Then
                    MessageBox.Show("ERROR HEADN", "ERROR", MessageBoxButtons.OK)
                End If
                ' The dialog above does not stop execution. A reply shorter than 8 characters
                ' is kept whole.
                _headn = _headn.Substring(0, Math.Min(8, _headn.Length))
                Return _headn
            Else
                Return _headn
            End If
        End Get
    End Property

    Public ReadOnly Property SERNU() As String
        Get
            If Not _eepromread Then
                _sernu = AccessBlockCOM("*SERNU:", 7)
                If String.IsNullOrEmpty(_sernu) Then
                    MessageBox.Show("ERROR SERNU", "ERROR", MessageBoxButtons.OK)
                    ' The empty value is also written to the field, so once EEPROMRead is set True
                    ' this getter keeps returning the empty string.
                    _sernu = String.Empty
                    Return _sernu
                End If
                ' This needs at least 6 characters. The cached value is the same 6 characters.
                _sernu = _sernu.Substring(0, 6)
                Return _sernu
            Else
                Return _sernu
            End If
        End Get
    End Property

    Public ReadOnly Property KEFUN() As Integer
        Get
            If Not _eepromread Then
                Dim AUX As String = AccessBlockCOM("*KEFUN:", 7)
                If String.IsNullOrEmpty(AUX) Then
                    MessageBox.Show("ERROR KEFUN", "ERROR", MessageBoxButtons.OK)
                    ' On an empty reply the field is left as it was, so the earlier value, or 0,
                    ' is returned and stays cached.
                    Return _kefun
                End If

                ' Only the first character is parsed, so a reply of "3" followed by anything gives
                ' 3. A first character that is not a digit makes Convert.ToInt16 throw
                ' FormatException.
                AUX = AUX.Substring(0, 1)
                _kefun = Convert.ToInt16(AUX)
                Return _kefun
            Else
                Return _kefun
            End If
        End Get
    End Property


    Public ReadOnly Property TERMI() As String
        Get
            If Not _eepromread Then
                _termi = AccessBlockCOM("*TERMI:", 7)
                If String.IsNullOrEmpty(_termi) Then
                    MessageBox.Show("ERROR TERMI", "ERROR", MessageBoxButtons.OK)
                    ' As in SERNU, the empty value is stored, so it is also what the cache returns
                    ' later.
                    _termi = String.Empty
                    Return _termi
                End If
                ' This returns one character, both while fresh and once cached.
                _termi = _termi.Substring(0, 1)
                Return _termi
            Else
                Return _termi
            End If
        End Get
    End Property

    Public ReadOnly Property WSENS() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*WSENS:", 7)
                If String.IsNullOrEmpty(aux) Then
                    MessageBox.Show("ERROR WSENS", "ERROR", MessageBoxButtons.OK)
                    ' The field is not updated on an empty reply, so the previous value, or 0, is
                    ' returned.
                    Return _wsens
                End If

                ' The final character of the reply is dropped before parsing.
                aux = aux.Remove(aux.Length - 1)
                ' Invariant culture fixes the decimal point as ".", so parsing does not depend on
                ' the machine's regional settings. This overload also allows thousands separators,
                ' so a reply of "1,25" plus its final character parses to 125, not 1.25. Text that
                ' is not a number throws FormatException, and the field keeps its old value.
                _wsens = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _wsens
            Else
                Return _wsens
            End If
        End Get
    End Property

    Public ReadOnly Property PMSEW() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*PMSEW:", 7)
                If String.IsNullOrEmpty(aux) Then
                    MessageBox.Show("ERROR PMSEW", "ERROR", MessageBoxButtons.OK)
                    Return _pmsew
                End If

                aux = aux.Remove(aux.Length - 1)
                _pmsew = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _pmsew
            Else
                Return _pmsew
            End If
        End Get
    End Property

    Public ReadOnly Property FSSCH() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*FSSCH:", 7)
                If String.IsNullOrEmpty(aux) Then
                    MessageBox.Show("ERROR FSSCH", "ERROR", MessageBoxButtons.OK)
                    Return _fssch
                End If

                aux = aux.Remove(aux.Length - 1)
                _fssch = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _fssch
            Else
                Return _fssch
            End If
        End Get
    End Property

    Public ReadOnly Property KDERP() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*KDERP:", 7)

                ' Unlike WSENS, PMSEW and FSSCH, nothing tests for an empty reply here or in any
                ' later getter. An empty string makes Remove(-1) throw
                ' ArgumentOutOfRangeException, a Nothing reply throws NullReferenceException, and
                ' either exception reaches the caller with the field unchanged.
                aux = aux.Remove(aux.Length - 1)
                _kderp = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _kderp
            Else
                Return _kderp
            End If
        End Get
    End Property

    Public ReadOnly Property HRAPP() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*HRAPP:", 7)

                aux = aux.Remove(aux.Length - 1)
                _hrapp = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _hrapp
            Else
                Return _hrapp
            End If
        End Get
    End Property

    Public ReadOnly Property STHFW() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*STHFW:", 7)

                aux = aux.Remove(aux.Length - 1)
                _sthfw = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _sthfw
            Else
                Return _sthfw
            End If
        End Get
    End Property

    Public ReadOnly Property HOFTF() As Integer
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*HOFTF:", 7)

                aux = aux.Remove(aux.Length - 1)
                ' Convert.ToInt16 parses with the current culture and accepts only -32768 to
                ' 32767. A larger number throws OverflowException, and a decimal such as "1.5"
                ' throws FormatException. The Int16 result is widened into the Integer field.
                _hoftf = Convert.ToInt16(aux)
                Return _hoftf
            Else
                Return _hoftf
            End If
        End Get
    End Property

    Public ReadOnly Property ENOMJ() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*ENOMJ:", 7)

                aux = aux.Remove(aux.Length - 1)
                _enomj = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _enomj
            Else
                Return _enomj
            End If
        End Get
    End Property

    Public ReadOnly Property JSENS() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*JSENS:", 7)

                aux = aux.Remove(aux.Length - 1)
                _jsens = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _jsens
            Else
                Return _jsens
            End If
        End Get
    End Property

    Public ReadOnly Property EMSEJ() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*EMSEJ:", 7)

                aux = aux.Remove(aux.Length - 1)
                _emsej = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _emsej
            Else
                Return _emsej
            End If
        End Get
    End Property

    Public ReadOnly Property FSADJ() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*FSADJ:", 7)

                aux = aux.Remove(aux.Length - 1)
                _fsadj = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsadj
            Else
                Return _fsadj
            End If
        End Get
    End Property


    Public ReadOnly Property FSSCJ() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*FSSCJ:", 7)

                aux = aux.Remove(aux.Length - 1)
                _fsscj = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsscj
            Else
                Return _fsscj
            End If
        End Get
    End Property

    Public ReadOnly Property KDERE() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*KDERE:", 7)

                aux = aux.Remove(aux.Length - 1)
                _kdere = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _kdere
            Else
                Return _kdere
            End If
        End Get
    End Property

    Public ReadOnly Property HRAPE() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*HRAPE:", 7)

                aux = aux.Remove(aux.Length - 1)
                _hrape = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _hrape
            Else
                Return _hrape
            End If
        End Get
    End Property


    Public ReadOnly Property STHEJ() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*STHEJ:", 7)

                aux = aux.Remove(aux.Length - 1)
                _sthej = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _sthej
            Else
                Return _sthej
            End If
        End Get
    End Property


    Public ReadOnly Property HOFTE() As Integer
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*HOFTE:", 7)

                aux = aux.Remove(aux.Length - 1)
                _hofte = Convert.ToInt16(aux)
                Return _hofte
            Else
                Return _hofte
            End If
        End Get
    End Property


    Public ReadOnly Property WTFIT() As Integer
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*WTFIT:", 7)

                aux = aux.Remove(aux.Length - 1)
                _wtfit = Convert.ToInt16(aux)
                Return _wtfit
            Else
                Return _wtfit
            End If
        End Get
    End Property


    Public ReadOnly Property MTFIT() As Integer
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*MTFIT:", 7)

                aux = aux.Remove(aux.Length - 1)
                Try
                    ' A failed conversion is swallowed here, so the field keeps its previous value
                    ' (0 if never read), and that value is returned as if it had just been read.
                    _mtfit = Convert.ToInt16(aux)
                Catch ex As Exception

                End Try

                Return _mtfit
            Else
                Return _mtfit
            End If
        End Get
    End Property

    Public ReadOnly Property TEMPA() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*TEMPA:", 7)

                aux = aux.Remove(aux.Length - 1)
                _tempa = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _tempa
            Else
                Return _tempa
            End If
        End Get
    End Property

    Public ReadOnly Property TEMPB() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*TEMPB:", 7)

                aux = aux.Remove(aux.Length - 1)
                _tempb = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _tempb
            Else
                Return _tempb
            End If
        End Get
    End Property

    Public ReadOnly Property PNOMW() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*PNOMW:", 7)

                aux = aux.Remove(aux.Length - 1)
                _pnomw = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _pnomw
            Else
                Return _pnomw
            End If
        End Get
    End Property

    Public ReadOnly Property FSADC() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*FSADC:", 7)

                aux = aux.Remove(aux.Length - 1)
                _fsadc = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsadc
            Else
                Return _fsadc
            End If
        End Get
    End Property

    Public ReadOnly Property VISCA() As Integer
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*VISCA:", 7)

                aux = aux.Remove(aux.Length - 1)
                ' ToUInt16 accepts 0 to 65535, so a negative reply throws OverflowException, while
                ' values above 32767 are kept. The result widens into the Integer field.
                _visca = Convert.ToUInt16(aux)
                Return _visca
            Else
                Return _visca
            End If
        End Get
    End Property

    ' AGREGADO PARA LAMBDAS
    Public ReadOnly Property CFWL1() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*CFWL1:", 7)

                aux = aux.Remove(aux.Length - 1)
                _cfwl1 = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                ' The value is copied into the shared array only on a fresh read. While EEPROMRead
                ' is True this slot is not refreshed, so it holds whatever the last fresh read
                ' stored.
                LambdaCoeff(0) = _cfwl1
                Return _cfwl1
            Else
                Return _cfwl1
            End If
        End Get
    End Property

    Public ReadOnly Property CFWL2() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*CFWL2:", 7)

                aux = aux.Remove(aux.Length - 1)
                _cfwl2 = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                LambdaCoeff(1) = _cfwl2
                Return _cfwl2
            Else
                Return _cfwl2
            End If
        End Get
    End Property

    Public ReadOnly Property CFWL3() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*CFWL3:", 7)

                aux = aux.Remove(aux.Length - 1)
                _cfwl3 = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                LambdaCoeff(2) = _cfwl3
                Return _cfwl3
            Else
                Return _cfwl3
            End If
        End Get
    End Property

    Public ReadOnly Property CFWL4() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*CFWL4:", 7)

                aux = aux.Remove(aux.Length - 1)
                _cfwl4 = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                LambdaCoeff(3) = _cfwl4
                Return _cfwl4
            Else
                Return _cfwl4
            End If
        End Get
    End Property

    Public ReadOnly Property CFWL5() As Double
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*CFWL5:", 7)

                aux = aux.Remove(aux.Length - 1)
                _cfwl5 = Double.Parse(aux, System.Globalization.CultureInfo.InvariantCulture)
                LambdaCoeff(4) = _cfwl5
                Return _cfwl5
            Else
                Return _cfwl5
            End If
        End Get
    End Property

    Public ReadOnly Property NOML1() As String
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*NOML1:", 7)

                ' The name is the reply minus its final character, with no parsing, so every other
                ' character, spaces included, is kept as sent.
                _noml1 = aux.Remove(aux.Length - 1)
                LambdaNames(0) = _noml1
                Return _noml1
            Else
                Return _noml1
            End If
        End Get
    End Property

    Public ReadOnly Property NOML2() As String
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*NOML2:", 7)

                _noml2 = aux.Remove(aux.Length - 1)
                ' As with the coefficients, the array slot changes only when this getter actually
                ' queries the device.
                LambdaNames(1) = _noml2
                Return _noml2
            Else
                Return _noml2
            End If
        End Get
    End Property

    Public ReadOnly Property NOML3() As String
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*NOML3:", 7)

                _noml3 = aux.Remove(aux.Length - 1)
                LambdaNames(2) = _noml3
                Return _noml3
            Else
                Return _noml3
            End If
        End Get
    End Property

    Public ReadOnly Property NOML4() As String
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*NOML4:", 7)

                _noml4 = aux.Remove(aux.Length - 1)
                LambdaNames(3) = _noml4
                Return _noml4
            Else
                Return _noml4
            End If
        End Get
    End Property

    Public ReadOnly Property NOML5() As String
        Get
            If Not _eepromread Then
                Dim aux As String = AccessBlockCOM("*NOML5:", 7)

                _noml5 = aux.Remove(aux.Length - 1)
                LambdaNames(4) = _noml5
                Return _noml5
            Else
                Return _noml5
            End If
        End Get
    End Property

    ' FIN LAMBDAS

    Public ReadOnly Property PCPlug_Set_Gain() As Integer
        Get
            If Not _eepromread Then
                ' This sends "*X1D:" and keeps only the first character of the reply instead of
                ' dropping the final one, so a reply starting with "2" gives 2. An empty reply
                ' makes Substring throw ArgumentOutOfRangeException.
                Dim aux As String = AccessBlockCOM("*X1D:", 1)
                aux = aux.Substring(0, 1)
                _selectedgain = Convert.ToInt16(aux)
                Return _selectedgain
            Else
                Return _selectedgain
            End If

        End Get
    End Property

    Public ReadOnly Property LambdaCoefficients As Double()
        Get
            ' This returns the array object itself rather than a copy. A caller holding it sees
            ' later CFWL reads, and any change the caller makes lands in this instance's array.
            Return LambdaCoeff
        End Get
    End Property

    Public ReadOnly Property Lambda_Names As String()
        Get
            ' Lambda_Names shares its array in the same way as LambdaCoefficients, and entries for
            ' names not yet read are Nothing.
            Return LambdaNames
        End Get
    End Property
End Class
