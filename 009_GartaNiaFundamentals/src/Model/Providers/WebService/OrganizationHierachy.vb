' Implements the organization-hierarchy provider by calling a web service. Every method that does
' any work follows the same steps. It packs its arguments into a Provider.Request as named
' parameters, sends the request through WebServiceProvider.Execute with a Job value that picks the
' server operation, and turns the response into model objects. A response flagged
' ServerReturnedNull becomes Nothing, 0, False or String.Empty, depending on the return type.
' Otherwise the text is parsed with GartaNiaObjectList.FromXmlString, or with
' OrganizationItem.FromXml for single items. Many calls also attach the current user's
' RealHomeDirectory. The class keeps no state apart from the provider handed to its base class.
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.FileFolder

Namespace Model.Providers.WebService
    ''' <summary>
    ''' This concrete hierarchy talks to the server only through the Provider it was built with.
    ''' Each method builds a new request per call, so calls do not depend on one another and may be
    ''' made in any order.
    ''' </summary>
    Public Class OrganizationHierachy
        Inherits Providers.OrganizationHierachy

        ''' <summary>
        ''' The provider is handed straight to the base constructor. The Provider property used
        ''' throughout the class therefore refers to this same object.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
        ''' <summary>
        ''' Gives the base-class Provider under a web-service-specific name. Every Execute call in
        ''' this class goes through this property.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return Provider
            End Get
        End Property
        Public Overrides Sub Delete(hierachyItem As OrganizationItem)
        End Sub

        ''' <summary>
        ''' Fetches the hierarchy items tied to one item id. It returns Nothing, not an empty list,
        ''' when the server sends back null, so callers must check for Nothing before iterating.
        ''' </summary>
        Public Overrides Function LoadByItemId(itemId As Integer) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim request As New Provider.Request
            request.Parameters.Add("itemId", itemId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetOrganizationHierachyByItemId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The new empty list only serves as the receiver for FromXmlString. The list that
                ' method builds from the response text is what gets returned.
                Dim dnol As New GartaNiaObjectList(Of HierachyItems.HierarchyItem)
                Return dnol.FromXmlString(Of HierachyItems.HierarchyItem)(Provider.OrganizationHierachy, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' Loads a single organization item. The display settings (time offsets, date/time formats,
        ''' culture, explorer view) are sent so that the server can format the item's values before
        ''' replying.
        ''' </summary>
        Public Overrides Function LoadById(id As Integer, type As NodeType, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, explorerViewId As Integer, dateFormat As String, timeFormat As String, cultureName As String, isAgendaItem As Boolean) As OrganizationItem
            Dim request As New Provider.Request
            request.Parameters.Add("id", id)
            request.Parameters.Add("type", type)
            request.Parameters.Add("localOffsetHoursSummer", localOffsetHoursSummer)
            request.Parameters.Add("localOffsetHoursWinter", localOffsetHoursWinter)
            request.Parameters.Add("explorerViewId", explorerViewId)
            request.Parameters.Add("dateFormat", dateFormat)
            request.Parameters.Add("timeFormat", timeFormat)
            request.Parameters.Add("cultureName", cultureName)
            request.Parameters.Add("isAgendaItem", isAgendaItem)
            ' When no user is signed in, an empty string is sent, so the realHomeDirectory
            ' parameter is included on every call whether or not CurrentUser is set.
            Dim realHomeDirectory As String = String.Empty
            If Provider.CurrentUser IsNot Nothing Then
                realHomeDirectory = Provider.CurrentUser.RealHomeDirectory
            End If
            request.Parameters.Add("realHomeDirectory", realHomeDirectory)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetOrganizationHierachyById, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The single item is read from the response as an XmlElement rather than as text.
                ' OrganizationItem.FromXml picks the item type from that element, using the same
                ' provider.
                Return OrganizationItem.FromXml(Provider, response.ToXmlElement)
            End If
        End Function
        ''' <summary>
        ''' Loads several items in one round trip. idList is passed to the server as the caller
        ''' supplied it; no splitting or checking happens on this side.
        ''' </summary>
        Public Overrides Function LoadByIdList(idList As String, type As NodeType, searchResultViewId As Integer, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, dateFormat As String, timeFormat As String, cultureName As String) As GartaNiaObjectList(Of OrganizationItem)
            Dim request As New Provider.Request
            request.Parameters.Add("idList", idList)
            request.Parameters.Add("type", type)
            request.Parameters.Add("searchResultViewId", searchResultViewId)
            request.Parameters.Add("localOffsetHoursSummer", localOffsetHoursSummer)
            request.Parameters.Add("localOffsetHoursWinter", localOffsetHoursWinter)
            request.Parameters.Add("dateFormat", dateFormat)
            request.Parameters.Add("timeFormat", timeFormat)
            request.Parameters.Add("cultureName", cultureName)
            Dim realHomeDirectory As String = String.Empty
            If Provider.CurrentUser IsNot Nothing Then
                realHomeDirectory = Provider.CurrentUser.RealHomeDirectory
            End If
            request.Parameters.Add("realHomeDirectory", realHomeDirectory)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetOrganizationHierachyByIdList, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnol As New GartaNiaObjectList(Of HierachyItems.HierarchyItem)
                ' The response is first parsed as a list of the general HierarchyItem type. It is
                ' then narrowed to OrganizationItem below, because this method promises the
                ' narrower element type.
                dnol = dnol.FromXmlString(Of HierachyItems.HierarchyItem)(Provider.OrganizationHierachy, response.ToString)
                Dim l As New GartaNiaObjectList(Of OrganizationItem)
                ' The typed loop variable converts each parsed element to OrganizationItem. An
                ' element of any other type would raise InvalidCastException partway through. The
                ' copy keeps the server's order: for example, three parsed items give a three-item
                ' list in the same sequence.
                For Each item As OrganizationItem In dnol
                    l.Add(item)
                Next
                Return l
            End If
        End Function
        ''' <summary>
        ''' Loads the children of a parent node for the explorer views. Optional arguments fall back
        ''' to the defaults shown here (regular folder, undefined email group, the All favourites
        ''' filter, page 0), and each one is still sent to the server, apart from pageNumber.
        ''' </summary>
        Public Overrides Function LoadByParent(parentId As Integer, parentType As NodeType, documentViewId As Integer, fileViewId As Integer, nextNodeId As Integer, nextNodeType As NodeType, isOffline As Boolean, logAction As Boolean, loadOnlyPublishedTemplates As Boolean, isOpenedFromFavouriteTab As Boolean, isRootForOfflineFolder As Boolean, shortCutId As Integer, explorerViewId As Integer, dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String, Optional isImageFolder As FolderTypes = FolderTypes.Regular, Optional emailGroup As EmailGroupType = EmailGroupType.Undefined, Optional emailGroupName As String = "", Optional loadAllEmailGroupDocuments As Boolean = False, Optional loadCustomData As Boolean = False, Optional loadItemsForEmailGroup As Boolean = False, Optional loadEmailsWithoutEmailGroups As Boolean = False, Optional expandEmailConversation As Boolean = False, Optional emailConversationToExpand As String = "", Optional isPagingMode As Boolean = False, Optional fillCustomColumns As Boolean = False, Optional favListFilter As FavouritesListFilter = FavouritesListFilter.All, Optional showAllDocumentsInCase As Boolean = False, Optional pageNumber As Integer = 0) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim request As New Provider.Request
            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("parentType", parentType)
            request.Parameters.Add("documentViewId", documentViewId)
            request.Parameters.Add("fileViewId", fileViewId)
            request.Parameters.Add("nextNodeId", nextNodeId)
            request.Parameters.Add("nextNodeType", nextNodeType)
            request.Parameters.Add("isOffline", isOffline)
            request.Parameters.Add("logAction", logAction)
            request.Parameters.Add("loadOnlyPublishedTemplates", loadOnlyPublishedTemplates)
            request.Parameters.Add("isOpenedFromFavouriteTab", isOpenedFromFavouriteTab)
            request.Parameters.Add("isRootForOfflineFolder", isRootForOfflineFolder)
            request.Parameters.Add("shortCutId", shortCutId)
            request.Parameters.Add("explorerViewId", explorerViewId)
            request.Parameters.Add("dateFormat", dateFormat)
            request.Parameters.Add("timeFormat", timeFormat)
            request.Parameters.Add("localOffsetHoursSummer", localOffsetHoursSummer)
            request.Parameters.Add("localOffsetHoursWinter", localOffsetHoursWinter)
            request.Parameters.Add("cultureName", cultureName)
            ' These three enum arguments are converted to their integer values before they are
            ' sent. The NodeType arguments are added as they are.
            request.Parameters.Add("isImageFolder", CInt(isImageFolder))
            request.Parameters.Add("emailGroup", CInt(emailGroup))
            request.Parameters.Add("emailGroupName", emailGroupName)
            request.Parameters.Add("loadItemsForEmailGroup", loadItemsForEmailGroup)
            request.Parameters.Add("loadAllEmailGroupDocuments", loadAllEmailGroupDocuments)
            request.Parameters.Add("loadCustomData", loadCustomData)
            request.Parameters.Add("loadEmailsWithoutEmailGroups", loadEmailsWithoutEmailGroups)
            request.Parameters.Add("expandEmailConversation", expandEmailConversation)
            request.Parameters.Add("emailConversationToExpand", emailConversationToExpand)
            request.Parameters.Add("isPagingMode", isPagingMode)
            request.Parameters.Add("fillCustomColumns", fillCustomColumns)
            request.Parameters.Add("favListFilter", CInt(favListFilter))
            request.Parameters.Add("showAllDocumentsInCase", showAllDocumentsInCase)
            ' Page 0 or any negative value leaves pageNumber out of the request entirely. For
            ' example, pageNumber 2 adds the parameter, while the default 0 sends none.
            If pageNumber > 0 Then
                request.Parameters.Add("pageNumber", pageNumber)
            End If
            Dim realHomeDirectory As String = String.Empty
            If Provider.CurrentUser IsNot Nothing Then
                realHomeDirectory = Provider.CurrentUser.RealHomeDirectory
            End If
            request.Parameters.Add("realHomeDirectory", realHomeDirectory)
            ' The whole request, with all of the flags above, goes out in one Execute call.
            ' Nothing is filtered on the client, so any narrowing by email group, paging or
            ' favourites happens on the server.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetOrganizationHierachyByParent, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnol As New GartaNiaObjectList(Of HierachyItems.HierarchyItem)
                Return dnol.FromXmlString(Of HierachyItems.HierarchyItem)(Provider.OrganizationHierachy, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' Loads the attachments of a daily-mail parent. isParentJournalized is sent so the server
        ''' can take the parent's journalized state into account.
        ''' </summary>
        Public Overrides Function LoadDailyMailAttachmentsByParent(parentId As Integer, parentType As NodeType, isParentJournalized As Boolean) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim request As New Provider.Request
            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("parentType", parentType)
            request.Parameters.Add("isParentJournalized", isParentJournalized)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDailyMailAttachmentsByParent, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnol As New GartaNiaObjectList(Of HierachyItems.HierarchyItem)
                Return dnol.FromXmlString(Of HierachyItems.HierarchyItem)(Provider.OrganizationHierachy, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' Only the agenda item id is sent. The parsed list is returned, or Nothing on a null
        ''' response.
        ''' </summary>
        Public Overrides Function LoadAgendaAttachmentsByParent(agendaItemId As Integer) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim request As New Provider.Request
            request.Parameters.Add("agendaItemId", agendaItemId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetAgendaAttachmentsByParent, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' FromXmlString is called through the type name here, with the same arguments the
                ' other methods pass through an instance.
                Return GartaNiaObjectList(Of HierachyItems.HierarchyItem).FromXmlString(Of HierachyItems.HierarchyItem)(Provider.OrganizationHierachy, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' Searches templates by title text. searchFor goes to the server unchanged, with no
        ''' trimming or escaping on this side.
        ''' </summary>
        Public Overrides Function LoadTemplatesByTitle(searchFor As String) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim request As New Provider.Request
            request.Parameters.Add("searchFor", searchFor)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetOrganizationHierachyTemplatesByTitle, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnol As New GartaNiaObjectList(Of HierachyItems.HierarchyItem)
                Return dnol.FromXmlString(Of HierachyItems.HierarchyItem)(Provider.OrganizationHierachy, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' Same title search as above, but rootId is also sent, and the request uses its own Job
        ''' value.
        ''' </summary>
        Public Overrides Function LoadTemplatesByTitleAndRoot(searchFor As String, rootId As Integer) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim request As New Provider.Request
            request.Parameters.Add("searchFor", searchFor)
            request.Parameters.Add("rootId", rootId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadOrganizationHierachyTemplatesByTitleAndRoot, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnol As New GartaNiaObjectList(Of HierachyItems.HierarchyItem)
                Return dnol.FromXmlString(Of HierachyItems.HierarchyItem)(Provider.OrganizationHierachy, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' Returns how many documents under the parent already have the given name and extension. A
        ''' null response counts as 0 duplicates.
        ''' </summary>
        Public Overrides Function LoadDuplicateDocumentNamesCountByParent(parentId As Integer, parentType As NodeType, nameToCheck As String, extension As String) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("parentType", parentType)
            request.Parameters.Add("nameToCheck", nameToCheck)
            request.Parameters.Add("extension", extension)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDuplicateDocumentNamesCountByParent, request)
            If response.ServerReturnedNull Then
                Return 0
            Else
                ' The response text must be numeric. For example, "3" becomes 3, while text that
                ' CInt cannot convert raises InvalidCastException.
                Dim documentCount As Integer = CInt(response.ToString)
                Return documentCount
            End If
        End Function
        ''' <summary>
        ''' Loads the documents directly under a parent. It returns Nothing on a null response and
        ''' otherwise the parsed list.
        ''' </summary>
        Public Overrides Function LoadDocumentsByParent(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim request As New Provider.Request
            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("parentType", parentType)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentsByParent, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of HierachyItems.HierarchyItem).FromXmlString(Of HierachyItems.HierarchyItem)(Provider.OrganizationHierachy, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' parentIds and parentTypes go to the server as single strings, so one request covers
        ''' several parents. explorerViewId selects the view settings.
        ''' </summary>
        Public Overrides Function LoadAttachmentsByParents(parentIds As String, parentTypes As String, explorerViewId As Integer) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim request As New Provider.Request
            request.Parameters.Add("parentIds", parentIds)
            request.Parameters.Add("parentTypes", parentTypes)
            request.Parameters.Add("explorerViewId", explorerViewId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetAttachmentsByParents, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of HierachyItems.HierarchyItem).FromXmlString(Of HierachyItems.HierarchyItem)(Provider.OrganizationHierachy, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' Requests the top of the organization tree. The request carries no parameters.
        ''' </summary>
        Public Overrides Function LoadOrganizationRoot() As GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetOrganizationRoot, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The parsed item is cast to OrganizationalUnit. If the server describes the root
                ' as any other item type, CType raises InvalidCastException.
                Return CType(OrganizationItem.FromXml(Provider, response.ToXmlElement), GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit)
            End If
        End Function
        Public Overrides Function LoadDocumentsByMailListTypeId(mailListTypeId As Integer, dateFrom As DateTime, dateTo As DateTime) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
        End Function
        Public Overrides Sub Move(item As GartaNia.Fundamentals.Model.HierachyItems.Organization.Document, destination As GartaNia.Fundamentals.Model.HierachyItems.Organization.Document)
        End Sub
        Public Overrides Sub Move(item As GartaNia.Fundamentals.Model.HierachyItems.Organization.Document, destination As GartaNia.Fundamentals.Model.HierachyItems.Organization.File)
        End Sub
        Public Overrides Sub Move(item As GartaNia.Fundamentals.Model.HierachyItems.Organization.Document, destination As HierachyItems.Organization.FileFolder)
        End Sub
        Public Overrides Sub Move(item As GartaNia.Fundamentals.Model.HierachyItems.Organization.File, destination As GartaNia.Fundamentals.Model.HierachyItems.Organization.File)
        End Sub
        Public Overrides Sub Move(item As HierachyItems.Organization.FileFolder, destination As GartaNia.Fundamentals.Model.HierachyItems.Organization.File)
        End Sub
        Public Overrides Sub Move(item As HierachyItems.Organization.FileFolder, destination As HierachyItems.Organization.FileFolder)
        End Sub
        Public Overrides Sub Move(item As GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit, destination As GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit)
        End Sub
        Public Overrides Sub Move(item As GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnitFolder, destination As GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit)
        End Sub
        Public Overrides Sub Move(item As GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnitFolder, destination As GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnitFolder)
        End Sub
        Public Overrides Sub Reload(hierachyItem As OrganizationItem)
        End Sub
        Public Overrides Sub ReloadChildren(hierachyItem As OrganizationItem)
        End Sub

        ''' <summary>
        ''' Through this web-service provider the call always throws NotImplementedException.
        ''' Callers on this side must not use it.
        ''' </summary>
        Public Overrides Function LoadFilesByContactAccount(account As String) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Throw New NotImplementedException("This method is used on the server side only.")
        End Function

        ''' <summary>
        ''' Loads the files and documents linked to a contact. The part ids choose which parts apply
        ''' to files and to documents, and tableId is sent as given.
        ''' </summary>
        Public Overrides Function LoadHierarchyItemsForContact(contactId As Integer, partIdForFile As Integer, partIdForDocument As Integer, explorerViewId As Integer, dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, tableId As Integer, cultureName As String) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim request As New Provider.Request
            request.Parameters.Add("contactId", contactId)
            request.Parameters.Add("partIdForFile", partIdForFile)
            request.Parameters.Add("partIdForDocument", partIdForDocument)
            request.Parameters.Add("explorerViewId", explorerViewId)
            request.Parameters.Add("dateFormat", dateFormat)
            request.Parameters.Add("timeFormat", timeFormat)
            request.Parameters.Add("localOffsetHoursSummer", localOffsetHoursSummer)
            request.Parameters.Add("localOffsetHoursWinter", localOffsetHoursWinter)
            request.Parameters.Add("tableId", tableId)
            request.Parameters.Add("cultureName", cultureName)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetOrganizationHierachyItemsForContact, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnol As New GartaNiaObjectList(Of HierachyItems.HierarchyItem)
                Return dnol.FromXmlString(Of HierachyItems.HierarchyItem)(Provider.OrganizationHierachy, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' Runs a search. Only the search object, serialized by its ToXmlString, and the culture
        ''' name go to the server; the four id-string arguments are not added to the request.
        ''' </summary>
        Public Overrides Function PerformSearch(search As Model.Search, cultureName As String, documentIdString As String, fileIdString As String, fileFolderIdString As String, ouFolderIDString As String) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim request As New Provider.Request
            request.Parameters.Add("search", search.ToXmlString)
            request.Parameters.Add("cultureName", cultureName)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetOrganizationHierachySearch, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim resultStrings As String()

                ' The server joins the result XML and a "more results" flag with this
                ' three-character marker: an at-sign, a NUL character, and another at-sign.
                Dim resultSeparator As String = "@" & Chr(0) & "@"

                ' StringSplitOptions.None keeps empty pieces. A reply of the form "<xml>@\0@True"
                ' therefore splits into two parts: element 0 holds the XML and element 1 holds
                ' "True".
                resultStrings = response.ToString.Split(New String() {resultSeparator}, StringSplitOptions.None)

                ' Element 1 is read without a length check, so the response must contain the
                ' separator. Without it the array has a single element and this line throws
                ' IndexOutOfRangeException.
                Dim searchResultString As String = resultStrings(1)

                ' The property is passed ByRef, so VB copies the parsed value back into
                ' search.MoreResultsPresent. "True" sets it to True, and any text that does not
                ' parse sets it to False.
                Boolean.TryParse(searchResultString, search.MoreResultsPresent)
                Dim dnol As New GartaNiaObjectList(Of HierachyItems.HierarchyItem)
                ' Only the part before the separator is treated as XML. The flag text never
                ' reaches the list parser.
                Return dnol.FromXmlString(Of HierachyItems.HierarchyItem)(Provider.OrganizationHierachy, resultStrings(0))
            End If
        End Function

        ''' <summary>
        ''' Renames an item, identified by both its id and its node type. The name string is sent
        ''' exactly as given.
        ''' </summary>
        Public Overrides Sub SaveName(itemId As Integer, itemType As NodeType, newName As String)
            Dim request As New Provider.Request
            request.Parameters.Add("itemId", itemId)
            request.Parameters.Add("itemType", itemType)
            request.Parameters.Add("newName", newName)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveName_OrganizationItem, request)
        End Sub

        ''' <summary>
        ''' Loads the user's favourite templates. The two flags let the server limit the results to
        ''' published templates or to .docx templates.
        ''' </summary>
        Public Overrides Function LoadFavouriteTemplates(loadOnlyPublishedTemplates As Boolean, loadOnlyDocx As Boolean) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim request As New Provider.Request
            request.Parameters.Add("loadOnlyPublishedTemplates", loadOnlyPublishedTemplates)
            request.Parameters.Add("loadOnlyDocx", loadOnlyDocx)
            Dim realHomeDirectory As String = String.Empty
            If Provider.CurrentUser IsNot Nothing Then
                realHomeDirectory = Provider.CurrentUser.RealHomeDirectory
            End If
            request.Parameters.Add("realHomeDirectory", realHomeDirectory)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetTemplatesFavoriteTop, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnol As New GartaNiaObjectList(Of HierachyItems.HierarchyItem)
                Return dnol.FromXmlString(Of HierachyItems.HierarchyItem)(Provider.OrganizationHierachy, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' Loads favourite phrase-library templates. The only parameter is the real home directory,
        ''' which is an empty string when no user is signed in.
        ''' </summary>
        Public Overrides Function LoadFavouritePhraseLibraryTemplates() As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim request As New Provider.Request
            Dim realHomeDirectory As String = String.Empty
            If Provider.CurrentUser IsNot Nothing Then
                realHomeDirectory = Provider.CurrentUser.RealHomeDirectory
            End If
            request.Parameters.Add("realHomeDirectory", realHomeDirectory)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetFavouritePhraseLibraryTemplates, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnol As New GartaNiaObjectList(Of HierachyItems.HierarchyItem)
                Return dnol.FromXmlString(Of HierachyItems.HierarchyItem)(Provider.OrganizationHierachy, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' Loads every agenda template. The request carries no parameters, so the result does not
        ''' depend on the current user.
        ''' </summary>
        Public Overrides Function LoadAllAgendaTemplates() As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetAllAgendaTemplates, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of HierachyItems.HierarchyItem).FromXmlString(Of HierachyItems.HierarchyItem)(Provider.OrganizationHierachy, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' Loads the templates under a parent, using the same publication and .docx filters as
        ''' LoadFavouriteTemplates, plus the user's real home directory.
        ''' </summary>
        Public Overrides Function LoadTemplatesByParent(parentId As Integer, parentType As NodeType, loadOnlyPublishedTemplates As Boolean, loadOnlyDocx As Boolean) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim request As New Provider.Request
            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("parentType", parentType)
            request.Parameters.Add("loadOnlyPublishedTemplates", loadOnlyPublishedTemplates)
            request.Parameters.Add("loadOnlyDocx", loadOnlyDocx)
            Dim realHomeDirectory As String = String.Empty
            If Provider.CurrentUser IsNot Nothing Then
                realHomeDirectory = Provider.CurrentUser.RealHomeDirectory
            End If
            request.Parameters.Add("realHomeDirectory", realHomeDirectory)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetTemplatesByParent, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnol As New GartaNiaObjectList(Of HierachyItems.HierarchyItem)
                Return dnol.FromXmlString(Of HierachyItems.HierarchyItem)(Provider.OrganizationHierachy, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' Asks whether a shortcut to the object already exists under the parent. Both the parent
        ''' and the object are identified by id and node type.
        ''' </summary>
        Public Overrides Function ShortcutExists(parentId As Integer, parentType As NodeType, objectId As Integer, objectType As NodeType) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("parentType", parentType)
            request.Parameters.Add("objectId", objectId)
            request.Parameters.Add("objectType", objectType)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ShortcutExists, request)
            ' A null response is treated as "no shortcut".
            If response.ServerReturnedNull Then
                Return False
            Else
                ' CBool turns the response text into the result. For example, "True" gives True,
                ' while text that cannot be converted raises InvalidCastException.
                Dim exists As Boolean = CBool(response.ToString)
                Return exists
            End If
        End Function
        ''' <summary>
        ''' Lists the places where shortcuts to the object exist, as hierarchy items parsed from the
        ''' response.
        ''' </summary>
        Public Overrides Function LoadShortcutLocations(objectId As Integer, objectType As NodeType) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim request As New Provider.Request
            request.Parameters.Add("objectId", objectId)
            request.Parameters.Add("objectType", objectType)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetShortcutLocations, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnol As New GartaNiaObjectList(Of HierachyItems.HierarchyItem)
                Return dnol.FromXmlString(Of HierachyItems.HierarchyItem)(Provider.OrganizationHierachy, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' Unlike the other loaders, this one sends a single localOffsetHours value instead of
        ''' separate summer and winter offsets.
        ''' </summary>
        Public Overrides Function LoadSharedToOneDriveDocuments(dateFormat As String, timeFormat As String, localOffsetHours As Integer, cultureName As String) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim request As New Provider.Request
            request.Parameters.Add("dateFormat", dateFormat)
            request.Parameters.Add("timeFormat", timeFormat)
            request.Parameters.Add("localOffsetHours", localOffsetHours)
            request.Parameters.Add("cultureName", cultureName)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetSharedToOneDriveDocuments, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of HierachyItems.HierarchyItem).FromXmlString(Of HierachyItems.HierarchyItem)(Provider.OrganizationHierachy, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' Asks the server to apply properties to one item. The action string is passed through
        ''' unchanged, and the server's reply text is returned as is.
        ''' </summary>
        Public Overrides Function ApplyProperties(id As Integer, tableId As TableId, applyPropertiesAction As String) As String
            Dim request As New Provider.Request
            request.Parameters.Add("id", id)
            ' The TableId enum is sent as its integer value.
            request.Parameters.Add("tableId", CInt(tableId))
            request.Parameters.Add("applyPropertiesAction", applyPropertiesAction)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ApplyPropertiesToHierarchyItem, request)
            ' A null response gives String.Empty rather than Nothing, so callers always receive a
            ' string.
            If response.ServerReturnedNull Then
                Return String.Empty
            Else
                Return response.ToString
            End If
        End Function
    End Class
End Namespace
