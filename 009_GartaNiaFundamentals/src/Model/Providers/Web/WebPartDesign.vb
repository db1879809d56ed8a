' Abstract store for web part designs: subclasses implement id and all lookups, a name check, save
' and delete, and FromXml turns an XML element into the model type via its shared FromXml and
' Me.Provider.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebPartDesign
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebPartDesign)

        Public MustOverride Function LoadById(webSiteId As Integer) As GartaNia.Fundamentals.Model.Web.WebPartDesign
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebPartDesign)
        ''' <summary>
        ''' CheckName returns a Boolean for an id and name pair; which outcome means a clash is set
        ''' by the implementation.
        ''' </summary>
        Public MustOverride Function CheckName(id As Integer, name As String) As Boolean
        Public MustOverride Function Save(webSite As GartaNia.Fundamentals.Model.Web.WebPartDesign) As Integer
        Public MustOverride Sub Delete(webSiteId As Integer)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebPartDesign
            Return GartaNia.Fundamentals.Model.Web.WebPartDesign.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
