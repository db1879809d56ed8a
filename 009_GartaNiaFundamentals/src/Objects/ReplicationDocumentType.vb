' Defines three small records, each tied to a replication profile by ProfileId, and a binding-list
' class that collects each kind. One record holds a document type id, one a file type id with a
' name, and one an extension string. Every record serialises to one XML element. The ObjectBase
' part comes first, then the record's own fields as attributes named like the properties. Each XML
' constructor chains to the parameterless one before calling FromXml, so any base setup runs
' before the element's values overwrite the fields.
Namespace Objects
''' <summary>
''' Links a document type id to a replication profile. Both values are integers and stay 0 until
''' they are set or read from XML.
''' </summary>
Public Class ReplicationDocumentType
    Inherits ObjectBase
    Private _profileId As Integer
    Private _documentTypeId As Integer

    Public Property ProfileId() As Integer
        Get
            Return _profileId
        End Get
        Set(ByVal value As Integer)
            _profileId = value
        End Set
    End Property

    Public Property DocumentTypeId() As Integer
        Get
            Return _documentTypeId
        End Get
        Set(ByVal value As Integer)
            _documentTypeId = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        Me.New()
        FromXml(xmlElement)
    End Sub

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
        _profileId = GetAttributeValueInteger(currentElement, "ProfileId")
        _documentTypeId = GetAttributeValueInteger(currentElement, "DocumentTypeId")
    End Sub

    ''' <summary>
    ''' Returns the element created by the base ToXml with ProfileId and DocumentTypeId added, so a
    ''' caller can keep appending to it.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        SetAttributeValue(currentElement, "ProfileId", _profileId)
        SetAttributeValue(currentElement, "DocumentTypeId", _documentTypeId)
        Return currentElement
    End Function

End Class

''' <summary>
''' Binding list of document type links. Passing an element fills it through the base FromXml once
''' construction has finished.
''' </summary>
Public Class ReplicationDocumentTypeArrayList
    Inherits BindingListBase(Of ReplicationDocumentType)
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        Me.New()
        FromXml(xmlElement)
    End Sub

End Class

''' <summary>
''' Links a file type id to a profile and also carries the type's name as a string, which starts as
''' Nothing.
''' </summary>
Public Class ReplicationFileType
    Inherits ObjectBase
    Private _profileId As Integer
    Private _fileTypeId As Integer
    Private _fileTypeName As String

    Public Property ProfileId() As Integer
        Get
            Return _profileId
        End Get
        Set(ByVal value As Integer)
            _profileId = value
        End Set
    End Property

    Public Property FileTypeId() As Integer
        Get
            Return _fileTypeId
        End Get
        Set(ByVal value As Integer)
            _fileTypeId = value
        End Set
    End Property

    Public Property FileTypeName() As String
        Get
            Return _fileTypeName
        End Get
        Set(ByVal value As String)
            _fileTypeName = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        Me.New()
        FromXml(xmlElement)
    End Sub

    ''' <summary>
    ''' Base attributes are read first, then the two integer attributes, mirroring the order ToXml
    ''' writes them.
    ''' </summary>
    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
        _profileId = GetAttributeValueInteger(currentElement, "ProfileId")
        _fileTypeId = GetAttributeValueInteger(currentElement, "FileTypeId")
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        SetAttributeValue(currentElement, "ProfileId", _profileId)
        SetAttributeValue(currentElement, "FileTypeId", _fileTypeId)
        Return currentElement
    End Function

End Class

''' <summary>
''' Binding list of file type links, loaded from an element by the base FromXml when one is
''' supplied.
''' </summary>
Public Class ReplicationFileTypeArrayList
    Inherits BindingListBase(Of ReplicationFileType)
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        Me.New()
        FromXml(xmlElement)
    End Sub

End Class

''' <summary>
''' Links an extension string to a profile. Ext is stored exactly as read, with no change to case or
''' a leading dot.
''' </summary>
Public Class ReplicationDocumentExtension
    Inherits ObjectBase
    Private _profileId As Integer
    Private _ext As String

    Public Property ProfileId() As Integer
        Get
            Return _profileId
        End Get
        Set(ByVal value As Integer)
            _profileId = value
        End Set
    End Property

    Public Property Ext() As String
        Get
            Return _ext
        End Get
        Set(ByVal value As String)
            _ext = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        Me.New()
        FromXml(xmlElement)
    End Sub

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
        _profileId = GetAttributeValueInteger(currentElement, "ProfileId")
        ' Ext uses the plain string getter, while ProfileId uses the integer one, so the text is
        ' kept as it appears in the attribute.
        _ext = GetAttributeValue(currentElement, "Ext")
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        SetAttributeValue(currentElement, "ProfileId", _profileId)
        SetAttributeValue(currentElement, "Ext", _ext)
        Return currentElement
    End Function

End Class

''' <summary>
''' Binding list of extension records. Its XML constructor chains to the parameterless one and then
''' loads through the base FromXml.
''' </summary>
Public Class ReplicationDocumentExtensionArrayList
    Inherits BindingListBase(Of ReplicationDocumentExtension)
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        Me.New()
        FromXml(xmlElement)
    End Sub

End Class

End Namespace
