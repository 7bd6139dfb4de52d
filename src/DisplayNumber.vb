''' <summary>
''' Big number display: NumericValue - OffsetVal in Precision with its unit, red while ProcessActive and
''' outside ProcessMin..ProcessMax, over a slide bar from SlideMin to SlideMax with the process limits as lines.
''' </summary>
Public Class DisplayNumber

    ''' <summary>
    ''' The value is kept raw and ShowValue subtracts the offset on each display, so a new OffsetVal
    ''' or Precision re-shows the last value without a new sample.
    ''' </summary>
    Private _numericvalue As Double = 0
    Private _precision As String = "#0.000"
    Private _offsetval As Double = 0
    ''' <summary>
    ''' The slide uses this value as given, without the offset that the number subtracts.
    ''' </summary>
    Private _numericslideval As Double = 0
    Private _slidemin As Double = 0
    Private _slidemax As Double = 100
    Private _processactive As Boolean = False

    Public WriteOnly Property NumericValue As Double
        Set(ByVal value As Double)
            _numericvalue = value
            ShowValue()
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
            OffSetValLBL.Text = _offsetval.ToString(_precision)
            ShowValue()
        End Set
    End Property

    Public WriteOnly Property OffsetVal As Double
        Set(ByVal value As Double)
            _offsetval = value
            OffSetValLBL.Text = _offsetval.ToString(_precision)
            ShowValue()
        End Set
    End Property

    ''' <summary>
    ''' These are plain properties. The number is recoloured on the next ShowValue (through
    ''' NumericValue, Precision, OffsetVal or ProcessActive), and the lines move on the next
    ''' SetLines (through ProcessActive, SlideMin, SlideMax, a resize or a direct call).
    ''' </summary>
    Public Property ProcessMax As Double
    Public Property ProcessMin As Double

    Public WriteOnly Property ProcessActive As Boolean
        Set(ByVal value As Boolean)
            _processactive = value
            SetLines()
            ShowValue()
        End Set
    End Property

    Public WriteOnly Property NumericSlideVal As Double
        Set(ByVal value As Double)
            _numericslideval = value
            SlideBox.Invalidate()
        End Set
    End Property

    Public WriteOnly Property SlideMax As Double
        Set(ByVal value As Double)
            _slidemax = value
            SetLines()
            SlideBox.Invalidate()
        End Set
    End Property

    Public WriteOnly Property SlideMin As Double
        Set(ByVal value As Double)
            _slidemin = value
            SetLines()
            SlideBox.Invalidate()
        End Set
    End Property

    Public WriteOnly Property SlideMaxlabel As String
        Set(ByVal value As String)
            SlideMaxLBL.Text = value
        End Set
    End Property

    Public WriteOnly Property SlideMinLabel As String
        Set(ByVal value As String)
            SlideMinLBL.Text = value
        End Set
    End Property

    Private Sub ShowValue()
        Dim shown As Double = _numericvalue - _offsetval
        NumericValueLBL.Text = shown.ToString(_precision)
        ' Limits are checked against the shown, offset-corrected value and are inclusive. For
        ' example, ProcessMin 1, ProcessMax 2, NumericValue 2.5 and OffsetVal 0.3 give 2.2, which
        ' shows in red, while exactly 2 stays normal.
        NumericValueLBL.ForeColor = If(_processactive AndAlso (shown < ProcessMin OrElse shown > ProcessMax), Color.Red, SystemColors.ControlText)
    End Sub

    ' The slide position of v, kept inside the bar (9999999 pegs it at the right end).
    Private Function SlideX(ByVal v As Double) As Integer
        ' An empty or inverted range returns 0 rather than dividing by zero or by a negative
        ' width.
        If _slidemax <= _slidemin Then Return 0
        ' The fraction is clamped to 0..1 before scaling: with SlideMin 0, SlideMax 100 and a 200
        ' px box, 25 maps to 50 and 150 maps to 200.
        Return CInt(SlideBox.ClientSize.Width * Math.Min(1, Math.Max(0, (v - _slidemin) / (_slidemax - _slidemin))))
    End Function

    Public Sub SetLines()
        ' Each line is 3 px wide and starts one pixel to the left so it is centred on its
        ' position; at 0 it starts at -1.
        ProcessMinLine.SetBounds(SlideX(ProcessMin) - 1, 0, 3, SlideBox.ClientSize.Height)
        ProcessMaxLine.SetBounds(SlideX(ProcessMax) - 1, 0, 3, SlideBox.ClientSize.Height)
    End Sub

    Private Sub SlideBox_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles SlideBox.Paint
        e.Graphics.FillRectangle(Brushes.SteelBlue, 0, 0, SlideX(_numericslideval), SlideBox.ClientSize.Height)
    End Sub

    Private Sub SlideBox_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles SlideBox.Resize
        ' SlideX scales by the box width, so after a resize the lines must be placed again and the
        ' fill repainted.
        SetLines()
        SlideBox.Invalidate()
    End Sub

End Class
