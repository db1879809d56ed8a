' Declares two abstract provider contracts, each tying ProviderBase to one archive folder model
' type. Subclasses supply LoadFolders, which yields folders keyed by that model's FolderTypes
' enumeration. FromXml is completed here by handing each XML element to the model's shared FromXml
' along with the inherited Provider.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers


Namespace Model.Providers
    ''' <summary>
    ''' Returns every archive folder keyed by its FolderTypes value.
    ''' </summary>
    Public MustInherit Class ArchiveFolder
        Inherits ProviderBase(Of Model.ArchiveFolder)

        ''' <summary>
        ''' Inside this namespace, the qualified Model.ArchiveFolder names the model type and not
        ''' this provider class of the same name.
        ''' </summary>
        Public MustOverride Function LoadFolders() As GartaNiaDictionary(Of Model.ArchiveFolder.FolderTypes, Model.ArchiveFolder)
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.ArchiveFolder
            Return Model.ArchiveFolder.FromXml(Provider, currentElement)
        End Function
    End Class

    ''' <summary>
    ''' Same shape as ArchiveFolder, keyed by AutomaticDiscardingArchiveFolder.FolderTypes.
    ''' </summary>
    Public MustInherit Class AutomaticDiscardingArchiveFolder
        Inherits ProviderBase(Of Model.AutomaticDiscardingArchiveFolder)

        Public MustOverride Function LoadFolders() As GartaNiaDictionary(Of Model.AutomaticDiscardingArchiveFolder.FolderTypes, Model.AutomaticDiscardingArchiveFolder)
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Passing Provider means each parsed folder is built against the provider this instance
        ''' holds.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.AutomaticDiscardingArchiveFolder
            Return Model.AutomaticDiscardingArchiveFolder.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
