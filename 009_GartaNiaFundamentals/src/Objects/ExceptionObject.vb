' Copies the message, full text, type name and inner exceptions of an exception into a plain
' object that can be written to and read from XML. An instance comes from a live exception, from
' an XML string or from an element; there is no parameterless constructor. ToXmlDocument wraps the
' data under a root element named exception. FromXmlDocument looks for the data on the first
' element beneath that root.
Imports System.Xml

Namespace Objects
''' <summary>
''' Can be used to pass exceptions across applications.
''' </summary>
''' <remarks>
''' An exception can generally not be well serialized across machine boundaries. 
''' This routine helps out in situations where you need to give a remote client some information of an exception that occurred.
''' </remarks>
Public Class ExceptionObject
    Inherits ObjectBase

    Private _message As String
    Private _messageLong As String
    Private _exceptionType As String
    Private _innerException As ExceptionObject

    ''' <summary>
    ''' Follows the InnerException chain by recursion, so an exception wrapped twice yields two
    ''' nested ExceptionObject instances. MessageLong keeps Exception.ToString, which includes the
    ''' type, message and stack trace. ExceptionType keeps only the short type name, for example
    ''' IOException for System.IO.IOException.
    ''' </summary>
    Public Sub New(ByVal exception As System.Exception)
        _message = exception.Message
        _messageLong = exception.ToString
        _exceptionType = exception.GetType.Name
        If Not exception.InnerException Is Nothing Then
            _innerException = New ExceptionObject(exception.InnerException)
        End If
    End Sub

    Public Sub New(ByVal xml As String)
        Me.FromXmlString(xml)
    End Sub

    Public Sub New(ByVal currentElement As XmlElement)
        Me.FromXml(currentElement)
    End Sub

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)

        _message = Me.GetAttributeValue(currentElement, "message")
        _messageLong = Me.GetAttributeValue(currentElement, "messagelong")
        _exceptionType = Me.GetAttributeValue(currentElement, "exceptiontype")
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
        Dim currentElement As XmlElement

        currentElement = MyBase.ToXml(parentElement)

        Me.SetAttributeValue(currentElement, "message", _message)
        Me.SetAttributeValue(currentElement, "messagelong", _messageLong)
        Me.SetAttributeValue(currentElement, "exceptiontype", _exceptionType)

        Return currentElement
    End Function

    Public Overrides Function ToXmlDocument() As XmlDocument

        Dim xmlNewDocument As XmlDocument
        Dim currentElement As XmlElement

        xmlNewDocument = New System.Xml.XmlDocument
        currentElement = xmlNewDocument.CreateElement("exception")
        xmlNewDocument.AppendChild(currentElement)

        Me.ToXml(currentElement)

        Return xmlNewDocument
    End Function

    Public Overrides Sub FromXmlDocument(ByVal xmlDocument As XmlDocument)
        Dim currentElement As XmlElement

        ' TryCast yields Nothing when the root is not named exception or has no child element. In
        ' that case the object is left as it was rather than failing.
        currentElement = TryCast(xmlDocument.SelectSingleNode("/exception/*"), XmlElement)
        If Not currentElement Is Nothing Then Me.FromXml(currentElement)
    End Sub

    Public Property Message() As String
        Get
            Return _message
        End Get
        Set(ByVal value As String)
            _message = value
        End Set
    End Property
    Public Property MessageLong() As String
        Get
            Return _messageLong
        End Get
        Set(ByVal value As String)
            _messageLong = value
        End Set
    End Property
    Public Property ExceptionType() As String
        Get
            Return _exceptionType
        End Get
        Set(ByVal value As String)
            _exceptionType = value
        End Set
    End Property
    Public Property InnerException() As ExceptionObject
        Get
            Return _innerException
        End Get
        Set(ByVal value As ExceptionObject)
            _innerException = value
        End Set
    End Property
End Class

End Namespace
