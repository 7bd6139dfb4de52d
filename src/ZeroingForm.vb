''' <summary>
''' Holds no logic; the device windows switch Label1 (in progress) and Label2 (done) and show or hide it.
''' </summary>
Public Class ZeroingForm

End Class
