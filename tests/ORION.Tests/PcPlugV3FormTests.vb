' PcPlugV3Form, the window of a PCPlug_V3 with firmware 5-9, against a simulated meter.
Public Class PcPlugV3FormTests

    Private Shared Function Until(condition As Func(Of Boolean), Optional seconds As Integer = 30) As Boolean
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do Until condition() OrElse Date.Now > deadline
            Thread.Sleep(100)
        Loop
        Return condition()
    End Function

    Private Shared Function Find(Of T As Control)(root As Control) As T
        For Each c As Control In root.Controls
            If TypeOf c Is T Then Return CType(c, T)
            Dim inner = Find(Of T)(c)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ' Opened as StartForm.LaunchPcPlugV3 opens it: it connects, shows the head in its title, reads the
    ' EEPROM, enables its tabs, shows the power, and closing it raises MeClosed.
    <Fact>
    Public Sub OpensMeasuresAndCloses()
        Dim meter = Plug("PCPlug_V3", "FTV301", "PM10D20U", "310001", "7")
        meter.Zeroed = True
        meter.Power = 2.5
        Dim window As ORION.PcPlugV3Form = Nothing
        Dim closed As String = Nothing
        Dim t As New Thread(Sub()
                                window = New ORION.PcPlugV3Form
                                window.DeviceSerial = "FTV301"
                                window.DeviceNumber = 1
                                AddHandler window.MeClosed, Sub(serial) closed = serial
                                Application.Run(window)
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Try
            Assert.True(Until(Function() window IsNot Nothing AndAlso window.IsHandleCreated AndAlso CBool(window.Invoke(Function() window.MainTabCTRL.Enabled))), "tabs not enabled")
            Dim shown As String = Nothing
            Assert.True(Until(Function()
                                  shown = CStr(window.Invoke(Function() Find(Of ORION.DisplayNumber)(window).NumericValueLBL.Text))
                                  Return Math.Abs(Double.Parse(shown) - 2.5) < 0.01
                              End Function, 10), "shown " & shown)
            window.Invoke(Sub()
                              Assert.Contains("PM10-20D-HP-USB", window.Text)
                              Assert.Contains("310001", window.Text)
                              Assert.False(window.ReadingEEPROMProgBar.Visible)
                          End Sub)
            window.Invoke(Sub() window.Close())
            Assert.True(t.Join(10000))
            Assert.Equal("FTV301", closed)
        Finally
            meter.Stop()
        End Try
    End Sub
End Class
