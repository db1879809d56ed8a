' Maps member attendance statuses to and from their label text, so that a status shown as text can
' be read back. Both directions use the same three label keys.
Namespace Model.Agenda
  Public Class AgendaMemberStatusConverter

    ''' <summary>
    ''' Any status other than these three falls through and returns Nothing, the default for a
    ''' String function.
    ''' </summary>
    Public Shared Function ConvertToString(ByVal value As AgendaMeetingMemberStatus) As String
      If (value = AgendaMeetingMemberStatus.Present) Then
        Return Label.GetLabel("@Agenda_Present")
      ElseIf (value = AgendaMeetingMemberStatus.Apologies) Then
        Return Label.GetLabel("@Agenda_Apologies")
      ElseIf (value = AgendaMeetingMemberStatus.Absent) Then
        Return Label.GetLabel("@Agenda_Absent")
      End If
    End Function

    ''' <summary>
    ''' Compares the text with what Label.GetLabel returns at the time of the call; text that
    ''' matches none of the three falls through to the default zero value of
    ''' AgendaMeetingMemberStatus.
    ''' </summary>
    Public Shared Function ConvertToMemberStatus(ByVal value As String) As AgendaMeetingMemberStatus
      If (value = Label.GetLabel("@Agenda_Present")) Then
        Return AgendaMeetingMemberStatus.Present
      ElseIf (value = Label.GetLabel("@Agenda_Apologies")) Then
        Return AgendaMeetingMemberStatus.Apologies
      ElseIf (value = Label.GetLabel("@Agenda_Absent")) Then
        Return AgendaMeetingMemberStatus.Absent
      End If
    End Function

  End Class

End Namespace
