' Times one step by recording a UTC start when constructed and reporting the gap to a later end
' time.
Namespace Model.Web

    Public Class PerformanceStep

        Private Property StartTime As DateTime
        Private Property EndTime As DateTime

        ''' <summary>
        ''' Ending 250 ms after construction gives 250. Without SetEndTime, EndTime stays
        ''' DateTime.MinValue, so the result is large and negative.
        ''' </summary>
        Public ReadOnly Property TotalMilliSeconds As Double
            Get
                Return (EndTime - StartTime).TotalMilliseconds
            End Get
        End Property
        Sub New()
            ' E.g. newing this class starts the stopwatch
            StartTime = Date.UtcNow
        End Sub

        Sub SetEndTime(ByVal dateObj As DateTime)
            EndTime = dateObj
        End Sub

        Sub SetStartTime(ByVal dateObj As DateTime)
            StartTime = dateObj
        End Sub
    End Class

End Namespace
