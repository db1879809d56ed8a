' Two message-only exceptions nested in the partial Agenda class, one named for meetings and one
' for committees; callers can tell the cases apart only by their type.
Namespace Exceptions

Partial Public Class Agenda
    Public Class CannotFindAgendaMeetingException

        Inherits Exception
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

    End Class

    Public Class CannotFindAgendaCommitteeException

        Inherits Exception
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

    End Class

End Class
End Namespace
