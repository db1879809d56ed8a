' Saves, finds and completes digital post shipments through the web-service provider. Each method
' fills a Provider.Request with named parameters, runs one Enums.Job through
' WebServiceProvider.Execute and maps the reply back. Shipments and shipment lists are rebuilt
' from XML, Save converts the reply to an id, and LoadSummary returns the text as it is. Enum
' arguments are sent as integers via CInt. A null reply gives Nothing, 0 or an empty string rather
' than an exception.
Imports GartaNia.Fundamentals.Model.DigitalPost
Imports System.Xml.Serialization
Imports System.IO

Namespace Model.Providers.WebService

    Public Class DigitalPostShipment
        Inherits Providers.DigitalPostShipment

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
        ''' The Optional default of Nothing is 0 for an Integer, so calling without an argument
        ''' sends shipmentId 0. The reply is not read.
        ''' </summary>
        Public Overrides Sub MarkShipmentsAsCompleted(Optional shipmentId As Integer = Nothing)
            Dim request As New Provider.Request
            request.Parameters.Add("shipmentId", shipmentId)
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.MarkShipmentsAsCompleted, request)
        End Sub

        ''' <summary>
        ''' Save a shipment to the database. If this shipment already exists, it will be updated and synchronized with the database.
        ''' </summary>
        ''' <returns>The new id of the entry.</returns>
        Public Overrides Function Save(shipment As Shipment, syncMessages As Boolean) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("shipment", shipment.ToXmlString())
            ' syncMessages is sent alongside the shipment XML. The reply is converted to an id
            ' with CType, so "8" gives 8, a null reply gives 0, and non-numeric text throws
            ' InvalidCastException.
            request.Parameters.Add("syncMessages", syncMessages)
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.SaveShipment, request)

            If response.ServerReturnedNull Then Return 0
            Return CType(response.ToString(), Integer)
        End Function

        Public Overrides Function LoadSummary(shipmentId As Integer) As String
            Dim request As New Provider.Request
            request.Parameters.Add("id", shipmentId)
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.GetShipmentSummary, request)
            ' A null reply gives an empty string, so callers cannot tell it apart from an empty
            ' summary.
            If response.ServerReturnedNull Then Return ""
            Return response.ToString()
        End Function

        Public Overrides Function LoadBySearchQuery(searchQuery As GartaNia.Fundamentals.Model.DigitalPost.SearchQuery) As GartaNiaObjectList(Of Shipment)
            Dim request As New Provider.Request
            ' The query object is sent as its own XML string; a null reply gives Nothing rather
            ' than an empty list.
            request.Parameters.Add("searchQuery", searchQuery.ToXmlString())
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.LoadSearchQuery, request)
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Shipment).FromXmlString(Provider.DigitalPostShipment, response.ToString())
        End Function

        Public Overrides Function LoadById(id As Integer) As Shipment
            Dim request As New Provider.Request
            request.Parameters.Add("id", id)
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.LoadShipmentById, request)
            If response.ServerReturnedNull Then Return Nothing
            Return Model.DigitalPost.Shipment.FromXml(Me.Provider, response.ToXmlElement())
        End Function

        Public Overrides Function LoadByDocumentId(documentId As Integer, options As Shipment.OptionsEnum) As Shipment
            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            ' options is sent as CInt of the enum, so the server receives its numeric value, not
            ' its name.
            request.Parameters.Add("options", CInt(options))
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.FindDigitalPostShipmentsByDocumentId, request)
            If response.ServerReturnedNull Then Return Nothing
            Return Model.DigitalPost.Shipment.FromXml(Me.Provider, response.ToXmlElement())
        End Function

        Public Overrides Function LoadByStatus(status As Shipment.StatusEnum) As GartaNiaObjectList(Of Shipment)
            Dim request As New Provider.Request
            request.Parameters.Add("status", CInt(status))
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.LoadDigitalPostShipmentsByStatus, request)
            ' As with LoadBySearchQuery, a null reply yields Nothing instead of an empty list.
            If response.ServerReturnedNull Then Return Nothing
            Dim shipments As New GartaNiaObjectList(Of Shipment)
            Return GartaNiaObjectList(Of Shipment).FromXmlString(Me.Provider.DigitalPostShipment, response.ToString())
        End Function

        ''' <summary>
        ''' Builds an XmlSerializer for the given type and reads the XML string through a
        ''' StringReader, leaving the caller to cast the returned Object. Malformed XML, or a root
        ''' element that does not match the type, throws InvalidOperationException.
        ''' </summary>
        Public Shared Function DeserializeFromXML(_ObjectType As Type, _XML As String) As Object
            Dim _Serializer As New XmlSerializer(_ObjectType)
            Return _Serializer.Deserialize(New StringReader(_XML))
        End Function

    End Class

End Namespace
