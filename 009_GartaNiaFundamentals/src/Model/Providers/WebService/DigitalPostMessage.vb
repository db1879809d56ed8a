' Stores, loads and retries digital post messages through the web-service provider. Each method
' packs its arguments into a Provider.Request, runs one Enums.Job via WebServiceProvider.Execute,
' and turns the reply into a Message, a Message list, an id or nothing. Messages travel to the
' server as XML through their own ToXmlString, while receipt-state lists use the shared
' SerializeIntoXML helper. On a null reply, LoadByEmptyBusinessReceipts, LoadAllByShipmentId and
' LoadByStatus return an empty list, whereas the single-message loads return Nothing.
Imports GartaNia.Fundamentals.Model.DigitalPost
Imports System.Xml.Serialization
Namespace Model.Providers.WebService

    Public Class DigitalPostMessage
        Inherits Providers.DigitalPostMessage

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                ' DirectCast throws InvalidCastException if the inherited Provider is not the
                ' web-service Provider.
                Return DirectCast(Provider, Provider)
            End Get
        End Property


        ''' <summary>
        ''' The reply is read as a single XML element and rebuilt into one Message; a null reply
        ''' gives Nothing.
        ''' </summary>
        Public Overrides Function LoadByDocumentId(documentId As Integer) As Message
            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.FindDigitalPostMessagesByDocumentId, request)
            If response.ServerReturnedNull Then Return Nothing
            Return Model.DigitalPost.Message.FromXml(Me.Provider, response.ToXmlElement())
        End Function

        ''' <summary>
        ''' Retry and RetryErrored each send only an id and never inspect the reply, so a null reply
        ''' goes unnoticed.
        ''' </summary>
        Public Overrides Sub Retry(messageId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("id", messageId)
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.RetryMessage, request)
        End Sub

        Public Overrides Sub RetryErrored(shipmentId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("shipmentId", shipmentId)
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.RetryShipmentMessages, request)
        End Sub
        ''' <summary>
        ''' Save a message to the database.
        ''' </summary>
        ''' <returns>The new id of the entry.</returns>
        Public Overrides Function Save(message As Message) As Integer
            Dim request As New Provider.Request
            ' The message is sent as its own XML string under the key m. The reply text is
            ' converted to the new id with CType, so "42" gives 42, a null reply gives 0, and
            ' non-numeric text throws InvalidCastException.
            request.Parameters.Add("m", message.ToXmlString())
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.SaveMessage, request)

            If response.ServerReturnedNull Then Return 0
            Return CType(response.ToString(), Integer)

        End Function

        Public Overrides Sub Delete(messageId As Integer)
            Dim request As New Provider.Request
            ' The id goes under the key mI, unlike LoadById and Retry, which use id.
            request.Parameters.Add("mI", messageId)
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.DeleteMessage, request)
        End Sub

        Public Overrides Function LoadByEmptyBusinessReceipts(shipmentId As Integer) As GartaNiaObjectList(Of Message)
            Dim request As New Provider.Request
            ' Here shipmentId is sent as a string, while the other methods add integers directly.
            request.Parameters.Add("shipmentId", shipmentId.ToString())
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.LoadMessagesByEmptyBusinessReceipts, request)
            ' A null reply yields an empty list, so callers can loop over the result without a
            ' Nothing check.
            If response.ServerReturnedNull Then Return New GartaNiaObjectList(Of Message)()
            Dim messages As New GartaNiaObjectList(Of Message)
            Return GartaNiaObjectList(Of Message).FromXmlString(Me.Provider.DigitalPostMessage, response.ToString())
        End Function

        ''' <summary>
        ''' Serializes any object with an XmlSerializer built for its runtime type, not the declared
        ''' Object type. Because StringWriter reports UTF-16, the XML declaration says utf-16.
        ''' Serialization errors surface as InvalidOperationException.
        ''' </summary>
        Public Shared Function SerializeIntoXML(_Object As Object) As [String]
            Dim oXmlSerializer As New XmlSerializer([_Object].[GetType]())
            Dim _XML As New System.IO.StringWriter()
            oXmlSerializer.Serialize(_XML, [_Object])
            Return _XML.ToString()
        End Function

        Public Overrides Sub UpdateBusinessReceipt(receiptStates As GartaNiaObjectList(Of BusinessReceiptStates))
            Dim request As New Provider.Request
            ' The receipt states are copied into a List(Of BusinessReceiptStates), and that list
            ' is what gets serialized. The parameter therefore carries XmlSerializer's
            ' ArrayOfBusinessReceiptStates form.
            Dim list As New List(Of BusinessReceiptStates)
            For Each item As BusinessReceiptStates In receiptStates
                list.Add(item)
            Next
            request.Parameters.Add("states", SerializeIntoXML(list))
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.UpdateMessageBusinessReceiptState, request)
        End Sub

        Public Overrides Function LoadAllByShipmentId(shipmentId As Integer) As GartaNiaObjectList(Of Message)
            Dim request As New Provider.Request
            request.Parameters.Add("shI", shipmentId)
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.LoadMessagesByShipmentId, request)
            If response.ServerReturnedNull Then Return New GartaNiaObjectList(Of Message)()
            Return GartaNiaObjectList(Of Message).FromXmlString(Me.Provider.DigitalPostMessage, response.ToString())
        End Function

        Public Overrides Function LoadByStatus(statusPattern As Message.StatusEnum) As GartaNiaObjectList(Of Message)
            Dim request As New Provider.Request
            request.Parameters.Add("statusPattern", CInt(statusPattern))
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.DigitalPost_Message_LoadByStatus, request)
            If response.ServerReturnedNull Then Return New GartaNiaObjectList(Of Message)()
            Return GartaNiaObjectList(Of Message).FromXmlString(Me.Provider.DigitalPostMessage, response.ToString())
        End Function

        Public Overrides Function LoadById(id As Integer) As Message
            Dim request As New Provider.Request
            request.Parameters.Add("id", id)
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.LoadMessageById, request)
            If response.ServerReturnedNull Then Return Nothing
            Return Model.DigitalPost.Message.FromXml(Me.Provider, response.ToXmlElement())
        End Function
    End Class

End Namespace
