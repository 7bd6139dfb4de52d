Imports ORION

' The program as its users run it: StartForm, the main form, on a UI thread of its own, and the
' device windows it opens on theirs.
Public Module Program

    ' Mono's ShowDialog (each dialog and message box) disables every open form, those of other
    ' threads too, from the dialog's thread: a form repainting meanwhile can find its double
    ' buffer replaced (Region.Exclude fails in DoubleBuffer.End). Mono hides that control and,
    ' with no handler, ends the program (Application.Exit), windows of all meters with it. That
    ' paint failure is let pass, as the exception dialog's Continue does under .NET; any other
    ' still ends the program as Mono does.
    Sub New()
        AddHandler Application.ThreadException, Sub(o, e)
                                                    If Not e.Exception.StackTrace.Contains("DoubleBuffer.End") Then
                                                        Console.WriteLine(e.Exception)
                                                        Application.Exit()
                                                    End If
                                                End Sub
        AddHandler Application.ThreadExit, Sub() LoopsEnded.Add(Thread.CurrentThread)
    End Sub

    ' The threads whose message loop has ended as a loop ends (Application.ThreadExit, raised on
    ' the thread). A loop that an exception ended is not among them: that exception ends ORION.exe,
    ' while the test host (its legacy unhandled-exception policy) lets the thread die silently.
    Private ReadOnly LoopsEnded As New Concurrent.ConcurrentBag(Of Thread)

    ' True once the message loop of the device window StartForm launched last has ended so.
    Public Function WindowLoopEnded(start As StartForm) As Boolean
        Dim loopThread = CType(GetType(StartForm).GetField("NewFormThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(start), Thread)
        Return Until(Function() LoopsEnded.Contains(loopThread))
    End Function

    ' Starts StartForm as My.Application does (its default instance run as the main form) and
    ' returns it once shown.
    Public Function StartProgram() As StartForm
        Directory.CreateDirectory("D:") ' the sample readers' file D:\Data.txt, as Mono maps it
        Global.ORION.My.MySettings.Default.SWVersionURL = "http://127.0.0.1:9/Version.txt" ' no update server unless a test starts one
        Dim shown As New ManualResetEventSlim()
        Dim form As StartForm = Nothing
        Dim t As New Thread(Sub()
                                form = Global.ORION.My.MyProject.Forms.StartForm
                                AddHandler form.Shown, Sub() shown.Set()
                                ' Mono's X11 driver handles the events of every thread's windows on whichever
                                ' thread reads them, and now and then fails on another thread's window (seen:
                                ' "Collection was modified" in Hwnd.AddInvalidArea). Such a failure comes out of
                                ' Application.Run, past the ThreadException handler, and ended StartForm's
                                ' thread while its window stayed: the loop goes on instead.
                                Do
                                    Try
                                        Application.Run(form)
                                        Exit Do
                                    Catch ex As Exception When ex.StackTrace.Contains("XplatUIX11.") AndAlso Not form.IsDisposed
                                    End Try
                                Loop
                            End Sub) With {.IsBackground = True}
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Assert.True(shown.Wait(30000), "StartForm not shown")
        Return form
    End Function

    ' Runs fn on the thread that owns the form and returns its result.
    Public Function OnForm(Of T)(f As Control, fn As Func(Of T)) As T
        Return CType(f.Invoke(fn), T)
    End Function

    Public Sub OnForm(f As Control, action As Action)
        f.Invoke(action)
    End Sub

    ' True once cond holds, polled for up to the given seconds.
    Public Function Until(cond As Func(Of Boolean), Optional seconds As Integer = 20) As Boolean
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do
            Try
                If cond() Then Return True
            Catch ex As Exception
            End Try
            Thread.Sleep(100)
        Loop While Date.Now < deadline
        Return False
    End Function

    ' Mono makes a form visible before its Load has run (Load runs once the window is mapped), so
    ' Window counts a window as open once it is loaded too.
    Private ReadOnly Loaded As Reflection.PropertyInfo = GetType(Form).GetProperty("IsLoaded", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

    ' The newest open, visible window of type T (a device window StartForm opened), waited for.
    Public Function Window(Of T As Form)(Optional seconds As Integer = 60) As T
        Dim found As T = Nothing
        Assert.True(Until(Function()
                              found = Application.OpenForms.Cast(Of Form)().OfType(Of T)().LastOrDefault(Function(f) f.Visible AndAlso CBool(Loaded.GetValue(f)))
                              Return found IsNot Nothing
                          End Function, seconds), GetType(T).Name & " not open")
        Return found
    End Function

    ' Ticks the panels' boxes and presses CONNECT, as a user does.
    Public Sub Connect(start As StartForm, ParamArray panels As Integer())
        OnForm(start, Sub()
                          For Each n In panels
                              Dim box = CType(start.Controls.Find("Connect" & n & "CHBX", True)(0), CheckBox)
                              If Not box.Checked Then Click(box)
                          Next
                          start.ConnectBTN.PerformClick()
                      End Sub)
    End Sub

    ' Clicks a control as the mouse does (a check box toggles, then raises Click).
    Public Sub Click(c As Control)
        c.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ' Closes the program's start window (and so the program), and whatever a failed test left open
    ' on other threads, and waits for them to go.
    Public Sub Quit(start As StartForm)
        If Not start.IsDisposed Then
            Try
                ' The start window's thread also runs the windows it opened itself (the log viewer).
                start.Invoke(Sub()
                                 For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(w) Not w.InvokeRequired AndAlso w IsNot start).ToArray()
                                     f.Close()
                                 Next
                                 start.Close()
                             End Sub)
            Catch ex As ObjectDisposedException
            Catch ex As InvalidOperationException
            End Try
            Until(Function() start.IsDisposed, 10)
        End If
        For Each f In Application.OpenForms.Cast(Of Form)().ToArray()
            Try
                f.BeginInvoke(New Action(AddressOf f.Close))
            Catch ex As Exception
            End Try
        Next
        Until(Function() Application.OpenForms.Count = 0, 10)
    End Sub
End Module
