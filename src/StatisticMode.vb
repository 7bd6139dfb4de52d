''' <summary>
''' Statistics panel modes, in the order of the Off / Continuos / Repeated / Single combo items.
''' </summary>
Public Enum StatisticMode As Integer
    StatisticOff = 0
    StatisticContinuous = 1
    StatisticRepeated = 2
    StatisticSingle = 3
End Enum
