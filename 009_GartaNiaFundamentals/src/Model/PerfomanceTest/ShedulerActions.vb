' Decides when a periodic action is due. SetLastPerformAction stores a run time snapped to the
' interval grid. IsNeedPerform returns True until a run is recorded, and afterwards once a whole
' interval has passed since the stored time.
Namespace Model.PerfomanceTest
    Public Class ShedulerActions
        Implements System.ICloneable

        Public ReadOnly Property LastPerformAction As Date?

        Public Sub SetLastPerformAction(dateOfAction As Date)
            ' округляем время до минут
            Dim delta = dateOfAction.Subtract(DateTime.MinValue)
            ' The interval is in seconds, and the time snaps to the nearest multiple counted from
            ' DateTime.MinValue, with halves rounding up. With interval 60, 10:00:20 becomes
            ' 10:00:00 and 10:00:40 becomes 10:01:00.
            Dim deltaSeconds As Integer = CInt(delta.TotalSeconds Mod Me.IntervalBetweenActions)

            If deltaSeconds < Me.IntervalBetweenActions / 2 Then
                dateOfAction = dateOfAction.AddSeconds(deltaSeconds * -1)
            Else
                dateOfAction = dateOfAction.AddSeconds(Me.IntervalBetweenActions).AddSeconds(deltaSeconds * -1)
            End If

            Me._LastPerformAction = dateOfAction
        End Sub

        Public ReadOnly Property IntervalBetweenActions As Integer

        Public Sub New(actionsInterval As Integer)
            Me._IntervalBetweenActions = actionsInterval
        End Sub

        Public Function IsNeedPerform() As Boolean
            If Not Me.LastPerformAction.HasValue Then
                ' чтобы зайти в расчеты
                Return True

            Else

                Dim _nowDate = DateTime.Now
                Dim delta = _nowDate.Subtract(Me.LastPerformAction.Value)
                Dim deltaSeconds As Integer = CInt(delta.TotalSeconds)
                ' Integer division: with interval 60, 59 seconds gives 0 (not due) and 60 seconds
                ' gives 1 (due).
                Dim countOfInterval As Integer = deltaSeconds \ Me.IntervalBetweenActions
                Return countOfInterval > 0
            End If
        End Function

        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone
        End Function
    End Class
End Namespace
