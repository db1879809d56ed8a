' Holds a hyperlink's display text and target URL and stores them in XML under the names
' 'hyperlinkText' and 'url'. ToXml adds both values to the element built by the base class. One
' FromXml overload rebuilds an instance from such an element. The other first finds that element
' among a parent element's direct children by name.
Imports System.Xml
Namespace Model.Merge
    Public Class Hyperlink
        Inherits GartaNiaObject

#Region " Properties "
        Private _HyperlinkText As String
        Private _Url As String

        Public Property HyperlinkText As String
            Get
                ' Both getters turn Nothing into an empty string and keep it, so HyperlinkText and
                ' Url never return Nothing.
                If _HyperlinkText Is Nothing Then
                    _HyperlinkText = String.Empty
                End If
                Return _HyperlinkText
            End Get
            Set(value As String)
                _HyperlinkText = value
            End Set
        End Property

        Public Property Url As String
            Get
                If _Url Is Nothing Then
                    _Url = String.Empty
                End If
                Return _Url
            End Get
            Set(value As String)
                _Url = value
            End Set
        End Property
#End Region

#Region " Constructors "
        Public Sub New()
            MyBase.New(Nothing)
        End Sub
#End Region

#Region " Methods "
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "hyperlinkText", Me.HyperlinkText)
            SetAttribute(element, "url", Me.Url)
            Return element
        End Function

        Public Shared Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Hyperlink
            Dim newObject As New Hyperlink()
            ' Only these two values are set on the new object, read under the same names that
            ' ToXml writes.
            newObject.HyperlinkText = GetString(currentElement, "hyperlinkText")
            newObject.Url = GetString(currentElement, "url")
            Return newObject
        End Function

        Public Shared Function FromXml(ByVal parentElement As XmlElement, name As String) As Hyperlink
            ' Returns the object built from the first direct child element with a matching name.
            ' Text, comment and other non-element nodes are skipped, and deeper descendants are
            ' not searched. Nothing is returned when there are no children or no child matches.
            If Not parentElement.HasChildNodes Then Return Nothing
            For Each currentNode As XmlNode In parentElement.ChildNodes
                If currentNode.Name = name AndAlso TypeOf (currentNode) Is XmlElement Then
                    Return Hyperlink.FromXml(DirectCast(currentNode, XmlElement))
                End If
            Next
            Return Nothing
        End Function
#End Region

    End Class
End Namespace
