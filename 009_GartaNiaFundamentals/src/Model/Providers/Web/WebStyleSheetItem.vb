' Abstract store for web style sheet items, shaped like the color provider: load by id, list by
' style sheet id, save and delete, with XML parsing delegated to the model class and Me.Provider.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebStyleSheetItem
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebStyleSheetItem)

        Public MustOverride Function LoadById(webStyleSheetItemId As Integer) As GartaNia.Fundamentals.Model.Web.WebStyleSheetItem
        ''' <summary>
        ''' The style sheet id selects a list of items rather than a single one.
        ''' </summary>
        Public MustOverride Function LoadByWebStyleSheetId(webStyleSheetId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebStyleSheetItem)
        Public MustOverride Function Save(webStyleSheetItem As GartaNia.Fundamentals.Model.Web.WebStyleSheetItem) As Integer
        Public MustOverride Sub Delete(webStyleSheetItemId As Integer)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Calls the model type's shared FromXml; this class adds no parsing of its own.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebStyleSheetItem
            Return GartaNia.Fundamentals.Model.Web.WebStyleSheetItem.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
