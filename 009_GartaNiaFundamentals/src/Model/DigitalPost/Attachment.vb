' Carries one digital post attachment: the shipment it belongs to, source and destination document
' ids, and its number, title, extension and content in base64. ToXml writes a compact form with
' short attribute names and leaves out ids equal to zero. FromXml reads back only the attributes
' it finds, so an absent id stays zero. Saving and loading by shipment go through the provider's
' digital post attachment component, after CheckProvider rejects a Nothing provider. The base64
' content is not written to or read from XML.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers


Namespace Model.DigitalPost
Public Class Attachment
    Inherits GartaNiaObject

#Region " Field declarations "
    ''' <summary>
    ''' Declared with Dim, which inside a class makes these private like the fields below.
    ''' </summary>
    Dim _ShipmentId As Integer
    Dim _AttachmentSourceDocumentId As Integer
    Dim _AttachmentDestinationDocumentId As Integer
    Private _Number As String
    Private _Title As String
    Private _Extension As String
    Private _ContentBase64 As String
#End Region

#Region " Public properties "
    ''' <summary>
    ''' Gets or sets the shipment Id.
    ''' </summary>
    Public Property ShipmentId() As Integer
        Get
            Return _ShipmentId
        End Get
        Set(ByVal value As Integer)
            _ShipmentId = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the source document Id.
    ''' </summary>
    Public Property AttachmentSourceDocumentId() As Integer
        Get
            Return _AttachmentSourceDocumentId
        End Get
        Set(ByVal value As Integer)
            _AttachmentSourceDocumentId = value
        End Set
    End Property

    Public Property AttachmentDestinationDocumentId() As Integer
        Get
            Return _AttachmentDestinationDocumentId
        End Get
        Set(ByVal value As Integer)
            _AttachmentDestinationDocumentId = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the attachment number.
    ''' </summary>
    Public Property Number() As String
        Get
            Return _Number
        End Get
        Set(ByVal value As String)
            _Number = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the attachment title.
    ''' </summary>
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the attachment extension.
    ''' </summary>
    Public Property Extension() As String
        Get
            Return _Extension
        End Get
        Set(ByVal value As String)
            _Extension = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the attachment content base64.
    ''' </summary>
    Public Property ContentBase64() As String
        Get
            Return _ContentBase64
        End Get
        Set(ByVal value As String)
            _ContentBase64 = value
        End Set
    End Property
#End Region

#Region " Constructors "

    ''' <summary>
    ''' Public, unlike the Friend constructors of the diagnostics types, so any code can build an
    ''' attachment directly.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

#End Region

#Region " Serialization "

    ''' <summary>
    ''' Short attribute names keep the element small, and ids of zero are omitted. For example,
    ''' ShipmentId 0 writes no sID, and FromXml then leaves ShipmentId at 0, so the round trip still
    ''' gives 0. Number, title and extension are always written.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim element As XmlElement = MyBase.ToXml(parentElement)
        If ShipmentId <> 0 Then
            SetAttribute(element, "sID", ShipmentId)
        End If
        If AttachmentSourceDocumentId <> 0 Then
            SetAttribute(element, "aSDI", AttachmentSourceDocumentId)
        End If
        If AttachmentDestinationDocumentId <> 0 Then
            SetAttribute(element, "aDDI", AttachmentDestinationDocumentId)
        End If
        SetAttribute(element, "n", Number)
        SetAttribute(element, "t", Title)
        SetAttribute(element, "e", Extension)
        Return element
    End Function

    ''' <summary>
    ''' Rejects any element not named Attachment. It then sets each property only when its attribute
    ''' exists, so missing strings stay Nothing and missing ids stay 0.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As Attachment
        If currentElement.Name <> GetType(Attachment).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Attachment).Name, currentElement.Name))
        Dim attachment As New Attachment(provider)
        If currentElement.HasAttribute("sID") Then
            attachment.ShipmentId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "sID")
        End If
        If currentElement.HasAttribute("aSDI") Then
            attachment.AttachmentSourceDocumentId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "aSDI")
        End If
        If currentElement.HasAttribute("aDDI") Then
            attachment.AttachmentDestinationDocumentId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "aDDI")
        End If
        If currentElement.HasAttribute("n") Then
            attachment.Number = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "n")
        End If
        If currentElement.HasAttribute("t") Then
            attachment.Title = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "t")
        End If
        If currentElement.HasAttribute("e") Then
            attachment.Extension = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "e")
        End If
        Return attachment
    End Function

#End Region

#Region " Methods "
    ''' <summary>
    ''' Shared check used by both Save and LoadByShipmentId; the text passed to the exception names
    ''' the calling method.
    ''' </summary>
    Private Shared Sub CheckProvider(provider As Provider, nameOfMethod As String)
        If provider Is Nothing Then Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
    End Sub
    Public Sub Save()
        CheckProvider(Provider, "Save")
        Provider.DigitalPostAttachment.Save(Me)
    End Sub

    ''' <summary>
    ''' Returns the provider's list for the shipment; the shipment id itself is not validated here.
    ''' </summary>
    Public Shared Function LoadByShipmentId(provider As Provider, shipmentId As Integer) As GartaNiaObjectList(Of Attachment)
        CheckProvider(provider, "LoadByShipmentId")
        Return provider.DigitalPostAttachment.LoadByShipmentId(shipmentId)
    End Function

#End Region

End Class
End Namespace
