' Stands in for the jobs of the GartaNia application server that the client's administration windows
' send (the administration panel of the main window and its set-up window): the users and the
' organisational units, the document types, currencies, labels, user-defined menus, reports,
' webhooks, API applications, the mappings of cases to archives, the search templates, the mobile
' devices signed in, the action, search and permission logs, the log entries the client's forms
' write, the user's preferences the main window saves before it opens the settings, and the
' current user's e-mail addresses and picture (the backstage's forms), and the folders of the
' templates window (their templates are documents under them in the tree), the noise lists of the
' search (one per table), the property change rules and the diagnostics. Each list
' is read from the records of the data file in the element form the client's model writes, and
' what the client saves is written back in that form (a record with id 0 gets the next free id).
' The diagnostics are computed from the data as they are asked for.
Partial Public Class JobHandler

    Private Const NODETYPE_TEMPLATE As String = "71"
    Private Const NODETYPE_TEMPLATEFOLDER As Integer = 210

    ''' <summary>
    ''' The administration jobs of RunJob's Select.
    ''' </summary>
    Private Function RunAdministrationJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "User_Save"
                Return _Data.SaveUser(FirstObject(Argument(p, "user"))).ToString()
            Case "OrganizationalUnitLoadLevel"
                Return ListAnswer(_Data.Records("OrganizationalUnit").Where(Function(r) CStr(r.Attribute("parentId")) = Argument(p, "parentId")))
            Case "OrganizationalUnitSave"
                Return SaveOrganizationalUnit(FirstObject(Argument(p, "organizationalUnit"))).ToString()
            Case "DocumentType_Save"
                Return StoreRecord(FirstObject(Argument(p, "documentType")), "documentTypeId").ToString()
            Case "Currency_Command_LoadAll"
                Return ListAnswer(_Data.Records("Currency"))
            Case "Currency_Command_Save"
                Return StoreRecord(FirstObject(Argument(p, "currency")), "currencyId").ToString()
            Case "LocalizationLabelSaveAllManualLabel"
                SaveLabel(FirstObject(Argument(p, "label")))
                Return String.Empty
            Case "LocalizationLabelSaveByAlias"
                Dim label As XElement = _Data.FindRecord("Label", "alias", Argument(p, "labelAlias"))
                If label Is Nothing Then
                    _Data.AddRecord(New XElement("Label", New XAttribute("alias", Argument(p, "labelAlias")), New XAttribute("typeLabel", Argument(p, "typeLabel"))))
                Else
                    label.SetAttributeValue("typeLabel", Argument(p, "typeLabel"))
                    _Data.Save()
                End If
                Return String.Empty
            Case "UserDefinedMenu_LoadByType"
                Return ListAnswer(_Data.Records("UserDefinedMenu").Where(Function(r) CStr(r.Attribute("type")) = Argument(p, "type")))
            Case "UserDefinedMenu_Save"
                Return StoreRecord(FirstObject(Argument(p, "userDefinedMenu")), "menuid").ToString()
            Case "LoadAllReports"
                Return ListAnswer(_Data.Records("Report"))
            Case "SaveReport"
                Return StoreRecord(FirstObject(Argument(p, "report")), "reportId").ToString()
            Case "WebHook_Save"
                Return StoreRecord(FirstObject(Argument(p, "webhook")), "webHookId").ToString()
            Case "APIApplication_Save"
                Dim application As XElement = FirstObject(Argument(p, "apiApplication"))
                ' The server gives a new application its key.
                If String.IsNullOrEmpty(CStr(application.Attribute("apiKey"))) Then application.SetAttributeValue("apiKey", Guid.NewGuid().ToString("N"))
                Return StoreRecord(application, "Id").ToString()
            Case "LoadAllCaseArchiveMappings"
                Return ListAnswer(_Data.Records("CaseArchiveMapping"))
            Case "SaveCaseArchiveMapping"
                Return StoreRecord(FirstObject(Argument(p, "caseArchiveMapping")), "id").ToString()
            Case "SearchCriteria_Save"
                Return StoreRecord(FirstObject(Argument(p, "searchCriteria")), "searchCriteriaId").ToString()
            Case "UserMobile_LoadAll"
                ' The devices whose session has not expired.
                Return ListAnswer(_Data.Records("UserMobile").Where(Function(r) DateTime.Parse(CStr(r.Attribute("expire"))).ToUniversalTime() > DateTime.UtcNow))
            Case "UserMobile_Expire"
                Dim device As XElement = _Data.FindRecord("UserMobile", "userMobileId", Argument(p, "userMobileId"))
                If device IsNot Nothing Then
                    device.SetAttributeValue("expire", DateTime.UtcNow.ToString("u"))
                    _Data.Save()
                End If
                Return String.Empty
            Case "LoadLog"
                Return ListAnswer(_Data.Records("LogEntry"))
            Case "SaveLog"
                Return StoreRecord(FirstObject(Argument(p, "logEntry")), "logEntryId").ToString()
            Case "Log_Search_LoadLog"
                Return ListAnswer(_Data.Records("SearchLogItem"))
            Case "PermissionLogLoadPermissionLog"
                Return ListAnswer(_Data.Records("PermissionLogEntry"))
            Case "EmailAddress_Model_SaveList"
                ' The record's addresses become those of the list (each new one under the next free id).
                For Each old As XElement In _Data.Records("EmailAddress").Where(Function(r) CStr(r.Attribute("tableId")) = Argument(p, "parentType") AndAlso CStr(r.Attribute("recordId")) = Argument(p, "parentId")).ToList()
                    old.Remove()
                Next
                For Each address As XElement In XElement.Parse(Argument(p, "list")).Descendants("EmailAddress").ToList()
                    address.SetAttributeValue("tableId", Argument(p, "parentType"))
                    address.SetAttributeValue("recordId", Argument(p, "parentId"))
                    StoreRecord(New XElement(address), "emailAddressId")
                Next
                _Data.Save()
                Return String.Empty
            Case "LoadLinkedPictureByRecordId"
                Return ObjectAnswer(LinkedPictureOf(Argument(p, "tableId"), Argument(p, "recordId")))
            Case "SaveLinkedPicture"
                Return StoreRecord(FirstObject(Argument(p, "linkedPicture")), "linkedPictureId").ToString()
            Case "SaveThumbLinkedPicture"
                ' The thumbnail (and the area it was cut from) of the picture with that id.
                Dim thumb As XElement = FirstObject(Argument(p, "linkedPicture"))
                Dim picture As XElement = _Data.FindRecord("LinkedPicture", "linkedPictureId", CStr(thumb.Attribute("linkedPictureId")))
                If picture Is Nothing Then Return "0"
                For Each attribute As String In {"thumbPicture", "thumbLeft", "thumbTop", "thumbWidth", "thumbHeight"}
                    picture.SetAttributeValue(attribute, CStr(thumb.Attribute(attribute)))
                Next
                _Data.Save()
                Return CStr(picture.Attribute("linkedPictureId"))
            Case "DeleteLinkedPictureByRecordId"
                Dim picture As XElement = LinkedPictureOf(Argument(p, "tableId"), Argument(p, "recordId"))
                If picture IsNot Nothing Then
                    picture.Remove()
                    _Data.Save()
                End If
                Return String.Empty
            Case "TemplateFolder_Save"
                Return SaveTemplateFolder(FirstObject(Argument(p, "templateFolder"))).ToString()
            Case "TemplateFolder_LoadById"
                Return ObjectAnswer(_Data.FindRecord("TemplateFolder", "id", Argument(p, "templateFolderId")))
            Case "Save_PreferencesPerUser"
                ' Preferences of every type are kept as UserPreferences records (as the loading jobs read them).
                Dim preference As XElement = FirstObject(Argument(p, "preference"))
                preference.Name = "UserPreferences"
                Return StoreRecord(preference, "id").ToString()
            Case "LoadDtSearchNoiseListAll"
                Return ListAnswer(_Data.Records("DtSearchNoiseList"))
            Case "SaveDtSearchNoiseList"
                ' A table has one list: the one saved takes the place of the table's list.
                Dim noiseList As XElement = FirstObject(Argument(p, "dtSearchNoiseList"))
                Dim existing As XElement = _Data.FindRecord("DtSearchNoiseList", "tableId", CStr(noiseList.Attribute("tableId")))
                If existing Is Nothing Then
                    _Data.AddRecord(noiseList)
                Else
                    existing.ReplaceWith(noiseList)
                    _Data.Save()
                End If
                Return CStr(noiseList.Attribute("tableId"))
            Case "LoadAllPropertyChangeRule"
                Return ListAnswer(_Data.Records("PropertyChangeRule"))
            Case "Save_PropertyChangeRule"
                Dim rule As XElement = FirstObject(Argument(p, "propertyChangeRule"))
                rule.SetAttributeValue("lastEdited", DateTime.UtcNow.ToString("u"))
                rule.SetAttributeValue("lastEditedBy", CallerUserId(caller))
                Return StoreRecord(rule, "propertyChangeRuleId").ToString()
            Case "Load_Diagnostics_10076001"
                Return ObjectAnswer(Diagnostics())
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Stores the unit and shows it in the organisation tree: a new unit becomes a node under its
    ''' parent unit (at the top without one), a renamed unit's node takes the new name.
    ''' </summary>
    Private Function SaveOrganizationalUnit(ByVal unit As XElement) As Integer
        Dim parentId As String = If(CStr(unit.Attribute("parentId")), "0")
        Dim parent As XElement = _Data.FindRecord("OrganizationalUnit", "id", parentId)
        unit.SetAttributeValue("path", If(parent Is Nothing, "", CStr(parent.Attribute("path")) & "\") & CStr(unit.Attribute("name")))
        Dim id As Integer = StoreRecord(unit, "id")
        ShowAsNode("OU", id, 1, CStr(unit.Attribute("name")), parentId, If(parentId = "0", "0", NODETYPE_OU))
        Return id
    End Function

    ''' <summary>
    ''' Stores the template folder and shows it in the templates tree under its parent (the tree's
    ''' root is the virtual node of the templates).
    ''' </summary>
    Private Function SaveTemplateFolder(ByVal folder As XElement) As Integer
        Dim id As Integer = StoreRecord(folder, "id")
        ShowAsNode("TemplateFolder", id, NODETYPE_TEMPLATEFOLDER, CStr(folder.Attribute("name")), CStr(folder.Attribute("parentId")), CStr(folder.Attribute("parentType")))
        Return id
    End Function

    ''' <summary>A new record's tree node under its parent; a stored one's node takes its new name.</summary>
    Private Sub ShowAsNode(ByVal elementName As String, ByVal id As Integer, ByVal nodeType As Integer, ByVal name As String, ByVal parentId As String, ByVal parentNodeType As String)
        Dim node As XElement = _Data.Nodes.FirstOrDefault(Function(n) CStr(n.Attribute("nodeType")) = nodeType.ToString() AndAlso CStr(n.Attribute("id")) = id.ToString())
        If node Is Nothing Then
            _Data.AddNode(New XElement(elementName, New XAttribute("id", id), New XAttribute("name", name), New XAttribute("parent", parentId),
                                       New XAttribute("parentNodeType", parentNodeType), New XAttribute("nodeType", nodeType)))
        Else
            node.SetAttributeValue("name", name)
            _Data.Save()
        End If
    End Sub

    ' DiagnosticsSourceType and EventEntryType of the client's model.
    Private Const SOURCE_DATABASE As Integer = 8
    Private Const SOURCE_ACTIVATION As Integer = 9
    Private Const SOURCE_GARTANIA As Integer = 10
    Private Const SOURCE_DOCUMENTSTORE As Integer = 11
    Private Const EVENT_INFORMATION As Integer = 0
    Private Const EVENT_WARNING As Integer = 1
    Private Const EVENT_ERROR As Integer = 2

    ''' <summary>
    ''' The diagnostics the window rates each service by, computed from the data: the data file and
    ''' what it holds (database), whether a licence key is stored (activation), the server's version
    ''' and the exceptions the clients logged (GartaNia), the document versions (document store); and
    ''' this stand-in's own status.
    ''' </summary>
    Private Function Diagnostics() As XElement
        Dim now As String = DateTime.UtcNow.ToString("u")
        Dim events As New XElement("events")
        Dim addEvent = Sub(source As Integer, type As Integer, name As String, message As String, created As String)
                           events.Add(New XElement("EventEntry", New XAttribute("eventEntryId", events.Elements().Count() + 1), New XAttribute("eventSource", source),
                                                   New XAttribute("eventType", type), New XAttribute("name", name), New XAttribute("message", message),
                                                   New XAttribute("created", created), New XAttribute("lastFound", now)))
                       End Sub
        addEvent(SOURCE_DATABASE, EVENT_INFORMATION, "Data file", String.Format("{0}: {1} users, {2} tree nodes, {3} settings", _Data.FileName, _Data.FindUsers().Count(),
                                                                                  _Data.Nodes.Count(), _Data.SettingValues.Count()), IO.File.GetLastWriteTimeUtc(_Data.FileName).ToString("u"))
        Dim licenceKey As XElement = _Data.FindSetting(838)
        If licenceKey Is Nothing OrElse String.IsNullOrEmpty(CStr(licenceKey.Attribute("value"))) Then
            addEvent(SOURCE_ACTIVATION, EVENT_WARNING, "Licence key", "No licence key is stored (setting 838).", now)
        Else
            addEvent(SOURCE_ACTIVATION, EVENT_INFORMATION, "Licence key", "A licence key is stored (setting 838).", now)
        End If
        addEvent(SOURCE_GARTANIA, EVENT_INFORMATION, "Server version", "Version " & _Data.General("version"), now)
        For Each logged As XElement In _Data.Records("LogException")
            addEvent(SOURCE_GARTANIA, EVENT_ERROR, "Client exception", If(CStr(logged.Attribute("exceptionString")), String.Empty).Split(ControlChars.Lf)(0).Trim(),
                     If(CStr(logged.Attribute("utcDateTime")), now))
        Next
        Dim versions As IEnumerable(Of XElement) = _Data.Records("DocumentVersion")
        addEvent(SOURCE_DOCUMENTSTORE, EVENT_INFORMATION, "Document versions", String.Format("{0} versions of {1} documents", versions.Count(),
                                                                                             versions.Select(Function(v) CStr(v.Attribute("documentId"))).Distinct().Count()), now)
        Dim started As New XElement("ServiceStatus", New XAttribute("serviceStatusId", 1), New XAttribute("serviceStatus", 0), New XAttribute("source", SOURCE_GARTANIA),
                                    New XAttribute("serverName", Environment.MachineName), New XAttribute("runningAsAccount", Environment.UserName),
                                    New XAttribute("created", Process.GetCurrentProcess().StartTime.ToUniversalTime().ToString("u")))
        Return New XElement("Diagnostics", New XAttribute("version", 1), events, New XElement("serviceStatuses", started))
    End Function

    Private Function LinkedPictureOf(ByVal tableId As String, ByVal recordId As String) As XElement
        Return _Data.Records("LinkedPicture").FirstOrDefault(Function(r) CStr(r.Attribute("tableId")) = tableId AndAlso CStr(r.Attribute("recordId")) = recordId)
    End Function

    ''' <summary>
    ''' Stores the label with all its texts in place of the one with its alias (or as a new one).
    ''' </summary>
    Private Sub SaveLabel(ByVal label As XElement)
        Dim existing As XElement = _Data.FindRecord("Label", "alias", CStr(label.Attribute("alias")))
        If existing Is Nothing Then
            _Data.AddRecord(label)
        Else
            existing.ReplaceWith(label)
            _Data.Save()
        End If
    End Sub

End Class
