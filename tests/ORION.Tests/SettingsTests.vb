' The windows keep each head's settings under its serial (SettingsKey), set through their
' ApplicationSettingsBase-typed Settings property.
Public Class SettingsTests
    <Fact>
    Public Sub EachHeadKeepsItsOwnSettings()
        Dim heads = {"HEAD-A-" & Process.GetCurrentProcess().Id, "HEAD-B-" & Process.GetCurrentProcess().Id}
        For Each pair In {(heads(0), "532"), (heads(1), "YAG")}
            Dim s As Configuration.ApplicationSettingsBase = New ORION.My.MySettings()
            s.SettingsKey = pair.Item1
            s.Reload()
            s("SelectedLambda") = pair.Item2
            s.Save()
        Next
        Dim read = Function(key As String)
                       Dim s As Configuration.ApplicationSettingsBase = New ORION.My.MySettings()
                       s.SettingsKey = key
                       s.Reload()
                       Return CType(s, ORION.My.MySettings).SelectedLambda
                   End Function
        Assert.Equal("532", read(heads(0)))
        Assert.Equal("YAG", read(heads(1)))
        Assert.Equal("0", read("HEAD-NEVER-SAVED"))
    End Sub

    ' A setting without a head key, set once, outlives a later run that saves without changing it.
    <Fact>
    Public Sub AnUnkeyedSettingSurvivesARunThatDoesNotChangeIt()
        Dim first As New ORION.My.MySettings()
        first.SWVersionURL = "http://127.0.0.1:8/orion/Version.txt"
        first.Save()
        Dim later As New ORION.My.MySettings()
        Dim check = later.SWUpdatesCheck ' the run reads its settings, changes none, saves on exit
        later.Save()
        Dim read As New ORION.My.MySettings()
        Assert.Equal("http://127.0.0.1:8/orion/Version.txt", read.SWVersionURL)
        Assert.Equal(check, read.SWUpdatesCheck)
    End Sub
End Class
