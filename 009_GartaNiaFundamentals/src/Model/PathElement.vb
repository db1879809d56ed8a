Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model
    ''' <summary>
    ''' PathElement record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class PathElement
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property Id As Integer
        Public Property ParentId As Integer
        Public Property Name As String

        Public Shared Function Create(ByVal provider As Provider) As PathElement
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New PathElement(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "id", Id)
            SetAttribute(element, "parentId", ParentId)
            SetAttribute(element, "name", Name)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As PathElement
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New PathElement(provider)
            result.Id = GetInteger(currentElement, "id")
            result.ParentId = GetInteger(currentElement, "parentId")
            result.Name = GetString(currentElement, "name")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As XmlElement, ByVal name As String) As PathElement
            Dim element As XmlElement = TryCast(parentElement.SelectSingleNode(name), XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As XmlElement, ByVal version As String) As PathElement
            Return FromXml(provider, currentElement)
        End Function

    End Class
End Namespace
