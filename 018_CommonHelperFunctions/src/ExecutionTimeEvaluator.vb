' Tracks progress through a run of items handled in fixed-size packages, timing each package and
' estimating the remaining time from the average package duration. Callers bracket every package
' with StartCalculatePackageExecutionTime and FinishCalculatePackageExecutionTime, in that order.
' Finish records the elapsed milliseconds under the current step and then advances the step, which
' shifts the item range, the percentage and the estimate to the next package.
Imports GartaNia.Fundamentals

Public Class ExecutionTimeEvaluator
    ''' <summary>
    ''' Created by StartCalculatePackageExecutionTime and stopped by
    ''' FinishCalculatePackageExecutionTime, so calling Finish first raises NullReferenceException.
    ''' </summary>
    Dim Stopwatch As Stopwatch

    Public Sub New(numberOfItems As Integer, packageSize As Integer)
        PackageExecutionTime = New Dictionary(Of Integer, Long)
        _NumberOfItems = numberOfItems
        _PackageSize = packageSize
        ' Steps are 1-based: step 1 covers items 1 to PackageSize.
        _CurrentStep = 1
    End Sub

    Private _NumberOfItems As Integer
    Public ReadOnly Property NumberOfItems() As Integer
        Get
            Return _NumberOfItems
        End Get
    End Property

    Private _PackageSize As Integer
    Public ReadOnly Property PackageSize() As Integer
        Get
            Return _PackageSize
        End Get
    End Property

    Private _CurrentStep As Integer
    Public ReadOnly Property CurrentStep() As Integer
        Get
            Return _CurrentStep
        End Get
    End Property

    Public ReadOnly Property FirstItemOfCurrentStep() As Integer
        Get
            ' Example: with PackageSize 10, step 3 starts at item 21.
            Return (CurrentStep - 1) * PackageSize + 1
        End Get
    End Property
    Public ReadOnly Property LastItemOfCurrentStep() As Integer
        Get
            Dim lastItem = (CurrentStep - 1) * PackageSize + PackageSize
            ' The last package may be short: with 25 items and PackageSize 10, step 3 covers items
            ' 21 to 25.
            If lastItem > NumberOfItems Then
                lastItem = NumberOfItems
            End If
            Return lastItem
        End Get
    End Property

    Private _PackageExecutionTime As Dictionary(Of Integer, Long)
    Private Property PackageExecutionTime() As Dictionary(Of Integer, Long)
        Get
            Return _PackageExecutionTime
        End Get
        Set(value As Dictionary(Of Integer, Long))
            _PackageExecutionTime = value
        End Set
    End Property

    Public ReadOnly Property TimeToFinish() As TimeSpan
        Get
            Dim r As Integer
            ' This is floating division rounded up: 25 / 10 = 2.5 gives 3, and 30 / 10 = 3 gives 3.
            ' A zero PackageSize makes CInt throw
            ' OverflowException.
            Dim numberOfRuns As Integer = CInt(Math.Ceiling(NumberOfItems / PackageSize))

            r = numberOfRuns
            If PackageExecutionTime.Count > 0 Then
                Dim durationInMilliSeconds As Long
                ' Mean duration over all finished packages, rounded to whole milliseconds by CLng.
                durationInMilliSeconds = CLng(PackageExecutionTime.Average(Function(pair) pair.Value))
                ' Counts the current, unfinished package as still to run: with 3 runs, CurrentStep
                ' 2 and an average of 500 ms, (3 - 2 + 1) * 500 gives 1000 ms.
                Return TimeSpan.FromMilliseconds((r - CurrentStep + 1) * durationInMilliSeconds)
            Else
                ' No package has finished yet, so there is no average to extrapolate from.
                Return TimeSpan.FromMilliseconds(0)
            End If
        End Get
    End Property
    Public ReadOnly Property TimeToFinishString() As String
        Get
            Dim timeToFinish As TimeSpan = Me.TimeToFinish
            ' A zero estimate means no timing data yet, so a "calculating" label is shown.
            If timeToFinish.TotalMilliseconds = 0 Then
                Return Label.GetLabel("@General_Calculating")
            ElseIf timeToFinish.TotalMinutes < 1 Then
                Return Label.GetLabel("@General_LessThanAMinute")
            Else
                Dim secondsText = Label.GetLabel("@general_seconds").ToLower
                Dim minutesText As String
                ' Example: 125.4 seconds gives TotalMinutes 2.09, floored to 2, and Seconds 5,
                ' giving "2 minutes 5 seconds".
                Dim totalMinutes As Integer = CInt(Math.Floor(timeToFinish.TotalMinutes))
                If totalMinutes = 1 Then
                    minutesText = Label.GetLabel("@General_Minute").ToLower
                Else
                    minutesText = Label.GetLabel("@general_minutes").ToLower
                End If
                Return String.Format("{0} {1} {2} {3}", totalMinutes, minutesText, timeToFinish.Seconds, secondsText)
            End If
        End Get
    End Property

    Public ReadOnly Property PercentCompleted() As Integer
        Get
            Dim r As Integer
            ' Based on the last item of the current step: 25 items, PackageSize 10, step 2 gives
            ' 20 / 25 * 100 = 80. CInt rounds to the nearest integer, and a zero NumberOfItems
            ' makes CInt throw OverflowException.
            r = CInt(LastItemOfCurrentStep / NumberOfItems * 100)
            Return r
        End Get
    End Property

    Public ReadOnly Property PercentCompletedString() As String
        Get
            Dim percent As Integer = PercentCompleted
            Return Label.GetLabel("@General_PercentageCompleted", percent.ToString)
        End Get
    End Property

    Public Sub StartCalculatePackageExecutionTime()
        Me.Stopwatch = Diagnostics.Stopwatch.StartNew()
    End Sub

    Public Sub FinishCalculatePackageExecutionTime()
        Me.Stopwatch.Stop()
        ' The step advances only after Add, so each step is recorded once. A second Finish for the
        ' same step is not possible without a step change.
        PackageExecutionTime.Add(CurrentStep, Stopwatch.ElapsedMilliseconds)
        _CurrentStep += 1
    End Sub
End Class
