' Abstract store for trusted sites: subclasses implement delete, save, load by id, load all and a
' URL check, and FromXml delegates to the model class's shared FromXml with Me.Provider.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebTrustedSite
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebTrustedSite)

        ''' <summary>
        ''' Parameter names here start with a capital letter; VB is case-insensitive, so named
        ''' arguments work either way.
        ''' </summary>
        Public MustOverride Sub Delete(WebTrustedSiteId As Integer)
        Public MustOverride Function Save(WebTrustedSite As GartaNia.Fundamentals.Model.Web.WebTrustedSite) As Integer
        Public MustOverride Function LoadById(WebTrustedSiteId As Integer) As GartaNia.Fundamentals.Model.Web.WebTrustedSite
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebTrustedSite)
        ''' <summary>
        ''' This CheckUrl takes the record id and URL but no parentId, unlike the web site and
        ''' project space template URL checks.
        ''' </summary>
        Public MustOverride Function CheckUrl(webTrustedSiteId As Integer, url As String) As Boolean

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebTrustedSite
            Return GartaNia.Fundamentals.Model.Web.WebTrustedSite.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
