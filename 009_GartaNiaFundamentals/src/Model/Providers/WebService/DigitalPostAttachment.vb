' Saves and loads digital post attachments through the web service. Save sends one attachment as
' XML and does not read the reply. LoadByShipmentId sends a shipment id and parses the XML reply
' into a list.
Imports GartaNia.Fundamentals.Model.DigitalPost

Namespace Model.Providers.WebService
Public Class DigitalPostAttachment
    Inherits Providers.DigitalPostAttachment

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As WebService.Provider
        Get
            Return DirectCast(Provider, Provider)
        End Get
    End Property

    Public Overrides Sub Save(ByVal attachment As Attachment)

        Dim request As Provider.Request = New Provider.Request
        request.Parameters.Add("attachment", attachment.ToXmlString)
        WebServiceProvider.Execute(Enums.Job.Save_DigitalPostAttachment_10714001, request)

    End Sub

    Public Overrides Function LoadByShipmentId(shipmentId As Integer) As GartaNiaObjectList(Of Attachment)
        Dim request As Provider.Request = New Provider.Request
        request.Parameters.Add("shipmentId", shipmentId)
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Load_DigitalPostAttachment_10714002, request)
        ' A null reply returns Nothing, not an empty list, so callers must tell the two cases
        ' apart.
        If response.ServerReturnedNull = True Then
            Return Nothing
        Else
            Dim attachments As GartaNiaObjectList(Of Attachment) = New GartaNiaObjectList(Of Attachment)
            ' The list is built by FromXmlString from the whole reply text, using the provider's
            ' DigitalPostAttachment member.
            Return GartaNiaObjectList(Of Attachment).FromXmlString(Provider.DigitalPostAttachment, response.ToString)
        End If
    End Function

End Class
End Namespace
