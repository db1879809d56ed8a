' Abstract store for web site themes: subclasses implement id and all lookups, a reverse lookup by
' font family, save, a name check and delete, and FromXml delegates to the model type with
' Me.Provider.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebSiteTheme
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebSiteTheme)

        Public MustOverride Function LoadById(webSiteThemeId As Integer) As GartaNia.Fundamentals.Model.Web.WebSiteTheme
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSiteTheme)
        ''' <summary>
        ''' Returns the list of themes for one font family id; the web site provider has a matching
        ''' lookup by the same kind of id.
        ''' </summary>
        Public MustOverride Function LoadByWebSiteThemeFontFamilyId(webSiteThemeFontFamilyId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSiteTheme)
        Public MustOverride Function Save(webSiteTheme As GartaNia.Fundamentals.Model.Web.WebSiteTheme) As Integer
        ''' <summary>
        ''' CheckName pairs the theme's id with the name and answers with a Boolean.
        ''' </summary>
        Public MustOverride Function CheckName(id As Integer, name As String) As Boolean
        Public MustOverride Sub Delete(webSiteThemeId As Integer)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebSiteTheme
            Return GartaNia.Fundamentals.Model.Web.WebSiteTheme.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
