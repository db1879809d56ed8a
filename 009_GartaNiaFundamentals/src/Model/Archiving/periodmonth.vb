Namespace Model.Archiving

    ''' <summary>
    ''' Plain data holder with no provider; nothing here checks QueueId or ParentQueueId.
    ''' </summary>
    Public Class PeriodMonth

        ''' <summary>
        ''' Identifer for PeriodMonth.
        ''' </summary>
        Public Property QueueId As Integer

        ''' <summary>
        ''' Identifier for ParentPeriodMonth
        ''' </summary>
        Public Property ParentQueueId As Integer

        ''' <summary>
        ''' Title for PeriodMonth
        ''' </summary>
        Public Property Name As String

    End Class

End Namespace
