' Abstract store for web project space templates: subclasses implement loads by id, compound URL
' and page template, list loads, save, delete and a URL check, and FromXml delegates parsing to
' the model class with Me.Provider.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebProjectSpaceTemplate
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebProjectSpaceTemplate)

        ''' <summary>
        ''' loadChildItems is Optional with a default of False, so a bare LoadAll() call passes
        ''' False to the implementation.
        ''' </summary>
        Public MustOverride Function LoadAll(Optional loadChildItems As Boolean = False) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebProjectSpaceTemplate)
        Public MustOverride Function LoadById(webProjectSpaceTemplateId As Integer) As GartaNia.Fundamentals.Model.Web.WebProjectSpaceTemplate
        Public MustOverride Function LoadByCompoundUrl(compoundUrl As String) As GartaNia.Fundamentals.Model.Web.WebProjectSpaceTemplate
        Public MustOverride Function LoadByPageTemplateId(pageTemplateId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebProjectSpaceTemplate)
        Public MustOverride Function Save(webProjectSpaceTemplate As GartaNia.Fundamentals.Model.Web.WebProjectSpaceTemplate) As Integer
        Public MustOverride Sub Delete(webProjectSpaceTemplateId As Integer)
        ''' <summary>
        ''' Unlike LoadById, this id lookup returns a GartaNiaObjectList rather than a single
        ''' template.
        ''' </summary>
        Public MustOverride Function LoadWebProjectSpaceTemplateById(webProjectSpaceTemplateId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebProjectSpaceTemplate)
        ''' <summary>
        ''' The URL check takes a parentId as well as the template id and URL.
        ''' </summary>
        Public MustOverride Function CheckUrl(webProjectSpaceTemplateId As Integer, url As String, parentId As Integer) As Boolean

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebProjectSpaceTemplate
            Return GartaNia.Fundamentals.Model.Web.WebProjectSpaceTemplate.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
