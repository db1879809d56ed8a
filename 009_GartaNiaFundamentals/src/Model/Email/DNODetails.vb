Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Email
  ''' <summary>
  ''' Extra sending details: copy recipients, plus a RecordId/TableId pair naming a linked record.
  ''' Attachments are not written by ToXml, so they are lost on an XML round trip.
  ''' </summary>
  Public Class DNODetails : Inherits GartaNiaObject
    Public Enum SelectedTabFieldType As Integer
      ' The tab the record opens on by default; a link leaves the selectTab attribute out for it.
      CurrentTab = 0
      Initial = 1
      ConversationControl = 2
    End Enum

    Private _CC As String
    Public Property CC() As String
      Get
        Return _CC
      End Get
      Set(ByVal value As String)
        _CC = value
      End Set
    End Property

    Private _Bcc As String
    Public Property Bcc() As String
      Get
        Return _Bcc
      End Get
      Set(ByVal value As String)
        _Bcc = value
      End Set
    End Property

    Private _RecordId As Integer = 0
    ''' <summary>
    '''   Used by other GartaNia Application where the Details object are serialized as keys to a RecordId.
    '''   
    '''   For instance in Digital Post Reply module.
    '''   
    '''   See also GartaNia.DNA.Workflow.Command. The use is similar but the Fundamentals.DNODetails.Details object are used
    '''   (serialized) instead of command object. The  xxx.EmailMessage.details cref to xxx.EmailMessage.DetailsType)
    '''   <see cref="GartaNia.Fundamentals.Model.Workflow.Command" > GartaNia.Fundamentals.Model.Workflow.Command</see>
    '''   
    '''   
    '''      Currently the serialized object are:
    '''         TableId.File, TableId.DigitalPost,
    '''      
    ''' </summary>
    ''' <remarks></remarks>
    Public Property RecordId() As Integer
      Get
        Return _RecordId
      End Get
      Set(ByVal value As Integer)
        _RecordId = value
      End Set
    End Property

    ''' <summary>
    ''' Stays TableId.DNODetails until a caller sets the table of the linked record.
    ''' </summary>
    Private _TableId As TableId = TableId.DNODetails
    ''' <summary>
    '''  Used by other GartaNia Application where the DNODetails is serialized as keys to a RecordId for the a TableId
    '''   <see cref="RecordId"  >RecordId</see>, <see cref="EmailMessage.details" >EmailMessage.Details</see>
    ''' </summary>
    Public Property TableId() As TableId
      Get
        Return _TableId
      End Get
      Set(ByVal value As TableId)
        _TableId = value
      End Set
    End Property

    Private _Attachments As List(Of Model.Workflow.EmailAttachment)
    Public Property Attachments() As List(Of Model.Workflow.EmailAttachment)
      Get
        ' The getter never returns Nothing. A missing list, including one set to Nothing, is
        ' replaced by a new empty list.
        If _Attachments Is Nothing Then
          _Attachments = New List(Of Model.Workflow.EmailAttachment)
        End If

        Return _Attachments
      End Get
      Set(ByVal value As List(Of Model.Workflow.EmailAttachment))
        _Attachments = value
      End Set
    End Property

    ''' <summary>
    ''' Private, so outside code goes through Create, which rejects a Nothing provider. FromXml
    ''' calls this constructor directly without that check.
    ''' </summary>
    Private Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
    Public Shared Function Create(ByVal provider As Provider) As DNODetails
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return New DNODetails(provider)
    End Function

#Region "ToXML - FromXML"

    ''' <summary>
    ''' Converts this DNODetails object to its equivalent XML element.
    ''' </summary>
    ''' <returns>The XML element representing the DNODetails object</returns>
    ''' <remarks></remarks>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

      If Not String.IsNullOrEmpty(Me.CC) Then
        SetAttribute(currentElement, "cc", Me.CC)
      End If
      If Not String.IsNullOrEmpty(Me.Bcc) Then
        SetAttribute(currentElement, "bcc", Me.Bcc)
      End If
      ' recordId and tableId are always written. FromXml reads both without checking for them, so
      ' they must stay unconditional.
      SetAttribute(currentElement, "recordId", Me.RecordId)
      SetAttribute(currentElement, "tableId", CInt(Me.TableId))

      Return currentElement
    End Function

    ''' <summary>
    ''' Creates a new instance of the DNODetails based on the xml element that is passed
    ''' </summary>
    ''' <param name="provider">Instance of Provider class</param>
    ''' <param name="currentElement">XmlElement containing information about the DNODetails</param>
    ''' <returns>DNODetails instance</returns>
    ''' <remarks></remarks>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As DNODetails
      If currentElement.Name <> GetType(DNODetails).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DNODetails).Name, currentElement.Name))
      End If

      Dim result As New DNODetails(provider)
      With result
        If currentElement.HasAttribute("cc") Then
          .CC = SerializableObject.GetString(currentElement, "cc")
        End If
        If currentElement.HasAttribute("bcc") Then
          .Bcc = SerializableObject.GetString(currentElement, "bcc")
        End If
        .RecordId = SerializableObject.GetInteger(currentElement, "recordId")
        .TableId = CType(SerializableObject.GetInteger(currentElement, "tableId"), TableId)

      End With
      Return result
    End Function

    Public Shared Function FromXMLString(ByVal provider As Provider, ByVal emailString As String) As DNODetails
      Dim emailDoc As New System.Xml.XmlDocument
      ' Clearing XmlResolver keeps LoadXml from fetching external DTDs or entities that the string
      ' references.
      emailDoc.XmlResolver = Nothing
      emailDoc.LoadXml(emailString)
      ' Expects the DNODetails element as the first child of the root; the root itself is not
      ' read. DirectCast throws if the first child is not an element, and an empty root passes
      ' Nothing to FromXml.
      Return DNODetails.FromXml(provider, DirectCast(emailDoc.DocumentElement.FirstChild, System.Xml.XmlElement))
    End Function

#End Region

  End Class
End Namespace
