' Defines the abstract provider for template archive folders. Implementations return all folders
' at once in a dictionary keyed by folder type. FromXml delegates element parsing to the model
' type, passing this provider's Provider.
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers
    ''' <summary>
    ''' Contract with a single query, which returns folders keyed by
    ''' Model.TemplateArchiveFolder.FolderTypes.
    ''' </summary>
    Public MustInherit Class TemplateArchiveFolder
        Inherits ProviderBase(Of Model.TemplateArchiveFolder)

        Public MustOverride Function LoadFolders() As GartaNiaDictionary(Of Model.TemplateArchiveFolder.FolderTypes, Model.TemplateArchiveFolder)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.TemplateArchiveFolder
            Return Model.TemplateArchiveFolder.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
