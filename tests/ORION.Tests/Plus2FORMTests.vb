' Plus2FORM, the Plus2 meter's window, against a simulated Plus2 meter.
<Collection("Forms")>
Public Class Plus2FORMTests

    Private Shared Function Until(condition As Func(Of Boolean), Optional seconds As Integer = 20) As Boolean
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do Until condition() OrElse Date.Now > deadline
            Thread.Sleep(100)
        Loop
        Return condition()
    End Function

    ' Opens the window as StartForm's LaunchPlus2Form does: its own STA thread running it.
    <Fact>
    Public Sub OpensReadsTheHeadAndEepromMeasuresAndClosesRaisingMeClosed()
        Dim headSerial As String = New Random().Next(100000, 999999).ToString()
        Dim meter = Plug("Plus2", "FTP2A1", "PM10D20U", headSerial, "07")
        meter.Zeroed = True
        meter.Power = 0.5
        Dim f As ORION.Plus2FORM = Nothing, closed As String = Nothing
        Dim t As New Thread(Sub()
                                f = New ORION.Plus2FORM With {.DeviceSerial = "FTP2A1", .DeviceNumber = 1}
                                AddHandler f.MeClosed, Sub(s) closed = s
                                Application.Run(f)
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Try
            Dim shown = Function(read As Func(Of Object)) As String
                            Dim text As String = Nothing
                            f.Invoke(Sub() text = read().ToString())
                            Return text
                        End Function
            Assert.True(Until(Function() f IsNot Nothing AndAlso f.IsHandleCreated AndAlso shown(Function() f.MainTabCTRL.Enabled) = "True"))
            Assert.Equal("ORION      Sensor Name: PM10D20U     Sensor Serial Number: " & headSerial, shown(Function() f.Text))
            Assert.Equal("False", shown(Function() f.ReadingEEPROMProgBar.Visible))
            ' Auto range: 0.5 W is on the x100 range, shown in mW
            Dim number = Function() shown(Function()
                                              Dim n = f.SplitContainer1.Panel2.Controls.OfType(Of ORION.DisplayNumber)().First()
                                              Return n.NumericValueLBL.Text & " " & n.MeasureLBL.Text
                                          End Function)
            ' (the saved wavelength's correction is within 5 %)
            Assert.True(Until(Function() number().EndsWith(" mW") AndAlso Math.Abs(Val(number()) - 500) < 25), number())
            f.Invoke(Sub() f.Close())
            Assert.True(t.Join(10000))
            Assert.Equal("FTP2A1", closed)
        Finally
            meter.Stop()
        End Try
    End Sub
End Class
