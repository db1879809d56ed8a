' Builds one bounce event in the shape of an email event webhook payload and posts it to the
' "sendgrid/events" endpoint. The event is tied to an envelope and a signer through
' EmailEnvelopeUniqueId and EmailSignerUniqueId, and it carries the given reject reason. The body
' is a JSON array holding that one object, and the reply is not read.
Imports Newtonsoft

Public Class SendGrid
    Const SEND_GRID_API_EVENTS = "sendgrid/events"

    Private Shared ReadOnly Property SerializerSettings() As Json.JsonSerializerSettings
        Get
            Return New Json.JsonSerializerSettings With {.MaxDepth = Integer.MaxValue}
        End Get
    End Property

    Public Shared Sub ProcessEvents(envelopeUniqueId As Guid, signerUniqueId As Guid, rejectReason As String)
        Dim jsonEntity As String = BuildEventJsonEntity(envelopeUniqueId, signerUniqueId, rejectReason)
        CommonMethods.ExecuteApiRequest_Post(SEND_GRID_API_EVENTS, jsonEntity, False, False)
    End Sub

    Private Shared Function BuildEventJsonEntity(envelopeUniqueId As Guid, signerUniqueId As Guid, rejectReason As String) As String
        ' The email, smtp-id, event and status values are fixed, so only the reason, the two ids
        ' and the timestamp vary between calls.
        Dim eventEntity = New Dictionary(Of String, Object) From {
            {"email", "test.signer@mailbox.example"},
            {"timestamp", CType((DateTime.UtcNow - New DateTime(1970, 1, 1, 0, 0, 0)).TotalSeconds, Int64)},
            {"smtp-id", "<14c5d75ce93.dfd.64b469@ismtpd-555>"},
            {"event", "bounce"},
            {"status", "5.0.0"},
            {"reason", rejectReason},
            {"EmailSignerUniqueId", signerUniqueId},
            {"EmailEnvelopeUniqueId", envelopeUniqueId}
        }
        Return json.JsonConvert.SerializeObject(New List(Of Object) From {eventEntity}, SerializerSettings)
    End Function

End Class
