' Abstract store for the colors of a web style sheet: subclasses implement load by id, list by
' style sheet id, save and delete, and FromXml passes the element and Me.Provider to the model
' class.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebStyleSheetColor
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebStyleSheetColor)

        Public MustOverride Function LoadById(webStyleSheetItemId As Integer) As GartaNia.Fundamentals.Model.Web.WebStyleSheetColor
        ''' <summary>
        ''' Returns the colors for one style sheet id as a list.
        ''' </summary>
        Public MustOverride Function LoadByWebStyleSheetId(webStyleSheetId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebStyleSheetColor)
        Public MustOverride Function Save(webStyleSheetItem As GartaNia.Fundamentals.Model.Web.WebStyleSheetColor) As Integer
        Public MustOverride Sub Delete(webStyleSheetItemId As Integer)

        ''' <summary>
        ''' Built only through a subclass constructor forwarding the provider.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebStyleSheetColor
            Return GartaNia.Fundamentals.Model.Web.WebStyleSheetColor.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
