' PLUS2_64_Form, the Plus2 window in 64 mode, against a simulated Plus2.
<Collection("Forms")>
Public Class PLUS2_64_FormTests

    ' Opened as StartForm.LaunchPlus2_64_Form opens it: it connects, shows the head in its title,
    ' reads the EEPROM, enables its tabs, shows the power, and closing it raises MeClosed.
    <Fact>
    Public Sub OpensReadsTheHeadAndEEPROMMeasuresAndClosesRaisingMeClosed()
        Dim meter = Plug("Plus2", "FT6401", "PM10D20U", "640001", "07")
        meter.Zeroed = True
        meter.Power = 2.5
        Dim closed As String = Nothing, unplugged As String = Nothing, seen As String = Nothing
        Try
            OnUiThread(Sub()
                           Dim f As New ORION.PLUS2_64_Form With {.DeviceSerial = "FT6401", .DeviceNumber = 1}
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
            Assert.Equal("ORION - 64 sample/second VERSION!!!!      Sensor Name: PM10D20U  Sensor Serial Number: 640001|True|False|True|2.500", seen)
            Assert.Equal("FT6401", closed)
            Assert.Null(unplugged)
        Finally
            meter.Stop()
        End Try
    End Sub
End Class
