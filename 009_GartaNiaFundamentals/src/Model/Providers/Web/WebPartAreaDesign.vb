' Abstract store for web part area designs: subclasses implement loading by id, all or by parent,
' plus save and delete. FromXml hands parsing to the model class together with Me.Provider.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebPartAreaDesign
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebPartAreaDesign)

        Public MustOverride Function LoadById(webSiteId As Integer) As GartaNia.Fundamentals.Model.Web.WebPartAreaDesign
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebPartAreaDesign)
        ''' <summary>
        ''' The parent's kind arrives as a plain Integer after the parent id, so callers must pass
        ''' the numeric code the implementation expects.
        ''' </summary>
        Public MustOverride Function LoadByParentId(webPartDesignId As Integer, ParentType As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebPartAreaDesign)
        Public MustOverride Function Save(webSite As GartaNia.Fundamentals.Model.Web.WebPartAreaDesign) As Integer
        Public MustOverride Sub Delete(webSiteId As Integer)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebPartAreaDesign
            Return GartaNia.Fundamentals.Model.Web.WebPartAreaDesign.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
