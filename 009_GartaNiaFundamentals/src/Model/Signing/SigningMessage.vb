' Models a signing message (title, subject, body, type, disabled flag and a Guid identifier) with
' XML round trip and persistence calls forwarded to provider.SigningMessage. The constructor is
' private, so instances come from Create or FromXml. LoadById runs on a clone of a web-service
' provider and disposes that clone afterwards, while other providers are used directly.
' IsMessageTooLong checks text against the 4000-character body limit.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Signing
  <System.Diagnostics.DebuggerDisplay("MessageId-{MessageId}; MessageTypeId-{MessageTypeId}; Title-{Title}")> _
  Public Class SigningMessage
    Inherits Model.GartaNiaObject

    ''' <summary>
    ''' The limit used by IsMessageTooLong; nothing in this class enforces it on Body.
    ''' </summary>
    Public Const MaximumBodyLenght As Integer = 4000

#Region " Constructor / Create / Clone "
    Private Sub New(provider As Model.Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As Model.Signing.SigningMessage
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
      Return New Model.Signing.SigningMessage(provider)
    End Function
#End Region

#Region " Properties "
    Public Property MessageId As Integer

    Public Property MessageTypeId As MessageType

    Public Property Title As String

    Public Property Subject As String

    Public Property Body As String
    Public Property Disabled As Boolean
    Public Property MessageIdentifier As System.Guid
#End Region

#Region " Methods "
    ''' <summary>
    ''' Every attribute is written, including empty ones. The message type is stored as its integer
    ''' value and is cast back in FromXml.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element = MyBase.ToXml(parentElement)
      SetAttribute(element, "messageId", Me.MessageId)
      SetAttribute(element, "messageType", CInt(Me.MessageTypeId))
      SetAttribute(element, "title", Me.Title)
      SetAttribute(element, "subject", Me.Subject)
      SetAttribute(element, "body", Me.Body)
      SetAttribute(element, "disabled", Me.Disabled)
      SetAttribute(element, "messageIdentifier", Me.MessageIdentifier)
      Return element
    End Function

    ''' <summary>
    ''' Throws ArgumentException unless the element is named SigningMessage, then fills every
    ''' property from attributes in one initializer.
    ''' </summary>
    Public Overloads Shared Function FromXml(provider As Model.Provider, currentElement As System.Xml.XmlElement) As Model.Signing.SigningMessage
      If currentElement.Name <> GetType(SigningMessage).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element " & _
          "in the XML is not correct. Expected: {0}. Was {1}.", GetType(SigningMessage).Name, currentElement.Name))
      End If

      Return New SigningMessage(provider) With {.MessageId = SerializableObject.GetInteger(currentElement, "messageId"), _
                                                .MessageTypeId = CType(SerializableObject.GetInteger(currentElement, "messageType"), MessageType), _
                                                .Title = SerializableObject.GetString(currentElement, "title"), _
                                                .Subject = SerializableObject.GetString(currentElement, "subject"), _
                                                .Body = SerializableObject.GetString(currentElement, "body"), _
                                                .Disabled = SerializableObject.GetBoolean(currentElement, "disabled"), _
                                                .MessageIdentifier = SerializableObject.GetGuid(currentElement, "messageIdentifier")}
    End Function

#End Region

#Region " Shared Methods "
    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of Model.Signing.SigningMessage)
      If (provider Is Nothing) Then Throw New ArgumentException("provider is nothing")
      Return provider.SigningMessage.LoadAll()
    End Function

    Public Shared Function LoadById(provider As Provider, ByVal id As Integer) As SigningMessage
      If (provider Is Nothing) Then Throw New ArgumentException("provider is nothing")

      Dim newProvider As Model.Provider = Nothing
      ' A web-service provider is cloned so the lookup runs on its own instance and does not use
      ' the caller's.
      If (TypeOf provider Is Model.Providers.WebService.Provider) Then
        newProvider = CType(provider, Model.Providers.WebService.Provider).Clone
      Else
        newProvider = provider
      End If

      Dim ret As SigningMessage
      Try
        If (newProvider IsNot Nothing) Then ret = newProvider.SigningMessage.LoadById(id)
      Finally
        ' Only the clone is disposed; the identity check ensures a caller's provider that was used
        ' directly is never disposed.
        If (newProvider IsNot Nothing) AndAlso (newProvider IsNot provider) Then newProvider.Dispose()
        newProvider = Nothing
      End Try

      Return ret
    End Function

    Public Shared Function Save(provider As Provider, message As SigningMessage) As Int32
      If (provider Is Nothing) Then Throw New ArgumentException("provider is nothing")
      Return provider.SigningMessage.Save(message)
    End Function

    Public Shared Sub Delete(provider As Provider, ByVal messageId As Int32)
      If (provider Is Nothing) Then Throw New ArgumentException("provider is nothing")
      provider.SigningMessage.Delete(messageId)
    End Sub

    Public Shared Function IsUsed(provider As Provider, ByVal messageId As Int32) As Boolean
      If (provider Is Nothing) Then Throw New ArgumentException("provider is nothing")
      Return provider.SigningMessage.IsUsed(messageId)
    End Function

    ''' <summary>
    ''' Note the argument order: title first, then message id, passed through unchanged.
    ''' </summary>
    Public Shared Function CheckkName(provider As Provider, ByVal title As String, ByVal messageId As Integer) As Boolean
      If (provider Is Nothing) Then Throw New ArgumentException("provider is nothing")
      Return provider.SigningMessage.CheckName(title, messageId)
    End Function

    ''' <summary>
    ''' Null or empty text is never too long. A 4000-character body passes, and 4001 characters
    ''' returns True.
    ''' </summary>
    Public Shared Function IsMessageTooLong(ByVal message As String) As Boolean
      If String.IsNullOrEmpty(message) Then
        Return False
      Else
        Return message.Length > MaximumBodyLenght
      End If
    End Function
#End Region

  End Class
End Namespace
