Public Class SWUpdaterForm
    Public Event DownloadComplete()
    Private ReadOnly SetupFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "Setup.exe")

    ''' <summary>
    ''' Downloads Setup.exe from the folder of the version file (My.Settings.SWVersionURL) into the temp folder; nothing is run.
    ''' </summary>
    Private Sub SWUpdaterForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Return
        Threading.Tasks.Task.Run(Sub()
                                     Dim Failure As Exception = Nothing
                                     Try
                                         Using Client As New Net.WebClient
                                             Client.DownloadFile(New Uri(New Uri(My.Settings.SWVersionURL), "Setup.exe"), SetupFile)
                                         End Using
                                     Catch ex As Exception
                                         Failure = ex
                                     End Try
                                     Me.Invoke(Sub() DownloadEnded(Failure))
                                 End Sub)
    End Sub

    ''' <summary>
    ''' Hidden, not closed: the default instance, with the handler StartForm attached once, serves
    ''' the next offer, and each Show starts a fresh download.
    ''' </summary>
    Private Sub DownloadEnded(ByVal Failure As Exception)
        If Failure Is Nothing Then
            MessageBox.Show("The new version was saved as " & SetupFile, "SOFTWARE UPDATE", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("Download failed: " & Failure.Message, "SOFTWARE UPDATE", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Me.Hide()
        RaiseEvent DownloadComplete()
    End Sub
End Class
