' Abstract store for web style sheets: subclasses implement loads by id, font family and all,
' save, delete and a name check, and FromXml delegates to the model type's shared FromXml with
' Me.Provider.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebStyleSheet
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebStyleSheet)

        Public MustOverride Function LoadById(webStyleSheetId As Integer) As GartaNia.Fundamentals.Model.Web.WebStyleSheet
        ''' <summary>
        ''' The font family lookup returns a list of style sheets for one font family id.
        ''' </summary>
        Public MustOverride Function LoadByFontFamilyId(fontFamilyId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebStyleSheet)
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebStyleSheet)
        ''' <summary>
        ''' Save here has an extra skipLastEdited flag that the other provider Save members in this
        ''' group lack.
        ''' </summary>
        Public MustOverride Function Save(webStyleSheet As GartaNia.Fundamentals.Model.Web.WebStyleSheet, skipLastEdited As Boolean) As Integer
        Public MustOverride Sub Delete(webStyleSheetId As Integer)
        Public MustOverride Function CheckName(WebStyleSheetId As Integer, name As String) As Boolean

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebStyleSheet
            Return GartaNia.Fundamentals.Model.Web.WebStyleSheet.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
