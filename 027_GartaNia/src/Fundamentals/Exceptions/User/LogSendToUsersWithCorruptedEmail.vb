Imports GartaNia.Fundamentals.Constants

Namespace Fundamentals.Exceptions.User
    ''' <summary>
    ''' Limits logging per user id: a problem is logged at most once per interval, and never the
    ''' first time a user is seen.
    ''' </summary>
    Public Class LogSendToUsersWithCorruptedEmail
#Region "Constants"

        ''' <summary>
        ''' One hour; used when the constructor gets Nothing.
        ''' </summary>
        Private Const DEFAULT_DEBUG_INTERVAL_TO_WRITE_LOG_SECONDS As Integer = 3600

#End Region 'Constants

#Region "Fields"

        Private _IntervalForWriteNextLogSecons As Integer
        ''' <summary>
        ''' Maps user id to the last time a log was allowed, or to the first sighting. Both check
        ''' methods share it, so a call to one can delay the other's log.
        ''' </summary>
        Private UsersWithCorruptedEmail As New Dictionary(Of Integer, DateTime)

#End Region 'Fields

#Region "Constructor(s)"

        Public Sub New(intervalForWriteNextLogSecons As Integer?)
            If (intervalForWriteNextLogSecons.HasValue) Then
                _IntervalForWriteNextLogSecons = intervalForWriteNextLogSecons.Value
            Else
                _IntervalForWriteNextLogSecons = GetDefaultInterval()
            End If
        End Sub

#End Region 'Constructor(s)

#Region "Properties"

        Public ReadOnly Property IntervalForWriteNextLogSecons As Integer
            Get
                Return _IntervalForWriteNextLogSecons
            End Get
        End Property

#End Region 'Properties

#Region "Methods"

        Private Function GetDefaultInterval() As Integer
            Return DEFAULT_DEBUG_INTERVAL_TO_WRITE_LOG_SECONDS
        End Function

        ''' <summary>
        ''' Check did we enter in this method more that value of intercal
        ''' </summary>
        ''' <param name="userId"></param>
        ''' <returns>True if we need to write log about mistaken Language in user settings. False we need do nothink</returns>
        Public Function CheckIfNeedWriteLogAboutBadLanguage(userId As Integer) As Boolean
            Dim result As Boolean = False

            ' The first call for a user only records the time and returns False. True comes only
            ' once more than the interval has passed, e.g. after 3601 seconds with the default.
            If UsersWithCorruptedEmail.ContainsKey(userId) Then
                Dim lastWriteDateOfLog As DateTime = UsersWithCorruptedEmail.Item(userId)
                Dim timeSpanOfPassedTime As TimeSpan = DateTime.Now.Subtract(lastWriteDateOfLog)
                If timeSpanOfPassedTime.TotalSeconds > Me.IntervalForWriteNextLogSecons Then
                    UsersWithCorruptedEmail(userId) = DateTime.Now
                    result = True
                End If
            Else
                UsersWithCorruptedEmail.Add(userId, DateTime.Now)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Check if user email have corrupted address and if it was more then intervall define if needwwrote the log about it. nly if it
        ''' </summary>
        ''' <param name="userId"></param>
        ''' <param name="email"></param>
        ''' <param name="needWriteLog"></param>
        ''' <returns></returns>
        Public Function CheckEmail(userId As Integer, email As String, ByRef needWriteLog As Boolean) As TypeOfCorruptedEmail
            ' Flags combine: an empty address that ValidateEmail also rejects gives EmptyAddress
            ' Or CorruptedAddress, value 3.
            Dim checkAddressResult As TypeOfCorruptedEmail = TypeOfCorruptedEmail.NormalAddress
            If (String.IsNullOrEmpty(email)) Then checkAddressResult = TypeOfCorruptedEmail.EmptyAddress
            If Not Web.ValidateEmail(email) Then checkAddressResult = checkAddressResult Or TypeOfCorruptedEmail.CorruptedAddress

            If checkAddressResult <> TypeOfCorruptedEmail.NormalAddress Then   ' there are some problem with this address, we write log not more often than IntervalForWriteNextLogSecons

                If UsersWithCorruptedEmail.ContainsKey(userId) Then
                    Dim lastWriteDateOfLog As DateTime = UsersWithCorruptedEmail.Item(userId)
                    Dim timeSpanOfPassedTime As TimeSpan = DateTime.Now.Subtract(lastWriteDateOfLog)
                    If timeSpanOfPassedTime.TotalSeconds > Me.IntervalForWriteNextLogSecons Then
                        UsersWithCorruptedEmail(userId) = DateTime.Now
                        ' needWriteLog is only ever set to True, so the caller must pass it in as
                        ' False.
                        needWriteLog = True
                    End If
                Else
                    UsersWithCorruptedEmail.Add(userId, DateTime.Now)
                End If
            Else   ' this email is OK this user have no bad emal address
                If checkAddressResult = TypeOfCorruptedEmail.NormalAddress Then
                    ' Removing the entry means a later bad address starts a new window, with no
                    ' log on its first sighting.
                    If UsersWithCorruptedEmail.ContainsKey(userId) Then UsersWithCorruptedEmail.Remove(userId)
                End If
            End If

            Return checkAddressResult
        End Function

#End Region 'Methods

#Region "Enums"

        ''' <summary>
        ''' NormalAddress is 0, so it means no flag is set.
        ''' </summary>
        <Flags>
        Public Enum TypeOfCorruptedEmail
            NormalAddress
            EmptyAddress = 1
            CorruptedAddress = 2
        End Enum

#End Region 'Enums

    End Class

End Namespace
