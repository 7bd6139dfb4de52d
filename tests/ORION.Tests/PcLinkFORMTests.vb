' The PC-Link window against a simulated PC-Link meter.
Public Class PcLinkFORMTests

    Private Shared Function Until(condition As Func(Of Boolean), Optional seconds As Integer = 20) As Boolean
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do Until condition() OrElse Date.Now > deadline
            Thread.Sleep(100)
        Loop
        Return condition()
    End Function

    ' Opened as StartForm's LaunchPcLink does: it connects, reads the EEPROM, measures, and closes raising MeClosed.
    <Fact>
    Public Sub OpensMeasuresAndClosesAsLaunched()
        Dim meter = Plug("PC-Link", "FTPL01", "PL10D20U", "246810", "1")
        meter.Zeroed = True
        meter.Power = 2.5
        Dim form As ORION.PcLinkFORM = Nothing, closed As String = Nothing, disconnected As Boolean
        Dim ui As New Thread(Sub()
                                 Dim w As New ORION.PcLinkFORM
                                 w.DeviceSerial = "FTPL01"
                                 w.DeviceNumber = 1
                                 AddHandler w.MeClosed, Sub(s) closed = s
                                 AddHandler w.Device_Disconnected, Sub(s) disconnected = True
                                 AddHandler w.HighligthInStart, Sub(s)
                                                                End Sub
                                 form = w
                                 Application.Run(w)
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        Try
            Dim reading = Function() CStr(form.Invoke(Function() form.SplitContainer1.Panel2.Controls.OfType(Of ORION.DisplayNumber)().Single().NumericValueLBL.Text))
            Assert.True(Until(Function() form IsNot Nothing AndAlso form.IsHandleCreated AndAlso CBool(form.Invoke(Function() form.MainTabCTRL.Enabled))))
            Assert.True(Until(Function() reading() = "2.500"), reading())
            form.Invoke(Sub()
                            Assert.Equal("ORION      Sensor Name: PL10D20U  Sensor Serial Number: 246810", form.Text)
                            Assert.False(form.ReadingEEPROMProgBar.Visible)
                            Assert.Equal(100D, form.ReadingEEPROMProgBar.Value)
                        End Sub)
            form.Invoke(Sub() form.Close())
            Assert.True(ui.Join(10000))
            Assert.Equal("FTPL01", closed)
            Assert.False(disconnected)
        Finally
            meter.Stop()
        End Try
    End Sub
End Class
