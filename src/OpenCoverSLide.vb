''' <summary>
''' Holds no logic; the calorimeter window shows it while the head cover is closed. It has no close box, so it is never disposed under the window.
''' </summary>
Public Class OpenCoverSLide

End Class
