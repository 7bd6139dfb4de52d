Imports System.Globalization

Partial Public Class PcPlugV3Form
    Inherits System.Windows.Forms.Form

#Region "SCALE FACTOR"

    Public Sub ChangeMulFactor(ByVal MulFactor As Double)
        MultiplyFactor = MulFactor
        ' A factor other than 1 turns the label orange so scaled readings stand out.
        If Not (MulFactor = 1) Then
            MulFactorLBL.BackColor = System.Drawing.Color.FromArgb(247, 156, 66)
            MulFactorLBL.Text = "Scale Factor = " & MultiplyFactor
        Else
            MulFactorLBL.BackColor = System.Drawing.Color.LightSteelBlue
            MulFactorLBL.Text = "Scale Factor = 1"
        End If
        ' The logger gets the same factor so logged values match the display.
        DataLogging1.MultiplyFactor = MultiplyFactor
        SetGainsOnMeasureMode()
        SetCTRLSMaxRanges()
    End Sub

#End Region

#Region "LOGGING"

    Private Sub TimedLogStopped()
        ' The button reads "STOP" while logging, so this click routes to StopLogging. The trend
        ' graph is then frozen on the logged data.
        Call SaveLogBTN.PerformClick()
        TrendGraph.Freeze_CHBX.CheckState = CheckState.Checked
    End Sub
    Private Sub SetGraphForTimedLog(Timedduration As Int32)
        Call TrendGraph.SetGraphForTimedLog(Timedduration)
    End Sub

#End Region

#Region "STATISTICS"

    ''' <summary>
    ''' change the statistic duration, update the label in the statistic mode block, reset the graph and statistic
    ''' </summary>
    Public Sub ChangeStatDuration(ByVal Duration As Integer)
        StatDuration = Duration
        StatisticsCTRL1.StatisticDuration = StatDuration
        ' The display and accumulated values are reset so that statistics from the old duration
        ' are not mixed with the new one.
        StatisticsCTRL1.ResetDisplay()
        StatisticsCTRL1.ResetValues()
    End Sub

    ''' <summary>
    ''' Change the mode of statistic (x: constant sampling / x:variable sampling), update the mode in the statistic control and reset
    ''' </summary>
    Public Sub ChangeStatMode(ByVal Mode As Integer)
        StatMode = Mode
        StatisticsCTRL1.StatisticMode = StatMode
        ' Mode 0 disables saving statistics.
        If Mode = 0 Then
            StatSaveBTN.Enabled = False
        Else
            StatSaveBTN.Enabled = True
        End If
    End Sub

#End Region

