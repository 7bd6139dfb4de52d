' Adds the measurement-control logic of the main instrument form. Through the D2XX serial link it
' zeroes the ADC, switches response speed and sends other commands. Each device command is
' bracketed by StopReadingData and StartReadingData so that text replies are not mixed with the
' sample stream. The form also spreads one offset value to the numeric, graph, trend, statistics
' and logging views. It manages statistics duration, mode and saving, sets the display-decimals
' format, and turns the wavelength tables into fixed-lambda buttons and a SpectralCoeff for the
' sample reader.
Partial Class PcPlugV2Form
    Inherits System.Windows.Forms.Form

    Friend WithEvents AccAccCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents AccNaturalCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

    Dim PcPlugV2EEPROM1 As PcPlugV2EEPROM
    ''' <summary>
    ''' Supplies the raw Sample used for the offset, and receives the Acceleration flag and the
    ''' SpectralCoeff computed by LambdaSelected.
    ''' </summary>
    Dim PcPlugV2Samples1 As PLUS2_64_Samples
    Dim StatisticsCTRL1 As StatisticsCTRL

    Dim EditLambdaForm As LambdaEdit

    Dim Number As DisplayNumber
    Dim Graphnumber As NumberForGraph
    Dim TrendGraph As Graph
    Dim EnergyFitChart As EnergyFitGraph
    Dim NeedleGraph1 As NeedleGraph
    Dim Thermo2 As Thermometer2
    Dim EEPROMForm As EEPROMForm
    Dim LastEnergyFITValue1 As LASTENERGYFITSAMPLE
    Dim _settings As My.MySettings

    Dim DataLogging1 As DataLogging

    ''' <summary>
    ''' Count of valid rows in LambdaCoeffArrayPD; it bounds the scan in LambdaSelected.
    ''' </summary>
    Dim howmanyPDlambdas As Integer

    ''' <summary>
    ''' Filled in order by SetLambdaSlideMenu with the table rows that become fixed wavelengths.
    ''' </summary>
    Dim FixedLambdaBTN_Array() As CheckBox

    ''' <summary>
    ''' Updated by SetAccelerationMode only while MeasureMode is 1; other modes leave it as it was.
    ''' </summary>
    Dim PowerAccelerationStatus As Boolean

    ''' <summary>
    ''' Receives the fixed, user and selected wavelengths written by the lambda code below.
    ''' </summary>
    Dim formSettings As My.MySettings



    ''' <summary>
    ''' The two flags choose one of three actions: capture the current sample as the offset, reapply
    ''' the stored offset after a gain change, or clear it. Active False with ChangeRange True does
    ''' nothing.
    ''' </summary>
    Public Sub Offset(ByVal OffsetActive As Boolean, ByVal OffsetChangeRange As Boolean)


        If OffsetActive = True And OffsetChangeRange = False Then

            Graphnumber.OffsetLBL.Visible = True
            Graphnumber.OffSetMeasuLBL.Visible = True
            Graphnumber.OffSetValLBL.Visible = True

            Number.OffsetLBL.Visible = True
            Number.OffSetMeasuLBL.Visible = True
            Number.OffSetValLBL.Visible = True

            ' The offset is Sample / _area * MultiplyFactor, scaled by SampleMultiplyFactor for
            ' the numeric views and logging but not for the trend graph or statistics. For
            ' example, Sample 50, _area 2 and both factors 1 give 25.
            Number.OffsetVal = ((PcPlugV2Samples1.Sample) / _area * MultiplyFactor) * SampleMultiplyFactor
            Graphnumber.OffsetVal = ((PcPlugV2Samples1.Sample) / _area * MultiplyFactor) * SampleMultiplyFactor

            TrendGraph.OffsetVal = ((PcPlugV2Samples1.Sample) / _area * MultiplyFactor)

            StatisticsCTRL1.Offset = ((PcPlugV2Samples1.Sample) / _area * MultiplyFactor)

            DataLogging1.Offset = ((PcPlugV2Samples1.Sample) / _area * MultiplyFactor) * SampleMultiplyFactor

            ' Both range copies are kept so the offset can be reapplied after a gain change
            ' without a new sample. With Gain 100 and value 25, OffsetRange100 = 25 and
            ' OffsetRange = 0.025; with any other gain, OffsetRange100 = 25000 and OffsetRange =
            ' 25.
            If Gain = 100 Then

                OffsetRange100 = ((PcPlugV2Samples1.Sample) / _area * MultiplyFactor) * SampleMultiplyFactor
                OffsetRange = (((PcPlugV2Samples1.Sample) / _area * MultiplyFactor) * SampleMultiplyFactor) / 1000

            Else

                OffsetRange100 = (((PcPlugV2Samples1.Sample) / _area * MultiplyFactor) * SampleMultiplyFactor) * 1000
                OffsetRange = ((PcPlugV2Samples1.Sample) / _area * MultiplyFactor) * SampleMultiplyFactor

            End If

        End If

        If OffsetActive = True And OffsetChangeRange = True Then

            ' At Gain 100 the numeric views and logging take the Gain-100 copy, while the trend
            ' graph and statistics always take OffsetRange.
            If Gain = 100 Then

                Number.OffsetVal = OffsetRange100
                Graphnumber.OffsetVal = OffsetRange100

                TrendGraph.OffsetVal = OffsetRange

                StatisticsCTRL1.Offset = OffsetRange

                DataLogging1.Offset = OffsetRange100

            Else

                Number.OffsetVal = OffsetRange
                Graphnumber.OffsetVal = OffsetRange

                TrendGraph.OffsetVal = OffsetRange

                StatisticsCTRL1.Offset = OffsetRange

                DataLogging1.Offset = OffsetRange

            End If

        End If

        If OffsetActive = False And OffsetChangeRange = False Then

            Graphnumber.OffsetLBL.Visible = False
            Graphnumber.OffSetMeasuLBL.Visible = False
            Graphnumber.OffSetValLBL.Visible = False

            Number.OffsetLBL.Visible = False
            Number.OffSetMeasuLBL.Visible = False
            Number.OffSetValLBL.Visible = False

            Number.OffsetVal = 0
            Graphnumber.OffsetVal = 0

            TrendGraph.OffsetVal = 0

            StatisticsCTRL1.Offset = 0

            DataLogging1.Offset = 0


        End If

    End Sub

#Region " Zero ADC "

    ''' <summary>
    ''' Asks for confirmation first because zeroing also drops any active offset. The offset is
    ''' cleared here when checked, and ZeroADC clears it again.
    ''' </summary>
    Private Sub ZeroADCBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZeroADCBTN.Click

        Dim result As Integer

        result = MessageBox.Show("Do you really want to reset ADC?" & ControlChars.CrLf & "The offset will be deactivated", "WARNING", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)

        If result = DialogResult.OK Then

            If OffSetCHKBX.CheckState = CheckState.Checked Then
                OffSetCHKBX.CheckState = CheckState.Unchecked
                Offset(False, False)
            End If

            ZeroADC()

        ElseIf result = DialogResult.Cancel Then
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Sampling is stopped so that *ZERO: and the *STATUS: polls read clean text replies. The
    ''' ZeroingForm shows the working label, then the done label for one second before hiding.
    ''' </summary>
    Public Sub ZeroADC()

        Dim upres As Boolean = False
        Dim devstatus As String = String.Empty

        StopReadingData()

        ZeroingForm.Label1.Visible = True
        ZeroingForm.Label2.Visible = False

        ZeroingForm.Show()
        ' Lets the zeroing window paint before the blocking serial calls start.
        Application.DoEvents()

        devstatus = SendSerialCommand("*ZERO:")
        Offset(False, False)
        OffSetCHKBX.CheckState = CheckState.Unchecked

        ' Gives the device time to begin zeroing before the first status poll.
        System.Threading.Thread.Sleep(300)
        devstatus = String.Empty

        ' Polls until the status bit at index 1 of the last four binary digits is set, or until
        ' the reply cannot be parsed.
        While upres = False

            devstatus = SendSerialCommand("*STATUS:")

            Try

                ' Takes the three characters that end one before the reply's last character. For a
                ' reply "ST006:" this gives "006" = 6, binary "0110", and c4(1) = "1" ends the
                ' loop.
                Dim stat As UInt16 = Convert.ToInt16(devstatus.Substring(devstatus.Length - 4, 3))
                Dim c4 As String = Convert.ToString(stat, 2).PadLeft(4, "0"c)
                c4 = c4.Substring(c4.Length - 4, 4)
                If c4(1) = "0" Then

                    upres = False

                Else

                    upres = True

                End If

            Catch ex As System.Exception

                ' A parse failure shows the raw reply and ends the wait instead of polling again.
                MessageBox.Show(devstatus, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)

                upres = True

            End Try

        End While

        ' True is passed on to PcPlugV2Samples1.StartReading as InitAlgo3Flag, where acceleration
        ' changes pass False.
        StartReadingData(True)

        ZeroingForm.Label1.Visible = False
        ZeroingForm.Label2.Visible = True

        Application.DoEvents()

        System.Threading.Thread.Sleep(1000)
        ZeroingForm.Hide()

    End Sub

#End Region

#Region " CHANGE STATISTICS OPTIONS "

    ''' <summary>
    ''' Digits pass through and Enter applies the duration. Other control keys such as Backspace are
    ''' left for the text box, and any other character is swallowed.
    ''' </summary>
    Private Sub StatDuration_CTRLS_Array_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles StatMinTXT.KeyPress, StatSecTXT.KeyPress, StatHoursTXT.KeyPress

        If Not IsNumeric(e.KeyChar) Then

            If Char.IsControl(e.KeyChar) Then
                If e.KeyChar = ChrW(13) Then

                    CalcStatDuration()
                    ChangeStatDuration(StatDuration)

                    e.Handled = True

                End If
                Exit Sub
            End If


            e.Handled = True
            sender.focus()

        End If

    End Sub

    Private Sub CalcStatDuration()

        ' An empty field counts as 0. Convert.ToInt16 throws on a non-numeric field, or on a value beyond 32767.
        Dim seconds As Integer = StatBoxToInt16(StatSecTXT.Text)
        Dim minutes As Integer = StatBoxToInt16(StatMinTXT.Text)
        Dim hours As Integer = StatBoxToInt16(StatHoursTXT.Text)

        ' Only values strictly above 60 carry, so 60 seconds stays as typed. For example, 125 s
        ' adds Int(125/60) = 2 minutes and leaves 5 s.
        If seconds > 60 Then

            minutes += Int(seconds / 60)
            seconds = seconds Mod 60
            StatMinTXT.Text = minutes.ToString("#00")
            StatSecTXT.Text = seconds.ToString("#00")

        End If

        ' Carries excess minutes into hours in the same way, after the seconds carry may have
        ' raised the minutes. 1 h 70 min 5 s becomes 2 h 10 min 5 s.
        If minutes > 60 Then

            hours += Int(minutes / 60)
            minutes = minutes Mod 60
            StatHoursTXT.Text = hours.ToString("#00")
            StatMinTXT.Text = minutes.ToString("#00")
            StatSecTXT.Text = seconds.ToString("#00")

        End If

        ' Total in seconds: 2 h 10 min 5 s gives 7200 + 600 + 5 = 7805.
        StatDuration = (hours * 3600) + (minutes * 60) + seconds


    End Sub

    Private Sub StatModeCMB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatModeCMB.SelectedIndexChanged

        Dim comboselect As String

        comboselect = StatModeCMB.SelectedItem.ToString

        ' Item text maps to modes 0 to 3. Text matching no case leaves StatMode unchanged, but the
        ' duration is still reapplied, which resets the statistics.
        Select Case comboselect

            Case "Off"
                ChangeStatMode(0)

            Case "Continuos"
                ChangeStatMode(1)

            Case "Repeated"
                ChangeStatMode(2)

            Case "Single"
                ChangeStatMode(3)

        End Select

        CalcStatDuration()
        ChangeStatDuration(StatDuration)

    End Sub

    ''' <summary>
    ''' Reset works by reapplying the duration, because ChangeStatDuration clears the display and
    ''' the accumulated values.
    ''' </summary>
    Private Sub ResetStatBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetStatBTN.Click

        CalcStatDuration()
        ChangeStatDuration(StatDuration)

    End Sub


    Private Sub StatSaveBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatSaveBTN.Click

        ' The button's caption is its state: "SAVE..." starts saving, and SaveStat changes it to
        ' "STOP".
        If String.Compare(sender.text, "SAVE...") = 0 Then
            SaveStat()
        Else
            StopSaveStat()
        End If

    End Sub

    ''' <summary>
    ''' Any duration change restarts the statistics from empty, so earlier values never mix with the
    ''' new window.
    ''' </summary>
    Public Sub ChangeStatDuration(ByVal Duration As Integer)

        StatDuration = Duration
        StatisticsCTRL1.StatisticDuration = StatDuration

        StatisticsCTRL1.ResetDisplay()
        StatisticsCTRL1.ResetValues()

    End Sub

    Public Sub ChangeStatMode(ByVal Mode As Integer)

        StatMode = Mode
        StatisticsCTRL1.StatisticMode = StatMode

        ' Mode 0 disables saving. This button is re-enabled for any other mode.
        If Mode = 0 Then
            StatSaveBTN.Enabled = False
        Else
            StatSaveBTN.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' The current wavelength label text is stored with the head name and serial. The duration and
    ''' mode controls are locked only when StatisticsCTRL1.Save reports success, so a failed save
    ''' leaves the form editable.
    ''' </summary>
    Public Sub SaveStat()

        Dim Save As Boolean

        Dim lambdawrite As String

        lambdawrite = LambdaLBL.Text

        Save = StatisticsCTRL1.Save(HeadName, HeadSerial, lambdawrite)

        If Save = True Then

            StatHoursTXT.Enabled = False
            StatMinTXT.Enabled = False
            StatSecTXT.Enabled = False
            StatModeCMB.Enabled = False

            StatSaveBTN.Text = "STOP"

            StatSavingLBL.Visible = True
            ToolStripSeparator4.Visible = True
            SavingStatBlinkingTimer.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Undoes every UI change of SaveStat. The label colour is reset so the next blink cycle starts
    ''' from LightSteelBlue.
    ''' </summary>
    Public Sub StopSaveStat()

        StatisticsCTRL1.StopSaving(False)

        StatHoursTXT.Enabled = True
        StatMinTXT.Enabled = True
        StatSecTXT.Enabled = True
        StatModeCMB.Enabled = True

        StatSaveBTN.Text = "SAVE..."

        SavingStatBlinkingTimer.Enabled = False

        StatSavingLBL.BackColor = Color.LightSteelBlue

        ToolStripSeparator4.Visible = False
        StatSavingLBL.Visible = False

    End Sub

    ''' <summary>
    ''' Each tick swaps the label between the two colours, so the blink period is twice the timer
    ''' interval.
    ''' </summary>
    Private Sub SavingStatBlinking_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SavingStatBlinkingTimer.Tick

        If StatSavingLBL.BackColor = Color.LightSteelBlue Then
            StatSavingLBL.BackColor = SystemColors.Control
        Else
            StatSavingLBL.BackColor = Color.LightSteelBlue
        End If

    End Sub

    Public Sub SaveFileStatDir(ByVal FileStatisticDirectory As String)

        SaveStatDir = FileStatisticDirectory

    End Sub

