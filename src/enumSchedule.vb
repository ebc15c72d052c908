''' <summary>
''' Scheduling intervals from one minute to twelve hours, plus a one-time run.
''' </summary>
Public Enum enumSchedule As Integer
    Every1Minute = 1
    Every5Minutes = 2
    Every15Minutes = 3
    Every30Minutes = 4
    EveryHour = 5
    Every2Hours = 6
    Every3Hours = 7
    Every6Hours = 8
    Every12Hours = 9
    RunOnce = 10
End Enum
