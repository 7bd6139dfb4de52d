''' <summary>
''' Small number beside the trend graph: NumericValue - OffsetVal in Precision with its unit.
''' </summary>
Public Class NumberForGraph

    ''' <summary>
    ''' The raw value is kept so that a later offset or precision change can redraw it.
    ''' </summary>
    Private _numericvalue As Double = 0
    Private _precision As String = "#0.000"
    Private _offsetval As Double = 0

    Public WriteOnly Property NumericValue As Double
        Set(ByVal value As Double)
            _numericvalue = value
            ' Shown as value minus offset: 1.25 with offset 0.5 and #0.000 gives 0.750.
            NumValueLBL.Text = (_numericvalue - _offsetval).ToString(_precision)
        End Set
    End Property

    Public WriteOnly Property MeasureUnit As String
        Set(ByVal value As String)
            MeasureLBL.Text = value
            OffSetMeasuLBL.Text = value
        End Set
    End Property

    Public WriteOnly Property Precision As String
        Set(ByVal value As String)
            _precision = value
            ' Reassigning the offset redraws both the offset label and the value label in the new
            ' format.
            OffsetVal = _offsetval
        End Set
    End Property

    Public WriteOnly Property OffsetVal As Double
        Set(ByVal value As Double)
            _offsetval = value
            OffSetValLBL.Text = _offsetval.ToString(_precision)
            ' There is no loop, because the NumericValue setter never sets OffsetVal.
            NumericValue = _numericvalue
        End Set
    End Property

End Class
