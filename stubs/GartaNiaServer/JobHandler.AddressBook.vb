' Stands in for the address book jobs of the GartaNia application server: the contact types (lists) of
' the address book tree and their contacts (Company and Person records, kept in the element form the
' client's Contact.ToXml writes), a contact saved, deleted, disabled, enabled or moved to another list, a person attached to a
' company (and made its primary person) or detached from it; the user groups of the tree (Group records,
' members as GroupMember records, a group under another as a GroupRelation record) with their users; the letter mailing lists of the user and their
' entries. Each answers from the data file in the form 009's WebService provider parses.
Partial Public Class JobHandler

    Private Const NODETYPE_VIRTUAL As String = "19"
    Private Const NODETYPE_LETTERMAILINGLIST As String = "56"
    Private Const NODETYPE_CONTACTTYPEITEM As String = "58"
    Private Const NODETYPE_GROUP As String = "378"
    Private Const TABLEID_PERSON As String = "7"
    Private Const TABLEID_COMPANY As String = "8"
    ' The virtual roots of the address book tree (VirtualNodeType) a level is asked under.
    Private Const ROOT_GROUPS As String = "9"
    Private Const ROOT_LETTERMAILINGLISTS As String = "70"
    Private Const ROOT_SEARCHCRITERIA As String = "72"
    Private Const ROOT_LOCALGROUPS As String = "103"
    Private Const ROOT_ADGROUPS As String = "104"
    Private Const ROOT_ENTRAIDGROUPS As String = "112"

    ''' <summary>
    ''' The address book jobs of RunJob's Select.
    ''' </summary>
    Private Function RunAddressBookJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            ' ---- the column views a list of contacts may be shown in ----
            Case "ExplorerView_LoadByType"
                Return ListAnswer(_Data.Records("ExplorerView").Where(Function(v) CStr(v.Attribute("t")) = Argument(p, "type")))
            Case "ExplorerViewUserRelation_GetRelationForUserAndNode"
                Return ObjectAnswer(_Data.Records("ExplorerViewUserRelation").FirstOrDefault(Function(r) CStr(r.Attribute("userId")) = Argument(p, "userId") AndAlso
                    CStr(r.Attribute("recordId")) = Argument(p, "recordId") AndAlso CStr(r.Attribute("nodeTypeId")) = Argument(p, "nodeTypeId")))
            Case "ExplorerViewUserRelation_Save"
                ' The user's view of a node: one relation a user and node, replaced when chosen again.
                Dim relation As XElement = FirstObject(Argument(p, "explorerViewUserRelation"))
                Dim existing As XElement = _Data.Records("ExplorerViewUserRelation").FirstOrDefault(Function(r) {"userId", "recordId", "nodeTypeId"}.All(Function(a) CStr(r.Attribute(a)) = CStr(relation.Attribute(a))))
                Dim id As Integer = If(existing Is Nothing, _Data.Records("ExplorerViewUserRelation").Count() + 1, CInt(existing.Attribute("id")))
                relation.SetAttributeValue("id", id)
                If existing IsNot Nothing Then existing.Remove()
                _Data.AddRecord(relation)
                Return id.ToString()

            ' ---- contact types ----
            Case "LoadAllContactType", "LoadAllInUseContactType"
                Return ListAnswer(_Data.Records("ContactType"))

            ' ---- contacts ----
            Case "Contact_LoadByContactTypeId"
                Dim contactTypeId As String = Argument(p, "contactTypeId")
                Return ListAnswer(Contacts(Argument(p, "tableId")).Where(Function(c) contactTypeId = "" OrElse CStr(c.Attribute("contactTypeId")) = contactTypeId).Select(AddressOf WithCompanyName))
            Case "Contact_LoadById"
                Return ObjectAnswer(WithCompanyName(FindContact(Argument(p, "contactId"))))
            Case "Contact_LoadPersonsByCompanyId"
                Return ListAnswer(Contacts(TABLEID_PERSON).Where(Function(c) CStr(c.Attribute("parentId")) = Argument(p, "companyId")).Select(AddressOf WithCompanyName))
            Case "Contact_LoadPrimaryPersonByCompanyId"
                Return ObjectAnswer(Contacts(TABLEID_PERSON).FirstOrDefault(Function(c) CStr(c.Attribute("parentId")) = Argument(p, "companyId") AndAlso CStr(c.Attribute("isPrimary")) = "1"))
            Case "Contact_InUse"
                ' In use while a letter mailing list holds it.
                Return _Data.Records("LetterMailingListEntry").Any(Function(e) CStr(e.Attribute("contactId")) = Argument(p, "contactId")).ToString()
            Case "Contact_Save"
                Return SaveContact(FirstObject(Argument(p, "contact")), caller)
            Case "Contact_Delete"
                Dim contact As XElement = FindContact(Argument(p, "contactId"))
                If contact IsNot Nothing Then DeleteContact(contact)
                Return String.Empty
            Case "Contact_MultipleDelete"
                For Each id As String In IdList(Argument(p, "idListString"))
                    Dim contact As XElement = FindContact(id)
                    If contact IsNot Nothing Then DeleteContact(contact)
                Next
                Return String.Empty
            Case "DisableContact", "EnableContact"
                For Each id As String In IdList(Argument(p, "contactIdList"))
                    Dim contact As XElement = FindContact(id)
                    If contact IsNot Nothing Then contact.SetAttributeValue("disabled", If(name = "DisableContact", "1", "0"))
                Next
                _Data.Save()
                Return String.Empty

            Case "Address_Model_LoadByParent", "Phone_Model_LoadByParent", "EmailAddress_Model_LoadByParent"
                ' A contact's addresses, phones and e-mail addresses are kept in its record as Contact.ToXml
                ' writes them; those of another record (a user's) as records of their own.
                Dim kind As String = name.Substring(0, name.IndexOf("_"c))
                Dim tableId As String = Argument(p, "tableId")
                If tableId = TABLEID_PERSON OrElse tableId = TABLEID_COMPANY Then
                    Dim contact As XElement = Contacts(tableId).FirstOrDefault(Function(c) CStr(c.Attribute("contactId")) = Argument(p, "recordId"))
                    Return ListAnswer(If(contact Is Nothing, Enumerable.Empty(Of XElement)(), contact.Elements().Elements(kind)))
                End If
                Return ListAnswer(_Data.Records(kind).Where(Function(r) CStr(r.Attribute("tableId")) = tableId AndAlso CStr(r.Attribute("recordId")) = Argument(p, "recordId")))

            ' ---- a person and its company ----
            Case "AttachPersonToCompany"
                Dim person As XElement = FindContact(Argument(p, "personId"))
                If person Is Nothing OrElse FindContact(Argument(p, "companyId")) Is Nothing Then Throw New ArgumentException("No such person or company.")
                If Argument(p, "isPrimary") = "1" Then ClearPrimaryPerson(Argument(p, "companyId"))
                person.SetAttributeValue("parentId", Argument(p, "companyId"))
                person.SetAttributeValue("isPrimary", If(Argument(p, "isPrimary") = "1", "1", "0"))
                _Data.Save()
                Return String.Empty
            Case "DeleteCompanyPersonRelation"
                Dim person As XElement = FindContact(Argument(p, "personId"))
                If person IsNot Nothing AndAlso CStr(person.Attribute("parentId")) = Argument(p, "companyId") Then
                    person.SetAttributeValue("parentId", "0")
                    person.SetAttributeValue("isPrimary", "0")
                    _Data.Save()
                End If
                Return String.Empty
            Case "Contact_Move"
                ' The contact moved to another list; a company's persons with it when asked.
                Dim contact As XElement = FindContact(Argument(p, "contactId"))
                If contact Is Nothing OrElse _Data.FindRecord("ContactType", "contactTypeId", Argument(p, "contactTypeId")) Is Nothing Then Throw New ArgumentException("No such contact or list.")
                contact.SetAttributeValue("contactTypeId", Argument(p, "contactTypeId"))
                If Argument(p, "moveChildPersons") = "1" OrElse Argument(p, "moveChildPersons").ToLowerInvariant() = "true" Then
                    For Each person As XElement In Contacts(TABLEID_PERSON).Where(Function(c) CStr(c.Attribute("parentId")) = Argument(p, "contactId"))
                        person.SetAttributeValue("contactTypeId", Argument(p, "contactTypeId"))
                    Next
                End If
                _Data.Save()
                Return String.Empty
            Case "EnablePrimaryContact", "DisablePrimaryContact"
                Dim person As XElement = FindContact(Argument(p, "personId"))
                If person Is Nothing OrElse CStr(person.Attribute("parentId")) <> Argument(p, "companyId") Then Return String.Empty
                If name = "EnablePrimaryContact" Then ClearPrimaryPerson(Argument(p, "companyId"))
                person.SetAttributeValue("isPrimary", If(name = "EnablePrimaryContact", "1", "0"))
                _Data.Save()
                Return String.Empty

            ' ---- user groups and their members ----
            Case "Group_Model_LoadById"
                Return ObjectAnswer(_Data.FindRecord("Group", "groupId", Argument(p, "groupId")))
            Case "User_LoadUsersByGroupId", "User_LoadByGroupId"
                Return ListAnswer(_Data.Records("GroupMember").Where(Function(m) CStr(m.Attribute("groupId")) = Argument(p, "groupId")).
                    Select(Function(m) _Data.FindUser("userId", CStr(m.Attribute("userId")))).Where(Function(u) u IsNot Nothing))
            Case "Group_CheckName"
                ' True when no other group has the name.
                Return (Not _Data.Records("Group").Any(Function(g) CStr(g.Attribute("groupId")) <> Argument(p, "id") AndAlso String.Equals(CStr(g.Attribute("name")), Argument(p, "name"), StringComparison.OrdinalIgnoreCase))).ToString()
            Case "Group_Save"
                Dim group As XElement = FirstObject(Argument(p, "group"))
                Dim existing As XElement = _Data.FindRecord("Group", "groupId", CStr(group.Attribute("groupId")))
                If existing Is Nothing Then
                    group.SetAttributeValue("groupId", _Data.Records("Group").Select(Function(g) CInt(g.Attribute("groupId"))).DefaultIfEmpty(0).Max() + 1)
                    _Data.AddRecord(group)
                    If CInt(Argument(p, "parentId")) > 0 Then _Data.AddRecord(New XElement("GroupRelation", New XAttribute("parentId", Argument(p, "parentId")), New XAttribute("childId", CStr(group.Attribute("groupId")))))
                Else
                    existing.ReplaceWith(group)
                    _Data.Save()
                End If
                Return CStr(group.Attribute("groupId"))
            Case "Group_AddUser"
                If _Data.FindRecord("Group", "groupId", Argument(p, "groupId")) Is Nothing OrElse _Data.FindUser("userId", Argument(p, "userId")) Is Nothing Then Return False.ToString()
                If Not IsGroupMember(Argument(p, "groupId"), Argument(p, "userId")) Then _Data.AddRecord(New XElement("GroupMember", New XAttribute("groupId", Argument(p, "groupId")), New XAttribute("userId", Argument(p, "userId"))))
                Return True.ToString()
            Case "Group_RemoveUser"
                _Data.Records("GroupMember").Where(Function(m) CStr(m.Attribute("groupId")) = Argument(p, "groupId") AndAlso CStr(m.Attribute("userId")) = Argument(p, "userId")).ToList().ForEach(Sub(m) m.Remove())
                _Data.Save()
                Return String.Empty
            Case "Group_Delete"
                Dim id As String = Argument(p, "groupId")
                _Data.Records("Group").Where(Function(g) CStr(g.Attribute("groupId")) = id).
                    Concat(_Data.Records("GroupMember").Where(Function(m) CStr(m.Attribute("groupId")) = id)).
                    Concat(_Data.Records("GroupRelation").Where(Function(r) CStr(r.Attribute("parentId")) = id OrElse CStr(r.Attribute("childId")) = id)).ToList().ForEach(Sub(r) r.Remove())
                _Data.Save()
                Return String.Empty

            Case "Group_Model_LoadAll"
                Return ListAnswer(_Data.Records("Group"))
            Case "Group_InUse"
                ' In use (UseStatus 1) while it has members or groups under it.
                Return If(_Data.Records("GroupMember").Any(Function(m) CStr(m.Attribute("groupId")) = Argument(p, "groupId")) OrElse
                          _Data.Records("GroupRelation").Any(Function(r) CStr(r.Attribute("parentId")) = Argument(p, "groupId")), "1", "0")
            Case "Group_InsertRelation"
                If Not _Data.Records("GroupRelation").Any(Function(r) CStr(r.Attribute("parentId")) = Argument(p, "parentId") AndAlso CStr(r.Attribute("childId")) = Argument(p, "childId")) Then
                    _Data.AddRecord(New XElement("GroupRelation", New XAttribute("parentId", Argument(p, "parentId")), New XAttribute("childId", Argument(p, "childId"))))
                End If
                Return String.Empty
            Case "Group_DeleteRelation"
                _Data.Records("GroupRelation").Where(Function(r) CStr(r.Attribute("parentId")) = Argument(p, "parentId") AndAlso CStr(r.Attribute("childId")) = Argument(p, "childId")).ToList().ForEach(Sub(r) r.Remove())
                _Data.Save()
                Return String.Empty

            ' ---- letter mailing lists and their entries ----
            Case "LetterMailingList_LoadByUserId"
                Return ListAnswer(UserLetterMailingLists(p))
            Case "LetterMailingList_LoadById"
                Return ObjectAnswer(_Data.FindRecord("LetterMailingList", "letterMailingListId", Argument(p, "id")))
            Case "LetterMailingList_CheckName"
                ' True when no other list has the name.
                Return (Not _Data.Records("LetterMailingList").Any(Function(l) CStr(l.Attribute("letterMailingListId")) <> Argument(p, "id") AndAlso String.Equals(CStr(l.Attribute("name")), Argument(p, "name"), StringComparison.OrdinalIgnoreCase))).ToString()
            Case "LetterMailingList_InUse"
                ' In use (UseStatus 1) while it holds entries.
                Return If(LetterMailingListEntries(Argument(p, "id")).Any(), "1", "0")
            Case "LetterMailingList_Save"
                Dim list As XElement = FirstObject(Argument(p, "letterMailingList"))
                Dim existing As XElement = _Data.FindRecord("LetterMailingList", "letterMailingListId", CStr(list.Attribute("letterMailingListId")))
                If existing Is Nothing Then
                    list.SetAttributeValue("letterMailingListId", _Data.Records("LetterMailingList").Select(Function(l) CInt(l.Attribute("letterMailingListId"))).DefaultIfEmpty(0).Max() + 1)
                    _Data.AddRecord(list)
                Else
                    existing.ReplaceWith(list)
                    _Data.Save()
                End If
                Return CStr(list.Attribute("letterMailingListId"))
            Case "LetterMailingList_Delete"
                Dim id As String = Argument(p, "letterMailingListId")
                _Data.Records("LetterMailingList").Where(Function(l) CStr(l.Attribute("letterMailingListId")) = id).Concat(LetterMailingListEntries(id)).ToList().ForEach(Sub(r) r.Remove())
                _Data.Save()
                Return String.Empty
            Case "LoadLetterMailingListEntryByLetterMailingListId"
                Return ListAnswer(LetterMailingListEntries(Argument(p, "letterMailingListId")))
            Case "LoadLetterMailingListEntryById"
                Return ObjectAnswer(_Data.FindRecord("LetterMailingListEntry", "letterMailingListEntryId", Argument(p, "id")))
            Case "DeleteLetterMailingListEntry"
                _Data.Records("LetterMailingListEntry").Where(Function(e) CStr(e.Attribute("letterMailingListEntryId")) = Argument(p, "letterMailingListEntryId")).ToList().ForEach(Sub(e) e.Remove())
                _Data.Save()
                Return String.Empty
        End Select
        Return Nothing
    End Function

    Private Function IsGroupMember(ByVal groupId As String, ByVal userId As String) As Boolean
        Return _Data.Records("GroupMember").Any(Function(m) CStr(m.Attribute("groupId")) = groupId AndAlso CStr(m.Attribute("userId")) = userId)
    End Function


    ''' <summary>
    ''' A level of the address book tree (contact types, user groups, letter mailing lists, saved
    ''' search criteria); Nothing when the level asked is not one of the address book's.
    ''' </summary>
    Private Function AddressBookTreeLevel(ByVal p As Dictionary(Of String, String)) As IEnumerable(Of XElement)
        Dim parentId As String = Argument(p, "parentId")
        Dim parentType As String = Argument(p, "parentType")
        Select Case Argument(p, "nodeType")
            Case NODETYPE_CONTACTTYPEITEM
                Return _Data.Records("ContactType").Select(Function(t) New XElement("ContactTypeItemNode",
                    New XAttribute("id", CStr(t.Attribute("contactTypeId"))), New XAttribute("name", CStr(t.Attribute("description"))),
                    New XAttribute("parent", parentId), New XAttribute("parentNodeType", parentType), New XAttribute("nodeType", NODETYPE_CONTACTTYPEITEM),
                    New XAttribute("hasChildren", "0"), New XAttribute("listIconId", "0"), New XAttribute("companyIconId", "0"),
                    New XAttribute("primaryPersonIconId", "0"), New XAttribute("personIconId", "0"))).ToList()
            Case NODETYPE_GROUP
                Dim groups As IEnumerable(Of XElement)
                If parentType = NODETYPE_GROUP Then
                    groups = _Data.Records("GroupRelation").Where(Function(r) CStr(r.Attribute("parentId")) = parentId).
                        Select(Function(r) _Data.FindRecord("Group", "groupId", CStr(r.Attribute("childId")))).Where(Function(g) g IsNot Nothing)
                Else
                    Dim kind As String = If(parentId = ROOT_LOCALGROUPS, "1", If(parentId = ROOT_ADGROUPS, "0", If(parentId = ROOT_ENTRAIDGROUPS, "3", Nothing)))
                    groups = _Data.Records("Group").Where(Function(g) (kind Is Nothing OrElse CStr(g.Attribute("isLocal")) = kind) AndAlso
                        Not _Data.Records("GroupRelation").Any(Function(r) CStr(r.Attribute("childId")) = CStr(g.Attribute("groupId"))))
                End If
                Return groups.Select(Function(g) New XElement("GroupNode",
                    New XAttribute("id", CStr(g.Attribute("groupId"))), New XAttribute("name", CStr(g.Attribute("name"))),
                    New XAttribute("parent", parentId), New XAttribute("parentNodeType", parentType), New XAttribute("nodeType", NODETYPE_GROUP),
                    New XAttribute("hasChildren", If(_Data.Records("GroupRelation").Any(Function(r) CStr(r.Attribute("parentId")) = CStr(g.Attribute("groupId"))), "1", "0")),
                    New XAttribute("isLocal", CStr(g.Attribute("isLocal"))), New XAttribute("disabled", CStr(g.Attribute("disabled"))))).ToList()
            Case NODETYPE_VIRTUAL
                If parentType <> NODETYPE_VIRTUAL Then Return Nothing
                Select Case parentId
                    Case ROOT_LETTERMAILINGLISTS
                        Return UserLetterMailingLists(p).Select(Function(l) New XElement("LetterMailingListNode",
                            New XAttribute("id", CStr(l.Attribute("letterMailingListId"))), New XAttribute("name", CStr(l.Attribute("name"))),
                            New XAttribute("parent", parentId), New XAttribute("parentNodeType", parentType), New XAttribute("nodeType", NODETYPE_LETTERMAILINGLIST),
                            New XAttribute("hasChildren", "0"), New XAttribute("isShared", CStr(l.Attribute("isShared"))))).ToList()
                    Case ROOT_SEARCHCRITERIA
                        ' The data holds no saved address book search criteria.
                        Return New List(Of XElement)
                End Select
        End Select
        Return Nothing
    End Function

#Region " Contacts "

    ''' <summary>The contacts of the table (7 persons, 8 companies, else both).</summary>
    Private Function Contacts(ByVal tableId As String) As IEnumerable(Of XElement)
        Select Case tableId
            Case TABLEID_PERSON
                Return _Data.Records("Person")
            Case TABLEID_COMPANY
                Return _Data.Records("Company")
            Case Else
                Return _Data.Records("Company").Concat(_Data.Records("Person"))
        End Select
    End Function

    Private Function FindContact(ByVal contactId As String) As XElement
        Return Contacts(String.Empty).FirstOrDefault(Function(c) CStr(c.Attribute("contactId")) = contactId)
    End Function

    ''' <summary>
    ''' A copy of the person with the name of the company it is attached to (companyName), as the
    ''' server's lists give it; a company as it is.
    ''' </summary>
    Private Function WithCompanyName(ByVal contact As XElement) As XElement
        If contact Is Nothing OrElse contact.Name.LocalName <> "Person" Then Return contact
        Dim company As XElement = FindContact(CStr(contact.Attribute("parentId")))
        Dim result As New XElement(contact)
        result.SetAttributeValue("companyName", If(company Is Nothing, "", CStr(company.Attribute("displayName"))))
        Return result
    End Function

    ''' <summary>
    ''' Stores the contact the client sent: a new one (contactId 0) gets the next id and its
    ''' creation stamp, an existing one replaces its record. Answers "id|firstLetter|feedback|logEntryId|logEntryDataId".
    ''' </summary>
    Private Function SaveContact(ByVal contact As XElement, ByVal caller As CallContext) As String
        Dim user As XElement = _Data.FindUser("account", caller.UserName)
        Dim userId As String = If(user Is Nothing, "0", CStr(user.Attribute("userId")))
        Dim now As String = DateTime.UtcNow.ToString("u")
        Dim id As String = CStr(contact.Attribute("contactId"))
        Dim existing As XElement = If(id = "0", Nothing, FindContact(id))
        If existing Is Nothing Then
            id = (Contacts(String.Empty).Select(Function(c) CInt(c.Attribute("contactId"))).DefaultIfEmpty(0).Max() + 1).ToString()
            contact.SetAttributeValue("contactId", id)
            contact.SetAttributeValue("created", now)
            contact.SetAttributeValue("createdBy", userId)
        End If
        Dim displayName As String = If(CStr(contact.Attribute("displayName")), "").Trim()
        Dim firstLetter As String = If(displayName = "", "", displayName.Substring(0, 1).ToUpperInvariant())
        contact.SetAttributeValue("firstLetter", firstLetter)
        contact.SetAttributeValue("lastEdited", now)
        contact.SetAttributeValue("lastEditedBy", userId)
        If existing Is Nothing Then
            _Data.AddRecord(contact)
        Else
            existing.ReplaceWith(contact)
            _Data.Save()
        End If
        Return String.Join("|", id, firstLetter, "", "0", "0")
    End Function

    ''' <summary>Deletes the contact; the persons attached to a deleted company stand alone.</summary>
    Private Sub DeleteContact(ByVal contact As XElement)
        Dim id As String = CStr(contact.Attribute("contactId"))
        For Each person As XElement In Contacts(TABLEID_PERSON).Where(Function(c) CStr(c.Attribute("parentId")) = id)
            person.SetAttributeValue("parentId", "0")
            person.SetAttributeValue("isPrimary", "0")
        Next
        contact.Remove()
        _Data.Save()
    End Sub

    Private Sub ClearPrimaryPerson(ByVal companyId As String)
        For Each person As XElement In Contacts(TABLEID_PERSON).Where(Function(c) CStr(c.Attribute("parentId")) = companyId)
            person.SetAttributeValue("isPrimary", "0")
        Next
    End Sub

    ''' <summary>The ids of a list the client sends (separated by commas, semicolons or spaces).</summary>
    Private Shared Function IdList(ByVal ids As String) As IEnumerable(Of String)
        Return ids.Split(New Char() {","c, ";"c, " "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(i) i.Trim())
    End Function

#End Region

#Region " Letter mailing lists "

    ''' <summary>The letter mailing lists the calling user made or that are shared.</summary>
    Private Function UserLetterMailingLists(ByVal p As Dictionary(Of String, String)) As IEnumerable(Of XElement)
        Return _Data.Records("LetterMailingList")
    End Function

    Private Function LetterMailingListEntries(ByVal letterMailingListId As String) As IEnumerable(Of XElement)
        Return _Data.Records("LetterMailingListEntry").Where(Function(e) CStr(e.Attribute("letterMailingListId")) = letterMailingListId)
    End Function

#End Region

End Class
