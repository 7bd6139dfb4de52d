' Stand-in for one meter, run by hand: MeterSim description serial headName headSerial firmware [hardware]
' Lines on standard input: "<W>" or "<W>W" power, "<J>J" one pulse, "head out", "head in", "temp <°C>",
' "flow <l/s>", "cover open", "cover closed", "quit". Ctrl+C, SIGTERM or "quit" unplugs it; the end of the input does not.

Module Program
    Sub Main(args As String())
        Dim m As New Meter(args(0), args(1), args(2), args(3), args(4), If(args.Length > 5, args(5), "66"))
        m.Start()
        Dim input As New Thread(Sub()
                                    Dim line As String = Console.ReadLine()
                                    Do Until line Is Nothing OrElse line.Trim() = "quit"
                                        Dim w As String = line.Trim().ToLowerInvariant()
                                        Dim d As Double = 0
                                        If w = "head out" OrElse w = "head in" Then
                                            m.HeadIn = w = "head in"
                                        ElseIf w.StartsWith("temp ") Then
                                            m.Temperature = Double.Parse(w.Substring(5), CultureInfo.InvariantCulture)
                                        ElseIf w.StartsWith("flow ") Then
                                            m.Flow = Double.Parse(w.Substring(5), CultureInfo.InvariantCulture)
                                        ElseIf w = "cover open" OrElse w = "cover closed" Then
                                            m.CoverOpen = w = "cover open"
                                        ElseIf w.EndsWith("j") Then
                                            m.Pulse(Double.Parse(w.TrimEnd("j"c), CultureInfo.InvariantCulture))
                                        ElseIf Double.TryParse(w.TrimEnd("w"c), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then
                                            m.Power = d
                                        End If
                                        line = Console.ReadLine()
                                    Loop
                                    If line IsNot Nothing Then m.Stop() : Environment.Exit(0)
                                End Sub) With {.IsBackground = True}
        input.Start()
        UnixSignal.WaitAny({New UnixSignal(Signum.SIGINT), New UnixSignal(Signum.SIGTERM)})
        m.Stop()
    End Sub
End Module
