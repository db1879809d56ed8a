' Abstract store for theme font families: subclasses implement loads by Integer id, by Guid and
' all, a name check, save and delete, and FromXml hands the element to the model class with
' Me.Provider.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebSiteThemeFontFamily
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebSiteThemeFontFamily)

        Public MustOverride Function LoadById(webSiteThemeId As Integer) As GartaNia.Fundamentals.Model.Web.WebSiteThemeFontFamily
        ''' <summary>
        ''' A second key, a System.Guid, selects one font family besides the Integer id.
        ''' </summary>
        Public MustOverride Function LoadByGuid(webSiteThemeGuid As Guid) As GartaNia.Fundamentals.Model.Web.WebSiteThemeFontFamily
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSiteThemeFontFamily)
        ''' <summary>
        ''' CheckName answers with a Boolean for an id and a name.
        ''' </summary>
        Public MustOverride Function CheckName(id As Integer, name As String) As Boolean
        Public MustOverride Function Save(webSite As GartaNia.Fundamentals.Model.Web.WebSiteThemeFontFamily) As Integer
        Public MustOverride Sub Delete(webSiteThemeFontFamilyId As Integer)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebSiteThemeFontFamily
            Return GartaNia.Fundamentals.Model.Web.WebSiteThemeFontFamily.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
