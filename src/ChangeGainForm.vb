''' <summary>
''' Declares a class whose body is empty, so it adds no behavior.
''' </summary>
Public Class ChangeGainForm

End Class
