Namespace Model.Providers.WebService
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class DigitalPostReceivedMessage

        Public Overrides Sub SaveMessageUUIdList(messageUUIdList As String)
            Throw New NotImplementedException("SaveMessageUUIdList is not implemented in WebServiceProvider")
        End Sub

        Public Overrides Sub Save(message As GartaNia.Fundamentals.Model.DigitalPost.DigitalPostReceivedMessage, importOnly As Boolean)
            Throw New NotImplementedException("Save is not implemented in WebServiceProvider")
        End Sub

    End Class
End Namespace
