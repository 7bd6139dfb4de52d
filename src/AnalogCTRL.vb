''' <summary>
''' Half-dial needle gauge. The scale runs clockwise from 190° to 350°, with 270° straight up, and
''' has 11 labels that follow MIN and MAX.
''' </summary>
Public Class AnalogCTRL

    Private numberRect As System.Drawing.RectangleF

    ' containing rectangle for the labels 
    Private ArcX, ArcY As Integer ' center of rotation 
    Private NeedleLength As Integer ' length of needle 

    Private _needlevalue As Double = 0
    Private oldneedlevalue As Double = 0
    Private NeedleWidth As Integer = 20
    Private minimum As Double = 0
    Private oldminimum As Double = 0
    Private oldmaximum As Double = 100
    Private maximum As Double = 100
    Private _precision As String = "#0.0"
    Private startAngle As Integer = 190 'Angulo de inicio del arco
    Private sweepAngle As Integer = 160 'Angulo de el arco

    Public Property MIN() As Double
        Get
            Return minimum
        End Get
        Set(ByVal value As Double)
            ' A value not below MAX is ignored and the old minimum is kept. To move to a range
            ' above the current one, set MAX first. With 0..100, setting MIN=200 before MAX=300 is
            ' dropped.
            If value < maximum Then
                minimum = value
                oldminimum = minimum
                Me.Invalidate() ' needed to redraw the control because the value has changed
            Else
                minimum = oldminimum
            End If
        End Set
    End Property
    Public Property MAX() As Double
        Get
            Return maximum
        End Get
        Set(ByVal value As Double)
            ' A value not above MIN is ignored, so lower MIN first when moving the range down.
            If value > minimum Then
                maximum = value
                oldmaximum = maximum
                Me.Invalidate() ' needed to redraw the control because the value has changed
            Else
                maximum = oldmaximum
            End If
        End Set
    End Property
    Public Property VAL() As Double
        Get
            Return _needlevalue
        End Get
        Set(ByVal value As Double)
            ' A value outside MIN..MAX is ignored and the needle stays at the last accepted value.
            If value >= minimum And value <= maximum Then
                _needlevalue = value
                oldneedlevalue = _needlevalue
                Me.Invalidate() ' needed to redraw the control because the value has changed
            Else
                _needlevalue = oldneedlevalue
            End If

        End Set
    End Property
    Public Property PRECISION() As String
        Get
            Return _precision
        End Get
        Set(ByVal value As String)
            _precision = value
        End Set
    End Property

    Private Sub NeedleCTRL_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' DrawAnArc must run first, because it sets ArcX, ArcY and NeedleLength, which DrawNeedle
        ' uses.
        DrawAnArc(e.Graphics)
        DrawNeedle(e.Graphics)
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.Default
    End Sub
    Private Sub DrawAnArc(ByVal gr As Graphics)
        gr.Clear(BackColor)

        Dim myPen As Pen = New Pen(Drawing.Color.Black, 2)
        Dim ArcWidth, ArcHeight As Integer
        ' The dial circle is sized from 90% of the control. For 764x440: 688 wide, and 688/2 <
        ' 396, so the height is also 688.
        ArcWidth = Me.Width * 0.9
        ArcHeight = Me.Height * 0.9
        If ArcWidth / 2.0 < ArcHeight Then
            ArcHeight = ArcWidth
        Else
            ' When the control is wide, the circle diameter becomes twice 90% of the height, so
            ' the upper half fits.
            ArcWidth = ArcHeight * 2
            ArcHeight = ArcHeight * 2
        End If
        Dim X = 0
        Dim Y = 0
        X = CInt(Me.Width / 2.0 - ArcWidth / 2.0)
        ' Puts the centre near the bottom edge, at Y + ArcHeight/2 ≈ Height - 0.026*ArcHeight, so
        ' only the upper half of the circle is visible.
        Y = CInt(Me.Height - ArcHeight / 1.9)

        gr.DrawArc(myPen, X, Y, ArcWidth, ArcHeight, startAngle, sweepAngle)
        Dim outerRect As New RectangleF(X, Y, ArcWidth, ArcHeight)
        Dim innerRect As New RectangleF(X + 20, Y + 20, ArcWidth - 40, ArcHeight - 40)
        Dim innerRect2 As New RectangleF(X + 10, Y + 10, ArcWidth - 20, ArcHeight - 20) 'definiendo rectangulo entre la escala
        ' Labels sit 50 px inside the outer edge, clear of the 20 px major ticks.
        numberRect = New RectangleF(X + 50, Y + 50, ArcWidth - 100, ArcHeight - 100)

        'Pintando las marcas de los valores
        Dim i As Integer
        ' 11 major ticks 16° apart, at 190, 206, … 350.
        For i = startAngle To startAngle + sweepAngle Step sweepAngle / 10.0 ' cada escala principal sera de 1/10 del valor 
            PaintBar(gr, outerRect, innerRect, i, 2, Drawing.Color.Black)
        Next i
        'Pintando las marcas de la escala
        For i = startAngle To startAngle + sweepAngle Step sweepAngle / 160.0
            PaintBar(gr, outerRect, innerRect2, i, 1, Drawing.Color.Black)
        Next i
        'Pintando los numeros del Arco
        PaintNumbers(gr)
        myPen.Dispose()

        'Pasamos los valores 
        ArcX = CInt(outerRect.Size.Width / 2.0! + outerRect.Left)
        ArcY = CInt(outerRect.Size.Height / 2.0! + outerRect.Top)
        NeedleLength = CInt(outerRect.Height / 2.0!)
    End Sub
    Private Sub DrawNeedle(ByVal gr As Graphics)
        ' This is the number of degrees to rotate the current 
        ' drawing in order to draw the current needle reading. 
        Dim RotateNeedleBy As Double = 0

        ' If the value is outside MIN..MAX, for example after the range changed, the rotation
        ' stays 0 and the needle points straight up at mid-scale.
        If _needlevalue >= minimum And _needlevalue <= maximum Then
            Dim RangeDegrees As Double = 160 / (MAX - MIN) ' calculando la cantidad de grados por unidad
            ' Converts the value to a rotation from vertical. With 0..100 and 25, this gives
            ' 1.6°/unit × 25 − 80 = −40°, which is the 230° mark on the arc.
            RotateNeedleBy = (_needlevalue - MIN) * RangeDegrees - 80 'calculando el angulo de rotacion para la magnitud indicada
        End If
        'rotating the current drawing the needle value number of degrees 
        gr.TranslateTransform(ArcX, ArcY)
        gr.RotateTransform(RotateNeedleBy)
        'Draw the needle into the rotated drawing. 
        Dim p1 As New Point(-NeedleWidth / 2, 0)
        Dim p2 As New Point(0, -NeedleLength)
        Dim p3 As New Point(0 + NeedleWidth / 2, 0)
        Dim points As Point() = New Point() {p1, p2, p3, p1}
        gr.DrawLine(Pens.Black, p1, p2)
        gr.DrawLine(Pens.Black, p2, p3)
        gr.FillPolygon(Brushes.Black, points) 'Fill the needle contents
    End Sub
    Private Sub PaintNumbers(ByVal g As Graphics)
        Dim x As Integer
        Dim labelSweep As Double = 180
        Dim text As String = String.Empty
        Dim oFont As New Font("Arial Narrow", 16)
        Dim brush As Brush = New SolidBrush(Color.Black)
        Dim lastText As SizeF
        Dim inc As Double = (maximum - minimum) / 10
        'Call the PointInEllipse for an arc that we made. 
        Dim cont As Integer = 0
        'Precision
        If maximum - minimum <= 1 Then
            _precision = "#0.00"
        ElseIf maximum - minimum > 1 And maximum - minimum < 10 Then
            _precision = "#0.0"
        Else
            _precision = "#0"
        End If

        For x = startAngle To startAngle + sweepAngle Step sweepAngle / 10
            ' Label n is MIN + n × (MAX − MIN)/10, placed at the nth major tick.
            Dim valor As String = (minimum + (inc * cont)).ToString(_precision)
            Dim textPosition As PointF = CalcTextPosition(x, MeasureText(g, valor, oFont, numberRect.Width))
            g.DrawString(valor, oFont, brush, textPosition)
            cont += 1
        Next x
        oFont.Dispose()
        brush.Dispose()
    End Sub

    Private Sub PaintBar(ByVal g As Graphics, ByVal outerRect As RectangleF, ByVal innerRect As RectangleF, ByVal a As Double, ByVal width As Single, ByVal c As Color)
        ' The way this works is straightforward. 
        ' It creates a pen with the proper width, and draws a line 
        ' between the desired angle's intersection on both the outer 
        ' and inner ellipse. 
        Dim pen As New Pen(c, width)
        ' Get the two points that form the line. 
        Dim innerPoint As PointF = PointInEllipse(innerRect, a)
        Dim outerPoint As PointF = PointInEllipse(outerRect, a)
        ' Draw the line between the two points; 
        g.DrawLine(pen, innerPoint, outerPoint)
        pen.Dispose()
    End Sub

    Private Function PointInEllipse(ByVal rect As RectangleF, ByVal angle As Double) As PointF
        ' Here we return the point that the given angle 'intersects' the 
        ' given ellipse. Sine and cosine stretch the unit circle into an ellipse. 
        Dim xRadius, yRadius, pX, pY As Double
        ' Get the x/y radiuses of the ellispe (different if its not a circle). 
        xRadius = rect.Width / 2.0!
        yRadius = rect.Height / 2.0!
        ' Simple, basic trigonometry. 
        ' Cos gives us our x, and Sin gives us our y. 
        pX = xRadius * System.Math.Cos(angle / 57.3) + xRadius + rect.X
        pY = yRadius * System.Math.Sin(angle / 57.3) + yRadius + rect.Y
        PointInEllipse = New PointF(pX, pY)
    End Function

    Private Function MeasureText(ByVal g As Graphics, ByVal text As String, ByVal f As Font, ByVal maxwidth As Integer) As SizeF
        ' GenericTypographic leaves out the extra padding of the default format. Clearing
        ' FormatFlags lets text wrap within maxwidth.
        Dim sf As New StringFormat(StringFormat.GenericTypographic)
        sf.FormatFlags = 0
        sf.Trimming = StringTrimming.None
        Dim sz As SizeF = g.MeasureString(text, f, maxwidth, sf)
        sf.Dispose()
        Return sz
    End Function

    Private Function CalcTextPosition(ByVal angle As Double, ByVal size As SizeF) As PointF
        ' Here we find the position to put the top left corner of the 
        ' text so it all fits inside the arc that we want. 
        ' Get the point at the desired angle. 
        Dim p As PointF = PointInEllipse(numberRect, angle)
        ' The MeasureText function returns the amount of space that will be taken up by the text. 
        ' We'll use it to make sure we have enough room to draw it all. 
        ' The following is mainly some math to translate the angle into a location on the cicle 
        ' where the text should be drawn. 
        If angle < 270 Then
            ' The horizontal offset depends on the side of the dial. At 190°, cos ≈ −0.985, so the
            ' text shifts left by about half its width. At 350°, the shift is about 1.19
            ' half-widths.
            p.X = p.X - ((size.Width / 2.0!) * (2.0! + System.Math.Cos(angle / 57.3)))
        Else
            p.X = p.X - ((size.Width / 2.0!) * (0.2 + System.Math.Cos(angle / 57.3)))
        End If
        ' At 270°, where sin = −1, the text is raised by its full height, so it sits just above
        ' the point. At the ends it is raised by about 0.59 of its height.
        p.Y = p.Y - size.Height / 2.0! * (1.0! - System.Math.Sin(angle / 57.3))
        CalcTextPosition = p
    End Function
End Class
