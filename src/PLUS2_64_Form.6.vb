' This partial form runs the statistics save cycle, the response-time (acceleration) switch, the
' numeric display's decimal format and the wavelength selection that sets the sampler's spectral
' coefficient. The save button's caption holds the save state: SaveStat sets it to "STOP" only
' when the control reports success, and StopSaveStat restores "SAVE..." and unlocks the inputs.
' SetAccelerationMode stops acquisition, talks to the device through SendSerialCommand and then
' restarts acquisition. SetLambdaSlideMenu fills InterpolationLambdaMin and InterpolationLambdaMax
' from LambdaCoeffArray, and LambdaSelected later reads them, so it must run first for non-PD
' heads. The Decimals format string is shared by both decimal buttons and CheckDecimals.
Partial Public Class PLUS2_64_Form
    Inherits System.Windows.Forms.Form



    Private Sub StatSaveBTN_Click(sender As Object, e As EventArgs) Handles StatSaveBTN.Click
        ' The caption must match "SAVE..." exactly (case-sensitive); any other caption, normally
        ' "STOP", ends the save.
        If String.Compare(sender.text, "SAVE...") = 0 Then
            SaveStat()
        Else
            StopSaveStat()
        End If
    End Sub

    ''' <summary>
    ''' change the statistic duration, update the label in the statistic mode block, reset the graph and statistic
    ''' </summary>
    Public Sub ChangeStatDuration(ByVal Duration As Integer)
        ' The new duration is pushed to the control and both its display and its values are reset,
        ' so no earlier samples remain.
        StatDuration = Duration
        StatisticsCTRL1.StatisticDuration = StatDuration
        StatisticsCTRL1.ResetDisplay()
        StatisticsCTRL1.ResetValues()
    End Sub

    ''' <summary>
    ''' Change the mode of statistic (x: constant sampling / x:variable sampling), update the mode in the statistic control and reset
    ''' </summary>
    Public Sub ChangeStatMode(ByVal Mode As Integer)
        StatMode = Mode
        StatisticsCTRL1.StatisticMode = StatMode
        ' Mode 0 disables saving and any other value enables it. The mode combo is itself disabled
        ' while saving, so this does not run mid-save through that combo.
        If Mode = 0 Then
            StatSaveBTN.Enabled = False
        Else
            StatSaveBTN.Enabled = True
        End If
    End Sub

    Public Sub SaveStat()

        Dim LambdaString As String
        Dim SavingStatSuccess As Boolean

        LambdaString = LambdaLBL.Text

        ' The UI only switches to the saving state when Save returns True. On False the button
        ' keeps "SAVE..." and every input stays editable.
        SavingStatSuccess = StatisticsCTRL1.Save(HeadName, HeadSerial, LambdaString)

        If SavingStatSuccess Then
            StatHoursTXT.Enabled = False
            StatMinTXT.Enabled = False
            StatSecTXT.Enabled = False
            StatModeCMB.Enabled = False
            StatSaveBTN.Text = "STOP"
            StatSavingLBL64.Visible = True
            ToolStripSeparator10.Visible = True
            SavingStatBlinkingTimer.Enabled = True
        End If

    End Sub

    Public Sub StopSaveStat()

        ' Every change made by SaveStat is undone here. The back colour is reset as well, because
        ' the blink timer may have stopped on SystemColors.Control.
        StatisticsCTRL1.StopSaving(False)
        StatHoursTXT.Enabled = True
        StatMinTXT.Enabled = True
        StatSecTXT.Enabled = True
        StatModeCMB.Enabled = True
        StatSaveBTN.Text = "SAVE..."
        SavingStatBlinkingTimer.Enabled = False
        StatSavingLBL64.BackColor = Color.LightSteelBlue
        ToolStripSeparator10.Visible = False
        StatSavingLBL64.Visible = False
    End Sub

    ''' <summary>
    ''' Each tick swaps the label between the two colours, which makes it blink while a save runs.
    ''' Timer2 drives the same toggle.
    ''' </summary>
    Private Sub SavingStatBlinking_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SavingStatBlinkingTimer.Tick, Timer2.Tick
        If StatSavingLBL64.BackColor = Color.LightSteelBlue Then
            StatSavingLBL64.BackColor = SystemColors.Control
        Else
            StatSavingLBL64.BackColor = Color.LightSteelBlue
        End If
    End Sub

    Public Sub SaveFileStatDir(ByVal FileStatisticDirectory As String)
        SaveStatDir = FileStatisticDirectory
    End Sub

    ''' <summary>
    ''' The two checkboxes act as a radio pair: both are cleared and then the clicked one is
    ''' checked. The sender's name picks the mode, "AccNaturalCHBX" giving 0 and the other box 1.
    ''' </summary>
    Private Sub AccAccCHBX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AccAccCHBX.Click, AccNaturalCHBX.Click
        AccAccCHBX.CheckState = CheckState.Unchecked
        AccNaturalCHBX.CheckState = CheckState.Unchecked
        sender.checkstate = CheckState.Checked

        If sender.name = "AccNaturalCHBX" Then
            SetAccelerationMode(0)
        Else
            SetAccelerationMode(1)
        End If

    End Sub

    Private Sub SetAccelerationMode(ByVal AccelerationMode As Integer)
        ' The sampler and acquisition timer are stopped before the device command and restarted
        ' afterwards with StartReadingData(False). SendSerialCommand then uses the port while
        ' acquisition is not running.
        StopReadingData()

        If AccelerationMode = 0 Then
            Plus2_64_Samples1.Acceleration = False
            SendSerialCommand("*SLOW:")
            AccStatusLBL64.Text = "Response Time: NATURAL"
            AccStatusLBL64.BackColor = Color.FromArgb(247, 156, 66)

            ' PowerAccelerationStatus is updated only in measure mode 1. In other modes it keeps
            ' its previous value.
            If MeasureMode = 1 Then   'Power Mode
                PowerAccelerationStatus = False
            End If

        Else
            Plus2_64_Samples1.Acceleration = True
            SendSerialCommand("*FAST:")
            AccStatusLBL64.Text = "Response Time: ACCELERATED"
            AccStatusLBL64.BackColor = Color.LightSteelBlue

            If MeasureMode = 1 Then   'Power Mode
                PowerAccelerationStatus = True
            End If

        End If

        StartReadingData(False)
    End Sub

    ''' <summary>
    ''' This click handler adds one decimal to the Decimals format but caps integer plus decimal
    ''' digits at five. For example, "12.34" gives an integer part "12" of length 2, so up to 3
    ''' decimals are allowed, and "#0.00" becomes "#0.000". An integer part of five or more digits
    ''' leaves the limit at 0, so nothing is added.
    ''' </summary>
    Private Sub MoreDecimalsBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoreDecimalsBTN.Click
        Dim NumberOfDigitBeforeSeparator As Integer
        Dim StartingDigit As String
        Dim SeparatorIndex As Integer
        Dim CurrentDecimals As String
        Dim CurrentDecimalsString As String

        StartingDigit = String.Empty

        ' avoid to consider the - sign in the computation
        If Number.NumericValueLBL.Text(0) = "-" Then
            ' The minus sign is dropped so it is not counted as an integer digit.
            StartingDigit = Number.NumericValueLBL.Text.Substring(1)
        Else
            StartingDigit = Number.NumericValueLBL.Text ' START CHANGING THE DECIMALS
        End If

        SeparatorIndex = StartingDigit.IndexOfAny(New Char() {".", ","})

        ' Despite its name, CurrentDecimals holds the integer part, everything before the first
        ' '.' or ','.
        If SeparatorIndex = -1 Then CurrentDecimals = StartingDigit Else CurrentDecimals = StartingDigit.Remove(SeparatorIndex)

        Select Case CurrentDecimals.Length
            Case 1
                NumberOfDigitBeforeSeparator = 4
            Case 2
                NumberOfDigitBeforeSeparator = 3
            Case 3
                NumberOfDigitBeforeSeparator = 2
            Case 4
                NumberOfDigitBeforeSeparator = 1
        End Select


        ' if point in number
        If SeparatorIndex <> -1 Then

            ' This assumes Decimals starts with the three characters "#0.", so the substring is
            ' only its decimal zeros.
            CurrentDecimalsString = Decimals.Substring(3)
            ' check if the number can accept a new decimals
            If CurrentDecimalsString.Length < NumberOfDigitBeforeSeparator Then
                Decimals += "0"
            End If

        Else ' if I don't have point in the number
            ' A displayed value without a separator restarts the format at one decimal.
            Decimals = "#0.0"
        End If
    End Sub

    ''' <summary>
    ''' This handler removes one decimal by cutting the last character of Decimals, so "#0.000"
    ''' becomes "#0.00". Nothing changes when the displayed value has no separator.
    ''' </summary>
    Private Sub LessDecimalBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LessDecimalBTN.Click

        Dim Number As String
        Dim IndexOfPoint As Integer

        ' The local Number hides the form's Number member, which is why the label is reached
        ' through Me.Number.
        Number = Me.Number.NumericValueLBL.Text
        IndexOfPoint = Number.IndexOfAny(New Char() {".", ","})

        If IndexOfPoint = -1 Then Exit Sub

        Decimals = Decimals.Remove(Decimals.Length - 1)


    End Sub

    Private Sub CheckDecimals()

        Dim Number As String

        Number = String.Empty

        If String.Compare(Decimals, "#0.0000") = 0 Then

            If Me.Number.NumericValueLBL.Text(0) = "-" Then
                Number = Me.Number.NumericValueLBL.Text.Substring(1)
            Else
                Number = Me.Number.NumericValueLBL.Text
            End If

            Dim IndexOfLastPoint As Integer

            IndexOfLastPoint = Number.LastIndexOfAny(New Char() {".", ","})

            ' A separator at index 2 or more means two or more integer digits, so four decimals
            ' would exceed five digits. The format drops so that the total stays at five.
            If IndexOfLastPoint >= 2 Then
                ' For example, "12.3456" has its last separator at index 2 and gets "#0.000",
                ' while "123.4567" gets "#0.00".
                Decimals = "#0." & New String("0"c, Math.Max(0, 5 - IndexOfLastPoint))
            End If
        End If
    End Sub

    ''' <summary>
    ''' This sends "*COMMAND:" twice, then the real command. Each write is followed by a 50 ms
    ''' pause, a read of everything queued and another 50 ms pause, so the call blocks for about 300
    ''' ms. Replies to the two preamble writes are read and discarded. The command's reply is
    ''' whatever arrived within 50 ms, sized by the queue count, so an empty queue returns an empty
    ''' string. FT_Status keeps only the last call's status.
    ''' </summary>
    Public Function SendSerialCommand(ByVal Command As String) As String
        Dim BytesWritten As Integer
        Dim AvaiableRx As Integer
        Dim Buffer As String
        Dim BytesRead As Integer

        BytesWritten = 0
        AvaiableRx = 0
        BytesRead = 0

        ' avoid strange problems with subsequent serial reading
        FT_Status = FT_Write_String(COMHandle, "*COMMAND:", 9, BytesWritten)
        Threading.Thread.Sleep(50)
        FT_Status = FT_GetQueueStatus(COMHandle, AvaiableRx)
        Buffer = Space(AvaiableRx)
        FT_Status = FT_Read_String(COMHandle, Buffer, AvaiableRx, BytesRead)
        Threading.Thread.Sleep(50)

        FT_Status = FT_Write_String(COMHandle, "*COMMAND:", 9, BytesWritten)
        Threading.Thread.Sleep(50)
        FT_Status = FT_GetQueueStatus(COMHandle, AvaiableRx)
        Buffer = Space(AvaiableRx)
        FT_Status = FT_Read_String(COMHandle, Buffer, AvaiableRx, BytesRead)
        Threading.Thread.Sleep(50)

        FT_Status = FT_Write_String(COMHandle, Command, Command.Length, BytesWritten)
        Threading.Thread.Sleep(50)
        FT_Status = FT_GetQueueStatus(COMHandle, AvaiableRx)
        Buffer = Space(AvaiableRx)
        FT_Status = FT_Read_String(COMHandle, Buffer, AvaiableRx, BytesRead)
        Threading.Thread.Sleep(50)
        Return Buffer
    End Function

    Public Sub StartReadingData(ByVal InitAlgo3Flag As Boolean)
        ' The acquisition timer is enabled before the sampler starts. StopReadingData undoes these
        ' steps in reverse order.
        TimerAcquisition.Enabled = True
        Plus2_64_Samples1.StartReading(InitAlgo3Flag)
    End Sub

    Public Sub StopReadingData()
        Plus2_64_Samples1.StopReading()
        TimerAcquisition.Enabled = False
    End Sub

    ''' <summary>
    ''' For non-PD heads, this builds the interpolation range and the fixed-lambda buttons from
    ''' LambdaCoeffArray, where column 0 is the wavelength and column 1 the coefficient. Leading
    ''' rows with nonzero coefficients form the range [InterpolationLambdaMin,
    ''' InterpolationLambdaMax]. After the first zero-coefficient row, or at row 14 at the latest,
    ''' every later nonzero row up to 15 becomes a fixed button. For example, with rows 0-2 nonzero
    ''' and row 3 zero, Min is row 0, Max is row 2, and rows 3-15 are scanned for buttons.
    ''' </summary>
    Private Sub SetLambdaSlideMenu()

        Dim FixedLambdaBTN_Array_Index As Integer

        FixedLambdaBTN_Array_Index = 0

        ' only if the eeprom of PIN26 or PIN26W
        If Plus2_64_EEPROM1.KEFUN <> 9 Then

            For i = 0 To 16

                ' When this branch runs, the inner While leaves i at 16, so the For loop ends
                ' after the next increment. Row 16 is never read as a button.
                If LambdaCoeffArray(i, 1) = 0 Or i > 13 Then
                    ' if PIN26 (so I can't have already characterized lambda btn)
                    ' check what is the interpolation Max (for interpolation work we need some lambdas, with coefficient ,already set)
                    If i > 0 Then InterpolationLambdaMax = LambdaCoeffArray(i - 1, 0)

                    While i < 16
                        If LambdaCoeffArray(i, 1) <> 0 Then
                            FixedLambdaBTN_Array(FixedLambdaBTN_Array_Index).Text = LambdaCoeffArray(i, 0)
                            FixedLambdaBTN_Array(FixedLambdaBTN_Array_Index).Enabled = True
                            ' Only the first four fixed buttons are also stored in formSettings.
                            Select Case FixedLambdaBTN_Array_Index
                                Case 0
                                    formSettings.FixedLambda1 = LambdaCoeffArray(i, 0)
                                Case 1
                                    formSettings.FixedLambda2 = LambdaCoeffArray(i, 0)
                                Case 2
                                    formSettings.FixedLambda3 = LambdaCoeffArray(i, 0)
                                Case 3
                                    formSettings.FixedLambda4 = LambdaCoeffArray(i, 0)
                            End Select
                            FixedLambdaBTN_Array_Index += 1
                        End If
                        i += 1
                    End While
                End If


                ' 99999 acts as the not-found marker. If row 0 already has a zero coefficient, i
                ' is 16 here, so Min stays 99999, Max is not set, and the edit label below stays
                ' hidden.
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
        If Plus2_64_EEPROM1.KEFUN = 9 Then

            ' PD heads take the editable range straight from the EEPROM values PDLIN and PDLFI
            ' instead of from the coefficient table.
            EditLambdaForm.EditLambdaLBL.Text = "Edit Lambda from " & Plus2_64_EEPROM1.PDLIN & " nm to " & Plus2_64_EEPROM1.PDLFI & " nm"
            EditLambdaForm.EditLambdaLBL.Visible = True
            EditLambdaForm.Limit_Min = Plus2_64_EEPROM1.PDLIN
            EditLambdaForm.Limit_Max = Plus2_64_EEPROM1.PDLFI
            EditLambdaForm.EditUserLambdaBTN1.Enabled = True
            EditLambdaForm.EditUserLambdaBTN2.Enabled = True
            EditLambdaForm.EditUserLambdaBTN3.Enabled = True
            EditLambdaForm.EditUserLambdaBTN4.Enabled = True
            EditLambdaForm.EditUserLambdaBTN5.Enabled = True
            EditLambdaForm.EditUserLambdaBTN6.Enabled = True
        End If

        ' Pending UI messages are processed so that the button and label changes above are
        ' painted.
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Each UserLambdaNAdded handler stores the value in its own formSettings.UserLambdaN slot,
    ''' from 1 to 6.
    ''' </summary>
    Private Sub UserLambda1Added(ByVal UserLambda As String)
        formSettings.UserLambda1 = UserLambda
    End Sub

    Private Sub UserLambda2Added(ByVal UserLambda As String)
        formSettings.UserLambda2 = UserLambda
    End Sub

    Private Sub UserLambda3Added(ByVal UserLambda As String)
        formSettings.UserLambda3 = UserLambda
    End Sub

    Private Sub UserLambda4Added(ByVal UserLambda As String)
        formSettings.UserLambda4 = UserLambda
    End Sub

    Private Sub UserLambda5Added(ByVal UserLambda As String)
        formSettings.UserLambda5 = UserLambda
    End Sub

    Private Sub UserLambda6Added(ByVal UserLambda As String)
        formSettings.UserLambda6 = UserLambda
    End Sub

    ''' <summary>
    ''' Both labels are updated before parsing. A value that is not numeric or is outside Int16
    ''' range throws inside Convert.ToInt16; the exception is swallowed, LambdaSelected is skipped
    ''' and the coefficient keeps its old value.
    ''' </summary>
    Private Sub LambdaTextChanged(ByVal LambdaValue As String)
        Try
            LambdaLBL.Text = LambdaValue & "nm"
            LambdaTXT64.Text = "Wavelength: " & LambdaValue & "nm"
            LambdaSelected(Convert.ToInt16(LambdaValue))
        Catch ex As Exception
            ' i try to catch the second invocation of LambdaTextChanged generated by the EditLambda when it saves, if I don't do this the program will crash at startup
        End Try
    End Sub


    Private Sub LambdaSelected(ByVal Lambda As Integer)

        ' This compares the label text that LambdaTextChanged has just set. A wavelength of 0
        ' turns the panel red.
        If String.Compare(LambdaLBL.Text, "0nm") = 0 Then
            CustomPanel4.BackColor = Color.Red
            CustomPanel4.BackColor2 = Color.Red
            LambdaTXT64.BackColor = Color.Red
            CustomPanel4.Invalidate()
        Else
            CustomPanel4.BackColor = Color.LightSteelBlue
            CustomPanel4.BackColor2 = Color.LightSteelBlue
            LambdaTXT64.BackColor = Color.LightSteelBlue
            CustomPanel4.Invalidate()
        End If

        formSettings.SelectedLambda = Lambda

        If Not (Plus2_64_EEPROM1.KEFUN = 9) Then
            ' Inside the range, the first row whose wavelength is above Lambda, or equal to it for
            ' i > 0, is used. The i > 0 guard keeps the i - 1 row valid when Lambda equals row 0's
            ' wavelength, because row 1 is then chosen instead.
            If Lambda <= InterpolationLambdaMax And Lambda >= InterpolationLambdaMin Then

                ' the min of Lambda has already been checked
                For i As Integer = 0 To 16
                    If LambdaCoeffArray(i, 1) <> 0 Or i < 13 Then
                        If LambdaCoeffArray(i, 0) > Lambda OrElse (i > 0 AndAlso LambdaCoeffArray(i, 0) = Lambda) Then
                            ' here I know that I am between two values
                            ' I compute the correction coefficient
                            Dim LambdaCoeff As Double
                            Dim Lambda_Lambda_min, Lambda_min As Double
                            Dim Lambda_Lambda_max, Lambda_max As Double
                            Dim Coeff_Lambda_max As Double

                            Lambda_Lambda_min = Lambda
                            Lambda_min = LambdaCoeffArray(i - 1, 0)
                            Lambda_Lambda_max = LambdaCoeffArray(i, 0)
                            ' Lambda_max actually holds the lower row's coefficient, and
                            ' Lambda_Lambda_max the upper row's wavelength.
                            Lambda_max = LambdaCoeffArray(i - 1, 1)

                            Coeff_Lambda_max = LambdaCoeffArray(i, 1)

                            ' This is linear interpolation between the coefficients of rows i-1
                            ' and i. For example, rows (400, 1.0) and (500, 2.0) with Lambda 450
                            ' give 0.5 × 1.0 + 0.5 × 2.0 = 1.5. At Lambda equal to row i's
                            ' wavelength, the result is row i's coefficient.
                            LambdaCoeff = (Lambda_Lambda_min - Lambda_Lambda_max) / (Lambda_min - Lambda_Lambda_max) * Lambda_max - _
                                          (Lambda_Lambda_min - Lambda_min) / (Lambda_min - Lambda_Lambda_max) * Coeff_Lambda_max

                            Plus2_64_Samples1.SpectralCoeff = LambdaCoeff
                            Exit For
                        End If
                    End If
                Next
            Else
                ' else, only if the lambda is one of the characterized lambdas
                For i As Integer = 0 To 15
                    If LambdaCoeffArray(i, 0) = Lambda Then
                        Plus2_64_Samples1.SpectralCoeff = LambdaCoeffArray(i, 1)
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
                ' is considered. If Lambda is above the last PD lambda, no row matches and
                ' SpectralCoeff keeps its previous value.
                If LambdaCoeffArrayPD(i, 1) <> 0 Or i < howmanyPDlambdas Then
                    If LambdaCoeffArrayPD(i, 0) >= Lambda Then
                        ' here I know that I am between two values
                        ' I compute the correction coefficient
                        If i = 0 Then
                            'for the first interval of PD

                            Lambda_Lambda_min = Lambda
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

                        Plus2_64_Samples1.SpectralCoeff = LambdaCoeff / 1000 ' / 1000 because the coefficient in the PD eeprom is defined as uA*E5 upon nW. 

                        Exit For
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub SelectLambdaBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectLambdaBTN.Click
        ' The dialog is modal, so this handler returns only after EditLambdaForm is closed.
        EditLambdaForm.ShowDialog()
    End Sub

End Class
