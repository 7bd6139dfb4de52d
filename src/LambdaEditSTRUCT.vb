''' <summary>
''' Turns six buttons into a single-choice picker: a click on any of them checks only that button,
''' records its text, raises LambdaTextchanged with it and then closes the form.
''' </summary>
Public Class LambdaEditSTRUCT
    Dim LambdaSelected As String = String.Empty
    Public Event LambdaTextchanged(ByVal LambdaSelected As String)
    Private Sub L1_BTN_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles L1_BTN.Click, L2_BTN.Click, L3_BTN.Click, L4_BTN.Click, L5_BTN.Click, L6_BTN.Click
        ' Clear all six first so only the clicked button stays checked, as in a radio group.
        L1_BTN.CheckState = CheckState.Unchecked
        L2_BTN.CheckState = CheckState.Unchecked
        L3_BTN.CheckState = CheckState.Unchecked
        L4_BTN.CheckState = CheckState.Unchecked
        L5_BTN.CheckState = CheckState.Unchecked
        L6_BTN.CheckState = CheckState.Unchecked
        sender.checkstate = CheckState.Checked
        ' Listeners receive the clicked button's caption text as the selection.
        LambdaSelected = sender.text
        ' Handlers run before the form closes.
        RaiseEvent LambdaTextchanged(LambdaSelected)
        Me.Close()
    End Sub
End Class
