' Abstract provider for Model.FileStatusProperty covering loading by id, loading all, saving, and
' a per-file check. XML parsing is handed to the model type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers


    Public MustInherit Class FileStatusProperty
        Inherits ProviderBase(Of Model.FileStatusProperty)

        Public MustOverride Function LoadById(fileStatusPropertyId As Integer) As Model.FileStatusProperty
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.FileStatusProperty)
        Public MustOverride Sub Save(FileStatusProperty As Model.FileStatusProperty)
        ''' <summary>
        ''' Inside this class an unqualified FileStatusProperty means the class itself, so the enum
        ''' parameter needs the Enums. prefix.
        ''' </summary>
        Public MustOverride Function IsSetOnFile(fileId As Integer, fileStatusPropertyId As Enums.FileStatusProperty) As Boolean


        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.FileStatusProperty
            Return Model.FileStatusProperty.FromXml(Me.Provider, currentElement)
        End Function
    End Class
End Namespace
