' Stand-in for the meters themselves (Plus2, PCPlug_V3, PCPlug_V2, PC-Plug, PC-Link, Calorimetro):
' a Meter serves the Unix socket "<description>@<serial>" in $ORION_METERS that libftd2xx.so, the
' FTD2XX.DLL stand-in, connects to, and answers what the program sends (analysis/protocol.md).
Public Class Meter
    Public ReadOnly Description, Serial, HeadName, HeadSerial, Firmware, Hardware As String
    ''' <summary>F38: "#"-framed replies at 38400 baud; else F96: plain replies at 9600.</summary>
    Public ReadOnly F38 As Boolean
    ''' <summary>The family's data file: reply by command, as sent less the final CR.</summary>
    Public ReadOnly Data As New Dictionary(Of String, String)
    Public Property Temperature As Double = 25.3
    Public Property HeadIn As Boolean = True
    ''' <summary>Relative amplitude of the noise on every reading.</summary>
    Public Property Noise As Double = 0.001
    Public Property Fast As Boolean
    Public Property Zeroed As Boolean
    ''' <summary>POWER, FIT (host commands) or ENERGY (after a pulse).</summary>
    Public Property Mode As String = "POWER"
    ''' <summary>Wavelength slot chosen by *SETLAMn: (F96).</summary>
    Public Property Lambda As Integer = 1
    ''' <summary>Calorimetro: cooling water flow, l/s (sent after the *STATUS: digits), and its cover (status bit 5).</summary>
    Public Property Flow As Double = 0.5
    Public Property CoverOpen As Boolean = True
    Private _power, _energy As Double
    Private _pulseFrames, _stream As Integer
    Private _zeroUntil, _measureUntil As Date
    Private _listener As Socket
    Private _path As String
    Private ReadOnly _links As New List(Of Socket)
    Private ReadOnly _rnd As New Random()
    Private Const Offset As Double = 0.002              ' W read until the first *ZERO:
    Private Const CountsPerUnit As Double = 8000.0 * 1.171429

    Public Sub New(description As String, serial As String, headName As String, headSerial As String, firmware As String, Optional hardware As String = "66")
        Me.Description = description : Me.Serial = serial : Me.HeadName = headName
        Me.HeadSerial = headSerial : Me.Firmware = firmware : Me.Hardware = hardware
        Dim file As String = description & ".txt"
        Select Case description
            Case "Plus2", "PCPlug_V2" : F38 = True : file = "Plus2.txt"
            Case "PCPlug_V3" : F38 = CInt(firmware) >= 5 : file = If(F38, "Plus2.txt", "PC-Plug.txt")
        End Select
        For Each line In IO.File.ReadAllLines(Path.Combine(Path.GetDirectoryName(GetType(Meter).Assembly.Location), "data", file))
            Dim i As Integer = line.IndexOf(": ")
            If line.StartsWith("*") Then Data(line.Substring(0, i + 1)) = line.Substring(i + 2)
        Next
    End Sub

    ''' <summary>Laser power on the head, W (a Calorimetro answers in kW).</summary>
    Public Property Power As Double
        Get
            Return _power
        End Get
        Set(value As Double)
            _power = value
            If Mode = "ENERGY" Then Mode = "POWER"
        End Set
    End Property

    ''' <summary>One laser pulse: 16 frames (1/4 s) of 4·J watts in the stream; F96 *OUTPM: then gives J,
    ''' measured for 1 s (status bit 1).</summary>
    Public Sub Pulse(joules As Double)
        _energy = joules : _pulseFrames = If(F38, 16, 0) : Mode = "ENERGY" : _measureUntil = Date.Now.AddSeconds(1)
    End Sub

    ''' <summary>Plugs the meter in: its socket appears.</summary>
    Public Sub Start()
        Dim folder As String = Environment.GetEnvironmentVariable("ORION_METERS")
        If String.IsNullOrEmpty(folder) Then folder = "/tmp/orion-meters"
        Directory.CreateDirectory(folder)
        _path = Path.Combine(folder, Description & "@" & Serial)
        IO.File.Delete(_path)
        _listener = New Socket(AddressFamily.Unix, SocketType.Stream, ProtocolType.Unspecified)
        _listener.Bind(New UnixEndPoint(_path))
        _listener.Listen(8)
        Run(Sub()
                Do
                    Dim s As Socket = _listener.Accept()
                    SyncLock _links : _links.Add(s) : End SyncLock
                    Run(Sub() Serve(s))
                Loop
            End Sub)
    End Sub

    ''' <summary>Unplugs the meter: socket gone, open handles dead.</summary>
    Public Sub [Stop]()
        Interlocked.Increment(_stream)
        IO.File.Delete(_path)
        _listener.Close()
        SyncLock _links
            For Each s In _links : s.Close() : Next
            _links.Clear()
        End SyncLock
    End Sub

    Private Shared Sub Run(work As Action)
        Dim t As New Thread(Sub()
                                Try : work() : Catch : End Try
                            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    ''' <summary>Reads one open handle: "\0baud\n" sets the host baud; "*…:" is a command, answered
    ''' only while the host baud is the meter's own.</summary>
    Private Sub Serve(s As Socket)
        Dim buf(255) As Byte, token As New Text.StringBuilder, baud As Integer = 9600, inBaud As Boolean
        Try
            Dim n As Integer = s.Receive(buf)
            Do While n > 0
                For i = 0 To n - 1
                    Dim c As Char = ChrW(buf(i))
                    If c = vbNullChar Then
                        inBaud = True : token.Clear()
                    ElseIf inBaud Then
                        If c = vbLf Then baud = CInt(token.ToString()) : inBaud = False : token.Clear() Else token.Append(c)
                    ElseIf c = "*" OrElse token.Length > 0 Then
                        If c = "*" Then token.Clear()
                        token.Append(c)
                        If c = ":" Then
                            If baud = If(F38, 38400, 9600) Then Answer(s, token.ToString())
                            token.Clear()
                        End If
                    End If
                Next
                n = s.Receive(buf)
            Loop
        Catch
        End Try
        SyncLock _links : _links.Remove(s) : End SyncLock
        s.Close()
    End Sub

    Private Sub Answer(s As Socket, command As String)
        Dim r As String = Reply(command)
        If r IsNot Nothing Then Send(s, Text.Encoding.ASCII.GetBytes(r & vbCr))
        If command = "*DATA:" Then
            Dim id As Integer = Interlocked.Increment(_stream)
            Run(Sub() Stream(s, id))
        End If
    End Sub

    Private Function Reply(command As String) As String
        Select Case command
            Case "*COMMAND:" : Interlocked.Increment(_stream) : Return Frame("OK")
            Case "*DATA:" : Return Frame(";")
            Case "*STATUS:" : Return Frame(Status(Counts()).ToString(If(F38, "00000", "000")) & If(Description = "Calorimetro", " " & Flow.ToString("0.000", CultureInfo.InvariantCulture), ""))
            Case "*HEADN:" : Return Frame(HeadName)
            Case "*SERNU:" : Return Frame(HeadSerial)
            Case "*SN:" : Return Frame(Serial)
            Case "*KEFUN:" : Return Frame(If(F38, Firmware.PadLeft(2, "0"c), Firmware))
            Case "*EPROM:" : If F38 Then Return "#==" & Hardware
            Case "*OUTPM:" : Return Frame(Reading().ToString("0.0000", CultureInfo.InvariantCulture))
            Case "*TEMP:" : Return Frame(CInt(Temperature * 10).ToString())
            Case "*ZERO:" : Zeroed = True : _zeroUntil = Date.Now.AddSeconds(1) : Return Frame("OK")
            Case "*SLOW:", "*FAST:" : Fast = command = "*FAST:" : Return Frame("OK")
            Case "*POWER:", "*FIT:" : Mode = command.Trim("*"c, ":"c) : Return Frame("OK")
            Case "*BLON:" : Return Frame("OK")
        End Select
        If command.StartsWith("*SETLAM") Then
            Lambda = CInt(command.Substring(7, command.Length - 8))
            If Not Data.ContainsKey(command) Then Return Frame("OK")
        End If
        Dim r As String = Nothing
        Data.TryGetValue(command, r)
        Return r
    End Function

    Private Function Frame(value As String) As String
        Return If(F38, "#=" & value, value)
    End Function

    Private Function Value(command As String) As Double
        Return Double.Parse(Data(command).TrimStart("#"c, "="c), CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Signal on the head, W, with noise.</summary>
    Private Function Signal() As Double
        If Not HeadIn Then Return 0
        Dim w As Double = _power + If(_pulseFrames > 0, 4 * _energy, 0) + If(Zeroed, 0, Offset)
        SyncLock _rnd
            Return w + Noise * (Math.Abs(w) + 0.01) * (2 * _rnd.NextDouble() - 1)
        End SyncLock
    End Function

    ''' <summary>F96 *OUTPM: value: power (or last pulse energy) corrected for the chosen wavelength.</summary>
    Private Function Reading() As Double
        Dim v As Double = If(Mode = "ENERGY", _energy, Signal())
        If Data.ContainsKey("*CFWL" & Lambda & ":") Then v *= Value("*CFWL" & Lambda & ":")
        Return If(Description = "Calorimetro", v / 1000, v)
    End Function

    ''' <summary>F38 x100-channel counts, the inverse of the host's Algo3 maths (protocol.md §4.5).</summary>
    Private Function Counts() As Double
        If Not F38 Then Return 0
        Dim coteb As Double = Value("*COTEB:")
        Return Math.Round(Signal() * Value("*WSENS:") * CountsPerUnit / (coteb + (1 - coteb) / 20 * Temperature))
    End Function

    Private Function Status(x100 As Double) As Integer
        Dim zeroDone As Boolean = Date.Now >= _zeroUntil
        If Not F38 Then Return If(zeroDone, 1, 0) Or If(Date.Now < _measureUntil, 2, 0) Or If(HeadIn, 4, 0) Or If(Temperature > 60, 8, 0) Or If(CoverOpen AndAlso Description = "Calorimetro", 32, 0) Or If(Reading() > Value("*FSSCH:"), 64, 0)
        Dim st As Integer = If(HeadIn, 3, 0) Or If(zeroDone, 4, 0) Or If(Temperature > 60, 8, 0)
        For g = 0 To 2
            If Math.Abs(x100 / 10 ^ (2 - g)) > 65535 Then st = st Or (4096 << g)
        Next
        Return st Or If((st And 4096) <> 0, 128, 0)
    End Function

    ''' <summary>After *DATA:, 64 frames/s (protocol.md §4.4) until *COMMAND:, a new *DATA: or Stop.</summary>
    Private Sub Stream(s As Socket, id As Integer)
        Dim clock As Stopwatch = Stopwatch.StartNew(), k As Long = 0
        Do While _stream = id
            Dim x100 As Double = Counts(), f(23) As Byte
            f(0) = AscW("A")
            For g = 0 To 2
                Dim v As Double = Math.Round(x100 / 10 ^ (2 - g)), m As Integer = If(Math.Abs(v) > 65535, &H1FFFF, CInt(Math.Abs(v)))
                f(1 + 4 * g) = AscW(If(v < 0, "-", "+"))
                f(2 + 4 * g) = CByte(m >> 16) : f(3 + 4 * g) = CByte((m >> 8) And 255) : f(4 + 4 * g) = CByte(m And 255)
            Next
            Text.Encoding.ASCII.GetBytes(" " & CInt(Temperature * 10).ToString("000") & " " & Status(x100).ToString("00000") & "#", 0, 11, f, 13)
            Send(s, f)
            If _pulseFrames > 0 Then _pulseFrames -= 1
            k += 1
            Dim wait As Long = k * 1000 \ 64 - clock.ElapsedMilliseconds
            If wait > 0 Then Thread.Sleep(CInt(wait))
        Loop
    End Sub

    Private Shared Sub Send(s As Socket, bytes As Byte())
        SyncLock s
            s.Send(bytes)
        End SyncLock
    End Sub
End Class