#End Region

#Region " Change Acceleration Control "

    ''' <summary>
    ''' Makes the two check boxes act as a pair of radio buttons. The clicked one is identified by
    ''' its Name through late binding on sender.
    ''' </summary>
    Private Sub AccAccCHBX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AccAccCHBX.Click, AccNaturalCHBX.Click

        AccAccCHBX.CheckState = CheckState.Unchecked
        AccNaturalCHBX.CheckState = CheckState.Unchecked

        sender.checkstate = CheckState.Checked

        If sender.name = "AccNaturalCHBX" Then
            SetAccelerationMode(AccelerationMode:=0)
        Else
            SetAccelerationMode(AccelerationMode:=1)
        End If

    End Sub

    ''' <summary>
    ''' Sampling is stopped around the command so its reply is read cleanly. It restarts with
    ''' InitAlgo3Flag False, unlike after zeroing.
    ''' </summary>
    Private Sub SetAccelerationMode(ByVal AccelerationMode As Integer)

        StopReadingData()

        If AccelerationMode = 0 Then

            PcPlugV2Samples1.Acceleration = False

            SendSerialCommand(Command:="*SLOW:")

            AccStatusLBL.Text = "Response Time: NATURAL"
            AccStatusLBL.BackColor = Color.FromArgb(247, 156, 66)

            If MeasureMode = 1 Then

                PowerAccelerationStatus = False

            End If

        Else

            PcPlugV2Samples1.Acceleration = True

            SendSerialCommand(Command:="*FAST:")

            AccStatusLBL.Text = "Response Time: ACCELERATED"
            AccStatusLBL.BackColor = Color.LightSteelBlue

            If MeasureMode = 1 Then

                PowerAccelerationStatus = True

            End If

        End If

        StartReadingData(False)

    End Sub

