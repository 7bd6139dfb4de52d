' Drives the instrument over an FTDI serial handle and manages wavelength (lambda) selection for
' the form. SendSerialCommand sends two mode-switch strings, then the command, and returns
' whatever reply bytes arrive within fixed delays. StartReadingData and StopReadingData switch the
' acquisition timer and Plus2Samples1 on and off together. SetLambdaSlideMenu splits
' LambdaCoeffArray into an interpolation range and fixed-wavelength buttons, setting
' InterpolationLambdaMin/Max. LambdaSelected later uses those limits to compute
' Plus2Samples1.SpectralCoeff. KEFUN = 9 switches both methods to the PD table and the EEPROM
' limits.
Imports System
Imports System.Threading
Imports System.Math
Imports System.IO.Ports
Imports System.ComponentModel.ByteConverter
Imports System.Windows.Forms.DataVisualization.Charting
Imports O2expert

Partial Public Class Plus2FORM
    Inherits System.Windows.Forms.Form

    'FTDI COM HANDLE

    Public Function SendSerialCommand(ByVal Command As String) As String
        ' Each write is followed by a 50 ms pause and a read of whatever sits in the receive
        ' queue. The reply is only what the device sent within that window, and bytes arriving
        ' later stay queued for the next read. FT_Status is overwritten by every call, so only the
        ' last call's status remains.
        Dim SerialCommand As String
        Dim NumberOfBytesWritten As Integer 'bytes written by Write functions of FTDI DLL
        Dim NumberOfBytesReceived As Integer 'bytes in the Rx queue before READ function
        Dim NumberOfBytesRead As Integer 'bytes read by Read_functions of FTDI DLL
        Dim returnString As String

        '---------------------------------
        ' Switch to COMMAND MODE
        '---------------------------------
        SerialCommand = "*COMMAND:"
        ' 9 is the length of "*COMMAND:"; changing the string means changing this count too.
        FT_Status = FT_Write_String(COMHandle, SerialCommand, 9, NumberOfBytesWritten)
        Thread.Sleep(50)
        FT_Status = FT_GetQueueStatus(COMHandle, NumberOfBytesReceived)     'read answer from MENU MODE (optional here)!
        ' The buffer is sized to the queued byte count, so the read asks for exactly the bytes
        ' already waiting; with nothing queued it is an empty string.
        returnString = Space(NumberOfBytesReceived)
        ' This reply is read and discarded, emptying the queue before the next write.
        FT_Status = FT_Read_String(COMHandle, returnString, NumberOfBytesReceived, NumberOfBytesRead)
        Thread.Sleep(50)
        '---------------------------------
        ' Switch to MENU MODE 
        '---------------------------------
        SerialCommand = "*COMMAND:"
        FT_Status = FT_Write_String(COMHandle, SerialCommand, 9, NumberOfBytesWritten)
        Thread.Sleep(50)

        FT_Status = FT_GetQueueStatus(COMHandle, NumberOfBytesReceived)     'read answer from MENU MODE (optional here)!
        returnString = Space(NumberOfBytesReceived)
        FT_Status = FT_Read_String(COMHandle, returnString, NumberOfBytesReceived, NumberOfBytesRead)
        Thread.Sleep(50)

        '---------------------------------
        ' Send command 
        '---------------------------------

        FT_Status = FT_Write_String(COMHandle, Command, Command.Length, NumberOfBytesWritten)
        Thread.Sleep(50)

        ' Only this third read becomes the result; if nothing arrived during the pause, the
        ' function returns an empty string.
        FT_Status = FT_GetQueueStatus(COMHandle, NumberOfBytesReceived)     'read answer from MENU MODE (optional here)!
        returnString = Space(NumberOfBytesReceived)
        FT_Status = FT_Read_String(COMHandle, returnString, NumberOfBytesReceived, NumberOfBytesRead)
        Thread.Sleep(50)

        SendSerialCommand = returnString 'return the value received from the serial port


    End Function 'SendSerialCommand -- END


    'SUBROUTINE TO ACQUIRE DATA

    Public Sub StartReadingData(ByVal InitAlgo3Flag As Boolean)

        TimerAcquisition.Enabled = True
        ' InitAlgo3Flag is passed through unchanged; the timer is already running when sampling
        ' starts.
        Plus2Samples1.StartReading(InitAlgo3Flag)
    End Sub

    Public Sub StopReadingData()

        ' Sampling stops before the purge, so frames produced by the sampler do not refill the
        ' queue after it is cleared.
        Plus2Samples1.StopReading()
        ' Frames still queued are dropped: read as text they would break the next command's reply.
        FT_Purge(COMHandle, FT_PURGE_RX)
        TimerAcquisition.Enabled = False
    End Sub

    Private Sub SetLambdaSlideMenu()
        ' k counts the fixed-wavelength buttons filled so far.
        Dim k As Integer = 0

        'HO USER LAMBDA
        If Plus2EEPROM1.KEFUN <> 9 Then
            For i = 0 To 16
                ' Rows 0 to 13 form the interpolation table, ended by the first row with a zero
                ' coefficient or by row 14. On that row the inner While scans the rest and leaves
                ' i at 16, so the check below is skipped and Next ends the For loop. Example: rows
                ' 0-4 at 700..1100 nm, row 5 zero, rows 6-7 at 1310 and 1550 give Min 700, Max
                ' 1100 and buttons 1310 and 1550.
                If LambdaCoeffArray(i, 1) = Nothing Or i > 13 Then 'when the next is zero the previous was the last one
                    ' When row 0 is already zero, Max keeps its previous value and Min stays at
                    ' its sentinel.
                    If i > 0 Then
                        InterpolationLambdaMax = LambdaCoeffArray(i - 1, 0)
                    End If
                    While (i < 16)
                        If LambdaCoeffArray(i, 1) <> Nothing Then

                            FixedLambdaBTN_Array(k).Text = LambdaCoeffArray(i, 0)
                            FixedLambdaBTN_Array(k).Enabled = True
                            ' Only the first four fixed wavelengths are saved to formSettings; a
                            ' later k still fills a button but no setting.
                            Select Case k
                                Case 0
                                    formSettings.FixedLambda1 = LambdaCoeffArray(i, 0)
                                Case 1
                                    formSettings.FixedLambda2 = LambdaCoeffArray(i, 0)
                                Case 2
                                    formSettings.FixedLambda3 = LambdaCoeffArray(i, 0)
                                Case 3
                                    formSettings.FixedLambda4 = LambdaCoeffArray(i, 0)
                            End Select
                            k += 1
                        End If
                        i += 1
                    End While
                End If
                ' Relies on InterpolationLambdaMin entering at the 99999 sentinel; the first
                ' nonzero row sets it, so Min becomes row 0's wavelength.
                If InterpolationLambdaMin = 99999 And i < 16 Then
                    InterpolationLambdaMin = LambdaCoeffArray(i, 0)
                End If

            Next i
            ' A sentinel still at 99999 means no interpolation rows, so the edit controls are left
            ' as they were.
            If InterpolationLambdaMin <> 99999 Then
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
        'LP User lambda case
        If Plus2EEPROM1.KEFUN = 9 Then
            ' The PD range comes from the EEPROM limits PDLIN and PDLFI instead of from the table.
            EditLambdaForm.EditLambdaLBL.Text = "Edit Lambda from " & Plus2EEPROM1.PDLIN & " nm to " & Plus2EEPROM1.PDLFI & " nm"
            EditLambdaForm.EditLambdaLBL.Visible = True
            EditLambdaForm.Limit_Min = Plus2EEPROM1.PDLIN
            EditLambdaForm.Limit_Max = Plus2EEPROM1.PDLFI
            EditLambdaForm.EditUserLambdaBTN1.Enabled = True
            EditLambdaForm.EditUserLambdaBTN2.Enabled = True
            EditLambdaForm.EditUserLambdaBTN3.Enabled = True
            EditLambdaForm.EditUserLambdaBTN4.Enabled = True
            EditLambdaForm.EditUserLambdaBTN5.Enabled = True
            EditLambdaForm.EditUserLambdaBTN6.Enabled = True
        End If
        ' Lets pending UI messages run so the updated labels and buttons repaint.
        Application.DoEvents()
    End Sub

    Private Sub UserLambda1Added(ByVal UserLambda As String)

        ' Stores the string unchecked in settings slot 1; the five subs below do the same for
        ' slots 2 to 6.
        formSettings.UserLambda1 = UserLambda
        Return
    End Sub
    Private Sub UserLambda2Added(ByVal UserLambda As String)
        formSettings.UserLambda2 = UserLambda
        Return
    End Sub
    Private Sub UserLambda3Added(ByVal UserLambda As String)
        formSettings.UserLambda3 = UserLambda
        Return
    End Sub
    Private Sub UserLambda4Added(ByVal UserLambda As String)
        formSettings.UserLambda4 = UserLambda
        Return
    End Sub
    Private Sub UserLambda5Added(ByVal UserLambda As String)
        formSettings.UserLambda5 = UserLambda
        Return
    End Sub
    Private Sub UserLambda6Added(ByVal UserLambda As String)
        formSettings.UserLambda6 = UserLambda
        Return
    End Sub

    Private Sub LambdaTextChanged(ByVal LambdaValue As String)
        Try
            ' Labels are set before conversion. A value Convert.ToInt16 rejects (non-numeric, or
            ' outside -32768..32767) still shows on the labels but skips LambdaSelected, leaving
            ' SpectralCoeff unchanged.
            LambdaLBL.Text = LambdaValue & "nm"
            LambdaTXT.Text = "Wavelength: " & LambdaValue & "nm"
            LambdaSelected(Convert.ToInt16(LambdaValue))
        Catch ex As Exception

        End Try
        Return
    End Sub

    Private Sub LambdaSelected(ByVal Lambda As Integer)
        Dim i As Integer

        'if the text is first zero
        i = String.Compare(LambdaLBL.Text, "0nm")

        ' String.Compare gives 0 only for an exact, case-sensitive "0nm", which turns the panel
        ' red; any other label restores LightSteelBlue.
        If i = 0 Then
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
        ' SelectedLambda is stored even when no coefficient is found below.
        formSettings.SelectedLambda = Lambda
        'HO
        If Plus2EEPROM1.KEFUN <> 9 Then
            'check if the selected wavelength is inside the interpolation range
            If ((Lambda <= InterpolationLambdaMax) And (Lambda >= InterpolationLambdaMin)) Then
                Dim K As Double
                Dim Lambda1 As Double
                Dim Lambda2 As Double
                Dim K1 As Double
                Dim K2 As Double

                ' Finds the first row whose wavelength exceeds Lambda and interpolates linearly
                ' between that row and the one before it. Example: rows (800, 2.0) and (900, 3.0)
                ' with Lambda 850 give 0.5*2.0 + 0.5*3.0 = 2.5.
                For j = 0 To 16
                    If LambdaCoeffArray(j, 1) <> Nothing Or j < 13 Then
                        ' Equality is only taken for j > 0, so row -1 is never read. Lambda equal
                        ' to row 0 falls through to row 1, and the formula then returns row 0's
                        ' coefficient exactly.
                        If LambdaCoeffArray(j, 0) > Lambda OrElse (j > 0 AndAlso LambdaCoeffArray(j, 0) = Lambda) Then
                            Lambda1 = Lambda
                            Lambda2 = LambdaCoeffArray(j - 1, 0)
                            K1 = LambdaCoeffArray(j, 0)
                            K2 = LambdaCoeffArray(j - 1, 1)
                            K = (Lambda1 - K1) / (Lambda2 - K1) * K2 - (Lambda1 - Lambda2) / (Lambda2 - K1) * (LambdaCoeffArray(j, 1))
                            Plus2Samples1.SpectralCoeff = K
                            Exit Sub

                        End If
                    End If
                Next j

            Else

                ' Outside the interpolation range, only an exact match on a row sets the
                ' coefficient; no match keeps the previous SpectralCoeff.
                For i = 0 To 15
                    If LambdaCoeffArray(i, 0) = Lambda Then
                        Plus2Samples1.SpectralCoeff = LambdaCoeffArray(i, 1)
                        Exit Sub
                    End If
                Next i
            End If
        Else
            Dim K As Double
            Dim Lambda1 As Double
            Dim Lambda2 As Double
            Dim K1 As Double
            Dim K2 As Double

            ' Looks for the first PD row whose wavelength is at least Lambda. The Or test is
            ' always true inside these loop bounds, so every row is examined.
            For j = 0 To howmanyPDlambdas - 1
                If LambdaCoeffArrayPD(j, 1) <> Nothing Or j < howmanyPDlambdas Then
                    If LambdaCoeffArrayPD(j, 0) >= Lambda Then
                        ' A wavelength below the first PD row is extrapolated from rows 0 and 1,
                        ' which requires howmanyPDlambdas >= 2. A wavelength above the last row
                        ' matches no row, so SpectralCoeff keeps its previous value.
                        If j = 0 Then
                            Lambda1 = Lambda
                            Lambda2 = LambdaCoeffArrayPD(0, 0)
                            K1 = LambdaCoeffArrayPD(1, 0)
                            K2 = LambdaCoeffArrayPD(0, 1)
                            K = (Lambda1 - K1) / (Lambda2 - K1) * K2 - (Lambda1 - Lambda2) / (Lambda2 - K1) * (LambdaCoeffArrayPD(1, 1))
                            ' PD coefficients are divided by 1000 before use, unlike the
                            ' coefficients on the HO path.
                            Plus2Samples1.SpectralCoeff = K / 1000.0
                            Exit Sub
                        End If
                        Lambda1 = Lambda
                        Lambda2 = LambdaCoeffArrayPD(j - 1, 0)
                        K1 = LambdaCoeffArrayPD(j, 0)
                        K2 = LambdaCoeffArrayPD(j - 1, 1)
                        ' Same interpolation as the HO path; Lambda equal to row j yields row j's
                        ' coefficient.
                        K = (Lambda1 - K1) / (Lambda2 - K1) * K2 - (Lambda1 - Lambda2) / (Lambda2 - K1) * (LambdaCoeffArrayPD(j, 1))
                        Plus2Samples1.SpectralCoeff = K / 1000.0
                        Exit Sub

                    End If
                End If
            Next j
        End If
    End Sub

    ''' <summary>
    ''' ShowDialog blocks here until EditLambdaForm is closed.
    ''' </summary>
    Private Sub SelectLambdaBTN_Click(sender As Object, e As EventArgs) Handles SelectLambdaBTN.Click
        'Show Lambda Edit form
        EditLambdaForm.ShowDialog()
    End Sub


End Class
