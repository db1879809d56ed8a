' Abstract store for theme layouts: subclasses implement loading by id or all, a name check, save
' and delete. FromXml turns an element into the model type by calling that type's shared FromXml
' with Me.Provider.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebSiteThemeLayout
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebSiteThemeLayout)

        Public MustOverride Function LoadById(webSiteThemeLayoutId As Integer) As GartaNia.Fundamentals.Model.Web.WebSiteThemeLayout
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSiteThemeLayout)
        ''' <summary>
        ''' The name check receives the layout id with the name; what its Boolean means is defined
        ''' by the implementation.
        ''' </summary>
        Public MustOverride Function CheckName(id As Integer, name As String) As Boolean
        Public MustOverride Function Save(webSiteThemeLayout As GartaNia.Fundamentals.Model.Web.WebSiteThemeLayout) As Integer
        Public MustOverride Sub Delete(webSiteThemeLayoutId As Integer)

        ''' <summary>
        ''' Only reachable from a subclass constructor, since the class is MustInherit.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebSiteThemeLayout
            Return GartaNia.Fundamentals.Model.Web.WebSiteThemeLayout.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
