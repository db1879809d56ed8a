' Stands in for the signing service's storage and rules: what it keeps for each account and how
' it answers each resource path of the API (accounts, settings, portal status, envelopes,
' envelope documents and their chunked content, tabs, signers, activity, SendGrid events).
' Records are kept as JSON objects with the signing model's field names.
Imports System.Collections.Specialized
Imports System.Security.Cryptography
Imports System.Text
Imports Newtonsoft.Json.Linq
Imports SigningEnums

Public Class SigningStore

    Public Class Reply
        Public Property Status As Integer = 200
        Public Property ContentType As String = "application/json; charset=utf-8"
        Public Property Body As Byte() = {}
    End Class

    Private ReadOnly _BaseUrl As String
    Private ReadOnly _AccessAccount As String
    Private ReadOnly _AccessKey As String
    Private ReadOnly _Settings As JObject
    Private ReadOnly _Lock As New Object()

    Private ReadOnly _Accounts As New Dictionary(Of String, JObject)
    Private ReadOnly _Envelopes As New Dictionary(Of Guid, JObject)
    Private ReadOnly _Documents As New Dictionary(Of Guid, JObject)
    Private ReadOnly _Contents As New Dictionary(Of Guid, IO.MemoryStream)
    Private ReadOnly _Tabs As New List(Of JObject)
    Private ReadOnly _Signers As New Dictionary(Of Guid, JObject)
    Private ReadOnly _Activities As New Dictionary(Of Guid, JArray)
    Private ReadOnly _Events As New JArray()

    Public Sub New(baseUrl As String, accessAccount As String, accessKey As String, settings As JObject)
        _BaseUrl = baseUrl
        _AccessAccount = accessAccount
        _AccessKey = accessKey
        _Settings = settings
    End Sub

    Public Function Handle(method As String, path As String, query As NameValueCollection, apiKey As String, body As String) As Reply
        SyncLock _Lock
            ' Empty segments come from the double slash some calls send ("envelopes/{id}//days/7/...").
            Dim segments As List(Of String) = path.Split("/"c).Where(Function(s) s.Length > 0).Select(Function(s) Uri.UnescapeDataString(s)).ToList()
            If segments.Count = 0 Then Return Failure(404, ErrorCodeType.UnknownException, "No resource.")

            Select Case segments(0).ToLowerInvariant()
                Case "signing"
                    ' signing/Ping and signing/dnversion/{version}/pingfromdn answer that the service is up.
                    Return Json(New JObject(New JProperty("Status", "OK"), New JProperty("Version", If(segments.Count > 2, segments(2), Nothing))))
                Case "sendgrid"
                    Return HandleEvents(method, body)
                Case "blobs"
                    Return HandleBlob(segments)
            End Select

            Dim account As String = segments(0)
            If segments.Count >= 2 AndAlso segments(1).ToLowerInvariant() = "accounts" AndAlso method = "POST" Then
                Return CreateAccount(account, apiKey, body)
            End If
            Dim accountRecord As JObject = Nothing
            If Not _Accounts.TryGetValue(account, accountRecord) Then
                Return Failure(403, ErrorCodeType.AccountNotFound, "The remote server returned an error: (403) Forbidden. No account " & account & ".")
            End If
            If String.IsNullOrEmpty(apiKey) OrElse Not String.Equals(apiKey, accountRecord.Value(Of String)("APIKey"), StringComparison.OrdinalIgnoreCase) Then
                Return Failure(401, ErrorCodeType.UnknownException, "The remote server returned an error: (401) Unauthorized.")
            End If
            accountRecord("LastAccess") = DateTime.Now

            Dim rest As List(Of String) = segments.Skip(2).ToList()
            If segments.Count < 2 Then Return Failure(404, ErrorCodeType.UnknownException, "No resource.")
            Select Case segments(1).ToLowerInvariant()
                Case "accounts"
                    Return Json(accountRecord)
                Case "settings"
                    Return GetSetting(rest)
                Case "signing"
                    ' signing/status: the portal of this stand-in is always operational.
                    Return Json(New JObject(New JProperty("Code", 0), New JProperty("Message", "Operational")))
                Case "envelopes"
                    Return HandleEnvelopes(CInt(accountRecord("Account")), method, rest, body)
                Case "envelopedocuments"
                    Return HandleDocuments(method, rest, body)
                Case "envelopedocumenttabs"
                    Return HandleTabs(method, body)
                Case "signers"
                    Return HandleSigners(method, rest, body)
            End Select
            Return Failure(404, ErrorCodeType.UnknownException, "No resource " & path & ".")
        End SyncLock
    End Function

