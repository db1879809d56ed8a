' Abstract store for web site zone templates: subclasses implement delete, save, load by id, load
' all and a name check, while FromXml delegates parsing to the model class with Me.Provider.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebSiteZoneTemplate
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebSiteZoneTemplate)

        Public MustOverride Sub Delete(webSiteZoneTemplateId As Integer)
        Public MustOverride Function Save(webSiteZoneTemplate As GartaNia.Fundamentals.Model.Web.WebSiteZoneTemplate) As Integer
        Public MustOverride Function LoadById(webSiteZoneTemplateId As Integer) As GartaNia.Fundamentals.Model.Web.WebSiteZoneTemplate
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSiteZoneTemplate)
        ''' <summary>
        ''' CheckName takes the template's id alongside the name and returns a Boolean.
        ''' </summary>
        Public MustOverride Function CheckName(webSiteZoneTemplateId As Integer, name As String) As Boolean

        ''' <summary>
        ''' Forwards the provider to ProviderBase; the class cannot be created directly because it
        ''' is MustInherit.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebSiteZoneTemplate
            Return GartaNia.Fundamentals.Model.Web.WebSiteZoneTemplate.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
