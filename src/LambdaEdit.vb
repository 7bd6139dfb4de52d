''' <summary>
''' Wavelength picker whose ten check buttons act as one radio group, four fixed and six filled in
''' by the user. Picking any button reports its caption through LambdaTextchanged and closes the
''' window. Each Edit button checks the typed wavelength against Limit_Min..Limit_Max, writes it
''' onto the matching user button, enables that button and raises the UserLambdaNAdded event of the
''' same slot, so the owner can keep the value.
''' </summary>
Public Class LambdaEdit
    Public Event LambdaTextchanged(ByVal LambdaSelected As String)
    Public Event UserLambda1Added(ByVal UserLambda As String)
    Public Event UserLambda2Added(ByVal UserLambda As String)
    Public Event UserLambda3Added(ByVal UserLambda As String)
    Public Event UserLambda4Added(ByVal UserLambda As String)
    Public Event UserLambda5Added(ByVal UserLambda As String)
    Public Event UserLambda6Added(ByVal UserLambda As String)
    ''' <summary>
    ''' Range in nm a typed user wavelength must fall in; the owning window sets it.
    ''' </summary>
    Public Property Limit_Min As Integer
    Public Property Limit_Max As Integer

    Private Sub LambdaBTN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FixedLambdaBTN1.Click, FixedLambdaBTN2.Click, FixedLambdaBTN3.Click, FixedLambdaBTN4.Click, UserLambdaBTN1.Click, UserLambdaBTN2.Click, UserLambdaBTN3.Click, UserLambdaBTN4.Click, UserLambdaBTN5.Click, UserLambdaBTN6.Click
        ' Only the clicked button stays checked, as in a radio group.
        For Each Btn As CheckBox In {FixedLambdaBTN1, FixedLambdaBTN2, FixedLambdaBTN3, FixedLambdaBTN4, UserLambdaBTN1, UserLambdaBTN2, UserLambdaBTN3, UserLambdaBTN4, UserLambdaBTN5, UserLambdaBTN6}
            Btn.Checked = False
        Next
        ' sender is typed Object, so Checked and Text resolve late-bound at run time; each handled
        ' control is one of the ten CheckBoxes listed above.
        sender.Checked = True
        RaiseEvent LambdaTextchanged(sender.Text)
        ' The event is raised before Close, so its handlers run while this window is still open.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stores the wavelength typed in UserLambdaTXT on the user button beside the Edit button pressed.
    ''' </summary>
    Private Sub EditUserLambdaBTN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditUserLambdaBTN1.Click, EditUserLambdaBTN2.Click, EditUserLambdaBTN3.Click, EditUserLambdaBTN4.Click, EditUserLambdaBTN5.Click, EditUserLambdaBTN6.Click
        Dim Lambda As Integer
        ' TryParse refuses blank, non-numeric or decimal text and anything past Integer range;
        ' both bounds are inclusive, so with a range of 400 to 1100, both 400 and 1100 pass and
        ' 1101 is refused.
        If Not Integer.TryParse(UserLambdaTXT.Text, Lambda) OrElse Lambda < Limit_Min OrElse Lambda > Limit_Max Then
            MessageBox.Show("Insert a wavelength from " & Limit_Min & " nm to " & Limit_Max & " nm", "WAVELENGTH ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' The pressed Edit button's position picks the slot: EditUserLambdaBTN3 gives 2, so
        ' UserLambdaBTN3 takes the value and UserLambda3Added fires.
        Dim Slot As Integer = Array.IndexOf({EditUserLambdaBTN1, EditUserLambdaBTN2, EditUserLambdaBTN3, EditUserLambdaBTN4, EditUserLambdaBTN5, EditUserLambdaBTN6}, sender)
        Dim UserBTN As CheckBox = {UserLambdaBTN1, UserLambdaBTN2, UserLambdaBTN3, UserLambdaBTN4, UserLambdaBTN5, UserLambdaBTN6}(Slot)
        ' The parsed number is written back, not the typed text, so '0850' becomes '850' on the
        ' button and in the event.
        UserBTN.Text = Lambda.ToString()
        ' Once enabled, the slot can be picked through LambdaBTN_Click.
        UserBTN.Enabled = True
        Select Case Slot
            Case 0 : RaiseEvent UserLambda1Added(UserBTN.Text)
            Case 1 : RaiseEvent UserLambda2Added(UserBTN.Text)
            Case 2 : RaiseEvent UserLambda3Added(UserBTN.Text)
            Case 3 : RaiseEvent UserLambda4Added(UserBTN.Text)
            Case 4 : RaiseEvent UserLambda5Added(UserBTN.Text)
            Case 5 : RaiseEvent UserLambda6Added(UserBTN.Text)
        End Select
    End Sub
End Class
