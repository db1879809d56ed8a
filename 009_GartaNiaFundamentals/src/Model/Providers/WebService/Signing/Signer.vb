' Routes signer persistence through the web service. Each call builds a Provider.Request with
' named parameters, runs the signer Job for that operation and reads the reply. Save returns the
' reply converted to Integer, while SaveStatus and Delete only send their request. Loads rebuild
' either one signer or a GartaNiaObjectList of signers from the returned XML.
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService.Signing
  Public Class Signer
    Inherits Providers.Signing.Signer

    Public Sub New(provider As Providers.WebService.Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Providers.WebService.Provider
      Get
        Return CType(Me.Provider, Providers.WebService.Provider)
      End Get
    End Property

    Public Overrides Function Save(signer As Model.Signing.Signer) As Integer
      Dim request As New Provider.Request()

      request.Parameters.Add("signer", signer.ToXmlString())
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerSave, request)

      ' The reply text is converted to Integer implicitly, so a reply of "17" returns 17 and
      ' non-numeric text raises InvalidCastException.
      Return response.ToString()
    End Function

    Public Overrides Sub SaveStatus(internalSignerId As Integer, status As SigningEnums.SignerStatus, rejectedReason As String)
      Dim request As New Provider.Request()

      request.Parameters.Add("internalSignerId", internalSignerId)
      ' The status enum is sent as its underlying integer value, not as its name.
      request.Parameters.Add("status", CInt(status))
      request.Parameters.Add("rejectedReason", rejectedReason)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerSaveStatus, request)

    End Sub

    Public Overrides Sub Delete(internalSignerId As Integer)
      Dim request As New Provider.Request()

      request.Parameters.Add("internalSignerId", internalSignerId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerDelete, request)

    End Sub

    Public Overrides Function LoadById(internalSignerId As Integer) As Model.Signing.Signer
      Dim request As New Provider.Request()

      request.Parameters.Add("internalSignerId", internalSignerId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerLoadById, request)

      ' Nothing is returned when the server reply is null; otherwise the reply is parsed as one
      ' XML element into a signer.
      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Return Model.Signing.Signer.FromXml(Me.Provider, response.ToXmlElement())
      End If

    End Function

    Public Overrides Function LoadByEnvelope(internalEnvelopeId As Integer) As Model.GartaNiaObjectList(Of Model.Signing.Signer)
      Dim request As New Provider.Request()

      request.Parameters.Add("internalEnvelopeId", internalEnvelopeId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerLoadByEnvelope, request)

      ' A null reply gives Nothing, not an empty list.
      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Dim resultList As New Model.GartaNiaObjectList(Of Model.Signing.Signer)()
        Return resultList.FromXmlString(Me.Provider.Signer, response.ToString())
      End If

    End Function
  End Class
End Namespace
