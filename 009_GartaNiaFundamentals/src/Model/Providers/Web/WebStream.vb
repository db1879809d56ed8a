' Abstract store for web streams with id-based load, load all, save and delete, plus a bulk update
' keyed by file folder. XML parsing is left to the model class's shared FromXml.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebStream
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebStream)

        Public MustOverride Sub Delete(webStreamId As Integer)
        ''' <summary>
        ''' UpdateByFileFolderId takes only a folder id and returns nothing; which streams change
        ''' and how is decided by the implementation.
        ''' </summary>
        Public MustOverride Sub UpdateByFileFolderId(fileFolderId As Integer)
        Public MustOverride Function Save(webStream As GartaNia.Fundamentals.Model.Web.WebStream) As Integer
        Public MustOverride Function LoadById(webStreamId As Integer) As GartaNia.Fundamentals.Model.Web.WebStream
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebStream)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebStream
            Return GartaNia.Fundamentals.Model.Web.WebStream.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
