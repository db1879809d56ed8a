' Carries signer-role operations to the web service: saving, deleting, loading by id, loading all
' or by role type, and three checks scoped to a role type. Every method builds a Provider.Request,
' adds its arguments under fixed keys and runs the matching Job through WebServiceProvider. Load
' methods parse the XML reply into one role or a GartaNiaObjectList and give Nothing when the
' server returns null. The check methods convert the reply text to Boolean.
Imports GartaNia.Fundamentals.Model.Providers.Signing
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService.Signing
  Public Class SignerRole
    Inherits Providers.Signing.SignerRole

    Public Sub New(provider As Providers.WebService.Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Providers.WebService.Provider
      Get
        Return CType(Me.Provider, Providers.WebService.Provider)
      End Get
    End Property

    Public Overrides Function Save(signerRole As Model.Signing.SignerRole) As Integer
      Dim request As New Provider.Request()

      ' The whole role is serialized into one XML string and sent under a single key.
      request.Parameters.Add("signerRole", signerRole.ToXmlString())
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerRoleSave, request)

      ' Relies on implicit conversion of the reply text to Integer, so non-numeric text raises
      ' InvalidCastException.
      Return response.ToString()
    End Function

    Public Overrides Sub Delete(signerRoleId As Integer)
      Dim request As New Provider.Request()

      request.Parameters.Add("signerRoleId", signerRoleId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerRoleDelete, request)

    End Sub

    Public Overrides Function LoadById(signerRoleId As Integer) As Model.Signing.SignerRole
      Dim request As New Provider.Request()

      request.Parameters.Add("signerRoleId", signerRoleId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerRoleLoadById, request)

      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Return Model.Signing.SignerRole.FromXml(Me.Provider, response.ToXmlElement())
      End If

    End Function

    ''' <summary>
    ''' Sends a request with no parameters, so the Job alone determines which roles come back.
    ''' </summary>
    Public Overrides Function LoadAll() As Model.GartaNiaObjectList(Of Model.Signing.SignerRole)
      Dim request As New Provider.Request()

      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerRoleLoadAll, request)

      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Dim resultList As New Model.GartaNiaObjectList(Of Model.Signing.SignerRole)()
        Return resultList.FromXmlString(Me.Provider.SignerRole, response.ToString())
      End If

    End Function

    Public Overrides Function LoadByRoleType(roleTypeId As Integer, loadOnlySigners As Boolean) As Model.GartaNiaObjectList(Of Model.Signing.SignerRole)
      Dim request As New Provider.Request()

      request.Parameters.Add("roleTypeId", roleTypeId)
      ' This method does no filtering of its own; the flag is only forwarded with the request.
      request.Parameters.Add("loadOnlySigners", loadOnlySigners)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerRoleLoadByRoleType, request)

      If response.ServerReturnedNull() Then
        Return Nothing
      Else
        Dim resultList As New Model.GartaNiaObjectList(Of Model.Signing.SignerRole)()
        Return resultList.FromXmlString(Me.Provider.SignerRole, response.ToString())
      End If
    End Function

    ''' <summary>
    ''' Sends the role id, the role type id and the candidate name to the name-check job, and
    ''' returns whatever answer comes back.
    ''' </summary>
    Public Overrides Function CheckName(signerRoleId As Integer, signerRoleTypeId As Integer, name As String) As Boolean
      Dim request As New Provider.Request()

      request.Parameters.Add("signerRoleId", signerRoleId)
      request.Parameters.Add("name", name)
      request.Parameters.Add("signerRoleTypeId", signerRoleTypeId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerRoleCheckName, request)

      ' A null reply counts as False. Otherwise the reply text is converted to Boolean: "True" or
      ' "1" gives True, and text that is neither boolean nor numeric raises InvalidCastException.
      If response.ServerReturnedNull() Then
        Return False
      Else
        Return response.ToString()
      End If
    End Function

    Public Overrides Function CheckLinkedPicker(signerRoleId As Integer, signerRoleTypeId As Integer, linkedPickerId As Integer) As Boolean
      Dim request As New Provider.Request()

      request.Parameters.Add("signerRoleId", signerRoleId)
      request.Parameters.Add("signerRoleTypeId", signerRoleTypeId)
      request.Parameters.Add("linkedPickerId", linkedPickerId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerRoleCheckLinkedPicker, request)

      ' Uses the same conversion as CheckName: a null reply gives False, and otherwise the reply
      ' text decides.
      If response.ServerReturnedNull() Then
        Return False
      Else
        Return response.ToString()
      End If
    End Function

    Public Overrides Function CheckRole(signerRoleId As Integer, signerRoleTypeId As Integer, signerRole As SigningEnums.SignerRole) As Boolean
      Dim request As New Provider.Request()

      request.Parameters.Add("signerRoleId", signerRoleId)
      ' The role enum is sent as its integer value.
      request.Parameters.Add("signerRole", CInt(signerRole))
      request.Parameters.Add("signerRoleTypeId", signerRoleTypeId)
      Dim response = WebServiceProvider.Execute(Enums.Job.JobSignerRoleCheckRole, request)

      ' A null reply yields False. An unexpected reply text fails in the Boolean conversion rather
      ' than falling back to a default.
      If response.ServerReturnedNull() Then
        Return False
      Else
        Return response.ToString()
      End If
    End Function

  End Class
End Namespace
