' Creates signing-API accounts and loads the current installation's account, turning the API's
' JSON into the Fundamentals Signing.Account model. CreateAccount builds an AccountEntity and
' posts it through CommonMethods.ExecuteApiRequest, using the URL parts and access key the caller
' passes in. It returns the raw response joined to the request URL. GetAccountById fetches the
' account by the shared CommonMethods.InstallationId and deserializes it.
' ConvertAccountEntityToAccount then creates the model for the given provider and copies fields
' onto it through UpdateAccount.
Imports Newtonsoft.Json
Imports SigningEnums
Imports GartaNia.Fundamentals.Model.Signing
Imports SigningModel
Imports GartaNia.Fundamentals.Model
Imports System.Text

Public Class Account

    Private Const ACCOUNT_ENTITY_NAME As String = "accounts"

    ''' <summary>
    ''' Builds new settings on every access, with MaxDepth raised to Integer.MaxValue so nesting
    ''' depth never stops serialization or deserialization.
    ''' </summary>
    Private Shared ReadOnly Property Serializer As JsonSerializerSettings
        Get
            Return New JsonSerializerSettings With {.MaxDepth = Integer.MaxValue}
        End Get
    End Property

    ''' <summary>
    ''' creates a new account with the given api key
    ''' </summary>
    Public Shared Function CreateAccount(signingApiBaseURL As String, signingApiAccessAccount As String, signingApiAccessKey As String, apiKey As Guid, installationId As String, accountName As String) As String
        Dim newAccount As New AccountEntity
        newAccount.APIKey = apiKey
        ' CInt runs before the Try block, so a non-numeric installationId throws a plain
        ' conversion exception without the diagnostic message built below.
        newAccount.Account = CInt(installationId)
        newAccount.Name = accountName
        ' New accounts start with 10 credits; the value is fixed here, not taken from a parameter.
        newAccount.Credits = 10
        Dim requestUrlString As String
        Dim jsonAccount As String
        ' Plain concatenation adds no separator, so signingApiBaseURL must end with one: base
        ' "<api>/" plus account "1234" yields "<api>/1234/accounts".
        requestUrlString = signingApiBaseURL + signingApiAccessAccount + "/accounts"
        jsonAccount = JsonConvert.SerializeObject(newAccount, Serializer)
        Dim result As String
        Try
            result = CommonMethods.ExecuteApiRequest(requestUrlString, signingApiAccessKey, CommonMethods.RequestMethod.Post, jsonAccount)
            ' Callers receive the response body and the URL in one string separated by "|||", and
            ' must split on that marker to get either part back.
            Return String.Concat(result, "|||", requestUrlString)
        Catch ex As Exception
            ' Any failure, including the SigningApiException raised by ExecuteApiRequest, is
            ' wrapped in a plain Exception whose message lists the inputs; the original stays as
            ' InnerException, so its error code is still reachable.
            Dim innerExText As New StringBuilder
            innerExText.AppendLine("Exception in method CreateAccount with next conditionals:")
            innerExText.AppendLine(String.Format("RequestUrlString: {0}", requestUrlString))
            innerExText.AppendLine(String.Format("signingApiAccessAccount: {0}", signingApiAccessAccount))
            ' The access key appears only as empty or "***", and the API key is always masked, so
            ' neither value reaches the message text.
            innerExText.AppendLine(String.Format("signingApiAccessKey: {0}", If(String.IsNullOrEmpty(signingApiAccessKey), String.Empty, "***")))
            innerExText.AppendLine(String.Format("apiKey: {0}", "***"))
            innerExText.AppendLine(String.Format("installationId: {0}", installationId.ToString()))
            innerExText.AppendLine(String.Format("accountName: {0}", accountName))
            Throw New Exception(innerExText.ToString, ex)
        End Try
    End Function

    Public Shared Function GetAccountById(provider As GartaNia.Fundamentals.Model.Provider) As GartaNia.Fundamentals.Model.Signing.Account
        Dim entity As AccountEntity
        ' The id comes from the shared CommonMethods.InstallationId as it stands at the moment of
        ' this call.
        Dim result As String = CommonMethods.ExecuteApiRequest_GetObject(ACCOUNT_ENTITY_NAME, CStr(CommonMethods.InstallationId))
        If Not String.IsNullOrEmpty(result) Then
            entity = JsonConvert.DeserializeObject(Of AccountEntity)(result, Serializer)
        End If
        ' An empty response leaves entity as Nothing, which ConvertAccountEntityToAccount turns
        ' into a Nothing result rather than an error.
        Return ConvertAccountEntityToAccount(provider, entity)
    End Function

    ''' <summary>
    ''' Returns Nothing for a missing entity; otherwise asks the model's Create factory for an
    ''' account bound to the provider and fills it from the entity.
    ''' </summary>
    Private Shared Function ConvertAccountEntityToAccount(accountProvider As GartaNia.Fundamentals.Model.Provider, entity As AccountEntity) As GartaNia.Fundamentals.Model.Signing.Account
        If entity Is Nothing Then
            Return Nothing
        Else
            Dim signingAccount As GartaNia.Fundamentals.Model.Signing.Account = GartaNia.Fundamentals.Model.Signing.Account.Create(accountProvider)
            UpdateAccount(signingAccount, entity)
            Return signingAccount
        End If
    End Function

    ''' <summary>
    ''' Copies the entity's Account number into cph, plus id, last access, name, type, credits and
    ''' API key; LastAccess is read through .Value.
    ''' </summary>
    Private Shared Sub UpdateAccount(ByRef target As GartaNia.Fundamentals.Model.Signing.Account, entity As AccountEntity)
        If (entity) IsNot Nothing AndAlso (entity) IsNot Nothing Then
            target.cph = entity.Account
            target.AccountId = entity.AccountId
            target.LastAccess = entity.LastAccess.Value
            target.Name = entity.Name
            target.AccountType = entity.AccountType
            target.Credits = entity.Credits
            target.APIKey = entity.APIKey
        End If
    End Sub

End Class
