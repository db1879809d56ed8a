' Stands in for the jobs of the GartaNia application server that the e-mail import runs (the
' import wizard of the client and the Outlook add-in), and for the tables and document store of its
' database behind them: the content uploaded in packages (DocumentContent records: path,
' extension, size, mD5 and the bytes in base64), the documents created from it (Document records,
' a Document node in the tree, or in the daily mail, and a first DocumentVersion that points at the content), the paths
' of tree nodes, where a sender's mail was filed (DestinationLog records), the responsible form
' field, and what the wizard reads when it opens (the user's preferences, document directions and
' types, Outlook exclusions). What the client uploads and creates is what it loads.
Imports System.Security.Cryptography

Partial Public Class JobHandler

    ''' <summary>
    ''' The import jobs of RunJob's Select.
    ''' </summary>
    Private Function RunImportJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "UploadDocumentContentPackageContent"
                Return ObjectAnswer(UploadPackage(FirstObject(Argument(p, "documentContent"))))
            Case "GetDocumentContentPackageContent"
                Return ObjectAnswer(ReadPackage(FirstObject(Argument(p, "documentContent"))))
            Case "DocumentImportCreateFromEmailAttachment"
                Return CreateImportedDocument(FirstObject(Argument(p, "document")), Argument(p, "uploadFileName"), caller)
            Case "GetPathPathElement"
                Return ListAnswer(PathTo(Argument(p, "recordId"), Argument(p, "nodeType")))
            Case "SaveEmailDestinationLog"
                SaveDestinationLog(FirstObject(Argument(p, "destinationLog")))
                Return String.Empty
            Case "MetaForm_Field_Model_LoadResponsibleField"
                Return ObjectAnswer(_Data.Records("Field").FirstOrDefault(Function(f) CStr(f.Attribute("name")) = "Responsible"))

            ' ---- what the e-mail import wizard reads when it opens ----
            Case "LoadPreferencesByUserIdNew"
                Return ListAnswer(_Data.Records("UserPreferences").Where(Function(r) CStr(r.Attribute("userId")) = Argument(p, "userId") AndAlso CStr(r.Attribute("type")) = Argument(p, "type")))
            Case "GetDocumentDirectionList"
                Return ListAnswer(_Data.Records("DocumentDirection"))
            Case "DocumentType_LoadAll"
                Return ListAnswer(_Data.Records("DocumentType"))
            Case "GetAllOutlookExclusion"
                Return ListAnswer(_Data.Records("OutlookExclusion"))
        End Select
        Return Nothing
    End Function

#Region " Content "

    ''' <summary>
    ''' One package of an upload: a package without a path starts a new content; each package must
    ''' start where the stored bytes end. The answer carries the path, the next start index and the
    ''' MD5 of all bytes stored so far (the client compares it with its file's at the end).
    ''' </summary>
    Private Function UploadPackage(ByVal package As XElement) As XElement
        Dim path As String = CStr(package.Attribute("path"))
        Dim content As XElement = If(String.IsNullOrEmpty(path), Nothing, _Data.FindRecord("DocumentContent", "path", path))
        If content Is Nothing Then content = NewContent(If(CStr(package.Attribute("extension")), ""))
        path = CStr(content.Attribute("path"))
        Dim stored As Byte() = Convert.FromBase64String(CStr(content.Attribute("content")))
        Dim startIndex As Long = CLng(If(CStr(package.Attribute("startIndex")), "0"))
        If startIndex <> stored.Length Then Throw New ArgumentException(String.Format("The package starts at {0}, the content {1} holds {2} bytes.", startIndex, path, stored.Length), "documentContent")
        Dim all As Byte() = stored.Concat(Convert.FromBase64String(If(CStr(package.Attribute("content")), ""))).ToArray()
        SetContentBytes(content, all)
        Return New XElement("DocumentContent", New XAttribute("documentId", 0), New XAttribute("versionId", 0),
                            New XAttribute("path", path), New XAttribute("startIndex", all.Length), New XAttribute("mD5", ContentMd5(all)))
    End Function

    ''' <summary>
    ''' A new, empty content under a new path.
    ''' </summary>
    Private Function NewContent(ByVal extension As String) As XElement
        Dim content As New XElement("DocumentContent", New XAttribute("path", Guid.NewGuid().ToString("N") & extension),
                                    New XAttribute("extension", extension), New XAttribute("content", ""))
        _Data.AddRecord(content)
        Return content
    End Function

    Private Sub SetContentBytes(ByVal content As XElement, ByVal bytes As Byte())
        content.SetAttributeValue("content", Convert.ToBase64String(bytes))
        content.SetAttributeValue("size", bytes.Length)
        content.SetAttributeValue("mD5", ContentMd5(bytes))
        _Data.Save()
    End Sub

    ''' <summary>
    ''' A download, by the content's path or by the document (and version; 0 is the active one):
    ''' the bytes from the start index to the end in one last package (eOF), with the MD5 of the
    ''' whole content.
    ''' </summary>
    Private Function ReadPackage(ByVal package As XElement) As XElement
        Dim path As String = CStr(package.Attribute("path"))
        If String.IsNullOrEmpty(path) Then
            Dim versions = _Data.Records("DocumentVersion").Where(Function(v) CStr(v.Attribute("documentId")) = CStr(package.Attribute("documentId")))
            Dim version As XElement = If(CStr(package.Attribute("versionId")) = "0",
                                         versions.FirstOrDefault(Function(v) CStr(v.Attribute("active")) = "1"),
                                         versions.FirstOrDefault(Function(v) CStr(v.Attribute("id")) = CStr(package.Attribute("versionId"))))
            If version Is Nothing Then Throw New ArgumentException("The document has no such version.", "documentContent")
            path = CStr(version.Attribute("contentPath"))
        End If
        Dim content As XElement = _Data.FindRecord("DocumentContent", "path", path)
        If content Is Nothing Then Throw New ArgumentException(String.Format("No content is stored under {0}.", path), "documentContent")
        Dim all As Byte() = Convert.FromBase64String(CStr(content.Attribute("content")))
        Dim startIndex As Integer = CInt(If(CStr(package.Attribute("startIndex")), "0"))
        Dim length As Integer = all.Length - startIndex
        Dim result As New XElement("DocumentContent", New XAttribute("documentId", If(CStr(package.Attribute("documentId")), "0")),
                                   New XAttribute("versionId", If(CStr(package.Attribute("versionId")), "0")), New XAttribute("path", path),
                                   New XAttribute("extension", CStr(content.Attribute("extension"))), New XAttribute("startIndex", startIndex + length),
                                   New XAttribute("size", all.Length), New XAttribute("content", Convert.ToBase64String(all, startIndex, length)),
                                   New XAttribute("mD5", ContentMd5(all)), New XAttribute("eOF", "1"))
        Return result
    End Function

    Private Shared Function ContentMd5(ByVal bytes As Byte()) As String
        Using hash As MD5 = MD5.Create()
            Return BitConverter.ToString(hash.ComputeHash(bytes)).Replace("-", "").ToLowerInvariant()
        End Using
    End Function

