Namespace Model.Providers.WebService.Agenda
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class AgendaMeeting

        Public Overrides Sub EmailNotification_SaveForSend(ByVal meetingId As Integer, userIdList As String, publishedDocumentType As GartaNia.Fundamentals.Enums.NodeType)
            Throw New NotImplementedException("EmailNotification_SaveForSend is not implemented in WebServiceProvider")
        End Sub

        Public Overrides Function EmailNotification_LoadForSend() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.EmailNotification)
            Throw New NotImplementedException("EmailNotification_LoadForSend is not implemented in WebServiceProvider")
        End Function

        Public Overrides Sub EmailNotification_DeleteSentItems(ByVal idList As String)
            Throw New NotImplementedException("EmailNotification_DeleteSentItems is not implemented in WebServiceProvider")
        End Sub

    End Class
End Namespace
