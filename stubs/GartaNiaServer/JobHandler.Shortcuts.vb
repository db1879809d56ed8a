' Stands in for the jobs of the GartaNia application server behind the client's shortcuts,
' favourites and the recycle bin's view: a shortcut (Shortcut record: the node it lies in, the table
' and record it points to) saved, found and deleted; a file's shortcut shows in the tree under its
' node, a document's in the explorer grid of its node; a user's favourite folders (FavouriteFolder)
' and favourites (FavouriteContent: a record in a folder, -1 the root) saved, loaded and deleted,
' listed below the tree's favourites node (a virtual node of the data, its virtual node type
' Favourites, 122, as its id): its tree level holds the caller's folders, its explorer items those
' folders and the records the caller added there;
' the recycle bin's folders list the deleted documents (RecycleBinItem records,
' JobHandler.Documents.vb) by the day they were deleted. Each answers from the data file and writes
' what it changes back to it.
Partial Public Class JobHandler

    Private Const NODETYPE_SHORTCUTFILE As String = "42"
    Private Const NODETYPE_ARCHIVEFOLDERNODE As String = "513"
    Private Const ARCHIVEFOLDER_TODAY As String = "1"
    Private Const NODETYPE_VIRTUALNODE As String = "19"
    Private Const NODETYPE_FAVOURITEFOLDER As String = "135"
    Private Const VIRTUALNODE_FAVOURITES As String = "122"
    Private Const FAVOURITES_ROOT As String = "-1"

    ''' <summary>
    ''' The shortcut jobs of RunJob's Select.
    ''' </summary>
    Private Function RunShortcutsJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "ShortCut_Save"
                Return SaveShortcut(FirstObject(Argument(p, "shortCut"))).ToString()
            Case "ShortCut_Exists"
                Dim shortcut As XElement = FirstObject(Argument(p, "shortCut"))
                Return (FindShortcut(CStr(shortcut.Attribute("nodeId")), CStr(shortcut.Attribute("nodeType")), CStr(shortcut.Attribute("recordId")), CStr(shortcut.Attribute("tableId"))) IsNot Nothing).ToString()
            Case "ShortCut_LoadShortCutId"
                Dim shortcut As XElement = FindShortcut(Argument(p, "nodeId"), Argument(p, "nodeType"), Argument(p, "recordId"), Argument(p, "tableId"))
                Return If(shortcut Is Nothing, "0", CStr(shortcut.Attribute("shortCutId")))
            Case "ShortCut_Delete"
                Dim shortcut As XElement = _Data.FindRecord("Shortcut", "shortCutId", Argument(p, "shortCutId"))
                If shortcut Is Nothing Then Return String.Empty
                shortcut.Remove()
                Dim node As XElement = _Data.Nodes.FirstOrDefault(Function(n) CStr(n.Attribute("shortCutId")) = Argument(p, "shortCutId"))
                If node IsNot Nothing Then node.Remove()
                _Data.Save()
                Return String.Empty
            Case "FavouriteContent_Save"
                Return SaveRecord(FirstObject(Argument(p, "favouriteContent")), "favouriteContentId", caller).ToString()
            Case "FavouriteFolder_Save"
                Return SaveRecord(FirstObject(Argument(p, "favouriteFolder")), "favouriteFolderId", caller).ToString()
            Case "FavouriteFolder_LoadById"
                Return ObjectAnswer(_Data.FindRecord("FavouriteFolder", "favouriteFolderId", Argument(p, "favouriteFolderId")))
            Case "FavouriteFolder_Delete"
                ' The folder and what it holds.
                For Each record As XElement In _Data.Records("FavouriteFolder").Concat(_Data.Records("FavouriteContent")).Where(Function(r) CStr(r.Attribute("favouriteFolderId")) = Argument(p, "favouriteFolderId")).ToList()
                    record.Remove()
                Next
                _Data.Save()
                Return String.Empty
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' A favourite folder or favourite of the caller: a new one (id 0) gets the next id of its
    ''' kind, a saved one is replaced. Its id.
    ''' </summary>
    Private Function SaveRecord(ByVal record As XElement, ByVal idName As String, ByVal caller As CallContext) As Integer
        Dim id As Integer = CInt(If(CStr(record.Attribute(idName)), "0"))
        Dim existing As XElement = If(id > 0, _Data.FindRecord(record.Name.LocalName, idName, id.ToString()), Nothing)
        If existing Is Nothing Then
            id = _Data.Records(record.Name.LocalName).Select(Function(r) CInt(r.Attribute(idName))).DefaultIfEmpty(0).Max() + 1
            record.SetAttributeValue(idName, id)
            record.SetAttributeValue("userId", CallerUserId(caller))
            _Data.AddRecord(record)
        Else
            existing.ReplaceWith(record)
            _Data.Save()
        End If
        Return id
    End Function

    ''' <summary>The shortcut in the node nodeId/nodeType to the record tableId/recordId; Nothing when there is none.</summary>
    Private Function FindShortcut(ByVal nodeId As String, ByVal nodeType As String, ByVal recordId As String, ByVal tableId As String) As XElement
        Return _Data.Records("Shortcut").FirstOrDefault(Function(s) CStr(s.Attribute("nodeId")) = nodeId AndAlso CStr(s.Attribute("nodeType")) = nodeType AndAlso
                                                            CStr(s.Attribute("recordId")) = recordId AndAlso CStr(s.Attribute("tableId")) = tableId)
    End Function

    ''' <summary>
    ''' A new shortcut in the node nodeId/nodeType to the file or document recordId; a file's
    ''' shortcut is a node of the tree too. Its id; 0 when the record is not in the tree.
    ''' </summary>
    Private Function SaveShortcut(ByVal shortcut As XElement) As Integer
        Dim target As XElement = FindNode(CStr(shortcut.Attribute("recordId")), If(CStr(shortcut.Attribute("tableId")) = TABLE_FILE, NODETYPE_FILE, NODETYPE_DOCUMENT).ToString())
        If target Is Nothing Then Return 0
        Dim id As Integer = _Data.Records("Shortcut").Select(Function(s) CInt(s.Attribute("shortCutId"))).DefaultIfEmpty(0).Max() + 1
        shortcut.SetAttributeValue("shortCutId", id)
        If CStr(shortcut.Attribute("tableId")) = TABLE_FILE Then
            Dim node As XElement = ShortcutNode(shortcut, target, NODETYPE_SHORTCUTFILE)
            node.SetAttributeValue("isshortcut", 1)
            _Data.AddNode(node)
        End If
        _Data.AddRecord(shortcut)
        Return id
    End Function

    ''' <summary>A copy of the target's node in the shortcut's node, of the shortcut's node type.</summary>
    Private Shared Function ShortcutNode(ByVal shortcut As XElement, ByVal target As XElement, ByVal nodeType As String) As XElement
        Dim node As New XElement(target)
        node.SetAttributeValue("parent", CStr(shortcut.Attribute("nodeId")))
        node.SetAttributeValue("parentNodeType", CStr(shortcut.Attribute("nodeType")))
        node.SetAttributeValue("nodeType", nodeType)
        node.SetAttributeValue("shortCutId", CStr(shortcut.Attribute("shortCutId")))
        Return node
    End Function

    ''' <summary>
    ''' The favourite folder whose content the parent shows: FAVOURITES_ROOT for the favourites node
    ''' (and a favourite folder 0, the root too), the folder's id for a favourite folder; Nothing
    ''' for any other parent.
    ''' </summary>
    Private Shared Function FavouriteFolderOf(ByVal parentId As Integer, ByVal parentType As Integer) As String
        If parentType.ToString() = NODETYPE_VIRTUALNODE AndAlso parentId.ToString() = VIRTUALNODE_FAVOURITES Then Return FAVOURITES_ROOT
        If parentType.ToString() <> NODETYPE_FAVOURITEFOLDER Then Return Nothing
        Return If(parentId <= 0, FAVOURITES_ROOT, parentId.ToString())
    End Function

    ''' <summary>The caller's favourite folders in the folder (a root folder's parent is -1 or 0).</summary>
    Private Function FavouriteFolders(ByVal folderId As String, ByVal caller As CallContext) As IEnumerable(Of XElement)
        Return _Data.Records("FavouriteFolder").Where(Function(f) CStr(f.Attribute("userId")) = CallerUserId(caller) AndAlso
                                                           If(folderId = FAVOURITES_ROOT, CInt(f.Attribute("parentId")) <= 0, CStr(f.Attribute("parentId")) = folderId))
    End Function

    ''' <summary>The tree node of a favourite folder: in its parent folder, a root folder in the favourites node.</summary>
    Private Function FavouriteFolderNode(ByVal folder As XElement, ByVal caller As CallContext) As XElement
        Dim root As Boolean = CInt(folder.Attribute("parentId")) <= 0
        Dim id As String = CStr(folder.Attribute("favouriteFolderId"))
        Return New XElement("FavouriteFolderNode", New XAttribute("id", id), New XAttribute("name", CStr(folder.Attribute("name"))),
                            New XAttribute("parent", If(root, VIRTUALNODE_FAVOURITES, CStr(folder.Attribute("parentId")))),
                            New XAttribute("parentNodeType", If(root, NODETYPE_VIRTUALNODE, NODETYPE_FAVOURITEFOLDER)), New XAttribute("nodeType", NODETYPE_FAVOURITEFOLDER),
                            New XAttribute("tableId", CStr(folder.Attribute("tableId"))), New XAttribute("userId", CStr(folder.Attribute("userId"))),
                            New XAttribute("hasChildren", If(FavouriteFolders(id, caller).Any(), "1", "0")))
    End Function

    ''' <summary>
    ''' The tree level with the caller's favourite folders: those of the favourite folder (or of the
    ''' favourites node) in place of the data's; the favourites node marked as having children when
    ''' the caller has folders.
    ''' </summary>
    Private Function WithFavouriteFolders(ByVal level As IEnumerable(Of XElement), ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As IEnumerable(Of XElement)
        Dim folderId As String = FavouriteFolderOf(CInt(Argument(p, "parentId")), CInt(Argument(p, "parentType")))
        If folderId IsNot Nothing Then Return FavouriteFolders(folderId, caller).Select(Function(f) FavouriteFolderNode(f, caller)).ToList()
        For Each node As XElement In level.Where(Function(n) FavouriteFolderOf(CInt(n.Attribute("id")), CInt(n.Attribute("nodeType"))) = FAVOURITES_ROOT)
            node.SetAttributeValue("hasChildren", If(FavouriteFolders(FAVOURITES_ROOT, caller).Any(), "1", "0"))
        Next
        Return level
    End Function

    ''' <summary>
    ''' The explorer items under the parent beyond its nodes: the shortcuts to documents in it; in a
    ''' recycle bin folder the documents deleted that day (Today) or before (the other folders); in
    ''' the favourites node or a favourite folder the caller's folders and favourites there.
    ''' </summary>
    Private Function ShortcutAndRecycleBinItems(ByVal parentId As Integer, ByVal parentType As Integer, ByVal caller As CallContext) As IEnumerable(Of XElement)
        Dim folderId As String = FavouriteFolderOf(parentId, parentType)
        If folderId IsNot Nothing Then
            Return FavouriteFolders(folderId, caller).Select(Function(f) HierarchyItem(FavouriteFolderNode(f, caller))).
                Concat(_Data.Records("FavouriteContent").Where(Function(c) CStr(c.Attribute("userId")) = CallerUserId(caller) AndAlso CStr(c.Attribute("favouriteFolderId")) = folderId).
                       Select(Function(c) ReferencedRecord(CStr(c.Attribute("tableId")), CStr(c.Attribute("recordId")))).Where(Function(n) n IsNot Nothing).Select(Function(n) HierarchyItem(n))).ToList()
        End If
        If parentType.ToString() = NODETYPE_ARCHIVEFOLDERNODE Then
            Dim today As Boolean = parentId.ToString() = ARCHIVEFOLDER_TODAY
            Return _Data.Records("RecycleBinItem").Select(Function(r) r.Elements().First()).Select(Function(n) Tuple.Create(n, DocumentRecord(CStr(n.Attribute("id"))))).
                Where(Function(d) (DateTime.Parse(CStr(d.Item2.Attribute("deletedDate"))).ToUniversalTime().Date = DateTime.UtcNow.Date) = today).
                Select(Function(d)
                           Dim item As XElement = HierarchyItem(d.Item1)
                           item.SetAttributeValue("deleted", 1)
                           For Each name As String In {"deletedDate", "deletedById", "deletedRefNodeId", "deletedRefNodeType"}
                               item.SetAttributeValue(name, CStr(d.Item2.Attribute(name)))
                           Next
                           Return item
                       End Function).ToList()
        End If
        Return _Data.Records("Shortcut").Where(Function(s) CStr(s.Attribute("tableId")) <> TABLE_FILE AndAlso CInt(s.Attribute("nodeId")) = parentId AndAlso CInt(s.Attribute("nodeType")) = parentType).
            Select(Function(s) Tuple.Create(s, DocumentNode(CStr(s.Attribute("recordId"))))).Where(Function(s) s.Item2 IsNot Nothing).
            Select(Function(s)
                       Dim item As XElement = HierarchyItem(ShortcutNode(s.Item1, s.Item2, NODETYPE_DOCUMENT.ToString()))
                       ' A document's row, marked as the shortcut (isShortCut, which the client's document item reads).
                       item.SetAttributeValue("isShortCut", 1)
                       Return item
                   End Function).ToList()
    End Function

End Class
