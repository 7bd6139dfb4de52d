''' <summary>
''' Binds managed names to entry points of the FTDI D2XX driver through Declare, with constants for
''' the driver's flags and settings. Some exports are declared twice under different names so that
''' one native call can take different argument types: FT_ListDevices returns either a device count
''' or a string, and FT_Read fills either a String or a Byte buffer. Handles travel as Integer:
''' FT_OpenBySerialNumber returns one by reference, and the other calls take it and return a status
''' code in which FT_OK marks success.
''' </summary>
Module D2XX_Unit_NET
    ' FTDI D2XX driver calls (FTD2XX.DLL) and the constants the program uses.

    ' Each thread (StartForm's polling, every window's reader) sees the status of its own call.
    <ThreadStatic> Public FT_Status As Integer

    Public Const FT_OK As Integer = 0
    Public Const FT_OPEN_BY_SERIAL_NUMBER As Integer = 1
    ''' <summary>
    ''' Purge masks are bit flags, so FT_PURGE_RX Or FT_PURGE_TX gives 3 and clears both buffers in
    ''' one FT_Purge call.
    ''' </summary>
    Public Const FT_PURGE_RX As Integer = 1
    Public Const FT_PURGE_TX As Integer = 2
    Public Const FT_DATA_BITS_8 As Byte = 8
    Public Const FT_BITS_8 As Byte = 8
    Public Const FT_STOP_BITS_1 As Byte = 0
    Public Const FT_PARITY_NONE As Byte = 0
    Public Const FT_FLOW_NONE As Short = 0
    Public Const FT_BAUD_9600 As Integer = 9600

    Public Declare Function FT_GetNumberOfDevices Lib "FTD2XX.DLL" Alias "FT_ListDevices" (ByRef lngNumberOfDevices As Integer, ByVal pvArg2 As String, ByVal lngFlags As Integer) As Integer
    ''' <summary>
    ''' A ByVal String in a Declare is passed as a writable ANSI buffer and copied back, so the
    ''' caller must pass a string already long enough for what the driver writes into it.
    ''' </summary>
    Public Declare Function FT_GetDeviceString Lib "FTD2XX.DLL" Alias "FT_ListDevices" (ByVal lngDeviceIndex As Integer, ByVal lpszBuffer As String, ByVal lngFlags As Integer) As Integer
    Public Declare Function FT_OpenBySerialNumber Lib "FTD2XX.DLL" Alias "FT_OpenEx" (ByVal SerialNumber As String, ByVal lngFlags As Integer, ByRef lngHandle As Integer) As Integer
    Public Declare Function FT_Close Lib "FTD2XX.DLL" (ByVal lngHandle As Integer) As Integer
    Public Declare Function FT_Read_String Lib "FTD2XX.DLL" Alias "FT_Read" (ByVal lngHandle As Integer, ByVal lpvBuffer As String, ByVal lngBufferSize As Integer, ByRef lngBytesReturned As Integer) As Integer
    ''' <summary>
    ''' Passing an array element ByRef hands the driver the address of that element, so
    ''' lngBufferSize must not exceed the bytes from there to the end of the array.
    ''' </summary>
    Public Declare Function FT_Read_Bytes Lib "FTD2XX.DLL" Alias "FT_Read" (ByVal lngHandle As Integer, ByRef lpvBuffer As Byte, ByVal lngBufferSize As Integer, ByRef lngBytesReturned As Integer) As Integer
    Public Declare Function FT_Write_String Lib "FTD2XX.DLL" Alias "FT_Write" (ByVal lngHandle As Integer, ByVal lpszBuffer As String, ByVal lngBufferSize As Integer, ByRef lngBytesWritten As Integer) As Integer
    Public Declare Function FT_GetQueueStatus Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByRef lngRxBytes As Integer) As Integer
    Public Declare Function FT_Purge Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByVal lngMask As Integer) As Integer
    Public Declare Function FT_SetBaudRate Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByVal lngBaudRate As Integer) As Integer
    Public Declare Function FT_SetDataCharacteristics Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByVal byWordLength As Byte, ByVal byStopBits As Byte, ByVal byParity As Byte) As Integer
    Public Declare Function FT_SetFlowControl Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByVal intFlowControl As Short, ByVal byXonChar As Byte, ByVal byXoffChar As Byte) As Integer
    ''' <summary>
    ''' Both timeouts are in milliseconds.
    ''' </summary>
    Public Declare Function FT_SetTimeouts Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByVal lngReadTimeout As Integer, ByVal lngWriteTimeout As Integer) As Integer
End Module
