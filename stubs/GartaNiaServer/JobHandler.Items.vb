' Stands in for the jobs of the GartaNia application server that fill the client's explorer grid (and reload one of its items): the
' items (organisation units and their folders, files, file folders, documents, form folders and their form data) under a parent of the
' tree, each written as the HierarchyItem element the client's OrganizationItem.FromXml reads, from
' the data file's tree nodes and the records of files and documents.
Partial Public Class JobHandler

    Private Const NO_DATE As String = "2026-01-01 00:00:00Z"

    ''' <summary>
    ''' The explorer item jobs of RunJob's Select.
    ''' </summary>
    Private Function RunItemsJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "GetOrganizationHierachyByParent"
                Dim parentId As Integer = CInt(Argument(p, "parentId"))
                Dim parentType As Integer = CInt(Argument(p, "parentType"))
                ' Under the daily mail root, the daily mail's documents (as the daily mail explorer's level loads them).
                Return ListAnswer(If(DailyMailTreeLevel(p), _Data.Nodes.Where(Function(n) IsChildOf(n, parentId, parentType))).Select(Function(n) HierarchyItem(n)).Where(Function(i) i IsNot Nothing).
                                  Concat(FormDataItems(parentId, parentType)).Concat(ShortcutAndRecycleBinItems(parentId, parentType, caller)))
            Case "GetOrganizationHierachyById"
                ' One item of the grid, reloaded (e.g. a document after its check-in).
                Dim node As XElement = _Data.Nodes.FirstOrDefault(Function(n) CStr(n.Attribute("id")) = Argument(p, "id") AndAlso CStr(n.Attribute("nodeType")) = Argument(p, "type"))
                Return If(node Is Nothing, String.Empty, ObjectAnswer(HierarchyItem(node)))
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' The tree node as an explorer item (element named after its item class), with the dates and
    ''' numbers of its record; Nothing for a kind of node the explorer does not list.
    ''' </summary>
    Private Function HierarchyItem(ByVal node As XElement) As XElement
        Dim nodeType As String = CStr(node.Attribute("nodeType"))
        Dim kind As String
        Dim record As XElement = Nothing
        Select Case nodeType
            Case NODETYPE_OU
                kind = "OrganizationalUnit"
                record = _Data.FindRecord("OrganizationalUnit", "id", CStr(node.Attribute("id")))
            Case NODETYPE_OUFOLDER
                kind = "OrganizationalUnitFolder"
                record = _Data.FindRecord("OUFolder", "id", CStr(node.Attribute("id")))
            Case "3"
                kind = "File"
                record = _Data.FindRecord("File", "id", CStr(node.Attribute("id")))
            Case "4"
                kind = "FileFolder"
            Case NODETYPE_DOCUMENT.ToString()
                kind = "Document"
                record = _Data.FindRecord("Document", "id", CStr(node.Attribute("id")))
            Case NODETYPE_FORMFOLDER.ToString()
                kind = "FormFolder"
                record = _Data.FindRecord("FormFolder", "formFolderId", CStr(node.Attribute("id")))
            Case NODETYPE_FAVOURITEFOLDER
                kind = "FavouriteFolder"
                record = _Data.FindRecord("FavouriteFolder", "favouriteFolderId", CStr(node.Attribute("id")))
            Case Else
                Return Nothing
        End Select
        Dim item As New XElement(kind,
            New XAttribute("id", CStr(node.Attribute("id"))), New XAttribute("type", nodeType), New XAttribute("displayName", CStr(node.Attribute("name"))),
            New XAttribute("parentId", CStr(node.Attribute("parent"))), New XAttribute("parentType", CStr(node.Attribute("parentNodeType"))),
            New XAttribute("created", Value(record, "created", NO_DATE)), New XAttribute("createdById", Value(record, "createdBy", "0")), New XAttribute("createdByName", Value(record, "createdByName", "")),
            New XAttribute("lastEdited", Value(record, "lastEdited", NO_DATE)), New XAttribute("lastEditedById", Value(record, "lastEditedBy", "0")), New XAttribute("lastEditedByName", Value(record, "lastEditedByName", "")),
            New XAttribute("deletedByName", ""))
        Select Case kind
            Case "OrganizationalUnit"
                item.Add(New XAttribute("description", Value(record, "description", "")), New XAttribute("sorting", Value(record, "sorting", "0")))
            Case "OrganizationalUnitFolder"
                item.Add(New XAttribute("ouId", CStr(node.Attribute("OUID"))), New XAttribute("description", ""))
            Case "File"
                item.Add(New XAttribute("fileId", Value(record, "fileId", "0")), New XAttribute("title", Value(record, "title", CStr(node.Attribute("name")))),
                         New XAttribute("number", Value(record, "number", "")), New XAttribute("summary", Value(record, "summary", "")),
                         New XAttribute("fileTypeId", CStr(node.Attribute("fileTypeId"))), New XAttribute("statusId", Value(record, "status", "0")))
            Case "FileFolder"
                item.Add(New XAttribute("fileId", CStr(node.Attribute("FileID"))))
            Case "Document"
                ' The item's extension has its dot, as the client's checks compare it (".pdf", ".xml"); the node keeps it without.
                item.Add(New XAttribute("fileId", CStr(node.Attribute("FileID"))), New XAttribute("extension", "." & If(CStr(node.Attribute("extension")), "").TrimStart("."c)),
                         New XAttribute("documentTypeId", CStr(node.Attribute("documentTypeId"))), New XAttribute("documentUsageType", "0"),
                         New XAttribute("majorVersion", CStr(node.Attribute("majorVersion"))), New XAttribute("minorVersion", CStr(node.Attribute("minorVersion"))),
                         New XAttribute("number", Value(record, "number", "")), New XAttribute("checkedOutToId", CStr(node.Attribute("checkedoutto"))),
                         New XAttribute("fileSize", CStr(node.Attribute("fileSize"))))
                ' Who has it checked out, as the item's checkedOutTo element names the user.
                Dim holder As XElement = _Data.FindUser("userId", If(CStr(node.Attribute("checkedoutto")), "0"))
                If holder IsNot Nothing Then item.Add(New XElement("checkedOutTo", New XAttribute("userId", CStr(holder.Attribute("userId"))), New XAttribute("displayName", CStr(holder.Attribute("userName"))),
                                                                    New XAttribute("account", CStr(holder.Attribute("account"))), New XAttribute("domain", CStr(holder.Attribute("domain")))))
            Case "FormFolder"
                item.Add(New XAttribute("fileId", CStr(node.Attribute("FileID"))), New XAttribute("description", Value(record, "description", "")),
                         New XAttribute("fileStatusId", CStr(node.Attribute("fileStatusId"))), New XAttribute("parentFileIsLocked", CStr(node.Attribute("parentFileIsLocked"))))
            Case "FavouriteFolder"
                item.Add(New XAttribute("tableId", Value(record, "tableId", "0")))
                item.SetAttributeValue("createdById", Value(record, "userId", "0"))
        End Select
        Return item
    End Function

    Private Shared Function Value(ByVal record As XElement, ByVal attributeName As String, ByVal missing As String) As String
        If record Is Nothing OrElse record.Attribute(attributeName) Is Nothing Then Return missing
        Return CStr(record.Attribute(attributeName))
    End Function

End Class
