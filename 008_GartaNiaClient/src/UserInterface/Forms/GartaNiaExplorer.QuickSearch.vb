' Resolves typed text, read as either a number or an identity, to a document or a file. A single
' match is handled directly: the explorer navigates to it, opens its properties, or hands it to a
' dedicated locate routine. When an identity matches several records, the search panel is
' prefilled with a free-text search and the records are listed. The documentSearch branch takes
' precedence over fileSearch, and if neither flag is set nothing happens and True is returned. A
' RunningProcess progress indicator runs from entry until each exit. False means nothing usable
' was found, the user answered Yes on the file permission prompt, or an exception occurred; paths
' that only show a message return True.
Imports GartaNia.Client.App
Imports GartaNia.Client.CommonFunctions
Imports System.Windows.Forms
Imports DevComponents.Editors.IntegerInput
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar.SuperGrid.Style
Imports System.Linq
Imports GartaNia.Client.UserInterface.Search
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.QA

Namespace UserInterface.Forms

    Partial Public Class GartaNiaExplorer
        Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase
        Implements IMessageFilter
        Implements IHiddableForm
        Implements IHotKeysDefinable

#Region "Member variables"

#End Region

#Region "Declarations"

#End Region

#Region "Methods"

#Region "Search"

        ''' <summary>
        ''' identitySearch chooses LoadByIdentity over the number lookup. askQickSearch only changes
        ''' the file-permission prompt. isSearchtabMode decides whether several identity matches go
        ''' to the search tab or to ParentFileControl.
        ''' </summary>
        Private Function QuickSearch(ByVal documentSearch As Boolean, ByVal fileSearch As Boolean, ByVal identitySearch As Boolean, ByVal searchData As String, Optional ByVal askQickSearch As Boolean = False, Optional ByVal isSearchtabMode As Boolean = True) As Boolean
            ' Starts as True and is set to False only when no record is found, or when the user
            ' answers Yes on the file-permission prompt.
            Dim returnValue As Boolean = True
            Dim searchText As String = searchData

            ' Starts as an empty list and is replaced by the tree path once a viewable document is
            ' found.
            Dim foundObjects As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)

            ' The indicator is started before any database lookup, so it shows during the loads.
            ' Each exit path calls EndIfProgressRunning, and the outer Finally calls it again.
            Dim runningProcess As New RunningProcess(Label.GetLabel("@Search_Searching"), Nothing, True)
            runningProcess.StartProgress(False)
            Try
                Dim document As Fundamentals.Model.Document = Nothing
                If (documentSearch) Then
                    If identitySearch Then
                        ' The raw text is tried first. The retry runs only when that lookup
                        ' returns an empty list, not Nothing; it uses the value EncryptData
                        ' returns for the text with hyphens removed. For example, "12-34" with no
                        ' raw match is retried with EncryptData("1234"). If the first call returns
                        ' Nothing, there is no retry, document stays Nothing and the method
                        ' returns False.
                        Dim documentList As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Document) = Fundamentals.Model.Document.LoadByIdentity(My.MyApplication.Provider, searchText)
                        If (documentList IsNot Nothing AndAlso documentList.Count = 0) Then
                            documentList = Fundamentals.Model.Document.LoadByIdentity(My.MyApplication.Provider, Fundamentals.Functions.Password.EncryptData(searchText.Replace("-", "")))
                        End If

                        If (documentList IsNot Nothing) Then
                            ' Several matches are not navigated to. Each is converted to a
                            ' HierarchyItem so they can be shown as a result list.
                            If (documentList.Count > 1) Then
                                Dim returnList As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.HierachyItems.HierarchyItem)
                                For Each doc As Fundamentals.Model.Document In documentList
                                    returnList.Add(Fundamentals.Model.HierachyItems.HierarchyItem.ConvertOUObjectToHierarchyItem(Common.MyApplication.Provider, doc))
                                Next

                                ' Outside search-tab mode the list is handed to ParentFileControl
                                ' and its items view. The search-panel preparation below still
                                ' runs, but the tab switch and the listing are skipped.
                                If Not isSearchtabMode AndAlso returnList IsNot Nothing AndAlso ParentFileControl IsNot Nothing Then
                                    If returnList.Count > 0 Then
                                        ShowSearchResultsView()
                                    End If
                                    ParentFileControl.RunQuickSearch(searchText, True, returnList, True)
                                    RefreshItemsView(returnList)
                                End If

                                ' The Try/Finally pairs SuspendSearchPanelLayout with
                                ' ResumeSearchPanelLayout. Layout is therefore resumed on the
                                ' Return True below and on any exception.
                                Try
                                    If isSearchtabMode Then
                                        My.Application.GartaNiaExplorer.SuspendSearchPanelLayout()
                                    End If
                                    If My.Application.GartaNiaExplorer.StartButton.Expanded = True Then
                                        My.Application.GartaNiaExplorer.StartButton.Expanded = False
                                    End If
                                    If isSearchtabMode Then
                                        ' Raising the search button's click happens before
                                        ' SearchFilterFlowControl is tested, because the test that
                                        ' follows depends on the tab having been activated.
                                        My.Application.GartaNiaExplorer.SearchButtonItem.RaiseClick()
                                    End If

                                    ' When the control is still Nothing, only the message is
                                    ' shown. Control then leaves the Try and reaches the Count = 1
                                    ' check, which fails for several matches. document stays
                                    ' Nothing and the method returns False.
                                    If My.Application.GartaNiaExplorer.SearchFilterFlowControl Is Nothing Then
                                        MsgBox(Label.GetLabel("@General_ActivateSearchTab"),
                                                MsgBoxStyle.Exclamation,
                                                "GartaNia")
                                    Else

                                        If isSearchtabMode Then
                                            My.Application.GartaNiaExplorer.SearchFilterFlowControl.SelectDocumentTabItem()
                                            My.Application.GartaNiaExplorer.SearchFilterFlowControl.ClearFilters()
                                        End If

                                        ' The criteria reuse the flow control's last search
                                        ' preference, so the user's previous filter set and
                                        ' explorer view carry over into this search.
                                        Dim searchcriteria As Fundamentals.Model.SearchCriteria = Fundamentals.Model.SearchCriteria.Create(My.MyApplication.Provider)
                                        searchcriteria.SearchPreference = My.Application.GartaNiaExplorer.SearchFilterFlowControl.LastSearchPreference
                                        Dim explorerViewId As Integer = 0
                                        If searchcriteria.SearchPreference IsNot Nothing Then
                                            explorerViewId = searchcriteria.SearchPreference.ExplorerViewId
                                            If searchcriteria.SearchPreference.SearchFilters IsNot Nothing Then
                                                Dim textFreeTextExists As Boolean = False
                                                ' The free-text filter receives the search text, OU
                                                ' option filters keep their values, and every other
                                                ' filter is cleared. Only the filter objects change
                                                ' inside the loop; nothing is added to the
                                                ' collection until after it.
                                                For Each filter As Fundamentals.Model.SearchFilter.SearchFilterItem In searchcriteria.SearchPreference.SearchFilters.Keys
                                                    If TypeOf filter Is Fundamentals.Model.SearchFilter.SearchFilterTextFreeText Then
                                                        textFreeTextExists = True
                                                        CType(filter, Fundamentals.Model.SearchFilter.SearchFilterTextFreeText).Text = searchText
                                                    ElseIf Not TypeOf (filter) Is Fundamentals.Model.SearchFilter.SearchFilterOUOptions Then
                                                        filter.Clear()
                                                    End If

                                                Next

                                                ' When no free-text filter exists, one is appended.
                                                ' Its FilterPosition equals the current filter
                                                ' count, so with three filters present the new one
                                                ' gets position 3.
                                                If textFreeTextExists = False Then
                                                    Dim searchFilterTextFreeText As Fundamentals.Model.SearchFilter.SearchFilterTextFreeText = Fundamentals.Model.SearchFilter.SearchFilterTextFreeText.Create(My.MyApplication.Provider)
                                                    searchFilterTextFreeText.Text = searchText
                                                    'Assume removable
                                                    searchFilterTextFreeText.Removable = True
                                                    searchFilterTextFreeText.FilterPosition = searchcriteria.SearchPreference.SearchFilters.Count
                                                    searchcriteria.SearchPreference.SearchFilters.Add(searchFilterTextFreeText, True)
                                                End If

                                                ' Turns the reused preference into a plain document
                                                ' text search: start node 0 of type OuFolder, no
                                                ' title or description text, not phonetic, not
                                                ' detailed. Only documents are searched, so
                                                ' SearchText and the filters drive the result.
                                                searchcriteria.SearchCriteriaId = -1
                                                searchcriteria.SearchPreference.StartInNodeId = 0
                                                searchcriteria.SearchPreference.StartInNodeType = Fundamentals.Enums.NodeType.OuFolder
                                                searchcriteria.SearchPreference.SearchText = searchText
                                                searchcriteria.SearchPreference.SearchTitle = ""
                                                searchcriteria.SearchPreference.SearchDescription = ""
                                                searchcriteria.SearchPreference.SearchFiles = False
                                                searchcriteria.SearchPreference.SearchDocuments = True
                                                searchcriteria.SearchPreference.SearchFileFolders = False
                                                searchcriteria.SearchPreference.SearchOuFolders = False
                                                searchcriteria.SearchPreference.Phonetic = False
                                                searchcriteria.SearchPreference.UseDetailedSearch = False
                                                searchcriteria.SearchCriteriaType = Fundamentals.Enums.SearchCriteriaType.Document
                                                searchcriteria.SearchPreference.SearchCriteriaType = Fundamentals.Enums.SearchCriteriaType.Document
                                            End If

                                        End If

                                        ' Runs even when LastSearchPreference was Nothing. In that
                                        ' case the new criteria go in without the adjustments
                                        ' above and explorerViewId stays 0.
                                        Call My.Application.GartaNiaExplorer.SearchFilterFlowControl.InitializeSearchControlWithSearchTemplate(searchcriteria, Nothing)
                                        Dim listExplorer As Fundamentals.Model.Explorers.ExplorerView = Fundamentals.Model.Explorers.ExplorerView.LoadById(Common.MyApplication.Provider, explorerViewId, True)

                                        ' Only search-tab mode lists the matches in the search
                                        ' explorer. In the other mode they were already given to
                                        ' ParentFileControl.
                                        If isSearchtabMode Then
                                            My.Application.GartaNiaExplorer.SearchButtonItem.Checked = True
                                            Call My.Application.GartaNiaExplorer.ShowFoundHierarhyItemsInListSearchExplorer(returnList, False, listExplorer, True)
                                        End If

                                        runningProcess.EndIfProgressRunning()
                                        ' Returning here still runs both Finally blocks: layout is
                                        ' resumed and the progress indicator is ended again.
                                        Return True
                                    End If
                                Finally
                                    If isSearchtabMode Then
                                        My.Application.GartaNiaExplorer.ResumeSearchPanelLayout()
                                    End If
                                End Try


                            End If

                            ' Exactly one identity match continues into the same single-document
                            ' handling as a number search. Zero matches leave document Nothing.
                            If (documentList.Count = 1) Then
                                document = documentList(0)
                            End If
                        End If

                    Else
                        document = Fundamentals.Model.Document.LoadDocumentsByNumber(My.MyApplication.Provider, searchText, True)
                    End If

                    ' Each special case returns True after its own routine or message: templates,
                    ' deleted or discarded documents, mail lists, non-journalized daily mail, and
                    ' agenda items without a file. The checks run in that order, so a deleted
                    ' mail-list document reports the deletion.
                    If (document IsNot Nothing) Then
                        If (document.Type = Fundamentals.Enums.DocumentType.Template) Then
                            Dim message As String = Label.GetLabel("@General_TemplateCannotBeLocated", document.Title)
                            runningProcess.EndIfProgressRunning()
                            MsgBox(message, MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"))
                            Return returnValue
                        Else
                            If (document.Deleted OrElse document.InDiscardingRecycleBin) Then
                                QuickSearchShowMsgDocumentDeleted(document, runningProcess)
                                Return returnValue
                            End If

                            If (document.IsDocumentMailList()) Then
                                LocateDocumentAsMailList(runningProcess, document)
                                Return returnValue
                            End If

                            If (document.IsNotJournalizedDailyMailDocument) Then
                                LocateDocumentAsDailyMail(runningProcess, document)
                                Return returnValue
                            End If

                            If document.AgendaItemId > 0 AndAlso document.FileId <= 0 Then
                                runningProcess?.EndIfProgressRunning()
                                ' Agenda item is
                                ' A document attached to an agenda directly under OU with AgendaItemId
                                LocateAgendaItem(document)
                                Return returnValue
                            End If
                        End If


                        ' The parent folder is loaded only for documents whose parent is a Folder.
                        ' It is used twice: to save the email group state and to detect a media
                        ' folder.
                        Dim folder As Fundamentals.Model.FileFolder = Nothing
                        If document.ParentType = Fundamentals.Enums.NodeType.Folder Then
                            folder = Fundamentals.Model.FileFolder.LoadById(My.MyApplication.Provider, document.ParentId, False)
                        End If

                        ' For an email folder, the user's EmailGroup preference is saved for this
                        ' folder and document. This happens before the tree is navigated.
                        If folder IsNot Nothing AndAlso folder.FolderType = Fundamentals.Model.FileFolder.FolderTypes.EmailFolder Then
                            Fundamentals.Model.FileFolder.SaveEmailGroupStateByParentAndDocumentId(Common.MyApplication.Provider, folder.Id, document.Id.ToString, Common.MyApplication.ApplicationUserPreferences.EmailGroup, True)
                        End If


                        ' Viewing needs DocumentList permission plus one of these: being the
                        ' creator, LockStatus permission, an active major version above 0, or the
                        ' OfficeTemplate type. Example: another user's document with DocumentList
                        ' permission but no LockStatus, active major version 0 and a normal type
                        ' stays unviewable and gets the message with its number.
                        Dim hasViewPermission As Boolean = False

                        If (DocumentPermission(document.Id).HasPermission(Fundamentals.Enums.Function.DocumentList) = True) Then
                            If (document.CreatedBy = My.MyApplication.Provider.UserId OrElse DocumentPermission(document.Id).HasPermission(Fundamentals.Enums.Function.LockStatus) = True) Then
                                hasViewPermission = True
                            Else
                                If (document.ActiveVersion IsNot Nothing AndAlso document.ActiveVersion.MajorVersion > 0) Then
                                    hasViewPermission = True
                                Else
                                    If (document.Type = Fundamentals.Enums.DocumentType.OfficeTemplate) Then
                                        hasViewPermission = True
                                    End If
                                End If
                            End If
                        End If


                        If (hasViewPermission) Then

                            Dim showFolderPermission As Boolean = False

                            ' The last element of the path is expected to be the document node
                            ' itself, as the EmailConversation step relies on. An empty or Nothing
                            ' path leaves showFolderPermission False, which leads to the
                            ' no-permission message.
                            foundObjects = Fundamentals.Model.Nodes.NodeBase.GetTreePath(My.MyApplication.Provider, document.Id, Fundamentals.Enums.NodeType.Document, Fundamentals.Enums.NodeType.Document)
                            If (foundObjects IsNot Nothing AndAlso foundObjects.Count <> 0) Then
                                ' Check for permission on Manual Ou and automatic OU
                                showFolderPermission = CheckPermissionsToViewNodeList(foundObjects)
                            End If

                            If showFolderPermission Then

                                ' When OUTree is Nothing, nothing is located and no message is
                                ' shown, and the method still returns True.
                                If OUTree IsNot Nothing Then


                                    ' Clearing the selection and the NodeIsFound flag makes the
                                    ' flag tested after LocateNode reflect only this lookup.
                                    OUTree.DeselectNode(OUTree.SelectedNode)
                                    OUTree.NodeIsFound = False

                                    ' In EmailConversation grouping, the document's CustomData is
                                    ' copied onto the path's last node before LocateNode runs, so
                                    ' the value is already present when the node is placed.
                                    If (Common.MyApplication.ApplicationUserPreferences.EmailGroup = Fundamentals.Enums.EmailGroupType.EmailConversation) Then
                                        If (foundObjects.Last.NodeType = Fundamentals.Enums.NodeType.Document AndAlso foundObjects.Last.Id = document.Id) Then
                                            'Document is found on Email Folder, add CustomData to document node
                                            'Setting it here gives proper sorting order
                                            CType(foundObjects.Last, Fundamentals.Model.Nodes.Document).CustomData = document.CustomData
                                        End If
                                    End If


                                    OUTree.LocateNode(foundObjects, Fundamentals.Enums.NodeType.Document, document.Id)

                                    ' folderType stays Undefined unless a parent folder was
                                    ' loaded, so only documents in a media folder take the
                                    ' LocateMediaItem route.
                                    Dim folderType As Fundamentals.Model.FileFolder.FolderTypes = Fundamentals.Model.FileFolder.FolderTypes.Undefined
                                    If document.ParentType = Fundamentals.Enums.NodeType.Folder AndAlso folder IsNot Nothing Then
                                        folderType = folder.FolderType
                                    End If

                                    ' Media-folder documents go to LocateMediaItem. They skip the
                                    ' explorer panel, ActiveForm and the Organization tab switch.
                                    If folderType = Fundamentals.Model.FileFolder.FolderTypes.MediaFolder Then
                                        LocateMediaItem(document.Id, Fundamentals.Enums.NodeType.Document, False)
                                    Else


                                        If OUTreeExplorer IsNot Nothing Then
                                            If StartButton.Expanded = True Then
                                                StartButton.Expanded = False
                                            End If
                                            ' The grid item is located only if LocateNode reached
                                            ' the node in the tree. Otherwise the user gets the
                                            ' cannot-be-displayed message instead.
                                            If OUTree.NodeIsFound = True Then
                                                OUTreeExplorer.Visible = True
                                                OUTreeExplorer.Focus()
                                                Call LocateGridItem(document.Id, Fundamentals.Enums.NodeType.Document, foundObjects, False, -1)
                                            Else
                                                runningProcess.EndIfProgressRunning()
                                                MsgBox(Label.GetLabel("@General_DocumentCannotBeDisplayed"))
                                            End If
                                        Else
                                            runningProcess.EndIfProgressRunning()
                                            MsgBox(Label.GetLabel("@General_DocumentCannotBeDisplayed"))
                                        End If
                                        ' These run whether the grid item was located or the
                                        ' cannot-be-displayed message was shown.
                                        ActiveForm = Me
                                        OrganizationButtonItem.Checked = True
                                    End If
                                End If
                            Else
                                runningProcess.EndIfProgressRunning()
                                MsgBox(Label.GetLabel("@GartaNiaExplorer_NoPermissionViewFileOrDepartment"), MsgBoxStyle.Information, Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions"))
                            End If
                        Else
                            runningProcess.EndIfProgressRunning()
                            MsgBox(Label.GetLabel("@GartaNiaExplorer_NoPermissionToDocument", document.Number), MsgBoxStyle.Information, Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions"))
                        End If
                    Else
                        ' No match gives False without a message.
                        runningProcess.EndIfProgressRunning()
                        returnValue = False
                    End If

                ElseIf (fileSearch) Then
                    ' The file branch follows the document branch: the same identity lookup with
                    ' the EncryptData retry, and the same several-match handling, but it targets
                    ' the file tab and file criteria.
                    Dim isExists As New Boolean
                    Dim file As Fundamentals.Model.File = Nothing
                    If identitySearch Then
                        Dim fileList As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.File) = Fundamentals.Model.File.LoadByIdentity(My.MyApplication.Provider, searchText)

                        ' As with documents, the retry happens only for an empty list. A Nothing
                        ' result skips it, leaves file Nothing, and leads to the not-found
                        ' handling.
                        If (fileList IsNot Nothing AndAlso fileList.Count = 0) Then
                            fileList = Fundamentals.Model.File.LoadByIdentity(My.MyApplication.Provider, Fundamentals.Functions.Password.EncryptData(searchText.Replace("-", "")))
                        End If

                        If (fileList IsNot Nothing) Then
                            If (fileList.Count > 1) Then
                                Dim returnList As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.HierachyItems.HierarchyItem)
                                For Each fileitem As Fundamentals.Model.File In fileList
                                    returnList.Add(Fundamentals.Model.HierachyItems.HierarchyItem.ConvertOUObjectToHierarchyItem(Common.MyApplication.Provider, fileitem))
                                Next

                                ' Outside search-tab mode the matches go to ParentFileControl. The
                                ' flow-control preparation below still runs.
                                If Not isSearchtabMode AndAlso returnList IsNot Nothing AndAlso ParentFileControl IsNot Nothing Then
                                    If returnList.Count > 0 Then
                                        ShowSearchResultsView()
                                    End If
                                    ParentFileControl.RunQuickSearch(searchText, True, returnList, True)

                                    RefreshItemsView(returnList)
                                End If

                                Try
                                    If isSearchtabMode Then
                                        My.Application.GartaNiaExplorer.SuspendSearchPanelLayout()
                                    End If
                                    If My.Application.GartaNiaExplorer.StartButton.Expanded = True Then
                                        My.Application.GartaNiaExplorer.StartButton.Expanded = False
                                    End If
                                    If isSearchtabMode Then
                                        My.Application.GartaNiaExplorer.SearchButtonItem.RaiseClick()
                                    End If

                                    ' When the control is still Nothing after the message, control
                                    ' reaches the Count = 1 check. That check fails for several
                                    ' matches, so file stays Nothing and the not-found handling
                                    ' runs.
                                    If My.Application.GartaNiaExplorer.SearchFilterFlowControl Is Nothing Then
                                        MsgBox(Label.GetLabel("@General_ActivateSearchTab"),
                                                MsgBoxStyle.Exclamation,
                                                "GartaNia")
                                    Else

                                        If isSearchtabMode Then
                                            My.Application.GartaNiaExplorer.SearchFilterFlowControl.SelectFileTabItem()
                                            My.Application.GartaNiaExplorer.SearchFilterFlowControl.ClearFilters()
                                        End If
                                        Dim searchcriteria As Fundamentals.Model.SearchCriteria = Fundamentals.Model.SearchCriteria.Create(My.MyApplication.Provider)
                                        searchcriteria.SearchPreference = My.Application.GartaNiaExplorer.SearchFilterFlowControl.LastSearchPreference
                                        Dim explorerViewId As Integer = 0
                                        If searchcriteria.SearchPreference IsNot Nothing Then
                                            explorerViewId = searchcriteria.SearchPreference.ExplorerViewId
                                            If searchcriteria.SearchPreference.SearchFilters IsNot Nothing Then
                                                Dim textFreeTextExists As Boolean = False
                                                ' Same filter handling as for documents: the
                                                ' free-text filter gets the text, OU options are
                                                ' kept, and everything else is cleared.
                                                For Each filter As Fundamentals.Model.SearchFilter.SearchFilterItem In searchcriteria.SearchPreference.SearchFilters.Keys
                                                    If TypeOf filter Is Fundamentals.Model.SearchFilter.SearchFilterTextFreeText Then
                                                        textFreeTextExists = True
                                                        CType(filter, Fundamentals.Model.SearchFilter.SearchFilterTextFreeText).Text = searchText
                                                    ElseIf Not TypeOf (filter) Is Fundamentals.Model.SearchFilter.SearchFilterOUOptions Then
                                                        filter.Clear()
                                                    End If

                                                Next

                                                If textFreeTextExists = False Then
                                                    Dim searchFilterTextFreeText As Fundamentals.Model.SearchFilter.SearchFilterTextFreeText = Fundamentals.Model.SearchFilter.SearchFilterTextFreeText.Create(My.MyApplication.Provider)
                                                    searchFilterTextFreeText.Text = searchText
                                                    'Assume removable
                                                    searchFilterTextFreeText.Removable = True
                                                    searchFilterTextFreeText.FilterPosition = searchcriteria.SearchPreference.SearchFilters.Count
                                                    searchcriteria.SearchPreference.SearchFilters.Add(searchFilterTextFreeText, True)
                                                End If

                                                searchcriteria.SearchCriteriaId = -1
                                                searchcriteria.SearchPreference.StartInNodeId = 0
                                                searchcriteria.SearchPreference.StartInNodeType = Fundamentals.Enums.NodeType.OuFolder
                                                searchcriteria.SearchPreference.SearchText = searchText
                                                searchcriteria.SearchPreference.SearchTitle = ""
                                                searchcriteria.SearchPreference.SearchDescription = ""
                                                ' These flags and the File criteria type are the
                                                ' only differences from the document criteria.
                                                searchcriteria.SearchPreference.SearchFiles = True
                                                searchcriteria.SearchPreference.SearchDocuments = False
                                                searchcriteria.SearchPreference.SearchFileFolders = False
                                                searchcriteria.SearchPreference.SearchOuFolders = False
                                                searchcriteria.SearchPreference.Phonetic = False
                                                searchcriteria.SearchPreference.UseDetailedSearch = False
                                                searchcriteria.SearchCriteriaType = Fundamentals.Enums.SearchCriteriaType.File
                                                searchcriteria.SearchPreference.SearchCriteriaType = Fundamentals.Enums.SearchCriteriaType.File
                                            End If

                                        End If

                                        Call My.Application.GartaNiaExplorer.SearchFilterFlowControl.InitializeSearchControlWithSearchTemplate(searchcriteria, Nothing)
                                        Dim listExplorer As Fundamentals.Model.Explorers.ExplorerView = Fundamentals.Model.Explorers.ExplorerView.LoadById(Common.MyApplication.Provider, explorerViewId, True)

                                        If isSearchtabMode Then
                                            My.Application.GartaNiaExplorer.SearchButtonItem.Checked = True
                                            Call My.Application.GartaNiaExplorer.ShowFoundHierarhyItemsInListSearchExplorer(returnList, False, listExplorer, True)
                                        End If

                                        runningProcess.EndIfProgressRunning()
                                        ' Leaving here resumes the search-panel layout in the
                                        ' Finally, and the outer Finally ends the progress
                                        ' indicator again.
                                        Return True
                                    End If

                                Finally
                                    If isSearchtabMode Then
                                        My.Application.GartaNiaExplorer.ResumeSearchPanelLayout()
                                    End If
                                End Try
                            End If

                            ' One match continues into the single-file handling. Zero matches
                            ' leave file Nothing.
                            If (fileList.Count = 1) Then
                                file = fileList(0)
                            End If
                        End If
                    Else
                        ' isExists is passed into LoadFilesByNumber, and the not-found handling
                        ' below reads it afterwards.
                        file = Fundamentals.Model.File.LoadFilesByNumber(My.MyApplication.Provider, searchText, isExists)
                    End If
                    If (file IsNot Nothing) Then
                        ' The permission is read first, but a discarded file shows the deleted
                        ' message whatever the permission is.
                        Dim showFileFolderPermission As Boolean = FilePermission(file.Id).HasPermission(Fundamentals.Enums.Function.File_ShowFile)
                        If (file.Discarded) Then
                            QuickSearchShowMsgFileDeleted(file, runningProcess)
                            Return returnValue
                        End If
                        If (showFileFolderPermission = True) Then
                            LocateOrShowPropertyFileSearchResultItem(file.Id, runningProcess)
                        Else
                            runningProcess.EndIfProgressRunning()
                            ' With askQickSearch, answering Yes makes the method return False,
                            ' while No keeps True. Without it, only the information message is
                            ' shown and True is returned.
                            If (askQickSearch = True) Then
                                If (MsgBox(Label.GetLabel("@Search_NoViewPermission", file.Number), MsgBoxStyle.YesNo, Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions")) = MsgBoxResult.Yes) Then
                                    returnValue = False
                                End If
                            Else
                                MsgBox(Label.GetLabel("@GartaNiaExplorer_NoPermissionToSeeFile", file.Number), MsgBoxStyle.Information, Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions"))
                            End If
                        End If
                    Else
                        runningProcess.EndIfProgressRunning()
                        ' When isExists is set, a missing file is reported as a permission
                        ' message with the typed text. Otherwise the method returns False without
                        ' a message.
                        If (isExists = True) Then
                            MsgBox(Label.GetLabel("@GartaNiaExplorer_NoPermissionToSeeFile", searchText), MsgBoxStyle.Information, Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions"))
                        Else
                            returnValue = False
                        End If
                    End If
                End If
                ' Reached by every path that did not return earlier. When neither documentSearch
                ' nor fileSearch is set, this returns True without any action.
                Return returnValue
            Catch ex As System.Exception
                runningProcess.EndIfProgressRunning()
                Dim exceptionMessage As New GartaNia.Client.Forms.ExceptionMessage(ex)
                exceptionMessage.ShowDialog(Me)
            Finally
                ' Runs on every exit, after any earlier EndIfProgressRunning call on the same
                ' path.
                runningProcess.EndIfProgressRunning()
            End Try
        End Function

#End Region

#End Region

    End Class

End Namespace
