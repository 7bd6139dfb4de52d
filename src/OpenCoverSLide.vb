''' <summary>
''' Holds no logic; the calorimeter window shows it while the head cover is closed. It has no close box: the window closes it as it closes itself.
''' </summary>
Public Class OpenCoverSLide

End Class
