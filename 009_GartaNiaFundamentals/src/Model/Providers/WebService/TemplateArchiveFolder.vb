' Loads all template archive folders from the remote service in one call and indexes them by
' folder type. The reply XML is parsed into a list, which is then copied into a dictionary keyed
' by each folder's FolderType.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
  Public Class TemplateArchiveFolder
    Inherits Model.Providers.TemplateArchiveFolder

#Region "Constructor"

    Public Sub New(provider As WebService.Provider)
      MyBase.New(provider)
    End Sub

#End Region

    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return DirectCast(Me.Provider, Provider)
      End Get
    End Property

    Public Overrides Function LoadFolders() As GartaNiaDictionary(Of Model.TemplateArchiveFolder.FolderTypes, Model.TemplateArchiveFolder)
      Dim request As New Provider.Request
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadFoldersTemplateArchiveFolder, request)
      ' A null reply returns Nothing instead of an empty dictionary.
      If response.ServerReturnedNull Then Return Nothing
      Dim list As New GartaNiaObjectList(Of Model.TemplateArchiveFolder)
      list = GartaNiaObjectList(Of Model.TemplateArchiveFolder).FromXmlString(Me.Provider.TemplateArchiveFolder, response.ToString)
      Dim result As New GartaNiaDictionary(Of Model.TemplateArchiveFolder.FolderTypes, Model.TemplateArchiveFolder)
      ' Each folder is added under its own FolderType, so a lookup by type gives that folder. How
      ' a repeated FolderType is handled rests on GartaNiaDictionary.Add.
      For Each item As Model.TemplateArchiveFolder In list
        result.Add(item.FolderType, item)
      Next
      Return result
    End Function

  End Class
End Namespace
