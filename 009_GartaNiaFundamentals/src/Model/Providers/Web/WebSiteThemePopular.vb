' Abstract store for popular theme entries with four members to implement: load by id, load all,
' save and delete. FromXml only forwards the element and Me.Provider to the model class's shared
' parser.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebSiteThemePopular
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebSiteThemePopular)

        Public MustOverride Function LoadById(webSiteThemePopularId As Integer) As GartaNia.Fundamentals.Model.Web.WebSiteThemePopular
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSiteThemePopular)
        ''' <summary>
        ''' Save returns an Integer like every provider Save here; what it holds is up to the
        ''' implementation.
        ''' </summary>
        Public MustOverride Function Save(webSiteThemePopular As GartaNia.Fundamentals.Model.Web.WebSiteThemePopular) As Integer
        Public MustOverride Sub Delete(webSiteThemePopularId As Integer)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebSiteThemePopular
            Return GartaNia.Fundamentals.Model.Web.WebSiteThemePopular.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
