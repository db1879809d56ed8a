' Abstract store for the side designs keyed by a web part area design id; besides the usual id,
' all, save and delete members, implementations list the sides for one area design. XML parsing is
' delegated to the model class with Me.Provider.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebPartAreaSideDesign
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign)

        Public MustOverride Function LoadById(webSiteId As Integer) As GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign)
        ''' <summary>
        ''' The child lookup filters by the area design id and returns a GartaNiaObjectList, not a
        ''' single object.
        ''' </summary>
        Public MustOverride Function LoadByWebPartAreaDesignId(webPartAreaDesignId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign)
        Public MustOverride Function Save(webSite As GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign) As Integer
        Public MustOverride Sub Delete(webSiteId As Integer)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign
            Return GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
