' Turns agenda meeting status and agenda type enum values into display text by looking up a fixed
' label key through Label.GetLabel for each value; NotDefined and any value not listed give an
' empty string.
Namespace Model.Agenda
  Public Class AgendaMeetingConverter

    Public Shared Function StatusToString(ByVal status As AgendaMeetingStatus) As String
      If (status = AgendaMeetingStatus.NotDefined) Then
        Return String.Empty
      ElseIf (status = AgendaMeetingStatus.Created) Then
        Return Label.GetLabel("@General_Created")
      ElseIf (status = AgendaMeetingStatus.AgendaLocked) Then
        Return Label.GetLabel("@Agenda_Locked")
      ElseIf (status = AgendaMeetingStatus.AppendixLocked) Then
        Return Label.GetLabel("@Agenda_AppendixLocked")
      ElseIf (status = AgendaMeetingStatus.MeetingStarted) Then
        Return Label.GetLabel("@Agenda_MeetingStarted")
      ElseIf (status = AgendaMeetingStatus.MeetingEnded) Then
        Return Label.GetLabel("@Agenda_MeetingEnded")
      ElseIf (status = AgendaMeetingStatus.MinutesLocked) Then
        Return Label.GetLabel("@Agenda_MinutesLocked")
      ElseIf (status = AgendaMeetingStatus.MeetingCancelled) Then
        Return Label.GetLabel("@Agenda_MeetingCancelled")
      Else
        Return String.Empty
      End If
    End Function

    ''' <summary>
    ''' Uses the same mapping pattern as StatusToString, but for agenda types, so an unlisted value
    ''' also gives an empty string rather than an error.
    ''' </summary>
    Public Shared Function AgendaTypeToString(ByVal agendaType As AgendaMeetingAgendaType) As String
      Select Case agendaType
        Case AgendaMeetingAgendaType.NotDefined
          Return String.Empty
        Case AgendaMeetingAgendaType.Planned
          Return Label.GetLabel("@Agenda_Planned")
        Case AgendaMeetingAgendaType.Agenda
          Return Label.GetLabel("@agenda_agendasystem")
        Case AgendaMeetingAgendaType.Appendix
          Return Label.GetLabel("@Agenda_Appendix")
        Case AgendaMeetingAgendaType.Minutes
          Return Label.GetLabel("@Agenda_Minutes")
        Case Else
          Return String.Empty
      End Select
    End Function

  End Class

End Namespace
