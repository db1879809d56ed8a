' Uploads a document's bytes to the signing API in chunks of at most 4,000,000 bytes, each sent as
' a PATCH to the "envelopedocuments" entity with the "content" suffix. SaveDocumentContent hashes
' the whole content first, then fills one shared EnvelopeDocumentContent object per chunk with
' offsets, total length and a per-chunk MD5. It hands that object to CreateEnvelopeDocumentContent
' and allows up to three attempts per chunk. CreateEnvelopeDocumentContent converts the model to a
' DTO, serializes it with Newtonsoft.Json, and copies fields from a non-empty reply back onto the
' model. Chunks go out strictly in order, and the whole-content MD5 is set only on the last one.
Imports SigningModel
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Signing
Imports System.Security.Cryptography
Imports System.IO
Imports Newtonsoft

Public Class EnvelopeDocumenContent
    Const ENVELOPEDOCUMENT_ENTITY_NAME = "envelopedocuments"
    ''' <summary>
    ''' Upper bound for one chunk. For example, 9,000,000 bytes are sent as three requests covering
    ''' 0–4,000,000, 4,000,000–8,000,000 and 8,000,000–9,000,000.
    ''' </summary>
    Const CUNK_SIZE_BYTES As Integer = 4000000

    ''' <summary>
    ''' A new settings object is built on each access; MaxDepth of Integer.MaxValue lifts Json.NET's
    ''' nesting limit.
    ''' </summary>
    Private Shared ReadOnly Property SerializerSettings() As Json.JsonSerializerSettings
        Get
            Return New Json.JsonSerializerSettings With {.MaxDepth = Integer.MaxValue}
        End Get
    End Property

    ''' <summary>
    ''' Returns Guid.Empty only when the reply string is empty. Any non-empty reply counts as
    ''' success and returns the model's DocumentId, which may have been replaced from the reply.
    ''' </summary>
    Public Shared Function CreateEnvelopeDocumentContent(ByRef envelopeDocumentContent As EnvelopeDocumentContent) As Guid
        If (Not envelopeDocumentContent Is Nothing) Then
            Dim envDocContentEntity As EnvelopeDocumentContentDto = ConvertEnvelopeDocumentContentToEnvelopeDocumentContentEntity(envelopeDocumentContent)
            Dim jsonString = json.JsonConvert.SerializeObject(envDocContentEntity, SerializerSettings)
            ' Every chunk is patched under the same DocumentId; the chunk's position is carried in
            ' the body through ChunkStart and ChunkEnd.
            Dim retval As String = CommonMethods.ExecuteApiRequest_Patch(ENVELOPEDOCUMENT_ENTITY_NAME, envelopeDocumentContent.DocumentId.ToString(), jsonString, "content")
            If Not String.IsNullOrEmpty(retval) Then
                envDocContentEntity = json.JsonConvert.DeserializeObject(Of EnvelopeDocumentContentDto)(retval, SerializerSettings)
                ' A reply whose DocumentId is Guid.Empty leaves the model unchanged, yet the call
                ' still returns the model's own id below.
                If Not (envDocContentEntity.DocumentId.Equals(Guid.Empty)) Then
                    UpdateEnvelopeDocumentContent(envelopeDocumentContent, envDocContentEntity)
                End If
            Else
                Return Guid.Empty
            End If
        End If
        Return envelopeDocumentContent.DocumentId
    End Function

    ''' <summary>
    ''' Hashes from the stream's current position to its end and returns the 16-byte digest as a
    ''' 24-character Base64 string; the stream is left at its end.
    ''' </summary>
    Public Shared Function CalculateMD5(ByVal content As Stream) As String
        Dim md5Hasher As MD5 = MD5.Create()
        Return Convert.ToBase64String(md5Hasher.ComputeHash(content))
    End Function

    Public Shared Function CalculateMD5(ByVal content As Byte()) As String
        Dim md5Hasher As MD5 = MD5.Create()
        Return Convert.ToBase64String(md5Hasher.ComputeHash(content))
    End Function

    Private Shared Function GetDefaultEnvelopeDocument(ByRef newThreadProvider As Provider, envelopeDocument As Signing.EnvelopeDocument) As EnvelopeDocumentContent
        Dim envelopeDocumentContent As EnvelopeDocumentContent = Signing.EnvelopeDocumentContent.Create(newThreadProvider)
        envelopeDocumentContent.DocumentId = envelopeDocument.EnvelopeDocumentId
        envelopeDocumentContent.EnvelopeId = envelopeDocument.EnvelopeId
        Return envelopeDocumentContent
    End Function

    Public Shared Sub SaveDocumentContent(ByVal newThreadProvider As Provider, ByVal envelopeDocument As Signing.EnvelopeDocument, ByVal content As Byte())
        Dim bytesToSave As Byte() = Nothing
        Dim currentPosition As Integer = 0
        Dim envelopeDocumentContent = GetDefaultEnvelopeDocument(newThreadProvider, envelopeDocument)

        Using stream As New MemoryStream(content)
            ' The stream is hashed before slicing and is left at its end, which is why each chunk
            ' seeks to its own start before reading.
            Dim fullMD5 As String = CalculateMD5(stream)
            Dim chunk As Integer = 0
            ' Empty content never enters the loop, so nothing is sent and no request is made.
            While currentPosition < stream.Length

                chunk = chunk + 1
                ' stream.Length is a Long; the cast back to Integer holds because the result never
                ' exceeds 4,000,000.
                Dim chunkSize = CType(Math.Min(CUNK_SIZE_BYTES, stream.Length - currentPosition), Integer)

                ' A fresh array of exactly chunkSize bytes per chunk, so the last chunk is not
                ' padded and the previous chunk's array is not reused.
                ReDim bytesToSave(chunkSize - 1)
                stream.Seek(currentPosition, SeekOrigin.Begin)
                stream.Read(bytesToSave, 0, chunkSize)

                envelopeDocumentContent.Content = bytesToSave
                envelopeDocumentContent.ChunkStart = currentPosition
                ' ChunkEnd is exclusive: a chunk at 4,000,000 with 4,000,000 bytes ends at
                ' 8,000,000, which is where the next chunk starts.
                envelopeDocumentContent.ChunkEnd = currentPosition + chunkSize
                envelopeDocumentContent.TotalLength = stream.Length
                envelopeDocumentContent.Md5 = CalculateMD5(bytesToSave)
                ' TotalLength was just set, so HasValue is true and this reduces to ChunkEnd =
                ' TotalLength. In the 9,000,000-byte example, only the third chunk gets True.
                envelopeDocumentContent.IsLastChunk = If(envelopeDocumentContent.TotalLength.HasValue, envelopeDocumentContent.ChunkEnd = envelopeDocumentContent.TotalLength, CType(Nothing, Boolean?)).Value

                ' Earlier chunks send whatever FullMd5 the shared object already holds, which can
                ' include a value copied from a previous reply by UpdateEnvelopeDocumentContent.
                If envelopeDocumentContent.IsLastChunk Then envelopeDocumentContent.FullMd5 = fullMD5

                Try
                    Dim attempt As Integer = 0
                    ' A Guid.Empty result uses up an attempt, and a third one raises an
                    ' exception. An exception on the third attempt is rethrown, which stops
                    ' the upload, so the remaining chunks are not sent.
                    While attempt < 3
                        Try
                            ' The same object is resent on each attempt. A successful reply may
                            ' overwrite its DocumentId, EnvelopeId, Content, Md5 and FullMd5. The
                            ' next iteration reassigns Content, Md5, the offsets and TotalLength,
                            ' but a replaced DocumentId carries into later chunks.
                            Dim createResult = CreateEnvelopeDocumentContent(envelopeDocumentContent)
                            If createResult <> Guid.Empty Then
                                Exit While
                            End If
                            attempt = attempt + 1
                            If attempt >= 3 Then
                                Throw New InvalidOperationException("The document content chunk was not stored.")
                            End If
                        Catch ex As Exception
                            attempt = attempt + 1
                            If attempt >= 3 Then
                                Throw ex
                            End If
                        End Try
                    End While
                Catch ex As Exception
                    Throw ex
                End Try

                ' The position advances only after the chunk was accepted; an exception above
                ' leaves the loop first.
                currentPosition = currentPosition + chunkSize
            End While
        End Using
    End Sub

