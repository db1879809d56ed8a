' Stands in for the jobs of the GartaNia application server behind the client's document jobs (the
' main window's files, folders, documents and their versions): a file (case) saved under its
' organisation unit, a file folder saved in a file, documents created, edited, checked out and in
' (their content kept with the data, JobHandler.Import.vb), their versions listed, deleted to the
' recycle bin and restored. Each answers from the data file and writes what it changes back to it.
Partial Public Class JobHandler

    Private Const NODETYPE_FILE As Integer = 3
    Private Const NODETYPE_FILEFOLDER As Integer = 4

    ''' <summary>
    ''' The document jobs of RunJob's Select.
    ''' </summary>
    Private Function RunDocumentJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "Save"
                Return SaveFile(FirstObject(Argument(p, "file")), caller).ToString()
            Case "FileFolder_Save"
                Return SaveFileFolder(FirstObject(Argument(p, "fileFolder")), caller).ToString()
            Case "CreateDocumentFromUploadFileServer"
                ' A document from a file uploaded before (or read by the server), as an import makes it.
                Return CreateImportedDocument(FirstObject(Argument(p, "document")), Argument(p, "uploadFileName"), caller)
            Case "ServerCacheDocumentSave"
                Return SaveDocument(FirstObject(Argument(p, "document")), caller).ToString()
            Case "ShowActive"
                Return ObjectAnswer(ShowActiveVersion(Argument(p, "id"), caller))
            Case "DocumentVersion_LoadActive"
                Return ObjectAnswer(Versions(Argument(p, "documentId")).LastOrDefault(Function(v) CStr(v.Attribute("active")) = "1"))
            Case "DocumentVersion_LoadAll"
                Return ListAnswer(Versions(Argument(p, "documentId")))
            Case "DoCheckOut"
                Return CheckOutDocument(Argument(p, "id"), caller)
            Case "ServerDoCheckIn"
                Return CheckInDocument(p, caller)
            Case "UndoCheckOut"
                ' The caller's own check-out ends; the versions stay as they were.
                SetCheckOut(Argument(p, "id"), "0")
                Return String.Empty
            Case "LoadByIdNumberSeries"
                Return ObjectAnswer(_Data.FindRecord("NumberSeries", "numberSeriesId", Argument(p, "numberSeriesId")))
            Case "FileFolder_LoadById"
                Return ObjectAnswer(_Data.FindRecord("FileFolder", "id", Argument(p, "id")))
            Case "DeleteDocument"
                Return DeleteDocument(Argument(p, "id"), caller).ToString()
            Case "WebServiceRestoreDocument"
                Return RestoreDocument(Argument(p, "documentId")).ToString()
            Case "FileFolder_InUse"
                ' Whether a document in the folder (or its sub folders) is checked out.
                Return InUse(Argument(p, "fileFolderId"), NODETYPE_FILEFOLDER.ToString()).ToString()
            Case "IsFileCheckOut"
                ' The same of a file (File.InUse).
                Return InUse(Argument(p, "fileId"), NODETYPE_FILE.ToString()).ToString()
        End Select
        Return Nothing
    End Function

#Region " Files and folders "

    ''' <summary>
    ''' A file (case): a new one gets the next file id and its tree node under its parent (RefNodeId
    ''' of the node type NodeType); a saved one is replaced and renamed.
    ''' </summary>
    Private Function SaveFile(ByVal file As XElement, ByVal caller As CallContext) As Integer
        Dim title As String = If(CStr(file.Attribute("title")), "").Trim()
        If title.Length = 0 Then Throw New ArgumentException("A file must have a title.", "file")
        Dim id As Integer = CInt(If(CStr(file.Attribute("id")), "0"))
        Stamp(file, caller, id <= 0)
        If id <= 0 Then
            Dim parentId As String = CStr(file.Attribute("RefNodeId"))
            Dim parentType As String = CStr(file.Attribute("NodeType"))
            Dim parent As XElement = FindNode(parentId, parentType)
            If parent Is Nothing Then Throw New ArgumentException(String.Format("The parent {0} (type {1}) of the file does not exist.", parentId, parentType), "file")
            id = NextNodeId(NODETYPE_FILE, "File")
            file.SetAttributeValue("id", id)
            file.SetAttributeValue("guid", Guid.NewGuid().ToString())
            ' The file's organisation unit: its parent's, or the parent itself.
            file.SetAttributeValue("ouId", If(parentType = NODETYPE_OU, parentId, If(CStr(parent.Attribute("OUID")), "0")))
            _Data.AddRecord(file)
            _Data.AddNode(New XElement("File", New XAttribute("id", id), New XAttribute("name", title), New XAttribute("parent", parentId),
                                       New XAttribute("parentNodeType", parentType), New XAttribute("nodeType", NODETYPE_FILE),
                                       New XAttribute("fileTypeId", If(CStr(file.Attribute("typeId")), "0"))))
            Return id
        End If
        ReplaceRecord("File", id, file, NODETYPE_FILE, title)
        Return id
    End Function

    ''' <summary>
    ''' A file folder: a new one gets the next folder id and its tree node under its parent (a file
    ''' or another folder of it); a saved one is replaced and renamed.
    ''' </summary>
    Private Function SaveFileFolder(ByVal folder As XElement, ByVal caller As CallContext) As Integer
        Dim name As String = If(CStr(folder.Attribute("name")), "").Trim()
        If name.Length = 0 Then Throw New ArgumentException("A folder must have a name.", "fileFolder")
        Dim id As Integer = CInt(If(CStr(folder.Attribute("id")), "0"))
        Stamp(folder, caller, id <= 0)
        If id <= 0 Then
            Dim parentId As String = CStr(folder.Attribute("parentId"))
            Dim parentType As String = CStr(folder.Attribute("parentType"))
            Dim parent As XElement = FindNode(parentId, parentType)
            If parent Is Nothing OrElse (parentType <> NODETYPE_FILE.ToString() AndAlso parentType <> NODETYPE_FILEFOLDER.ToString()) Then
                Throw New ArgumentException(String.Format("The parent {0} (type {1}) of the folder is no file or folder.", parentId, parentType), "fileFolder")
            End If
            Dim fileId As String = If(parentType = NODETYPE_FILE.ToString(), parentId, CStr(parent.Attribute("FileID")))
            id = NextNodeId(NODETYPE_FILEFOLDER, "FileFolder")
            folder.SetAttributeValue("id", id)
            folder.SetAttributeValue("fileId", fileId)
            folder.SetAttributeValue("guid", Guid.NewGuid().ToString())
            _Data.AddRecord(folder)
            _Data.AddNode(New XElement("FileFolder", New XAttribute("id", id), New XAttribute("name", name), New XAttribute("parent", parentId),
                                       New XAttribute("parentNodeType", parentType), New XAttribute("nodeType", NODETYPE_FILEFOLDER),
                                       New XAttribute("FileID", fileId), New XAttribute("isImageFolder", If(CStr(folder.Attribute("isImageFolder")), "0"))))
            Return id
        End If
        ReplaceRecord("FileFolder", id, folder, NODETYPE_FILEFOLDER, name)
        Return id
    End Function

    ''' <summary>Puts record in place of the stored one with its id and gives its tree node the name.</summary>
    Private Sub ReplaceRecord(ByVal recordName As String, ByVal id As Integer, ByVal record As XElement, ByVal nodeType As Integer, ByVal name As String)
        Dim existing As XElement = _Data.FindRecord(recordName, "id", id.ToString())
        If existing Is Nothing Then Throw New ArgumentException(String.Format("No {0} has the id {1}.", recordName, id), recordName)
        existing.ReplaceWith(record)
        Dim node As XElement = FindNode(id.ToString(), nodeType.ToString())
        If node IsNot Nothing Then node.SetAttributeValue("name", name)
        _Data.Save()
    End Sub

    ''' <summary>Who changed the record and when (and, for a new one, who made it).</summary>
    Private Sub Stamp(ByVal record As XElement, ByVal caller As CallContext, ByVal isNew As Boolean)
        Dim user As XElement = _Data.FindUser("userId", CallerUserId(caller))
        Dim now As String = DateTime.UtcNow.ToString("u")
        For Each prefix As String In If(isNew, {"lastEdited", "created"}, {"lastEdited"})
            record.SetAttributeValue(prefix, now)
            If user Is Nothing Then Continue For
            record.SetAttributeValue(prefix & "By", user.Attribute("userId").Value)
            record.SetAttributeValue(prefix & "ByName", user.Attribute("account").Value)
            record.SetAttributeValue(prefix & "ByDisplayName", user.Attribute("userName").Value)
        Next
    End Sub

#End Region


#Region " Documents "

    ''' <summary>The document's tree node and record (Nothing where the data holds none).</summary>
    Private Function DocumentNode(ByVal id As String) As XElement
        Return FindNode(id, NODETYPE_DOCUMENT.ToString())
    End Function

    Private Function DocumentRecord(ByVal id As String) As XElement
        Dim record As XElement = _Data.FindRecord("Document", "id", id)
        If record Is Nothing Then Throw New ArgumentException(String.Format("No document has the id {0}.", id), "id")
        Return record
    End Function

    ''' <summary>
    ''' The document's properties as the client saved them: its record replaced (what the client does
    ''' not send, such as its check-out, is kept), its node renamed. A new document (id 0, a
    ''' registration without content) gets the next id, its record and its node under its parent.
    ''' </summary>
    Private Function SaveDocument(ByVal document As XElement, ByVal caller As CallContext) As Integer
        Dim id As String = CStr(document.Attribute("id"))
        If id = "0" Then Return AddDocument(document, caller)
        Dim existing As XElement = DocumentRecord(id)
        For Each kept As XAttribute In existing.Attributes().Where(Function(a) document.Attribute(a.Name) Is Nothing).ToList()
            document.SetAttributeValue(kept.Name, kept.Value)
        Next
        Stamp(document, caller, False)
        existing.ReplaceWith(document)
        Dim node As XElement = DocumentNode(id)
        If node IsNot Nothing Then node.SetAttributeValue("name", If(CStr(document.Attribute("title")), ""))
        _Data.Save()
        Return CInt(id)
    End Function

    Private Function AddDocument(ByVal document As XElement, ByVal caller As CallContext) As Integer
        Dim id As Integer = NextDocumentId()
        document.SetAttributeValue("id", id)
        document.SetAttributeValue("guid", Guid.NewGuid().ToString())
        Stamp(document, caller, True)
        _Data.AddRecord(document)
        _Data.AddNode(New XElement("Document", New XAttribute("id", id), New XAttribute("name", If(CStr(document.Attribute("title")), "")),
                                   New XAttribute("parent", CStr(document.Attribute("parentId"))), New XAttribute("parentNodeType", CStr(document.Attribute("parentType"))),
                                   New XAttribute("nodeType", NODETYPE_DOCUMENT), New XAttribute("checkedoutto", 0), New XAttribute("extension", If(CStr(document.Attribute("extension")), "").TrimStart("."c)),
                                   New XAttribute("isshortcut", 0), New XAttribute("published", 0), New XAttribute("documentTypeId", If(CStr(document.Attribute("DocumentTypeId")), "0")),
                                   New XAttribute("FileID", If(CStr(document.Attribute("fileId")), "0")), New XAttribute("fileSize", 0),
                                   New XAttribute("isOffline", 0), New XAttribute("offlineState", 0), New XAttribute("majorVersion", 0), New XAttribute("minorVersion", 0)))
        Return id
    End Function

    ''' <summary>The next document id: past those of the tree and of the recycle bin's documents.</summary>
    Private Function NextDocumentId() As Integer
        Return _Data.Nodes.Concat(_Data.Records("RecycleBinItem").Elements()).Where(Function(n) CStr(n.Attribute("nodeType")) = NODETYPE_DOCUMENT.ToString()).
            Select(Function(n) CInt(n.Attribute("id"))).DefaultIfEmpty(0).Max() + 1
    End Function

    ''' <summary>
    ''' The document whose active version the client then fetches. A Windows (single sign-on) caller
    ''' fetches none: the server copies the active version's content into the user's read-only folder
    ''' (GartaNia\Read Only of the home directory) and names the copy as the document's checkOutPath.
    ''' </summary>
    Private Function ShowActiveVersion(ByVal id As String, ByVal caller As CallContext) As XElement
        Dim record As XElement = DocumentRecord(id)
        ' The stand-in knows no Windows sign-in: a caller without an account is this machine's user.
        Dim user As XElement = _Data.FindUser("account", If(caller.UserName = "", Environment.UserName, caller.UserName))
        Dim home As String = If(user Is Nothing, "", If(CStr(user.Attribute("homeDirectory")), ""))
        Dim active As XElement = Versions(id).LastOrDefault(Function(v) CStr(v.Attribute("active")) = "1")
        If caller.WithAuthentication OrElse home = "" OrElse active Is Nothing OrElse String.IsNullOrEmpty(CStr(active.Attribute("contentPath"))) Then Return record
        Dim content As XElement = ReadPackage(New XElement("DocumentContent", New XAttribute("documentId", id), New XAttribute("versionId", active.Attribute("id").Value)))
        Dim copy As String = IO.Path.Combine(home, "GartaNia", "Read Only", CStr(record.Attribute("title")) & CStr(record.Attribute("extension")))
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(copy))
        IO.File.WriteAllBytes(copy, Convert.FromBase64String(CStr(content.Attribute("content"))))
        Dim answer As New XElement(record)
        answer.SetAttributeValue("checkOutPath", copy)
        Return answer
    End Function

    ''' <summary>The versions of the document, the oldest first.</summary>
    Private Function Versions(ByVal documentId As String) As List(Of XElement)
        Return _Data.Records("DocumentVersion").Where(Function(v) CStr(v.Attribute("documentId")) = documentId).
            OrderBy(Function(v) CInt(If(CStr(v.Attribute("majorVersion")), "0"))).ThenBy(Function(v) CInt(If(CStr(v.Attribute("minorVersion")), "0"))).ToList()
    End Function

    ''' <summary>
    ''' Checks the document out to the caller; one another user has checked out stays theirs
    ''' (the server's refusal).
    ''' </summary>
    Private Function CheckOutDocument(ByVal id As String, ByVal caller As CallContext) As String
        Dim record As XElement = DocumentRecord(id)
        Dim userId As String = CallerUserId(caller)
        Dim holder As String = If(CStr(record.Attribute("checkOutToId")), "0")
        If holder <> "0" AndAlso holder <> userId Then
            Return ExceptionAnswer("DocumentCheckedOutException", String.Format("The document {0} is checked out by another user.", id), String.Empty)
        End If
        SetCheckOut(id, userId)
        Return ObjectAnswer(record)
    End Function

    ''' <summary>Who has the document checked out ("0": nobody), on its record and its node.</summary>
    Private Sub SetCheckOut(ByVal id As String, ByVal userId As String)
        Dim record As XElement = DocumentRecord(id)
        record.SetAttributeValue("checkOutToId", If(userId = "0", Nothing, userId))
        record.SetAttributeValue("checkOutDate", If(userId = "0", Nothing, DateTime.UtcNow.ToString("u")))
        Dim node As XElement = DocumentNode(id)
        If node IsNot Nothing Then node.SetAttributeValue("checkedoutto", userId)
        _Data.Save()
    End Sub

    ''' <summary>
    ''' The check-in of the caller's check-out: the uploaded content becomes a new version (a minor
    ''' one as a draft, the active draft too, or the next major one), the active one, with the comment
    ''' as its description; then the check-out ends unless it is to be kept. The answer is
    ''' "versionId|messages".
    ''' </summary>
    Private Function CheckInDocument(ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Dim id As String = Argument(p, "id")
        Dim record As XElement = DocumentRecord(id)
        Dim userId As String = CallerUserId(caller)
        If If(CStr(record.Attribute("checkOutToId")), "0") <> userId Then
            Return ExceptionAnswer("DocumentNotCheckedOutException", String.Format("The document {0} is not checked out by the user.", id), String.Empty)
        End If
        Dim contentPath As String = If(p.ContainsKey("contentPath"), p("contentPath"), String.Empty)
        Dim content As XElement = _Data.FindRecord("DocumentContent", "path", contentPath)
        If content Is Nothing Then Throw New ArgumentException("The new version's content was not uploaded.", "contentPath")
        Dim all As List(Of XElement) = Versions(id)
        Dim latest As XElement = all.LastOrDefault()
        Dim major As Integer = If(latest Is Nothing, 0, CInt(latest.Attribute("majorVersion")))
        Dim minor As Integer = If(latest Is Nothing, 0, CInt(latest.Attribute("minorVersion")))
        If Argument(p, "actionType") = "1" Then
            major += 1
            minor = 0
        Else
            minor += 1
        End If
        For Each version As XElement In all
            version.SetAttributeValue("active", 0)
            version.SetAttributeValue("activeDraft", 0)
        Next
        Dim versionId As Integer = _Data.Records("DocumentVersion").Select(Function(v) CInt(v.Attribute("id"))).DefaultIfEmpty(0).Max() + 1
        Dim user As XElement = _Data.FindUser("userId", userId)
        Dim newVersion As New XElement("DocumentVersion", New XAttribute("id", versionId), New XAttribute("documentStoreId", If(CStr(record.Attribute("documentStoreId")), "1")),
                                       New XAttribute("created", DateTime.UtcNow.ToString("u")), New XAttribute("createdBy", userId),
                                       New XAttribute("createdByName", If(user Is Nothing, "", user.Attribute("account").Value)),
                                       New XAttribute("documentId", id), New XAttribute("majorVersion", major), New XAttribute("minorVersion", minor),
                                       New XAttribute("active", 1), New XAttribute("activeDraft", If(Argument(p, "actionType") = "1", 0, 1)), New XAttribute("description", Argument(p, "comment")),
                                       New XAttribute("fileSize", content.Attribute("size").Value), New XAttribute("contentPath", contentPath))
        _Data.AddRecord(newVersion)
        Dim node As XElement = DocumentNode(id)
        If node IsNot Nothing Then
            node.SetAttributeValue("majorVersion", major)
            node.SetAttributeValue("minorVersion", minor)
            node.SetAttributeValue("fileSize", content.Attribute("size").Value)
        End If
        Stamp(record, caller, False)
        If Argument(p, "keepDocumentCheckedOut") <> "1" AndAlso Argument(p, "keepDocumentCheckedOut").ToLowerInvariant() <> "true" Then SetCheckOut(id, "0") Else _Data.Save()
        Return versionId.ToString() & "|"
    End Function

    ''' <summary>
    ''' The document to the recycle bin: its record marked deleted (when, by whom, from where) and
    ''' its node taken out of the tree into a RecycleBinItem record, from which a restore puts it back.
    ''' </summary>
    Private Function DeleteDocument(ByVal id As String, ByVal caller As CallContext) As Boolean
        Dim record As XElement = DocumentRecord(id)
        Dim node As XElement = DocumentNode(id)
        If node Is Nothing Then Return False
        record.SetAttributeValue("deleted", 1)
        record.SetAttributeValue("deletedDate", DateTime.UtcNow.ToString("u"))
        record.SetAttributeValue("deletedById", CallerUserId(caller))
        record.SetAttributeValue("deletedRefNodeId", CStr(node.Attribute("parent")))
        record.SetAttributeValue("deletedRefNodeType", CStr(node.Attribute("parentNodeType")))
        node.Remove()
        _Data.AddRecord(New XElement("RecycleBinItem", node))
        Return True
    End Function

    ''' <summary>The deleted document back in the tree where it was deleted from; False when it is not in the recycle bin.</summary>
    Private Function RestoreDocument(ByVal id As String) As Boolean
        Dim item As XElement = _Data.Records("RecycleBinItem").FirstOrDefault(Function(r) CStr(r.Elements().First().Attribute("id")) = id)
        If item Is Nothing Then Return False
        Dim node As XElement = item.Elements().First()
        item.Remove()
        Dim record As XElement = DocumentRecord(id)
        record.SetAttributeValue("deleted", 0)
        record.SetAttributeValue("deletedDate", "0001-01-01 00:00:00Z")
        _Data.AddNode(New XElement(node))
        Return True
    End Function

