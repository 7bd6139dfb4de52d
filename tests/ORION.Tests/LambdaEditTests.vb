''' <summary>
''' Exercises the wavelength picker on the UI thread. Clicking a fixed wavelength button must raise
''' LambdaTextchanged with that button's text, leave it as the only checked button and close the
''' dialog, which is why ShowDialog returns. A typed wavelength is checked against Limit_Min and
''' Limit_Max. Values one past either limit are refused with a message naming the range and raise
''' nothing, while a value on the limit is accepted into UserLambdaBTN3. The Collection attribute
''' puts the class in xUnit's "Forms" collection, whose classes do not run in parallel with each
''' other.
''' </summary>
<Collection("Forms")>
Public Class LambdaEditTests

    ' A check-box button has no PerformClick; OnClick is what a mouse click runs.
    Private Sub ClickOn(c As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub PickingAWavelengthRaisesItChecksOnlyThatButtonAndCloses()
        OnUiThread(Sub()
                       Dim f As New ORION.LambdaEdit
                       Dim picked As String = Nothing
                       AddHandler f.LambdaTextchanged, Sub(l) picked = l
                       f.FixedLambdaBTN2.Text = "1064"
                       f.FixedLambdaBTN2.Enabled = True
                       f.UserLambdaBTN1.Checked = True
                       ' The click is made from Shown so it runs inside the modal loop; ShowDialog
                       ' returns only after the click has closed the form.
                       AddHandler f.Shown, Sub() ClickOn(f.FixedLambdaBTN2)
                       f.ShowDialog()
                       Assert.Equal("1064", picked)
                       Assert.True(f.FixedLambdaBTN2.Checked)
                       Assert.False(f.UserLambdaBTN1.Checked)
                   End Sub)
    End Sub

    <Fact>
    Public Sub AUserWavelengthOutsideTheLimitsIsRefused()
        OnUiThread(Sub()
                       Dim f As New ORION.LambdaEdit With {.Limit_Min = 400, .Limit_Max = 1100}
                       Dim added As String = Nothing
                       AddHandler f.UserLambda3Added, Sub(l) added = l
                       f.EditUserLambdaBTN3.Enabled = True
                       f.Show()
                       Pump(200)
                       For Each typed In {"399", "1101"}
                           f.UserLambdaTXT.Text = typed
                           ' The answer to the refusal box is prepared before the click, because
                           ' the click waits on that box. 399 and 1101 each lie one past a limit.
                           Dim refusal = Answer("WAVELENGTH ERROR", "OK")
                           f.EditUserLambdaBTN3.PerformClick()
                           Assert.Contains("400 nm to 1100 nm", refusal.Result)
                       Next
                       Assert.Null(added)
                       Assert.Equal("-----", f.UserLambdaBTN3.Text)
                       f.UserLambdaTXT.Text = "1100"
                       f.EditUserLambdaBTN3.PerformClick()
                       Assert.Equal("1100", added)
                       Assert.Equal("1100", f.UserLambdaBTN3.Text)
                       Assert.True(f.UserLambdaBTN3.Enabled)
                       f.Close()
                   End Sub)
    End Sub
End Class
