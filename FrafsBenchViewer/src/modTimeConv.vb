' Converts between TimeSpan, Date and milliseconds through tick counts, and packs durations into
' date-picker values in January 1970.
Option Compare Text
Option Strict On
Option Explicit On
Option Infer Off


Friend Module modTimeConv

    Const TicksPerMilli As Double = 10000


    Public Function Date2Timespan(ByVal dt As Date) As TimeSpan
        Return New TimeSpan(dt.Ticks - Date.MinValue.Ticks)
    End Function


    Public Function DatePicker2Timespan(ByVal dt As Date) As TimeSpan
        Return New TimeSpan(dt.Day - 1, dt.Hour, dt.Minute, dt.Second, dt.Millisecond)
    End Function


    ''' <summary>
    ''' 10000 ticks per millisecond: 1.5 ms becomes 15000 ticks.
    ''' </summary>
    Public Function Millis2Time(ByVal d As Double) As TimeSpan
        Return New TimeSpan(CLng(d * TicksPerMilli))
    End Function


    Public Function Millis2Date(ByVal d As Double) As Date
        Return New Date(CLng(d * TicksPerMilli))
    End Function


    Public Function Timespan2Date(ByVal ts As TimeSpan) As Date
        Return New Date(ts.Ticks + Date.MinValue.Ticks)
    End Function


    ''' <summary>
    ''' Days must stay within 0 to 30 or the constructor throws; 2 days 3 hours becomes 3-Jan-1970
    ''' 03:00.
    ''' </summary>
    Public Function Timespan2DatePicker(ByVal ts As TimeSpan) As Date
        Return New Date(1970, 1, ts.Days + 1, ts.Hours, ts.Minutes, ts.Seconds, ts.Milliseconds)
    End Function

End Module
