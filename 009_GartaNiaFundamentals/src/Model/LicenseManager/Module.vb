Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.LicenseManager
    ''' <summary>
    ''' Module record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class [Module]
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property ModuleId As Integer
        Public Property Name As String
        Public Property Description As String
        Public Property CreatedBy As String
        Public Property Created As Date
        Public Property IsCountModule As Boolean

        Public Shared Function Create(ByVal provider As Provider) As [Module]
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New [Module](provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "moduleId", ModuleId)
            SetAttribute(element, "name", Name)
            SetAttribute(element, "description", Description)
            SetAttribute(element, "createdBy", CreatedBy)
            SetAttribute(element, "created", Created)
            SetAttribute(element, "isCountModule", IsCountModule)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As [Module]
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New [Module](provider)
            result.ModuleId = GetInteger(currentElement, "moduleId")
            result.Name = GetString(currentElement, "name")
            result.Description = GetString(currentElement, "description")
            result.CreatedBy = GetString(currentElement, "createdBy")
            result.Created = GetDate(currentElement, "created")
            result.IsCountModule = GetBoolean(currentElement, "isCountModule")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As XmlElement, ByVal name As String) As [Module]
            Dim element As XmlElement = TryCast(parentElement.SelectSingleNode(name), XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As XmlElement, ByVal version As String) As [Module]
            Return FromXml(provider, currentElement)
        End Function

    End Class
End Namespace