#Region "WAVELENGTH"

    Private Sub SetLambdaSlideMenu()

        Dim FixedLambdaBTN_Array_Index As Integer

        FixedLambdaBTN_Array_Index = 0

        ' only if the eeprom of PIN26 or PIN26W
        If PcPlugV3EEPROM1.KEFUN <> 9 Then

            For i = 0 To 16

                ' The table is read as consecutive characterized rows from row 0 with a non-zero
                ' coefficient, then a zero-coefficient row or row 14 ending the interpolation
                ' range. Every later non-zero row becomes a fixed-lambda button. So at most 14
                ' rows take part in interpolation.
                If LambdaCoeffArray(i, 1) = 0 Or i > 13 Then
                    ' if PIN26 (so I can't have already characterized lambda btn)
                    ' check what is the interpolation Max (for interpolation work we need some lambdas, with coefficient ,already set)
                    If i > 0 Then InterpolationLambdaMax = LambdaCoeffArray(i - 1, 0)

                    ' This walks i up to 16, so once the first terminator is found the For loop
                    ' ends after this pass. The Select stores only the first four buttons in the
                    ' settings.
                    While i < 16
                        If LambdaCoeffArray(i, 1) <> 0 Then
                            FixedLambdaBTN_Array(FixedLambdaBTN_Array_Index).Text = LambdaCoeffArray(i, 0)
                            FixedLambdaBTN_Array(FixedLambdaBTN_Array_Index).Enabled = True
                            Select Case FixedLambdaBTN_Array_Index
                                Case 0
                                    plus2formSettings.FixedLambda1 = LambdaCoeffArray(i, 0)
                                Case 1
                                    plus2formSettings.FixedLambda2 = LambdaCoeffArray(i, 0)
                                Case 2
                                    plus2formSettings.FixedLambda3 = LambdaCoeffArray(i, 0)
                                Case 3
                                    plus2formSettings.FixedLambda4 = LambdaCoeffArray(i, 0)
                            End Select
                            FixedLambdaBTN_Array_Index += 1
                        End If
                        i += 1
                    End While
                End If


                ' This relies on InterpolationLambdaMin being 99999 on entry. If row 0 already has
                ' a zero coefficient, it stays 99999 and the edit range below is not enabled.
                If InterpolationLambdaMin = 99999 And i < 16 Then
                    'if here I haven't found a lambda with coeff = 0; so InterpolationLambdaMin is still equal to 99999.
                    InterpolationLambdaMin = LambdaCoeffArray(i, 0)
                End If

            Next

            If Not InterpolationLambdaMin = 99999 Then

                EditLambdaForm.EditLambdaLBL.Text = "Edit Lambda from " & InterpolationLambdaMin & "nm to " & InterpolationLambdaMax & "nm"
                EditLambdaForm.EditLambdaLBL.Visible = True
                EditLambdaForm.Limit_Min = InterpolationLambdaMin
                EditLambdaForm.Limit_Max = InterpolationLambdaMax

                EditLambdaForm.EditUserLambdaBTN1.Enabled = True
                EditLambdaForm.EditUserLambdaBTN2.Enabled = True
                EditLambdaForm.EditUserLambdaBTN3.Enabled = True
                EditLambdaForm.EditUserLambdaBTN4.Enabled = True
                EditLambdaForm.EditUserLambdaBTN5.Enabled = True
                EditLambdaForm.EditUserLambdaBTN6.Enabled = True
            End If
        End If

        ' only if the eeprom of PD
        If PcPlugV3EEPROM1.KEFUN = 9 Then

            EditLambdaForm.EditLambdaLBL.Text = "Edit Lambda from " & PcPlugV3EEPROM1.PDLIN & " nm to " & PcPlugV3EEPROM1.PDLFI & " nm"
            EditLambdaForm.Limit_Min = PcPlugV3EEPROM1.PDLIN
            EditLambdaForm.Limit_Max = PcPlugV3EEPROM1.PDLFI
            EditLambdaForm.EditUserLambdaBTN1.Enabled = True
            EditLambdaForm.EditUserLambdaBTN2.Enabled = True
            EditLambdaForm.EditUserLambdaBTN3.Enabled = True
            EditLambdaForm.EditUserLambdaBTN4.Enabled = True
            EditLambdaForm.EditUserLambdaBTN5.Enabled = True
            EditLambdaForm.EditUserLambdaBTN6.Enabled = True
        End If

        ' This lets pending messages run so the enabled controls repaint. Other handlers may run
        ' re-entrantly at this point.
        Application.DoEvents()

    End Sub

    Private Sub UserLambda1Added(ByVal UserLambda As String)
        plus2formSettings.UserLambda1 = UserLambda
    End Sub

    Private Sub UserLambda2Added(ByVal UserLambda As String)
        plus2formSettings.UserLambda2 = UserLambda
    End Sub

    Private Sub UserLambda3Added(ByVal UserLambda As String)
        plus2formSettings.UserLambda3 = UserLambda
    End Sub

    Private Sub UserLambda4Added(ByVal UserLambda As String)
        plus2formSettings.UserLambda4 = UserLambda
    End Sub

    Private Sub UserLambda5Added(ByVal UserLambda As String)
        plus2formSettings.UserLambda5 = UserLambda
    End Sub

    Private Sub UserLambda6Added(ByVal UserLambda As String)
        plus2formSettings.UserLambda6 = UserLambda
    End Sub

    Private Sub LambdaTextChanged(ByVal LambdaValue As String)
        Try
            LambdaLBL.Text = LambdaValue & "nm"
            LambdaTXT.Text = "Wavelength: " & LambdaValue & "nm"
            ' Convert.ToInt16 throws on non-numeric text or values above 32767, and the Catch
            ' swallows it. The labels above are then already updated while the coefficient and the
            ' saved lambda are not.
            LambdaSelected(Convert.ToInt16(LambdaValue))
        Catch ex As Exception
            ' i try to catch the second invocation of LambdaTextChanged generated by the EditLambda when it saves, if I don't do this the program will crash at startup
        End Try
    End Sub


    Private Sub LambdaSelected(ByVal Lambda As Integer)

        ' "0nm" marks a missing wavelength and is shown in red.
        If String.Compare(LambdaLBL.Text, "0nm") = 0 Then
            CustomPanel4.BackColor = Color.Red
            CustomPanel4.BackColor2 = Color.Red
            LambdaTXT.BackColor = Color.Red
            CustomPanel4.Invalidate()
        Else
            CustomPanel4.BackColor = Color.LightSteelBlue
            CustomPanel4.BackColor2 = Color.LightSteelBlue
            LambdaTXT.BackColor = Color.LightSteelBlue
            CustomPanel4.Invalidate()
        End If

        plus2formSettings.SelectedLambda = Lambda

        If Not (PcPlugV3EEPROM1.KEFUN = 9) Then
            If Lambda <= InterpolationLambdaMax And Lambda >= InterpolationLambdaMin Then

                ' the min of Lambda has already been checked
                For i As Integer = 0 To 16
                    ' Lambda >= InterpolationLambdaMin, which is row 0's lambda, so the first
                    ' match has i >= 1 and i - 1 is a valid row.
                    If LambdaCoeffArray(i, 1) <> 0 Or i < 13 Then
                        If LambdaCoeffArray(i, 0) > Lambda Then
                            ' here I know that I am between two values
                            ' I compute the correction coefficient
                            Dim LambdaCoeff As Double
                            Dim Lambda_Lambda_min, Lambda_min As Double
                            Dim Lambda_Lambda_max, Lambda_max As Double
                            Dim Coeff_Lambda_max As Double

                            Lambda_Lambda_min = Lambda
                            Lambda_min = LambdaCoeffArray(i - 1, 0)
                            Lambda_Lambda_max = LambdaCoeffArray(i, 0)
                            Lambda_max = LambdaCoeffArray(i - 1, 1)

                            Coeff_Lambda_max = LambdaCoeffArray(i, 1)

                            ' Linear interpolation between rows i-1 and i, despite the names:
                            ' Lambda_max holds the coefficient at Lambda_min. Example: 800 nm →
                            ' 1.0 and 900 nm → 1.2 at 850 nm gives 0.5*1.0 + 0.5*1.2 = 1.1. A
                            ' lambda equal to a table point gets that point's coefficient.
                            LambdaCoeff = (Lambda_Lambda_min - Lambda_Lambda_max) / (Lambda_min - Lambda_Lambda_max) * Lambda_max - _
                                          (Lambda_Lambda_min - Lambda_min) / (Lambda_min - Lambda_Lambda_max) * Coeff_Lambda_max

                            PcPlugV3Samples1.SpectralCoeff = LambdaCoeff
                            Exit For
                        End If
                    End If
                Next
            Else
                ' else, only if the lambda is one of the characterized lambdas
                For i As Integer = 0 To 15
                    ' Outside the interpolation range only an exact fixed lambda is accepted.
                    ' Otherwise SpectralCoeff keeps its previous value.
                    If LambdaCoeffArray(i, 0) = Lambda Then
                        PcPlugV3Samples1.SpectralCoeff = LambdaCoeffArray(i, 1)
                        Exit For
                    End If
                Next
            End If
        Else
            Dim LambdaCoeff As Double

            Dim Lambda_Lambda_min, Lambda_min As Double
            Dim Lambda_Lambda_max, Lambda_max As Double
            Dim Coeff_Lambda_max As Double

            For i As Integer = 0 To howmanyPDlambdas - 1
                ' The i < howmanyPDlambdas test is always true inside this loop, so every PD row
                ' is considered. If Lambda is at or above the last PD lambda, no row matches and
                ' SpectralCoeff keeps its previous value.
                If LambdaCoeffArrayPD(i, 1) <> 0 Or i < howmanyPDlambdas Then
                    If LambdaCoeffArrayPD(i, 0) > Lambda Then
                        ' here I know that I am between two values
                        ' I compute the correction coefficient
                        If i = 0 Then
                            'for the first interval of PD

                            Lambda_Lambda_min = Lambda
                            ' A lambda below the first PD point also ends up here. It is
                            ' extrapolated from the first interval, so the PD table needs at least
                            ' two rows.
                            Lambda_min = LambdaCoeffArrayPD(0, 0)
                            Lambda_Lambda_max = LambdaCoeffArrayPD(1, 0)
                            Lambda_max = LambdaCoeffArrayPD(0, 1)

                            Coeff_Lambda_max = LambdaCoeffArrayPD(1, 1)
                        Else
                            ' for all the others intervals

                            Lambda_Lambda_min = Lambda
                            Lambda_min = LambdaCoeffArrayPD(i - 1, 0)
                            Lambda_Lambda_max = LambdaCoeffArrayPD(i, 0)
                            Lambda_max = LambdaCoeffArrayPD(i - 1, 1)

                            Coeff_Lambda_max = LambdaCoeffArrayPD(i, 1)

                        End If
                        LambdaCoeff = (Lambda_Lambda_min - Lambda_Lambda_max) / (Lambda_min - Lambda_Lambda_max) * Lambda_max - _
                                      (Lambda_Lambda_min - Lambda_min) / (Lambda_min - Lambda_Lambda_max) * Coeff_Lambda_max

                        PcPlugV3Samples1.SpectralCoeff = LambdaCoeff / 1000 ' / 1000 because the coefficient in the PD eeprom is defined as uA*E5 upon nW. 

                        Exit For
                    End If
                End If
            Next
        End If
    End Sub

#End Region

End Class
