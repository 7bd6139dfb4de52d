' Draws an analog gauge in a picture box: a 160-degree scale arc with ticks and 11 numbered labels
' from the minimum to the maximum, plus a needle whose rotation follows the last value passed to
' NeedleValue. Each NeedleValue set stores the value minus an offset, updates the number label and
' invalidates the box. The Paint handler draws the arc first, because that step stores the center
' and radius the needle uses. The start button enters a tuning mode: it captures the current
' reading as the offset, narrows the range to plus or minus a quarter of it, and records the
' extremes reached. Stopping clears the offset and restores the saved range; while tuning, Max and
' Min follow different rules, and every Max set flags a gain change that the next NeedleValue set
' checks.
Imports System.Drawing.Drawing2D
Public Class NeedleGraph
    'Property
    'INPUT
    Private _needlevalue As Double = 0
    Private _measureunit As String = String.Empty
    Private _precision As String = String.Empty
    'INTERNAL
    Private tunevalue As Double = 0
    Private MaxOutOfTune As Double = 0
    Private tuninginprogress As Boolean = False
    Private tuningvaluetochange As Boolean = False
    Private MaxTuning As Double = 0
    Private MinTuning As Double = 0
    Private _maxneedletuning As Double = 0
    Private _minneedletuning As Double = 0

    Private oldvalue As Double = 0
    Private MultiplyFactor As Integer = 0
    Private MultiplyFactorold As Integer = 0
    ''' <summary>
    ''' Set by every Max set and cleared by the next NeedleValue set, so the factor comparison runs
    ''' only after a range change.
    ''' </summary>
    Private changedgain As Boolean = False
    ''' <summary>
    ''' Range saved when tuning starts and restored when it stops.
    ''' </summary>
    Dim maxbeforetuning As Double = 10
    Dim minbeforetuning As Double = 0

    ''' <summary>
    ''' Label ellipse, 50 px inside the scale bounds; written by DrawAnArc and read by
    ''' CalcTextPosition.
    ''' </summary>
    Private numberRect As RectangleF
    ''' <summary>
    ''' Scale center and radius, computed at the end of DrawAnArc and used by DrawNeedle in the same
    ''' paint.
    ''' </summary>
    Private ArcX As Integer
    Private ArcY As Integer
    Private NeedleLength As Integer
    Private NeedleWidth As Integer = 20

    Private oldneedlevalue As Double = 0
    Private _max As Double = 100
    Private _min As Double = 0
    ''' <summary>
    ''' Last accepted limits; a rejected Min or Max falls back to these.
    ''' </summary>
    Private oldminimum As Double = 0
    Private oldmaximum As Double = 100

    ''' <summary>
    ''' GDI+ angles grow clockwise from the positive x axis, so 190 to 350 degrees is the upper arc,
    ''' symmetric about straight up (270).
    ''' </summary>
    Private startAngle As Integer = 190
    Private sweepAngle As Integer = 160

    'intializing property
    Public WriteOnly Property MeasureUnit() As String
        Set(ByVal value As String)
            _measureunit = value
            MeasLBL1.Text = _measureunit
            MeasLBL2.Text = _measureunit
            MeasLBL3.Text = _measureunit
        End Set
    End Property

    Public Property Precision() As String
        Get
            Return _precision
        End Get
        Set(ByVal value As String)
            _precision = value
        End Set
    End Property

    ''' <summary>
    ''' The argument carries the current multiply factor rather than selecting a value; the getter
    ''' ignores it.
    ''' </summary>
    Public Property NeedleValue(ByVal MulFactor As Integer) As Double
        Get
            Return _needlevalue
        End Get
        Set(ByVal value As Double)
            'if I change the Gain of this device assings automatically the factor multiply (1000/1)
            MultiplyFactor = MulFactor
            ' Example: tunevalue 0.5 with the factor switching from 1 to 1000 becomes 500, keeping
            ' the offset in the units of the new readings; any factor other than 1000 divides by
            ' 1000.
            If changedgain = True Then
                If MultiplyFactorold <> MultiplyFactor Then
                    If MultiplyFactor = 1000 Then
                        tunevalue *= 1000
                    Else
                        tunevalue /= 1000
                    End If
                End If
                changedgain = False
                MultiplyFactorold = MultiplyFactor
            End If

            _needlevalue = value - tunevalue
            NumberLBL.Text = (value).ToString(_precision)
            PictureBox1.Invalidate()
            If tuninginprogress = True Then
                ' MaxTuning and MinTuning start from 0 after a reset, so the max first moves for
                ' offset values at or above 0 and the min for values below 0; the labels show the
                ' raw value, not the offset one.
                If _needlevalue >= MaxTuning Then
                    MaxTuning = _needlevalue
                    MaxLBL.Text = (value).ToString(Precision)
                End If

                If _needlevalue < MinTuning Then
                    MinTuning = _needlevalue
                    MinLBL.Text = (value).ToString(Precision)
                End If

                ' When the offset reading leaves the narrowed range, the raw value becomes the new
                ' offset and the range becomes plus or minus a quarter of it, e.g. 40 gives -10 to
                ' 10; the reset then zeroes the extremes before the max label is set to the raw
                ' value.
                If _needlevalue >= _max Or _needlevalue <= _min Then
                    tunevalue = value
                    MinNeedleTuning = (-value) * 0.25
                    MaxNeedleTuning = (value) * 0.25
                    ResetBTN.PerformClick()
                    MaxLBL.Text = (value).ToString(Precision)
                End If
            End If
        End Set

    End Property

    Public WriteOnly Property Max() As Double
        Set(ByVal value As Double)
            ' Outside tuning, a value not above the current minimum is ignored and the last
            ' accepted maximum is kept.
            If tuninginprogress = False Then
                If value > _min Then
                    _max = value
                    oldmaximum = _max
                    PictureBox1.Invalidate()
                Else
                    _max = oldmaximum
                End If

            End If

            ' During tuning any value above the minimum is replaced by the tuning maximum, so
            ' outside range changes cannot widen the narrowed scale; no repaint is requested here.
            If tuninginprogress = True Then
                If value > _min Then _max = _maxneedletuning
            End If


            changedgain = True
        End Set
    End Property

    Public WriteOnly Property Min() As Double
        Set(ByVal value As Double)
            ' Min is assigned first and then checked against the current maximum; a value not
            ' below it reverts to the last accepted minimum, in tuning as well as outside it.
            _min = value
            If value < _max Then
                _min = value
                oldminimum = _min
                PictureBox1.Invalidate()
            Else
                _min = oldminimum
            End If

            If tuninginprogress = False Then
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stores the tuning limit and routes it through Max, whose tuning branch then picks up the
    ''' stored value.
    ''' </summary>
    Private WriteOnly Property MaxNeedleTuning() As Double
        Set(ByVal value As Double)
            _maxneedletuning = value
            Max = _maxneedletuning
        End Set
    End Property

    ''' <summary>
    ''' Routes the tuning lower limit through the validation in Min.
    ''' </summary>
    Private WriteOnly Property MinNeedleTuning() As Double
        Set(ByVal value As Double)
            _minneedletuning = value
            Min = _minneedletuning
        End Set
    End Property


    Private Sub StartBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartBTN.Click
        ' Tuning cannot start while the needle value is negative.
        If _needlevalue < 0 And StartBTN.Text = "START TUNING" Then
            Exit Sub
        End If
        If StartBTN.Text = "START TUNING" Then
            TuninginprogressLBL.Visible = True
            ResetBTN.Visible = True
            StartBTN.Text = "STOP TUNING"
            tuninginprogress = True
            ' tunevalue is 0 outside tuning, so _needlevalue here equals the raw reading, which
            ' becomes the offset.
            tunevalue = _needlevalue
            maxbeforetuning = _max
            minbeforetuning = _min
            ' Min is set before Max, so the new minimum is checked against the current maximum.
            ' Near zero the range is fixed at -2 to 2; otherwise a reading of 8 gives -2 to 2 and
            ' 40 gives -10 to 10.
            If _needlevalue > -0.1 And _needlevalue < 0.1 Then
                MinNeedleTuning = -2
                MaxNeedleTuning = 2
            Else
                MinNeedleTuning = (-_needlevalue) * 0.25
                MaxNeedleTuning = (_needlevalue) * 0.25
            End If
        Else
            ' tuninginprogress is cleared before restoring so Max takes its non-tuning branch; Min
            ' is restored first and is checked against the still-narrow tuning maximum.
            ResetBTN.PerformClick()
            TuninginprogressLBL.Visible = False
            ResetBTN.Visible = False
            StartBTN.Text = "START TUNING"
            tuninginprogress = False
            MaxLBL.Text = "------"
            MinLBL.Text = "------"

            tunevalue = 0
            Min = minbeforetuning
            Max = maxbeforetuning

        End If
    End Sub

    Private Sub ResetBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetBTN.Click
        ' Zeroes the recorded extremes; NeedleValue also triggers this through PerformClick when
        ' it re-centers.
        MaxTuning = 0
        MinTuning = 0
        MaxLBL.Text = (MaxTuning).ToString(Precision)
        MinLBL.Text = (MinTuning).ToString(Precision)
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        ' The arc must be drawn before the needle because DrawAnArc sets ArcX, ArcY and
        ' NeedleLength.
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        DrawAnArc(e.Graphics)
        DrawNeedle(e.Graphics)
        e.Graphics.SmoothingMode = SmoothingMode.Default
    End Sub


    Private Sub DrawAnArc(ByVal gr As Graphics)
        gr.Clear(PictureBox1.BackColor)
        Dim pen As New Pen(Color.Black, 2)

        Dim temp As Integer
        Dim temp2 As Integer
        Dim imgX As Integer
        Dim imgY As Integer


        ' The scale uses a square bounding box sized from 90% of the box. If half the width is
        ' below the height, the side is the width; otherwise it is twice the height, so only the
        ' top half shows. Example: a 200 by 100 box gives 180 and 90, 90 is not below 90, so the
        ' side is 180.
        temp = PictureBox1.Width * 0.9
        temp2 = PictureBox1.Height * 0.9


        If (temp / 2) < temp2 Then
            temp2 = temp
        Else
            temp = temp2 * 2
            temp2 = temp2 * 2
        End If

        imgX = 0
        imgY = 0
        imgX = (PictureBox1.Width / 2) - (temp / 2)
        ' Dividing by 1.9 instead of 2 puts the ellipse center a little above the bottom edge; for
        ' the 200 by 100 box, imgY is 5 and the center is at y 95.
        imgY = PictureBox1.Height - (temp2 / 1.9)
        gr.DrawArc(pen, imgX, imgY, temp, temp2, startAngle, sweepAngle)

        Dim outerRect As New RectangleF(imgX, imgY, temp, temp2)
        Dim innerRect_Bareras As New RectangleF(imgX + 20, imgY + 20, temp - 40, temp2 - 40)
        Dim innerRect_Line As New RectangleF(imgX + 10, imgY + 10, temp - 20, temp2 - 20)

        numberRect = New RectangleF(imgX + 50, imgY + 50, temp - 100, temp2 - 100)

        Dim i As Integer

        ' Steps of 16 degrees give 11 major ticks at 190, 206, ... 350, the same angles
        ' PaintNumbers uses; the next loop steps 1 degree for 161 minor ticks.
        For i = startAngle To startAngle + sweepAngle Step sweepAngle / 10
            PaintBar(gr, outerRect, innerRect_Bareras, i, 2, Color.Black)
        Next i

        For i = startAngle To startAngle + sweepAngle Step sweepAngle / 160
            PaintBar(gr, outerRect, innerRect_Line, i, 1, Color.Black)
        Next i


        PaintNumbers(gr)

        pen.Dispose()

        ' The needle pivots on the ellipse center, and its length is the vertical radius.
        ArcX = CInt(outerRect.Size.Width / 2 + outerRect.Left)
        ArcY = CInt(outerRect.Size.Height / 2 + outerRect.Top)
        NeedleLength = CInt(outerRect.Height / 2)
    End Sub

    Private Sub DrawNeedle(ByVal gr As Graphics)
        Dim a As Double = 0
        ' Maps min to -80 and max to +80 degrees of clockwise rotation from straight up, matching
        ' the 190 and 350 ends of the arc. Example: range 0 to 100 and value 25 give ratio 1.6 and
        ' angle -40. Values outside the range are pinned to an end.
        If _needlevalue >= _min And _needlevalue <= _max Then
            Dim ratio As Double = 160 / (_max - _min)
            a = ((_needlevalue - _min) * ratio) - 80
        End If
        If _needlevalue < _min Then
            a = -80
        End If
        If _needlevalue > _max Then
            a = 80
        End If

        gr.TranslateTransform(ArcX, ArcY)
        gr.RotateTransform(a)

        ' A triangle 20 px wide at the pivot with its tip at the radius, pointing straight up
        ' before the rotation is applied.
        Dim p1 As New Point(-NeedleWidth / 2, 0)
        Dim p2 As New Point(0, -NeedleLength)
        Dim P3 As New Point(0 + NeedleWidth / 2, 0)

        Dim points As Point() = {p1, p2, P3, p1}

        gr.DrawLine(Pens.Black, p1, p2)
        gr.DrawLine(Pens.Black, p2, P3)
        gr.FillPolygon(Brushes.Black, points)
    End Sub

    Private Sub PaintNumbers(ByVal g As Graphics)
        Dim angle As Double = 180
        Dim text As String = String.Empty
        Dim fon As New Font("Arial Narrow", 16)
        Dim br As Brush = New SolidBrush(Color.Black)
        Dim formatfort As String = String.Empty
        ' The label step is a tenth of the range; the format gives two decimals for ranges up to
        ' 1, one below 10, none otherwise. Example: -2 to 2 yields -2.0, -1.6, ... 2.0.
        Dim value As Double = (_max - _min) / 10
        Dim j As Integer = 0
        If (_max - _min) <= 1 Then
            formatfort = "#0.00"
        ElseIf (_max - _min) > 1 And (_max - _min) < 10 Then
            formatfort = "#0.0"
        Else : formatfort = "#0"
        End If

        ' Same angles as the major ticks, so label j sits beside tick j.
        For i As Integer = startAngle To startAngle + sweepAngle Step sweepAngle / 10
            text = (_min + value * j).ToString(formatfort)
            Dim textPos As PointF = CalcTextPosition(i, MeasureText(g, text, fon, numberRect.Width))
            g.DrawString(text, fon, br, textPos)
            j = j + 1
        Next i
        br.Dispose()
        fon.Dispose()


    End Sub
    Private Sub PaintBar(ByVal g As Graphics, _
                   ByVal outerRect As RectangleF, _
                   ByVal innerRect As RectangleF, _
                   ByVal a As Double, _
                   ByVal width As Single, _
                   ByVal c As Color)

        Dim bari As New Pen(c, width)

        ' Draws a radial tick from the inner ellipse out to the outer one at the given angle in
        ' degrees.
        Dim pFrom As PointF = PointInEllipse(innerRect, a)
        Dim pTo As PointF = PointInEllipse(outerRect, a)
        g.DrawLine(bari, pFrom, pTo)
        bari.Dispose()

    End Sub

    Private Function PointInEllipse(ByVal rect As RectangleF, ByVal angle As Double) As PointF
        Dim p As PointF

        Dim RadiusX As Double = rect.Width / 2
        Dim RadiusY As Double = rect.Height / 2

        ' 57.3 approximates degrees per radian, converting the angle for Math.Cos and Math.Sin;
        ' the point lies on the ellipse inscribed in rect.
        Dim X As Double = RadiusX * Math.Cos(angle / 57.3) + RadiusX + rect.X
        Dim Y As Double = RadiusY * Math.Sin(angle / 57.3) + RadiusY + rect.Y

        p = New PointF(X, Y)

        Return p
    End Function

    Private Function MeasureText(ByVal g As Graphics, ByVal text As String, ByVal f As Font, ByVal maxwidth As Integer) As SizeF
        ' Copies the typographic format, clears its flags and trimming, and measures the text
        ' wrapped to maxwidth.
        Dim fmt As New StringFormat(StringFormat.GenericTypographic)
        fmt.FormatFlags = CType(0, StringFormatFlags)
        fmt.Trimming = StringTrimming.None

        Dim sz As SizeF = g.MeasureString(text, f, maxwidth, fmt)
        fmt.Dispose()

        Return sz
    End Function

    Private Function CalcTextPosition(ByVal angle As Double, ByVal size As SizeF) As PointF

        Dim point As PointF = PointInEllipse(numberRect, angle)

        ' Shifts the label left by a cosine-weighted share of its width, more on the left half of
        ' the arc. Example: at 190 degrees the cosine is about -0.985, so the shift is about 0.51
        ' of the width; at 270 it is 0.1 of the width.
        If angle < 270 Then
            point.X -= (size.Width / 2) * (2 + Math.Cos(angle / 57.3))
        Else
            point.X -= (size.Width / 2) * (0.2 + Math.Cos(angle / 57.3))
        End If

        ' Raises the label by its full height at the top (270, sine -1) and by about 0.59 of it at
        ' 190.
        point.Y -= (size.Height / 2) * (1 - Math.Sin(angle / 57.3))

        Return point
    End Function


End Class
