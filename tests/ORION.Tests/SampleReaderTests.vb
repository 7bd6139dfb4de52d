' The sample readers against simulated meters, set up as their windows would from the EEPROM.
Public Class SampleReaderTests
    ''' <summary>
    ''' The caption Answer is given for the notice a reader shows on losing its meter or its head.
    ''' StartFormTests writes the same text out literally.
    ''' </summary>
    Private Const Lost As String = "CRTICAL ERROR"

    ''' <summary>
    ''' Polls every 50 ms until condition holds or the deadline passes, then evaluates condition
    ''' once more, so a condition that turns true at the deadline still counts. Inside this class it
    ''' takes precedence over Program.Until. Unlike that one, it lets an exception from condition
    ''' fail the test, and it waits 5 s by default, not 20.
    ''' </summary>
    Private Shared Function Until(condition As Func(Of Boolean), Optional seconds As Integer = 5) As Boolean
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do Until condition() OrElse Date.Now > deadline
            Thread.Sleep(50)
        Loop
        Return condition()
    End Function

    ''' <summary>
    ''' Relative tolerance, 0.5 % of expected by default. Example: expected 2.5 gives a band of
    ''' ±0.0125, so 2.49 passes and 2.48 fails. With expected 0 the band is zero, so only an exact 0
    ''' passes.
    ''' </summary>
    Private Shared Function Near(expected As Double, actual As Double, Optional tolerance As Double = 0.005) As Boolean
        Return Math.Abs(actual - expected) <= tolerance * Math.Abs(expected)
    End Function

    ' PcPlugForm / PcLinkFORM: *OUTPM: in W at the EEPROM's gain, *TEMP: in tenths, status bit 6 = overflow.
    <Fact>
    Public Sub PcPlugReaderPollsPowerEnergyAndOverflow()
        Dim meter = Plug("PC-Plug", "FTSR01", "_PM10D20", "654321", "3")
        ' The board serial given to Plug names the port here. This reader opens at 9600 baud,
        ' while the stream readers below open at 38400.
        Dim handle = Open("FTSR01", 9600)
        Dim eeprom As New ORION.PcPlugEEPROM(handle)
        ' The gain is read from the EEPROM over the same handle before reading starts, as the
        ' window would set it. MeasureMode 1 reads power; the later switch to 2 before a pulse
        ' reads energy.
        Dim reader As New ORION.PcPlugSAMPLES(handle) With {.SelectedGain = eeprom.PCPlug_Set_Gain, .StatCTRL = New ORION.StatisticsCTRL(), .TERMI = True, .MeasureMode = 1}
        Try
            meter.Power = 2.5
            reader.StartReading()
            ' Temperature is compared exactly, because 25.3 is a value in tenths turned into °C.
            ' The failure message prints both values.
            Assert.True(Until(Function() Near(2.5, reader.Sample) AndAlso reader.Temperature = 25.3), "power " & reader.Sample & ", °C " & reader.Temperature)
            Assert.False(reader.Overflow)
            ' 15 W lies beyond the range at this gain, so the status flags overflow and Overflow
            ' must follow.
            meter.Power = 15
            Assert.True(Until(Function() reader.Overflow))
            ' The mode is changed while reading runs, and the next samples are the pulse's energy.
            reader.MeasureMode = 2
            meter.Pulse(0.75)
            Assert.True(Until(Function() Near(0.75, reader.Sample)), "energy " & reader.Sample)
        Finally
            ' Teardown order: stop reading, then close the handle, then stop the simulated meter.
            ' The reader's last call thus still meets an open handle.
            reader.StopReading()
            ORION.FT_Close(handle)
            meter.Stop()
        End Try
    End Sub

    ' CalorimetroForm: kW on its one range, water flow and cover with the status, and the unplug it closes on.
    <Fact>
    Public Sub CalorimeterReaderGivesPowerFlowCoverAndUnplug()
        Dim meter = Plug("Calorimetro", "FTSR02", "CALO12KW", "777001", "1")
        Dim handle = Open("FTSR02", 9600)
        ' The calorimeter is read by the same PcPlugSAMPLES class, with SelectedGain fixed at 1
        ' because it has one range.
        Dim reader As New ORION.PcPlugSAMPLES(handle) With {.SelectedGain = 1, .StatCTRL = New ORION.StatisticsCTRL(), .TERMI = True, .MeasureMode = 1}
        Dim unplugged As Boolean = False
        ' The handler sets a captured local, which Until sees whichever thread raises
        ' DeviceDisconnected.
        AddHandler reader.DeviceDisconnected, Sub() unplugged = True
        Try
            ' Power is set in W and Sample reads kW: 2500 W gives 2.5, checked within 0.0125.
            meter.Power = 2500
            meter.Flow = 0.3
            reader.StartReading()
            ' CoverOpen is expected true without being set, so the simulated meter starts with its
            ' cover open.
            Assert.True(Until(Function() Near(2.5, reader.Sample) AndAlso reader.LSEC = 0.3 AndAlso reader.CoverOpen), "kW " & reader.Sample & ", l/s " & reader.LSEC)
            meter.CoverOpen = False
            ' 13000 W overflows the one range in the same status that reports the cover closed.
            meter.Power = 13000
            Assert.True(Until(Function() Not reader.CoverOpen AndAlso reader.Overflow))
            ' Answer is started before the meter stops, so the loss notice is answered OK and its
            ' text then checked for "lost". Stopping the meter stands for the unplug.
            Dim box = Answer(Lost, "OK")
            meter.Stop()
            Assert.True(Until(Function() unplugged))
            Assert.Contains("lost", box.Result)
        Finally
            reader.StopReading()
            ORION.FT_Close(handle)
            meter.Stop()
        End Try
    End Sub

    ' Plus2FORM, PcPlugV2Form: the *DATA: stream through the Algo3 reader.
    <Fact>
    Public Sub Plus2StreamReaderFixedAndAutoRangeOverflowAndHeadRemoval()
        Dim meter = Plug("Plus2", "FTSR03", "PM10D20U", "123456", "09")
        meter.Zeroed = True
        Dim handle = Open("FTSR03", 38400)
        ' Plus2Reader copies this EEPROM's calibration into the reader, as the window does.
        Dim reader = Plus2Reader(New ORION.Plus2EEPROM(handle), handle)
        Dim headOut As Boolean = False
        AddHandler reader.HeadDisconnected, Sub() headOut = True
        Try
            meter.Power = 0.5
            ' Gain 100 is a fixed range: 0.5 W reads within it, and 5 W overflows it.
            reader.SelectedGain = 100
            reader.StartReading(True)
            Assert.True(Until(Function() Near(0.5, reader.Sample)), "x100 " & reader.Sample)
            meter.Power = 5
            Assert.True(Until(Function() reader.Overflow))
            ' SelectedGain 2 lets the reader choose its range, which AutoGain reports. The pairs
            ' check switching down and back up: 0.5 W at x100, 5 W at x10, 50 W at x1, then 0.5 W
            ' at x100 again.
            reader.SelectedGain = 2
            For Each pg In {(0.5, 100), (5.0, 10), (50.0, 1), (0.5, 100)}
                meter.Power = pg.Item1
                Assert.True(Until(Function() reader.AutoGain = pg.Item2 AndAlso Near(pg.Item1, reader.Sample)), pg.Item1 & " W: x" & reader.AutoGain & " " & reader.Sample)
            Next
            Dim box = Answer(Lost, "OK")
            ' Clearing HeadIn takes the head out, and both HeadDisconnected and a notice
            ' mentioning "head" must follow.
            meter.HeadIn = False
            Assert.True(Until(Function() headOut))
            Assert.Contains("head", box.Result)
        Finally
            reader.StopReading()
            ORION.FT_Close(handle)
            meter.Stop()
        End Try
    End Sub

    ' PLUS2_64_Form's ZERO and response time: reading stopped and started again goes on.
    <Fact>
    Public Sub Plus2StreamReaderReadsAgainAfterAStop()
        ' Board serial FTSR06 differs from every other test's, so no two simulated meters share a
        ' port.
        Dim meter = Plug("Plus2", "FTSR06", "PM10D20U", "123459", "09")
        meter.Zeroed = True
        Dim handle = Open("FTSR06", 38400)
        Dim reader = Plus2Reader(New ORION.Plus2EEPROM(handle), handle)
        reader.SelectedGain = 100
        Try
            meter.Power = 0.5
            reader.StartReading(True)
            Assert.True(Until(Function() Near(0.5, reader.Sample)))
            ' The same reader and handle are stopped and started again. The power changes in
            ' between, so a sample left from the first run cannot satisfy the check.
            reader.StopReading()
            meter.Power = 0.25
            reader.StartReading(True)
            Assert.True(Until(Function() Near(0.25, reader.Sample)), "after restart " & reader.Sample)
            ' A third value shows the restarted reading keeps updating rather than delivering one
            ' sample.
            meter.Power = 0.75
            Assert.True(Until(Function() Near(0.75, reader.Sample)), "still reading " & reader.Sample)
        Finally
            reader.StopReading()
            ORION.FT_Close(handle)
            meter.Stop()
        End Try
    End Sub

    ' On a PC without the folder of the reader's data file (no D: drive) the meter still reads.
    <Fact>
    Public Sub Plus2StreamReaderReadsWithoutItsDataFolder()
        Dim meter = Plug("Plus2", "FTSR07", "PM10D20U", "123460", "09")
        meter.Zeroed = True
        Dim handle = Open("FTSR07", 38400), here = Environment.CurrentDirectory
        Dim reader As ORION.PLUS2_64_Samples = Nothing
        ' StartProgram creates the folder "D:" relative to the working directory. A fresh temp
        ' directory has no such folder, and the working directory is restored in Finally.
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Try
            ' The reader is built after the directory change, so its construction also meets the
            ' missing folder.
            reader = Plus2Reader(New ORION.Plus2EEPROM(handle), handle)
            reader.SelectedGain = 100
            meter.Power = 0.5
            reader.StartReading(True)
            Assert.True(Until(Function() Near(0.5, reader.Sample)))
        Finally
            ' The null-conditional call covers a constructor that threw and left reader Nothing.
            reader?.StopReading()
            Environment.CurrentDirectory = here
            ORION.FT_Close(handle)
            meter.Stop()
        End Try
    End Sub

    ' PcPlugV3Form: one pulse integrated to joules, announced by the V3 window's energy events.
    <Fact>
    Public Sub PcPlugV3StreamReaderIntegratesAPulse()
        Dim meter = Plug("PCPlug_V3", "FTSR04", "PM10D20U", "123457", "7")
        meter.Zeroed = True
        Dim handle = Open("FTSR04", 38400)
        Dim reader = Plus2Reader(New ORION.PcPlugV3EEPROM(handle), handle)
        ' done copies triggered when EnergyMeasureDone fires, so it turns true only if
        ' EnergyTriggered came first.
        Dim triggered, done As Boolean
        AddHandler reader.EnergyTriggered, Sub() triggered = True
        AddHandler reader.EnergyMeasureDone, Sub() done = triggered
        Try
            reader.MeasureMode = 2
            reader.SelectedGain = 2
            reader.StartReading(True)
            ' The reader gets a second of readings before the pulse arrives.
            Thread.Sleep(1000)
            meter.Pulse(1.0)
            Assert.True(Until(Function() done))
            ' 3 % tolerance for the integrated pulse: 1 J is accepted from 0.97 to 1.03.
            Assert.True(Near(1.0, reader.Sample, 0.03), "J " & reader.Sample)
        Finally
            reader.StopReading()
            ORION.FT_Close(handle)
            meter.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' eeprom is typed Object so that both Plus2EEPROM and PcPlugV3EEPROM fit. Its members are
    ''' resolved late, at run time. FSSCH feeds both FullScalePower and FSSCH, and SpectralCoeff is
    ''' fixed at 1.0 instead of coming from the EEPROM.
    ''' </summary>
    Private Shared Function Plus2Reader(eeprom As Object, handle As Integer) As ORION.PLUS2_64_Samples
        Return New ORION.PLUS2_64_Samples(handle) With {
            .PowerSensibility = eeprom.WSENS, .EnergySensibility = eeprom.JSENS, .EnergyThreshold = eeprom.STHEJ,
            .FullScalePower = eeprom.FSSCH, .FSSCH = eeprom.FSSCH, .PNOMW = eeprom.PNOMW, .COTEB = eeprom.COTEB,
            .T1 = eeprom.T1, .T2 = eeprom.T2, .T3 = eeprom.T3, .KDER1 = eeprom.KDER1, .KDER2 = eeprom.KDER2, .KDER3 = eeprom.KDER3,
            .SpectralCoeff = 1.0, .DataLoggingClass = New ORION.DataLogging(), .StatCTRL = New ORION.StatisticsCTRL()}
    End Function

    ' Plus2FORMOLD: the old firmware's 64-sample means, averaged by 8, and the peak of a pulse.
    <Fact>
    Public Sub OldPlus2ReaderPowerRangeOverflowHeadAndPulse()
        Dim meter = Plug("Plus2", "FTSR05", "PM10D20U", "123458", "03")
        meter.Zeroed = True
        Dim handle = Open("FTSR05", 38400)
        Dim eeprom As New ORION.Plus2EEPROMOLD(handle)
        Dim reader As New ORION.Plus2SAMPLESOLD(handle) With {
            .PowerSensibility = eeprom.WSENS, .EnergySensibility = eeprom.JSENS, .EnergyThreshold = eeprom.STHEJ,
            .EnergyInibitTime = eeprom.HOFTE, .COTEA = eeprom.COTEA, .COTEB = eeprom.COTEB, .KDERP = eeprom.KDERP,
            .HRAP = eeprom.HRAPP, .KDERE = eeprom.KDERE, .HRAPE = eeprom.HRAPE, .FSSCH = eeprom.FSSCH,
            .FullScalePower = eeprom.FSSCH, .SpectralCoeff = 1.0, .StatCTRL = New ORION.StatisticsCTRL(), .SelectedGain = 100}
        Dim headOut As Boolean = False
        AddHandler reader.HeadDisconnected, Sub() headOut = True
        Try
            meter.Power = 0.5
            reader.StartReading(True)
            ' 0.2 % tolerance here: 0.5 W passes only between 0.499 and 0.501.
            Assert.True(Until(Function() Near(0.5, reader.Sample, 0.002)), "x100 " & reader.Sample)
            meter.Power = 5
            Assert.True(Until(Function() reader.Overflow))
            ' Switched to automatic range at 5 W, the reader must settle at x10, and at 0.5 W
            ' return to x100.
            reader.SelectedGain = 2
            Assert.True(Until(Function() reader.AutoGain = 10))
            meter.Power = 0.5
            Assert.True(Until(Function() reader.AutoGain = 100))
            ' Power drops to 0 and two seconds pass before energy mode, so the pulse is not
            ' measured on top of standing power.
            meter.Power = 0
            Thread.Sleep(2000)
            reader.MeasureMode = 2
            meter.Pulse(1.0)
            ' 1 % tolerance for the pulse: 0.99 to 1.01 J.
            Assert.True(Until(Function() Near(1.0, reader.Sample, 0.01)), "J " & reader.Sample)
            Dim box = Answer(Lost, "OK")
            meter.HeadIn = False
            Assert.True(Until(Function() headOut))
            Assert.Contains("head", box.Result)
        Finally
            reader.StopReading()
            ORION.FT_Close(handle)
            meter.Stop()
        End Try
    End Sub
End Class
