Imports ORION

' StartForm's jobs, run as a user runs them: the program's start window against simulated meters.
Public Class StartFormTests

    ''' <summary>
    ''' Joins panel n's four labels with "|", read on StartForm's thread: head family, head serial,
    ''' board serial, board description. Example: "PM2-12D-HP|654321|FTSF02|PC-Plug". A missing
    ''' control name throws at (0).
    ''' </summary>
    Private Shared Function Panel(start As StartForm, n As Integer) As String
        Return OnForm(start, Function() String.Join("|", {"Sensor{0}FamilyLBL", "Sensor{0}SerialLBL", "Serial{0}Board", "Description{0}Board"}.Select(Function(name) start.Controls.Find(String.Format(name, n), True)(0).Text)))
    End Function

    <Fact>
    Public Sub DetectionFillsOnePanelPerMeter()
        Dim meters = {Plug("Plus2", "FTSF01", "PM10D20U", "123456", "07"), Plug("PC-Plug", "FTSF02", "__PM2D12", "654321", "3")}
        Dim start = StartProgram()
        Try
            Assert.True(Until(Function() OnForm(start, Function() start.SensorFoundLBL.Text) = "Sensors found: 2"))
            ' Panel 1 holds the PC-Plug although it was plugged second, so panel order is not plug
            ' order. Head codes are shown by family name: "__PM2D12" as PM2-12D-HP.
            Assert.Equal("PM2-12D-HP|654321|FTSF02|PC-Plug", Panel(start, 1))
            Assert.Equal("PM10-20D-HP-USB|123456|FTSF01|Plus2", Panel(start, 2))
            Assert.True(OnForm(start, Function() start.Electronics1Picture.Image IsNot Nothing AndAlso start.Sensor2Picture.Image IsNot Nothing))
            Assert.False(OnForm(start, Function() start.ConnectBTN.Enabled Or start.Connect1CHBX.Checked))
        Finally
            Quit(start)
            For Each m In meters : m.Stop() : Next
        End Try
    End Sub

    <Fact>
    Public Sub PluggingAndUnpluggingFollowTheBus()
        Dim first = Plug("Plus2", "FTSF03", "PM30D25U", "111111", "07")
        Dim start = StartProgram()
        Try
            Assert.True(Until(Function() OnForm(start, Function() start.Connect1CHBX.Checked AndAlso start.ConnectBTN.Enabled)))
            ' This meter is plugged while the program runs, so detection must pick it up without a
            ' restart.
            Dim second = Plug("Calorimetro", "FTSF04", "ABCDEFGH", "222222", "1")
            Assert.True(Until(Function() OnForm(start, Function() start.SensorFoundLBL.Text) = "Sensors found: 2"))
            Assert.Equal("ABCDEFGH|222222|FTSF04|Calorimetro", Panel(start, 2)) ' an unknown head is shown as received
            ' After an unplug the count drops to 1 and panel 1 hides. With none left, the label
            ' returns to its searching text.
            first.Stop()
            Assert.True(Until(Function() OnForm(start, Function() start.SensorFoundLBL.Text) = "Sensors found: 1"))
            Assert.False(OnForm(start, Function() start.Device1Panel.Visible))
            second.Stop()
            Assert.True(Until(Function() OnForm(start, Function() start.SensorFoundLBL.Text) = "Checking for available sensors..."))
        Finally
            Quit(start)
            first.Stop()
        End Try
    End Sub

    ' Each window of its family and firmware opens on a thread of its own, without an error.
    <Fact>
    Public Sub ConnectOpensTheWindowOfEachMeter()
        ' (description, firmware, head serial): each head keeps its own saved settings.
        For Each group In {({("Plus2", "07", "100001"), ("PCPlug_V3", "07", "100002"), ("Calorimetro", "1", "100003"), ("PC-Link", "1", "100004")}, {GetType(Plus2FORM), GetType(PcPlugV3Form), GetType(CalorimetroForm), GetType(PcLinkFORM)}),
                           ({("PCPlug_V3", "3", "100005"), ("PCPlug_V2", "07", "100006"), ("PC-Plug", "3", "100007"), ("Plus2", "03", "100008")}, {GetType(PcPlugForm), GetType(PcPlugV2Form), GetType(PcPlugForm), GetType(Plus2FORMOLD)})}
            ' Each meter runs as a process, with board serial "FT" plus its head serial. All heads
            ' share one code, so description and firmware alone pick the window, e.g. PCPlug_V3 at
            ' "07" gives PcPlugV3Form and at "3" gives PcPlugForm.
            Dim meters = group.Item1.Select(Function(m, i) PlugProcess(m.Item1, "FT" & m.Item3, "PM10D20U", m.Item3, m.Item2)).ToArray()
            Dim start = StartProgram()
            Try
                Assert.True(Until(Function() OnForm(start, Function() start.SensorFoundLBL.Text) = "Sensors found: 4", 60))
                Connect(start, 1, 2, 3, 4)
                ' StartForm's UI thread id, taken on that thread, for comparison with the windows'
                ' threads.
                Dim startThread = OnForm(start, Function() Thread.CurrentThread.ManagedThreadId)
                Dim threads As New HashSet(Of Integer)
                For Each kind In group.Item2
                    ' Waits until windows of each kind number as often as that kind appears in the
                    ' group. The second group expects two PcPlugForm windows. IsInstanceOfType
                    ' would also count subclasses.
                    Assert.True(Until(Function() OpenWindows().Count(Function(w) kind.IsInstanceOfType(w)) = group.Item2.Count(Function(k) k Is kind), 60), kind.Name)
                Next
                For Each w In OpenWindows()
                    ' OnForm runs on the window's owning thread, so this collects each window's UI
                    ' thread. Four distinct ids, none of them StartForm's, mean one thread per
                    ' window.
                    threads.Add(OnForm(w, Function() Thread.CurrentThread.ManagedThreadId))
                    ' A hidden ReadingEEPROMProgBar counts as ready. On failure the message lists
                    ' every open form's type and caption.
                    Assert.True(Until(Function() OnForm(w, Function() Not w.Controls.Find("ReadingEEPROMProgBar", True).Single().Visible), 60), w.GetType().Name & " not ready " & String.Join("|", Application.OpenForms.Cast(Of Form)().Select(Function(f) f.GetType().Name & ":" & f.Text)))
                Next
                Assert.Equal(4, threads.Count)
                Assert.DoesNotContain(startThread, threads)
                ' An open MessageBoxForm would mean some window showed a message box while
                ' opening.
                Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) f.GetType().Name = "MessageBoxForm")
                For Each w In OpenWindows()
                    ' Each window is closed on its own thread, and then none may stay visible.
                    OnForm(w, Sub() w.Close())
                Next
                Assert.True(Until(Function() OpenWindows().Length = 0, 30))
            Finally
                Quit(start)
                For Each m In meters : Unplug(m) : Next
            End Try
        Next
    End Sub

    ' The device windows open, as opposed to StartForm and the program's dialogs.
    Private Shared Function OpenWindows() As Form()
        ' Matches exact types, not subclasses, and leaves out hidden forms.
        Dim kinds = {GetType(Plus2FORM), GetType(PLUS2_64_Form), GetType(Plus2FORMOLD), GetType(PcPlugForm), GetType(PcPlugV2Form), GetType(PcPlugV3Form), GetType(PcLinkFORM), GetType(CalorimetroForm)}
        Return Application.OpenForms.Cast(Of Form)().Where(Function(f) kinds.Contains(f.GetType()) AndAlso f.Visible).ToArray()
    End Function

    <Fact>
    Public Sub CtrlSixOpensAPlus2InThe64Window()
        Dim meter = Plug("Plus2", "FTCS01", "PM10D20U", "444444", "09")
        Dim start = StartProgram()
        Try
            Assert.True(Until(Function() OnForm(start, Function() start.ConnectBTN.Enabled)))
            ' Ctrl+6 is delivered through the protected OnKeyDown on StartForm's thread before
            ' CONNECT. The Plus2 must then open in PLUS2_64_Form instead of Plus2FORM.
            OnForm(start, Sub() start.GetType().GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(start, {New KeyEventArgs(Keys.Control Or Keys.D6)}))
            Connect(start, 1)
            Dim w = Window(Of PLUS2_64_Form)()
            OnForm(w, Sub() w.Close())
        Finally
            Quit(start)
            meter.Stop()
        End Try
    End Sub

    ' A PCPlug_V3 at 38400 plugged in after one that answered only at 9600 opens in its window.
    <Fact>
    Public Sub AV3AfterAnOldFirmwareV3OpensAt38400()
        ' The old-firmware V3 ("3") and the newer one ("07") use different board serials. newer
        ' stays Nothing until plugged, which Finally handles with ?.
        Dim old = Plug("PCPlug_V3", "FTBR01", "PM10D20U", "444445", "3"), newer As MeterSim.Meter = Nothing
        Dim start = StartProgram()
        Try
            Assert.True(Until(Function() OnForm(start, Function() start.SensorFoundLBL.Text) = "Sensors found: 1"))
            ' The first meter is unplugged and detection cleared before the second is plugged, so
            ' StartForm has met the 9600-only meter before this one.
            old.Stop()
            Assert.True(Until(Function() OnForm(start, Function() start.SensorFoundLBL.Text) = "Checking for available sensors..."))
            newer = Plug("PCPlug_V3", "FTBR02", "PM10D20U", "444446", "07")
            Assert.True(Until(Function() OnForm(start, Function() start.Connect1CHBX.Checked AndAlso start.ConnectBTN.Enabled)))
            Connect(start, 1)
            Dim w = Window(Of PcPlugV3Form)()
            Assert.True(Until(Function() OnForm(w, Function() Not w.ReadingEEPROMProgBar.Visible), 60)) ' read, as at 38400
            OnForm(w, Sub() w.Close())
        Finally
            Quit(start)
            old.Stop()
            newer?.Stop()
        End Try
    End Sub

    ' Activating a window highlights its panel; closing one frees its panel; a removed head shows
    ' NO HEAD until it is fitted again; closing the only meter's window closes ORION.
    <Fact>
    Public Sub WindowsReportBackToTheirPanels()
        Dim meters = {PlugProcess("PC-Plug", "FTWR01", "_PM10D20", "555551", "3"), PlugProcess("Plus2", "FTWR02", "PM10D20U", "555552", "07")}
        Dim start = StartProgram()
        Try
            Assert.True(Until(Function() OnForm(start, Function() start.SensorFoundLBL.Text) = "Sensors found: 2"))
            Connect(start, 1, 2)
            Dim pcplug = Window(Of PcPlugForm)(), plus2 = Window(Of Plus2FORM)()
            OnForm(plus2, Sub() plus2.Activate())
            ' RectangleShape2 marks panel 2 (the Plus2) and RectangleShape1 panel 1. Activating
            ' one window must show its mark and hide the other.
            Assert.True(Until(Function() OnForm(start, Function() start.RectangleShape2.Visible AndAlso Not start.RectangleShape1.Visible)), "Plus2 panel highlighted")
            OnForm(pcplug, Sub() pcplug.Activate())
            Assert.True(Until(Function() OnForm(start, Function() start.RectangleShape1.Visible AndAlso start.Device1Panel.BackColor = Drawing.Color.LightSteelBlue)), "PC-Plug panel highlighted")
            OnForm(pcplug, Sub() pcplug.Close())
            ' Closing a window frees its panel: the connected label hides and the box can be
            ' ticked again.
            Assert.True(Until(Function() OnForm(start, Function() Not start.Connected1LBL.Visible AndAlso start.Connect1CHBX.Enabled)), "PC-Plug panel freed")
            Dim lost = Answer("CRTICAL ERROR", "OK", seconds:=30) ' the window's own notice of the head removed
            ' The meter process takes commands on its standard input. "head out" removes the head
            ' and "head in" fits it again.
            meters(1).StandardInput.WriteLine("head out")
            Assert.True(Until(Function() OnForm(start, Function() start.Sensor2FamilyLBL.Text) = "NO HEAD", 30), "NO HEAD")
            Assert.NotNull(lost.Result)
            meters(1).StandardInput.WriteLine("head in")
            Assert.True(Until(Function() OnForm(start, Function() start.Sensor2FamilyLBL.Text) = "PM10-20D-HP-USB", 30), "head back")
        Finally
            Quit(start)
            For Each m In meters : Unplug(m) : Next
        End Try
        Dim only = Plug("PC-Plug", "FTWR03", "_PM10D20", "555553", "3")
        start = StartProgram()
        Try
            Assert.True(Until(Function() OnForm(start, Function() start.ConnectBTN.Enabled)))
            Connect(start, 1)
            Dim w = Window(Of PcPlugForm)()
            OnForm(w, Sub() w.Close())
            ' With its only meter's window closed, StartForm disposes itself, ending the program.
            ' Quit then finds it disposed and only sweeps leftovers.
            Assert.True(Until(Function() start.IsDisposed))
        Finally
            Quit(start)
            only.Stop()
        End Try
    End Sub

    ' A local stand-in for the update server: Version.txt holds the given version, Setup.exe beside it.
    Friend Shared Function UpdateServer(version As String, requests As List(Of String)) As Net.HttpListener
        ' Port 0 lets the system pick a free loopback port. The TcpListener is stopped at once so
        ' that HttpListener can bind the same port.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim port = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Dim server As New Net.HttpListener()
        server.Prefixes.Add("http://127.0.0.1:" & port & "/")
        server.Start()
        ' Points the default settings at this server. Version.txt sits under /orion/, and the
        ' download's path is checked by the About test.
        Global.ORION.My.MySettings.Default.SWVersionURL = "http://127.0.0.1:" & port & "/orion/Version.txt"
        ' Serves requests on a pool thread. Each path is recorded under a lock because the test
        ' thread reads the list. Version.txt gets the version string, and any other path gets the
        ' body "setup".
        Tasks.Task.Run(Sub()
                           Do While server.IsListening
                               Try
                                   Dim ctx = server.GetContext()
                                   SyncLock requests : requests.Add(ctx.Request.Url.AbsolutePath) : End SyncLock
                                   Dim body = Text.Encoding.ASCII.GetBytes(If(ctx.Request.Url.AbsolutePath.EndsWith("Version.txt"), version, "setup"))
                                   ctx.Response.OutputStream.Write(body, 0, body.Length)
                                   ctx.Response.Close()
                               Catch ex As Exception
                                   ' GetContext throws once the listener is disposed at the end of
                                   ' Using, which ends the loop.
                                   Exit Do
                               End Try
                           Loop
                       End Sub)
        Return server
    End Function

    ' The check 10 s after the start runs only while the "don't check" box is unticked.
    <Fact>
    Public Sub TheAutomaticCheckObeysTheDontCheckBox()
        For Each dontCheck In {True, False}
            Global.ORION.My.MySettings.Default.SWUpdatesCheck = dontCheck
            Dim requests As New List(Of String)
            Dim start As StartForm = Nothing
            ' UpdateServer sets SWVersionURL, but StartProgram then sets it to a dead address. It
            ' is saved first and restored right after the start, before the check due 10 s later.
            Using server = UpdateServer("9.9.9", requests)
                Dim url = Global.ORION.My.MySettings.Default.SWVersionURL
                start = StartProgram()
                Global.ORION.My.MySettings.Default.SWVersionURL = url
                Try
                    ' 20 s covers the 10 s delay before the automatic check.
                    Dim downloaded = Answer("SOFTWARE UPDATE", "OK", seconds:=20)
                    Assert.Equal(Not dontCheck, downloaded.Result IsNot Nothing)
                    ' With checking on, exactly two requests are made, Version.txt then the setup
                    ' download. With it off, none are made.
                    Assert.Equal(If(dontCheck, 0, 2), requests.Count)
                Finally
                    Quit(start)
                End Try
            End Using
        Next
    End Sub

    <Fact>
    Public Sub AFifthMeterIsTooMany()
        ' Five PC-Plug meters on FTFM01 to FTFM05, one beyond the four panels.
        Dim meters = Enumerable.Range(1, 5).Select(Function(i) Plug("PC-Plug", "FTFM0" & i, "_PM10D20", "66666" & i, "3")).ToArray()
        Try
            ' Answer is started before the program, because the error appears during start-up,
            ' after which the program closes itself.
            Dim tooMany = Answer("ERROR", "OK", seconds:=60)
            Dim start = StartProgram()
            Assert.Equal("Too many devices connected. Maximum number of connected devices is 4", tooMany.Result)
            Assert.True(Until(Function() start.IsDisposed))
        Finally
            For Each m In meters : m.Stop() : Next
        End Try
    End Sub

    <Fact>
    Public Sub AMeterThatDoesNotAnswerIsReported()
        ' Meters are found through ORION_METERS. A socket file named description@board serial, as
        ' here, is taken for a meter.
        Environment.SetEnvironmentVariable("ORION_METERS", Folder)
        Directory.CreateDirectory(Folder)
        Dim socketFile = Path.Combine(Folder, "Plus2@FTMUTE")
        File.Delete(socketFile)
        ' A Unix socket that accepts a connection but never answers it.
        Using silent As New Net.Sockets.Socket(Net.Sockets.AddressFamily.Unix, Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Unspecified)
            silent.Bind(New Mono.Unix.UnixEndPoint(socketFile))
            silent.Listen(1)
            Dim notReplying = Answer("ERROR", "OK", seconds:=60)
            Dim start = StartProgram()
            Try
                Assert.Equal("Device not replying" & vbCrLf & "Is it turned ON?", notReplying.Result)
                Using probe = silent.Accept() ' the probe's handle is closed: its connection ends
                    probe.Blocking = True
                    probe.ReceiveTimeout = 5000
                    Dim buffer(255) As Byte
                    ' Drains until the peer closes (Receive returns 0). If the connection stays
                    ' open, Receive throws after the 5 s timeout and the test fails.
                    Do While probe.Receive(buffer) > 0 : Loop
                End Using
            Finally
                Quit(start)
                File.Delete(socketFile)
            End Try
        End Using
    End Sub
End Class

' Two windows, one meter unplugged, in a program (test host) of its own: run after the other
' StartForm tests in one host, the unplugged meter's window stayed open (cause not found).
Public Class StartFormTwoMetersTests

    ' One of two meters unplugged: its own window closes; the other's reads on (each thread checks
    ' the status of its own driver calls).
    <Fact>
    Public Sub UnpluggingOneMeterClosesOnlyItsWindow()
        ' Both meters run as processes, so one can be unplugged while the other runs on.
        Dim calorimetro = PlugProcess("Calorimetro", "FTUO01", "CALO12KW", "666661", "1"), pclink = PlugProcess("PC-Link", "FTUO02", "PM10D20U", "666662", "1")
        Dim start = StartProgram()
        Try
            Assert.True(Until(Function() OnForm(start, Function() start.SensorFoundLBL.Text) = "Sensors found: 2"))
            Connect(start, 1, 2)
            Dim lostOne = Window(Of CalorimetroForm)(), other = Window(Of PcLinkFORM)()
            ' Both windows must finish reading their EEPROM before the unplug, so the loss happens
            ' while reading.
            For Each f As Form In {lostOne, other}
                Assert.True(Until(Function() OnForm(f, Function() Not f.Controls.Find("ReadingEEPROMProgBar", True).Single().Visible), 60), f.GetType().Name & " not ready")
            Next
            Dim lost = Answer("CRTICAL ERROR", "OK")
            Unplug(calorimetro)
            Assert.Contains("Communication with device lost", lost.Result)
            Assert.True(Until(Function() lostOne.IsDisposed))
            ' Until returning False means the other window stayed undisposed for the full 5 s.
            Assert.False(Until(Function() other.IsDisposed, 5))
        Finally
            Quit(start)
            ' Only meter processes still running are unplugged.
            For Each m In {calorimetro, pclink}.Where(Function(p) Not p.HasExited) : Unplug(m) : Next
        End Try
    End Sub
End Class

' About's check, in a program (test host) of its own: the updater window of an earlier test's
' StartForm can stay behind as the default instance.
Public Class StartFormAboutTests

    <Fact>
    Public Sub AboutChecksForUpdatesOnRequest()
        ' "Don't check": the automatic check 10 s after the start would ask the server too.
        Global.ORION.My.MySettings.Default.SWUpdatesCheck = True
        Dim start = StartProgram()
        Try
            ' BeginInvoke returns at once, so the test thread can go on to find INFOForm while the
            ' click runs on StartForm's thread.
            start.BeginInvoke(Sub() start.Button1.PerformClick())
            Dim info = Window(Of INFOForm)()
            Dim none = Answer("UPDATES INFORMATION", "OK")
            ' SWVersionURL still holds StartProgram's dead address here, and the test expects that
            ' check to report no updates.
            info.BeginInvoke(Sub() info.CheckNowUpdatesBTN.PerformClick())
            Assert.Equal("The current version is the most recent version. No updates available", none.Result)
            Dim requests As New List(Of String)
            ' UpdateServer now sets SWVersionURL to its own address, so the following checks reach
            ' it.
            Using server = StartFormTests.UpdateServer("9.9.9", requests)
                For Each offer In {1, 2, 3} ' each offer, not only the first, enables "Check now" again
                    Assert.True(Until(Function() OnForm(info, Function() info.CheckNowUpdatesBTN.Enabled AndAlso info.CheckNowUpdatesBTN.Visible)), "offer " & offer)
                    Dim downloaded = Answer("SOFTWARE UPDATE", "OK")
                    info.BeginInvoke(Sub() info.CheckNowUpdatesBTN.PerformClick())
                    Assert.True(downloaded.Result IsNot Nothing, "offer " & offer & " " & String.Join("|", requests))
                    ' Requests accumulate over the offers: after offer n the list holds n pairs of
                    ' Version.txt then Setup.exe, so offer 2 expects four paths.
                    Assert.Equal(Enumerable.Repeat({"/orion/Version.txt", "/orion/Setup.exe"}, offer).SelectMany(Function(r) r), requests)
                Next
            End Using
            OnForm(info, Sub() info.Close())
        Finally
            Quit(start)
        End Try
    End Sub
End Class
