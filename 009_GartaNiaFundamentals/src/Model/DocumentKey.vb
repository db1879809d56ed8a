' Holds a key and a title attached to a document, identified by its id. Create builds an instance
' in one step. ToXml writes three attributes, which FromXml reads back by the same names. The
' user-friendly XML path picks a parser by version string. Version "1.0" is the only one handled,
' and it reuses FromXml, just as ToUserFriendlyXmlVersion1_0 reuses ToXml, so both XML forms are
' identical.
Option Strict On
Imports GartaNia.Fundamentals.Model
Imports System.Xml

Namespace Model
    ''' <summary>
    ''' Represents a DocumentKey assigned to a specific document.
    ''' </summary>
    Public Class DocumentKey
        Inherits GartaNiaObject

        Public Property DocumentId As Integer

        Public Property Key As String

        Public Property Title As String

#Region "Namespace Internal (for serialization)"

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Sub Reload()
            Throw New NotImplementedException()
        End Sub

        ''' <summary>
        ''' Creates a new <see cref="DocumentKey"/> instance.
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="documentId"></param>
        ''' <param name="key"></param>
        ''' <param name="title"></param>
        Public Shared Function Create(provider As Provider, documentId As Integer, key As String, title As String) As DocumentKey
            ' No argument is checked here: a Nothing provider, a zero documentId or an empty key
            ' are all accepted as given.
            Return New DocumentKey(provider) With {
                .DocumentId = documentId,
                .Key = key,
                .Title = title
            }
        End Function

#Region "XML"

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim el As XmlElement = MyBase.ToXml(parentElement)

            ' These attribute names must stay in step with the names FromXml reads.
            SetAttribute(el, "documentId", DocumentId)
            SetAttribute(el, "key", Key)
            SetAttribute(el, "title", Title)

            Return el
        End Function

        Protected Overrides Function ToUserFriendlyXmlVersion1_0(parentElement As XmlElement) As XmlElement
            ' Emitting plain ToXml output is what lets FromUserFriendlyXmlVersion1_0 parse the
            ' result with FromXml.
            Return ToXml(parentElement)
        End Function

        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As DocumentKey
            ' Rejects any element whose tag is not "DocumentKey" before any attribute is read.
            If currentElement.Name <> GetType(DocumentKey).Name Then
                Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(DocumentKey).Name}. Was {currentElement.Name}.")
            End If

            Dim newKey As New DocumentKey(provider) With {
                    .DocumentId = SerializableObject.GetInteger(currentElement, "documentId"),
                    .Key = SerializableObject.GetString(currentElement, "key"),
                    .Title = SerializableObject.GetString(currentElement, "title")
                }

            Return newKey
        End Function

        Public Shared Function FromUserFriendlyXml(provider As Provider, currentElement As XmlElement, version As String) As DocumentKey
            ' The match is exact string equality, so "1.0" is parsed, while "1" or "1.00" throws
            ' NotImplementedException.
            Select Case version
                Case "1.0"
                    Return DocumentKey.FromUserFriendlyXmlVersion1_0(provider, currentElement)
                Case Else
                    Throw New NotImplementedException("Parsing is not implemented for type """ & GetType(DocumentKey).Name & """ in  version " & version)
            End Select
        End Function

        Protected Shared Function FromUserFriendlyXmlVersion1_0(provider As Provider, currentElement As XmlElement) As DocumentKey
            Return DocumentKey.FromXml(provider, currentElement)
        End Function

#End Region

#End Region

    End Class

End Namespace
