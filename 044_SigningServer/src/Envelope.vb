' Wraps the remote signing service's "envelopes" resource behind shared methods that each call one
' of the CommonMethods.ExecuteApiRequest_* helpers, parse the JSON reply with Newtonsoft.Json into
' an EnvelopeEntity, and convert it into the model Envelope. Outgoing data goes model →
' ConvertEnvelopeToEnvelopeEntity/UpdateEnvelopeEntity → JSON. Incoming data goes JSON →
' EnvelopeEntity → ConvertEnvelopeEntityToEnvelope, which uses the private two-argument
' UpdateEnvelope to copy server fields onto the model. The only state shared between calls is
' _exceptionLogLastTime, which LogUnhandledExceptions reads and rewrites to decide how each
' conversion failure is logged.
Imports GartaNia.Fundamentals.Model.Log
Imports SigningEnums
Imports SigningModel
Imports Newtonsoft
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Exceptions
Imports Newtonsoft.Json

''' <summary>
''' Every member is Shared, so the class is used as a module; nothing is instantiated and no
''' per-call state is kept apart from the logging timestamp.
''' </summary>
Public Class Envelope
#Region "Constants"
    ''' <summary>
    ''' Resource name passed as the first argument to every API request made here, so all calls
    ''' target the same envelopes endpoint family.
    ''' </summary>
    Public Const ENVELOPE_ENTITY_NAME As String = "envelopes"
    ''' <summary>
    ''' Path suffix for the status endpoint: GET in GetEnvelopeStatus, POST in GetEnvelopesStatus,
    ''' PUT in VoidEnvelope and ChangeEnvelopeStatus.
    ''' </summary>
    Public Const ENVELOPE_STATUS_SUFFIX As String = "status"
    ''' <summary>
    ''' Starts at DateTime.MinValue and is shared by all callers and threads without locking; only
    ''' LogUnhandledExceptions reads or writes it.
    ''' </summary>
    Private Shared _exceptionLogLastTime As DateTime
