' Converts between signer domain objects and SignerEntity records and moves them through the
' signing API's "signers" resource as JSON, using CommonMethods requests. Load calls fetch
' entities and turn them into domain signers, stamping each with the parent envelope's signing
' type. CreateSigner posts a new entity and copies the returned entity back into the caller's
' signer. Update and replace first fetch the stored entity, overlay the domain values on it and
' send it back with PUT. The two private mapping routines are mirror images, including how ID
' numbers and phone numbers share SignerMobilePhone depending on Validation.
Imports System.Text
Imports GartaNia.Fundamentals.Model
Imports SigningEnums
Imports Newtonsoft.Json
Imports SigningModel
Imports SignerDomain = GartaNia.Fundamentals.Model.Signing.Signer
Imports SignerListDomain = GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Signer)
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Model.Log
Imports SigningEnums.ActivityType

Public Class Signer
  ''' <summary>
  ''' Resource name passed as the first argument of every API request in this class.
  ''' </summary>
  Private Const SIGNER_ENTITY_NAME As String = "signers"

  Private Shared ReadOnly Property SerializerSettings As JsonSerializerSettings
    Get
      ' A fresh settings object is built on every access; MaxDepth at Integer.MaxValue removes
      ' Json.NET's nesting limit for both serializing and deserializing.
      Return New Newtonsoft.Json.JsonSerializerSettings() With {
      .MaxDepth = Integer.MaxValue
    }
    End Get
  End Property
  ''' <summary>
  ''' Returns Nothing when the GET yields an empty body, because the converter returns Nothing for a
  ''' null entity.
  ''' </summary>
  Public Shared Function LoadSignerById(ByVal provider As Provider, ByVal signerId As Guid, ByVal parentEnvelopeSigningType As SigningType) As SignerDomain
    Dim signerEntity As SignerEntity = GetSignerEntity(signerId)
    Return ConvertSignerEntityToSigner(provider, signerEntity, parentEnvelopeSigningType)
  End Function

  ''' <summary>
  ''' Requests the whole resource list with no filter, and returns an empty list rather than Nothing
  ''' when the response is empty.
  ''' </summary>
  Public Shared Function LoadSignerList(ByVal provider As Provider, ByVal parentEnvelopeSigningType As SigningType) As SignerListDomain
    Dim signerList As New SignerListDomain
    Dim signerEntityList As List(Of SignerEntity) = Signer.GetSignerEntityList
    If signerEntityList IsNot Nothing AndAlso signerEntityList.Count > 0 Then
      For Each signerEntity As SignerEntity In signerEntityList
        signerList.Add(ConvertSignerEntityToSigner(provider, signerEntity, parentEnvelopeSigningType))
      Next
    End If
    Return signerList
  End Function

  ''' <summary>
  ''' Saves given signer in database.
  ''' </summary>
  Public Shared Function CreateSigner(ByRef signer As SignerDomain, ByVal parentEnvelopeSigningType As SigningType) As Guid
    ' Guid.Empty is the failure result for a null signer, an empty response, or a response whose
    ' entity carries no id.
    Dim signerId As Guid = Guid.Empty
    If signer Is Nothing Then Return signerId

    Dim signerEntity As SignerEntity = ConvertSignerToSignerEntity(signer)

    Dim content As String = JsonConvert.SerializeObject(signerEntity, SerializerSettings)
    Dim responseBody As String = CommonMethods.ExecuteApiRequest_Post(SIGNER_ENTITY_NAME, content, True, True)

    If Not String.IsNullOrEmpty(responseBody) Then
      ' The server's copy overwrites the caller's signer only when it has a real id, so a failed
      ' create leaves the signer object untouched.
      signerEntity = JsonConvert.DeserializeObject(Of SignerEntity)(responseBody, SerializerSettings)
      signerId = signerEntity.SignerId
      If Not signerId.Equals(Guid.Empty) Then
        UpdateSigner(signer, signerEntity, parentEnvelopeSigningType)
      End If
    End If

    Return signerId
  End Function

  ''' <summary>
  ''' Round trip: fields that UpdateSignerEntity does not write, such as CVR outside Cvr validation,
  ''' keep their stored values. An unknown id exits without sending anything.
  ''' </summary>
  Public Shared Sub UpdateSigner(ByVal signer As SignerDomain)
    If signer Is Nothing Then Exit Sub
    Dim signerEntity As SignerEntity = GetSignerEntity(signer.SignerId)
    If signerEntity Is Nothing Then Exit Sub

    UpdateSignerEntity(signerEntity, signer)

    Dim content As String = JsonConvert.SerializeObject(signerEntity, SerializerSettings)

    CommonMethods.ExecuteApiRequest_Put(SIGNER_ENTITY_NAME, signer.SignerId.ToString, content)
  End Sub

  ''' <summary>
  ''' Same fetch, overlay and PUT as UpdateSigner, but the request carries the "replace" segment.
  ''' </summary>
  Public Shared Sub ReplaceSigner(ByVal signer As SignerDomain)
    If signer Is Nothing Then Exit Sub
    Dim signerEntity As SignerEntity = GetSignerEntity(signer.SignerId)
    If signerEntity Is Nothing Then Exit Sub

    UpdateSignerEntity(signerEntity, signer)

    Dim content As String = JsonConvert.SerializeObject(signerEntity, SerializerSettings)

    CommonMethods.ExecuteApiRequest_Put(SIGNER_ENTITY_NAME, signer.SignerId.ToString, content, "replace")
  End Sub

  Public Shared Sub DeleteSigner(ByVal signer As SignerDomain)
    ' The If avoids reading SignerId from a null signer; the GET acts as an existence check, so no
    ' DELETE is sent for an id the server does not return.
    Dim signerEntity As SignerEntity = If(signer Is Nothing, Nothing, GetSignerEntity(signer.SignerId))
    If signer Is Nothing OrElse signerEntity Is Nothing Then Exit Sub
    CommonMethods.ExecuteApiRequest_Delete(SIGNER_ENTITY_NAME, signer.SignerId.ToString)
  End Sub

  ''' <summary>
  ''' A SigningApiException is logged with its extended info and then rethrown. Any other exception
  ''' is only logged, so the caller sees the call as successful.
  ''' </summary>
  Public Shared Sub UpdateSignerReminderPaused(ByVal provider As Provider, ByVal signerId As Guid, ByVal reminderPaused As Boolean)
    Try
      Dim reminderStateDescriptor As New SignerReminderStateDescriptor With {
        .SignerId = signerId,
        .ReminderPaused = reminderPaused
      }
      Dim content As String = JsonConvert.SerializeObject(reminderStateDescriptor, SerializerSettings)

      ' Sends only the id and the paused flag to the "reminder" segment, not the full entity.
      CommonMethods.ExecuteApiRequest_Put(SIGNER_ENTITY_NAME, reminderStateDescriptor.SignerId, content, "reminder")

    Catch signEx As SigningApiException
      Dim ex As String = $"{signEx.ToString}{vbNewLine}-------107175------{vbNewLine}{signEx.GetExtendedInfo}"
      LogException.Log(provider, ex, ExceptionType.Exception, True)
      Throw signEx
    Catch generalEx As Exception
      LogException.Log(provider, generalEx.ToString, ExceptionType.Exception, True)
    End Try
  End Sub

  ''' <summary>
  ''' Marks reminder to resend.
  ''' </summary>
  Public Shared Sub ResendReminder(ByVal provider As Provider, ByVal signerId As Guid)
    Try

      ' The request body is empty; the action is carried entirely by the "resendreminder" segment.
      ' Error handling matches UpdateSignerReminderPaused.
      CommonMethods.ExecuteApiRequest_Put(SIGNER_ENTITY_NAME, signerId, String.Empty, "resendreminder")

    Catch signEx As SigningApiException
      Dim ex As String = $"{signEx.ToString}{vbNewLine}-------107175------{vbNewLine}{signEx.GetExtendedInfo}"
      LogException.Log(provider, ex, ExceptionType.Exception, True)
      Throw signEx
    Catch generalEx As Exception
      LogException.Log(provider, generalEx.ToString, ExceptionType.Exception, True)
    End Try
  End Sub

