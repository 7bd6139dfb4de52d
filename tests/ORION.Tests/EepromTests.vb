Imports System.Globalization

Public Class EepromTests
    <Fact>
    Public Sub PcPlugEepromReadsTheHeadDataOfTheMeter()
        ' Each field the EEPROM reader returns is compared with the plugged meter's data, with
        ' numbers parsed in invariant culture.
        Dim meter = Plug("PC-Plug", "FTEE01", "_PM10D20", "654321", "3")
        Try
            Dim handle = Open("FTEE01", 9600)
            Dim eeprom As New ORION.PcPlugEEPROM(handle)
            Assert.Equal("_PM10D20", eeprom.HEADN)
            Assert.Equal("654321", eeprom.SERNU)
            Assert.Equal(Double.Parse(meter.Data("*WSENS:"), CultureInfo.InvariantCulture), eeprom.WSENS)
            Assert.Equal(Double.Parse(meter.Data("*CFWL3:"), CultureInfo.InvariantCulture), eeprom.CFWL3)
            Assert.Equal(CInt(meter.Data("*MTFIT:")), eeprom.MTFIT)
            ORION.FT_Close(handle)
        Finally
            ' Stop is in Finally, so the meter is stopped even when an assertion fails.
            meter.Stop()
        End Try
    End Sub
End Class
