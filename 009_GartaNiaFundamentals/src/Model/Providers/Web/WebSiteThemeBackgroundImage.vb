' Abstract store for theme background images, with loads by id, all or parent, plus save and
' delete for subclasses to implement, and XML parsing left to the model class's shared FromXml.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebSiteThemeBackgroundImage
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage)

        Public MustOverride Function LoadById(webSiteThemeBackgroundImageId As Integer) As GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage)
        ''' <summary>
        ''' parentType comes before parentId here, both as plain Integers, the reverse of the order
        ''' in the web part area design provider's LoadByParentId, so positional calls must follow
        ''' this signature.
        ''' </summary>
        Public MustOverride Function LoadByParentId(parentType As Integer, parentId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage)
        Public MustOverride Function Save(webSiteThemeBackgroundImage As GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage) As Integer
        Public MustOverride Sub Delete(webSiteThemeBackgroundImageId As Integer)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Me.Provider goes along with the element.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage
            Return GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
