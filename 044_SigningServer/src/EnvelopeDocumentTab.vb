' Converts Signing.EnvelopeDocumentTab models to EnvelopeDocumentTabEntity and posts single tabs
' to the "envelopedocumenttabs" endpoint. CreateEnvelopeDocumentTab serializes the converted
' entity with Newtonsoft.Json and does not read the reply, so the model receives nothing back. The
' converter is Friend so that EnvelopeDocument can embed tabs in a document entity.
Imports SigningModel
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Signing
Imports Newtonsoft

Public Class EnvelopeDocumentTab

    Const ENVELOPEDOCUMENTTAB_ENTITY_NAME = "envelopedocumenttabs"

    Private Shared ReadOnly Property SerializerSettings() As Json.JsonSerializerSettings
        Get
            Return New Json.JsonSerializerSettings With {.MaxDepth = Integer.MaxValue}
        End Get
    End Property

    Public Shared Sub CreateEnvelopeDocumentTab(ByRef envelopeDocumenttab As Signing.EnvelopeDocumentTab)
        If (Not envelopeDocumenttab Is Nothing) Then
            Dim envDocTabEntity As EnvelopeDocumentTabEntity = ConvertEnvelopeDocumentTabToEnvelopeDocumentTabEntity(envelopeDocumenttab)
            Dim jsonString = json.JsonConvert.SerializeObject(envDocTabEntity, SerializerSettings)
            ' The return value is ignored, so the caller learns nothing about the created tab from
            ' this method.
            CommonMethods.ExecuteApiRequest_Post(ENVELOPEDOCUMENTTAB_ENTITY_NAME, jsonString, True, True)
        End If
    End Sub

#Region "Convertors"

    ''' <summary>
    ''' Returns Nothing for a Nothing tab, otherwise a new entity with the mapped fields.
    ''' </summary>
    Friend Shared Function ConvertEnvelopeDocumentTabToEnvelopeDocumentTabEntity(envelopeDocumentTab As Signing.EnvelopeDocumentTab) As EnvelopeDocumentTabEntity
        Dim envelopeDocumentTabEntity As EnvelopeDocumentTabEntity = Nothing
        If Not envelopeDocumentTab Is Nothing Then
            envelopeDocumentTabEntity = New EnvelopeDocumentTabEntity
            UpdateEnvelopeDocumentTabEntity(envelopeDocumentTabEntity, envelopeDocumentTab)
        End If
        Return envelopeDocumentTabEntity
    End Function

    ''' <summary>
    ''' The model's InternalSignerId is sent as ExternalSignerId. The page height and width go with
    ''' the position, so PosX and PosY are sent together with the page size they were measured
    ''' against.
    ''' </summary>
    Private Shared Sub UpdateEnvelopeDocumentTabEntity(ByRef envelopeDocumentTabEntity As EnvelopeDocumentTabEntity, envelopeDocumentTab As Signing.EnvelopeDocumentTab)
        If Not envelopeDocumentTabEntity Is Nothing AndAlso Not envelopeDocumentTabEntity Is Nothing Then
            envelopeDocumentTabEntity.DocumentId = envelopeDocumentTab.DocumentId
            envelopeDocumentTabEntity.SignerId = envelopeDocumentTab.SignerId
            envelopeDocumentTabEntity.ExternalSignerId = envelopeDocumentTab.InternalSignerId
            envelopeDocumentTabEntity.Page = envelopeDocumentTab.Page
            envelopeDocumentTabEntity.TabType = envelopeDocumentTab.TabType
            envelopeDocumentTabEntity.PosX = envelopeDocumentTab.PosX
            envelopeDocumentTabEntity.PosY = envelopeDocumentTab.PosY
            envelopeDocumentTabEntity.PageHeight = envelopeDocumentTab.PageHeight
            envelopeDocumentTabEntity.PageWidth = envelopeDocumentTab.PageWidth
        End If
    End Sub
#End Region

End Class