#End Region

#Region " DECIMALS CONTROL "

    ''' <summary>
    ''' Adds one decimal to the format as long as integer digits plus decimals stay within five.
    ''' With "12.34" and format "#0.00", the two integer digits allow three decimals, so the format
    ''' becomes "#0.000".
    ''' </summary>
    Private Sub MoreDecimalsBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoreDecimalsBTN.Click

        Dim value As String = String.Empty

        If Number.NumericValueLBL.Text(0) = "-" Then
            value = Number.NumericValueLBL.Text.Substring(1)
        Else
            value = Number.NumericValueLBL.Text
        End If

        Dim integervalue As String

        Dim index As Integer = value.IndexOfAny(New Char() {".", ","})
        If index = -1 Then
            integervalue = value
        Else
            integervalue = value.Remove(index)
        End If

        Dim decimalnumber As Integer

        ' Integer parts longer than four digits match no case and leave decimalnumber at 0, so no
        ' decimal is added.
        Select Case integervalue.Length

            Case 1
                decimalnumber = 4

            Case 2
                decimalnumber = 3

            Case 3
                decimalnumber = 2

            Case 4
                decimalnumber = 1

        End Select

        If index <> -1 Then

            ' Counts the decimal zeros after the "#0." prefix of the format string.
            Dim exstdecimals As String = Decimals.Substring(3)

            If exstdecimals.Length < decimalnumber Then
                Decimals = Decimals & "0"
            End If

        Else

            ' A displayed value with no separator resets the format to one decimal.
            Decimals = "#0.0"
            Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' Removes one zero from the format only when the displayed value currently shows a separator.
    ''' </summary>
    Private Sub LessDecimalBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LessDecimalBTN.Click

        Dim value As String = Number.NumericValueLBL.Text

        Dim index As Integer = value.IndexOfAny(New Char() {".", ","})
        If index = -1 Then
            Exit Sub
        End If

        Decimals = Decimals.Remove(Decimals.Length - 1)

    End Sub

    ''' <summary>
    ''' Runs only at the four-decimal format and trims it so the integer and decimal digits total
    ''' five.
    ''' </summary>
    Private Sub CheckDecimals()

        Dim value As String = String.Empty

        If String.Compare(Decimals, "#0.0000") = 0 Then

            If Number.NumericValueLBL.Text(0) = "-" Then
                value = Number.NumericValueLBL.Text.Substring(1)
            Else
                value = Number.NumericValueLBL.Text
            End If

            Dim integrypart As Integer

            integrypart = value.LastIndexOfAny(New Char() {".", ","})

            ' A separator at index 2 or more means two or more integer digits, so four decimals
            ' are cut so that the total stays at five digits.
            If integrypart >= 2 Then

                ' "123.4567" has its separator at index 3, giving "#0." plus 5 - 3 = 2 zeros, that
                ' is "#0.00".
                Decimals = "#0." & New String("0"c, Math.Max(0, 5 - integrypart))

            End If

        End If

    End Sub