#Region "Private signer entity functions"

  ''' <summary>
  ''' Unlike the overload that takes a signer, this sends the DELETE without first checking that the
  ''' signer exists.
  ''' </summary>
  Public Shared Sub DeleteSigner(ByVal signerId As Guid)
    CommonMethods.ExecuteApiRequest_Delete(SIGNER_ENTITY_NAME, signerId.ToString)
  End Sub

  ''' <summary>
  ''' Returns Nothing when the response body is empty or null.
  ''' </summary>
  Private Shared Function GetSignerEntity(ByVal signerId As Guid) As SignerEntity
    Dim responseBody As String = CommonMethods.ExecuteApiRequest_GetObject(SIGNER_ENTITY_NAME, signerId.ToString)
    Dim signerEntity As SignerEntity = Nothing
    If Not String.IsNullOrEmpty(responseBody) Then
      signerEntity = JsonConvert.DeserializeObject(Of SignerEntity)(responseBody, SerializerSettings)
    End If
    Return signerEntity
  End Function

  Private Shared Function GetSignerEntityList() As List(Of SignerEntity)
    Dim responseBody As String = CommonMethods.ExecuteApiRequest_GetList(SIGNER_ENTITY_NAME)

    Dim signerEntityList As List(Of SignerEntity) = Nothing
    If Not String.IsNullOrEmpty(responseBody) Then
      signerEntityList = JsonConvert.DeserializeObject(Of List(Of SignerEntity))(responseBody, SerializerSettings)
    End If
    Return signerEntityList
  End Function

#End Region

#Region "converting functons"

  ''' <summary>
  ''' Builds a new signer through SignerDomain.Create(provider) and fills it with the shared mapping
  ''' used by CreateSigner.
  ''' </summary>
  Friend Shared Function ConvertSignerEntityToSigner(ByVal provider As Provider, ByVal signerEntity As SignerEntity, ByVal parentEnvelopeSigningType As SigningType) As SignerDomain
    If signerEntity Is Nothing Then Return Nothing

    Dim signer As SignerDomain = SignerDomain.Create(provider)
    UpdateSigner(signer, signerEntity, parentEnvelopeSigningType)

    Return signer
  End Function

  ''' <summary>
  ''' SigningType comes from the parameter, not from the entity. Language and ValidationDownload are
  ''' written by UpdateSignerEntity but are not read back here.
  ''' </summary>
  Private Shared Sub UpdateSigner(ByRef signer As SignerDomain, ByVal SignerEntity As SignerEntity, ByVal parentEnvelopeSigningType As SigningType)
    If SignerEntity Is Nothing Then Exit Sub
    If SignerEntity Is Nothing Then Exit Sub

    signer.SignerId = SignerEntity.SignerId
    ' A non-numeric or missing ExternalSignerId becomes 0; for example "42" gives 42 and "abc"
    ' gives 0.
    If Not Integer.TryParse(SignerEntity.ExternalSignerId, signer.InternalSignerId) Then
      signer.InternalSignerId = 0
    End If
    signer.SigningType = parentEnvelopeSigningType
    signer.SignerFullName = SignerEntity.Name
    signer.SignerEmail = SignerEntity.Email
    signer.AccessCode = SignerEntity.AccessCode
    signer.Sort = SignerEntity.Sorting
    signer.Status = SignerEntity.Status
    signer.RejectedReason = SignerEntity.RejectedReason
    signer.IsInternalUser = SignerEntity.IsInternalUser
    signer.RoleId = SignerEntity.SignerRole
    signer.OnBehalfOf = SignerEntity.OnBehalfOf
    ' A null ReminderPaused is read as not paused.
    signer.ReminderPaused = If(SignerEntity.ReminderPaused, False)

    signer.UniqueId = SignerEntity.UniqueId
    signer.MessageSubject = SignerEntity.MessageSubject
    signer.MessageBody = SignerEntity.MessageBody

    ' When the entity has no Validation, the signer keeps whatever value Create gave it.
    If SignerEntity.Validation IsNot Nothing Then signer.Validation = SignerEntity.Validation 'used for other validation types eg. CPR
    'patch for incorrect behaviour of Validation field in database
    Dim isCpr As Boolean? = If(SignerEntity.Validation = SecurityLevelType.Cpr, True, Nothing)
    ' Each flag is True on a match and Nothing otherwise, never False; a null Validation also
    ' yields Nothing.
    Dim isMobilePhone As Boolean? = If(SignerEntity.Validation = SecurityLevelType.MobilePhone, True, Nothing)
    Dim isEan As Boolean? = If(SignerEntity.Validation = SecurityLevelType.Ean, True, Nothing)
    ' Because the flag is never False, this test always passes. The inner test admits only
    ' MobilePhone validation with a non-empty number, which sets SignerMobilePhone and CPR and
    ' then exits before the ID branch.
    If isMobilePhone OrElse isMobilePhone Is Nothing Then
      If Not String.IsNullOrEmpty(SignerEntity.MobilePhone) AndAlso isMobilePhone IsNot Nothing Then
        'second check is obsolete
        signer.SignerMobilePhone = SignerEntity.MobilePhone
        If Not String.IsNullOrEmpty(SignerEntity.CPR) Then signer.CPR = SignerEntity.CPR
        Exit Sub
      End If
    End If
    ' isId is True for Cpr or Ean validation and Nothing for every other value.
    Dim isId As Boolean? = If(isCpr = True, True, Nothing)
    isId = If(isEan = True, True, isId)
    If isId = True OrElse isId Is Nothing Then
      ' This reverses the Cpr/Ean case of UpdateSignerEntity. For example, Validation Cpr with CPR
      ' "A" and MobilePhone "B" gives SignerMobilePhone "A" and PhoneNumber "B". For other
      ' validations neither field is set here.
      If Not String.IsNullOrEmpty(SignerEntity.CPR) AndAlso isId IsNot Nothing Then
        'second check is obsolete
        signer.SignerMobilePhone = SignerEntity.CPR
        If Not String.IsNullOrEmpty(SignerEntity.MobilePhone) Then signer.PhoneNumber = SignerEntity.MobilePhone
      End If
    End If
  End Sub

  Friend Shared Function ConvertSignerToSignerEntity(ByVal signer As SignerDomain) As SignerEntity
    If signer Is Nothing Then Return Nothing

    Dim signerEntity As New SignerEntity
    UpdateSignerEntity(signerEntity, signer)

    Return signerEntity
  End Function

  ''' <summary>
  ''' Reads from signer without a null check, so callers must pass a non-null signer. CPR and CVR
  ''' are only written in their matching cases below, so during an update any other stored values
  ''' are kept.
  ''' </summary>
  Private Shared Sub UpdateSignerEntity(ByRef signerEntity As SignerEntity, ByVal signer As SignerDomain)
    If signerEntity Is Nothing Then Exit Sub
    If signerEntity Is Nothing Then Exit Sub

    signerEntity.SignerId = signer.SignerId
    ' InternalSignerId 0, the parse-failure value on load, is sent back as "0".
    signerEntity.ExternalSignerId = CStr(signer.InternalSignerId)
    signerEntity.Name = signer.SignerFullName
    signerEntity.Email = signer.SignerEmail
    signerEntity.MobilePhone = signer.SignerMobilePhone
    signerEntity.AccessCode = signer.AccessCode
    signerEntity.Sorting = signer.Sort
    signerEntity.Status = signer.Status
    signerEntity.RejectedReason = signer.RejectedReason
    signerEntity.Language = CType(signer.Language, LanguageType)
    ' Language, Validation, ValidationDownload and RoleId are converted to the entity's enums with
    ' CType, with no check that the value is a defined member.
    signerEntity.Validation = CType(signer.Validation, SecurityLevelType)
    signerEntity.ValidationDownload = CType(signer.ValidationDownload, SecurityLevelType)
    signerEntity.SignerRole = CType(signer.RoleId, SigningEnums.SignerRole)
    signerEntity.IsInternalUser = signer.IsInternalUser
    signerEntity.OnBehalfOf = signer.OnBehalfOf
    signerEntity.ReminderPaused = signer.ReminderPaused
    signerEntity.UniqueId = signer.UniqueId
    signerEntity.MessageSubject = signer.MessageSubject
    signerEntity.MessageBody = signer.MessageBody

    ' SignerMobilePhone carries the ID for ID validations: Cpr and Ean go to CPR, Cvr goes to CVR.
    ' MobilePhone was set from it above; for Cpr and Ean it takes PhoneNumber instead.
    Select Case signer.Validation
      Case SecurityLevelType.Cpr
        signerEntity.CPR = signer.SignerMobilePhone
        signerEntity.MobilePhone = signer.PhoneNumber
      Case SecurityLevelType.Cvr
        signerEntity.CVR = signer.SignerMobilePhone
      Case SecurityLevelType.Ean
        signerEntity.CPR = signer.SignerMobilePhone
        signerEntity.MobilePhone = signer.PhoneNumber
      Case Else
        signerEntity.MobilePhone = signer.SignerMobilePhone
    End Select

    ' EnvelopeId is left untouched when the signer has no envelope.
    If signer.Envelope(False) IsNot Nothing Then signerEntity.EnvelopeId = signer.Envelope(False).EnvelopeId
  End Sub

  ''' <summary>
  ''' Builds a readable dump. Optional text fields are omitted or reported as "is null", and any
  ''' exception while building is swallowed so that the partial text is returned.
  ''' </summary>
  Public Shared Function DebugGetString(ByVal signerEntity As SignerEntity) As String
    If signerEntity Is Nothing Then Return "signerEntity is null"

    Dim v As New StringBuilder

    Try

      If Not String.IsNullOrEmpty(signerEntity.Name) Then v.AppendLine($"Name: {signerEntity.Name}")
      v.AppendLine($"SignerId: {signerEntity.SignerId.ToString}")
      v.AppendLine($"EnvelopeId: {signerEntity.EnvelopeId.ToString}")
      If Not String.IsNullOrEmpty(signerEntity.Email) Then v.AppendLine($"Email: {signerEntity.Email}")
      v.AppendLine($"Status: {signerEntity.Status.ToString}({CInt(signerEntity.Status).ToString})")
      v.AppendLine($"SignerType: {signerEntity.SignerType.ToString}({CInt(signerEntity.SignerType).ToString})")
      If Not String.IsNullOrEmpty(signerEntity.Ipnumber) Then v.AppendLine($"Ipnumber: {signerEntity.Ipnumber.ToString}")
      ' Validation is printed only when it is a defined SecurityLevelType member, so unknown
      ' numeric values are left out.
      If signerEntity.Validation.HasValue AndAlso [Enum].IsDefined(GetType(SecurityLevelType), signerEntity.Validation) Then
        v.AppendLine($"Validation: {signerEntity.Validation.Value.ToString}({CInt(signerEntity.Validation.Value).ToString})")
      End If
      If Not String.IsNullOrEmpty(signerEntity.MobilePhone) Then v.AppendLine($"MobilePhone: {signerEntity.MobilePhone}") Else v.AppendLine("MobilePhone is null")
      If Not String.IsNullOrEmpty(signerEntity.CPR) Then v.AppendLine($"CPR: {signerEntity.CPR}") Else v.AppendLine("CPR is null")

    Catch generalEx As Exception

    End Try

    Return v.ToString
  End Function

#End Region

End Class
