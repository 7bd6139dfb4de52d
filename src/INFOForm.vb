''' <summary>
''' Shows the product name and version on two lines when loaded; its button raises
''' CheckNowForUpdates for whichever owner handles it.
''' </summary>
Public Class INFOForm
    Public Event CheckNowForUpdates()

    Private Sub INFOForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = My.Application.Info.ProductName & vbCrLf & "Version " & My.Application.Info.Version.ToString()
    End Sub

    Private Sub CheckNowUpdatesBTN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckNowUpdatesBTN.Click
        RaiseEvent CheckNowForUpdates()
    End Sub
End Class
