' Loads archive folders through the web-service provider: LoadFolders sends an empty
' LoadArchiveFolders request through WebServiceProvider.Execute, parses the XML reply into folder
' objects with the provider's ArchiveFolder, and indexes them by FolderType.
Imports GartaNia.Fundamentals.Model
Namespace Model.Providers.WebService

    Public Class ArchiveFolder
        Inherits Providers.ArchiveFolder

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                ' DirectCast throws InvalidCastException if the inherited Provider is not this
                ' namespace's Provider type.
                Return DirectCast(Provider, Provider)
            End Get
        End Property

        Public Overrides Function LoadFolders() As GartaNiaDictionary(Of Model.ArchiveFolder.FolderTypes, Model.ArchiveFolder)
            Dim request As New Provider.Request
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.LoadArchiveFolders, request)
            ' A null server reply gives Nothing rather than an empty dictionary, so callers must
            ' check for Nothing.
            If response.ServerReturnedNull Then Return Nothing
            Dim folders As New GartaNiaObjectList(Of Model.ArchiveFolder)
            folders = GartaNiaObjectList(Of Model.ArchiveFolder).FromXmlString(Me.Provider.ArchiveFolder, response.ToString())
            Dim folderDictionary As New GartaNiaDictionary(Of Model.ArchiveFolder.FolderTypes, Model.ArchiveFolder)
            For Each folder As Model.ArchiveFolder In folders
                ' Folders are keyed by FolderType. A repeated type is handled by however
                ' GartaNiaDictionary.Add treats an existing key.
                folderDictionary.Add(folder.FolderType, folder)
            Next
            Return folderDictionary
        End Function
    End Class

End Namespace
