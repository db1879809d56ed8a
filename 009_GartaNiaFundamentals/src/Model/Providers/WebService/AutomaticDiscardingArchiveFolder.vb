' Loads automatic-discarding archive folders through the web-service provider. LoadFolders runs
' the LoadAutomaticDiscardingFolder job with an empty request, turns the XML reply into folder
' objects using the provider's AutomaticDiscardingArchiveFolder, and returns them in a dictionary
' keyed by FolderType.
Imports GartaNia.Fundamentals.Model
Namespace Model.Providers.WebService

    Public Class AutomaticDiscardingArchiveFolder
        Inherits Providers.AutomaticDiscardingArchiveFolder

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                ' DirectCast throws InvalidCastException when the inherited Provider is not the
                ' web-service Provider, so LoadFolders depends on the constructor having received
                ' that type.
                Return DirectCast(Provider, Provider)
            End Get
        End Property

        Public Overrides Function LoadFolders() As GartaNiaDictionary(Of Model.AutomaticDiscardingArchiveFolder.FolderTypes, Model.AutomaticDiscardingArchiveFolder)
            Dim request As New Provider.Request
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.LoadAutomaticDiscardingFolder, request)
            ' A null reply returns Nothing, not an empty dictionary.
            If response.ServerReturnedNull Then Return Nothing
            Dim folders As New GartaNiaObjectList(Of Model.AutomaticDiscardingArchiveFolder)
            folders = GartaNiaObjectList(Of Model.AutomaticDiscardingArchiveFolder).FromXmlString(Me.Provider.AutomaticDiscardingArchiveFolder, response.ToString())
            Dim folderDictionary As New GartaNiaDictionary(Of Model.AutomaticDiscardingArchiveFolder.FolderTypes, Model.AutomaticDiscardingArchiveFolder)
            For Each folder As Model.AutomaticDiscardingArchiveFolder In folders
                ' Each folder is keyed by its FolderType. A repeated type is handled by however
                ' GartaNiaDictionary.Add treats an existing key.
                folderDictionary.Add(folder.FolderType, folder)
            Next
            Return folderDictionary
        End Function
    End Class

End Namespace
