' Measures elapsed wall-clock time between two readings of Now(), giving milliseconds or any
' DateDiff unit; StartTiming must run before a stop call or reading a difference.
Option Explicit On 
Option Strict On

Imports Microsoft.VisualBasic
Namespace DiskBench
Friend Class TimeIt
    Dim m_dtStart As Date, m_dtStop As Date

    Public Sub StartTiming()
        m_dtStart = Now()
    End Sub

    ''' <summary>
    ''' Reuses the stop moment as the next start, so consecutive laps add up with no gap between
    ''' them.
    ''' </summary>
    Public Function EndAndStartAgain() As Long
        m_dtStop = Now()
        EndAndStartAgain = DiffMilliseconds()
        m_dtStart = m_dtStop
    End Function

    Public Function EndTiming() As Long
        m_dtStop = Now()
        EndTiming = DiffMilliseconds()
    End Function

    Public Sub StopTiming()
        m_dtStop = Now()
    End Sub

    ''' <summary>
    ''' DateDiff counts interval boundaries crossed, so a span from 0.9s to 1.1s gives one second.
    ''' </summary>
    Public Function Diff(ByVal Interval As DateInterval) As Long
        Diff = DateDiff(Interval, m_dtStart, m_dtStop)
    End Function
    Public Function DiffMilliseconds() As Long
        ' CLng rounds the fractional milliseconds to the nearest whole number.
        DiffMilliseconds = CLng(m_dtStop.Subtract(m_dtStart).TotalMilliseconds)
    End Function
End Class
End Namespace
