Imports System.Drawing

Public Class GaugeTests

    <Fact>
    Public Sub FluxAlarmWhenTheFlowCannotCarryThePowerAway()
        ' At power 12, a flow of 0.25 raises the alarm and 0.3 does not; power and flow both 0
        ' raise none.
        Dim f As New ORION.Flussimetro With {.Power = 12, .Value = 0.25}
        Assert.True(f.FluxAlarm)
        f.Value = 0.3
        Assert.False(f.FluxAlarm)
        f.Power = 0
        f.Value = 0
        Assert.False(f.FluxAlarm)
    End Sub

    ''' <summary>
    ''' Counts the Lime pixels along the middle row of the drawn bar. Colors are compared by ARGB
    ''' because Color equality also compares how a color was named.
    ''' </summary>
    Private Function FilledPixels(bar As ORION.CustomProgressBar) As Integer
        Using bmp As New Bitmap(bar.Width, bar.Height)
            bar.DrawToBitmap(bmp, New Rectangle(0, 0, bar.Width, bar.Height))
            Return Enumerable.Range(0, bar.Width).Count(Function(x) bmp.GetPixel(x, bar.Height \ 2).ToArgb() = Color.Lime.ToArgb())
        End Using
    End Function

    <Fact>
    Public Sub ProgressBarFillsItsShareOfTheWidth()
        OnUiThread(Sub()
                       ' A range of 100 to 300 with value 150 fills (150 − 100) / 200 = 25% of 200
                       ' px, about 50.
                       Dim bar As New ORION.CustomProgressBar With {.Size = New Size(200, 20), .Minimum = 100, .Maximum = 300, .Value = 150, .ProgressBarColor = Color.Lime}
                       Assert.InRange(FilledPixels(bar), 48, 51)
                       ' A value above Maximum fills the whole width and goes no further.
                       bar.Value = 400
                       Assert.InRange(FilledPixels(bar), 197, 200)
                   End Sub)
    End Sub

End Class
