' Reads identity and calibration fields from a device's EEPROM over a serial handle, sending one
' text command per field and keeping each parsed value in a private field. Each field getter sends
' its command through AccessBlockCOM, which holds a lock while it sends the command, waits 50 ms
' and reads whatever bytes are queued. While EEPROMRead is False, every getter call queries the
' device again and overwrites its field. Once a caller sets it True, the getters return the stored
' values without using the port. Callers therefore read the fields they need first and then set
' EEPROMRead to True.
Option Explicit On
Option Strict On
Imports System.Threading

Public Class PcLinkEEPROM

    ''' <summary>
    ''' Held for the whole send, wait and read exchange in AccessBlockCOM, so two threads cannot
    ''' interleave commands and read each other's replies on the shared handle.
    ''' </summary>
    Private ReadOnly SerialComLock As New Object()


    ''' <summary>
    ''' Handle given to the constructor and passed to each FT_ call; this class does not open or
    ''' close it.
    ''' </summary>
    Private COMHDL As Int32 = 0
    ''' <summary>
    ''' Cache switch for all field getters; nothing in this class sets it except the EEPROMRead
    ''' setter.
    ''' </summary>
    Private _eepromread As Boolean = False
    Private _headn As String = String.Empty
    Private _eprom As Int32 = 0
    Private _sernu As String = String.Empty
    Private _kefun As Int32 = 0
    Private _termi As String = String.Empty
    Private _wsens As Double = 0.0
    Private _pmsew As Double = 0.0
    Private _fssch As Double = 0.0
    Private _hoftf As Int32 = 0
    Private _enomj As Double = 0.0
    Private _jsens As Double = 0.0
    Private _emsej As Double = 0.0
    Private _fsadj As Double = 0.0
    Private _fsscj As Double = 0.0
    Private _kdere As Double = 0.0
    Private _hrape As Double = 0.0
    Private _sthej As Double = 0.0
    Private _hofte As Int32 = 0
    Private _pnomw As Double = 0.0
    Private _fsadc As Double = 0.0
    Private _visca As Int32 = 0
    Private _sthfw As Double = 0.0
    Private _wtfit As Integer = 0
    Private _mtfit As Integer = 0
    ''' <summary>
    ''' Six slots, indices 0 to 5, filled by LambdaCoefficients from SETLAM commands 1 to 6.
    ''' </summary>
    Private LambdaCoeff(5) As Double
    Private _selectedgain As Int32 = 0

    ''' <summary>
    ''' Stores the handle only; no I/O happens until a getter runs.
    ''' </summary>
    Public Sub New(com_handle As Int32)
        COMHDL = com_handle
    End Sub

    ''' <summary>
    ''' Returns the raw reply text for Command, or the reply to a single resend if the first read is
    ''' blank. The number of characters read is the count of bytes queued after the 50 ms wait, so a
    ''' reply still arriving at that moment comes back cut short. If a SynchronizationLockException
    ''' is caught, its message goes to the console and the function returns Nothing.
    ''' </summary>
    Public Function AccessBlockCOM(Command As String, Spaces As Int32) As String

        Try
            ' Entered before the inner Try, so the Finally runs Monitor.Exit only after the lock
            ' is actually held.
            Monitor.Enter(SerialComLock)
            Try


                Dim BW As Int32 = 0
                Dim EEPROM_DATA As String = ""
                Dim RxQueue As Int32 = 0
                Dim BR As Int32 = 0
                Dim test As Integer = 0

                ' Bytes left over from an earlier reply are dropped before the command is sent.
                FT_Purge(COMHDL, FT_PURGE_RX)
                FT_Status = FT_Write_String(COMHDL, Command, Command.Length, BW)
                ' Gives the device 50 ms to answer; bytes that arrive later stay queued until the
                ' next call's purge drops them.
                Thread.Sleep(50)
                EEPROM_DATA = Space(Spaces)
                ' RxQueue receives the number of bytes waiting, and the buffer is resized to
                ' exactly that length, so with nothing queued the read yields an empty string.
                FT_Status = FT_GetQueueStatus(COMHDL, RxQueue)
                EEPROM_DATA = Space(RxQueue)
                FT_Status = FT_Read_String(COMHDL, EEPROM_DATA, RxQueue, BR)
                ' A blank or whitespace-only reply clears both directions, shows a blocking
                ' message box and retries once; the second reply is returned as it is, even if it
                ' is blank too.
                If String.IsNullOrWhiteSpace(EEPROM_DATA) Then
                    FT_Purge(COMHDL, FT_PURGE_RX)
                    FT_Purge(COMHDL, FT_PURGE_TX)
                    MessageBox.Show("ERROR ACCESS BLOCK EEPROM")
                    FT_Status = FT_Write_String(COMHDL, Command, Command.Length, BW)
                    Thread.Sleep(50)
                    EEPROM_DATA = Space(Spaces)
                    FT_Status = FT_GetQueueStatus(COMHDL, RxQueue)
                    EEPROM_DATA = Space(RxQueue)
                    FT_Status = FT_Read_String(COMHDL, EEPROM_DATA, RxQueue, BR)
                End If
                Return EEPROM_DATA
            Finally
                Monitor.Exit(SerialComLock)
            End Try
        Catch e As SynchronizationLockException
            Console.WriteLine("A SynchronizationLockException occurred. Message:")
            Console.WriteLine(e.Message)
        End Try

    End Function

    ' Set Functions creates a public access to the private _eepromRead
    Public Property EEPROMRead() As Boolean
        Get
            Return _eepromread
        End Get
        Set(ByVal value As Boolean)
            ' Setting True freezes the getters on their stored values; setting False makes the
            ' next getter calls query the device again.
            _eepromread = value
        End Set
    End Property

    Public ReadOnly Property HEADN() As String
        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                _headn = AccessBlockCOM("*HEADN:", 7) 'File HEADN from the eeprom
                ' An empty reply resets the field and returns an empty string instead of throwing.
                If (String.IsNullOrEmpty(_headn)) Then
                    MessageBox.Show("ERROR HEADN", "ERROR", MessageBoxButtons.OK)
                    _headn = String.Empty
                    Return _headn
                End If
                ' The stored field and the returned value are both cut to 8 characters. A reply
                ' shorter than 8 characters, but not empty, throws here.
                _headn = _headn.Substring(0, 8)
                Return _headn 'Return HEADN
            Else
                Return _headn 'Return HEADN
            End If
        End Get
    End Property

    Public ReadOnly Property SERNU() As String
        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                _sernu = AccessBlockCOM("*SERNU:", 7)
                If (String.IsNullOrEmpty(_sernu)) Then
                    MessageBox.Show("ERROR SERNU", "ERROR", MessageBoxButtons.OK)
                    _sernu = String.Empty
                    Return _sernu
                End If
                ' Keeps the first 6 characters; a non-empty reply shorter than 6 throws
                ' ArgumentOutOfRangeException.
                _sernu = _sernu.Substring(0, 6)
                Return _sernu
            Else
                Return _sernu
            End If
        End Get
    End Property

    Public ReadOnly Property KEFUN() As Int32
        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                Dim tempo As String = AccessBlockCOM("*KEFUN:", 7)
                If (String.IsNullOrEmpty(tempo)) Then
                    MessageBox.Show("ERROR KEFUN", "ERROR", MessageBoxButtons.OK)
                    ' An empty reply returns the previously stored value, which is 0 if nothing
                    ' was read yet.
                    Return _kefun
                End If
                tempo = tempo.Substring(0, 1)
                ' Only the first character is converted, so a reply beginning with "3" gives 3,
                ' and a non-digit first character throws FormatException.
                _kefun = Convert.ToInt16(tempo)
                Return _kefun
            Else
                Return _kefun
            End If
        End Get
    End Property


    Public ReadOnly Property TERMI() As String
        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                _termi = AccessBlockCOM("*TERMI:", 7)
                If (String.IsNullOrEmpty(_termi)) Then
                    MessageBox.Show("ERROR TERMI", "ERROR", MessageBoxButtons.OK)
                    _termi = String.Empty
                    Return _termi
                End If
                ' Keeps only the first character of the reply.
                _termi = _termi.Substring(0, 1)
                Return _termi
            Else
                Return _termi
            End If
        End Get
    End Property

    Public ReadOnly Property WSENS() As Double
        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                Dim temp As String = AccessBlockCOM("*WSENS:", 7)
                ' The message box does not stop the getter: an empty reply still reaches Remove,
                ' where Length - 1 is -1 and an exception is thrown.
                If (String.IsNullOrEmpty(temp)) Then MessageBox.Show("ERROR WSENS", "ERROR", MessageBoxButtons.OK)
                ' Drops the reply's last character before parsing; a four-character reply made of
                ' "2.5" and one trailing character becomes "2.5".
                temp = temp.Remove(temp.Length - 1)
                ' InvariantCulture makes "." the decimal separator whatever the PC's regional
                ' settings, so "2.5" parses to 2.5 on any system.
                _wsens = Double.Parse(temp, System.Globalization.CultureInfo.InvariantCulture)
                Return _wsens
            Else
                Return _wsens
            End If
        End Get

    End Property
    Public ReadOnly Property PMSEW() As Double
        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                Dim temp As String = AccessBlockCOM("*PMSEW:", 7)
                If (String.IsNullOrEmpty(temp)) Then MessageBox.Show("ERROR PMSEW", "ERROR", MessageBoxButtons.OK)
                temp = temp.Remove(temp.Length - 1)
                _pmsew = Double.Parse(temp, System.Globalization.CultureInfo.InvariantCulture)
                Return _pmsew
            Else
                Return _pmsew
            End If
        End Get

    End Property

    Public ReadOnly Property FSSCH() As Double
        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                Dim temp As String = AccessBlockCOM("*FSSCH:", 7)
                If (String.IsNullOrEmpty(temp)) Then MessageBox.Show("ERROR FSSCH", "ERROR", MessageBoxButtons.OK)
                temp = temp.Remove(temp.Length - 1)
                _fssch = Double.Parse(temp, System.Globalization.CultureInfo.InvariantCulture)
                Return _fssch
            Else
                Return _fssch
            End If
        End Get

    End Property
    Public ReadOnly Property STHFW() As Double
        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                Dim temp As String = AccessBlockCOM("*STHFW:", 7)
                ' There is no empty-reply check here: an empty reply throws at Remove, and a
                ' Nothing reply from a lock failure throws NullReferenceException.
                temp = temp.Remove(temp.Length - 1)
                _sthfw = Double.Parse(temp, System.Globalization.CultureInfo.InvariantCulture)
                Return _sthfw
            Else
                Return _sthfw
            End If
        End Get
    End Property


    Public ReadOnly Property HOFTF() As Int32
        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                Dim temp As String = AccessBlockCOM("*HOFTF:", 7)
                temp = temp.Remove(temp.Length - 1)
                ' Convert.ToInt16 accepts -32768 to 32767 before the value widens to Int32; a
                ' larger value throws OverflowException, and text such as "12.5" throws
                ' FormatException.
                _hoftf = Convert.ToInt16(temp)
                Return _hoftf
            Else
                Return _hoftf
            End If
        End Get
    End Property

    ''' <summary>
    ''' Uses the same trim-and-parse steps as WSENS, but shows no message on an empty reply.
    ''' </summary>
    Public ReadOnly Property ENOMJ() As Double

        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                Dim temp As String = AccessBlockCOM("*ENOMJ:", 7)
                temp = temp.Remove(temp.Length - 1)
                _enomj = Double.Parse(temp, System.Globalization.CultureInfo.InvariantCulture)
                Return _enomj
            Else
                Return _enomj
            End If
        End Get

    End Property


    Public ReadOnly Property JSENS() As Double

        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                Dim temp As String = AccessBlockCOM("*JSENS:", 7)
                temp = temp.Remove(temp.Length - 1)
                _jsens = Double.Parse(temp, System.Globalization.CultureInfo.InvariantCulture)
                Return _jsens
            Else
                Return _jsens
            End If
        End Get

    End Property

    Public ReadOnly Property EMSEJ() As Double

        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                Dim temp As String = AccessBlockCOM("*EMSEJ:", 7)
                temp = temp.Remove(temp.Length - 1)
                _emsej = Double.Parse(temp, System.Globalization.CultureInfo.InvariantCulture)
                Return _emsej
            Else
                Return _emsej
            End If
        End Get

    End Property

    Public ReadOnly Property FSADJ() As Double

        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                Dim temp As String = AccessBlockCOM("*FSADJ:", 7)
                temp = temp.Remove(temp.Length - 1)
                _fsadj = Double.Parse(temp, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsadj
            Else
                Return _fsadj
            End If
        End Get

    End Property


    Public ReadOnly Property FSSCJ() As Double

        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                Dim temp As String = AccessBlockCOM("*FSSCJ:", 7)
                temp = temp.Remove(temp.Length - 1)
                _fsscj = Double.Parse(temp, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsscj
            Else
                Return _fsscj
            End If
        End Get

    End Property

    ''' <summary>
    ''' Uses the same trim and invariant parse as the other Double getters; any parse failure
    ''' reaches the caller.
    ''' </summary>
    Public ReadOnly Property STHEJ() As Double
        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                Dim temp As String = AccessBlockCOM("*STHEJ:", 7)
                temp = temp.Remove(temp.Length - 1)
                _sthej = Double.Parse(temp, System.Globalization.CultureInfo.InvariantCulture)
                Return _sthej
            Else
                Return _sthej
            End If
        End Get
    End Property

    Public ReadOnly Property HOFTE() As Int32
        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                Dim temp As String = AccessBlockCOM("*HOFTE:", 7)
                temp = temp.Remove(temp.Length - 1)
                ' Has the same Int16 range and exceptions as HOFTF.
                _hofte = Convert.ToInt16(temp)
                Return _hofte
            Else
                Return _hofte
            End If
        End Get
    End Property

    ''' <summary>
    ''' Unlike MTFIT, a failed conversion here propagates to the caller.
    ''' </summary>
    Public ReadOnly Property WTFIT() As Int32
        Get
            If Not _eepromread Then
                Dim temp As String = AccessBlockCOM("*WTFIT:", 7)
                temp = temp.Remove(temp.Length - 1)
                _wtfit = Convert.ToInt16(temp)
                Return _wtfit
            End If
            Return _wtfit
        End Get
    End Property

    Public ReadOnly Property MTFIT() As Int32
        Get
            If Not _eepromread Then
                Dim temp As String = AccessBlockCOM("*MTFIT:", 7)
                temp = temp.Remove(temp.Length - 1)
                ' A conversion failure is swallowed, leaving _mtfit at its last value (0 if never
                ' set). Failures in Remove above still throw because they sit outside this Try.
                Try
                    _mtfit = Convert.ToInt16(temp)
                Catch ex As Exception
                End Try
                Return _mtfit
            End If
            Return _mtfit
        End Get
    End Property

    Public ReadOnly Property PNOMW() As Double
        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                Dim temp As String = AccessBlockCOM("*PNOMW:", 7)
                temp = temp.Remove(temp.Length - 1)
                _pnomw = Double.Parse(temp, System.Globalization.CultureInfo.InvariantCulture)
                Return _pnomw
            Else
                Return _pnomw
            End If
        End Get
    End Property


    Public ReadOnly Property FSADC() As Double
        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                Dim temp As String = AccessBlockCOM("*FSADC:", 7)
                temp = temp.Remove(temp.Length - 1)
                _fsadc = Double.Parse(temp, System.Globalization.CultureInfo.InvariantCulture)
                Return _fsadc
            Else
                Return _fsadc
            End If
        End Get
    End Property


    Public ReadOnly Property VISCA() As Int32
        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                Dim temp As String = AccessBlockCOM("*VISCA:", 7)
                temp = temp.Remove(temp.Length - 1)
                ' Convert.ToUInt16 accepts 0 to 65535, so a negative reply throws
                ' OverflowException; the result widens to Int32 without loss.
                _visca = Convert.ToUInt16(temp)
                Return _visca
            Else
                Return _visca
            End If
        End Get
    End Property

    Public ReadOnly Property PCPlug_Set_Gain() As Int32
        Get
            If (_eepromread = False) Then 'Verifying if the eeprom has been already read or not 
                ' Takes the first character of the reply to "*X1D:" as a single-digit gain number;
                ' the trailing-character trim used by the other numeric getters is not applied.
                Dim temp As String = AccessBlockCOM("*X1D:", 1)
                temp = temp.Substring(0, 1)
                _selectedgain = Convert.ToInt16(temp)
                Return _selectedgain
            Else
                Return _selectedgain
            End If
        End Get

    End Property
    ''' <summary>
    ''' Sends six commands, "*SETLAM 1:" to "*SETLAM 6:", and turns each reply into a flag: a first
    ''' character of "o" gives 1.0, while "n" or any other character gives 0.0. The getter returns
    ''' the field array itself, so changes a caller makes to it stay in the stored values. With
    ''' EEPROMRead True, it returns the last stored flags, which are all 0.0 if never queried.
    ''' </summary>
    Public ReadOnly Property LambdaCoefficients() As Double()
        Get
            If Not _eepromread Then

                Dim li_lignes As String = String.Empty
                For counter As Integer = 1 To 6

                    ' counter is joined into the text, so pass 3 sends "*SETLAM 3:" and its flag
                    ' lands at index 2.
                    li_lignes = AccessBlockCOM("*SETLAM " & counter & ":", 4)

                    ' An empty reply throws IndexOutOfRangeException here, and a Nothing reply
                    ' throws NullReferenceException.
                    If li_lignes(0) = "n" Then
                        LambdaCoeff(counter - 1) = 0.0 'Not significant no coefficient
                    ElseIf li_lignes(0) = "o" Then
                        LambdaCoeff(counter - 1) = 1.0
                    Else
                        LambdaCoeff(counter - 1) = 0.0
                    End If

                Next

            End If
            Return LambdaCoeff
        End Get

    End Property

End Class