#Region "Accounts and settings"

    Private Function CreateAccount(accessAccount As String, apiKey As String, body As String) As Reply
        If accessAccount <> _AccessAccount OrElse apiKey <> _AccessKey Then
            Return Failure(401, ErrorCodeType.UnknownException, "The remote server returned an error: (401) Unauthorized.")
        End If
        Dim record As JObject = JObject.Parse(body)
        If record("Account") Is Nothing OrElse record.Value(Of Integer)("Account") <= 0 OrElse record.Value(Of String)("APIKey") Is Nothing OrElse Guid.Parse(record.Value(Of String)("APIKey")) = Guid.Empty Then
            Return Failure(400, ErrorCodeType.AccountCreateBadRequest, "An account needs an installation number and an API key.")
        End If
        Dim key As String = record.Value(Of Integer)("Account").ToString()
        If _Accounts.ContainsKey(key) Then
            Return Failure(400, ErrorCodeType.AccountCreateBadRequest, "Account " & key & " exists already.")
        End If
        record("AccountId") = Guid.NewGuid()
        record("LastAccess") = DateTime.Now
        _Accounts(key) = record
        Return Json(record)
    End Function

    ''' <summary>settings/{name} or settings/{name}/language/{language}; a value for the language wins.</summary>
    Private Function GetSetting(rest As List(Of String)) As Reply
        If rest.Count = 0 Then Return Failure(404, ErrorCodeType.UnknownException, "No setting named.")
        Dim value As JToken = Nothing
        If rest.Count >= 3 Then value = _Settings(rest(0) & "/" & rest(2))
        If value Is Nothing Then value = _Settings(rest(0))
        If value Is Nothing Then Return Failure(404, ErrorCodeType.UnknownException, "No setting " & rest(0) & ".")
        Return Text(value.ToString())
    End Function

#End Region

#Region "Envelopes"

    Private Function HandleEnvelopes(account As Integer, method As String, rest As List(Of String), body As String) As Reply
        If rest.Count = 0 Then
            If method = "POST" Then
                Dim record As JObject = JObject.Parse(body)
                Dim id As Guid = NewIdIfEmpty(record, "EnvelopeId")
                record("Account") = account
                record("Status") = CInt(EnvelopeStatus.Created)
                record("SubStatus") = CInt(EnvelopeSubStatus.Uploading)
                record("Created") = DateTime.Now
                record("StatusDateTime") = DateTime.Now
                If record("UniqueId") Is Nothing OrElse record.Value(Of String)("UniqueId") = Guid.Empty.ToString() Then record("UniqueId") = Guid.NewGuid()
                _Envelopes(id) = record
                AddActivity(id, ActivityType.EnvelopeCreated, record.Value(Of String)("MessageSubject"))
                Return Json(record)
            End If
            Return Json(New JArray(_Envelopes.Values.Where(Function(e) e.Value(Of Integer)("Account") = account)))
        End If

        If rest(0).ToLowerInvariant() = "status" AndAlso method = "POST" Then
            ' {"envelopes": "id1,id2"}: the envelopes of this account among the ids.
            Dim ids As String() = JObject.Parse(body).Value(Of String)("envelopes").Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim found As New JArray()
            For Each text As String In ids
                Dim id As Guid
                Dim record As JObject = Nothing
                If Guid.TryParse(text.Trim(), id) AndAlso _Envelopes.TryGetValue(id, record) AndAlso record.Value(Of Integer)("Account") = account Then found.Add(record)
            Next
            Return Json(found)
        End If

        Dim envelopeId As Guid
        Dim envelope As JObject = Nothing
        If Not Guid.TryParse(rest(0), envelopeId) OrElse Not _Envelopes.TryGetValue(envelopeId, envelope) OrElse envelope.Value(Of Integer)("Account") <> account Then
            ' signedpdfurl is also asked for an envelope document's id.
            If rest.Count = 2 AndAlso rest(1).ToLowerInvariant() = "signedpdfurl" AndAlso _Documents.ContainsKey(envelopeId) Then Return Text(_BaseUrl & "blobs/" & envelopeId.ToString())
            Return Failure(404, ErrorCodeType.EnvelopeNotFound, "Envelope " & rest(0) & " not found.")
        End If

        If rest.Count = 1 Then
            Select Case method
                Case "GET"
                    Return Json(envelope)
                Case "PUT"
                    Merge(envelope, JObject.Parse(body), "EnvelopeId", "Account", "Status", "SubStatus", "Created")
                    Return Json(envelope)
                Case "DELETE"
                    _Envelopes.Remove(envelopeId)
                    _Activities.Remove(envelopeId)
                    For Each document As Guid In _Documents.Where(Function(d) d.Value.Value(Of String)("EnvelopeId") = envelopeId.ToString()).Select(Function(d) d.Key).ToList()
                        _Documents.Remove(document)
                        _Contents.Remove(document)
                    Next
                    For Each signer As Guid In _Signers.Where(Function(s) s.Value.Value(Of String)("EnvelopeId") = envelopeId.ToString()).Select(Function(s) s.Key).ToList()
                        _Signers.Remove(signer)
                    Next
                    Return Text(String.Empty)
            End Select
        End If

        Select Case rest(1).ToLowerInvariant()
            Case "status"
                If method = "PUT" Then
                    Dim update As JObject = JObject.Parse(body)
                    envelope("Status") = update("Status")
                    envelope("SubStatus") = update("SubStatus")
                    envelope("StatusText") = update("StatusText")
                    envelope("StatusDateTime") = DateTime.Now
                    If update.Value(Of Integer?)("SubStatus") = CInt(EnvelopeSubStatus.Voided) Then AddActivity(envelopeId, ActivityType.EnvelopeVoided, update.Value(Of String)("StatusText"))
                End If
                Return Json(envelope)
            Case "activity"
                Return Json(If(_Activities.ContainsKey(envelopeId), _Activities(envelopeId), New JArray()))
            Case "signedpdfurl"
                Return Text(_BaseUrl & "blobs/" & envelopeId.ToString())
            Case "days"
                ' days/{n}/reactivate or days/{n}/extendDeadline
                Dim days As Integer
                If rest.Count < 4 OrElse Not Integer.TryParse(rest(2), days) OrElse days <= 0 Then
                    Return Failure(400, ErrorCodeType.EnvelopeReactivateDaysIncorrectBadRequest, "The number of days must be positive.")
                End If
                If rest(3).ToLowerInvariant() = "reactivate" Then
                    envelope("SignExpireDate") = DateTime.Today.AddDays(days)
                    envelope("Status") = CInt(EnvelopeStatus.Running)
                    envelope("SubStatus") = CInt(EnvelopeSubStatus.Started)
                    envelope("StatusDateTime") = DateTime.Now
                    AddActivity(envelopeId, ActivityType.EnvelopeReactivated, days.ToString())
                Else
                    Dim expires As DateTime = If(envelope.Value(Of DateTime?)("SignExpireDate"), DateTime.Today)
                    envelope("SignExpireDate") = expires.AddDays(days)
                    AddActivity(envelopeId, ActivityType.SigningExpireDateExtended, days.ToString())
                End If
                Return Json(envelope)
        End Select
        Return Failure(404, ErrorCodeType.UnknownException, "No envelope resource " & rest(1) & ".")
    End Function

    Private Sub AddActivity(envelopeId As Guid, type As ActivityType, value As String, Optional details As String = Nothing)
        If Not _Activities.ContainsKey(envelopeId) Then _Activities(envelopeId) = New JArray()
        _Activities(envelopeId).Add(New JObject(New JProperty("Type", CInt(type)), New JProperty("Value", value), New JProperty("Details", details), New JProperty("ActionDate", DateTime.Now)))
    End Sub

#End Region

#Region "Envelope documents, their content and tabs"

    Private Function HandleDocuments(method As String, rest As List(Of String), body As String) As Reply
        If rest.Count = 0 AndAlso method = "GET" Then
            Return Json(New JArray(_Documents.Values))
        End If
        If method = "POST" Then
            ' envelopedocuments/blank: a new document of a known envelope.
            Dim record As JObject = JObject.Parse(body)
            Dim envelopeId As Guid
            If Not Guid.TryParse(record.Value(Of String)("EnvelopeId"), envelopeId) OrElse Not _Envelopes.ContainsKey(envelopeId) Then
                Return Failure(404, ErrorCodeType.EnvelopeNotFound, "Envelope " & record.Value(Of String)("EnvelopeId") & " not found.")
            End If
            Dim documentId As Guid = Guid.NewGuid()
            record("DocumentId") = documentId
            TakeContent(documentId, record)
            _Documents(documentId) = record
            Return Json(record)
        End If

        Dim id As Guid
        Dim document As JObject = Nothing
        If rest.Count = 0 OrElse Not Guid.TryParse(rest(0), id) OrElse Not _Documents.TryGetValue(id, document) Then
            Return Failure(404, ErrorCodeType.EnvelopeDocumentNotFound, "Envelope document not found.")
        End If
        If rest.Count = 1 Then
            Select Case method
                Case "PUT"
                    Dim update As JObject = JObject.Parse(body)
                    Merge(document, update, "DocumentId")
                    TakeContent(id, document)
                    Return Json(document)
                Case "DELETE"
                    _Documents.Remove(id)
                    _Contents.Remove(id)
                    Return Text(String.Empty)
                Case Else
                    Return Json(document)
            End Select
        End If
        Select Case rest(1).ToLowerInvariant()
            Case "bloburl", "signedbloburl"
                Return Text(_BaseUrl & "blobs/" & id.ToString())
            Case "content"
                Return AddChunk(id, document, JObject.Parse(body))
        End Select
        Return Failure(404, ErrorCodeType.UnknownException, "No document resource " & rest(1) & ".")
    End Function

    ''' <summary>Content sent inline as DocumentBase64 replaces the stored content and is not kept in the record.</summary>
    Private Sub TakeContent(documentId As Guid, record As JObject)
        Dim base64 As String = record.Value(Of String)("DocumentBase64")
        If Not String.IsNullOrEmpty(base64) Then
            _Contents(documentId) = New IO.MemoryStream()
            Dim bytes As Byte() = Convert.FromBase64String(base64)
            _Contents(documentId).Write(bytes, 0, bytes.Length)
        End If
        record.Remove("DocumentBase64")
        record.Remove("Content")
    End Sub

    ''' <summary>
    ''' One chunk of an upload: its MD5 must match its bytes, it must start where the stored content
    ''' ends (a chunk already stored is a duplicate), and the last chunk's full MD5 must match the whole.
    ''' </summary>
    Private Function AddChunk(documentId As Guid, document As JObject, chunk As JObject) As Reply
        Dim bytes As Byte() = If(chunk("Content") Is Nothing OrElse chunk("Content").Type = JTokenType.Null, New Byte() {}, Convert.FromBase64String(chunk.Value(Of String)("Content")))
        If Md5(bytes) <> chunk.Value(Of String)("Md5") Then
            Return Failure(400, ErrorCodeType.EnvelopeDocumentChunkCheckSumNotValidBadRequest, "The chunk's MD5 does not match its content.")
        End If
        If Not _Contents.ContainsKey(documentId) Then _Contents(documentId) = New IO.MemoryStream()
        Dim content As IO.MemoryStream = _Contents(documentId)
        Dim start As Long = chunk.Value(Of Long)("ChunkStart")
        If start < content.Length Then
            Return Failure(400, ErrorCodeType.EnvelopeDocumentChunkDuplicateBadRequest, "The chunk starting at " & start & " is stored already.")
        End If
        If start <> content.Length OrElse chunk.Value(Of Long)("ChunkEnd") <> start + bytes.Length Then
            Return Failure(400, ErrorCodeType.EnvelopeDocumentChunkRangeInvalidBadRequest, "The chunk range does not follow the stored content.")
        End If
        content.Write(bytes, 0, bytes.Length)
        If chunk.Value(Of Boolean)("IsLastChunk") AndAlso Md5(content.ToArray()) <> chunk.Value(Of String)("FullMd5") Then
            _Contents.Remove(documentId)
            Return Failure(400, ErrorCodeType.EnvelopeDocumentCheckSumNotValidBadRequest, "The document's MD5 does not match its content.")
        End If
        Dim answer As JObject = CType(chunk.DeepClone(), JObject)
        answer.Remove("Content")
        answer("DocumentId") = documentId
        answer("EnvelopeId") = document("EnvelopeId")
        Return Json(answer)
    End Function

    Private Shared Function Md5(bytes As Byte()) As String
        Using hasher As MD5 = System.Security.Cryptography.MD5.Create()
            Return Convert.ToBase64String(hasher.ComputeHash(bytes))
        End Using
    End Function

    Private Function HandleBlob(segments As List(Of String)) As Reply
        Dim id As Guid
        If segments.Count < 2 OrElse Not Guid.TryParse(segments(1), id) Then Return Failure(404, ErrorCodeType.EnvelopeDocumentNotFound, "No blob.")
        ' An envelope's blob is its first document.
        If _Envelopes.ContainsKey(id) Then
            id = _Documents.Where(Function(d) d.Value.Value(Of String)("EnvelopeId") = id.ToString()).Select(Function(d) d.Key).FirstOrDefault()
        End If
        If Not _Contents.ContainsKey(id) Then Return Failure(404, ErrorCodeType.EnvelopeDocumentNotFound, "No content for " & segments(1) & ".")
        Return New Reply With {.ContentType = "application/pdf", .Body = _Contents(id).ToArray()}
    End Function

    Private Function HandleTabs(method As String, body As String) As Reply
        If method = "POST" Then
            Dim tab As JObject = JObject.Parse(body)
            tab("TabId") = _Tabs.Count + 1
            _Tabs.Add(tab)
            Return Json(tab)
        End If
        Return Json(New JArray(_Tabs))
    End Function

