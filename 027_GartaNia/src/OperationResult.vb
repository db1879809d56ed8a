' A serializable value describing the outcome of an operation: a status, a message, an exception
' and a list of nested results that forms a tree. The shared factory methods build a result for
' each status. IsCorrect checks the status, and can also check the whole tree. GetFullErrorMessage
' and GetErrorMessage walk the tree, collecting text only from nested results that fail a
' recursive check. Because this is a structure, copying it copies the fields, but the copies share
' the same inner list object.
Imports GartaNia.Fundamentals.Enums.Workflow
Imports System.Text

<Serializable, Runtime.Serialization.DataContract> _
Public Structure OperationResult

    Private _Status As OperationResultStatus, _ErrorMessage As String, _Exception As Exception, _InnerResultList As List(Of OperationResult)

    <Runtime.Serialization.DataMember()> Public Property Status() As OperationResultStatus
        Get
            Return _Status
        End Get
        Set(ByVal value As OperationResultStatus)
            _Status = value
        End Set
    End Property

    <Runtime.Serialization.DataMember()> Public Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
        Set(ByVal value As String)
            _ErrorMessage = value
        End Set
    End Property

    <Runtime.Serialization.DataMember()> Public Property Exception() As Exception
        Get
            Return _Exception
        End Get
        Set(ByVal value As Exception)
            _Exception = value
        End Set
    End Property


    ''' <summary>
    ''' Returns True only when Status is Success. With recursively set, every nested result must
    ''' also pass at every depth. Example: a Success result holding one Failed inner result gives
    ''' True for IsCorrect() but False for IsCorrect(True).
    ''' </summary>
    Public Function IsCorrect(Optional ByVal recursively As Boolean = False) As Boolean
        Return (_Status = OperationResultStatus.Success AndAlso (Not recursively OrElse AreInnerCorrect(recursively)))
    End Function

    Private Function AreInnerCorrect(Optional ByVal recursively As Boolean = False) As Boolean
        ' This reads through the property, so a missing list is created here and the Nothing check
        ' never fails. With no inner results the method returns True.
        If Not InnerResultList Is Nothing Then
            For Each ior In InnerResultList
                If Not ior.IsCorrect(recursively) Then Return False
            Next
        End If
        Return True
    End Function


    Public Shared Function GetSuccessResult() As OperationResult
        Dim result As New OperationResult
        result.Status = OperationResultStatus.Success
        Return result
    End Function

    ''' <summary>
    ''' Terminated and Failed results carry both a message and an optional exception. A
    ''' not-implemented result carries only a message.
    ''' </summary>
    Public Shared Function GetTerminatedResult(ByVal message As String, Optional ByVal exception As Exception = Nothing) As OperationResult
        Dim result As New OperationResult
        result.Status = OperationResultStatus.Terminated
        result.ErrorMessage = message
        result.Exception = exception
        Return result
    End Function

    Public Shared Function GetNotImplementedResult(Optional ByVal message As String = "") As OperationResult
        Dim result As New OperationResult
        result.Status = OperationResultStatus.NotImplemented
        result.ErrorMessage = message
        Return result
    End Function

    Public Shared Function GetFailedResult(ByVal message As String, Optional ByVal exception As Exception = Nothing) As OperationResult
        Dim result As New OperationResult
        result.Status = OperationResultStatus.Failed
        result.ErrorMessage = message
        result.Exception = exception
        Return result
    End Function

    <Runtime.Serialization.DataMember()> Public Property InnerResultList As List(Of OperationResult)
        Get
            ' The getter creates the list on first read, so callers can add inner results without
            ' a null check. Setting Nothing is allowed, and the next read replaces it with a new
            ' list.
            If _InnerResultList Is Nothing Then
                _InnerResultList = New List(Of OperationResult)
            End If
            Return _InnerResultList
        End Get
        Set(ByVal value As List(Of OperationResult))
            _InnerResultList = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a multi-line report. It starts with the message or, when there is none, a generic
    ''' sentence for the status. The exception text follows, then the full reports of the failing
    ''' nested results, gathered recursively.
    ''' </summary>
    Public Function GetFullErrorMessage() As String
        Dim stringBuilder As New StringBuilder

        'Error message
        If Not String.IsNullOrEmpty(_ErrorMessage) Then
            stringBuilder.AppendLine(Me.ErrorMessage)
        Else
            ' A status outside these four, with no message, adds no text line here.
            If Status = OperationResultStatus.Success Then
                stringBuilder.AppendLine("Operation has succeded")
            ElseIf Status = OperationResultStatus.Failed Then
                stringBuilder.AppendLine("Operation has failed")
            ElseIf Status = OperationResultStatus.Terminated Then
                stringBuilder.AppendLine("Operation has been terminated")
            ElseIf Status = OperationResultStatus.NotImplemented Then
                stringBuilder.AppendLine("Operation has not been implemenetd")
            End If
        End If

        'Exception
        If Exception IsNot Nothing Then
            stringBuilder.AppendLine(Exception.ToString)
        End If

        'Inner result list
        If Not _InnerResultList Is Nothing Then
            ' Uses IsCorrect(True), so a nested Success result is still reported when something
            ' below it failed.
            For Each result In _InnerResultList
                If Not result.IsCorrect(True) Then
                    stringBuilder.AppendLine(result.GetFullErrorMessage)
                End If
            Next
        End If
        'Return
        Return stringBuilder.ToString
    End Function

    ''' <summary>
    ''' Works like GetFullErrorMessage but adds no fallback sentence. A nested result with nothing
    ''' of its own to report still adds a blank line, because its empty text is passed to
    ''' AppendLine.
    ''' </summary>
    Public Function GetErrorMessage() As String
        Dim stringBuilder As New StringBuilder
        'Error message
        If Not String.IsNullOrEmpty(_ErrorMessage) Then
            stringBuilder.AppendLine(Me.ErrorMessage)
        End If
        'Exception
        If Exception IsNot Nothing Then
            stringBuilder.AppendLine(Exception.ToString)
        End If
        'Inner result list
        If Not _InnerResultList Is Nothing Then
            For Each result In _InnerResultList
                If Not result.IsCorrect(True) Then
                    stringBuilder.AppendLine(result.GetErrorMessage)
                End If
            Next
        End If
        'Return
        Return stringBuilder.ToString
    End Function

    ''' <summary>
    ''' Always replaces the message, even with Nothing, but keeps the existing exception when none
    ''' is passed. As a method of a structure, it changes only the variable it is called on, not
    ''' earlier copies.
    ''' </summary>
    Public Sub ChangeStatusToFailed(ByVal message As String, Optional ByVal exception As Exception = Nothing)
        Status = Fundamentals.Enums.Workflow.OperationResultStatus.Failed
        ErrorMessage = message
        If exception IsNot Nothing Then Me.Exception = exception
    End Sub

End Structure