#End Region

#Region "SEND COMMAND VIA SERIAL"

    ''' <summary>
    ''' Every command is preceded by "*COMMAND:", and whatever the device sent back to it is read
    ''' and discarded. The returned string is only what was queued 75 ms after the real command. It
    ''' is empty when nothing arrived, because Space$(0) is empty.
    ''' </summary>
    Public Function SendSerialCommand(ByVal Command As String) As String

        Dim byteswrote As New Integer
        byteswrote = 0

        Dim availablebytes As New Integer
        availablebytes = 0

        Dim received As String
        Dim bytesread As New Integer
        bytesread = 0

        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(COMHandle, "*COMMAND:", 9, byteswrote)
        System.Threading.Thread.Sleep(75)

        ' Reads exactly the bytes queued at this moment, so a reply arriving later than the sleep
        ' stays in the buffer.
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(COMHandle, availablebytes)
        received = Space$(availablebytes)
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(COMHandle, received, availablebytes, bytesread)

        System.Threading.Thread.Sleep(75)

        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(COMHandle, Command, Command.Length, byteswrote)
        System.Threading.Thread.Sleep(75)

        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(COMHandle, availablebytes)

        received = Space$(availablebytes)

        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(COMHandle, received, availablebytes, bytesread)

        System.Threading.Thread.Sleep(75)

        Return received

    End Function

#End Region

#Region "START READING DATA"

    Public Sub StartReadingData(ByVal InitAlgo3Flag As Boolean)

        ' The acquisition timer is enabled before the reader starts, and StopReadingData disables
        ' it again.
        TimerAcquisition.Enabled = True

        PcPlugV2Samples1.StartReading(InitAlgo3Flag)

    End Sub


#End Region

#Region "STOP READING DATA"

    Public Sub StopReadingData()

        PcPlugV2Samples1.StopReading()
        ' The stream's last frames are dropped: the commands that follow read text replies.
        FT_Purge(COMHandle, FT_PURGE_RX)

        TimerAcquisition.Enabled = False

    End Sub

#End Region

#Region "SET LAMBDA VALUES"


    ''' <summary>
    ''' When KEFUN is 9, the table scan is skipped and the editable range comes from PDLIN and
    ''' PDLFI. Otherwise rows 0 to 13 form the interpolation range up to the first zero coefficient,
    ''' and later nonzero rows become fixed-wavelength buttons.
    ''' </summary>
    Private Sub SetLambdaSlideMenu()

        Dim fl As Integer = 0

        If (PcPlugV2EEPROM1.KEFUN = 9) Then

            GoTo jump

        End If

        Dim i As Integer

        For i = 0 To 16

            ' Row 14, or the first zero-coefficient row, ends the interpolation range. If rows 0
            ' to 4 are filled and row 5 is zero, Max becomes row 4's wavelength and nonzero rows 6
            ' to 15 become buttons.
            If LambdaCoeffArray(i, 1) = 0 Or i > 13 Then

                If i > 0 Then
                    InterpolationLambdaMax = LambdaCoeffArray(i - 1, 0)
                End If

                ' Consumes the rest of the table up to row 15, so row 16 never becomes a button.
                ' After this loop i is 16, the For loop ends and the Min check below is skipped.
                While i < 16

                    If Not LambdaCoeffArray(i, 1) = 0 Then

                        FixedLambdaBTN_Array(fl).Text = LambdaCoeffArray(i, 0)
                        FixedLambdaBTN_Array(fl).Enabled = True
                        fl += 1

                        ' Only the first four buttons are saved to the settings; later ones only
                        ' get their text set.
                        Select Case fl - 1
                            Case 0
                                formSettings.FixedLambda1 = LambdaCoeffArray(i, 0)
                            Case 1
                                formSettings.FixedLambda2 = LambdaCoeffArray(i, 0)
                            Case 2
                                formSettings.FixedLambda3 = LambdaCoeffArray(i, 0)
                            Case 3
                                formSettings.FixedLambda4 = LambdaCoeffArray(i, 0)

                        End Select

                    End If

                    i += 1

                End While

            End If

            ' Min is taken from the first row scanned while it still holds 99999. If row 0 already
            ' has a zero coefficient, it is never set and the editor stays disabled.
            If InterpolationLambdaMin = 99999 And i < 16 Then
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

