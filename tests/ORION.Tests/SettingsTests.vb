' The windows keep each head's settings under its serial (SettingsKey).
Public Class SettingsTests
    <Fact>
    Public Sub EachHeadKeepsItsOwnSettings()
        Dim heads = {"HEAD-A-" & Process.GetCurrentProcess().Id, "HEAD-B-" & Process.GetCurrentProcess().Id}
        For Each pair In {(heads(0), "532"), (heads(1), "YAG")}
            Dim s As New ORION.My.MySettings()
            s.SettingsKey = pair.Item1
            s.Reload()
            s.SelectedLambda = pair.Item2
            s.Save()
        Next
        Dim read = Function(key As String)
                       Dim s As New ORION.My.MySettings()
                       s.SettingsKey = key
                       s.Reload()
                       Return s.SelectedLambda
                   End Function
        Assert.Equal("532", read(heads(0)))
        Assert.Equal("YAG", read(heads(1)))
        Assert.Equal("0", read("HEAD-NEVER-SAVED"))
    End Sub
End Class
