' The calorimeter window, opened as StartForm opens it, against a simulated Calorimetro.
<Collection("Forms")>
Public Class CalorimetroFormTests

    <Fact>
    Public Sub OpensReadsTheHeadAndEEPROMMeasuresAndClosesRaisingMeClosed()
        Dim meter = Plug("Calorimetro", "FTCA01", "CALO12KW", "777101", "1")
        meter.Power = 2500
        Dim closed As String = Nothing, unplugged As String = Nothing, seen As String = Nothing
        Try
            OnUiThread(Sub()
                           Dim f As New ORION.CalorimetroForm With {.DeviceSerial = "FTCA01", .DeviceNumber = 1}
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
            Assert.Equal("ORION      Sensor Name: CALO12KW  Sensor Serial Number: 777101|True|False|True|2.500", seen)
            Assert.Equal("FTCA01", closed)
            Assert.Null(unplugged)
        Finally
            meter.Stop()
        End Try
    End Sub
End Class
