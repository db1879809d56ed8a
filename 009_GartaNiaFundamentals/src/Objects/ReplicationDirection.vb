' Holds one replication direction: a profile id plus a source and a target document store id, each
' kept in XML. Each field maps to one attribute of the same name. FromXml reads it and ToXml
' writes it, after the base class has handled its own part, so base and subclass data share one
' element. ReplicationDirectionArrayList is a binding list of these directions. It fills itself
' from an XML element when given one.
Namespace Objects
Public Class ReplicationDirection
    Inherits ObjectBase
    Private _profileId As Integer
    Private _fromDocumentStoreId As Integer
    Private _toDocumentStoreId As Integer

    Public Property ProfileId() As Integer
        Get
            Return _profileId
        End Get
        Set(ByVal value As Integer)
            _profileId = value
        End Set
    End Property

    Public Property FromDocumentStoreId() As Integer
        Get
            Return _fromDocumentStoreId
        End Get
        Set(ByVal value As Integer)
            _fromDocumentStoreId = value
        End Set
    End Property

    Public Property ToDocumentStoreId() As Integer
        Get
            Return _toDocumentStoreId
        End Get
        Set(ByVal value As Integer)
            _toDocumentStoreId = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Runs the parameterless constructor first, so base setup is done before FromXml overwrites
    ''' the fields from the element.
    ''' </summary>
    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        Me.New()
        FromXml(xmlElement)
    End Sub

    ''' <summary>
    ''' The base call comes first so its values are loaded before the three integer attributes are
    ''' read from the same element.
    ''' </summary>
    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
        _profileId = GetAttributeValueInteger(currentElement, "ProfileId")
        _fromDocumentStoreId = GetAttributeValueInteger(currentElement, "FromDocumentStoreId")
        _toDocumentStoreId = GetAttributeValueInteger(currentElement, "ToDocumentStoreId")
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        SetAttributeValue(currentElement, "ProfileId", _profileId)
        SetAttributeValue(currentElement, "FromDocumentStoreId", _fromDocumentStoreId)
        SetAttributeValue(currentElement, "ToDocumentStoreId", _toDocumentStoreId)
        Return currentElement
    End Function

End Class

Public Class ReplicationDirectionArrayList
    Inherits BindingListBase(Of ReplicationDirection)
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        Me.New()
        FromXml(xmlElement)
    End Sub
End Class
End Namespace
