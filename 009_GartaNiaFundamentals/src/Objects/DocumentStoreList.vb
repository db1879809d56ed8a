' Maps a document store's settings to and from the attributes of one XML element, and provides a
' bindable list of such stores. The element constructor builds a default instance and then runs
' FromXml. FromXml lets the base class read its part first and then fills each property from a
' named attribute. ToXml takes the element the base class produces and writes the same attribute
' names back, so any name changed in one method must also change in the other. The password passes
' through Functions.Password on both read and write.
Imports System.Xml
Namespace Objects
''' <summary>
''' A document store location with path, alias, type, URL and credentials, kept as XML attributes.
''' </summary>
Public Class DocumentStore
    Inherits ObjectBase

#Region "Properties"
    Private _Id As Integer
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Private _Path As String
    Public Property Path() As String
        Get
            Return _Path
        End Get
        Set(ByVal value As String)
            _Path = value
        End Set
    End Property

    Private _PathAndAlias As String
    ''' <summary>
    ''' Computed on each read from Path and Alias.
    ''' </summary>
    Public ReadOnly Property PathAndAlias() As String
        Get
            Return GartaNia.Fundamentals.Functions.IO.Path.Combine(_Path, _Alias)
        End Get
    End Property

    Private _Alias As String
    Public Property [Alias]() As String
        Get
            Return _Alias
        End Get
        Set(ByVal value As String)
            _Alias = value
        End Set
    End Property

    Private _Type As Enums.DocumentStoreType
    Public Property Type() As Enums.DocumentStoreType
        Get
            Return _Type
        End Get
        Set(ByVal value As Enums.DocumentStoreType)
            _Type = value
        End Set
    End Property

    Private _UserName As String

    Public Property UserName() As String
        Get
            Return _UserName
        End Get
        Set(ByVal value As String)
            _UserName = value
        End Set
    End Property
    Private _Domain As String
    Public Property Domain() As String
        Get
            Return _Domain
        End Get
        Set(ByVal value As String)
            _Domain = value
        End Set
    End Property
    Private _Password As String
    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(ByVal value As String)
            _Password = value
        End Set
    End Property

    Private _Url As String
    Public Property Url() As String
        Get
            Return _Url
        End Get
        Set(ByVal value As String)
            _Url = value
        End Set
    End Property

    Private _name As String
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Leaves every field at its default: the strings start as Nothing, and Id and Type start at 0
    ''' until they are set or read.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal xmlElement As XmlElement)
        ' Builds a store straight from an element by running FromXml on a freshly constructed
        ' instance.
        MyClass.New()
        Me.FromXml(xmlElement)
    End Sub

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        ' The base class reads its part of the element first. The attributes below are then read
        ' under fixed lowercase names that ToXml writes back unchanged.
        MyBase.FromXml(currentElement)

        Me.Id = Me.GetAttributeValueInteger(currentElement, "id")
        Me.Path = Me.GetAttributeValue(currentElement, "path")
        Me.[Alias] = Me.GetAttributeValue(currentElement, "alias")
        Me.Name = Me.GetAttributeValue(currentElement, "name")
        ' The integer attribute is assigned to the enum as is; a number with no matching member is
        ' kept as that number.
        Me.Type = Me.GetAttributeValueInteger(currentElement, "type")
        Me.UserName = Me.GetAttributeValue(currentElement, "username")
        Me.Domain = Me.GetAttributeValue(currentElement, "domain")
        ' The password is read and written encrypted; a password stored as it is reads unchanged.
        Me.Password = Functions.Password.DecryptData(Me.GetAttributeValue(currentElement, "password"))
        Me.Url = Me.GetAttributeValue(currentElement, "url")

    End Sub

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
        Dim currentElement As XmlElement
        ' The base ToXml supplies the element to fill from parentElement, and that same element is
        ' returned once all attributes are set.
        currentElement = MyBase.ToXml(parentElement)

        Me.SetAttributeValue(currentElement, "id", Me.Id)
        Me.SetAttributeValue(currentElement, "path", Me.Path)
        Me.SetAttributeValue(currentElement, "alias", Me.[Alias])
        Me.SetAttributeValue(currentElement, "name", Me.Name)
        ' Written as a Byte, so a Type value outside 0 to 255 makes CByte throw OverflowException.
        ' FromXml reads it back as an integer.
        Me.SetAttributeValue(currentElement, "type", CByte(Me.Type))
        Me.SetAttributeValue(currentElement, "username", Me.UserName)
        Me.SetAttributeValue(currentElement, "domain", Me.Domain)
        ' A null or empty password is written as it is and is not encrypted, so an unset password
        ' stays empty in the XML.
        Me.SetAttributeValue(currentElement, "password", If(String.IsNullOrEmpty(Me.Password), Me.Password, Functions.Password.EncryptData(Me.Password)))
        Me.SetAttributeValue(currentElement, "url", Me.Url)

        Return currentElement
    End Function

End Class


''' <summary>
''' Bindable list of DocumentStore items, one for each store location read from or written to XML.
''' </summary>
Public Class DocumentStoreArrayList
    Inherits BindingListBase(Of DocumentStore)

#Region "Constructors"
    Public Sub New()

    End Sub
    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        ' Runs the default constructor and then hands the element to the inherited FromXml to fill
        ' the list.
        MyClass.New()
        Me.FromXml(currentElement)
    End Sub
#End Region

End Class
End Namespace
