' PcPlugForm against a simulated PC-Plug, opened as StartForm's LaunchPcPlugV1 opens it.
Public Class PcPlugFormTests

    Private Shared Function Until(condition As Func(Of Boolean), Optional seconds As Integer = 20) As Boolean
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do Until condition() OrElse Date.Now > deadline
            Thread.Sleep(100)
        Loop
        Return condition()
    End Function

    <Fact>
    Public Sub OpensReadsTheMeterMeasuresAndClosesRaisingMeClosed()
        Dim meter = Plug("PC-Plug", "FTPP01", "_PM10D20", "654321", "3")
        meter.Power = 2.5
        meter.Zeroed = True
        Dim window As ORION.PcPlugForm = Nothing, closed As String = Nothing, lost As String = Nothing
        Dim ui As New Thread(Sub()
                                 window = New ORION.PcPlugForm
                                 window.DeviceSerial = "FTPP01"
                                 window.DeviceNumber = 1
                                 AddHandler window.MeClosed, Sub(s) closed = s
                                 AddHandler window.Device_Disconnected, Sub(s) lost = s
                                 AddHandler window.HighligthInStart, Sub(s)
                                                                     End Sub
                                 Application.Run(window)
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        Try
            Dim shown As Func(Of String) = Function() CStr(window?.Invoke(Function()
                                                                                Dim number = window.SplitContainer1.Panel2.Controls.OfType(Of ORION.DisplayNumber)().FirstOrDefault()
                                                                                If Not window.MainTabCTRL.Enabled OrElse number Is Nothing Then Return ""
                                                                                Return window.Text & "|" & window.ReadingEEPROMProgBar.Visible & "|" & window.ReadingEEPROMProgBar.Value & "/" & window.ReadingEEPROMProgBar.Maximum & "|" & number.NumericValueLBL.Text
                                                                            End Function))
            Assert.True(Until(Function() window IsNot Nothing AndAlso window.IsHandleCreated AndAlso shown().EndsWith("2.500")), shown())
            Assert.Equal("ORION      Sensor Name: PM10-20D-HP     Sensor Serial Number: 654321|False|38/38|2.500", shown())
            window.Invoke(Sub() window.Close())
            Assert.True(ui.Join(10000))
            Assert.Equal("FTPP01", closed)
            Assert.Null(lost)
        Finally
            meter.Stop()
        End Try
    End Sub
End Class
