' Abstract provider for Model.Email.EmailMessage. Derived classes implement saving, loading in
' bulk or in batches for sending, and scheduling queries keyed by the model's nested Caller type.
' FromXml defers to the model type.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Email

Namespace Model.Providers.Email
    Public MustInherit Class EmailMessage
        Inherits ProviderBase(Of Model.Email.EmailMessage)

        Public MustOverride Function Save(emailMessage As Model.Email.EmailMessage) As Integer
        Public MustOverride Function LoadAll(ascOrder As Boolean, number As Integer) As GartaNiaObjectList(Of Model.Email.EmailMessage)
        Public MustOverride Function LoadForSend(numberOfItems As Integer) As GartaNiaObjectList(Of Model.Email.EmailMessage)
        ''' <summary>
        ''' Both scheduling members take a Caller, the type nested in Model.Email.EmailMessage.
        ''' MarkScheduledReadyToSend is a Sub and reports no result to the caller.
        ''' </summary>
        Public MustOverride Sub MarkScheduledReadyToSend(callerId As Model.Email.EmailMessage.Caller)
        Public MustOverride Function ExistScheduledMessages(callerId As Model.Email.EmailMessage.Caller) As Boolean
        Public MustOverride Function LoadWorkflowEmailsForSend() As GartaNiaObjectList(Of Model.Email.EmailMessage)
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Email.EmailMessage
            Return Model.Email.EmailMessage.FromXml(Me.Provider, currentElement)
        End Function
    End Class
End Namespace
