' Handles signing messages through the web service. LoadAll and LoadById first check CacheExists
' and, when it is set, answer from SharedOfflineProvider without sending a request. Save, Delete,
' IsUsed and CheckName always go to the server: each builds a Provider.Request with named
' arguments and runs the matching Job. Load replies are parsed from XML, and the id and Boolean
' results are converted from the reply text.
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService.Signing
  Public Class SigningMessage
    Inherits Providers.Signing.SigningMessage

    Public Sub New(provider As Providers.WebService.Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Providers.WebService.Provider
      Get
        Return CType(Me.Provider, Providers.WebService.Provider)
      End Get
    End Property

    Public Overrides ReadOnly Property NodeType As Enums.NodeType
      Get
        Return Enums.NodeType.NodeTypeSigningMessage
      End Get
    End Property

    Public Overrides Function Save(message As Model.Signing.SigningMessage) As Integer
      Dim request As New Provider.Request()

      request.Parameters.Add("message", message.ToXmlString())
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSigningMessageSave, request)

      ' The reply text is converted to Integer implicitly, so non-numeric text raises
      ' InvalidCastException.
      Return response.ToString()
    End Function

    Public Overrides Function LoadAll() As Model.GartaNiaObjectList(Of Model.Signing.SigningMessage)
      ' When a cache is present the server is not contacted, so the result reflects the offline
      ' provider's data. Save and Delete in this class do not update that data.
      If Me.CacheExists Then
        Return Me.SharedOfflineProvider.SigningMessage.LoadAll()
      Else
        Dim request As New Provider.Request()

        Dim response = WebServiceProvider.Execute(Enums.Job.JobSigningMessageLoadAll, request)

        ' A null reply gives Nothing, not an empty list.
        If response.ServerReturnedNull() Then
          Return Nothing
        Else
          Dim resultList As New Model.GartaNiaObjectList(Of Model.Signing.SigningMessage)()
          Return resultList.FromXmlString(Me.Provider.SigningMessage, response.ToString())
        End If
      End If

    End Function

    Public Overrides Sub Delete(messageId As Integer)
      Dim request As New Provider.Request()

      request.Parameters.Add("messageId", messageId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSigningMessageDelete, request)

    End Sub

    Public Overrides Function LoadById(id As Integer) As Model.Signing.SigningMessage
      ' Follows the same cache-first rule as LoadAll, using the same id for both paths.
      If Me.CacheExists Then
        Return Me.SharedOfflineProvider.SigningMessage.LoadById(id)
      Else
        Dim request As New Provider.Request()

        request.Parameters.Add("id", id)
        Dim response = WebServiceProvider.Execute(Enums.Job.JobSigningMessageLoadById, request)

        If response.ServerReturnedNull() Then
          Return Nothing
        Else
          Return Model.Signing.SigningMessage.FromXml(Me.Provider, response.ToXmlElement())
        End If
      End If

    End Function

    Public Overrides Function IsUsed(id As Integer) As Boolean
      Dim request As New Provider.Request()

      request.Parameters.Add("id", id)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSigningMessageInUse, request)

      ' Nothing converts to False in a Boolean function, so a null reply means not used.
      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Return response.ToString()
      End If
    End Function

    Public Overrides Function CheckName(title As String, messageId As Integer) As Boolean
      Dim request As New Provider.Request()

      request.Parameters.Add("title", title)
      request.Parameters.Add("messageId", messageId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSigningMessageCheckName, request)

      ' A null reply is read as False; otherwise the reply text is converted to Boolean.
      If response.ServerReturnedNull() Then
        Return False
      Else
        Return response.ToString()
      End If
    End Function
  End Class
End Namespace
