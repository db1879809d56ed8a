' Models a document type as an id, a description, a design id and a profile id, with a binding
' list of such types, both loadable from XML. FromXml copies each property from the attribute of
' the same camel-case name (id, description, designId, profileId) after the base class reads its
' part. ToXml writes them onto the element the base class returns. The element constructors of
' both classes build an empty object and then load it, so a new instance matches what FromXml
' alone would give.
Imports System.Xml
Namespace Objects
Public Class DocumentType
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
    Private _Description As String
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Private _DesignId As Integer
    Public Property DesignId() As Integer
        Get
            Return _DesignId
        End Get
        Set(ByVal value As Integer)
            _DesignId = value
        End Set
    End Property

    Private _ProfileId As Integer
    Public Property ProfileId() As Integer
        Get
            Return _ProfileId
        End Get
        Set(ByVal value As Integer)
            _ProfileId = value
        End Set
    End Property

#End Region

    Public Sub New()

    End Sub

    Public Sub New(ByVal xmlElement As XmlElement)
        MyClass.New()
        Me.FromXml(xmlElement)
    End Sub

    ''' <summary>
    ''' XML attribute names are case-sensitive, so designId and profileId must keep the spelling
    ''' that ToXml writes.
    ''' </summary>
    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)

        Me.Id = Me.GetAttributeValueInteger(currentElement, "id")
        Me.Description = Me.GetAttributeValue(currentElement, "description")
        Me.DesignId = Me.GetAttributeValueInteger(currentElement, "designId")
        Me.ProfileId = Me.GetAttributeValueInteger(currentElement, "profileId")
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
        Dim currentElement As XmlElement
        currentElement = MyBase.ToXml(parentElement)

        Me.SetAttributeValue(currentElement, "id", Me.Id)
        Me.SetAttributeValue(currentElement, "description", Me.Description)
        Me.SetAttributeValue(currentElement, "designId", Me.DesignId)
        Me.SetAttributeValue(currentElement, "profileId", Me.ProfileId)

        Return currentElement
    End Function
End Class
Public Class DocumentTypeArrayList
    Inherits BindingListBase(Of DocumentType)

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Builds the empty list, then loads it from the element through the FromXml inherited from
    ''' BindingListBase.
    ''' </summary>
    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        MyClass.New()
        Me.FromXml(currentElement)
    End Sub

End Class

End Namespace
