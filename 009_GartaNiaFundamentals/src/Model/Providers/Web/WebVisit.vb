' Abstract store for web visits: subclasses implement delete, load by id, load all, save and a
' Visit action, and FromXml hands parsing to the model class with Me.Provider.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebVisit
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebVisit)

        Public MustOverride Sub Delete(webVisitId As Integer)
        Public MustOverride Function LoadById(webVisitId As Integer) As GartaNia.Fundamentals.Model.Web.WebVisit
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebVisit)
        Public MustOverride Function Save(webVisit As GartaNia.Fundamentals.Model.Web.WebVisit) As Integer
        ''' <summary>
        ''' Visit takes a TableId and a record id rather than a WebVisit object, plus a flag for
        ''' updating the last read version id.
        ''' </summary>
        Public MustOverride Sub Visit(tableId As TableId, recordId As Integer, updateLastReadVersionId As Boolean)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebVisit
            Return GartaNia.Fundamentals.Model.Web.WebVisit.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