#End Region
#Region "Properties"
    ''' <summary>
    ''' A new settings object is built on each access; MaxDepth set to Integer.MaxValue removes the
    ''' nesting limit, so deeply nested envelope, signer and document graphs still serialize and
    ''' parse.
    ''' </summary>
    Private Shared ReadOnly Property SerializerSettings() As JsonSerializerSettings
        Get
            Return New JsonSerializerSettings With {.MaxDepth = Integer.MaxValue}
        End Get
    End Property

#End Region
#Region "Methods"
    ''' <summary>
    ''' An empty reply makes GetEnvelopeEntity return Nothing, which ConvertEnvelopeEntityToEnvelope
    ''' logs before returning Nothing, so the caller gets Nothing instead of an exception.
    ''' </summary>
    Public Shared Function LoadEnvelopeById(ByVal provider As Provider, ByVal envelopeId As System.Guid) As GartaNia.Fundamentals.Model.Signing.Envelope
        Dim envelopeEntity = GetEnvelopeEntity(envelopeId)
        Return ConvertEnvelopeEntityToEnvelope(provider, envelopeEntity)
    End Function

    ''' <summary>
    ''' A Nothing or empty reply from the list request yields an empty list, not Nothing, so callers
    ''' can loop over the result without a null check.
    ''' </summary>
    Public Shared Function LoadEnvelopeList(ByVal provider As Provider) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Envelope)
        'Load envelope list
        Dim envelopeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Envelope)
        Dim ajureEntityList = GetEnvelopeEntityList()
        If (Not ajureEntityList Is Nothing AndAlso ajureEntityList.Count > 0) Then
            For Each ajureEntity In ajureEntityList
                envelopeList.Add(ConvertEnvelopeEntityToEnvelope(provider, ajureEntity))
            Next
        End If
       Return envelopeList
    End Function

    ''' <summary>
    ''' Returns the id the server assigned, or Guid.Empty when the envelope is Nothing or the reply
    ''' is empty. The envelope argument is not updated with the new id, so callers must take it from
    ''' the return value.
    ''' </summary>
    Public Shared Function CreateEnvelope(ByRef envelope As GartaNia.Fundamentals.Model.Signing.Envelope) As System.Guid
        Dim success As Guid = Guid.Empty
        If (envelope IsNot Nothing) Then
            Dim ajureEnvelopeEntity = ConvertEnvelopeToEnvelopeEntity(envelope)
            Dim serializedJsonString = JsonConvert.SerializeObject(ajureEnvelopeEntity, SerializerSettings)
            Dim jsonResponse = CommonMethods.ExecuteApiRequest_Post(ENVELOPE_ENTITY_NAME, serializedJsonString, True, True)
            'Deserialize reply
            If (Not String.IsNullOrEmpty(jsonResponse)) Then
                Dim response = JsonConvert.DeserializeObject(Of EnvelopeEntity)(jsonResponse, SerializerSettings)
                success = response.EnvelopeId
            End If
        End If
        Return success
    End Function

    ''' <summary>
    ''' Sends the whole entity with PUT to envelopes/{id}, then copies the server's reply back onto
    ''' the same model object. Calls with one argument resolve to this public overload and calls
    ''' with two to the private one.
    ''' </summary>
    Public Shared Sub UpdateEnvelope(ByVal envelope As GartaNia.Fundamentals.Model.Signing.Envelope)
        If (envelope IsNot Nothing) Then
            Dim ajureEnvelopeEntity = ConvertEnvelopeToEnvelopeEntity(envelope)
            If (ajureEnvelopeEntity IsNot Nothing) Then
                'First update envelope
                Dim serializedJsonString = JsonConvert.SerializeObject(ajureEnvelopeEntity, SerializerSettings)
                ajureEnvelopeEntity = JsonConvert.DeserializeObject(Of EnvelopeEntity)(
                    CommonMethods.ExecuteApiRequest_Put(ENVELOPE_ENTITY_NAME, envelope.EnvelopeId.ToString(), serializedJsonString), SerializerSettings)
                ' A reply carrying Guid.Empty leaves the model exactly as the caller set it, with
                ' no back-copy of server values.
                If (Not ajureEnvelopeEntity.EnvelopeId.Equals(Guid.Empty)) Then
                    UpdateEnvelope(envelope, ajureEnvelopeEntity)
                End If
            End If
        End If
    End Sub

    Public Shared Function ReactivateEnvelope(ByVal provider As Provider, ByVal envelopeId As System.Guid, ByVal days As Integer) As GartaNia.Fundamentals.Model.Signing.Envelope
        ' Sends an empty body and puts the day count in the path: days = 7 gives
        ' "/days/7/reactivate" after the envelope id. The updated entity in the reply is
        ' converted, so an empty reply ends as a logged Nothing.
        Dim updatedEnvelopeString = CommonMethods.ExecuteApiRequest_Put(ENVELOPE_ENTITY_NAME, envelopeId, String.Empty, String.Format("/days/{0}/reactivate", days))
        Dim updatedEnvelopeEntity As EnvelopeEntity = Nothing
        updatedEnvelopeEntity = JsonConvert.DeserializeObject(Of EnvelopeEntity)(updatedEnvelopeString, SerializerSettings)
        Return ConvertEnvelopeEntityToEnvelope(provider, updatedEnvelopeEntity)
    End Function

    Public Shared Function EnvelopeExtendDeadline(ByVal provider As Provider, ByVal envelopeId As System.Guid, ByVal days As Integer) As GartaNia.Fundamentals.Model.Signing.Envelope
        ' Same request shape as ReactivateEnvelope, only with "extendDeadline" in the path, for
        ' example "/days/14/extendDeadline" when days is 14.
        Dim updatedEnvelopeString = CommonMethods.ExecuteApiRequest_Put(ENVELOPE_ENTITY_NAME, envelopeId, String.Empty, String.Format("/days/{0}/extendDeadline", days))
        Dim updatedEnvelopeEntity As EnvelopeEntity = Nothing
        updatedEnvelopeEntity = JsonConvert.DeserializeObject(Of EnvelopeEntity)(updatedEnvelopeString, SerializerSettings)
        Return ConvertEnvelopeEntityToEnvelope(provider, updatedEnvelopeEntity)
    End Function

    Public Shared Sub DeleteEnvelope(ByVal envelopeId As System.Guid)
        ' The reply is not inspected; any failure surfaces only as an exception thrown by the
        ' request helper.
        CommonMethods.ExecuteApiRequest_Delete(ENVELOPE_ENTITY_NAME, envelopeId.ToString())
    End Sub

    Public Shared Function GetEnvelopeStatus(ByVal provider As Provider, ByVal envelopeId As System.Guid) As GartaNia.Fundamentals.Model.Signing.Envelope
        Dim envelopeEntity As EnvelopeEntity = Nothing
        Dim jsonResponse As String = String.Empty
        ' Reads the envelopes/{id}/status sub-resource; an empty reply leaves envelopeEntity as
        ' Nothing, which the conversion below logs and turns into a Nothing result.
        jsonResponse = CommonMethods.ExecuteApiRequest_GetObjectData(ENVELOPE_ENTITY_NAME, envelopeId.ToString(), ENVELOPE_STATUS_SUFFIX)
        'Deserialize reply
        If (Not String.IsNullOrEmpty(jsonResponse)) Then
            envelopeEntity = JsonConvert.DeserializeObject(Of EnvelopeEntity)(jsonResponse, SerializerSettings)
        End If
        Return ConvertEnvelopeEntityToEnvelope(provider, envelopeEntity)
    End Function
    ''' <summary>
    ''' Get status of envelope list on ajure storage directly from signing server.
    ''' JSON request: "{"envelopes": "idList1, idList2, idList3..."}" where id like: 40d104ef-0e4b-4944-9fce-8657c95f1c0d
    ''' </summary>
    Public Shared Function GetEnvelopesStatus(
        provider As Provider, envelopes As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Envelope),
        Optional ByRef jsonResponseStr As String = "", Optional ByRef resultOfGetEnvelopesStatus As ResultOfGetEnvelopesStatus = ResultOfGetEnvelopesStatus.Success,
        Optional ByRef envelopeEntityListCount As Integer = 0, Optional ByRef exToString As String = "") As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Envelope)
        ' With no envelopes to check, no request is sent; the out result becomes
        ' NoAnyActiveEnvelope and an empty list is returned.
        If envelopes Is Nothing OrElse envelopes.Count = 0 Then
            resultOfGetEnvelopesStatus = ResultOfGetEnvelopesStatus.NoAnyActiveEnvelope
            Return New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Envelope)
        End If
        Dim jsonResponse As String = String.Empty
        Dim serializedJsonString As String = String.Empty
        Try
            Dim allIds As String = GetIdsToString(envelopes)
            ' The body is built by string concatenation rather than the serializer. Two envelopes
            ' give {"envelopes": "id1,id2"}, a comma-joined list with no spaces. Guid strings
            ' contain no quotes, so no escaping is needed.
            serializedJsonString = "{""envelopes"": """ & allIds & """}"
            ' Here the third argument to the POST helper is the status suffix, so the ids go to
            ' envelopes/status rather than creating an envelope as in CreateEnvelope.
            jsonResponse = CommonMethods.ExecuteApiRequest_Post(ENVELOPE_ENTITY_NAME, serializedJsonString, ENVELOPE_STATUS_SUFFIX)
            If String.IsNullOrEmpty(jsonResponse) Then
                resultOfGetEnvelopesStatus = ResultOfGetEnvelopesStatus.EmptyJsonResponse
                Return New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Envelope)
            End If
            Dim envelopeList As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Envelope)
            'Deserialize reply
            Dim ajureEntityList As List(Of EnvelopeEntity) = Nothing
            ' This check always passes here, because an empty reply has already returned above.
            If (Not String.IsNullOrEmpty(jsonResponse)) Then
                ajureEntityList = JsonConvert.DeserializeObject(Of List(Of EnvelopeEntity))(jsonResponse, SerializerSettings)
            End If
            'Convert fetched list
            If (Not ajureEntityList Is Nothing AndAlso ajureEntityList.Count > 0) Then
                For Each ajureEntity In ajureEntityList
                    envelopeList.Add(ConvertEnvelopeEntityToEnvelope(provider, ajureEntity))
                Next
                ' envelopeEntityListCount is set only when the reply held at least one entity; on
                ' every other path it keeps the caller's value.
                envelopeEntityListCount = ajureEntityList.Count
            Else
                If ajureEntityList Is Nothing Then
                    resultOfGetEnvelopesStatus = ResultOfGetEnvelopesStatus.EnvelopeEntityListIsNull
                ElseIf (ajureEntityList IsNot Nothing AndAlso ajureEntityList.Count = 0) Then
                    resultOfGetEnvelopesStatus = ResultOfGetEnvelopesStatus.EnvelopeEntityListZeroCount
                End If
                ' jsonResponseStr receives the raw reply only on non-success paths (null or empty
                ' list, count mismatch, exception), so callers can inspect it; on Success it is
                ' left untouched.
                jsonResponseStr = jsonResponse
                Return envelopeList
            End If
            ' Checks are run in sequence, so when more than one mismatch holds, the last
            ' assignment wins. Example: 3 envelopes requested and 2 returned set code 5, then code
            ' 6 because envelopes.Count 3 differs from envelopeList.Count 2, and 6 is what the
            ' caller sees. The list is still returned.
            Dim totalCountsIsNotEqual As Boolean = envelopes.Count <> ajureEntityList.Count Or envelopes.Count <> envelopeList.Count Or
                    envelopeList.Count <> ajureEntityList.Count
            If totalCountsIsNotEqual Then
                jsonResponseStr = jsonResponse
                If envelopes.Count <> ajureEntityList.Count Then
                    resultOfGetEnvelopesStatus = ResultOfGetEnvelopesStatus.EnvelopesCountNotEqualEnvelopesEntityCount
                End If
                If envelopes.Count <> envelopeList.Count Then
                    resultOfGetEnvelopesStatus = ResultOfGetEnvelopesStatus.EnvelopesCountNotEqualListCount
                End If
                If envelopeList.Count <> ajureEntityList.Count Then
                    resultOfGetEnvelopesStatus = ResultOfGetEnvelopesStatus.ListCountNotEqualEnvelopesEntityCount
                End If
                Return envelopeList
            End If
            resultOfGetEnvelopesStatus = ResultOfGetEnvelopesStatus.Success
            Return envelopeList
        Catch ex As Exception
            ' The ByRef outputs are written before the rethrow, so a caller that catches the
            ' exception can still read the partial reply, the ThrowedException code and the
            ' exception text.
            jsonResponseStr = jsonResponse
            resultOfGetEnvelopesStatus = ResultOfGetEnvelopesStatus.ThrowedException
            exToString = ex.ToString()
            ' The log text records how many envelopes were asked for, plus the request and reply
            ' with their lengths, or "null" when they are empty.
            Dim exceptionMessage As String = $"106463: Exception in function GetEnvelopesStatus. envelopes.Count: {envelopes.Count.ToString()}"
            If (Not String.IsNullOrEmpty(serializedJsonString)) Then
                exceptionMessage &= vbCrLf & $"RequestString: (Length-{serializedJsonString.Length.ToString()})" & serializedJsonString
            Else
                exceptionMessage &= vbCrLf & "RequestString: null"
            End If
            If (Not String.IsNullOrEmpty(jsonResponse)) Then
                exceptionMessage &= vbCrLf & $"JsonResponseString: (Length-{jsonResponse.Length.ToString()})" & jsonResponse
            Else
                exceptionMessage &= vbCrLf & "JsonResponseString: null"
            End If
            LogException.MultipleLog(provider, exceptionMessage, ExceptionType.SigningService, True, 5)
            Throw ex
        End Try
    End Function

    Public Shared Function GetEnvelopeCombinedSignedDocumentURL(ByVal provider As Provider, ByVal envelopeId As System.Guid) As String
        Dim url As String = String.Empty
        ' Asks the server for the "signedpdfurl" sub-resource of the envelope and returns whatever
        ' string the URL helper gives back.
        url = CommonMethods.ExecuteApiRequest_GetObjectURL(ENVELOPE_ENTITY_NAME, envelopeId.ToString(), "signedpdfurl")
        Return url
    End Function

    ''' <summary>
    ''' Voiding is checked twice before the PUT. The caller's copy must be Draft or Active, and so
    ''' must a fresh copy fetched from the server, so an envelope that has changed remotely is
    ''' refused. envelopeWasVoided is only ever set to True, so callers should start it as False.
    ''' </summary>
    Public Shared Function VoidEnvelope(provider As Provider, envelope As GartaNia.Fundamentals.Model.Signing.Envelope, ByRef envelopeWasVoided As Boolean) As GartaNia.Fundamentals.Model.Signing.Envelope
        If envelope Is Nothing Then Return Nothing
        Dim ajureEnvelopeEntity = ConvertEnvelopeToEnvelopeEntity(envelope)
        If ajureEnvelopeEntity Is Nothing Then Throw New GartaNia.Fundamentals.Exceptions.SigningApiException("Exception in method VoidEnvelope: EnvelopeEntity is null", SigningEnums.ErrorCodeType.VoidToResponseIsNull)
        ' The empty Draft/Active case is the allowed path; any other status throws with
        ' WrongStatusEntityForVoid and carries both status and sub-status.
        Select Case ajureEnvelopeEntity.Status
            Case SigningEnums.EnvelopeStatus.Draft, SigningEnums.EnvelopeStatus.Active
            Case Else
                Throw New GartaNia.Fundamentals.Exceptions.SigningApiException("Exception in method VoidEnvelope: (400) Bad Request: wrong status for EnvelopeEntity: " & ajureEnvelopeEntity.Status.ToString(), SigningEnums.ErrorCodeType.WrongStatusEntityForVoid, ajureEnvelopeEntity.Status, ajureEnvelopeEntity.SubStatus)
        End Select
        'Get ajure version of envelope
        Dim aezureVersionOfEnvelope As EnvelopeEntity = Nothing
        Try
            aezureVersionOfEnvelope = GetEnvelopeEntity(envelope.EnvelopeId)
        Catch ex As GartaNia.Fundamentals.Exceptions.SigningApiException
            ' Only three error codes get special handling: VoidToAccountIsNull and
            ' VoidToRemoveEntityIsNull are rethrown unchanged, and SigningServerIsNotAvailable is
            ' rewrapped with a user-facing message. Every other SigningApiException, and any other
            ' exception below, becomes VoidToAjureEntityIsNull.
            Select Case ex.ErrorCodeType
                Case SigningEnums.ErrorCodeType.VoidToAccountIsNull
                    Throw ex
                Case SigningEnums.ErrorCodeType.SigningServerIsNotAvailable
                    Throw New GartaNia.Fundamentals.Exceptions.SigningApiException("Signing server is not available. Please contact your administration for details", SigningEnums.ErrorCodeType.SigningServerIsNotAvailable)
                Case SigningEnums.ErrorCodeType.VoidToRemoveEntityIsNull
                    Throw ex
            End Select
            Throw New GartaNia.Fundamentals.Exceptions.SigningApiException("Exception in method VoidEnvelope: AjureEnvelopeEntity is null", SigningEnums.ErrorCodeType.VoidToAjureEntityIsNull)
        Catch ex As Exception
            Throw New GartaNia.Fundamentals.Exceptions.SigningApiException("Exception in method VoidEnvelope: AjureEnvelopeEntity is null", SigningEnums.ErrorCodeType.VoidToAjureEntityIsNull)
        End Try
        ' An empty GET reply yields Nothing here, which is reported with the VoidToAccountIsNull
        ' code.
        If aezureVersionOfEnvelope Is Nothing Then Throw New GartaNia.Fundamentals.Exceptions.SigningApiException("Exception in method VoidEnvelope: AjureEnvelopeEntity is null", SigningEnums.ErrorCodeType.VoidToAccountIsNull)
        Select Case aezureVersionOfEnvelope.Status
            Case SigningEnums.EnvelopeStatus.Draft, SigningEnums.EnvelopeStatus.Active
            Case Else
                Throw New GartaNia.Fundamentals.Exceptions.SigningApiException("Exception in method VoidEnvelope: (400) Bad Request: wrong status for AjureEnvelopeEntity: " & aezureVersionOfEnvelope.Status.ToString(), SigningEnums.ErrorCodeType.WrongStatusAjureEntityForVoid, aezureVersionOfEnvelope.Status, aezureVersionOfEnvelope.SubStatus)
        End Select
        ' Only status and sub-status change. All other fields are sent as the caller's model had
        ' them, because the entity was built from that model and not from the server copy.
        ajureEnvelopeEntity.Status = EnvelopeStatus.Void
        ajureEnvelopeEntity.SubStatus = EnvelopeSubStatus.VoidfromAPI
        Dim serializedJsonString = JsonConvert.SerializeObject(ajureEnvelopeEntity, SerializerSettings)
        Dim jsonResponse As String = String.Empty
        Try
            ' Any failure of the PUT is wrapped with VoidEnvelopeException and keeps the original
            ' as the inner exception.
            jsonResponse = CommonMethods.ExecuteApiRequest_Put(ENVELOPE_ENTITY_NAME, envelope.EnvelopeId.ToString(), serializedJsonString, ENVELOPE_STATUS_SUFFIX)
            If Not String.IsNullOrEmpty(jsonResponse) Then
                envelopeWasVoided = True
            End If
        Catch ex As Exception
            Throw New GartaNia.Fundamentals.Exceptions.SigningApiException("Exception in method VoidEnvelope", ex, SigningEnums.ErrorCodeType.VoidEnvelopeException)
        End Try
        'Deserialize reply
        If (Not String.IsNullOrEmpty(jsonResponse)) Then
            ' With an empty reply the locally changed entity is what gets converted, so the
            ' returned envelope shows Void even though the server sent nothing back.
            ajureEnvelopeEntity = JsonConvert.DeserializeObject(Of EnvelopeEntity)(jsonResponse, SerializerSettings)
        End If
        Return ConvertEnvelopeEntityToEnvelope(provider, ajureEnvelopeEntity)
    End Function

    ''' <summary>
    ''' Returns Nothing only for a Nothing envelope; otherwise it returns a list, empty when the
    ''' reply is empty or holds no entries. Entries that SigningLogEntry cannot convert (a Nothing
    ''' result) are dropped.
    ''' </summary>
    Public Shared Function GetEnvelopeActivities(provider As Provider, envelope As GartaNia.Fundamentals.Model.Signing.Envelope) As List(Of SigningLogEntry)
        Dim activityList As List(Of SigningLogEntry) = Nothing
        If envelope Is Nothing Then Return activityList
        Dim envelopeEntity = ConvertEnvelopeToEnvelopeEntity(envelope)
        ' Uses the URL helper to read the "activity" sub-resource, then parses it as a JSON array
        ' of ActivityEntity.
        Dim jsonLogs As String = CommonMethods.ExecuteApiRequest_GetObjectURL(ENVELOPE_ENTITY_NAME, envelope.EnvelopeId.ToString(), "activity")
        Dim jsonResponse As List(Of ActivityEntity) = Nothing
        activityList = New List(Of SigningLogEntry)
        'Deserialize reply
        If (Not String.IsNullOrEmpty(jsonLogs)) Then
            jsonResponse = JsonConvert.DeserializeObject(Of List(Of ActivityEntity))(jsonLogs, SerializerSettings)
            If (jsonResponse IsNot Nothing AndAlso jsonResponse.Count > 0) Then
                For Each activity In jsonResponse
                    Dim activityItem = SigningLogEntry.ConvertLogEntityToModelLogEntry(activity)
                    If activityItem IsNot Nothing Then
                        activityList.Add(activityItem)
                    End If
                Next
            End If
        End If
        Return activityList
    End Function

    Public Shared Function GetEnvelopeSignedPDFDocumentURL(ByVal provider As Provider, ByVal envelopeDocumentId As System.Guid) As String
        Dim url As String = String.Empty
        ' This builds the same request as GetEnvelopeCombinedSignedDocumentURL,
        ' "envelopes/{id}/signedpdfurl"; the only difference is that the caller passes a document
        ' id into the envelope-id position.
        url = CommonMethods.ExecuteApiRequest_GetObjectURL(ENVELOPE_ENTITY_NAME, envelopeDocumentId.ToString(), "signedpdfurl")
        Return url
    End Function

    ''' <summary>
    ''' The caller's model gets the new status before the request is sent, so it keeps that status
    ''' even when the PUT throws or the reply is empty. A valid reply then overwrites the model's
    ''' fields through the private UpdateEnvelope.
    ''' </summary>
    Public Shared Sub ChangeEnvelopeStatus(ByVal provider As Provider, envelope As GartaNia.Fundamentals.Model.Signing.Envelope, ByVal status As EnvelopeStatus)
        Dim jsonResponse As String = String.Empty
        If (envelope IsNot Nothing) Then
            envelope.Status = status
            Dim ajureEnvelopeEntity = ConvertEnvelopeToEnvelopeEntity(envelope)
            Dim serializedJsonString = JsonConvert.SerializeObject(ajureEnvelopeEntity, SerializerSettings)
            jsonResponse = CommonMethods.ExecuteApiRequest_Put(ENVELOPE_ENTITY_NAME, envelope.EnvelopeId.ToString(), serializedJsonString, ENVELOPE_STATUS_SUFFIX)
            'Deserialize reply
            If (Not String.IsNullOrEmpty(jsonResponse)) Then
                ajureEnvelopeEntity = JsonConvert.DeserializeObject(Of EnvelopeEntity)(jsonResponse, SerializerSettings)
                If (Not ajureEnvelopeEntity.EnvelopeId.Equals(Guid.Empty)) Then
                    UpdateEnvelope(envelope, ajureEnvelopeEntity)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing on an empty reply. Exceptions from the request helper are not caught here;
    ''' VoidEnvelope relies on that to sort failures by error code.
    ''' </summary>
    Private Shared Function GetEnvelopeEntity(ByVal envelopeId As System.Guid) As EnvelopeEntity
        Dim envelopeEntity As EnvelopeEntity = Nothing
        Dim jsonResponse = CommonMethods.ExecuteApiRequest_GetObject(ENVELOPE_ENTITY_NAME, envelopeId.ToString())
        'Deserialize reply
        If (Not String.IsNullOrEmpty(jsonResponse)) Then
            envelopeEntity = JsonConvert.DeserializeObject(Of EnvelopeEntity)(jsonResponse, SerializerSettings)
        End If
        Return envelopeEntity
    End Function

    ''' <summary>
    ''' Returns Nothing when the list reply is empty; LoadEnvelopeList turns that into an empty
    ''' list.
    ''' </summary>
    Private Shared Function GetEnvelopeEntityList() As List(Of EnvelopeEntity)
        Dim aezureEntityList As List(Of EnvelopeEntity) = Nothing
        Dim jsonResponse = CommonMethods.ExecuteApiRequest_GetList(ENVELOPE_ENTITY_NAME)
        'Deserialize reply
        If (Not String.IsNullOrEmpty(jsonResponse)) Then
            aezureEntityList = JsonConvert.DeserializeObject(Of List(Of EnvelopeEntity))(jsonResponse, SerializerSettings)
        End If
        Return aezureEntityList
    End Function

    ''' <summary>
    ''' Joins ids with "," and no spaces: two envelopes give "id1,id2", and an empty list gives an
    ''' empty string. The loop needs a non-Nothing list, which GetEnvelopesStatus checks before
    ''' calling.
    ''' </summary>
    Public Shared Function GetIdsToString(ByVal envelopes As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Envelope)) As String
        Dim idList = New List(Of String)
        For Each envelope In envelopes
            idList.Add(envelope.EnvelopeId.ToString())
        Next
        Return String.Join(",", idList.ToArray())
    End Function

    ''' <summary>
    ''' A Nothing entity, a failed Envelope.Create, a Nothing signer entry and a signer that fails
    ''' to convert are each logged through the throttled logger and then skipped. Only the first two
    ''' make the whole result Nothing.
    ''' </summary>
    Private Shared Function ConvertEnvelopeEntityToEnvelope(ByVal provider As Provider, ByVal envelopeEntity As EnvelopeEntity) As GartaNia.Fundamentals.Model.Signing.Envelope
        If (envelopeEntity Is Nothing) Then
            LogUnhandledExceptions(provider, "ConvertEnvelopeEntityToEnvelope: envelopeEntity is null")
            Return Nothing
        End If
        Dim envelope As GartaNia.Fundamentals.Model.Signing.Envelope = GartaNia.Fundamentals.Model.Signing.Envelope.Create(provider)
        If (envelope Is Nothing) Then
            LogUnhandledExceptions(provider, "ConvertEnvelopeEntityToEnvelope: Envelope is null")
            Return Nothing
        End If
        envelope.AvoidLocalizeStatusString = True
        ' Scalar fields are copied before signers are added below, so the signer-matching inside
        ' UpdateEnvelope runs against whatever Signers collection Envelope.Create produced.
        UpdateEnvelope(envelope, envelopeEntity)
        'Add signers
        If (Not envelopeEntity.Signers Is Nothing AndAlso envelopeEntity.Signers.Count > 0) Then
            For Each ajureSigner In envelopeEntity.Signers
                If ajureSigner Is Nothing Then
                    LogUnhandledExceptions(provider, "ConvertEnvelopeEntityToEnvelope: SignerEntity is null")
                    Continue For
                End If
                Dim currentSigner As GartaNia.Fundamentals.Model.Signing.Signer = Nothing
                ' Exceptions thrown by signer conversion are swallowed here and handled like a
                ' Nothing signer: logged and skipped, so one bad signer does not abort the whole
                ' envelope.
                Try
                    currentSigner = Signer.ConvertSignerEntityToSigner(provider, ajureSigner, envelopeEntity.SigningType)
                Catch ex As Exception
                End Try
                If (currentSigner Is Nothing) Then
                    LogUnhandledExceptions(provider, "ConvertEnvelopeEntityToEnvelope: CurrentSigner is null")
                    Continue For
                End If
                envelope.Signers.Add(currentSigner)
            Next
        End If
        Return envelope
    End Function

    ''' <summary>
    ''' Copies server values onto an existing model. A missing StatusDateTime falls back to the
    ''' current UTC time, and SubStatus is overwritten only when the server supplies one. Signers
    ''' are matched by ExternalSignerId equal to the model's InternalSignerId; only a match with a
    ''' non-empty SignerId updates id and status. Unmatched model signers keep their values, and
    ''' server signers with no match are not added.
    ''' </summary>
    Private Shared Sub UpdateEnvelope(ByRef envelope As GartaNia.Fundamentals.Model.Signing.Envelope, ByVal envelopeEntity As EnvelopeEntity)
        If (envelopeEntity IsNot Nothing AndAlso envelopeEntity IsNot Nothing) Then
            envelope.EnvelopeId = envelopeEntity.EnvelopeId
            envelope.Status = envelopeEntity.Status
            envelope.StatusText = envelopeEntity.StatusText
            envelope.StatusDateTime = envelopeEntity.StatusDateTime
            If (Not envelope.StatusDateTime.HasValue) Then
                envelope.StatusDateTime = System.DateTime.UtcNow
            End If
            envelope.SigningOrder = envelopeEntity.SigningOrder
            envelope.DedicatedTemplateForInternalUsers = envelopeEntity.DedicatedTemplateForInternalUsers
            envelope.UniqueId = envelopeEntity.UniqueId
            envelope.MessageSubject = envelopeEntity.MessageSubject
            envelope.MessageBody = envelopeEntity.MessageBody
            envelope.SigningLanguage = envelopeEntity.SigningLanguage
            envelope.SignExpireDate = envelopeEntity.SignExpireDate
            If envelopeEntity.SubStatus.HasValue Then
                envelope.SubStatus = CType(envelopeEntity.SubStatus, EnvelopeSubStatus)
            End If
            ' "Is Nothing = False" is a not-Nothing test, so matching runs only when both the
            ' server and the model have signer collections.
            If envelopeEntity.Signers IsNot Nothing AndAlso envelope.Signers Is Nothing = False Then
                For Each currentSigner In envelope.Signers
                    ' FirstOrDefault means that when several server signers share the same
                    ' external id, only the first one is used.
                    Dim matchedSigner = envelopeEntity.Signers.FirstOrDefault(Function(x) x.ExternalSignerId = currentSigner.InternalSignerId)
                    If Not matchedSigner Is Nothing AndAlso matchedSigner.SignerId <> Guid.Empty Then
                        currentSigner.SignerId = matchedSigner.SignerId
                        currentSigner.Status = matchedSigner.Status
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing only when the model is Nothing; otherwise it returns a new entity filled
    ''' from the model.
    ''' </summary>
    Private Shared Function ConvertEnvelopeToEnvelopeEntity(ByVal envelope As GartaNia.Fundamentals.Model.Signing.Envelope) As EnvelopeEntity
        If (envelope Is Nothing) Then Return Nothing
        Dim envelopeEntity As EnvelopeEntity = New EnvelopeEntity()
        UpdateEnvelopeEntity(envelopeEntity, envelope)
        Return envelopeEntity
    End Function

    ''' <summary>
    ''' The copy is partial on purpose. SignExpireDate and StatusDateTime are copied only when the
    ''' model's matching "Filled" flag is set, and reminder frequency and delay only when they are
    ''' above zero. For example, a RemindFreaquency of 0 leaves ReminderFrequency at the entity's
    ''' default.
    ''' </summary>
    Private Shared Sub UpdateEnvelopeEntity(ByRef envelopeEntity As EnvelopeEntity, ByVal envelope As GartaNia.Fundamentals.Model.Signing.Envelope)
        If (envelopeEntity IsNot Nothing AndAlso envelopeEntity IsNot Nothing) Then
            envelopeEntity.Account = envelope.Account
            envelopeEntity.EnvelopeId = envelope.EnvelopeId
            envelopeEntity.UniqueId = envelope.UniqueId
            envelopeEntity.SigningOrder = envelope.SigningOrder
            envelopeEntity.CompletedEnvelopeExpireDate = envelope.CompletedEnvelopeExpireDate
            If (envelope.IsSignExpireDateDateFilled) Then
                envelopeEntity.SignExpireDate = envelope.SignExpireDate
            End If
            envelopeEntity.Status = envelope.Status
            envelopeEntity.StatusText = envelope.StatusText
            If (envelope.IsStatusDateTimeFilled) Then
                envelopeEntity.StatusDateTime = envelope.StatusDateTime
            End If
            envelopeEntity.SubStatus = envelope.SubStatus
            If envelope.RemindFreaquency > 0 Then
                envelopeEntity.ReminderFrequency = envelope.RemindFreaquency
            End If
            If envelope.ReminderDelay > 0 Then
                envelopeEntity.ReminderDelay = envelope.ReminderDelay
            End If
            ' ExpireDays goes into ComletedEnvelopeExpire, separately from
            ' CompletedEnvelopeExpireDate set above, so both the day count and the date are sent.
            envelopeEntity.ComletedEnvelopeExpire = envelope.ExpireDays
            envelopeEntity.ReplyEmail = envelope.ReplyEmail
            envelopeEntity.ReplyFullName = envelope.ReplyFullName
            envelopeEntity.ReplyCompany = envelope.ReplyCompany
            envelopeEntity.ReplyPicture = envelope.ReplyPicture
            envelopeEntity.ReplyLanguage = envelope.ReplyLanguage
            envelopeEntity.ReplyMobilePhone = envelope.ReplyMobilePhone
            envelopeEntity.ReplyValidation = envelope.ReplyValidation
            envelopeEntity.Note = envelope.Note
            envelopeEntity.DedicatedTemplateForInternalUsers = envelope.DedicatedTemplateForInternalUsers
            envelopeEntity.SigningType = envelope.SigningType
            envelopeEntity.SkipWsme = envelope.SkipWsme
            envelopeEntity.HideGoogleFontSignatures = envelope.HideGoogleFontSignatures
            envelopeEntity.MessageSubject = envelope.MessageSubject
            envelopeEntity.MessageBody = envelope.MessageBody
            envelopeEntity.SigningLanguage = envelope.SigningLanguage
            envelopeEntity.Delegation = envelope.Delegation
            envelopeEntity.ShowApproversNames = envelope.ShowApproversNames
            'Add signers
            If envelope.Signers IsNot Nothing Then
                envelopeEntity.Signers.Clear()
                For Each modelSigner In envelope.Signers
                    Dim ajureSigner = Signer.ConvertSignerToSignerEntity(modelSigner)
                    ' Each signer entity is stamped with the envelope's id, whatever id the
                    ' converted signer carried.
                    ajureSigner.EnvelopeId = envelope.EnvelopeId
                    envelopeEntity.Signers.Add(ajureSigner)
                Next
            End If
            'Add envelope documents
            If envelope.EnvelopeDocuments IsNot Nothing Then
                envelopeEntity.Documents.Clear()
                For Each modelDocument In envelope.EnvelopeDocuments
                    Dim ajureDocument = EnvelopeDocument.ConvertEnvelopeDocumentToEnvelopeDocumentEntity(modelDocument, True)
                    envelopeEntity.Documents.Add(ajureDocument)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Never throws, since any logging failure is swallowed, so conversion code can call it freely.
    ''' Calls with a Nothing provider or an empty header do nothing.
    ''' </summary>
    Private Shared Sub LogUnhandledExceptions(ByVal provider As Provider, ByVal exceptionHeader As String)
        Try
            If (provider Is Nothing OrElse String.IsNullOrEmpty(exceptionHeader)) Then Return
            'First define if it's time to log exception as we already logged
            Dim exceptionTimeSpan As TimeSpan = New TimeSpan()
            ' On the first call the span is measured from DateTime.MinValue, so it is thousands of
            ' years and far more than 5 days.
            exceptionTimeSpan = DateTime.Now.Subtract(_exceptionLogLastTime)
            Dim sendEmail As Boolean = True
            ' Trace: first call, more than 5 days, so sendEmail is False. TotalMinutes is over 30,
            ' so isTryCatched becomes False and the timestamp is reset. A call 10 minutes later is
            ' within 5 days, so sendEmail is True, isTryCatched is again False and the timestamp
            ' moves forward again.
            If exceptionTimeSpan.TotalDays > 5 Then
                sendEmail = False
            End If
            Dim isTryCatched As Boolean = True
            If sendEmail OrElse exceptionTimeSpan.TotalMinutes > 30 Then
                isTryCatched = False
                _exceptionLogLastTime = DateTime.Now
            End If
            ' Environment.StackTrace adds the current call stack, so the log shows which
            ' conversion path hit the null even though no exception was thrown.
            Dim exceptionData = exceptionHeader & vbCrLf & System.Environment.StackTrace
            LogException.MultipleLog(provider, exceptionData, ExceptionType.SigningService, isTryCatched, 2)
        Catch
        End Try
    End Sub
#End Region

#Region "Envelope Enums"
    ''' <summary>
    ''' Outcome codes written to GetEnvelopesStatus's ByRef argument: 1 to 4 mean no usable data, 5
    ''' to 7 mean counts disagree (the list is still returned), and 8 means an exception was logged
    ''' and rethrown.
    ''' </summary>
    Public Enum ResultOfGetEnvelopesStatus
        Success = 0
        NoAnyActiveEnvelope = 1
        EmptyJsonResponse = 2
        EnvelopeEntityListIsNull = 3
        EnvelopeEntityListZeroCount = 4
        EnvelopesCountNotEqualEnvelopesEntityCount = 5
        EnvelopesCountNotEqualListCount = 6
        ListCountNotEqualEnvelopesEntityCount = 7
        ThrowedException = 8
    End Enum
#End Region
End Class
