' Stands in for the jobs of the GartaNia application server behind the client's moves, copies and
' the rest of its organisation jobs: documents, files, file folders and OU folders moved to another
' node of the tree (by the move command, cut and paste, or drag and drop), a document copied, OU
' folders saved and deleted, an organisational unit deleted, and a document made from a template
' (the template's content copied into the new document's first version). Each answers from the data
' file and writes what it changes back to it.
Partial Public Class JobHandler

    Private Const NODETYPE_OU As String = "1"

    ''' <summary>
    ''' The move, copy and template jobs of RunJob's Select.
    ''' </summary>
    Private Function RunMoveJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "WebServiceDocumentMove"
                MoveDocument(Argument(p, "movedocumentid"), Argument(p, "movetoid"), Argument(p, "movetonodetype"))
            Case "ExecuteMoveFile"
                Dim file As XElement = MoveTreeNode(Argument(p, "movefileid"), NODETYPE_FILE.ToString(), Argument(p, "movetoid"), Argument(p, "movetonodetype"))
                Dim record As XElement = _Data.FindRecord("File", "id", Argument(p, "movefileid"))
                record.SetAttributeValue("RefNodeId", Argument(p, "movetoid"))
                record.SetAttributeValue("NodeType", Argument(p, "movetonodetype"))
                record.SetAttributeValue("ouId", OUOf(file))
            Case "FileFolder_Move"
                Dim folder As XElement = MoveTreeNode(Argument(p, "fileFolderId"), NODETYPE_FILEFOLDER.ToString(), Argument(p, "moveToId"), Argument(p, "moveToNodeType"))
                SetFileOfSubtree(folder, FileOf(Argument(p, "moveToId"), Argument(p, "moveToNodeType")))
            Case "MoveOUFolder"
                Dim folder As XElement = MoveTreeNode(Argument(p, "ouFolderId"), NODETYPE_OUFOLDER, Argument(p, "moveToId"), Argument(p, "moveToNodeType"))
                folder.SetAttributeValue("OUID", OUOf(folder))
                Dim record As XElement = _Data.FindRecord("OUFolder", "id", Argument(p, "ouFolderId"))
                record.SetAttributeValue("ouId", OUOf(folder))
                record.SetAttributeValue("parentId", If(Argument(p, "moveToNodeType") = NODETYPE_OU, "0", Argument(p, "moveToId")))
                record.SetAttributeValue("parentType", If(Argument(p, "moveToNodeType") = NODETYPE_OU, "0", Argument(p, "moveToNodeType")))
            Case "WebServiceCopy"
                Return CopyDocument(p, caller)
            Case "SaveOUFolder"
                Return SaveOUFolder(FirstObject(Argument(p, "ouFolder")), caller).ToString()
            Case "OrganizationalUnitFolder_InUse"
                ' Whether a document in the OU folder (at any depth) is checked out.
                Return InUse(Argument(p, "organizationalUnitFolderId"), NODETYPE_OUFOLDER).ToString()
            Case "DeleteOUFolder"
                DeleteEmptyNode("OUFolder", Argument(p, "ouFolderId"), NODETYPE_OUFOLDER)
            Case "OrganizationalUnitDelete"
                DeleteEmptyNode("OrganizationalUnit", Argument(p, "organizationalUnitId"), NODETYPE_OU)
            Case "LoadAllRelatedTemplates"
                ' The templates: the documents of the template folders.
                Dim folders As List(Of String) = _Data.Nodes.Where(Function(n) CStr(n.Attribute("nodeType")) = NODETYPE_TEMPLATEFOLDER.ToString()).Select(Function(n) CStr(n.Attribute("id"))).ToList()
                Return ListAnswer(_Data.Records("Document").Where(Function(d) CStr(d.Attribute("parentType")) = NODETYPE_TEMPLATEFOLDER.ToString() AndAlso folders.Contains(CStr(d.Attribute("parentId"))) AndAlso CStr(d.Attribute("deleted")) <> "1"))
            Case "CreateDocumentFromTemplateServer"
                Return CreateFromTemplate(FirstObject(Argument(p, "document")), caller)
            Case Else
                Return Nothing
        End Select
        _Data.Save()
        Return String.Empty
    End Function

    ''' <summary>
    ''' Puts the tree node id/nodeType under the node toId/toType, which must exist and not lie
    ''' under the moved node; the moved node.
    ''' </summary>
    Private Function MoveTreeNode(ByVal id As String, ByVal nodeType As String, ByVal toId As String, ByVal toType As String) As XElement
        Dim node As XElement = FindNode(id, nodeType)
        If node Is Nothing Then Throw New ArgumentException(String.Format("No node {0} of the type {1}.", id, nodeType), "id")
        Dim target As XElement = FindNode(toId, toType)
        If target Is Nothing Then Throw New ArgumentException(String.Format("The destination {0} (type {1}) does not exist.", toId, toType), "moveToId")
        Dim ancestor As XElement = target
        While ancestor IsNot Nothing
            If ancestor Is node Then Throw New ArgumentException("A node cannot be moved under itself.", "moveToId")
            ancestor = FindNode(CStr(ancestor.Attribute("parent")), CStr(ancestor.Attribute("parentNodeType")))
        End While
        node.SetAttributeValue("parent", toId)
        node.SetAttributeValue("parentNodeType", toType)
        Return node
    End Function

    ''' <summary>The document into the file or folder toId/toType: its node, its parent and its file.</summary>
    Private Sub MoveDocument(ByVal id As String, ByVal toId As String, ByVal toType As String)
        If toType <> NODETYPE_FILE.ToString() AndAlso toType <> NODETYPE_FILEFOLDER.ToString() Then
            Throw New ArgumentException(String.Format("A document cannot lie under a node of the type {0}.", toType), "movetonodetype")
        End If
        Dim node As XElement = MoveTreeNode(id, NODETYPE_DOCUMENT.ToString(), toId, toType)
        Dim fileId As String = FileOf(toId, toType)
        node.SetAttributeValue("FileID", fileId)
        Dim record As XElement = DocumentRecord(id)
        record.SetAttributeValue("parentId", toId)
        record.SetAttributeValue("parentType", toType)
        record.SetAttributeValue("fileId", fileId)
    End Sub

    ''' <summary>The file a document or folder under the node id/nodeType lies in (the file itself, or a folder's).</summary>
    Private Function FileOf(ByVal id As String, ByVal nodeType As String) As String
        If nodeType = NODETYPE_FILE.ToString() Then Return id
        Dim folder As XElement = FindNode(id, NODETYPE_FILEFOLDER.ToString())
        If folder Is Nothing Then Throw New ArgumentException(String.Format("The destination {0} (type {1}) is no file or file folder.", id, nodeType), "moveToId")
        Return CStr(folder.Attribute("FileID"))
    End Function

    ''' <summary>The folder, its sub folders and their documents now lie in the file fileId.</summary>
    Private Sub SetFileOfSubtree(ByVal folder As XElement, ByVal fileId As String)
        folder.SetAttributeValue("FileID", fileId)
        Dim record As XElement = _Data.FindRecord("FileFolder", "id", CStr(folder.Attribute("id")))
        If record IsNot Nothing Then record.SetAttributeValue("fileId", fileId)
        For Each child As XElement In _Data.Nodes.Where(Function(n) CStr(n.Attribute("parent")) = CStr(folder.Attribute("id")) AndAlso CStr(n.Attribute("parentNodeType")) = NODETYPE_FILEFOLDER.ToString()).ToList()
            If CStr(child.Attribute("nodeType")) = NODETYPE_FILEFOLDER.ToString() Then
                SetFileOfSubtree(child, fileId)
            Else
                child.SetAttributeValue("FileID", fileId)
                Dim document As XElement = _Data.FindRecord("Document", "id", CStr(child.Attribute("id")))
                If document IsNot Nothing Then document.SetAttributeValue("fileId", fileId)
            End If
        Next
    End Sub

    ''' <summary>The organisational unit the node lies in (its nearest OU up the tree).</summary>
    Private Function OUOf(ByVal node As XElement) As String
        Dim parent As XElement = FindNode(CStr(node.Attribute("parent")), CStr(node.Attribute("parentNodeType")))
        While parent IsNot Nothing AndAlso CStr(parent.Attribute("nodeType")) <> NODETYPE_OU
            parent = FindNode(CStr(parent.Attribute("parent")), CStr(parent.Attribute("parentNodeType")))
        End While
        Return If(parent Is Nothing, "0", CStr(parent.Attribute("id")))
    End Function

    ''' <summary>
    ''' A copy of the document under the node destinationId/destinationNodeType (with the new name
    ''' when one is given): its record, its node and its active version, whose content is copied
    ''' too. The answer is the copy's id. No document is converted here.
    ''' </summary>
    Private Function CopyDocument(ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        If Argument(p, "convertToPdf").ToLowerInvariant() = "true" Then
            Return ExceptionAnswer("NotSupportedException", "The stand-in converts no document to PDF.", String.Empty)
        End If
        Dim source As XElement = DocumentRecord(Argument(p, "documentId"))
        Dim copy As New XElement(source)
        Dim title As String = If(String.IsNullOrEmpty(Argument(p, "newName")), CStr(source.Attribute("title")), Argument(p, "newName"))
        copy.SetAttributeValue("title", title)
        copy.SetAttributeValue("parentId", Argument(p, "destinationId"))
        copy.SetAttributeValue("parentType", Argument(p, "destinationNodeType"))
        copy.SetAttributeValue("fileId", FileOf(Argument(p, "destinationId"), Argument(p, "destinationNodeType")))
        copy.SetAttributeValue("checkOutToId", Nothing)
        copy.SetAttributeValue("checkOutDate", Nothing)
        Dim version As XElement = Versions(CStr(source.Attribute("id"))).LastOrDefault(Function(v) CStr(v.Attribute("active")) = "1")
        Dim content As XElement = If(version Is Nothing, Nothing, _Data.FindRecord("DocumentContent", "path", CStr(version.Attribute("contentPath"))))
        Return CStr(CopyWithContent(copy, content, caller).Attribute("id"))
    End Function

    ''' <summary>
    ''' The document (a new one) stored under its parent with a first version 1.0 holding a copy of
    ''' the content (empty where there is none); the stored document.
    ''' </summary>
    Private Function CopyWithContent(ByVal document As XElement, ByVal content As XElement, ByVal caller As CallContext) As XElement
        Dim extension As String = If(CStr(document.Attribute("extension")), "")
        Dim copied As XElement = NewContent(If(extension.StartsWith("."), extension, "." & extension))
        SetContentBytes(copied, If(content Is Nothing, New Byte() {}, Convert.FromBase64String(CStr(content.Attribute("content")))))
        document.SetAttributeValue("contentPath", copied.Attribute("path").Value)
        Dim answer As XElement = FirstObject(CreateImportedDocument(document, String.Empty, caller))
        If answer.Name.LocalName = "exception" Then Throw New ArgumentException(CStr(answer.Element("ExceptionObject").Attribute("message")), "document")
        Return answer
    End Function

    ''' <summary>
    ''' A document of the file or folder made from its template (templateId): the client's document
    ''' with a copy of the template's active content as its first version; the answer is the stored
    ''' document with the path of its content (the client fetches it from there).
    ''' </summary>
    Private Function CreateFromTemplate(ByVal document As XElement, ByVal caller As CallContext) As String
        Dim templateId As String = If(CStr(document.Attribute("templateId")), "0")
        Dim template As XElement = _Data.Records("Document").FirstOrDefault(Function(d) CStr(d.Attribute("id")) = templateId AndAlso CStr(d.Attribute("parentType")) = NODETYPE_TEMPLATEFOLDER.ToString())
        If template Is Nothing Then Return ExceptionAnswer("TemplateNotFoundException", String.Format("No template has the id {0}.", templateId), String.Empty)
        Dim version As XElement = Versions(templateId).LastOrDefault(Function(v) CStr(v.Attribute("active")) = "1")
        Dim content As XElement = If(version Is Nothing, Nothing, _Data.FindRecord("DocumentContent", "path", CStr(version.Attribute("contentPath"))))
        If String.IsNullOrEmpty(CStr(document.Attribute("extension"))) Then document.SetAttributeValue("extension", CStr(template.Attribute("extension")))
        Return ObjectAnswer(CopyWithContent(document, content, caller))
    End Function

    ''' <summary>
    ''' An OU folder: a new one gets the next id and its tree node in its unit (ouId) or under its
    ''' parent folder (parentId, parentType 2); a saved one is replaced and its node renamed.
    ''' </summary>
    Private Function SaveOUFolder(ByVal folder As XElement, ByVal caller As CallContext) As Integer
        Dim name As String = If(CStr(folder.Attribute("name")), "").Trim()
        If name.Length = 0 Then Throw New ArgumentException("An OU folder must have a name.", "ouFolder")
        Dim isNew As Boolean = CInt(If(CStr(folder.Attribute("id")), "0")) <= 0
        Dim parentId As String = If(CStr(folder.Attribute("parentType")) = NODETYPE_OUFOLDER, CStr(folder.Attribute("parentId")), CStr(folder.Attribute("ouId")))
        Dim parentType As String = If(CStr(folder.Attribute("parentType")) = NODETYPE_OUFOLDER, NODETYPE_OUFOLDER, NODETYPE_OU)
        If isNew AndAlso FindNode(parentId, parentType) Is Nothing Then
            Throw New ArgumentException(String.Format("The parent {0} (type {1}) of the OU folder does not exist.", parentId, parentType), "ouFolder")
        End If
        Stamp(folder, caller, isNew)
        If isNew Then folder.SetAttributeValue("guid", Guid.NewGuid().ToString())
        Dim id As Integer = StoreRecord(folder, "id")
        If isNew Then
            _Data.AddNode(New XElement("OUFolder", New XAttribute("id", id), New XAttribute("name", name), New XAttribute("parent", parentId),
                                       New XAttribute("parentNodeType", parentType), New XAttribute("nodeType", NODETYPE_OUFOLDER), New XAttribute("OUID", CStr(folder.Attribute("ouId")))))
        Else
            FindNode(id.ToString(), NODETYPE_OUFOLDER).SetAttributeValue("name", name)
            _Data.Save()
        End If
        Return id
    End Function

    ''' <summary>The record and its tree node, when nothing lies under it (else the server's refusal).</summary>
    Private Sub DeleteEmptyNode(ByVal recordName As String, ByVal id As String, ByVal nodeType As String)
        If _Data.Nodes.Any(Function(n) CStr(n.Attribute("parent")) = id AndAlso CStr(n.Attribute("parentNodeType")) = nodeType) Then
            Throw New InvalidOperationException(String.Format("The {0} {1} is not empty.", recordName, id))
        End If
        Dim node As XElement = FindNode(id, nodeType)
        If node IsNot Nothing Then node.Remove()
        Dim record As XElement = _Data.FindRecord(recordName, "id", id)
        If record IsNot Nothing Then record.Remove()
    End Sub

End Class
