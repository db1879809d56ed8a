' Bundles the inputs and progress reports for repeated performance-test jobs.
' RunBackgroundWorkerArguments holds a job kind and an iteration count, both fixed at
' construction. HeavyWSCallArguments and RunFreeQueryArguments each hard-wire their own job kind
' and add that job's payload. ProgressRunArguments reports one iteration's state, with an optional
' exception for a failed iteration.
Namespace UserInterface.Forms.PerfomanceTest
''' <summary>
''' There are no setters, so a request's job and iteration count cannot change once it is built.
''' </summary>
Friend Class RunBackgroundWorkerArguments

    Private _Job As Fundamentals.Enums.Job
    Private _CountOfIterations As Integer

    Public Sub New(ByVal job As Fundamentals.Enums.Job, ByVal countOfIterations As Integer)
        _Job = job
        _CountOfIterations = countOfIterations
    End Sub

    Friend ReadOnly Property Job() As Fundamentals.Enums.Job
        Get
            Return _Job
        End Get
    End Property

    Friend ReadOnly Property CountOfIterations() As Integer
        Get
            Return _CountOfIterations
        End Get
    End Property
End Class

''' <summary>
''' Only CountOfIterations and CurrentIteration have setters, so a receiver can adjust the counters
''' while Job, Duration and Exception keep their constructor values.
''' </summary>
Friend Class ProgressRunArguments
    Private _Job As Fundamentals.Enums.Job
    Private _CountOfIterations As Integer
    Private _CurrentIteration As Integer
    Private _Duration As Integer
    Private _Exception As Exception

    ''' <summary>
    ''' The parameter order (currentIteration, duration, countOfIterations) differs from the field
    ''' order. A call such as New(job, 3, 120, 10) gives iteration 3 of 10 with duration 120, so
    ''' swapping the arguments would silently mix these up.
    ''' </summary>
    Public Sub New(ByVal job As Fundamentals.Enums.Job, ByVal currentIteration As Integer, ByVal duration As Integer, ByVal countOfIterations As Integer)
        _Job = job
        _CurrentIteration = currentIteration
        _CountOfIterations = countOfIterations
        _Duration = duration
    End Sub

    ''' <summary>
    ''' The first overload leaves _Exception as Nothing, so a non-Nothing Exception marks a report
    ''' built through this overload.
    ''' </summary>
    Public Sub New(ByVal job As Fundamentals.Enums.Job, ByVal currentIteration As Integer, ByVal duration As Integer, ByVal countOfIterations As Integer, ByVal exception As Exception)
        _Job = job
        _CurrentIteration = currentIteration
        _CountOfIterations = countOfIterations
        _Duration = duration
        _Exception = exception
    End Sub

    Friend ReadOnly Property Job() As Fundamentals.Enums.Job
        Get
            Return _Job
        End Get
    End Property

    Friend Property CountOfIterations() As Integer
        Get
            Return _CountOfIterations
        End Get
        Set(ByVal value As Integer)
            _CountOfIterations = value
        End Set
    End Property

    Friend Property CurrentIteration() As Integer
        Get
            Return _CurrentIteration
        End Get
        Set(ByVal value As Integer)
            _CurrentIteration = value
        End Set
    End Property

    Friend ReadOnly Property Duration() As Integer
        Get
            Return _Duration
        End Get
    End Property

    Friend ReadOnly Property Exception() As Exception
        Get
            Return _Exception
        End Get
    End Property

End Class

Friend Class HeavyWSCallArguments
    Inherits RunBackgroundWorkerArguments

    Private _LengthOfText As Integer

    Public Sub New(ByVal lengthOfText As Integer, ByVal countOfIterations As Integer)
        ' The job kind is supplied here, not by the caller, so this payload always pairs with
        ' Test_HeavyWebServiceCall.
        MyBase.New(Fundamentals.Enums.Job.Test_HeavyWebServiceCall, countOfIterations)
        _LengthOfText = lengthOfText
    End Sub

    Public ReadOnly Property LengthOfText() As Integer
        Get
            Return _LengthOfText
        End Get
    End Property
End Class

Friend Class RunFreeQueryArguments
    Inherits RunBackgroundWorkerArguments

    Private _ConnectionString As String
    Private _QueryText As String

    Public Sub New(ByVal connectionString As String, ByVal queryText As String, ByVal countOfIterations As Integer)
        ' The job kind is fixed to Test_RunFreeQuery, keeping the connection string and query text
        ' matched to that job.
        MyBase.New(Fundamentals.Enums.Job.Test_RunFreeQuery, countOfIterations)
        _ConnectionString = connectionString
        _QueryText = queryText
    End Sub

    Public ReadOnly Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
    End Property

    Public ReadOnly Property QueryText() As String
        Get
            Return _QueryText
        End Get
    End Property

End Class

End Namespace
