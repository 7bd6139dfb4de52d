' The PC-Plug V2 window, opened as StartForm opens it, against a simulated PCPlug_V2.
<Collection("Forms")>
Public Class PcPlugV2FormTests

    <Fact>
    Public Sub OpensReadsTheHeadAndEEPROMMeasuresAndClosesRaisingMeClosed()
        Dim meter = Plug("PCPlug_V2", "FTV201", "PM10D20U", "246810", "07")
        meter.Power = 0.5
        Dim closed As String = Nothing, unplugged As String = Nothing, seen As String = Nothing
        Try
            OnUiThread(Sub()
                           Dim f As New ORION.PcPlugV2Form With {.DeviceSerial = "FTV201", .DeviceNumber = 1}
                           AddHandler f.MeClosed, Sub(s) closed = s
                           AddHandler f.Device_Disconnected, Sub(s) unplugged = s
                           AddHandler f.Shown, Sub()
                                                   Pump(1500)
                                                   seen = String.Join("|", f.Text, f.MainTabCTRL.Enabled, f.ReadingEEPROMProgBar.Visible, f.ReadingEEPROMProgBar.Value = f.ReadingEEPROMProgBar.Maximum,
                                                                      f.SplitContainer1.Panel2.Controls.OfType(Of ORION.DisplayNumber)().Single().NumericValueLBL.Text)
                                                   f.Close()
                                               End Sub
                           Application.Run(f)
                       End Sub)
            Assert.Equal("ORION      Sensor Name: PM10D20U  Sensor Serial Number: 246810|True|False|True|0.502", seen) ' 0.5 W and the 2 mW the meter shows until zeroed
            Assert.Equal("FTV201", closed)
            Assert.Null(unplugged)
        Finally
            meter.Stop()
        End Try
    End Sub
End Class
