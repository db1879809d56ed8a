' Stands in for the jobs of the GartaNia application server that the Office add-in (014 + 015)
' sends: the login form loads the user of the account it was given (User_Model_LoadByAccountAndDomain
' with account and domain), and once logged on the add-in loads the documents checked out to the user (each with
' the path of its copy on the client, to find which one Word or Excel is editing), a configuration
' of the server by its type, the automatic file creations of the integrations and the signers'
' role types (the signing pane). Its ribbon's document jobs: the usage it logs (most recently used),
' a new check-out, whether a document was deleted, the document states, the form fields a
' distribution merge offers and the documents of an id list that a mail gets attached (check-in, undo and number series: JobHandler.Documents.vb).
' Its save wizard's tree: the add-in's root list, the daily mail root first as the licence allows.
' All from the data file: what was stored is what is loaded.
Partial Public Class JobHandler

    ''' <summary>
    ''' The add-in's jobs of RunJob's Select.
    ''' </summary>
    Private Function RunAddinJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "LoadCheckedOutDocuments"
                Return ListAnswer(CheckedOutDocuments(CallerUserId(caller), Argument(p, "loadTemplatesOnCheckOut") = "1", CInt(Argument(p, "numberOfDocuments"))))
            Case "WebService_Configuration_LoadConfigurationByType"
                Return ObjectAnswer(_Data.Records("Configuration").FirstOrDefault(Function(c) CStr(c.Attribute("type")) = Argument(p, "type")))
            Case "IntegrationAutomaticFileCreationLoadAll"
                Return ListAnswer(_Data.Records("IntegrationAutomaticFileCreation"))
            Case "JobSignerRoleTypeLoadAll"
                Return ListAnswer(_Data.Records("SignerRoleType"))
            Case "LogUsage"
                _Data.AddRecord(New XElement("MostRecentlyUsed", New XAttribute("userId", CallerUserId(caller)), New XAttribute("type", Argument(p, "type")),
                                             New XAttribute("recordId", Argument(p, "recordId")), New XAttribute("recordString", Argument(p, "recordString")),
                                             New XAttribute("used", DateTime.UtcNow.ToString("u"))))
                Return String.Empty
            Case "GetIsDocumentDeleted"
                ' Document.TypeDelete: NotDeleted (0) while its node stands in the tree, DeletedPermanently (2) once gone.
                Return If(FindNode(Argument(p, "documentId"), NODETYPE_DOCUMENT.ToString()) Is Nothing, "2", "0")
            Case "SaveCheckOutInfo"
                StartCheckOut(Argument(p, "id"), Argument(p, "userId"), Argument(p, "checkOutPath"))
                Return String.Empty
            Case "LoadAllDocumentStatus"
                Return ListAnswer(_Data.Records("DocumentStatus"))
            Case "MetaForm_LoadFieldsForDocumentDistribution"
                Return ListAnswer(_Data.Records("Field"))
            Case "GetDocumentListFromIdList"
                ' The documents of a comma-separated id list (those attached to a mail), in its order.
                Return ListAnswer(Argument(p, "idList").Split(","c).Select(Function(id) _Data.FindRecord("Document", "id", id.Trim())).Where(Function(d) d IsNot Nothing))
        End Select
        Return Nothing
    End Function

    ' The add-in's root list: a tree level of TreeType.OutlookLoadOnlyMyFiles (101) asked with NodeType.RootNode (7).
    Private Const TREETYPE_OUTLOOK_ROOTS As String = "101"
    Private Const NODETYPE_ROOT As String = "7"

    ''' <summary>
    ''' The add-in's root list (the server's Outlook_LoadTreeLevel): the organisation roots, and first
    ''' the daily mail root (the data's virtual node 84, without a count) when the licence holds the
    ''' DocumentEditor module (the server's AddDailyMailRootNode). Nothing for any other level.
    ''' </summary>
    Private Function AddinRootLevel(ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As IEnumerable(Of XElement)
        If Argument(p, "treeType") <> TREETYPE_OUTLOOK_ROOTS OrElse Argument(p, "nodeType") <> NODETYPE_ROOT Then Return Nothing
        Dim level As List(Of XElement) = WithFavouriteFolders(TreeLevel(0, 0, False), p, caller).ToList()
        Dim root As XElement = level.FirstOrDefault(AddressOf IsDailyMailRoot)
        If root Is Nothing Then Return level
        level.Remove(root)
        If HasModule(GartaNia.Fundamentals.Model.License.LicenseType.DocumentEditor) Then level.Insert(0, root)
        Return level
    End Function

    ''' <summary>The document is checked out to the user, its copy at checkOutPath (node and record).</summary>
    Private Sub StartCheckOut(ByVal documentId As String, ByVal userId As String, ByVal checkOutPath As String)
        Dim node As XElement = FindNode(documentId, NODETYPE_DOCUMENT.ToString())
        If node Is Nothing Then Throw New ArgumentException("No document has the id " & documentId & ".", "id")
        Dim now As String = DateTime.UtcNow.ToString("u")
        node.SetAttributeValue("checkedoutto", userId)
        node.SetAttributeValue("checkOutPath", checkOutPath)
        node.SetAttributeValue("checkOutDate", now)
        Dim record As XElement = _Data.FindRecord("Document", "id", documentId)
        If record IsNot Nothing Then
            record.SetAttributeValue("checkOutToId", userId)
            record.SetAttributeValue("checkOutPath", checkOutPath)
            record.SetAttributeValue("checkOutDate", now)
        End If
        _Data.Save()
    End Sub

    ''' <summary>
    ''' The user of account and domain; a user kept without a domain is found from any domain, as
    ''' at the password check (DataStore.FindUserByPassword). Nothing when no user has that account.
    ''' </summary>
    Private Function FindUserByAccountAndDomain(ByVal account As String, ByVal domain As String) As XElement
        Dim user As XElement = _Data.FindUser("account", account)
        If user Is Nothing Then Return Nothing
        Dim userDomain As String = If(CStr(user.Attribute("domain")), "")
        If Not String.IsNullOrEmpty(domain) AndAlso userDomain <> "" AndAlso Not String.Equals(userDomain, domain, StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Return user
    End Function

    ''' <summary>
    ''' The documents of the tree checked out to the user (checkedoutto), as most-recently-used
    ''' document items with the path of the checked-out copy (checkOutPath); templates (document type
    ''' Template, 2) only when asked for; numberOfDocuments below 1 gives all.
    ''' </summary>
    Private Function CheckedOutDocuments(ByVal userId As String, ByVal withTemplates As Boolean, ByVal numberOfDocuments As Integer) As IEnumerable(Of XElement)
        Const DOCUMENTTYPE_TEMPLATE As String = "2"
        Dim documents = _Data.Nodes.Where(Function(n) CStr(n.Attribute("nodeType")) = NODETYPE_DOCUMENT.ToString() AndAlso CStr(n.Attribute("checkedoutto")) = userId AndAlso
                                              (withTemplates OrElse CStr(n.Attribute("documentTypeId")) <> DOCUMENTTYPE_TEMPLATE))
        If numberOfDocuments > 0 Then documents = documents.Take(numberOfDocuments)
        Return documents.Select(Function(n) MostRecentlyUsedDocument(n, userId)).ToList()
    End Function

    Private Function MostRecentlyUsedDocument(ByVal node As XElement, ByVal userId As String) As XElement
        Const MRU_DOCUMENT As Integer = 1
        Dim attribute = Function(name As String, fallback As String) If(CStr(node.Attribute(name)), fallback)
        Dim record As XElement = _Data.FindRecord("Document", "id", CStr(node.Attribute("id")))
        Dim created As String = If(record IsNot Nothing, If(CStr(record.Attribute("created")), Nothing), Nothing)
        Dim lastEdited As String = If(record IsNot Nothing, If(CStr(record.Attribute("lastEdited")), Nothing), Nothing)
        Return New XElement("MostRecentlyUsedDocument",
                            New XAttribute("mostRecentlyUsedType", MRU_DOCUMENT), New XAttribute("recordId", node.Attribute("id").Value),
                            New XAttribute("displayName", attribute("name", "")), New XAttribute("title", attribute("name", "")),
                            New XAttribute("lastUsed", attribute("checkOutDate", "2026-01-01 00:00:00Z")), New XAttribute("timesUsed", 1),
                            New XAttribute("parentId", attribute("parent", "0")), New XAttribute("parentType", attribute("parentNodeType", "0")),
                            New XAttribute("isOffline", attribute("isOffline", "0")), New XAttribute("offlineState", attribute("offlineState", "0")),
                            New XAttribute("typeName", ""), New XAttribute("typeId", attribute("documentTypeId", "0")),
                            New XAttribute("documentType", attribute("documentTypeId", "0")), New XAttribute("fileId", attribute("FileID", "0")),
                            New XAttribute("fileSize", attribute("fileSize", "0")), New XAttribute("Number", ""),
                            New XAttribute("extension", If(If(record IsNot Nothing, CStr(record.Attribute("extension")), Nothing), attribute("extension", ""))), New XAttribute("majorVersion", attribute("majorVersion", "1")),
                            New XAttribute("minorVersion", attribute("minorVersion", "0")),
                            New XAttribute("created", If(created, attribute("checkOutDate", "2026-01-01 00:00:00Z"))),
                            New XAttribute("lastEdited", If(lastEdited, attribute("checkOutDate", "2026-01-01 00:00:00Z"))),
                            New XAttribute("checkedOutToUserId", userId), New XAttribute("checkOutPath", attribute("checkOutPath", "")),
                            New XAttribute("checkOutDate", attribute("checkOutDate", "2026-01-01 00:00:00Z")), New XAttribute("pathToThumbnail", ""))
    End Function

End Class
