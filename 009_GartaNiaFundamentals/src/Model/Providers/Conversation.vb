' Abstract provider for notification conversations: derived providers inherit the constructor
' wiring, and XML conversion hands each element and this provider to the model type's own FromXml.
Imports System.Xml

Namespace Model.Providers

  Public MustInherit Class Conversation
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Notification.Conversation)

#Region "Constructor(s)"

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As XmlElement) As GartaNia.Fundamentals.Model.Notification.Conversation
      Return GartaNia.Fundamentals.Model.Notification.Conversation.FromXml(Provider, currentElement)
    End Function

#End Region

  End Class

End Namespace
