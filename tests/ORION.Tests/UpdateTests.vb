''' <summary>
''' Drives the information and updater forms on their own UI threads, writing settings before each
''' form is built. The first test ties the don't-check box to the SWUpdatesCheck setting and counts
''' raises of CheckNowForUpdates. The updater tests point SWVersionURL at a loopback port, either
''' served by an HttpListener that answers one request or left unbound. They then wait for
''' DownloadComplete and read, through Answer, the message box the updater closed with. Each result
''' is judged by the requested path, the saved file's bytes and the message text.
''' </summary>
<Collection("Forms")>
Public Class UpdateTests
    ''' <summary>
    ''' Where a downloaded setup ends up; the download test expects the message to name this path.
    ''' </summary>
    Private Shared ReadOnly SetupFile As String = Path.Combine(Path.GetTempPath(), "Setup.exe")

    <Fact>
    Public Sub InfoFormKeepsTheDontCheckBoxInTheSettingAndAsksForACheck()
        OnUiThread(Sub()
                       Global.ORION.My.MySettings.Default.SWUpdatesCheck = True
                       Dim f As New ORION.INFOForm
                       ' StartForm reads the box before the form was ever shown.
                       Assert.True(f.DontCheckUpdateCHBX.Checked)
                       Dim asked = 0
                       AddHandler f.CheckNowForUpdates, Sub() asked += 1
                       f.Show()
                       Pump(200)
                       f.DontCheckUpdateCHBX.Checked = False
                       Assert.False(Global.ORION.My.MySettings.Default.SWUpdatesCheck)
                       f.CheckNowUpdatesBTN.PerformClick()
                       Assert.Equal(1, asked)
                       f.Close()
                   End Sub)
    End Sub

    Private Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        ' Binding port 0 lets the system pick a free port, which is then released for the test's
        ' own use.
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

    ' Shows the updater as StartForm does; returns the message it closed with once DownloadComplete came.
    Private Function RunUpdater(port As Integer) As String
        Global.ORION.My.MySettings.Default.SWVersionURL = "http://127.0.0.1:" & port & "/orion/Version.txt"
        Dim message As Tasks.Task(Of String) = Nothing
        Dim completed = False
        OnUiThread(Sub()
                       Dim f As New ORION.SWUpdaterForm
                       AddHandler f.DownloadComplete, Sub() completed = True
                       ' Answer is started before Show so the update message box is pressed
                       ' whenever it appears; its task yields the box's text.
                       message = Answer("SOFTWARE UPDATE", "OK")
                       f.Show()
                       Dim until = Date.Now.AddSeconds(20)
                       Do Until completed OrElse Date.Now > until
                           Pump(50)
                       Loop
                   End Sub)
        ' This is checked after the UI thread ends. message.Result is Nothing when no box appeared
        ' within Answer's time-out.
        Assert.True(completed)
        Return message.Result
    End Function

    <Fact>
    Public Sub UpdaterDownloadsTheSetupBesideTheVersionFile()
        Dim port = FreePort()
        Dim body = Text.Encoding.ASCII.GetBytes("new version")
        Dim asked As String = Nothing
        Using server As New Net.HttpListener
            server.Prefixes.Add("http://127.0.0.1:" & port & "/")
            server.Start()
            ' The server answers a single request with the body, whatever path was asked.
            Tasks.Task.Run(Sub()
                               Dim ctx = server.GetContext()
                               asked = ctx.Request.Url.AbsolutePath
                               ctx.Response.OutputStream.Write(body, 0, body.Length)
                               ctx.Response.Close()
                           End Sub)
            ' Deleting first means the bytes read below can only come from this download.
            File.Delete(SetupFile)
            Assert.Contains(SetupFile, RunUpdater(port))
        End Using
        Assert.Equal("/orion/Setup.exe", asked)
        Assert.Equal(body, File.ReadAllBytes(SetupFile))
    End Sub

    <Fact>
    Public Sub UpdaterRaisesDownloadCompleteWhenTheServerIsAbsent()
        Assert.Contains("failed", RunUpdater(FreePort()))
    End Sub
End Class
