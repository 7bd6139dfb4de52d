' Finds up to four supported FTDI-based meters, shows each on one of four panels with its probe
' result, and starts a separate window for every panel the user ticks and connects. After the
' window is first shown, Timer1 runs one scan on the UI thread and then starts a polling thread
' that compares the FTDI device count each second and hands panel work back with Invoke.
' SetElectronicPicture opens each meter through the D2XX library, asks for its head name and
' serial, and fills the panel. ConnectBTN_Click gives each ticked meter its own STA thread and
' message loop; those windows report closing, unplugging, head loss and selection through events
' whose handlers run on this form's thread. SerialsPresent, SerialsAvailable, SymedorDevices,
' FTDI_DevicesOld, LpSensorList and the panel serial labels are shared by both threads and the
' handlers, and must change together. An optional update check compares the program version with
' text downloaded from a configured URL.
Imports System.Threading
Imports TheCodeKing.ActiveButtons.Controls
Imports System.Net

''' <summary>
''' Slot numbers 1 to 4 tie the form together: slot n uses LpSensorList(n - 1), the controls whose
''' names carry the number n, and the DeviceNumber n handed to the device window. Handlers raised by
''' device windows carry only a serial and find the slot by comparing it with the text of each
''' numbered serial board label, so that label text is the key from serial to slot.
''' </summary>
Public Class StartForm
    ''' <summary>
    ''' Per-slot record kept in LpSensorList: the FTDI serial of the meter shown on that panel,
    ''' whether ConnectBTN_Click has started a window for it, and a position flag. A slot holding
    ''' Nothing counts as free when the polling thread places a newly inserted meter.
    ''' </summary>
    Public Class LP_Sensor_Class
        Private _serial As String = String.Empty
        Private _isconnected As Boolean = False
        Private _available As Boolean = False

        Sub New()
            MyBase.New()
        End Sub

        Public Property SerialNumber() As String
            Set(ByVal value As String)
                _serial = value
            End Set
            Get
                Return _serial
            End Get
        End Property

        Public Property IsConnected() As Boolean
            Set(ByVal value As Boolean)
                _isconnected = value
            End Set
            Get
                Return _isconnected
            End Get
        End Property

        Public Property PositionAvailable() As Boolean
            Set(ByVal value As Boolean)
                _available = value
            End Set
            Get
                Return _available
            End Get
        End Property
    End Class

    Dim Imenu As IActiveMenu
    Dim AboutButton As ActiveButton
    ''' <summary>
    ''' Device count from the last FT_GetNumberOfDevices call, written by the UI thread during the
    ''' first scan and afterwards by the polling thread on each pass; it counts every FTDI device,
    ''' whether a listed meter or not.
    ''' </summary>
    Dim FTDI_Devices As Integer = 0
    ''' <summary>
    ''' Baseline the polling thread compares FTDI_Devices against. It is set to the full count after
    ''' the first scan, raised by one for each new meter the poller places, and lowered by one in
    ''' Child_Device_Disconnected. Example: two FTDI devices at start give 2; plugging in a meter
    ''' makes the count 3, the insertion branch places it and raises this to 3, and the next pass
    ''' sees no change.
    ''' </summary>
    Dim FTDI_DevicesOld As Integer = 0
    ''' <summary>
    ''' Descriptions of the FTDI devices treated as meters, one for each family StartForm can
    ''' launch. They are searched as text with IndexOf.
    ''' </summary>
    Dim SymedorDevicesArray As String = "Plus2, PCPlug_V3, PCPlug_V2, PC-Plug, PC-Link, Calorimetro"
    ''' <summary>
    ''' Number of recognised meters currently on the panels. The first scan uses it to pick the next
    ''' slot, and it feeds the "Sensors found" text and the four-meter limit. When it is exactly 1,
    ''' the single meter is ticked automatically, the form minimises after connecting, and the form
    ''' closes when that meter's window closes.
    ''' </summary>
    Dim SymedorDevices As Integer = 0
    ''' <summary>
    ''' Holds only the most recently started device-window thread; each connect replaces the
    ''' reference.
    ''' </summary>
    Dim NewFormThread As Thread
    Dim DeviceInsertRemovalthread As Thread
    ''' <summary>
    ''' Tested at the top of each polling pass; clearing it ends the loop after the current pass,
    ''' which can include that pass's one-second sleep.
    ''' </summary>
    Dim DevicecheckingThreadFlag As Boolean = True
    ''' <summary>
    ''' Scratch values for the first scan only; each loop pass overwrites them.
    ''' </summary>
    Dim Generic_FTDI_Description As String
    Dim Generic_FTDI_serialnumber As String
    ''' <summary>
    ''' Serial of every recognised meter currently plugged in, each added once: the poller skips
    ''' serials already here, and Child_Device_Disconnected removes them.
    ''' </summary>
    Dim SerialsPresent As New List(Of String)
    ''' <summary>
    ''' Serials present and not yet handed to a device window. ConnectBTN_Click takes a serial out;
    ''' ChildFormClosed and HeadDisconnected put it back. The poller's removal check compares only
    ''' this list, so a meter whose window is running is not detected as removed there; its window
    ''' reports the loss through Device_Disconnected instead.
    ''' </summary>
    Dim SerialsAvailable As New List(Of String)
    ''' <summary>
    ''' Scratch list for one removal pass: the meter serials still enumerated, cleared after each
    ''' comparison.
    ''' </summary>
    Dim SerialsConnected As New List(Of String)
    ''' <summary>
    ''' Latest log viewer opened from DataVisualizerBTN; each open replaces the reference.
    ''' </summary>
    Dim LoggedDataForm As LoadDataLogForm

    ''' <summary>
    ''' Backs the count that ConnectedDevices compares ticked boxes against. SymedorDevices is
    ''' lowered when a meter is removed; this value is not.
    ''' </summary>
    Private Property LPDevicesFound() As Integer
        Set(ByVal value As Integer)
            _symedordevices = value
        End Set

        Get
            Return _symedordevices
        End Get
    End Property

    ''' <summary>
    ''' Read directly by the ConnectedDevices setter, not through LPDevicesFound.
    ''' </summary>
    Private _symedordevices As Integer = 0

    'Private property che per ogni set della variabile di numero di sensori connessi fa il check per abilitare o meno il bottone di connessione!!!
    Private Property ConnectedDevices() As Integer
        Set(ByVal value As Integer)
            ' Example: with two meters found, ticking one box gives 1 < 2 and enables Connect;
            ' ticking the second gives 2 < 2, which disables it. Only user clicks reach this
            ' setter, through CheckBox1_CheckedChanged. Boxes ticked or cleared in code leave the
            ' count unchanged, and the count is not held at or above zero.
            _connecteddevices = value
            If (_connecteddevices < _symedordevices) Then
                ConnectBTN.Enabled = True
            Else
                ConnectBTN.Enabled = False
            End If
        End Set
        Get
            Return _connecteddevices
        End Get
    End Property

    Private _connecteddevices As Integer = 0

    ''' <summary>
    ''' Holds the last head-watch thread started by HeadDisconnected; a later start replaces the
    ''' reference without stopping the earlier thread.
    ''' </summary>
    Dim CheckForHeadInsertionThread As Thread
    Dim CheckForUpdateThread As Thread
    Dim CheckForUpdateBTNThread As Thread
    Dim SWUpdateForm As SWUpdaterForm
    ''' <summary>
    ''' Both are set by CheckForUpdate: the running product version, and the text read from the
    ''' version URL, which SWUpdateFormShow shows in the updater window.
    ''' </summary>
    Dim ActualVersion As String = String.Empty
    Dim LatestVersion As String = String.Empty
    ''' <summary>
    ''' Raised when the updater window is shown and lowered only by DownloadComplete. While it is
    ''' raised, neither the timer nor the INFOForm button runs another check or opens the updater
    ''' again.
    ''' </summary>
    Dim UpdateThreadInProgressFlag As Boolean = False
    ''' <summary>
    ''' Toggled with Ctrl+6. It is read when a Plus2 window is launched, so it affects only windows
    ''' opened after the toggle.
    ''' </summary>
    Dim Mode64Flag As Boolean = False
    ''' <summary>
    ''' Result of the last PCPlug_V3 probe in SetElectronicPicture: True when the meter answered at
    ''' 38400 baud, False after the 9600 retry. LaunchNewForm reads it to open the port at the same
    ''' rate. It is one field for all slots, so with two such meters it holds the rate of whichever
    ''' was probed last.
    ''' </summary>
    Dim PcPlugV3Baudrate38400 As Boolean = True

    Private Sub StartForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The head lookup tables must be filled before any probe reads them; Load runs before
        ' Shown, which is where Timer1, and so the first scan, is started. TableInit uses
        ' Dictionary.Add, so a second call would throw on the duplicate keys.
        TableInit()

    End Sub

    Private Sub StartForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' VB's And binds more loosely than =, so this reads as Control pressed and key 6. Each
        ' press flips the flag, so a second press restores it.
        If e.Control And e.KeyCode = Keys.D6 Then Mode64Flag = Not Mode64Flag
    End Sub

    Private Sub StartForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        '--->> Creazione del form di aggiornamento e associazione dell'evento di uscita DownloadComplete
        SWUpdateForm = New SWUpdaterForm
        ' Shown is raised once per form, so these handlers are attached once. CheckNowForUpdates
        ' leads to CheckForSWUpdateInfoFormBTN, and DownloadComplete clears the in-progress flag.
        AddHandler INFOForm.CheckNowForUpdates, AddressOf CheckForSWUpdateInfoFormBTN
        AddHandler SWUpdaterForm.DownloadComplete, AddressOf DownloadComplete
        '--->> Attivazione del timer primo utile per le verifiche delle periferiche già collegate
        Timer1.Enabled = True
        ' The update check starts only if the INFOForm box is unchecked at this moment. The tick
        ' handler turns TimerUpdateSW off first, so changing the box later does not start another
        ' run.
        If (INFOForm.DontCheckUpdateCHBX.CheckState = Windows.Forms.CheckState.Unchecked) Then TimerUpdateSW.Enabled = True
    End Sub

    Private Sub AboutButtonClick()
        ' ShowDialog pumps messages while it is open, so the poller's Invoke calls are still
        ' served and device windows keep running on their own threads.
        INFOForm.ShowDialog()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        INFOForm.ShowDialog()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        '--->> All'inizio il timer è sicuramente attivo, viene subito disattivato
        Timer1.Enabled = False
        '--->> Aggiornamento della lista, ed attivazione del thread per il controllo di inserimento/rimozione dei dispositivi
        CheckForAvailableDevices()
        ' The first scan above runs on the UI thread before the poller exists, so FTDI_DevicesOld
        ' already holds the starting count when the poller first compares. A new Thread is a
        ' foreground thread by default, so it keeps the process alive until its loop ends.
        DeviceInsertRemovalthread = New Thread(AddressOf DeviceInsertionRemovalCheck)
        DeviceInsertRemovalthread.Start()
    End Sub

    Private Sub StartForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        '--->> Uscita dal loop dei dispositivi
        DevicecheckingThreadFlag = False
        If Not CheckForUpdateThread Is Nothing Then
            ' Abort is used only while that thread is still running; a thread that was never
            ' created is Nothing and is skipped.
            If CheckForUpdateThread.IsAlive Then CheckForUpdateThread.Abort()
        End If
        If Not DeviceInsertRemovalthread Is Nothing Then
            ' The thread may be waiting in Invoke for this one: serve it while waiting for its end.
            ' Not past 10 s: a close in Child_Device_Disconnected's DoEvents runs inside the very
            ' Invoke the thread waits on, which returns, and the thread ends, only after this.
            Dim deadline As Date = Date.Now.AddSeconds(10)
            Do While DeviceInsertRemovalthread.IsAlive And Date.Now < deadline : Application.DoEvents() : Thread.Sleep(10) : Loop
        End If
    End Sub

    ''' <summary>
    ''' First full scan, run once on the UI thread. Each FTDI index whose description is listed
    ''' fills the next slot in order, so a non-meter device takes no slot: indexes holding Plus2,
    ''' another device and PC-Link fill panels 1 and 2. Each meter's serial goes into both
    ''' SerialsPresent and SerialsAvailable, and its panel is filled by a live probe in
    ''' SetElectronicPicture.
    ''' </summary>
    Private Sub CheckForAvailableDevices()
        '--->> Cerca i device disponibili
        Dim FTDI_Serial As String = String.Empty
        ' Writes the number of FTDI devices into FTDI_Devices. FT_Status keeps only the last
        ' call's status, and the next call overwrites it without a check.
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetNumberOfDevices(FTDI_Devices, vbNullChar, &H80000000)
        FTDI_DevicesOld = FTDI_Devices
        For i As Integer = 0 To FTDI_Devices - 1
            Try
                ' Waits up to 300 tries of 50 ms for a non-blank description, then trims it at the
                ' first null.
                Generic_FTDI_Description = GetFTDIDescription(i)
                ' IndexOf on the list text is a substring search, not an exact match: "Plus2" is
                ' found at 0 and "PCPlug_V3" at 7. A new meter type is recognised only after its
                ' exact description text is added to SymedorDevicesArray.
                If SymedorDevicesArray.IndexOf(Generic_FTDI_Description) <> -1 Then
                    SymedorDevices += 1
                    LPDevicesFound += 1
                    Generic_FTDI_serialnumber = GetFTDISerial(i)
                    ' The limit is checked before the fifth meter would need a fifth slot.
                    If SymedorDevices > 4 Then
                        MessageBox.Show("Too many devices connected. Maximum number of connected devices is 4", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Application.Exit()
                        Exit Sub
                    End If
                    ' The counter was raised above, so the n-th recognised meter lands in
                    ' LpSensorList(n - 1) and panel n; the third one uses LpSensorList(2) and
                    ' panel 3.
                    LpSensorList(SymedorDevices - 1) = New LP_Sensor_Class
                    LpSensorList(SymedorDevices - 1).SerialNumber = Generic_FTDI_serialnumber
                    LpSensorList(SymedorDevices - 1).PositionAvailable = False
                    SerialsPresent.Add(Generic_FTDI_serialnumber)
                    SerialsAvailable.Add(Generic_FTDI_serialnumber)
                    SensorFoundLBL.Text = "Sensors found: " & SymedorDevices
                    '--->> Correzione della visualizzazione
                    SetElectronicPicture(Generic_FTDI_Description, Generic_FTDI_serialnumber, SymedorDevices)
                    ' SetElectronicPicture has just talked to the meter, sleeping a few hundred
                    ' milliseconds; DoEvents lets the window repaint before the next index.
                    Application.DoEvents()
                End If
            Catch ex As Exception
                ' Any exception at this index, including one thrown by GetFTDISerial or by the
                ' probe, shows its text and the loop moves on to the next index. If it happens
                ' while exactly one meter has been counted, the form is also asked to close after
                ' half a second.
                MessageBox.Show(ex.ToString)
                If SymedorDevices = 1 Then
                    Thread.Sleep(500)
                    Me.Close()
                End If
                Exit Try
            End Try
        Next
        ' A lone meter is ticked and Connect is enabled without a user click; with two or more,
        ' the user ticks them.
        If SymedorDevices = 1 Then SetConnect()
    End Sub

    ''' <summary>
    ''' Four slots, index = panel number - 1. Nothing marks a free slot: the first scan fills them
    ''' in order, the poller fills the first free one, and Child_Device_Disconnected frees them
    ''' again.
    ''' </summary>
    Dim LpSensorList(3) As LP_Sensor_Class

    ''' <summary>
    ''' Polling loop on its own thread, with one pass about every second. Each pass re-reads the
    ''' FTDI count and compares it with FTDI_DevicesOld: a higher count rescans every index for new
    ''' meters, and a lower one looks for a listed meter that has gone. Everything that touches
    ''' controls is sent to the UI thread with Invoke, which waits until that work, probes included,
    ''' has finished.
    ''' </summary>
    Private Sub DeviceInsertionRemovalCheck()
        Dim LPDeviceDescription As String
        '--->> Ciclo di ricerca dei device disponibili
        While DevicecheckingThreadFlag
            D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetNumberOfDevices(FTDI_Devices, vbNullChar, &H80000000)
            '--->> Controllo se ci sono nuovi inserimenti
            If FTDI_Devices > FTDI_DevicesOld Then
                ' Every index is rescanned and known meters are skipped by serial further down, so
                ' a meter whose index changed after an insert is still recognised. If the added
                ' device is not a listed meter, the count stays above the baseline and this branch
                ' repeats on each pass.
                For i As Integer = 0 To FTDI_Devices - 1
                    Dim LPDeviceDescriptionBuffer As String = Space(64)
                    Dim check As Integer = 0
                    LPDeviceDescriptionBuffer = Space(64)
                    ' Up to 100 tries of 50 ms, about 5 seconds per index, while the description
                    ' stays blank; GetFTDIDescription allows 300 tries.
                    Do While String.IsNullOrWhiteSpace(LPDeviceDescriptionBuffer)
                        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetDeviceString(i, LPDeviceDescriptionBuffer, &H40000002)
                        check += 1
                        Thread.Sleep(50)
                        If check = 100 Then Exit Do
                    Loop
                    Try
                        ' Cut at the first null, as in GetFTDIDescription; a buffer with no null
                        ' makes Left throw, and the catch below skips this index.
                        LPDeviceDescriptionBuffer = Strings.Left(LPDeviceDescriptionBuffer, InStr(1, LPDeviceDescriptionBuffer, vbNullChar) - 1)
                        '--->> Controllo se il seriale è tra quelli che ci interessano
                        '--->> Se non è presente lo aggiungo alla lista delle seriali che potranno essere utilizzate
                        If SymedorDevicesArray.IndexOf(LPDeviceDescriptionBuffer) <> -1 Then
                            Dim LPDeviceSerialBuffer As String = GetFTDISerial(i)
                            '--->> Se non è già presente nella lista aggiungo il device, alrimenti controllo che non l'abbia perso per strada
                            If SerialsPresent.IndexOf(LPDeviceSerialBuffer) < 0 Then
                                ' Only serials not yet present are new; a meter already shown is
                                ' left alone.
                                SerialsPresent.Add(LPDeviceSerialBuffer)
                                '--->> E' un nuovo strumento, lo devo aggiungere anche alla lista di quelli collegabili
                                SerialsAvailable.Add(LPDeviceSerialBuffer)
                                SymedorDevices += 1
                                LPDevicesFound += 1
                                ' The baseline rises by one only for a placed meter, so after one
                                ' meter is inserted the two counts match again on the next pass.
                                FTDI_DevicesOld += 1
                                '--->> Aggiungo il dispositivo alla prima posizione disponibile sulla cui icona cliccare per connettersi
                                '--->> non metto nella lista perché in attesa di conferma di connessione altrimenti c'è rischio che
                                '--->> connetta sulla sinistra anche la seconda sonda
                                For SensorIndex As Integer = 0 To 3
                                    ' Takes the first free slot, which may come before occupied
                                    ' ones after a removal. With all four slots taken, the loop
                                    ' ends without placing the meter, though its serial has
                                    ' already been counted and added to both lists.
                                    If LpSensorList(SensorIndex) Is Nothing Then
                                        LpSensorList(SensorIndex) = New LP_Sensor_Class
                                        LpSensorList(SensorIndex).SerialNumber = LPDeviceSerialBuffer
                                        LpSensorList(SensorIndex).PositionAvailable = False
                                        ' Invoke is synchronous, so SensorIndex still holds this
                                        ' slot's value when the lambda runs; SensorIndex + 1 is
                                        ' the panel number.
                                        Me.Invoke(Sub() SetLabelText(LPDeviceDescriptionBuffer, LPDeviceSerialBuffer, SensorIndex + 1))
                                        Exit For
                                    End If
                                Next
                            End If
                        End If

                    Catch ex As Exception
                        Exit Try
                    End Try
                Next
            End If
            '--->> Controllo se ci sono state rimozioni
            If FTDI_Devices < FTDI_DevicesOld Then

                ' Only listed meters that are still enumerated are collected; SerialsAvailable
                ' minus these leaves a meter that was available and is now gone.
                For i As Integer = 0 To FTDI_Devices - 1
                    Dim LPDeviceDescriptionBuffer As String = Space(64)
                    Dim check As Integer = 0
                    LPDeviceDescriptionBuffer = Space(64)
                    Do While String.IsNullOrWhiteSpace(LPDeviceDescriptionBuffer)
                        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetDeviceString(i, LPDeviceDescriptionBuffer, &H40000002)
                        check += 1
                        Thread.Sleep(50)
                        If check = 100 Then Exit Do
                    Loop
                    Try
                        LPDeviceDescriptionBuffer = Strings.Left(LPDeviceDescriptionBuffer, InStr(1, LPDeviceDescriptionBuffer, vbNullChar) - 1)
                        '--->> Controllo se il seriale è tra quelli che ci interessano
                        If SymedorDevicesArray.IndexOf(LPDeviceDescriptionBuffer) <> -1 Then
                            Dim LPDeviceSerialBuffer As String = GetFTDISerial(i)
                            SerialsConnected.Add(LPDeviceSerialBuffer)
                        End If
                    Catch ex As Exception
                        Exit Try
                    End Try
                Next
                ' A connected meter is not in SerialsAvailable, so its removal does not show up
                ' here. If the missing device is not a listed meter, the difference is empty and
                ' nothing changes, FTDI_DevicesOld included.
                Dim DifferenceBetweenAvailableAndConnected = SerialsAvailable.Except(SerialsConnected)
                If DifferenceBetweenAvailableAndConnected.Count <> 0 Then
                    ' Only the first missing serial is handled per pass. Child_Device_Disconnected
                    ' lowers FTDI_DevicesOld by one, so with two meters pulled at once the count
                    ' is still below the baseline on the next pass, and the second meter is
                    ' handled then.
                    Me.Invoke(Sub() Child_Device_Disconnected(DifferenceBetweenAvailableAndConnected(0)))
                End If
                SerialsConnected.Clear()
            End If

            Try
                ' While exactly one meter is shown, each pass ticks its box and enables Connect
                ' again on the UI thread.
                If SymedorDevices = 1 Then Me.Invoke(Sub() SetConnect())
                Thread.Sleep(1000)
            Catch ex As Exception
                ' Invoke throws once the form's handle is gone, which leads here.
                Me.Close()
                Exit Try
            End Try
        End While
    End Sub

    Private Sub SetConnect()
        ConnectBTN.Enabled = True
        ' Setting CheckState in code raises no Click, so ConnectedDevices is not raised for this
        ' tick, and Connect is enabled directly without its comparison.
        Connect1CHBX.CheckState = CheckState.Checked
    End Sub

    ''' <summary>
    ''' Lets the polling thread update the found count and fill panel h through a single Invoke.
    ''' </summary>
    Private Sub SetLabelText(ByVal desc As String, ByVal ser As String, ByVal h As Integer)
        SensorFoundLBL.Text = "Sensors found: " & SymedorDevices
        SetElectronicPicture(desc, ser, h)
    End Sub

    ''' <summary>
    ''' Opens the meter by FTDI serial and sets 8 data bits, 1 stop bit, no parity, no flow control
    ''' and timeouts of 500 and 100 ms, then clears both buffers. For each family it sends text
    ''' commands and reads the head name (*HEADN:) and the head serial (*SERNU:). Each reply is read
    ''' by asking the queue size, filling rx with that many spaces and reading into it. The results
    ''' go to HeadName, HeadPN, HeadImage and the labels of the panel that DeviceNumber picks.
    ''' </summary>
    Private Sub SetElectronicPicture(ByVal LPDeviceDescription As String, ByVal LPDeviceSerial As String, ByVal DeviceNumber As Integer)
        Dim LPDeviceHandle As System.Int32 = 0
        Dim SerialNumberReceived As String = String.Empty
        Dim SymeDorDevicesName As String = String.Empty
        '--->> Apro il device con il seriale recuperato per recuperare successivamente i parametri mancanti e far scegliere l'utente
        'Seriale dello strumento dal quale ricavare gli altri parametri
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_OpenBySerialNumber(LPDeviceSerial, 1, LPDeviceHandle)
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetDataCharacteristics(LPDeviceHandle, D2XX_Unit_NET.FT_DATA_BITS_8, D2XX_Unit_NET.FT_STOP_BITS_1, D2XX_Unit_NET.FT_PARITY_NONE)
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetFlowControl(LPDeviceHandle, D2XX_Unit_NET.FT_FLOW_NONE, 0, 0)
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetTimeouts(LPDeviceHandle, 500, 100)
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Purge(LPDeviceHandle, D2XX_Unit_NET.FT_PURGE_RX + D2XX_Unit_NET.FT_PURGE_TX)
        ' Compared as whole strings, so a description that matched the list only as part of a
        ' longer entry reaches no Case. No probe runs then, and the head fields keep the previous
        ' probe's values.
        Select Case LPDeviceDescription
            Case "PCPlug_V3"
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetBaudRate(LPDeviceHandle, 38400)
                PcPlugV3Baudrate38400 = True
                Dim bytesWritten As Integer = 0
                Dim bytesReceived As Integer = 0
                Dim rx As String = Space(9)
                Dim bytesToRead As Integer = 0
                Dim retStringBytes As Integer = 0

                D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, rx, bytesReceived, bytesToRead)
                ' *COMMAND: is sent twice, 100 ms apart, before any reply is read.
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(LPDeviceHandle, "*COMMAND:", 9, bytesWritten)
                Thread.Sleep(100)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(LPDeviceHandle, "*COMMAND:", 9, bytesWritten)
                Thread.Sleep(100)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(LPDeviceHandle, bytesReceived)
                rx = Space(bytesReceived)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, rx, bytesReceived, bytesToRead)

                ' For an Integer, Nothing is 0, so this tests for a zero-byte reply at 38400. The
                ' same commands are then tried at 9600, and the flag records that rate.
                If bytesReceived = Nothing Then
                    '--->> Non è risultato connesso il dispositivo, potrebbe essere smontato un PCPlugV3 a 9600 in realtà
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetBaudRate(LPDeviceHandle, 9600)
                    PcPlugV3Baudrate38400 = False
                    D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, rx, bytesReceived, bytesToRead)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(LPDeviceHandle, "*COMMAND:", 9, bytesWritten)
                    Thread.Sleep(100)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(LPDeviceHandle, bytesReceived)
                    rx = Space(bytesReceived)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, rx, bytesReceived, bytesToRead)
                End If

                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(LPDeviceHandle, "*HEADN:", 7, bytesWritten)
                Thread.Sleep(50)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(LPDeviceHandle, bytesReceived)
                rx = Space(bytesReceived)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, rx, bytesReceived, bytesToRead)
                Thread.Sleep(50)
                ' A reply that starts with '#' carries the 8-character head name from index 2, any
                ' other reply from index 0. A reply that is empty or shorter than the slice makes
                ' Chars or Substring throw; this branch has no Try, so the exception goes back to
                ' the caller's catch.
                If (String.Compare(rx.Chars(0), "#") = 0) Then
                    HeadName = rx.Substring(2, 8)
                Else
                    HeadName = rx.Substring(0, 8)
                End If
                ' GetHeadPartNumber sets HeadPN from HeadName, using the raw name when the table
                ' lacks it, and returns 0 in both cases.
                Dim funto = CInt(GetHeadPartNumber())
                If (funto = -1) Then
                    MessageBox.Show("Device not recognized by ORION", "DEVICE ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(LPDeviceHandle, "*SERNU:", 7, bytesWritten)
                Thread.Sleep(50)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(LPDeviceHandle, bytesReceived)
                rx = Space(bytesReceived)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, rx, bytesReceived, bytesToRead)
                Thread.Sleep(50)
                If (String.Compare(rx.Chars(0), "#") = 0) Then
                    ' The head serial is 6 characters, again starting at index 2 after a '#'.
                    SerialNumberReceived = rx.Substring(2, 6)
                Else
                    SerialNumberReceived = rx.Substring(0, 6)
                End If

                ' Closed here; LaunchNewForm opens the meter again by serial later.
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Close(LPDeviceHandle)
            Case "Plus2", "PCPlug_V2"
                ' Unlike the other two branches, any exception here closes the handle, reports the
                ' meter as not replying and leaves the panel unfilled.
                Try
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetBaudRate(LPDeviceHandle, 38400)
                    Dim bytesWritten As Integer = 0
                    Dim bytesReceived As Integer = 0
                    Dim rx As String = Space(9)
                    Dim bytesToRead As Integer = 0
                    Dim retStringBytes As Integer = 0

                    D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, rx, bytesReceived, bytesToRead)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(LPDeviceHandle, "*COMMAND:", 9, bytesWritten)
                    Thread.Sleep(100)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(LPDeviceHandle, bytesReceived)
                    rx = Space(bytesReceived)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, rx, bytesReceived, bytesToRead)

                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(LPDeviceHandle, "*HEADN:", 7, bytesWritten)
                    Thread.Sleep(50)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(LPDeviceHandle, bytesReceived)
                    rx = Space(bytesReceived)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, rx, bytesReceived, bytesToRead)
                    Thread.Sleep(50)
                    If (String.Compare(rx.Chars(0), "#") = 0) Then
                        HeadName = rx.Substring(2, 8)
                    Else
                        HeadName = rx.Substring(0, 8)
                    End If
                    Dim funto = CInt(GetHeadPartNumber())
                    If (funto = -1) Then
                        MessageBox.Show("Device not recognized by ORION", "DEVICE ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If

                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(LPDeviceHandle, "*SERNU:", 7, bytesWritten)
                    Thread.Sleep(50)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(LPDeviceHandle, bytesReceived)
                    rx = Space(bytesReceived)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, rx, bytesReceived, bytesToRead)
                    Thread.Sleep(50)
                    If (String.Compare(rx.Chars(0), "#") = 0) Then
                        SerialNumberReceived = rx.Substring(2, 6)
                    Else
                        SerialNumberReceived = rx.Substring(0, 6)
                    End If

                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Close(LPDeviceHandle)
                Catch ex As Exception
                    D2XX_Unit_NET.FT_Close(LPDeviceHandle)
                    MessageBox.Show("Device not replying" & Chr(13) & Chr(10) & "Is it turned ON?", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End Try
            ' These families run at 9600 and skip *COMMAND:; their replies are read from index 0
            ' with no '#' check.
            Case "PC-Plug", "PC-Link", "Calorimetro"
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetBaudRate(LPDeviceHandle, 9600)
                Dim bytesWritten As Integer = 0
                Dim bytesReceived As Integer = 0
                Dim rx As String = Space(9)
                Dim bytesToRead As Integer = 0
                D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, rx, bytesReceived, bytesToRead)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(LPDeviceHandle, "*HEADN:", 7, bytesWritten)
                Thread.Sleep(50)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(LPDeviceHandle, bytesReceived)
                rx = Space(bytesReceived)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, rx, bytesReceived, bytesToRead)
                Thread.Sleep(50)
                HeadName = rx.Substring(0, 8)
                Dim funto = CInt(GetHeadPartNumber())
                If (funto = -1) Then
                    MessageBox.Show("Device not recognized by ORION", "DEVICE ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(LPDeviceHandle, "*SERNU:", 7, bytesWritten)
                Thread.Sleep(50)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(LPDeviceHandle, bytesReceived)
                rx = Space(bytesReceived)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, rx, bytesReceived, bytesToRead)
                Thread.Sleep(50)
                SerialNumberReceived = rx.Substring(0, 6)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Close(LPDeviceHandle)
        End Select

        ' Runs after the branch has set HeadName; an Exit Sub above skips it and all the panel
        ' filling below.
        GetHeadImage()

        ' Only 1 to 4 fill a panel. PC-Link uses the PC_Link picture, PC-Plug and Calorimetro
        ' share PC_Plug, and the other families use the resource named by their description, such
        ' as Plus2. The Try covers only the pictures, so the labels, checkbox and panel are still
        ' shown if a picture fails to load.
        Select Case DeviceNumber
            Case 1
                Try
                    If String.Compare(LPDeviceDescription, "PC-Link") = 0 Then  'PC_Link
                        Electronics1Picture.Image = My.Resources.ResourceManager.GetObject("PC_Link")
                    Else
                        If String.Compare(LPDeviceDescription, "PC-Plug") = 0 Then  'PC_Plug
                            Electronics1Picture.Image = My.Resources.ResourceManager.GetObject("PC_Plug")
                        Else
                            If String.Compare(LPDeviceDescription, "Calorimetro") = 0 Then  'PC_Plug
                                Electronics1Picture.Image = My.Resources.ResourceManager.GetObject("PC_Plug")
                            Else
                                Electronics1Picture.Image = My.Resources.ResourceManager.GetObject(LPDeviceDescription)
                            End If

                        End If

                    End If
                    Sensor1Picture.Image = My.Resources.ResourceManager.GetObject(HeadImage)
                Catch ex As Exception
                    Exit Try
                End Try
                Sensor1FamilyLBL.Text = HeadPN
                Sensor1SerialLBL.Text = SerialNumberReceived
                ' The board serial label keeps the FTDI serial that every event handler matches
                ' on, while the sensor serial label shows the serial the head itself reported.
                Serial1Board.Text = LPDeviceSerial
                Description1Board.Text = LPDeviceDescription
                ' The box becomes usable only here, after a probe that got this far.
                Connect1CHBX.Visible = True
                Connect1CHBX.Enabled = True
                Device1Panel.Visible = True
            Case 2
                Try
                    If String.Compare(LPDeviceDescription, "PC-Link") = 0 Then  'PC_Link
                        Electronics2Picture.Image = My.Resources.ResourceManager.GetObject("PC_Link")
                    Else
                        If String.Compare(LPDeviceDescription, "PC-Plug") = 0 Then  'PC_Plug
                            Electronics2Picture.Image = My.Resources.ResourceManager.GetObject("PC_Plug")
                        Else
                            If String.Compare(LPDeviceDescription, "Calorimetro") = 0 Then  'PC_Plug
                                Electronics2Picture.Image = My.Resources.ResourceManager.GetObject("PC_Plug")
                            Else
                                Electronics2Picture.Image = My.Resources.ResourceManager.GetObject(LPDeviceDescription)
                            End If
                        End If
                    End If
                    Sensor2Picture.Image = My.Resources.ResourceManager.GetObject(HeadImage)
                Catch ex As Exception
                    Exit Try
                End Try
                Sensor2FamilyLBL.Text = HeadPN
                Sensor2SerialLBL.Text = SerialNumberReceived
                Description2Board.Text = LPDeviceDescription
                Serial2Board.Text = LPDeviceSerial
                Connect2CHBX.Visible = True
                Connect2CHBX.Enabled = True
                Device2Panel.Visible = True
            Case 3
                Try
                    If String.Compare(LPDeviceDescription, "PC-Link") = 0 Then  'PC_Link
                        Electronics3Picture.Image = My.Resources.ResourceManager.GetObject("PC_Link")
                    Else
                        If String.Compare(LPDeviceDescription, "PC-Plug") = 0 Then  'PC_Plug
                            Electronics3Picture.Image = My.Resources.ResourceManager.GetObject("PC_Plug")
                        Else
                            If String.Compare(LPDeviceDescription, "Calorimetro") = 0 Then  'PC_Plug
                                Electronics3Picture.Image = My.Resources.ResourceManager.GetObject("PC_Plug")
                            Else
                                Electronics3Picture.Image = My.Resources.ResourceManager.GetObject(LPDeviceDescription)
                            End If
                        End If
                    End If
                    Sensor3Picture.Image = My.Resources.ResourceManager.GetObject(HeadImage)
                Catch ex As Exception
                    Exit Try
                End Try
                Sensor3FamilyLBL.Text = HeadPN
                Sensor3SerialLBL.Text = SerialNumberReceived
                Description3Board.Text = LPDeviceDescription
                Serial3Board.Text = LPDeviceSerial
                Connect3CHBX.Visible = True
                Connect3CHBX.Enabled = True
                Device3Panel.Visible = True
            Case 4
                Try
                    If String.Compare(LPDeviceDescription, "PC-Link") = 0 Then  'PC_Link
                        Electronics4Picture.Image = My.Resources.ResourceManager.GetObject("PC_Link")
                    Else
                        If String.Compare(LPDeviceDescription, "PC-Plug") = 0 Then  'PC_Plug
                            Electronics4Picture.Image = My.Resources.ResourceManager.GetObject("PC_Plug")
                        Else
                            If String.Compare(LPDeviceDescription, "Calorimetro") = 0 Then  'PC_Plug
                                Electronics4Picture.Image = My.Resources.ResourceManager.GetObject("PC_Plug")
                            Else
                                Electronics4Picture.Image = My.Resources.ResourceManager.GetObject(LPDeviceDescription)
                            End If
                        End If
                    End If
                    Sensor4Picture.Image = My.Resources.ResourceManager.GetObject(HeadImage)
                Catch ex As Exception
                    Exit Try
                End Try
                Sensor4FamilyLBL.Text = HeadPN
                Sensor4SerialLBL.Text = SerialNumberReceived
                Description4Board.Text = LPDeviceDescription
                Serial4Board.Text = LPDeviceSerial
                Connect4CHBX.Visible = True
                Connect4CHBX.Enabled = True
                Device4Panel.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' For each panel that is ticked and not yet connected (a hidden connected label marks a slot
    ''' with no window), the serial leaves SerialsAvailable, a new STA thread runs LaunchNewForm,
    ''' and the panel is marked connected. If the serial is not in SerialsAvailable, IndexOf gives
    ''' -1, RemoveAt throws, and the catch shows an error and exits the application.
    ''' </summary>
    Private Sub ConnectBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectBTN.Click
        If Connect1CHBX.CheckState = CheckState.Checked And Connected1LBL.Visible = False Then
            Dim serialremove As Integer = SerialsAvailable.IndexOf(Serial1Board.Text)
            Try
                SerialsAvailable.RemoveAt(serialremove)
                ' The lambda reads the panel texts when the new thread starts, not at this line.
                NewFormThread = New Thread(Sub() LaunchNewForm(Description1Board.Text, Serial1Board.Text, 1))
                ' Windows Forms expects an STA thread for the window that Application.Run shows in
                ' LaunchNewForm, and the apartment must be set before Start.
                NewFormThread.ApartmentState = ApartmentState.STA
                NewFormThread.Start()
                Connected1LBL.Visible = True
                LpSensorList(0).IsConnected = True
                Connect1CHBX.Enabled = False
                ' The UI thread sleeps 4 seconds after each window it starts, so connecting four
                ' meters blocks this window for about 16 seconds.
                Thread.Sleep(4000)
            Catch ex As Exception
                MessageBox.Show("Error in connecting with device. Serial number not available", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.Exit()
            End Try
        End If
        If Connect2CHBX.CheckState = CheckState.Checked And Connected2LBL.Visible = False Then
            Dim serialremove As Integer = SerialsAvailable.IndexOf(Serial2Board.Text)
            Try
                SerialsAvailable.RemoveAt(serialremove)
                NewFormThread = New Thread(Sub() LaunchNewForm(Description2Board.Text, Serial2Board.Text, 2))
                NewFormThread.ApartmentState = ApartmentState.STA
                NewFormThread.Start()
                Connected2LBL.Visible = True
                LpSensorList(1).IsConnected = True
                Connect2CHBX.Enabled = False
                Thread.Sleep(4000)
            Catch ex As Exception
                MessageBox.Show("Error in connecting with device. Serial number not available", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.Exit()
            End Try
        End If
        If Connect3CHBX.CheckState = CheckState.Checked And Connected3LBL.Visible = False Then
            Dim serialremove As Integer = SerialsAvailable.IndexOf(Serial3Board.Text)
            Try
                SerialsAvailable.RemoveAt(serialremove)
                NewFormThread = New Thread(Sub() LaunchNewForm(Description3Board.Text, Serial3Board.Text, 3))
                NewFormThread.ApartmentState = ApartmentState.STA
                NewFormThread.Start()
                Connected3LBL.Visible = True
                LpSensorList(2).IsConnected = True
                Connect3CHBX.Enabled = False
                Thread.Sleep(4000)
            Catch ex As Exception
                MessageBox.Show("Error in connecting with device. Serial number not available", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.Exit()
            End Try
        End If
        If Connect4CHBX.CheckState = CheckState.Checked And Connected4LBL.Visible = False Then
            Dim serialremove As Integer = SerialsAvailable.IndexOf(Serial4Board.Text)
            Try
                SerialsAvailable.RemoveAt(serialremove)
                NewFormThread = New Thread(Sub() LaunchNewForm(Description4Board.Text, Serial4Board.Text, 4))
                NewFormThread.ApartmentState = ApartmentState.STA
                NewFormThread.Start()
                Connected4LBL.Visible = True
                LpSensorList(3).IsConnected = True
                Connect4CHBX.Enabled = False
                Thread.Sleep(4000)
            Catch ex As Exception
                MessageBox.Show("Error in connecting with device. Serial number not available", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.Exit()
            End Try
        End If
        ' With a lone meter, this form minimises once that meter's window has been started.
        If SymedorDevices = 1 Then Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' Runs on the device's own thread. Plus2 and PCPlug_V3 meters are queried first to choose
    ''' between window types; the other families map straight to one window. The query handle is
    ''' closed before the chosen window opens the meter itself.
    ''' </summary>
    Private Sub LaunchNewForm(ByVal LPDeviceDescription As String, ByVal LPDeviceSerial As String, ByVal DeviceNumber As Integer)
        Select Case LPDeviceDescription
            Case "Plus2"
                Dim LPDeviceHandle As Int32
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_OpenBySerialNumber(LPDeviceSerial, 1, LPDeviceHandle)
                If D2XX_Unit_NET.FT_Status <> D2XX_Unit_NET.FT_OK Then : MessageBox.Show("Critical Error in communication with sensor. GALILEO will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error) : Me.Close()
                End If
                SetCom38400(LPDeviceHandle)
                Dim BytesSent As Integer = 0
                Dim AvailableBytes As Integer = 0
                Dim LPReceivedBuff As String = Space(9)
                Dim BytesRead As Integer = 0
                D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, LPReceivedBuff, AvailableBytes, BytesRead)

                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(LPDeviceHandle, "*COMMAND:", 9, BytesSent)
                Thread.Sleep(50)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(LPDeviceHandle, AvailableBytes)
                LPReceivedBuff = Space(AvailableBytes)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, LPReceivedBuff, AvailableBytes, BytesRead)
                Thread.Sleep(50)
                ' Characters 2 and 3 of the reply to *KEFUN: are read as the firmware number, so
                ' "07" there gives 7; non-digits make Convert throw.
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(LPDeviceHandle, "*KEFUN:", 7, BytesSent)
                Thread.Sleep(50)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(LPDeviceHandle, AvailableBytes)
                LPReceivedBuff = Space(AvailableBytes)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, LPReceivedBuff, AvailableBytes, BytesRead)
                Thread.Sleep(50)

                Dim firmwareversion As Integer = Convert.ToInt16(LPReceivedBuff.Substring(2, 2))

                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(LPDeviceHandle, "*EPROM:", 7, BytesSent)
                Thread.Sleep(50)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(LPDeviceHandle, AvailableBytes)
                LPReceivedBuff = Space(AvailableBytes)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, LPReceivedBuff, AvailableBytes, BytesRead)
                Thread.Sleep(50)
                D2XX_Unit_NET.FT_Close(LPDeviceHandle)

                ' Characters 3 and 4 of the *EPROM: reply give the hardware value tested below.
                Dim hardwareversion As Integer = Convert.ToInt16(LPReceivedBuff.Substring(3, 2))

                ' Firmware 0 to 4 opens the old window. Firmware 5 to 8 opens one only when the
                ' hardware value is 66. Firmware 9 always opens one. Any other value opens
                ' nothing, and the thread then ends.
                Select Case firmwareversion
                    Case 0, 1, 2, 3, 4
                        LaunchPlus2OLDForm(LPDeviceSerial, DeviceNumber)
                    Case 5, 6, 7, 8
                        If hardwareversion = 56 Then '38H
                            Exit Sub
                        ElseIf hardwareversion = 66 Then
                            If Not Mode64Flag Then LaunchPlus2Form(LPDeviceSerial, DeviceNumber) Else LaunchPlus2_64_Form(LPDeviceSerial, DeviceNumber)
                        End If
                    Case 9
                        If Not Mode64Flag Then LaunchPlus2Form(LPDeviceSerial, DeviceNumber) Else LaunchPlus2_64_Form(LPDeviceSerial, DeviceNumber)
                End Select
            Case "PCPlug_V2"
                LaunchPcPlugV2(LPDeviceSerial, DeviceNumber)
            Case "PCPlug_V3"
                Dim LPDeviceHandle As Int32
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_OpenBySerialNumber(LPDeviceSerial, 1, LPDeviceHandle)
                If D2XX_Unit_NET.FT_Status <> D2XX_Unit_NET.FT_OK Then : MessageBox.Show("Critical Error in communication with sensor. GALILEO will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error) : Me.Close()
                End If
                ' Opened at the rate the earlier probe found.
                If PcPlugV3Baudrate38400 Then
                    SetCom38400(LPDeviceHandle)
                Else
                    SetCom9600(LPDeviceHandle)
                End If
                Dim BytesSent As Integer = 0
                Dim AvailableBytes As Integer = 0
                Dim LPReceivedBuff As String = Space(9)
                Dim BytesRead As Integer = 0
                D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, LPReceivedBuff, AvailableBytes, BytesRead)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(LPDeviceHandle, "*COMMAND:", 9, BytesSent)
                Thread.Sleep(50)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(LPDeviceHandle, AvailableBytes)
                LPReceivedBuff = Space(AvailableBytes)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, LPReceivedBuff, AvailableBytes, BytesRead)
                Thread.Sleep(50)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(LPDeviceHandle, "*KEFUN:", 7, BytesSent)
                Thread.Sleep(50)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(LPDeviceHandle, AvailableBytes)
                LPReceivedBuff = Space(AvailableBytes)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(LPDeviceHandle, LPReceivedBuff, AvailableBytes, BytesRead)
                Thread.Sleep(50)
                D2XX_Unit_NET.FT_Close(LPDeviceHandle)
                ' A reply starting with '#' gives two digits from index 2; otherwise only its
                ' first character is taken. Example: a first character of 5 gives 5 and opens
                ' PcPlugV3Form, and 3 opens PcPlugForm. A two-digit 12 matches neither case, so no
                ' window opens and the thread ends.
                Dim lettura As Integer = 0
                If String.Compare(LPReceivedBuff.Chars(0), "#") = 0 Then
                    lettura = Convert.ToInt16(LPReceivedBuff.Substring(2, 2))
                Else
                    lettura = Convert.ToInt16(LPReceivedBuff.Substring(0, 1))
                End If
                Select Case lettura
                    Case 0, 1, 2, 3, 4
                        LaunchPcPlugV1(LPDeviceSerial, DeviceNumber)
                    Case 5, 6, 7, 8, 9
                        LaunchPcPlugV3(LPDeviceSerial, DeviceNumber)
                End Select
            Case "PC-Plug"
                LaunchPcPlugV1(LPDeviceSerial, DeviceNumber)
            Case "PC-Link"
                LaunchPcLink(LPDeviceSerial, DeviceNumber)
            Case "Calorimetro"
                LaunchCalorimetro(LPDeviceSerial, DeviceNumber)
        End Select
    End Sub

    ''' <summary>
    ''' Each launcher builds one device window, gives it the FTDI serial and panel number,
    ''' subscribes this form's handlers, and runs the window's message loop on the current thread.
    ''' Application.Run returns only when the window closes, and the device thread then ends. The
    ''' events are raised on the device thread, and the handlers pass the work to this form's
    ''' thread.
    ''' </summary>
    Private Sub LaunchPlus2Form(ByVal LPDeviceSerial As String, ByVal DeviceNumber As Integer)
        Dim NewPlus2Form As New Plus2FORM
        NewPlus2Form.DeviceSerial = LPDeviceSerial
        NewPlus2Form.DeviceNumber = DeviceNumber
        AddHandler NewPlus2Form.MeClosed, AddressOf ChildFormClosed
        AddHandler NewPlus2Form.Device_Disconnected, AddressOf Child_Device_Disconnected
        AddHandler NewPlus2Form.HighligthInStart, AddressOf HighlightDevice
        AddHandler NewPlus2Form.Head_Disconnected, AddressOf HeadDisconnected
        Application.Run(NewPlus2Form)
    End Sub

    ''' <summary>
    ''' Same wiring as LaunchPlus2Form, for the window chosen when Mode64Flag is set.
    ''' </summary>
    Private Sub LaunchPlus2_64_Form(ByVal LPDeviceSerial As String, ByVal DeviceNumber As Integer)
        Dim NewPlus2Form As New PLUS2_64_Form
        NewPlus2Form.DeviceSerial = LPDeviceSerial
        NewPlus2Form.DeviceNumber = DeviceNumber
        AddHandler NewPlus2Form.MeClosed, AddressOf ChildFormClosed
        AddHandler NewPlus2Form.Device_Disconnected, AddressOf Child_Device_Disconnected
        AddHandler NewPlus2Form.HighligthInStart, AddressOf HighlightDevice
        AddHandler NewPlus2Form.Head_Disconnected, AddressOf HeadDisconnected
        Application.Run(NewPlus2Form)
    End Sub

    ''' <summary>
    ''' Same wiring again, for Plus2 firmware 0 to 4.
    ''' </summary>
    Private Sub LaunchPlus2OLDForm(ByVal LPDeviceSerial As String, ByVal DeviceNumber As Integer)
        Dim NewPlus2Form As New Plus2FORMOLD
        NewPlus2Form.DeviceSerial = LPDeviceSerial
        NewPlus2Form.DeviceNumber = DeviceNumber
        AddHandler NewPlus2Form.MeClosed, AddressOf ChildFormClosed
        AddHandler NewPlus2Form.Device_Disconnected, AddressOf Child_Device_Disconnected
        AddHandler NewPlus2Form.HighligthInStart, AddressOf HighlightDevice
        AddHandler NewPlus2Form.Head_Disconnected, AddressOf HeadDisconnected
        Application.Run(NewPlus2Form)
    End Sub

    ''' <summary>
    ''' No Head_Disconnected handler is attached to this window, nor to the PC-Link and Calorimetro
    ''' windows below.
    ''' </summary>
    Private Sub LaunchPcPlugV1(ByVal LPDeviceSerial As String, ByVal DeviceNumber As Integer)
        Dim NewPCPlug As New PcPlugForm
        NewPCPlug.DeviceSerial = LPDeviceSerial
        NewPCPlug.DeviceNumber = DeviceNumber
        AddHandler NewPCPlug.MeClosed, AddressOf ChildFormClosed
        AddHandler NewPCPlug.HighligthInStart, AddressOf HighlightDevice
        AddHandler NewPCPlug.Device_Disconnected, AddressOf Child_Device_Disconnected
        Application.Run(NewPCPlug)
    End Sub

    ''' <summary>
    ''' Wired like the Plus2 windows, Head_Disconnected included.
    ''' </summary>
    Private Sub LaunchPcPlugV2(ByVal LPDeviceSerial As String, ByVal DeviceNumber As Integer)
        Dim NewPCPlug As New PcPlugV2Form
        NewPCPlug.DeviceSerial = LPDeviceSerial
        NewPCPlug.DeviceNumber = DeviceNumber
        AddHandler NewPCPlug.MeClosed, AddressOf ChildFormClosed
        AddHandler NewPCPlug.HighligthInStart, AddressOf HighlightDevice
        AddHandler NewPCPlug.Device_Disconnected, AddressOf Child_Device_Disconnected
        AddHandler NewPCPlug.Head_Disconnected, AddressOf HeadDisconnected
        Application.Run(NewPCPlug)
    End Sub

    ''' <summary>
    ''' Wired like the Plus2 windows, Head_Disconnected included.
    ''' </summary>
    Private Sub LaunchPcPlugV3(ByVal LPDeviceSerial As String, ByVal DeviceNumber As Integer)
        Dim NewPCPlug As New PcPlugV3Form
        NewPCPlug.DeviceSerial = LPDeviceSerial
        NewPCPlug.DeviceNumber = DeviceNumber
        AddHandler NewPCPlug.MeClosed, AddressOf ChildFormClosed
        AddHandler NewPCPlug.HighligthInStart, AddressOf HighlightDevice
        AddHandler NewPCPlug.Device_Disconnected, AddressOf Child_Device_Disconnected
        AddHandler NewPCPlug.Head_Disconnected, AddressOf HeadDisconnected
        Application.Run(NewPCPlug)
    End Sub

    Private Sub LaunchPcLink(ByVal LPDeviceSerial As String, ByVal DeviceNumber As Integer)
        Dim NewPcLink As New PcLinkFORM
        NewPcLink.DeviceSerial = LPDeviceSerial
        NewPcLink.DeviceNumber = DeviceNumber
        AddHandler NewPcLink.MeClosed, AddressOf ChildFormClosed
        AddHandler NewPcLink.Device_Disconnected, AddressOf Child_Device_Disconnected
        AddHandler NewPcLink.HighligthInStart, AddressOf HighlightDevice
        Application.Run(NewPcLink)
    End Sub

    Private Sub LaunchCalorimetro(ByVal LPDeviceSerial As String, ByVal DeviceNumber As Integer)
        Dim NewCalorimetro As New CalorimetroForm
        NewCalorimetro.DeviceSerial = LPDeviceSerial
        NewCalorimetro.DeviceNumber = DeviceNumber
        AddHandler NewCalorimetro.MeClosed, AddressOf ChildFormClosed
        AddHandler NewCalorimetro.Device_Disconnected, AddressOf Child_Device_Disconnected
        AddHandler NewCalorimetro.HighligthInStart, AddressOf HighlightDevice
        Application.Run(NewCalorimetro)
    End Sub

    '--->> Questo porta la scritta no head ed abbassa il flag di connected
    Private Sub HeadDisconnected(LPSerialBoard As String)
        ' Raised from a device window's thread: handled on this form's own.
        If InvokeRequired Then Invoke(Sub() HeadDisconnected(LPSerialBoard)) : Exit Sub
        ' Each of the four serial labels is checked on its own. The matching panel shows NO HEAD,
        ' loses its tick and connected marker, and a thread starts watching for the head to
        ' return. The tick is cleared in code, so ConnectedDevices is not lowered.
        If String.Compare(LPSerialBoard, Serial1Board.Text) = 0 Then
            RectangleShape1.Visible = False
            Device1Panel.BackColor = Color.Transparent
            Sensor1FamilyLBL.Text = "NO HEAD"
            Sensor1SerialLBL.Text = "NO HEAD"
            Connect1CHBX.CheckState = Windows.Forms.CheckState.Unchecked
            Connect1CHBX.Visible = False
            Connected1LBL.Visible = False
            Sensor1Picture.Image = Nothing
            Application.DoEvents()
            '--->> Il sensore è nuovamente tra quelli disponibili ad una nuova connessione, aggiornamento dell'elenco
            '--->> è stato rimosso dalla connessione iniziale quindi non è possibile che sia presente
            SerialsAvailable.Add(LPSerialBoard)
            ' The thread reads the panel's description and serial when it starts. Only Plus2 is
            ' watched; other families return at once and keep showing NO HEAD.
            CheckForHeadInsertionThread = New Thread(Sub() CheckForHeadInsertion(Description1Board.Text, Serial1Board.Text, 1))
            CheckForHeadInsertionThread.Start()
        End If
        If String.Compare(LPSerialBoard, Serial2Board.Text) = 0 Then
            RectangleShape2.Visible = False
            Device2Panel.BackColor = Color.Transparent
            Sensor2FamilyLBL.Text = "NO HEAD"
            Sensor2SerialLBL.Text = "NO HEAD"
            Connect2CHBX.CheckState = Windows.Forms.CheckState.Unchecked
            Connect2CHBX.Visible = False
            Connected2LBL.Visible = False
            Sensor2Picture.Image = Nothing
            Application.DoEvents()
            '--->> Il sensore è nuovamente tra quelli disponibili ad una nuova connessione, aggiornamento dell'elenco
            '--->> è stato rimosso dalla connessione iniziale quindi non è possibile che sia presente
            SerialsAvailable.Add(LPSerialBoard)
            CheckForHeadInsertionThread = New Thread(Sub() CheckForHeadInsertion(Description2Board.Text, Serial2Board.Text, 2))
            CheckForHeadInsertionThread.Start()
        End If
        If String.Compare(LPSerialBoard, Serial3Board.Text) = 0 Then
            RectangleShape3.Visible = False
            Device3Panel.BackColor = Color.Transparent
            Sensor3FamilyLBL.Text = "NO HEAD"
            Sensor3SerialLBL.Text = "NO HEAD"
            Connect3CHBX.CheckState = Windows.Forms.CheckState.Unchecked
            Connect3CHBX.Visible = False
            Connected3LBL.Visible = False
            Sensor3Picture.Image = Nothing
            Application.DoEvents()
            '--->> Il sensore è nuovamente tra quelli disponibili ad una nuova connessione, aggiornamento dell'elenco
            '--->> è stato rimosso dalla connessione iniziale quindi non è possibile che sia presente
            SerialsAvailable.Add(LPSerialBoard)
            CheckForHeadInsertionThread = New Thread(Sub() CheckForHeadInsertion(Description3Board.Text, Serial3Board.Text, 3))
            CheckForHeadInsertionThread.Start()
        End If
        If String.Compare(LPSerialBoard, Serial4Board.Text) = 0 Then
            RectangleShape4.Visible = False
            Device4Panel.BackColor = Color.Transparent
            Sensor4FamilyLBL.Text = "NO HEAD"
            Sensor4SerialLBL.Text = "NO HEAD"
            Connect4CHBX.CheckState = Windows.Forms.CheckState.Unchecked
            Connect4CHBX.Visible = False
            Connected4LBL.Visible = False
            Sensor4Picture.Image = Nothing
            Application.DoEvents()
            '--->> Il sensore è nuovamente tra quelli disponibili ad una nuova connessione, aggiornamento dell'elenco
            '--->> è stato rimosso dalla connessione iniziale quindi non è possibile che sia presente
            SerialsAvailable.Add(LPSerialBoard)
            CheckForHeadInsertionThread = New Thread(Sub() CheckForHeadInsertion(Description4Board.Text, Serial4Board.Text, 4))
            CheckForHeadInsertionThread.Start()
        End If
    End Sub
    '--->> attendo inserimento Head spontaneo controllando se lo strumento risponde alle richieste o se non è più connesso
    Private Sub CheckForHeadInsertion(DescriptionBoard As String, SerialBoard As String, devicenumber As Integer)
        ' Opens the Plus2 at 38400 baud, sends *COMMAND: and drains two replies, then polls
        ' *STATUS: about every 600 ms while bit 0 of the status word stays clear. Once the bit is
        ' set, it closes the handle and probes the meter again through SetElectronicPicture.
        Select Case DescriptionBoard
            Case "Plus2"
                Dim comhandle As Int32
                Dim HeadCheck As Boolean = True
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_OpenBySerialNumber(SerialBoard, 1, comhandle)
                If D2XX_Unit_NET.FT_Status <> D2XX_Unit_NET.FT_OK Then : MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error) : Me.Close()
                End If
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetBaudRate(comhandle, 38400)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetDataCharacteristics(comhandle, D2XX_Unit_NET.FT_DATA_BITS_8, D2XX_Unit_NET.FT_STOP_BITS_1, D2XX_Unit_NET.FT_PARITY_NONE)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetFlowControl(comhandle, D2XX_Unit_NET.FT_FLOW_NONE, 0, 0)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetTimeouts(comhandle, 500, 100)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Purge(comhandle, D2XX_Unit_NET.FT_PURGE_RX + D2XX_Unit_NET.FT_PURGE_TX)
                If D2XX_Unit_NET.FT_Status <> D2XX_Unit_NET.FT_OK Then : MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error) : Me.Close()

                End If
                Dim bytesWritten As Integer = 0
                Dim bytesReceived As Integer = 0
                Dim rx As String = String.Empty
                Dim bytesToRead As Integer = 0
                D2XX_Unit_NET.FT_Read_String(comhandle, rx, bytesReceived, bytesToRead)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(comhandle, "*COMMAND:", 9, bytesWritten)
                Thread.Sleep(50)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(comhandle, bytesReceived)
                rx = Space(bytesReceived)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(comhandle, rx, bytesReceived, bytesToRead)
                Thread.Sleep(50)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(comhandle, bytesReceived)
                rx = Space(bytesReceived)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(comhandle, rx, bytesReceived, bytesToRead)
                Thread.Sleep(50)
                While HeadCheck
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(comhandle, "*STATUS:", 8, bytesWritten)
                    Thread.Sleep(50)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(comhandle, bytesReceived)
                    rx = Space(bytesReceived)
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(comhandle, rx, bytesReceived, bytesToRead)
                    ' A blank reply is treated as a lost meter.
                    If String.IsNullOrWhiteSpace(rx) Then
                        MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error) : Me.Close()
                    End If
                    Thread.Sleep(50)
                    ' Characters 2 to 6 of the reply are the decimal status word. Example: 5 pads
                    ' to 0000000000000101, whose last character, bit 0, is '1' and ends the wait;
                    ' 4 ends in '0', so polling goes on. Convert.ToInt16 accepts only -32768 to
                    ' 32767, and the UInt16 takes no negatives, so any other text throws.
                    Dim Statusword As UInt16 = Convert.ToInt16(rx.Substring(2, 5))
                    Dim binary As String
                    binary = Convert.ToString(Statusword, 2).PadLeft(16, "0"c)
                    If binary(15) = "1" Then
                        HeadCheck = False
                    End If
                    Thread.Sleep(500)
                End While

                D2XX_Unit_NET.FT_Close(comhandle)
                ' The panel is redrawn from a fresh probe, which reads the head name and serial
                ' again, on the UI thread, as it touches controls.
                Me.Invoke(Sub() SetElectronicPicture(DescriptionBoard, SerialBoard, devicenumber))
            ' Other families are not watched.
            Case Else
                Exit Sub

        End Select

    End Sub


    '--->> Evidenzia il device selezionato con un bordo (provvisorio)
    Private Sub HighlightDevice(SensorSerial As String)
        ' Invoke runs the highlight on the UI thread and waits for it; when called on that thread
        ' already, it runs directly.
        Me.Invoke(Sub() HighlightSelectedDevice(SensorSerial))
    End Sub


    Private Sub HighlightSelectedDevice(SensorSerial As String)
        ' Only the matching panel is outlined and tinted, and the rest are cleared; a serial that
        ' is on no panel changes nothing.
        If String.Compare(SensorSerial, Serial1Board.Text) = 0 Then
            RectangleShape1.Visible = True
            RectangleShape2.Visible = False
            RectangleShape3.Visible = False
            RectangleShape4.Visible = False
            Device1Panel.BackColor = Drawing.Color.LightSteelBlue
            Device2Panel.BackColor = Drawing.Color.Transparent
            Device3Panel.BackColor = Drawing.Color.Transparent
            Device4Panel.BackColor = Drawing.Color.Transparent
            Application.DoEvents()
        End If
        If String.Compare(SensorSerial, Serial2Board.Text) = 0 Then
            RectangleShape1.Visible = False
            RectangleShape2.Visible = True
            RectangleShape3.Visible = False
            RectangleShape4.Visible = False
            Device1Panel.BackColor = Drawing.Color.Transparent
            Device2Panel.BackColor = Drawing.Color.LightSteelBlue
            Device3Panel.BackColor = Drawing.Color.Transparent
            Device4Panel.BackColor = Drawing.Color.Transparent
            Application.DoEvents()
        End If
        If String.Compare(SensorSerial, Serial3Board.Text) = 0 Then
            RectangleShape1.Visible = False
            RectangleShape2.Visible = False
            RectangleShape3.Visible = True
            RectangleShape4.Visible = False
            Device1Panel.BackColor = Drawing.Color.Transparent
            Device2Panel.BackColor = Drawing.Color.Transparent
            Device3Panel.BackColor = Drawing.Color.LightSteelBlue
            Device4Panel.BackColor = Drawing.Color.Transparent
            Application.DoEvents()
        End If
        If String.Compare(SensorSerial, Serial4Board.Text) = 0 Then
            RectangleShape1.Visible = False
            RectangleShape2.Visible = False
            RectangleShape3.Visible = False
            RectangleShape4.Visible = True
            Device1Panel.BackColor = Drawing.Color.Transparent
            Device2Panel.BackColor = Drawing.Color.Transparent
            Device3Panel.BackColor = Drawing.Color.Transparent
            Device4Panel.BackColor = Drawing.Color.LightSteelBlue
            Application.DoEvents()
        End If
    End Sub

    '--->> Quando uno strumento viene chiuso il suo parallelo viene resettato su connesso e riportato nella lista di quelli disponibili
    Private Sub ChildFormClosed(ByVal SensorSerial As String)
        ' Raised from a device window's thread: handled on this form's own.
        If InvokeRequired Then Invoke(Sub() ChildFormClosed(SensorSerial)) : Exit Sub
        ' Runs when a device window closes. The matching panel's box is unticked and enabled
        ' again, its connected marker is hidden, and the serial goes back into SerialsAvailable so
        ' it can be connected again.
        If String.Compare(SensorSerial, Serial1Board.Text) = 0 Then
            Connect1CHBX.CheckState = Windows.Forms.CheckState.Unchecked
            Connect1CHBX.Enabled = True
            Connected1LBL.Visible = False
            SerialsAvailable.Add(Serial1Board.Text)
        End If
        If String.Compare(SensorSerial, Serial2Board.Text) = 0 Then
            Connect2CHBX.CheckState = Windows.Forms.CheckState.Unchecked
            Connect2CHBX.Enabled = True
            Connected2LBL.Visible = False
            SerialsAvailable.Add(Serial2Board.Text)
        End If
        If String.Compare(SensorSerial, Serial3Board.Text) = 0 Then
            Connect3CHBX.CheckState = Windows.Forms.CheckState.Unchecked
            Connect3CHBX.Enabled = True
            Connected3LBL.Visible = False
            SerialsAvailable.Add(Serial3Board.Text)
        End If
        If String.Compare(SensorSerial, Serial4Board.Text) = 0 Then
            Connect4CHBX.CheckState = Windows.Forms.CheckState.Unchecked
            Connect4CHBX.Enabled = True
            Connected4LBL.Visible = False
            SerialsAvailable.Add(Serial4Board.Text)
        End If
        If SymedorDevices = 1 Then
            '--->> Correzione del 16/05/2014 Modifica dell'utente, quando viene richiesta la chiusura del device, in ogni caso ci esce
            Me.Close()
        End If

        ' Outlines and tints are cleared only once all four boxes are unticked; while any box
        ' stays ticked they are left as they are, including on the panel just closed.
        If Connect1CHBX.CheckState = Windows.Forms.CheckState.Unchecked And Connect2CHBX.CheckState = Windows.Forms.CheckState.Unchecked And Connect3CHBX.CheckState = Windows.Forms.CheckState.Unchecked And Connect4CHBX.CheckState = Windows.Forms.CheckState.Unchecked Then
            RectangleShape1.Visible = False
            RectangleShape2.Visible = False
            RectangleShape3.Visible = False
            RectangleShape4.Visible = False
            Device1Panel.BackColor = Drawing.Color.Transparent
            Device2Panel.BackColor = Drawing.Color.Transparent
            Device3Panel.BackColor = Drawing.Color.Transparent
            Device4Panel.BackColor = Drawing.Color.Transparent
        End If
    End Sub

    '--->> Coi Plug non si dovrebbe mai entrare visto che l'utente non ha possibilità  di spegnerli, ma solo di disconnetterli
    Private Sub Child_Device_Disconnected(ByVal SensorSerial As String)
        ' Raised from a device window's thread: handled on this form's own.
        If InvokeRequired Then Invoke(Sub() Child_Device_Disconnected(SensorSerial)) : Exit Sub
        ' SerialsPresent must hold the serial; otherwise IndexOf gives -1 and RemoveAt throws. The
        ' panel whose serial label matches is blanked and hidden, and its slot is freed so the
        ' poller can put the next meter there.
        Dim serialremove As Integer = SerialsPresent.IndexOf(SensorSerial)
        SerialsPresent.RemoveAt(serialremove)
        ' The serial is absent when the meter's window had been started, because connecting
        ' removed it.
        If SerialsAvailable.Count <> 0 Then
            Dim serialremove2 As Integer = SerialsAvailable.IndexOf(SensorSerial)
            If serialremove2 >= 0 Then SerialsAvailable.RemoveAt(serialremove2)
        End If
        If String.Compare(SensorSerial, Serial1Board.Text) = 0 Then
            Description1Board.Text = "-------------"
            Serial1Board.Text = "-------------"
            '--->> Modifica 15/05/2014 reset del pannello del sensore precedentemente utilizzato
            Sensor1FamilyLBL.Text = "-------------"
            Sensor1SerialLBL.Text = "-------------"
            Connected1LBL.Visible = False
            Connect1CHBX.CheckState = Windows.Forms.CheckState.Unchecked
            Connect1CHBX.Enabled = True
            Electronics1Picture.Image = Nothing
            Sensor1Picture.Image = Nothing
            Device1Panel.Visible = False
            LpSensorList(0) = Nothing
        End If
        If String.Compare(SensorSerial, Serial2Board.Text) = 0 Then
            Description2Board.Text = "-------------"
            Serial2Board.Text = "-------------"
            '--->> Modifica 15/05/2014 reset del pannello del sensore precedentemente utilizzato
            Sensor2FamilyLBL.Text = "-------------"
            Sensor2SerialLBL.Text = "-------------"
            Connected2LBL.Visible = False
            Connect2CHBX.CheckState = Windows.Forms.CheckState.Unchecked
            Connect2CHBX.Enabled = True
            Electronics2Picture.Image = Nothing
            Sensor2Picture.Image = Nothing
            Device2Panel.Visible = False
            LpSensorList(1) = Nothing
        End If
        If String.Compare(SensorSerial, Serial3Board.Text) = 0 Then
            Description3Board.Text = "-------------"
            Serial3Board.Text = "-------------"
            '--->> Modifica 15/05/2014 reset del pannello del sensore precedentemente utilizzato
            Sensor3FamilyLBL.Text = "-------------"
            Sensor3SerialLBL.Text = "-------------"
            Connected3LBL.Visible = False
            Connect3CHBX.CheckState = Windows.Forms.CheckState.Unchecked
            Connect3CHBX.Enabled = True
            Electronics3Picture.Image = Nothing
            Sensor3Picture.Image = Nothing
            Device3Panel.Visible = False
            LpSensorList(2) = Nothing
        End If
        If String.Compare(SensorSerial, Serial4Board.Text) = 0 Then
            Description4Board.Text = "-------------"
            Serial4Board.Text = "-------------"
            '--->> Modifica 15/05/2014 reset del pannello del sensore precedentemente utilizzato
            Sensor4FamilyLBL.Text = "-------------"
            Sensor4SerialLBL.Text = "-------------"
            Connected4LBL.Visible = False
            Connect4CHBX.CheckState = Windows.Forms.CheckState.Unchecked
            Connect4CHBX.Enabled = True
            Electronics4Picture.Image = Nothing
            Sensor4Picture.Image = Nothing
            Device4Panel.Visible = False
            LpSensorList(3) = Nothing
        End If

        ' Both counts drop by one, so the poller's baseline follows the unplugged meter. Example:
        ' three FTDI devices and a baseline of 3; unplugging a meter gives a count of 2, after
        ' this call the baseline is 2, and the next pass sees no change.
        SymedorDevices -= 1

        FTDI_DevicesOld -= 1
        ' With no meter left, Connect is disabled and the window comes to the front.
        If SymedorDevices = 0 Then
            ConnectBTN.Enabled = False
            '--->> Visualizzazione della scritta no devices
            SensorFoundLBL.Text = "Checking for available sensors..."
            '--->> Aggiunta 09/03/2015 portare in primo piano all'uscita dell'ultimo sensore
            Me.BringToFront()
            Application.DoEvents()
        Else
            SensorFoundLBL.Text = "Sensors found: " & SymedorDevices
            Application.DoEvents()
        End If
    End Sub

    Private Sub TimerUpdateSW_Tick(sender As System.Object, e As System.EventArgs) Handles TimerUpdateSW.Tick
        ' One-shot: the timer is turned off first and is not restarted here. The download in
        ' CheckForUpdate runs on the UI thread and blocks it until the download ends or fails.
        TimerUpdateSW.Enabled = False
        Dim UpdateAvailableFlag As Boolean = CheckForUpdate()
        If UpdateAvailableFlag And Not UpdateThreadInProgressFlag Then
            UpdateThreadInProgressFlag = True
            ' Already on the UI thread, so Invoke runs SWUpdateFormShow directly.
            Me.Invoke(Sub() SWUpdateFormShow())
        End If
    End Sub

    Private Sub CheckForSWUpdateInfoFormBTN()
        ' Skipped entirely while an update is already in progress.
        If Not UpdateThreadInProgressFlag Then
            '--->> In questo caso il bottone viene abilitato nella InfoForm
            INFOForm.CheckNowUpdatesBTN.Visible = False
            INFOForm.Label2.Visible = True
            ' DoEvents paints the hidden button and the shown Label2 before the blocking check.
            Application.DoEvents()

            Dim UpdateAvailableFlag As Boolean = CheckForUpdate()
            If UpdateAvailableFlag Then
                UpdateThreadInProgressFlag = True
                Me.Invoke(Sub() SWUpdateFormShow())
                INFOForm.CheckNowUpdatesBTN.Visible = True
                INFOForm.Label2.Visible = False
                Application.DoEvents()
            Else
                INFOForm.CheckNowUpdatesBTN.Visible = True
                INFOForm.Label2.Visible = False
                Application.DoEvents()
                ' Also shown when the version file could not be read, because CheckForUpdate
                ' returns False in that case too.
                MessageBox.Show("The current version is the most recent version. No updates available", "UPDATES INFORMATION", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    Private Sub SWUpdateFormShow()
        '--->> Passo i valori al form ed avvio il download
        SWUpdaterForm.ActualVersionLBL.Text = Me.ProductVersion
        SWUpdaterForm.Label3.Text = LatestVersion
        ' CheckForIllegalCrossThreadCalls is Shared, so this turns off the cross-thread check for
        ' every control in the process from here on.
        Control.CheckForIllegalCrossThreadCalls = False

        ' Stays disabled until DownloadComplete enables it again.
        INFOForm.CheckNowUpdatesBTN.Enabled = False
        Application.DoEvents()

        SWUpdaterForm.Show()
    End Sub

    Private Sub DownloadComplete()
        '--->> Riabilito il manual check
        INFOForm.CheckNowUpdatesBTN.Enabled = True
        ' Lets the timer or the INFOForm button start another check.
        UpdateThreadInProgressFlag = False
    End Sub

    ''' <summary>
    ''' Reads the latest version text from My.Settings.SWVersionURL and compares it with the running
    ''' ProductVersion using the string &lt; operator. Any exception during the download returns
    ''' False, the same result as no update.
    ''' </summary>
    Private Function CheckForUpdate() As Boolean
        Dim SWClient As WebClient = New WebClient
        '--->> Di default associo la ProductVersion al form, andrà associato alla nuova versione del PCController
        '--->> aggiornato!
        ActualVersion = Me.ProductVersion
        Dim FileURL As String = My.Settings.SWVersionURL
        Try
            LatestVersion = SWClient.DownloadString(FileURL)
        Catch ex As Exception
            Return False
        End Try
        If ActualVersion < LatestVersion Then
            '--->> Aggiornamento disponibile
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads the description for an FTDI index into a 64-character buffer, retrying while it stays
    ''' blank: up to 300 tries of 50 ms, about 15 seconds. Example: "Plus2" followed by a null and
    ''' spaces gives InStr 6, and Left keeps 5 characters, "Plus2".
    ''' </summary>
    Private Function GetFTDIDescription(ByVal index As Integer) As String
        Dim LPDeviceDescriptionBuffer As String = Space(64)
        Dim check As Integer = 0
        LPDeviceDescriptionBuffer = Space(64)
        Do While String.IsNullOrWhiteSpace(LPDeviceDescriptionBuffer)
            D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetDeviceString(index, LPDeviceDescriptionBuffer, &H40000002)
            check += 1
            Thread.Sleep(50)
            If check = 300 Then Exit Do
        Loop
        Try
            ' The D2XX string is null-terminated, and everything from the first null on is
            ' dropped. If the buffer has no null, InStr gives 0 and Left is passed -1 and throws.
            ' The literal "pippo" is then returned; it is not found in SymedorDevicesArray, so the
            ' index is skipped.
            LPDeviceDescriptionBuffer = Strings.Left(LPDeviceDescriptionBuffer, InStr(1, LPDeviceDescriptionBuffer, vbNullChar) - 1)
        Catch ex As Exception
            Return "pippo"
        End Try
        Return LPDeviceDescriptionBuffer
    End Function

    ''' <summary>
    ''' Same retry as GetFTDIDescription, with a 16-character buffer and the flag this function
    ''' passes. There is no Try here, so a buffer with no null makes Left throw to the caller.
    ''' Example: an 8-character serial followed by a null gives InStr 9, and 8 characters are kept.
    ''' </summary>
    Private Function GetFTDISerial(ByVal index As Integer) As String
        Dim LPDeviceSerialBuffer As String = String.Empty
        Dim checkserial As Integer = 0
        LPDeviceSerialBuffer = Space(16)
        Do While String.IsNullOrWhiteSpace(LPDeviceSerialBuffer)
            D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetDeviceString(index, LPDeviceSerialBuffer, &H40000001)
            checkserial += 1
            Thread.Sleep(50)
            If checkserial = 300 Then Exit Do
        Loop
        LPDeviceSerialBuffer = Strings.Left(LPDeviceSerialBuffer, InStr(1, LPDeviceSerialBuffer, vbNullChar) - 1)
        Return LPDeviceSerialBuffer
    End Function

    ''' <summary>
    ''' Sets an open handle to 38400 baud, 8 data bits, 1 stop bit, no parity, no flow control and
    ''' timeouts of 500 and 100 ms, then clears both buffers. Each call overwrites FT_Status, so
    ''' only the purge's status is tested. No value is returned, so the result is 0.
    ''' </summary>
    Private Function SetCom38400(ByVal comHDL As Integer) As Integer
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetBaudRate(comHDL, 38400)
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetDataCharacteristics(comHDL, D2XX_Unit_NET.FT_DATA_BITS_8, D2XX_Unit_NET.FT_STOP_BITS_1, D2XX_Unit_NET.FT_PARITY_NONE)
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetFlowControl(comHDL, D2XX_Unit_NET.FT_FLOW_NONE, 0, 0)
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetTimeouts(comHDL, 500, 100)
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Purge(comHDL, D2XX_Unit_NET.FT_PURGE_RX + D2XX_Unit_NET.FT_PURGE_TX)
        If D2XX_Unit_NET.FT_Status <> D2XX_Unit_NET.FT_OK Then : MessageBox.Show("Critical Error in communication with sensor. GALILEO will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error) : Me.Close()

        End If
    End Function

    ''' <summary>
    ''' The same set-up at 9600 baud, used for PCPlug_V3 meters that answered only at that rate.
    ''' </summary>
    Private Function SetCom9600(ByVal comHDL As Integer) As Integer
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetBaudRate(comHDL, 9600)
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetDataCharacteristics(comHDL, D2XX_Unit_NET.FT_DATA_BITS_8, D2XX_Unit_NET.FT_STOP_BITS_1, D2XX_Unit_NET.FT_PARITY_NONE)
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetFlowControl(comHDL, D2XX_Unit_NET.FT_FLOW_NONE, 0, 0)
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetTimeouts(comHDL, 500, 100)
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Purge(comHDL, D2XX_Unit_NET.FT_PURGE_RX + D2XX_Unit_NET.FT_PURGE_TX)
        If D2XX_Unit_NET.FT_Status <> D2XX_Unit_NET.FT_OK Then : MessageBox.Show("Critical Error in communication with sensor. GALILEO will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error) : Me.Close()
        End If
    End Function

    '--->> Gestione PN Head
    Dim HeadPNTable As New Dictionary(Of String, String)
    ''' <summary>
    ''' Both tables are keyed by the 8-character head name that a probe reads from the meter.
    ''' </summary>
    Dim HeadImageTable As New Dictionary(Of String, String)
    ''' <summary>
    ''' HeadName is written by each probe, and HeadPN and HeadImage are derived from it right after.
    ''' All three are shared by every slot and are read at once while the panel is filled.
    ''' </summary>
    Dim HeadPN As String = String.Empty
    Dim HeadImage As String = String.Empty
    Dim HeadName As String = String.Empty

    ''' <summary>
    ''' Each head has two keys, padded with leading underscores to 8 characters. The key with a
    ''' trailing U maps to a part number ending in -USB, the other to the plain part number, and
    ''' both map to the same picture. Example: "PM2HD25U" gives "PM200-25D-HP-USB" and "_PM2HD25"
    ''' gives "PM200-25D-HP", both with picture "PM200D25".
    ''' </summary>
    Public Sub TableInit()
        HeadPNTable.Add("PM02D12U", "PM02-12D-BB-USB")
        HeadPNTable.Add("_PM2D12U", "PM2-12D-HP-USB")
        HeadPNTable.Add("_PM5D12U", "PM5-12D-BB-USB")
        HeadPNTable.Add("PM10D20U", "PM10-20D-HP-USB")
        HeadPNTable.Add("PM30D25U", "PM30-25D-HP-USB")
        HeadPNTable.Add("PM40D25U", "PM40-25D-HP-USB")
        HeadPNTable.Add("PM2HD25U", "PM200-25D-HP-USB")
        HeadPNTable.Add("PL10D25U", "PL10-VA-25D-USB")
        HeadPNTable.Add("PM10DIFU", "PM10-12D-DF-USB")
        HeadPNTable.Add("_PM02D12", "PM02-12D-BB")
        HeadPNTable.Add("__PM2D12", "PM2-12D-HP")
        HeadPNTable.Add("__PM5D12", "PM5-12D-BB")
        HeadPNTable.Add("_PM10D20", "PM10-20D-HP")
        HeadPNTable.Add("_PM30D25", "PM30-25D-HP")
        HeadPNTable.Add("_PM40D25", "PM40-25D-HP")
        HeadPNTable.Add("_PM2HD25", "PM200-25D-HP")
        HeadPNTable.Add("_PL10D25", "PL10-VA-25D")
        HeadPNTable.Add("_PM10DIF", "PM10-12D-DF")

        HeadImageTable.Add("PM02D12U", "PM02D12")
        HeadImageTable.Add("_PM2D12U", "PM2D12")
        HeadImageTable.Add("_PM5D12U", "PM5D12")
        HeadImageTable.Add("PM10D20U", "PM10D20")
        HeadImageTable.Add("PM30D25U", "PM30D25")
        HeadImageTable.Add("PM40D25U", "PM40D25")
        HeadImageTable.Add("PM2HD25U", "PM200D25")
        HeadImageTable.Add("PL10D25U", "PL10D25")
        HeadImageTable.Add("PM10DIFU", "PM10DIF")
        HeadImageTable.Add("_PM02D12", "PM02D12")
        HeadImageTable.Add("__PM2D12", "PM2D12")
        HeadImageTable.Add("__PM5D12", "PM5D12")
        HeadImageTable.Add("_PM10D20", "PM10D20")
        HeadImageTable.Add("_PM30D25", "PM30D25")
        HeadImageTable.Add("_PM40D25", "PM40D25")
        HeadImageTable.Add("_PM2HD25", "PM200D25")
        HeadImageTable.Add("_PL10D25", "PL10D25")
        HeadImageTable.Add("_PM10DIF", "PM10DIF")
    End Sub


    Public Function GetHeadPartNumber()
        ' An unknown name becomes the part number unchanged, so the panel shows the raw head text;
        ' 0 is returned either way.
        If HeadPNTable.ContainsKey(HeadName) = False Then
            HeadPN = HeadName
            Return 0
        ElseIf HeadPNTable.ContainsKey(HeadName) = True Then
            HeadPN = HeadPNTable(HeadName)
            Return 0
        End If
    End Function

    Public Sub GetHeadImage()
        ' An unknown name leaves HeadImage empty; the sensor picture lookup that uses it is inside
        ' the Try in SetElectronicPicture.
        If HeadImageTable.ContainsKey(HeadName) = False Then
            HeadImage = String.Empty
        ElseIf HeadImageTable.ContainsKey(HeadName) = True Then
            HeadImage = HeadImageTable(HeadName)
        End If
    End Sub

    Private Sub DataVisualizerBTN_Click(sender As System.Object, e As System.EventArgs) Handles DataVisualizerBTN.Click
        ' Each accepted file opens a new non-modal viewer, and earlier viewers stay open.
        If OpenLoggedDataDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If OpenLoggedDataDialog.FileName <> "" Then
                LoggedDataForm = New LoadDataLogForm
                LoggedDataForm.LoggedDataFileName = OpenLoggedDataDialog.FileName
                LoggedDataForm.Show()
            End If
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Connect1CHBX.Click, Connect2CHBX.Click, Connect3CHBX.Click, Connect4CHBX.Click
        ' Handles Click for all four boxes; Click fires after the box toggles. The box is read
        ' late-bound through sender, which needs Option Strict Off. Boxes changed in code raise no
        ' Click, so this count follows user clicks only.
        If (sender.checked = Windows.Forms.CheckState.Checked) Then ConnectedDevices += 1 Else ConnectedDevices -= 1
    End Sub

End Class