#End Region

#Region "Signers and events"

    Private Function HandleSigners(method As String, rest As List(Of String), body As String) As Reply
        If rest.Count = 0 Then
            If method = "POST" Then
                Dim record As JObject = JObject.Parse(body)
                Dim envelopeId As Guid
                If Not Guid.TryParse(record.Value(Of String)("EnvelopeId"), envelopeId) OrElse Not _Envelopes.ContainsKey(envelopeId) Then
                    Return Failure(404, ErrorCodeType.EnvelopeNotFound, "Envelope " & record.Value(Of String)("EnvelopeId") & " not found.")
                End If
                Dim id As Guid = NewIdIfEmpty(record, "SignerId")
                record("Status") = CInt(SignerStatus.Created)
                _Signers(id) = record
                Return Json(record)
            End If
            Return Json(New JArray(_Signers.Values))
        End If

        Dim signerId As Guid
        Dim signer As JObject = Nothing
        If Not Guid.TryParse(rest(0), signerId) OrElse Not _Signers.TryGetValue(signerId, signer) Then
            Return Failure(404, ErrorCodeType.UnknownException, "Signer " & rest(0) & " not found.")
        End If
        Dim envelopeOfSigner As Guid
        Guid.TryParse(signer.Value(Of String)("EnvelopeId"), envelopeOfSigner)
        Dim action As String = If(rest.Count > 1, rest(1).ToLowerInvariant(), String.Empty)
        Select Case method
            Case "GET"
                Return Json(signer)
            Case "DELETE"
                _Signers.Remove(signerId)
                AddActivity(envelopeOfSigner, ActivityType.SignerDeleted, signer.Value(Of String)("Email"))
                Return Text(String.Empty)
            Case "PUT"
                Select Case action
                    Case String.Empty
                        Merge(signer, JObject.Parse(body), "SignerId", "EnvelopeId")
                    Case "replace"
                        Merge(signer, JObject.Parse(body), "SignerId", "EnvelopeId")
                        AddActivity(envelopeOfSigner, ActivityType.SignerReplaced, signer.Value(Of String)("Email"))
                    Case "reminder", "resendreminder"
                        AddActivity(envelopeOfSigner, ActivityType.EnvelopeReminderSent, signer.Value(Of String)("Email"))
                    Case Else
                        Return Failure(404, ErrorCodeType.UnknownException, "No signer resource " & action & ".")
                End Select
                Return Json(signer)
        End Select
        Return Failure(405, ErrorCodeType.UnknownException, method & " is not allowed here.")
    End Function

    ''' <summary>
    ''' SendGrid's event hook: a bounce marks the signer it names (EmailSignerUniqueId) as having a
    ''' rejected e-mail address and logs the reason on its envelope.
    ''' </summary>
    Private Function HandleEvents(method As String, body As String) As Reply
        If method <> "POST" Then Return Json(_Events)
        For Each sent As JObject In JArray.Parse(body).OfType(Of JObject)()
            _Events.Add(sent)
            If sent.Value(Of String)("event") <> "bounce" Then Continue For
            Dim signerId As Guid
            Dim signer As JObject = Nothing
            If Guid.TryParse(sent.Value(Of String)("EmailSignerUniqueId"), signerId) AndAlso _Signers.TryGetValue(signerId, signer) Then
                signer("Status") = CInt(SignerStatus.EmailIsRejected)
                Dim envelopeId As Guid
                If Guid.TryParse(signer.Value(Of String)("EnvelopeId"), envelopeId) Then AddActivity(envelopeId, ActivityType.Error, sent.Value(Of String)("reason"), signer.Value(Of String)("Email"))
            End If
        Next
        Return Text(String.Empty)
    End Function

