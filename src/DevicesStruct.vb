''' <summary>
''' Actual status of a connected device.
''' </summary>
Public Structure DevicesStruct
    Public SerialNumber As String
    Public IsConnected As Boolean
End Structure