#End Region

#Region " Paths and destinations "

    ''' <summary>
    ''' The path of a tree node: its PathElement and those of its parents, the top level first.
    ''' </summary>
    Private Function PathTo(ByVal id As String, ByVal nodeType As String) As IEnumerable(Of XElement)
        Dim result As New List(Of XElement)
        Dim node As XElement = _Data.Nodes.FirstOrDefault(Function(n) CStr(n.Attribute("id")) = id AndAlso CStr(n.Attribute("nodeType")) = nodeType)
        While node IsNot Nothing AndAlso result.Count < 100
            Dim parentId As String = If(CStr(node.Attribute("parent")), "0")
            Dim parentType As String = If(CStr(node.Attribute("parentNodeType")), "0")
            result.Insert(0, New XElement("PathElement", New XAttribute("id", node.Attribute("id").Value), New XAttribute("parentId", parentId),
                                          New XAttribute("name", If(CStr(node.Attribute("name")), "")), New XAttribute("type", node.Attribute("nodeType").Value),
                                          New XAttribute("parentType", parentType)))
            node = _Data.Nodes.FirstOrDefault(Function(n) CStr(n.Attribute("id")) = parentId AndAlso CStr(n.Attribute("nodeType")) = parentType)
        End While
        Return result
    End Function

    ''' <summary>
    ''' Where a sender's mail was filed: one entry per user, address and target (the last one
    ''' saved replaces the one before).
    ''' </summary>
    Private Sub SaveDestinationLog(ByVal log As XElement)
        Dim key = Function(r As XElement) String.Join("|", {"userId", "emailAddress", "tableId", "recordId"}.Select(Function(a) CStr(r.Attribute(a))))
        For Each existing As XElement In _Data.Records(log.Name.LocalName).Where(Function(r) key(r) = key(log)).ToList()
            existing.Remove()
        Next
        _Data.AddRecord(log)
    End Sub

#End Region

#Region " Documents "

    ''' <summary>
    ''' A document from an uploaded file (a mail or one of its attachments): it goes under its
    ''' parent (a file, folder or document of the tree, which must exist), gets the next document
    ''' id, the creation stamp, the size of its content (uploaded, or read from the named file)
    ''' and a first version 1.0 that holds the content. The answer is the stored document.
    ''' </summary>
    Private Function CreateImportedDocument(ByVal document As XElement, ByVal uploadFileName As String, ByVal caller As CallContext) As String
        Dim parentId As String = CStr(document.Attribute("parentId"))
        Dim parentType As String = CStr(document.Attribute("parentType"))
        Dim parent As XElement = _Data.Nodes.FirstOrDefault(Function(n) CStr(n.Attribute("id")) = parentId AndAlso CStr(n.Attribute("nodeType")) = parentType)
        ' The daily mail (parent 84 of type DailyMailFolder) is no node of the tree.
        If parent Is Nothing AndAlso Not (parentId = VIRTUALNODE_DAILYMAIL AndAlso parentType = NODETYPE_DAILYMAILFOLDER) Then
            Return ExceptionAnswer("ParentIsMissingException", String.Format("The parent {0} (type {1}) of the document does not exist.", parentId, parentType), String.Empty)
        End If
        Dim content As XElement = _Data.FindRecord("DocumentContent", "path", CStr(document.Attribute("contentPath")))
        ' A client signed in with Windows uploads no content; the server reads the file it names.
        If content Is Nothing AndAlso IO.File.Exists(uploadFileName) Then
            content = NewContent(IO.Path.GetExtension(uploadFileName))
            SetContentBytes(content, IO.File.ReadAllBytes(uploadFileName))
            document.SetAttributeValue("contentPath", content.Attribute("path").Value)
        End If
        If content Is Nothing Then Throw New ArgumentException("The document's content was neither uploaded nor found at " & uploadFileName & ".", "document")

        Dim id As Integer = NextDocumentId()
        Dim user As XElement = _Data.FindUser("userId", CallerUserId(caller))
        Dim now As String = DateTime.UtcNow.ToString("u")
        document.SetAttributeValue("id", id)
        document.SetAttributeValue("guid", Guid.NewGuid().ToString())
        document.SetAttributeValue("created", now)
        document.SetAttributeValue("lastEdited", now)
        If user IsNot Nothing Then
            document.SetAttributeValue("createdBy", user.Attribute("userId").Value)
            document.SetAttributeValue("createdByName", user.Attribute("account").Value)
            document.SetAttributeValue("createdByDisplayName", user.Attribute("userName").Value)
        End If
        ' A user part is answered with its user's names and state, as the server joins them.
        For Each part As XElement In document.Descendants("UserPart")
            Dim partUser As XElement = _Data.FindUser("userId", CStr(part.Attribute("partrecordId")))
            If partUser Is Nothing Then Continue For
            For Each attributeName As String In {"firstName", "lastName", "disabled", "synchronizeSource"}
                part.SetAttributeValue(attributeName, CStr(partUser.Attribute(attributeName)))
            Next
        Next
        _Data.AddRecord(document)

        Dim versionId As Integer = _Data.Records("DocumentVersion").Select(Function(v) CInt(v.Attribute("id"))).DefaultIfEmpty(0).Max() + 1
        _Data.AddRecord(New XElement("DocumentVersion", New XAttribute("id", versionId), New XAttribute("documentStoreId", If(CStr(document.Attribute("documentStoreId")), "1")),
                                     New XAttribute("created", now), New XAttribute("createdBy", If(CStr(document.Attribute("createdBy")), "0")),
                                     New XAttribute("documentId", id), New XAttribute("majorVersion", 1), New XAttribute("minorVersion", 0),
                                     New XAttribute("active", 1), New XAttribute("activeDraft", 0), New XAttribute("contentPath", content.Attribute("path").Value)))
        _Data.AddNode(New XElement("Document", New XAttribute("id", id), New XAttribute("name", If(CStr(document.Attribute("title")), "")),
                                   New XAttribute("parent", parentId), New XAttribute("parentNodeType", parentType), New XAttribute("nodeType", NODETYPE_DOCUMENT),
                                   New XAttribute("checkedoutto", 0), New XAttribute("extension", If(CStr(document.Attribute("extension")), "").TrimStart("."c)),
                                   New XAttribute("isshortcut", 0), New XAttribute("published", 0), New XAttribute("documentTypeId", If(CStr(document.Attribute("DocumentTypeId")), "0")),
                                   New XAttribute("FileID", If(CStr(document.Attribute("fileId")), "0")), New XAttribute("fileSize", content.Attribute("size").Value),
                                   New XAttribute("isOffline", 0), New XAttribute("offlineState", 0), New XAttribute("majorVersion", 1), New XAttribute("minorVersion", 0)))
        Return ObjectAnswer(document)
    End Function

#End Region

End Class
