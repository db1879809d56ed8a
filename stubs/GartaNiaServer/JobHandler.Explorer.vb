' Stands in for the jobs of the GartaNia application server that the client's main window
' (GartaNiaExplorer) sends while it opens: the users (for the user pickers and names), a record's
' picture thumbnail (the user's own picture in the backstage), the digital post sender systems and
' the user's preferences of every type and the user's own send-to commands and the
' saved search criteria of a type; the feature tips a user has seen;
' the count of the user's new alerts; the user's most recently used documents and files;
' the global user-defined menu and those of a kind of node.
' Each answers from the data file; what the data holds none of is an empty list or no object.
Partial Public Class JobHandler

    ''' <summary>
    ''' The client's jobs of the main window of RunJob's Select.
    ''' </summary>
    Private Function RunExplorerJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "User_LoadAll"
                Return ListAnswer(_Data.FindUsers())
            Case "LoadThumbLinkedPictureByRecordId"
                Return ObjectAnswer(_Data.Records("LinkedPicture").FirstOrDefault(
                    Function(r) CStr(r.Attribute("tableId")) = Argument(p, "tableId") AndAlso CStr(r.Attribute("recordId")) = Argument(p, "recordId")))
            Case "Load_DigitalPostSenderSystems_10716001"
                Return ListAnswer(_Data.Records("DigitalPostSenderSystem"))
            Case "Feature_LoadShownFeatures"
                ' The tips (feature ads) the user has seen once: an Int32 element each.
                Return New XElement("list", _Data.Records("ShownFeature").Where(Function(r) CStr(r.Attribute("account")) = caller.UserName).
                    Select(Function(r) New XElement("Int32", CStr(r.Attribute("feature"))))).ToString(SaveOptions.DisableFormatting)
            Case "Feature_MarkFeatureShown"
                _Data.AddRecord(New XElement("ShownFeature", New XAttribute("account", caller.UserName), New XAttribute("feature", Argument(p, "feature"))))
                Return String.Empty
            Case "AlertGetAlerts", "Alert_GetActiveDesktopAlertsCount"
                ' The number of the user's alerts that have fired and are not read yet (those shown
                ' on the desktop only, for the desktop count).
                Dim user As XElement = _Data.FindUser("account", caller.UserName)
                Return _Data.Records("AlertNotification").Count(Function(r) user IsNot Nothing AndAlso CStr(r.Attribute("userId")) = CStr(user.Attribute("userId")) AndAlso CStr(r.Attribute("isRead")) <> "1" AndAlso
                                                                    (name = "AlertGetAlerts" OrElse (CStr(r.Attribute("isDesktop")) = "1" AndAlso r.Attribute("desktopViewed") Is Nothing))).ToString()
            Case "LoadMostRecentlyUsedDocumentsAndFiles", "LoadMostRecentlyUsedDocuments"
                ' The user's most recently used documents and files, the newest first, as many of each as asked.
                Dim user As XElement = _Data.FindUser("account", caller.UserName)
                Dim used = _Data.Records("MostRecentlyUsed").Where(Function(r) user IsNot Nothing AndAlso CStr(r.Attribute("userId")) = CStr(user.Attribute("userId"))).
                    OrderByDescending(Function(r) CStr(r.Attribute("used"))).ToList()
                Dim isDocument As Func(Of XElement, Boolean) = Function(r) CStr(r.Attribute("nodeType")) = NODETYPE_DOCUMENT.ToString()
                Dim files As Integer = If(p.ContainsKey("numberOfFiles"), CInt(p("numberOfFiles")), 0)
                Return ListAnswer(used.Where(isDocument).Take(CInt(Argument(p, "numberOfDocuments"))).Concat(used.Where(Function(r) Not isDocument(r)).Take(files)))
            Case "UserDefinedMenu_LoadGlobalMenu"
                Return ObjectAnswer(_Data.Records("UserDefinedMenu").FirstOrDefault(Function(r) CStr(r.Attribute("isGlobal")) = "1"))
            Case "UserDefinedMenu_LoadByTypeIdAndType"
                ' The user-defined menu of a kind of node (and its type, e.g. a document type) in a style.
                Return ObjectAnswer(_Data.Records("UserDefinedMenu").FirstOrDefault(Function(r) CStr(r.Attribute("typeId")) = Argument(p, "typeId") AndAlso
                    CStr(r.Attribute("nodeType")) = Argument(p, "nodeType") AndAlso CStr(r.Attribute("menuStyle")) = Argument(p, "menuStyle")))
            Case "SearchCriteria_LoadByType"
                Return ListAnswer(_Data.Records("SearchCriteria").Where(Function(r) CStr(r.Attribute("searchCriteriaType")) = Argument(p, "searchCriteriaType")))
            Case "LoadAllByUserId"
                Return DictionaryOfLists(_Data.Records("UserPreferences").Where(Function(r) CStr(r.Attribute("userId")) = Argument(p, "userId")), "type", "UserPreferencesEnum")
            Case "CustomSendTo_Command_LoadAllByCurrentUserId"
                Dim user As XElement = _Data.FindUser("account", caller.UserName)
                Return DictionaryOfLists(_Data.Records("CustomSendTo").Where(Function(r) user IsNot Nothing AndAlso CStr(r.Attribute("userId")) = CStr(user.Attribute("userId"))), "itemType", "ItemType")
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' The records as a dictionary of lists by the key attribute: one element (named after the key's
    ''' enum) a key, its list in TValue, as GartaNiaDictionary.FromXmlStringNew reads it.
    ''' </summary>
    Private Shared Function DictionaryOfLists(ByVal records As IEnumerable(Of XElement), ByVal keyAttribute As String, ByVal keyName As String) As String
        Return New XElement("dictionary", records.GroupBy(Function(r) CStr(r.Attribute(keyAttribute))).
            Select(Function(g) New XElement(keyName, New XAttribute("TKey", g.Key), New XAttribute("TValue", ListAnswer(g))))).ToString(SaveOptions.DisableFormatting)
    End Function

    ''' <summary>
    ''' A "load all" job that no case above serves (TaskTypeLoadAll, Currency_LoadAll,
    ''' Group_Model_LoadAll ...): the records of that type in the data file, by the element name
    ''' the job names; Nothing for any other job.
    ''' </summary>
    Private Function LoadAllRecords(ByVal name As String) As String
        Dim match As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(name, "^(?:Load_)?([A-Za-z]+?)(?:_Model)?_?LoadAll$")
        If Not match.Success Then Return Nothing
        Return ListAnswer(_Data.Records(match.Groups(1).Value))
    End Function

End Class
