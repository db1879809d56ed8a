' Stands in for the jobs of the GartaNia application server that the client's administration windows
' send (the administration panel of the main window and its set-up window): the users and the
' organisational units, the document types, currencies, labels, user-defined menus, reports,
' webhooks, API applications, the mappings of cases to archives, the search templates, the mobile
' devices signed in, the action, search and permission logs, the log entries the client's forms
' write, the user's preferences the main window saves before it opens the settings, and the
' current user's e-mail addresses and picture (the backstage's forms). Each list
' is read from the records of the data file in the element form the client's model writes, and
' what the client saves is written back in that form (a record with id 0 gets the next free id).
Partial Public Class JobHandler

    ''' <summary>
    ''' The administration jobs of RunJob's Select.
    ''' </summary>
    Private Function RunAdministrationJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "User_Save"
                Return _Data.SaveUser(FirstObject(P_(p, "user"))).ToString()
            Case "OrganizationalUnitLoadLevel"
                Return ListAnswer(_Data.Records("OrganizationalUnit").Where(Function(r) CStr(r.Attribute("parentId")) = P_(p, "parentId")))
            Case "OrganizationalUnitSave"
                Return SaveOrganizationalUnit(FirstObject(P_(p, "organizationalUnit"))).ToString()
            Case "DocumentType_Save"
                Return StoreRecord(FirstObject(P_(p, "documentType")), "documentTypeId").ToString()
            Case "Currency_Command_LoadAll"
                Return ListAnswer(_Data.Records("Currency"))
            Case "Currency_Command_Save"
                Return StoreRecord(FirstObject(P_(p, "currency")), "currencyId").ToString()
            Case "LocalizationLabelSaveAllManualLabel"
                SaveLabel(FirstObject(P_(p, "label")))
                Return String.Empty
            Case "LocalizationLabelSaveByAlias"
                Dim label As XElement = _Data.FindRecord("Label", "alias", P_(p, "labelAlias"))
                If label Is Nothing Then
                    _Data.AddRecord(New XElement("Label", New XAttribute("alias", P_(p, "labelAlias")), New XAttribute("typeLabel", P_(p, "typeLabel"))))
                Else
                    label.SetAttributeValue("typeLabel", P_(p, "typeLabel"))
                    _Data.Save()
                End If
                Return String.Empty
            Case "UserDefinedMenu_LoadByType"
                Return ListAnswer(_Data.Records("UserDefinedMenu").Where(Function(r) CStr(r.Attribute("type")) = P_(p, "type")))
            Case "UserDefinedMenu_Save"
                Return StoreRecord(FirstObject(P_(p, "userDefinedMenu")), "menuid").ToString()
            Case "LoadAllReports"
                Return ListAnswer(_Data.Records("Report"))
            Case "SaveReport"
                Return StoreRecord(FirstObject(P_(p, "report")), "reportId").ToString()
            Case "WebHook_Save"
                Return StoreRecord(FirstObject(P_(p, "webhook")), "webHookId").ToString()
            Case "APIApplication_Save"
                Dim application As XElement = FirstObject(P_(p, "apiApplication"))
                ' The server gives a new application its key.
                If String.IsNullOrEmpty(CStr(application.Attribute("apiKey"))) Then application.SetAttributeValue("apiKey", Guid.NewGuid().ToString("N"))
                Return StoreRecord(application, "Id").ToString()
            Case "LoadAllCaseArchiveMappings"
                Return ListAnswer(_Data.Records("CaseArchiveMapping"))
            Case "SaveCaseArchiveMapping"
                Return StoreRecord(FirstObject(P_(p, "caseArchiveMapping")), "id").ToString()
            Case "SearchCriteria_Save"
                Return StoreRecord(FirstObject(P_(p, "searchCriteria")), "searchCriteriaId").ToString()
            Case "UserMobile_LoadAll"
                ' The devices whose session has not expired.
                Return ListAnswer(_Data.Records("UserMobile").Where(Function(r) DateTime.Parse(CStr(r.Attribute("expire"))).ToUniversalTime() > DateTime.UtcNow))
            Case "UserMobile_Expire"
                Dim device As XElement = _Data.FindRecord("UserMobile", "userMobileId", P_(p, "userMobileId"))
                If device IsNot Nothing Then
                    device.SetAttributeValue("expire", DateTime.UtcNow.ToString("u"))
                    _Data.Save()
                End If
                Return String.Empty
            Case "LoadLog"
                Return ListAnswer(_Data.Records("LogEntry"))
            Case "SaveLog"
                Return StoreRecord(FirstObject(P_(p, "logEntry")), "logEntryId").ToString()
            Case "Log_Search_LoadLog"
                Return ListAnswer(_Data.Records("SearchLogItem"))
            Case "PermissionLogLoadPermissionLog"
                Return ListAnswer(_Data.Records("PermissionLogEntry"))
            Case "EmailAddress_Model_LoadByParent"
                Return ListAnswer(_Data.Records("EmailAddress").Where(Function(r) CStr(r.Attribute("tableId")) = P_(p, "tableId") AndAlso CStr(r.Attribute("recordId")) = P_(p, "recordId")))
            Case "EmailAddress_Model_SaveList"
                ' The record's addresses become those of the list (each new one under the next free id).
                For Each old As XElement In _Data.Records("EmailAddress").Where(Function(r) CStr(r.Attribute("tableId")) = P_(p, "parentType") AndAlso CStr(r.Attribute("recordId")) = P_(p, "parentId")).ToList()
                    old.Remove()
                Next
                For Each address As XElement In XElement.Parse(P_(p, "list")).Descendants("EmailAddress").ToList()
                    address.SetAttributeValue("tableId", P_(p, "parentType"))
                    address.SetAttributeValue("recordId", P_(p, "parentId"))
                    StoreRecord(New XElement(address), "emailAddressId")
                Next
                _Data.Save()
                Return String.Empty
            Case "LoadLinkedPictureByRecordId"
                Return ObjectAnswer(LinkedPictureOf(P_(p, "tableId"), P_(p, "recordId")))
            Case "SaveLinkedPicture"
                Return StoreRecord(FirstObject(P_(p, "linkedPicture")), "linkedPictureId").ToString()
            Case "SaveThumbLinkedPicture"
                ' The thumbnail (and the area it was cut from) of the picture with that id.
                Dim thumb As XElement = FirstObject(P_(p, "linkedPicture"))
                Dim picture As XElement = _Data.FindRecord("LinkedPicture", "linkedPictureId", CStr(thumb.Attribute("linkedPictureId")))
                If picture Is Nothing Then Return "0"
                For Each attribute As String In {"thumbPicture", "thumbLeft", "thumbTop", "thumbWidth", "thumbHeight"}
                    picture.SetAttributeValue(attribute, CStr(thumb.Attribute(attribute)))
                Next
                _Data.Save()
                Return CStr(picture.Attribute("linkedPictureId"))
            Case "DeleteLinkedPictureByRecordId"
                Dim picture As XElement = LinkedPictureOf(P_(p, "tableId"), P_(p, "recordId"))
                If picture IsNot Nothing Then
                    picture.Remove()
                    _Data.Save()
                End If
                Return String.Empty
            Case "Save_PreferencesPerUser"
                ' Preferences of every type are kept as UserPreferences records (as the loading jobs read them).
                Dim preference As XElement = FirstObject(P_(p, "preference"))
                preference.Name = "UserPreferences"
                Return StoreRecord(preference, "id").ToString()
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
        Dim node As XElement = _Data.Nodes.FirstOrDefault(Function(n) CStr(n.Attribute("nodeType")) = "1" AndAlso CStr(n.Attribute("id")) = id.ToString())
        If node Is Nothing Then
            _Data.AddNode(New XElement("OU", New XAttribute("id", id), New XAttribute("name", CStr(unit.Attribute("name"))), New XAttribute("parent", parentId),
                                       New XAttribute("parentNodeType", If(parentId = "0", "0", "1")), New XAttribute("nodeType", "1")))
        Else
            node.SetAttributeValue("name", CStr(unit.Attribute("name")))
            _Data.Save()
        End If
        Return id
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
