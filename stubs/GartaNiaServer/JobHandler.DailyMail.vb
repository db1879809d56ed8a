' Stands in for the daily mail of the GartaNia application server: as the Database provider's
' OU_LoadVirtualLevel does, the organisation tree's top level holds the daily mail root (the data's
' virtual node 84, DailyMailRoot) only when the licence holds the DailyMail module, named with the
' count of its documents (OU.CreateDailyMailRoot); the daily mail explorer's level under the root
' lists those documents (parent 84 of type DailyMailFolder, no file: not yet journalized); the count
' job (GetDailyMailDocumentsCount) counts them. Without a licence (a plain start) no root is served.
Imports GartaNia.Fundamentals.Model.License

Partial Public Class JobHandler

    Private Const VIRTUALNODE_DAILYMAIL As String = "84"
    Private Const NODETYPE_DAILYMAILFOLDER As String = "24"
    Private Const NODEKIND_DAILYMAILROOTWITHDOCUMENTS As String = "13"

    ''' <summary>The daily mail's documents: those in the daily mail folder 84.</summary>
    Private Function DailyMailDocuments() As IEnumerable(Of XElement)
        Return _Data.Nodes.Where(Function(n) CStr(n.Attribute("parent")) = VIRTUALNODE_DAILYMAIL AndAlso CStr(n.Attribute("parentNodeType")) = NODETYPE_DAILYMAILFOLDER AndAlso
                                     CStr(n.Attribute("nodeType")) = NODETYPE_DOCUMENT.ToString())
    End Function

    Private Shared Function IsDailyMailRoot(ByVal node As XElement) As Boolean
        Return CStr(node.Attribute("id")) = VIRTUALNODE_DAILYMAIL AndAlso CStr(node.Attribute("nodeType")) = NODETYPE_VIRTUALNODE
    End Function

    ''' <summary>
    ''' A tree level with the daily mail root as the server gives it: without the DailyMail module
    ''' none; with it, named with the count of its documents (and of kind DailyMailRootWithDocuments)
    ''' when it holds any.
    ''' </summary>
    Private Function WithDailyMailRoot(ByVal level As IEnumerable(Of XElement)) As IEnumerable(Of XElement)
        Dim result As List(Of XElement) = level.ToList()
        Dim root As XElement = result.FirstOrDefault(AddressOf IsDailyMailRoot)
        If root Is Nothing Then Return result
        If Not HasModule(LicenseType.DailyMail) Then
            result.Remove(root)
            Return result
        End If
        ' Ahead of the organisation roots, where the server's code puts it.
        result.Remove(root)
        result.Insert(0, root)
        Dim count As Integer = DailyMailDocuments().Count()
        If count > 0 Then
            root.SetAttributeValue("name", String.Format("{0} ({1})", CStr(root.Attribute("name")), count))
            root.SetAttributeValue("nodeKind", NODEKIND_DAILYMAILROOTWITHDOCUMENTS)
        End If
        Return result
    End Function

    ''' <summary>
    ''' The level the daily mail explorer loads under the root (parentId 84 of the virtual node
    ''' type): the daily mail's documents; Nothing for any other level.
    ''' </summary>
    Private Function DailyMailTreeLevel(ByVal p As Dictionary(Of String, String)) As IEnumerable(Of XElement)
        If Argument(p, "parentId") <> VIRTUALNODE_DAILYMAIL OrElse Argument(p, "parentType") <> NODETYPE_VIRTUALNODE Then Return Nothing
        Return DailyMailDocuments().Select(Function(n) WithHasChildren(n, True)).ToList()
    End Function

End Class
