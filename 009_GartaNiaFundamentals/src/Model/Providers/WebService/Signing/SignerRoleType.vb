' Sends signer-role-type operations to the web service: save, delete, load by id or load all, a
' usage check and a name check. Each method fills a Provider.Request with named arguments and runs
' the matching Job. Loads parse the XML reply. The two checks read the reply as Boolean and treat
' a null reply as False.
Namespace Model.Providers.WebService.Signing
  Public Class SignerRoleType
    Inherits Providers.Signing.SignerRoleType

    Public Sub New(provider As Providers.WebService.Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Providers.WebService.Provider
      Get
        Return CType(Me.Provider, Providers.WebService.Provider)
      End Get
    End Property

    Public Overrides Function Save(signerRoleType As Model.Signing.SignerRoleType) As Integer
      Dim request As New Provider.Request()

      request.Parameters.Add("signerRoleType", signerRoleType.ToXmlString())
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerRoleTypeSave, request)

      ' The reply text becomes the Integer result by implicit conversion, so non-numeric text
      ' raises InvalidCastException.
      Return response.ToString()
    End Function

    Public Overrides Sub Delete(signerRoleTypeId As Integer)
      Dim request As New Provider.Request()

      request.Parameters.Add("signerRoleTypeId", signerRoleTypeId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerRoleTypeDelete, request)

    End Sub

    Public Overrides Function LoadById(signerRoleTypeId As Integer) As Model.Signing.SignerRoleType
      Dim request As New Provider.Request()

      request.Parameters.Add("signerRoleTypeId", signerRoleTypeId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerRoleTypeLoadById, request)

      ' Only a non-null reply is parsed, and it is read as a single XML element.
      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Return Model.Signing.SignerRoleType.FromXml(Me.Provider, response.ToXmlElement())
      End If

    End Function

    Public Overrides Function LoadAll() As Model.GartaNiaObjectList(Of Model.Signing.SignerRoleType)
      Dim request As New Provider.Request()

      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerRoleTypeLoadAll, request)

      ' A null reply gives Nothing instead of an empty list.
      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Dim resultList As New Model.GartaNiaObjectList(Of Model.Signing.SignerRoleType)()
        Return resultList.FromXmlString(Me.Provider.SignerRoleType, response.ToString())
      End If

    End Function

    Public Overrides Function InUse(signerRoleTypeId As Integer) As Boolean
      Dim request As New Provider.Request()

      request.Parameters.Add("signerRoleTypeId", signerRoleTypeId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerRoleTypeInUse, request)

      ' Returning Nothing from a Boolean function yields False, so a null reply reads as not in
      ' use.
      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        ' Text such as "True" or "1" converts to True, while other text that is neither boolean
        ' nor numeric raises InvalidCastException.
        Return response.ToString()
      End If
    End Function

    Public Overrides Function CheckName(signerRoleTypeId As Integer, name As String) As Boolean
      Dim request As New Provider.Request()

      request.Parameters.Add("signerRoleTypeId", signerRoleTypeId)
      request.Parameters.Add("name", name)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerRoleTypeCheckName, request)

      ' A null reply is read as False.
      If response.ServerReturnedNull() Then
        Return False
      Else
        Return response.ToString()
      End If
    End Function
  End Class
End Namespace
