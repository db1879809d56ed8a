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
                Return SaveFile(FirstObject(P_(p, "file")), caller).ToString()
            Case "FileFolder_Save"
                Return SaveFileFolder(FirstObject(P_(p, "fileFolder")), caller).ToString()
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
            file.SetAttributeValue("ouId", If(parentType = "1", parentId, If(CStr(parent.Attribute("OUID")), "0")))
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

#Region " Tree "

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