#Region "Convertors"

    ''' <summary>
    ''' Copies back only the identity, content and hash fields; chunk offsets, TotalLength and
    ''' IsLastChunk on the model stay as sent.
    ''' </summary>
    Private Shared Sub UpdateEnvelopeDocumentContent(ByRef envelopeDocumentContent As EnvelopeDocumentContent, ByVal envelopeDocumentEntity As EnvelopeDocumentContentDto)
        If Not envelopeDocumentEntity Is Nothing AndAlso Not envelopeDocumentEntity Is Nothing Then
            envelopeDocumentContent.EnvelopeId = envelopeDocumentEntity.EnvelopeId
            envelopeDocumentContent.DocumentId = envelopeDocumentEntity.DocumentId
            envelopeDocumentContent.Content = envelopeDocumentEntity.Content
            envelopeDocumentContent.Md5 = envelopeDocumentEntity.Md5
            envelopeDocumentContent.FullMd5 = envelopeDocumentEntity.FullMd5
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing for a Nothing model; otherwise returns a new DTO carrying all nine mapped
    ''' fields.
    ''' </summary>
    Friend Shared Function ConvertEnvelopeDocumentContentToEnvelopeDocumentContentEntity(envelopeDocumentContent As EnvelopeDocumentContent) As EnvelopeDocumentContentDto
        Dim envDocContentEntity As EnvelopeDocumentContentDto = Nothing
        If Not envelopeDocumentContent Is Nothing Then
            envDocContentEntity = New EnvelopeDocumentContentDto
            UpdateEnvelopeDocumentContentDto(envDocContentEntity, envelopeDocumentContent)
        End If
        Return envDocContentEntity
    End Function

    ''' <summary>
    ''' Unlike the reverse mapping, this copies the chunk metadata too, so every PATCH body states
    ''' where its bytes belong.
    ''' </summary>
    Private Shared Sub UpdateEnvelopeDocumentContentDto(ByRef EnvelopeDocumentContentEntity As EnvelopeDocumentContentDto, envelopeDocumentContent As EnvelopeDocumentContent)
        If Not EnvelopeDocumentContentEntity Is Nothing AndAlso Not EnvelopeDocumentContentEntity Is Nothing Then
            EnvelopeDocumentContentEntity.DocumentId = envelopeDocumentContent.DocumentId
            EnvelopeDocumentContentEntity.EnvelopeId = envelopeDocumentContent.EnvelopeId
            EnvelopeDocumentContentEntity.Content = envelopeDocumentContent.Content
            EnvelopeDocumentContentEntity.Md5 = envelopeDocumentContent.Md5
            EnvelopeDocumentContentEntity.FullMd5 = envelopeDocumentContent.FullMd5
            EnvelopeDocumentContentEntity.ChunkStart = envelopeDocumentContent.ChunkStart
            EnvelopeDocumentContentEntity.ChunkEnd = envelopeDocumentContent.ChunkEnd
            EnvelopeDocumentContentEntity.TotalLength = envelopeDocumentContent.TotalLength
            EnvelopeDocumentContentEntity.IsLastChunk = envelopeDocumentContent.IsLastChunk
        End If
    End Sub

#End Region

End Class
