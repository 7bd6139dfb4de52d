Imports ORION

' StartForm's jobs, run as a user runs them: the program's start window against simulated meters.
Public Class StartFormTests

    Private Shared Function Panel(start As StartForm, n As Integer) As String
        Return OnForm(start, Function() String.Join("|", {"Sensor{0}FamilyLBL", "Sensor{0}SerialLBL", "Serial{0}Board", "Description{0}Board"}.Select(Function(name) start.Controls.Find(String.Format(name, n), True)(0).Text)))
    End Function

    <Fact>
    Public Sub DetectionFillsOnePanelPerMeter()
        Dim meters = {Plug("Plus2", "FTSF01", "PM10D20U", "123456", "07"), Plug("PC-Plug", "FTSF02", "__PM2D12", "654321", "3")}
        Dim start = StartProgram()
        Try
            Assert.True(Until(Function() OnForm(start, Function() start.SensorFoundLBL.Text) = "Sensors found: 2"))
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
            Dim second = Plug("Calorimetro", "FTSF04", "ABCDEFGH", "222222", "1")
            Assert.True(Until(Function() OnForm(start, Function() start.SensorFoundLBL.Text) = "Sensors found: 2"))
            Assert.Equal("ABCDEFGH|222222|FTSF04|Calorimetro", Panel(start, 2)) ' an unknown head is shown as received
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
End Class
