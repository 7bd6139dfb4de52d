Imports System.Globalization

' Plus2FORMOLD, the window of a Plus2 with firmware 0-4, against a simulated meter.
<Collection("Forms")>
Public Class Plus2FORMOLDTests

    ' Opened as StartForm's LaunchPlus2OLDForm does: it connects, reads the head and its EEPROM,
    ' enables its tabs, measures (0.5 W on the automatic range: x100, in mW), and closes raising MeClosed.
    <Fact>
    Public Sub OpensMeasuresAndClosesAsLaunched()
        Dim meter = Plug("Plus2", "FTOLDA", "PM10D20U", "510001", "03")
        meter.Zeroed = True
        meter.Power = 0.5
        Dim closed As String = Nothing, lost As Boolean = False
        Dim window As ORION.Plus2FORMOLD = Nothing
        Dim shown = Function(read As Func(Of Object)) If(window IsNot Nothing AndAlso window.IsHandleCreated, window.Invoke(read), Nothing)
        Dim number = Function() window.SplitContainer1.Panel2.Controls.OfType(Of ORION.DisplayNumber)().Single()
        Dim user = Tasks.Task.Run(Sub()
                                      Try
                                          Assert.True(SpinWait.SpinUntil(Function() CBool(If(shown(Function() window.MainTabCTRL.Enabled), False)), 30000), "tabs never enabled")
                                          Assert.True(SpinWait.SpinUntil(Function() Math.Abs(Double.Parse(CStr(shown(Function() number().NumericValueLBL.Text)), CultureInfo.CurrentCulture) - 500) < 2, 10000))
                                          window.Invoke(Sub()
                                                            Assert.Equal("mW", number().MeasureLBL.Text)
                                                            Assert.Contains("PM10D20U", window.Text)
                                                            Assert.Contains("510001", window.Text)
                                                            Assert.False(window.ReadingEEPROMProgBar.Visible)
                                                            Assert.Equal(100D, window.ReadingEEPROMProgBar.Value)
                                                        End Sub)
                                      Finally
                                          If window IsNot Nothing Then window.Invoke(Sub() window.Close())
                                      End Try
                                  End Sub)
        Try
            OnUiThread(Sub()
                           window = New ORION.Plus2FORMOLD
                           window.DeviceSerial = "FTOLDA"
                           window.DeviceNumber = 1
                           AddHandler window.MeClosed, Sub(s) closed = s
                           AddHandler window.Device_Disconnected, Sub(s) lost = True
                           AddHandler window.Head_Disconnected, Sub(s) lost = True
                           Application.Run(window)
                       End Sub)
        Finally
            user.Wait()
            meter.Stop()
        End Try
        Assert.Equal("FTOLDA", closed)
        Assert.False(lost)
    End Sub
End Class
