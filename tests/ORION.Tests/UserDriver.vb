Imports System.Reflection

' One test at a time: Answer finds the modal windows by title across the whole program.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Plays the user at the program's modal windows (Mono's message boxes and file dialogs are forms).
Public Module UserDriver

    Private Iterator Function AllControls(c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            For Each grandChild In AllControls(child)
                Yield grandChild
            Next
        Next
    End Function

    ' The text a window shows: a message box's message, else its labels.
    Public Function ShownText(f As Form) As String
        Dim field = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If field IsNot Nothing Then Return CStr(field.GetValue(f))
        Return String.Join(" ", AllControls(f).OfType(Of Label)().Select(Function(l) l.Text))
    End Function

    ' Waits for a visible window whose title starts with `title`, types `fileName` into a file
    ' dialog's name box when given, presses the button captioned `button` and returns the text
    ' the window showed (Nothing when no such window came within the time-out). A name that fits
    ' the box is typed (the tests' short temporary names): Mono scrolls a longer one, and its
    ' scroll waits for an X event that another window's thread can take first, the dialog then
    ' hung for good (seen: a screenshot's Save box).
    Public Function Answer(title As String, button As String, Optional fileName As String = Nothing, Optional seconds As Integer = 60) As Tasks.Task(Of String)
        Return Tasks.Task.Run(Function()
                                  Dim deadline = Date.Now.AddSeconds(seconds)
                                  Do While Date.Now < deadline
                                      Dim forms As Form() = {}
                                      Try
                                          forms = Application.OpenForms.Cast(Of Form)().ToArray()
                                      Catch ex As InvalidOperationException
                                      End Try
                                      For Each f In forms
                                          If f.Visible AndAlso f.Text.StartsWith(title) Then
                                              Dim text As String = Nothing
                                              f.Invoke(Sub()
                                                           text = ShownText(f)
                                                           If fileName IsNot Nothing Then
                                                               AllControls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown AndAlso c.GetType() Is GetType(ComboBox)).Text = fileName
                                                           End If
                                                       End Sub)
                                              ' Mono drops a click that comes before the box's own loop runs: press again while it stays.
                                              Do
                                                  Try
                                                      f.Invoke(Sub() AllControls(f).OfType(Of Button)().First(Function(b) b.Text = button).PerformClick())
                                                  Catch ex As Exception
                                                  End Try
                                              Loop Until Program.Until(Function() f.IsDisposed OrElse Not f.Visible, 2) OrElse Date.Now > deadline
                                              Return text
                                          End If
                                      Next
                                      Thread.Sleep(100)
                                  Loop
                                  Return Nothing
                              End Function)
    End Function

    ' Runs `body` on a new STA thread with a message loop, as the program runs each window, and
    ' rethrows what it threw.
    Public Sub OnUiThread(body As Action, Optional seconds As Integer = 60)
        Dim failure As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    body()
                                Catch ex As Exception
                                    failure = ex
                                End Try
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        If Not t.Join(seconds * 1000) Then Throw New TimeoutException("UI thread still running")
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ' Lets the calling UI thread process its messages for the given time.
    Public Sub Pump(milliseconds As Integer)
        Dim until = Date.Now.AddMilliseconds(milliseconds)
        Do While Date.Now < until
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub
End Module