jump:

        If PcPlugV2EEPROM1.KEFUN = 9 Then

            EditLambdaForm.EditLambdaLBL.Text = "Edit Lambda from " & PcPlugV2EEPROM1.PDLIN & " nm to " & PcPlugV2EEPROM1.PDLFI & " nm"
            EditLambdaForm.EditLambdaLBL.Visible = True

            EditLambdaForm.Limit_Min = PcPlugV2EEPROM1.PDLIN
            EditLambdaForm.Limit_Max = PcPlugV2EEPROM1.PDLFI
            EditLambdaForm.EditUserLambdaBTN1.Enabled = True
            EditLambdaForm.EditUserLambdaBTN2.Enabled = True
            EditLambdaForm.EditUserLambdaBTN3.Enabled = True
            EditLambdaForm.EditUserLambdaBTN4.Enabled = True
            EditLambdaForm.EditUserLambdaBTN5.Enabled = True
            EditLambdaForm.EditUserLambdaBTN6.Enabled = True

        End If

        Application.DoEvents()


    End Sub

    ''' <summary>
    ''' Each UserLambdaNAdded stores one user wavelength in its own settings slot without checking
    ''' it.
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
    ''' Labels are updated before the conversion, so a value that is not numeric or exceeds the
    ''' Int16 range still shows but selects nothing; the exception is swallowed.
    ''' </summary>
    Private Sub LambdaTextChanged(ByVal LambdaValue As String)

        Try

            LambdaLBL.Text = LambdaValue & "nm"

            LambdaTXT.Text = "Wavelength: " & LambdaValue & "nm"
            LambdaSelected(Convert.ToInt16(LambdaValue))

        Catch ex As System.Exception

        End Try

    End Sub

    Private Sub LambdaSelected(ByVal Lambda As Integer)

        ' A label reading exactly "0nm" turns the wavelength panel red.
        Dim zerolambda As Integer = String.Compare(LambdaLBL.Text, "0nm")

        If zerolambda = 0 Then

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

        formSettings.SelectedLambda = Lambda

        If Not PcPlugV2EEPROM1.KEFUN = 9 Then

            ' Inside the table range the coefficient is linearly interpolated; outside it only an
            ' exact table wavelength is used.
            If Lambda <= InterpolationLambdaMax And Lambda >= InterpolationLambdaMin Then

                Dim coefficient As Double
                Dim i As Integer = 0

                While (i <= 16)


                    ' Rows 0 to 12 are always tested; from row 13 on, only rows with a nonzero
                    ' coefficient. The first row after row 0 whose wavelength reaches Lambda is
                    ' paired with the row before it.
                    If Not LambdaCoeffArray(i, 1) = 0 Or i < 13 Then
                        If i > 0 And LambdaCoeffArray(i, 0) >= Lambda Then

                            Dim x As Double
                            Dim x0 As Double
                            Dim x1 As Double
                            Dim y0 As Double
                            Dim y1 As Double

                            x = Lambda
                            x0 = LambdaCoeffArray(i - 1, 0)
                            x1 = LambdaCoeffArray(i, 0)
                            y0 = LambdaCoeffArray(i - 1, 1)
                            y1 = LambdaCoeffArray(i, 1)

                            ' Linear interpolation between the two rows. With (400, 1.0), (500,
                            ' 2.0) and Lambda 450: 0.5 * 1.0 - (-0.5 * 2.0) = 1.5. When Lambda
                            ' equals x1, the result is y1.
                            coefficient = ((((x - x1) / (x0 - x1)) * y0) - (((x - x0) / (x0 - x1)) * y1))

                            PcPlugV2Samples1.SpectralCoeff = coefficient

                            Exit While

                        End If
                    End If

                    i += 1

                End While

            Else
                Dim i As Integer = 0
                ' Exact-match lookup over rows 0 to 15. A wavelength not found leaves
                ' SpectralCoeff unchanged.
                While (i <= 15)

                    If LambdaCoeffArray(i, 0) = Lambda Then
                        PcPlugV2Samples1.SpectralCoeff = LambdaCoeffArray(i, 1)
                        Exit While
                    End If
                    i += 1
                End While
            End If
        Else


            ' Every row up to howmanyPDlambdas is considered. If no row wavelength reaches Lambda,
            ' SpectralCoeff is left unchanged.
            For i As Integer = 0 To howmanyPDlambdas - 1

                If LambdaCoeffArrayPD(i, 1) <> 0 Or i < howmanyPDlambdas Then
                    If LambdaCoeffArrayPD(i, 0) >= Lambda Then

                        Dim y As Double
                        Dim y0 As Double
                        Dim y1 As Double
                        Dim x0 As Double
                        Dim x1 As Double
                        Dim x As Double

                        ' If Lambda lies at or below the first row, rows 0 and 1 are used, so
                        ' values below the table are extrapolated along the first segment.
                        If i = 0 Then

                            x = Lambda
                            x0 = LambdaCoeffArrayPD(0, 0)
                            x1 = LambdaCoeffArrayPD(1, 0)
                            y0 = LambdaCoeffArrayPD(0, 1)
                            y1 = LambdaCoeffArrayPD(1, 1)

                        Else

                            x = Lambda
                            x0 = LambdaCoeffArrayPD(i - 1, 0)
                            x1 = LambdaCoeffArrayPD(i, 0)
                            y0 = LambdaCoeffArrayPD(i - 1, 1)
                            y1 = LambdaCoeffArrayPD(i, 1)

                        End If

                        y = (((x - x1) / (x0 - x1)) * y0) - (((x - x0) / (x0 - x1)) * y1)


                        ' Table coefficients are divided by 1000. With (400, 500), (500, 700) and
                        ' Lambda 350: 1.5 * 500 - 0.5 * 700 = 400, giving 0.4.
                        PcPlugV2Samples1.SpectralCoeff = y / 1000


                        Exit For

                    End If
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Opens the wavelength editor modally, so the form waits until it closes.
    ''' </summary>
    Private Sub SelectLambdaBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectLambdaBTN.Click

        EditLambdaForm.ShowDialog()

    End Sub

#End Region

End Class