#End Region

#Region " Tree "

    ''' <summary>Whether a document under the node id/nodeType (at any depth) is checked out.</summary>
    Private Function InUse(ByVal id As String, ByVal nodeType As String) As Boolean
        For Each child As XElement In _Data.Nodes.Where(Function(n) CStr(n.Attribute("parent")) = id AndAlso CStr(n.Attribute("parentNodeType")) = nodeType).ToList()
            If CStr(child.Attribute("nodeType")) = NODETYPE_DOCUMENT.ToString() AndAlso If(CStr(child.Attribute("checkedoutto")), "0") <> "0" Then Return True
            If InUse(CStr(child.Attribute("id")), CStr(child.Attribute("nodeType"))) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The record a permission record (tableId, recordId) inherits from: its parent node's (a
    ''' document, folder, file or unit of the tree); Nothing at the top or for other tables.
    ''' </summary>
    Private Function PermissionParent(ByVal tableId As String, ByVal recordId As String) As Tuple(Of String, String)
        Dim nodeTypes As New Dictionary(Of String, String) From {{"10", "5"}, {"3", "4"}, {"5", "3"}, {"6", "1"}, {"11", "2"}, {"18", "52"}}
        If Not nodeTypes.ContainsKey(tableId) Then Return Nothing
        Dim node As XElement = FindNode(recordId, nodeTypes(tableId))
        If node Is Nothing Then Return Nothing
        Dim parentTable As String = nodeTypes.FirstOrDefault(Function(kv) kv.Value = CStr(node.Attribute("parentNodeType"))).Key
        If parentTable Is Nothing Then Return Nothing
        Return Tuple.Create(parentTable, CStr(node.Attribute("parent")))
    End Function

    Private Function FindNode(ByVal id As String, ByVal nodeType As String) As XElement
        Return _Data.Nodes.FirstOrDefault(Function(n) CStr(n.Attribute("id")) = id AndAlso CStr(n.Attribute("nodeType")) = nodeType)
    End Function

    ''' <summary>The next id of a node of nodeType (and of the records of that element name).</summary>
    Private Function NextNodeId(ByVal nodeType As Integer, ByVal recordName As String) As Integer
        Return _Data.Nodes.Where(Function(n) CStr(n.Attribute("nodeType")) = nodeType.ToString()).Select(Function(n) CInt(n.Attribute("id"))).
            Concat(_Data.Records(recordName).Select(Function(r) CInt(If(CStr(r.Attribute("id")), "0")))).DefaultIfEmpty(0).Max() + 1
    End Function

#End Region

End Class
