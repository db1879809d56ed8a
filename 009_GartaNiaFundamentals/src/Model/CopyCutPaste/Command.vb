' Shared predicates that sort a list of ObjectIdent items by node type and, in a few cases, by
' each item's loaded Document, plus a shortcut-paste entry point that hands its work to
' provider.CopyCutPasteCommand. The predicates share no state and can be called in any order. The
' Any-based checks return False for an empty list, while the All-based checks return True for it.
Namespace Model.CopyCutPaste
  Public MustInherit Class Command
    Inherits GartaNiaObject
    Public Const CONST_IsCCPUsingShortcuts As String = "IsCCPUsingShortcuts"

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Throws ArgumentNullException when provider is Nothing. Otherwise the destination and the
    ''' list are passed on unchanged, and the provider's result is returned as is.
    ''' </summary>
    Public Shared Function Paste_Shortcut(provider As Provider, destinationId As Integer, destinationType As Enums.NodeType, objectIdentList As GartaNiaObjectList(Of ObjectIdent)) As GartaNiaObjectList(Of ObjectIdent)
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      End If
      Return provider.CopyCutPasteCommand.Paste_Shortcut(destinationId, destinationType, objectIdentList)
    End Function

    Public Shared Function IsNoMediasOrMediaFoldersInCache(ByVal objectIdentList As GartaNiaObjectList(Of ObjectIdent)) As Boolean
      ' Video counts as media here, so a list holding one Video returns False. MediaFolder is the
      ' only folder type checked.
      Return Not objectIdentList.Any(Function(n) n.Type = Enums.NodeType.MediaFolder OrElse n.Type = Enums.NodeType.Media OrElse n.Type = Enums.NodeType.Video)
    End Function

    Public Shared Function IsNoPastableObjectInCache(ByVal objectIdentList As GartaNiaObjectList(Of ObjectIdent)) As Boolean
      ' Folders and FileShortCut are outside the pastable set, so a list of only folders or only
      ' file shortcuts returns True, the same as an empty list.
      Return Not objectIdentList.Any(Function(n) n.Type = Enums.NodeType.Document OrElse n.Type = Enums.NodeType.DocumentShortcut OrElse n.Type = Enums.NodeType.Media OrElse n.Type = Enums.NodeType.Video OrElse n.Type = Enums.NodeType.File OrElse n.Type = Enums.NodeType.Message)
    End Function

    Public Shared Function IsNoFavouritesInCache(ByVal objectIdentList As GartaNiaObjectList(Of ObjectIdent)) As Boolean
      Return Not objectIdentList.Any(Function(n) n.Type = Enums.NodeType.Favourite)
    End Function

    Public Shared Function IsNoFilesInCache(ByVal objectIdentList As GartaNiaObjectList(Of ObjectIdent)) As Boolean
      Return Not objectIdentList.Any(Function(n) n.Type = Enums.NodeType.File)
    End Function

    Public Shared Function IsAtLeastOneFileAndFileShortcutInCache(ByVal objectIdentList As GartaNiaObjectList(Of ObjectIdent)) As Boolean
      ' A single File or a single FileShortCut is enough for True, and both kinds need not be
      ' present.
      Return objectIdentList.Any(Function(n) n.Type = Enums.NodeType.File OrElse n.Type = Enums.NodeType.FileShortCut)
    End Function

    Public Shared Function IsAtLeastOneFileFileShortcutOrDocumentShortcutInCache(ByVal objectIdentList As GartaNiaObjectList(Of ObjectIdent)) As Boolean
      Return objectIdentList.Any(Function(n) n.Type = Enums.NodeType.File OrElse n.Type = Enums.NodeType.FileShortCut OrElse n.Type = Enums.NodeType.DocumentShortcut)
    End Function

    Public Shared Function IsOnlyDocumentsOrPicturesOrVideosInCache(ByVal objectIdentList As GartaNiaObjectList(Of ObjectIdent)) As Boolean
      ' Any DocumentShortcut, Message or folder item makes this False.
      Return objectIdentList.All(Function(n) n.Type = Enums.NodeType.Document OrElse n.Type = Enums.NodeType.Media OrElse n.Type = Enums.NodeType.Video)
    End Function

    Public Shared Function IsAllObjectsAreDocumentsOrPicturesOrVideosAndHaveNoVersionAndNotDocumentRegistration(ByVal objectIdentList As GartaNiaObjectList(Of ObjectIdent)) As Boolean
      ' An item passes only if it is a Document, Media or Video with a loaded Document whose
      ' LatestVersion is 0.0 and that is not a document registration. Any other item fails the
      ' whole list, including a matching type whose Document is Nothing. Items rebuilt by
      ' ObjectIdent.FromXml carry no Document, so a non-empty list of them gives False.
      Return objectIdentList.All(Function(n)
                                   If n.Type = Enums.NodeType.Document OrElse n.Type = Enums.NodeType.Media OrElse n.Type = Enums.NodeType.Video Then
                                     If n.Document IsNot Nothing AndAlso n.Document.LatestVersion.MinorVersion = 0 AndAlso n.Document.LatestVersion.MajorVersion = 0 Then
                                       Return Not (n.Document.IsDocumentRegistration)
                                     End If
                                   End If
                                   Return False
                                 End Function)
    End Function

    Public Shared Function IsAllObjectsAreDocumentsOrPicturesOrVideosAndCheckedOutTo(ByVal objectIdentList As GartaNiaObjectList(Of ObjectIdent)) As Boolean
      ' Unlike the check above, DocumentShortcut items are accepted. Each item still needs a
      ' loaded Document, and a CheckOutToId of 5 passes while 0 fails the whole list.
      Return objectIdentList.All(Function(n)
                                   If n.Type = Enums.NodeType.Document OrElse n.Type = Enums.NodeType.DocumentShortcut OrElse n.Type = Enums.NodeType.Media OrElse n.Type = Enums.NodeType.Video Then
                                     If n.Document IsNot Nothing Then
                                       Return n.Document.CheckOutToId > 0
                                     End If
                                   End If
                                   Return False
                                 End Function)
    End Function

    Public Shared Function IsOnlyPicturesInCache(ByVal objectIdentList As GartaNiaObjectList(Of ObjectIdent)) As Boolean
      Return objectIdentList.All(Function(n) n.Type = Enums.NodeType.Media)
    End Function

    Public Shared Function IsOnlyVideosInCache(ByVal objectIdentList As GartaNiaObjectList(Of ObjectIdent)) As Boolean
      Return objectIdentList.All(Function(n) n.Type = Enums.NodeType.Video)
    End Function

    Public Shared Function IsOnlyMediaInCache(ByVal objectIdentList As GartaNiaObjectList(Of ObjectIdent)) As Boolean
      ' One Media and one Video together give True here, but False for both IsOnlyPicturesInCache
      ' and IsOnlyVideosInCache.
      Return objectIdentList.All(Function(n) n.Type = Enums.NodeType.Media OrElse n.Type = Enums.NodeType.Video)
    End Function

    Public Shared Function IsOnlyEmailsInCache(ByVal objectIdentList As GartaNiaObjectList(Of ObjectIdent)) As Boolean
      Return objectIdentList.All(Function(n) n.Type = Enums.NodeType.Message)
    End Function

    ''' <summary>
    ''' Uses Any, so this is True when at least one item is a Document, DocumentShortcut or Media with
    ''' a loaded Document that has attachments. Video items never count.
    ''' </summary>
    Public Shared Function HasAtLeastOneAttach(ByVal objectIdentList As GartaNiaObjectList(Of ObjectIdent)) As Boolean
      ' Reads Document.AttachmentCount, not the item's own AttachmentCount property. Items with no
      ' loaded Document, such as those from FromXml, never count even when their property is above
      ' 0.
      Return objectIdentList.Any(Function(n)
                                   If n.Type = Enums.NodeType.Document OrElse n.Type = Enums.NodeType.DocumentShortcut OrElse n.Type = Enums.NodeType.Media Then
                                     If n.Document IsNot Nothing Then
                                       Return n.Document.AttachmentCount > 0
                                     End If
                                   End If
                                   Return False
                                 End Function)
    End Function

    Public Shared Function IsAtLeastOneShortcut(ByVal objectIdentList As GartaNiaObjectList(Of ObjectIdent)) As Boolean
      Return objectIdentList.Any(Function(n) n.Type = Enums.NodeType.DocumentShortcut OrElse n.Type = Enums.NodeType.FileShortCut)
    End Function

    Public Shared Function IsAllObjectsAreShortcuts(ByVal objectIdentList As GartaNiaObjectList(Of ObjectIdent)) As Boolean
      ' An empty list returns True here, while IsAtLeastOneShortcut returns False for the same
      ' list.
      Return objectIdentList.All(Function(n) n.Type = Enums.NodeType.DocumentShortcut OrElse n.Type = Enums.NodeType.FileShortCut)
    End Function

    Public Overrides Sub Reload()
      'Nothing to do
    End Sub

    Public Shared Function Job_ShortCut_CreateToLocation_IsAllowed(nodeType As Enums.NodeType, isImage As Boolean) As Boolean
      ' A Document with isImage False leaves the Select without returning and reaches True, as
      ' does every type that is not listed. For example, (DocumentShortcut, True) gives True.
      Select Case nodeType
        Case Enums.NodeType.Document
          If isImage Then
            Return False
          End If
        Case Enums.NodeType.FileShortCut
          'Nochmal Ausbremsen...
          Return False
      End Select
      Return True
    End Function

  End Class
End Namespace
