Namespace Objects
''' <summary>
''' object that describes part of a replication operation that will replicate a single document.
''' </summary>
Public Class ReplicationJob
    Inherits ObjectBase

    ''' <summary>
    ''' None of these three fields is written by ToXml or read by FromXml, so only the base
    ''' attributes survive serialisation.
    ''' </summary>
    Private _documentName As String
    Private _fromPath As String
    Private _toPath As String

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        Me.New()
        FromXml(xmlElement)
    End Sub

    ''' <summary>
    ''' Only delegates to the base class. DocumentName, FromPath and ToPath must be added here and
    ''' in FromXml if they are to travel in XML.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Return MyBase.ToXml(parentElement)
    End Function

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
    End Sub

    ''' <summary>
    ''' the path on the targetDocumentStore where this document will be replicated to
    ''' </summary>
    Public Property ToPath() As String
        Get
            Return _toPath
        End Get
        Set(ByVal Value As String)
            _toPath = Value
        End Set
    End Property

    ''' <summary>
    ''' the path on the sourceDocumentStore where this document can be located
    ''' </summary>
    Public Property FromPath() As String
        Get
            Return _fromPath
        End Get
        Set(ByVal Value As String)
            _fromPath = Value
        End Set
    End Property

    ''' <summary>
    ''' the name of the document to replicate
    ''' </summary>
    Public Property DocumentName() As String
        Get
            Return _documentName
        End Get
        Set(ByVal Value As String)
            _documentName = Value
        End Set
    End Property

End Class
End Namespace
