Imports MeterSim

' The simulated FTDI bus of the tests: one folder of meter sockets for the whole run.
Public Module Meters
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "orion-test-meters-" & Process.GetCurrentProcess().Id)

    ' Plugs in a simulated meter (no noise) and returns it; unplug it with [Stop]().
    Public Function Plug(description As String, serial As String, headName As String, headSerial As String, firmware As String, Optional hardware As String = "66") As Meter
        Environment.SetEnvironmentVariable("ORION_METERS", Folder)
        Directory.CreateDirectory("D:") ' the sample readers' file D:\Data.txt, as Mono maps it
        Dim m As New Meter(description, serial, headName, headSerial, firmware, hardware) With {.Noise = 0}
        m.Start()
        Return m
    End Function

    ' Plugs in a meter run as its own MeterSim process, as a user starts one: the program's pauses
    ' then don't hold the meter up. Lines written to its standard input change it; Unplug ends it.
    Public Function PlugProcess(description As String, serial As String, headName As String, headSerial As String, firmware As String) As Process
        Environment.SetEnvironmentVariable("ORION_METERS", Folder)
        Dim p = Process.Start(New ProcessStartInfo("mono", String.Join(" ", {GetType(MeterSim.Meter).Assembly.Location, description, serial, headName, headSerial, firmware})) With {.UseShellExecute = False, .RedirectStandardInput = True})
        Dim socket = Path.Combine(Folder, description & "@" & serial)
        For i = 1 To 100
            If File.Exists(socket) Then Exit For
            Thread.Sleep(100)
        Next
        Return p
    End Function

    Public Sub Unplug(p As Process)
        p.StandardInput.WriteLine("quit")
        p.WaitForExit(10000)
    End Sub

    ' Opens a meter as the program's windows do: by serial, 8N1, time-outs, purge, baud.
    Public Function Open(serial As String, baud As Integer) As Integer
        Dim handle As Integer
        Assert.Equal(ORION.FT_OK, ORION.FT_OpenBySerialNumber(serial, ORION.FT_OPEN_BY_SERIAL_NUMBER, handle))
        ORION.FT_SetDataCharacteristics(handle, ORION.FT_DATA_BITS_8, ORION.FT_STOP_BITS_1, ORION.FT_PARITY_NONE)
        ORION.FT_SetFlowControl(handle, ORION.FT_FLOW_NONE, 0, 0)
        ORION.FT_SetTimeouts(handle, 500, 100)
        ORION.FT_Purge(handle, ORION.FT_PURGE_RX + ORION.FT_PURGE_TX)
        ORION.FT_SetBaudRate(handle, baud)
        Return handle
    End Function
End Module
