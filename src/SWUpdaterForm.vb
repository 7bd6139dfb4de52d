Public Class SWUpdaterForm
    ' Shared: StartForm attaches it once, and each offer runs on a new default instance.
    Public Shared Event DownloadComplete()
    Private ReadOnly SetupFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "Setup.exe")

    ''' <summary>
    ''' Downloads Setup.exe from the folder of the version file (My.Settings.SWVersionURL) into the temp folder; nothing is run.
    ''' </summary>
    Private Sub SWUpdaterForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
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
    ''' Closing lets the next Show start a fresh download on a new default instance.
    ''' </summary>
    Private Sub DownloadEnded(ByVal Failure As Exception)
        If Failure Is Nothing Then
            MessageBox.Show("The new version was saved as " & SetupFile, "SOFTWARE UPDATE", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("Download failed: " & Failure.Message, "SOFTWARE UPDATE", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Me.Close()
        RaiseEvent DownloadComplete()
    End Sub
End Class
