Imports System.Drawing
Imports System.Globalization

Public Class DisplayNumberTests

    <Fact>
    Public Sub NumberShowsValueLessOffsetAndFlagsValuesOutsideTheProcessLimits()
        OnUiThread(Sub()
                       Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
                       Dim n As New ORION.DisplayNumber With {.Precision = "#0.00", .MeasureUnit = "kW", .OffsetVal = 0.5}
                       ' The shown value is 3.456 − 0.5 = 2.956, which "#0.00" formats as "2.96".
                       n.NumericValue = 3.456
                       Assert.Equal("2.96", n.NumericValueLBL.Text)
                       Assert.Equal("kW", n.MeasureLBL.Text)
                       Assert.Equal("0.50", n.OffSetValLBL.Text)
                       n.ProcessMin = 1
                       n.ProcessMax = 2.5
                       ' With limits 1 to 2.5 active, 2.96 is above the max, so it turns red.
                       n.ProcessActive = True
                       Assert.Equal(Color.Red, n.NumericValueLBL.ForeColor)
                       ' 3 − 0.5 = 2.5 sits on the max and is not flagged, so the limits are
                       ' inclusive and are compared with the value less the offset.
                       n.NumericValue = 3
                       Assert.NotEqual(Color.Red, n.NumericValueLBL.ForeColor)
                       ' 1.4 − 0.5 = 0.9 falls below the min of 1.
                       n.NumericValue = 1.4
                       Assert.Equal(Color.Red, n.NumericValueLBL.ForeColor)
                       ' Turning process checking off clears the flag at once.
                       n.ProcessActive = False
                       Assert.NotEqual(Color.Red, n.NumericValueLBL.ForeColor)
                   End Sub)
    End Sub

    <Fact>
    Public Sub ProcessLinesSitAtTheLimitsOnTheSlide()
        OnUiThread(Sub()
                       ' Process limits of 50 and 150 on a 0 to 200 slide lie 1/4 and 3/4 of the
                       ' way along; SetLines places the lines, which are checked to within one
                       ' pixel.
                       Dim n As New ORION.DisplayNumber With {.Size = New Size(800, 300), .SlideMin = 0, .SlideMax = 200, .ProcessMin = 50, .ProcessMax = 150}
                       n.SetLines()
                       Dim w = n.SlideBox.ClientSize.Width
                       Assert.InRange(n.ProcessMinLine.Left + 1, w \ 4 - 1, w \ 4 + 1)
                       Assert.InRange(n.ProcessMaxLine.Left + 1, w * 3 \ 4 - 1, w * 3 \ 4 + 1)
                   End Sub)
    End Sub

    <Fact>
    Public Sub NumberForGraphShowsValueLessOffsetInThePrecision()
        OnUiThread(Sub()
                       Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
                       Dim n As New ORION.NumberForGraph With {.OffsetVal = 1}
                       n.NumericValue = 3.25
                       ' Precision is set after the value, so changing it must reformat the shown
                       ' 3.25 − 1 = 2.25 as "2.3".
                       n.Precision = "#0.0"
                       Assert.Equal("2.3", n.NumValueLBL.Text)
                       Assert.Equal("1.0", n.OffSetValLBL.Text)
                   End Sub)
    End Sub

End Class
