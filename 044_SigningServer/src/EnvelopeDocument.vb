' Maps between the Signing.EnvelopeDocument model and EnvelopeDocumentEntity and drives the
' "envelopedocuments" endpoints. It lists records via GET, creates them via POST with "blank",
' updates them via PUT keyed by the document id, looks up the original and signed blob URLs, and
' deletes records. Outgoing calls convert the model, serialize it with Newtonsoft.Json, and on a
' non-empty reply deserialize it and copy fields back through the private two-argument
' UpdateEnvelopeDocument. Tabs travel only when the converter gets withTabs True, which update
' passes and create does not. Each tab is converted by EnvelopeDocumentTab.
Imports SigningModel
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Signing
Imports Newtonsoft

Public Class EnvelopeDocument

    Const ENVELOPEDOCUMENT_ENTITY_NAME = "envelopedocuments"

    Private Shared ReadOnly Property SerializerSettings() As Json.JsonSerializerSettings
        Get
            Return New Json.JsonSerializerSettings With {.MaxDepth = Integer.MaxValue}
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty list, never Nothing, when the API returns nothing; each entity is turned
    ''' into a model created from the given provider.
    ''' </summary>
    Public Shared Function LoadEnvelopeDocumentList(provider As Provider) As GartaNiaObjectList(Of Signing.EnvelopeDocument)
        Dim EnvelopeDocuments As New GartaNiaObjectList(Of Signing.EnvelopeDocument)
        ' Can be Nothing when the reply is empty, hence the guard below.
        Dim EnvelopeDocumentEntities = GetEnvelopeDocumentEntityList()
        If EnvelopeDocumentEntities IsNot Nothing AndAlso EnvelopeDocumentEntities.Count > 0 Then
            For Each EnvelopeDocumentEntity As EnvelopeDocumentEntity In EnvelopeDocumentEntities
                EnvelopeDocuments.Add(ConvertEnvelopeDocumentEntityToEnvelopeDocument(provider, EnvelopeDocumentEntity))
            Next
        End If
        Return EnvelopeDocuments
    End Function

    Public Shared Function CreateEnvelopeDocument(ByRef envelopeDocument As Signing.EnvelopeDocument) As Guid
        If (Not envelopeDocument Is Nothing) Then
            ' Tabs are left out here (withTabs False), so a new document is created without its
            ' tabs.
            Dim EnvelopeDocumentEntity As EnvelopeDocumentEntity = ConvertEnvelopeDocumentToEnvelopeDocumentEntity(envelopeDocument, False)
            Dim jsonString = json.JsonConvert.SerializeObject(EnvelopeDocumentEntity, SerializerSettings)
            Dim retval As String = CommonMethods.ExecuteApiRequest_Post(ENVELOPEDOCUMENT_ENTITY_NAME, jsonString, "blank")
            If Not String.IsNullOrEmpty(retval) Then
                EnvelopeDocumentEntity = json.JsonConvert.DeserializeObject(Of EnvelopeDocumentEntity)(retval, SerializerSettings)
                ' EnvelopeId is nullable and .Value throws if the reply lacks it. The non-empty
                ' check uses this envelope id, and UpdateEnvelopeDocument then replaces
                ' EnvelopeDocumentId with the reply's DocumentId.
                envelopeDocument.EnvelopeDocumentId = EnvelopeDocumentEntity.EnvelopeId.Value
                If Not (envelopeDocument.EnvelopeDocumentId.Equals(Guid.Empty)) Then
                    UpdateEnvelopeDocument(envelopeDocument, EnvelopeDocumentEntity)
                End If
            End If
        End If
        ' With an empty reply this is just the id the caller already had.
        Return envelopeDocument.EnvelopeDocumentId
    End Function

    ''' <summary>
    ''' Declared without a return type, so it returns the Guid boxed as Object. The one-argument
    ''' call resolves to this method, and the two-argument call inside it resolves to the private
    ''' mapper.
    ''' </summary>
    Public Shared Function UpdateEnvelopeDocument(ByRef envelopeDocument As Signing.EnvelopeDocument)
        If (Not envelopeDocument Is Nothing) Then
            Dim EnvelopeDocumentEntity As EnvelopeDocumentEntity = ConvertEnvelopeDocumentToEnvelopeDocumentEntity(envelopeDocument, True)
            Dim jsonString = json.JsonConvert.SerializeObject(EnvelopeDocumentEntity, SerializerSettings)
            ' The PUT is keyed by the current EnvelopeDocumentId, and the body includes the tabs,
            ' each restamped with that id.
            Dim retval As String = CommonMethods.ExecuteApiRequest_Put(ENVELOPEDOCUMENT_ENTITY_NAME, envelopeDocument.EnvelopeDocumentId.ToString(), jsonString)
            If Not String.IsNullOrEmpty(retval) Then
                EnvelopeDocumentEntity = json.JsonConvert.DeserializeObject(Of EnvelopeDocumentEntity)(retval, SerializerSettings)
                ' Same id handling as creation: checked against the reply's EnvelopeId, then
                ' overwritten by DocumentId in the mapper.
                envelopeDocument.EnvelopeDocumentId = EnvelopeDocumentEntity.EnvelopeId.Value
                If Not (envelopeDocument.EnvelopeDocumentId.Equals(Guid.Empty)) Then
                    UpdateEnvelopeDocument(envelopeDocument, EnvelopeDocumentEntity)
                End If
            End If
        End If
        Return envelopeDocument.EnvelopeDocumentId
    End Function

    Private Shared Function GetEnvelopeDocumentEntityList() As List(Of EnvelopeDocumentEntity)
        Dim EnvelopeDocumentEntityList As List(Of EnvelopeDocumentEntity)
        ' Fetches the whole collection with no filter; an empty reply leaves the list variable as
        ' Nothing.
        Dim retval As String = CommonMethods.ExecuteApiRequest_GetList(ENVELOPEDOCUMENT_ENTITY_NAME)
        If Not String.IsNullOrEmpty(retval) Then
            EnvelopeDocumentEntityList = json.JsonConvert.DeserializeObject(Of List(Of EnvelopeDocumentEntity))(retval, SerializerSettings)
        End If
        Return EnvelopeDocumentEntityList
    End Function

    Public Shared Function GetEnvelopeDocumentURL(provider As Provider, envelopeDocumentId As Guid) As String
        Dim URL As String = String.Empty
        ' The "blobUrl" suffix selects the document's original content URL.
        Return CommonMethods.ExecuteApiRequest_GetObjectURL(ENVELOPEDOCUMENT_ENTITY_NAME, envelopeDocumentId.ToString(), "blobUrl")
    End Function

    Public Shared Function GetEnvelopeSignedDocumentURL(provider As Provider, envelopeDocumentId As Guid) As String
        Dim URL As String = String.Empty
        ' The "signedbloburl" suffix selects the signed copy's URL for the same document key.
        Return CommonMethods.ExecuteApiRequest_GetObjectURL(ENVELOPEDOCUMENT_ENTITY_NAME, envelopeDocumentId.ToString(), "signedbloburl")
    End Function

    Public Shared Sub DeleteEnvelopeDocument(envelopeId As Guid)
        ' The Guid is sent as the record key in the "envelopedocuments" route.
        CommonMethods.ExecuteApiRequest_Delete(ENVELOPEDOCUMENT_ENTITY_NAME, envelopeId.ToString())
    End Sub


#Region "Convertors"
    ''' <summary>
    ''' Returns Nothing for a Nothing entity instead of an empty model.
    ''' </summary>
    Private Shared Function ConvertEnvelopeDocumentEntityToEnvelopeDocument(provider As Provider, envelopeDocumentEntity As EnvelopeDocumentEntity) As Signing.EnvelopeDocument
        Dim envelopedocument As Signing.EnvelopeDocument = Nothing
        If Not envelopeDocumentEntity Is Nothing Then
            envelopedocument = Signing.EnvelopeDocument.Create(provider)
            UpdateEnvelopeDocument(envelopedocument, envelopeDocumentEntity)
        End If
        Return envelopedocument
    End Function

    Private Shared Sub UpdateEnvelopeDocument(ByRef envelopeDocument As Signing.EnvelopeDocument, envelopeDocumentEntity As EnvelopeDocumentEntity)
        If Not envelopeDocumentEntity Is Nothing AndAlso Not envelopeDocumentEntity Is Nothing Then
            envelopeDocument.EnvelopeId = envelopeDocumentEntity.EnvelopeId.Value
            ' The entity's ExternalDocumentId becomes the model's InternalDocumentId; the reverse
            ' mapping swaps them back.
            envelopeDocument.InternalDocumentId = CType(envelopeDocumentEntity.ExternalDocumentId, Integer)
            envelopeDocument.EnvelopeDocumentId = envelopeDocumentEntity.DocumentId
            envelopeDocument.DocumentTitle = envelopeDocumentEntity.Name
            ' A missing PageCount becomes 0, for example Nothing gives NumberOfPages 0, and 12
            ' stays 12.
            envelopeDocument.NumberOfPages = If(envelopeDocumentEntity.PageCount.HasValue, envelopeDocumentEntity.PageCount, 0).Value
            ' A Sort of 0 or less keeps the Sort value the model already had.
            If envelopeDocumentEntity.Sort > 0 Then
                envelopeDocument.Sort = envelopeDocumentEntity.Sort
            End If
        End If
    End Sub

    ''' <summary>
    ''' withTabs defaults to True, so callers that omit it get the tabs included.
    ''' </summary>
    Friend Shared Function ConvertEnvelopeDocumentToEnvelopeDocumentEntity(envelopeDocument As Signing.EnvelopeDocument, Optional withTabs As Boolean = True) As EnvelopeDocumentEntity
        Dim envelopeDocumentEntity As EnvelopeDocumentEntity = Nothing
        If Not envelopeDocument Is Nothing Then
            envelopeDocumentEntity = New EnvelopeDocumentEntity
            UpdateEnvelopeDocumentEntity(envelopeDocumentEntity, envelopeDocument)
            If withTabs AndAlso Not envelopeDocument.Tabs Is Nothing Then
                For Each tab As Signing.EnvelopeDocumentTab In envelopeDocument.Tabs
                    ' This writes the document's id into the caller's tab objects, not just into
                    ' the entity.
                    tab.DocumentId = envelopeDocument.EnvelopeDocumentId
                    Dim tabEntity As EnvelopeDocumentTabEntity = Nothing
                    tabEntity = EnvelopeDocumentTab.ConvertEnvelopeDocumentTabToEnvelopeDocumentTabEntity(tab)
                    envelopeDocumentEntity.EnvelopeDocumentTabs.Add(tabEntity)
                Next
            End If
        End If
        Return envelopeDocumentEntity
    End Function

    ''' <summary>
    ''' Tabs are not handled here; the caller appends them after this scalar mapping.
    ''' </summary>
    Private Shared Sub UpdateEnvelopeDocumentEntity(ByRef envelopeDocumentEntity As EnvelopeDocumentEntity, envelopeDocument As Signing.EnvelopeDocument)
        If Not envelopeDocumentEntity Is Nothing AndAlso Not envelopeDocumentEntity Is Nothing Then
            envelopeDocumentEntity.EnvelopeId = envelopeDocument.EnvelopeId
            envelopeDocumentEntity.ExternalDocumentId = envelopeDocument.InternalDocumentId
            envelopeDocumentEntity.DocumentId = envelopeDocument.EnvelopeDocumentId
            ' The title passes through FixFileName before it is sent as Name.
            envelopeDocumentEntity.Name = Gartania.StringHelperFunctions.String.FixFileName(envelopeDocument.DocumentTitle, True)
            ' The document's content goes inline as Base64 in the same body.
            envelopeDocumentEntity.DocumentBase64 = envelopeDocument.ContentAsBase64String
            envelopeDocumentEntity.Sort = envelopeDocument.Sort
        End If
    End Sub
#End Region

End Class
