Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>
''' One point per pulse (energy) or FIT result, numbered from 1 since the last reset. X shows the pulses X_Min to
''' X_Max and moves on with the newest once they pass X_Max (older points are dropped); with AutosizeCHBX it
''' shows every pulse. Y follows the data. The process band is two red lines.
''' </summary>
Public Class EnergyFitGraph

    Private _pulse As Integer = 0
    Private _measureunit As String = ""
    Private _ytitle As String = "Energy"

    Public Property ProcessLimitsActive As Boolean
    Public Property ProcessLimitMax As Double
    Public Property ProcessLimitMin As Double

    ' The point a window adds for each pulse or FIT result.
    Public WriteOnly Property Sample As Double
        Set(ByVal value As Double)
            _pulse += 1
            Chart1.Series(0).Points.AddXY(_pulse, value)
            SetLimits()
        End Set
    End Property

    Public Property X_Max As Integer
        Get
            Return CInt(Val(XMax_TXT.Text))
        End Get
        Set(ByVal value As Integer)
            XMax_TXT.Text = value
        End Set
    End Property

    Public Property X_Min As Integer
        Get
            Return CInt(Val(XMin_TXT.Text))
        End Get
        Set(ByVal value As Integer)
            XMin_TXT.Text = value
        End Set
    End Property

    Public WriteOnly Property Precision As String
        Set(ByVal value As String)
            Chart1.ChartAreas(0).AxisY.LabelStyle.Format = value
        End Set
    End Property

    Public WriteOnly Property MeasureUnit As String
        Set(ByVal value As String)
            _measureunit = value
            Chart1.ChartAreas(0).AxisY.Title = _ytitle & " [" & _measureunit & "]"
        End Set
    End Property

    Public WriteOnly Property Y_Title As String
        Set(ByVal value As String)
            _ytitle = value
            MeasureUnit = _measureunit
        End Set
    End Property

    ' Set after the limits, whether typed (True) or switched on (False): the band is redrawn at them.
    Public WriteOnly Property LimitsChanged As Boolean
        Set(ByVal value As Boolean)
            SetLimits()
        End Set
    End Property

    ' Redraws the X window and the process band (none while the limits are off).
    Public Sub SetLimits()
        Dim lo As Double = X_Min, hi As Double = X_Max
        If AutosizeCHBX.Checked Then
            lo = 0
            hi = Math.Max(_pulse, 1)
        ElseIf _pulse > hi Then
            lo += _pulse - hi
            hi = _pulse
            Do While Chart1.Series(0).Points(0).XValue < lo
                Chart1.Series(0).Points.RemoveAt(0)
            Loop
        End If
        Chart1.ChartAreas(0).AxisX.Minimum = lo
        Chart1.ChartAreas(0).AxisX.Maximum = hi
        Chart1.Series(1).Points.Clear()
        Chart1.Series(2).Points.Clear()
        If ProcessLimitsActive Then
            Chart1.Series(1).Points.AddXY(lo, ProcessLimitMax)
            Chart1.Series(1).Points.AddXY(hi, ProcessLimitMax)
            Chart1.Series(2).Points.AddXY(lo, ProcessLimitMin)
            Chart1.Series(2).Points.AddXY(hi, ProcessLimitMin)
        End If
    End Sub

    Private Sub ResetGraphBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ResetGraphBTN.Click
        Chart1.Series(0).Points.Clear()
        _pulse = 0
        SetLimits()
    End Sub

    Private Sub Axes_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles XMin_TXT.TextChanged, XMax_TXT.TextChanged, AutosizeCHBX.CheckedChanged
        SetLimits()
    End Sub

End Class
