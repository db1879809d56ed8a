' Abstract store for web part content templates, with lookups by id, by name with type and by type
' alone, plus save, delete and a name check; FromXml defers to the model class's shared parser.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebPartContentTemplate
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebPartContentTemplate)

        ''' <summary>
        ''' LoadById also takes checkInUse, a flag the implementation receives alongside the id.
        ''' </summary>
        Public MustOverride Function LoadById(webSiteId As Integer, checkInUse As Boolean) As GartaNia.Fundamentals.Model.Web.WebPartContentTemplate
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebPartContentTemplate)
        ''' <summary>
        ''' LoadByName takes the typed WebPartContentTemplateType, while LoadByType below takes a
        ''' plain Integer.
        ''' </summary>
        Public MustOverride Function LoadByName(name As String, type As GartaNia.Fundamentals.Model.Web.WebPartContentTemplateType) As GartaNia.Fundamentals.Model.Web.WebPartContentTemplate
        Public MustOverride Function LoadByType(type As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebPartContentTemplate)
        Public MustOverride Function Save(webSite As GartaNia.Fundamentals.Model.Web.WebPartContentTemplate) As Integer
        Public MustOverride Sub Delete(webSiteId As Integer)
        ''' <summary>
        ''' The name check receives the template's own id together with the name.
        ''' </summary>
        Public MustOverride Function CheckName(webPartContentTemplateId As Integer, name As String) As Boolean

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebPartContentTemplate
            Return GartaNia.Fundamentals.Model.Web.WebPartContentTemplate.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
