Imports System.Globalization
Imports System.Threading

Partial Public Class Plus2FORMOLD
    Inherits System.Windows.Forms.Form

#Region "SCALE FACTOR"
    Public Sub ChangeMulFactor(ByVal MulFactor As Double)
        MultiplyFactor = MulFactor
        If MulFactor <> 1 Then
            MulFactorLBL.BackColor = Color.FromArgb(247, 156, 66)
            MulFactorLBL.Text = "Scale Factor = " & MultiplyFactor
        Else
            MulFactorLBL.BackColor = Color.LightSteelBlue
            MulFactorLBL.Text = "Scale Factor = 1"
        End If
        DataLogging1.MultiplyFactor = MultiplyFactor
        SetGainsOnMeasureMode()
        SetCTRLSMaxRanges()
    End Sub
#End Region

#Region "STATISTICS"
    Public Sub ChangeStatDuration(ByVal Duration As Integer)
        StatDuration = Duration
        StatisticsCTRL1.StatisticDuration = StatDuration
        StatisticsCTRL1.ResetDisplay()
        StatisticsCTRL1.ResetValues()
    End Sub

    Public Sub ChangeStatMode(ByVal Mode As Integer)
        StatMode = Mode
        StatisticsCTRL1.StatisticMode = StatMode
        ' Off: nothing to save.
        StatSaveBTN.Enabled = Mode <> 0
    End Sub
#End Region

End Class
