' Abstract provider for Model.FileFolder that declares the folder operations a concrete provider
' must implement. These cover lookup by id, name, path or file, and saving, moving, deleting,
' discarding and restoring folders. They also cover offline and sync handling, conversion between
' document and e-mail folders, and e-mail group expand and collapse state. Several members take
' folder id lists as a single String rather than a collection. Apart from the constructor, FromXml
' is the only implemented member and defers to Model.FileFolder.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers


    Public MustInherit Class FileFolder
        Inherits ProviderBase(Of Model.FileFolder)

        Public MustOverride Function TryFindFolderByName(parentId As Integer, parentType As Enums.NodeType, name As String) As Model.FileFolder
        Public MustOverride Sub Delete(fileFolderId As Integer)
        Public MustOverride Function InUse(fileFolderId As Integer) As Boolean
        ''' <summary>
        ''' Every override must repeat the optional parameters in these MustOverride declarations
        ''' with the same default values, or it will not compile.
        ''' </summary>
        Public MustOverride Function LoadById(id As Integer, Optional logAction As Boolean = False) As Model.FileFolder
        Public MustOverride Sub Move(fileFolderId As Integer, moveToId As Integer, moveToNodeType As NodeType, offlineState As OfflineState, Optional logEntryData As String = "")
        Public MustOverride Function Save(fileFolder As Model.FileFolder, Optional overrideCreated As Boolean = False, Optional overrideLastEdited As Boolean = False, Optional callerSource As CallerSource = CallerSource.General) As Integer
        ''' <summary>
        ''' GetByParentAndPath takes two folder-type arguments, a Model.FileFolder.FolderTypes value
        ''' and a FileFolderType value, plus enforceFolderType. createFileFolderIfNotExist defaults
        ''' to True, so callers that omit it pass True.
        ''' </summary>
        Public MustOverride Function GetByParentAndPath(parentId As Integer, parentType As NodeType, path As String, ByVal isImageFolder As Model.FileFolder.FolderTypes, ByVal folderType As FileFolderType, ByVal enforceFolderType As Boolean, Optional createFileFolderIfNotExist As Boolean = True) As Model.FileFolder
        ''' <summary>
        ''' The two CreateLinkToDNO overloads differ only in taking a folder id or a
        ''' Model.FileFolder instance; both return a String.
        ''' </summary>
        Public MustOverride Function CreateLinkToDNO(fileFolderId As Integer, action As TypeDNOShortcutAction) As String
        Public MustOverride Function CreateLinkToDNO(fileFolder As Model.FileFolder, action As TypeDNOShortcutAction) As String
        Public MustOverride Function LoadByNameAndParentObject(name As String, parentType As NodeType, parentId As Integer) As Model.FileFolder
        Public MustOverride Sub MoveOffline(fileFolderId As Integer, offlineState As OfflineState)
        Public MustOverride Sub Sync(fileFolderId As Integer)
        Public MustOverride Sub SyncEmailFolderGroupState()

        Public MustOverride Function LoadStreamsByFileId(fileId As Integer) As GartaNiaObjectList(Of Model.FileFolder)
        Public MustOverride Function LoadByFileId(fileId As Integer, LoadOnlyFoldersWithDocuments As Boolean) As GartaNiaObjectList(Of Model.FileFolder)
        Public MustOverride Function HasAnySubFile(folderId As Integer) As Boolean

        Public MustOverride Sub ConvDocFol2EmailFol()
        ''' <summary>
        ''' ContainsEmailsOnly, the ConvDocFol2EmailFolById pair and HasDocuments receive their
        ''' folder ids as one String, so callers and implementations must agree on its format.
        ''' </summary>
        Public MustOverride Function ContainsEmailsOnly(folderIdList As String, folderCouldBeEmpty As Boolean) As Boolean
        Public MustOverride Sub ConvDocFol2EmailFolById(folderIdList As String)
        Public MustOverride Sub ConvEmailFol2DocFolById(folderIdList As String)

        Public MustOverride Sub SaveEmailGroupState(parentId As Integer, emailGroupType As EmailGroupType, emailGroupName As String, expand As Boolean, retrieveGroupName As Boolean, documentIdForRetrieve As Integer)
        Public MustOverride Sub CollapseAllGroups(parentId As Integer, emailGroupType As EmailGroupType)
        Public MustOverride Sub ExpandAllGroups(parentId As Integer, emailGroupType As EmailGroupType)
        Public MustOverride Sub SaveEmailGroupStateByParentAndDocumentId(parentId As Integer, documentIdList As String, emailGroupType As EmailGroupType, expand As Boolean)
        Public MustOverride Function GetSentDateGroupState(parentId As Integer, emailGroupType As EmailGroupType) As GartaNiaObjectList(Of Integer)
        Public MustOverride Function GetEmailGroupName(parentId As Integer, emailGroupType As EmailGroupType, documentId As Integer) As String
        Public MustOverride Function HasDocuments(folderIdList As String) As Boolean

        ''' <summary>
        ''' parentId defaults to 0, and parentType defaults to Nothing, which for an enum is its
        ''' zero value.
        ''' </summary>
        Public MustOverride Function RestoreFromAutomaticDiscardingRecycleBin(folderId As Integer, Optional parentId As Integer = 0, Optional parentType As NodeType = Nothing) As Boolean

        Public MustOverride Sub Discard(folderId As Integer)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.FileFolder
            Return Model.FileFolder.FromXml(Provider, currentElement)
        End Function


    End Class

End Namespace