#End Region

#Region "Helpers"

    Private Shared Function NewIdIfEmpty(record As JObject, idName As String) As Guid
        Dim id As Guid
        If Not Guid.TryParse(record.Value(Of String)(idName), id) OrElse id = Guid.Empty Then
            id = Guid.NewGuid()
            record(idName) = id
        End If
        Return id
    End Function

    ''' <summary>Copies the sent fields onto the record, except the ones the service owns.</summary>
    Private Shared Sub Merge(record As JObject, update As JObject, ParamArray kept As String())
        For Each field As JProperty In update.Properties()
            If Not kept.Contains(field.Name) Then record(field.Name) = field.Value.DeepClone()
        Next
    End Sub

    Private Shared Function Json(token As JToken) As Reply
        Return New Reply With {.Body = Encoding.UTF8.GetBytes(token.ToString(Newtonsoft.Json.Formatting.None))}
    End Function

    Private Shared Function Text(value As String) As Reply
        Return New Reply With {.ContentType = "text/plain; charset=utf-8", .Body = Encoding.UTF8.GetBytes(value)}
    End Function

    ''' <summary>An error as the service sends it: the HTTP status with an ErrorEntity body.</summary>
    Public Shared Function Failure(status As Integer, code As ErrorCodeType, message As String) As Reply
        Dim entity As New JObject(New JProperty("ErrorCode", CInt(code)), New JProperty("Message", message), New JProperty("Details", code.ToString()))
        Return New Reply With {.Status = status, .Body = Encoding.UTF8.GetBytes(entity.ToString(Newtonsoft.Json.Formatting.None))}
    End Function

#End Region

End Class
