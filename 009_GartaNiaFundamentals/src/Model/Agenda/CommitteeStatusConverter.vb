' Maps each CommitteeStatus to its localized label text and back, using the same three label keys
' in both directions.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Model.Agenda

    Public Class CommitteeStatusConverter
        Public Shared Function ConvertToString(value As CommitteeStatus) As String
            If value = CommitteeStatus.Active Then
                Return Label.GetLabel("@General_Active")
            ElseIf value = CommitteeStatus.Inactive Then
                Return Label.GetLabel("@Agenda_Inactive")
            ElseIf value = CommitteeStatus.Discontinued Then
                Return Label.GetLabel("@Agenda_Discontinued")
            End If
        End Function

        Public Shared Function ConvertToCommitteeStatus(value As String) As CommitteeStatus
            ' Matching is exact string equality against the current label text, so differently
            ' cased text or text in another language matches no branch.
            If value = Label.GetLabel("@General_Active") Then
                Return CommitteeStatus.Active
            ElseIf value = Label.GetLabel("@Agenda_Inactive") Then
                Return CommitteeStatus.Inactive
            ElseIf value = Label.GetLabel("@Agenda_Discontinued") Then
                Return CommitteeStatus.Discontinued
            End If
        End Function
    End Class

End Namespace
