' Builds the explorer rows for an email folder into the caller's list. Without
' loadItemsForEmailGroup it is a top-level view of file folders, email groups and their emails;
' with it, it returns the contents of one group or one conversation. The top-level pass loads
' folders and groups first, loads and sorts the parent's documents only when some group needs
' them, then appends each group followed by its emails. For SentDateConversations, emails are
' gathered by subject across all loaded documents, with the per-document EmailAddedToList flag
' letting each email be claimed by only the first group that reaches its subject. Opening a
' conversation calls LoadByParent again with a ChrW(1)-separated key of date period and subject,
' which the group branch splits and resolves by repeating the same gathering.
Imports GartaNia.Fundamentals.Enums.Document
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model.Providers.Database.Helper.Helper
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.DatabaseOperations.Helper
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.FileFolder
Imports system.data.sqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Enums.Explorer
Imports GartaNia.Fundamentals.Enums.MetaForms
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.DatabaseOperations.Explorer
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model.People

Namespace Model.Providers.Database

    Partial Public Class OrganizationHierachy
        Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

#Region "Methoden"


#Region "Explorer Items"


#Region "Load (Email-)folder items by parent"
        ''' <summary>
        ''' Appends rows to oUItemList rather than replacing it, and reports through the ByRef
        ''' sortingAllowed flag. Every item returned by LoadDocumentsByParent and
        ''' LoadDocumentShortCutsByParent is later cast to Organization.Document, so a loader
        ''' returning any other HierarchyItem type would raise an InvalidCastException here.
        ''' </summary>
        Private Sub LoadEmailFolderItemsByParent(ByRef oUItemList As GartaNiaObjectList(Of HierarchyItem),
                                                 columns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor),
                                                 explorerViewRowCount As Integer,
                                                 fieldNameTypeDictionary As Dictionary(Of String, BaseFieldType),
                                                 onlyBuiltInFieldsPresent As Boolean,
                                                 ByRef sortingAllowed As Boolean,
                                                 parentId As Integer,
                                                 parentType As NodeType,
                                                 documentViewId As Integer,
                                                 fileViewId As Integer,
                                                 nextNodeId As Integer,
                                                 nextNodeType As NodeType,
                                                 isOffline As Boolean,
                                                 logAction As Boolean,
                                                 loadOnlyPublishedTemplates As Boolean,
                                                 isOpenedFromFavouriteTab As Boolean,
                                                 isRootForOfflineFolder As Boolean,
                                                 shortCutId As Integer,
                                                 explorerViewId As Integer,
                                                 dateFormat As String,
                                                 timeFormat As String,
                                                 localOffsetHoursSummer As Integer,
                                                 localOffsetHoursWinter As Integer,
                                                 cultureName As String,
                                                 isImageFolder As GartaNia.Fundamentals.Model.FileFolder.FolderTypes,
                                                 emailGroup As EmailGroupType,
                                                 emailGroupName As String,
                                                 loadAllEmailGroupDocuments As Boolean,
                                                 loadCustomData As Boolean,
                                                 loadItemsForEmailGroup As Boolean,
                                                 loadEmailsWithoutEmailGroups As Boolean,
                                                 expandEmailConversation As Boolean,
                                                 emailConversationToExpand As String,
                                                 isPagingMode As Boolean,
                                                 sortingColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor),
                                                 metaFieldList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field),
                                                 builtInFieldList As GartaNiaObjectList(Of BuiltInField))

            ' Every path leaves sortingAllowed False, so the caller never gets column sorting for
            ' these rows; ordering comes from SortEmailList and the grouping below.
            sortingAllowed = False
            ' The working lists are created once and reused: each is emptied with Clear before it
            ' is refilled for the next group or subject.
            Dim fileFolderAndEmailGroupList As New GartaNiaObjectList(Of HierarchyItem)
            Dim documentList As New GartaNiaObjectList(Of HierarchyItem)
            Dim emailGroupDocumentList As New GartaNiaObjectList(Of HierarchyItem)
            Dim emailDocumentListForDate As New GartaNiaObjectList(Of HierarchyItem)
            Dim shortenedEmailList As New GartaNiaObjectList(Of HierarchyItem)
            Dim emailSubjectList As New GartaNiaObjectList(Of String)
            If Not loadItemsForEmailGroup Then
                ' The requested conversation name is normalized with
                ' EmailRemoveLeadingAbbreviations before it is compared with conversation display
                ' names in the expand check further down.
                emailConversationToExpand = EmailRemoveLeadingAbbreviations(emailConversationToExpand)

                ' Folders are added before groups, so the output lists file folders first, then
                ' each email group followed by its own rows.
                fileFolderAndEmailGroupList.AddRange(LoadFileFoldersByParent(parentId, parentType, isRootForOfflineFolder, columns, fieldNameTypeDictionary, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, sortingColumns, metaFieldList, builtInFieldList))
                fileFolderAndEmailGroupList.AddRange(LoadEmailGroupsByParent(parentId, emailGroup))

                ' Documents are loaded only when some group is expanded, when all group documents
                ' are wanted, or for SentDateConversations, which needs them even for collapsed
                ' groups to decide which groups have any emails. Otherwise documentList stays
                ' empty and groups are listed without children.
                If fileFolderAndEmailGroupList.Where(Function(n As HierarchyItem) n.Type = NodeType.DocumentReferenceGroup AndAlso DirectCast(n, Organization.EmailGroup).Expanded).Count > 0 OrElse loadAllEmailGroupDocuments _
                     OrElse emailGroup = EmailGroupType.SentDateConversations Then
                    ' Loads the parent's documents with an empty group name instead of a specific
                    ' one, so one query serves all groups; the shortcuts loaded next are merged
                    ' into the same list.
                    documentList.AddRange(LoadDocumentsByParent(parentId, parentType, documentViewId, fileViewId, nextNodeId, nextNodeType, isOffline, columns, fieldNameTypeDictionary, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, metaFieldList, builtInFieldList, "", emailGroup, 0, False, True, False, isPagingMode, sortingColumns, GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Regular, False, True))

                    documentList.AddRange(LoadDocumentShortCutsByParent(parentId, parentType, documentViewId, columns, fieldNameTypeDictionary, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, metaFieldList, builtInFieldList, "", emailGroup, 0, False, False, sortingColumns, True))

                    ' Sorting happens before grouping, so the order here fixes both the order of
                    ' emails inside each group and which email is first in a conversation, which
                    ' supplies the conversation's id, type, summary and column data.
                    SortEmailList(documentList, explorerViewId, cultureName, sortingColumns)

                    ' For date-based grouping, any document whose EmailGroupName parses as a date
                    ' is relabelled with its period name. Date.TryParse uses the current culture,
                    ' so the stored text must be in a format that culture accepts.
                    If emailGroup = EmailGroupType.SentDate OrElse emailGroup = EmailGroupType.SentDateConversations Then
                        Dim d As New Date
                        Dim userId As Integer
                        If Me.DatabaseProvider.CurrentUser IsNot Nothing Then userId = Me.DatabaseProvider.CurrentUser.UserId
                        For Each documentItem As HierarchyItem In documentList
                            If Date.TryParse(DirectCast(documentItem, Organization.Document).EmailGroupName, d) Then
                                Dim emailGroupDatePeriod As EmailGroupDatePeriod = GartaNia.Fundamentals.Functions.DateTime.DateToEmailGroupDatePeriod(d)
                                DirectCast(documentItem, Organization.Document).EmailGroupName = GartaNia.Fundamentals.Functions.DateTime.EmailGroupDatePeriodToString(emailGroupDatePeriod, Me.DatabaseProvider)
                            End If
                        Next
                    End If
                End If

                ' Non-group items pass straight through. Each email group is handled by the
                ' grouping mode, which decides whether the group row is emitted at all and which
                ' children follow it.
                For Each fileFolderEmailItem As HierarchyItem In fileFolderAndEmailGroupList

                    If fileFolderEmailItem.Type <> NodeType.DocumentReferenceGroup Then
                        oUItemList.Add(fileFolderEmailItem)
                    Else
                        Dim emailGroupItem As GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailGroup = DirectCast(fileFolderEmailItem, GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailGroup)

                        If emailGroup <> EmailGroupType.SentDateConversations Then
                            oUItemList.Add(fileFolderEmailItem)

                            ' Emails join a group when their InEmailGroup equals the group's Id.
                            ' If loadAllEmailGroupDocuments is set, a collapsed group's emails are
                            ' still added, carrying ParentEmailGroupExpanded False.
                            If emailGroupItem.Expanded OrElse loadAllEmailGroupDocuments Then

                                emailGroupDocumentList.Clear()
                                emailGroupDocumentList.AddRange((From email As HierarchyItem In documentList Where DirectCast(email, Organization.Document).InEmailGroup = emailGroupItem.Id))
                                For Each email As GartaNia.Fundamentals.Model.HierachyItems.Organization.Document In emailGroupDocumentList
                                    email.EmailGroupVirtualId = emailGroupItem.Id
                                    email.ParentEmailGroupExpanded = emailGroupItem.Expanded
                                Next
                                oUItemList.AddRange(emailGroupDocumentList)
                            End If
                        Else
                            ' SentDateConversations: first the distinct subjects of emails in this
                            ' group are collected, then every not-yet-claimed email in
                            ' documentList with one of those subjects is pulled in, even if it
                            ' belongs to another group.
                            emailSubjectList.Clear()
                            emailSubjectList.AddRange((From email As HierarchyItem In documentList Where DirectCast(email, Organization.Document).InEmailGroup = emailGroupItem.Id).Select(Function(email) DirectCast(email, Organization.Document).EmailSubject).Distinct)

                            emailDocumentListForDate.Clear()
                            For Each emailSubject As String In emailSubjectList
                                For Each email As GartaNia.Fundamentals.Model.HierachyItems.Organization.Document In documentList
                                    ' EmailAddedToList is the claim marker. Example: group A has a
                                    ' "Budget" email, group B has another "Budget" email and a
                                    ' "Trip" email. Processing A first takes both Budget emails,
                                    ' so B then gathers only Trip.
                                    If email.EmailSubject = emailSubject AndAlso Not email.EmailAddedToList Then
                                        emailDocumentListForDate.Add(email)
                                        email.EmailAddedToList = True
                                    End If
                                Next
                            Next

                            ' A group that gathered no emails is skipped entirely, so it gets no
                            ' row and its empty DisplayName is not replaced with the placeholder
                            ' label.
                            If emailDocumentListForDate.Count = 0 Then Continue For

                            oUItemList.Add(fileFolderEmailItem)

                            ' Conversation rows are built only for an expanded group.
                            ' counterForSorting restarts at 0 for each group, so conversation Ids
                            ' run 1, 2, 3 within a group, and single-email subjects do not advance
                            ' the counter.
                            If emailGroupItem.Expanded Then
                                Dim counterForSorting As Integer = 0
                                For Each oEmailDocumentSubject As String In emailDocumentListForDate.Select(Function(email) DirectCast(email, Organization.Document).EmailSubject).Distinct
                                    Dim emailSubject As String = oEmailDocumentSubject

                                    shortenedEmailList.Clear()
                                    shortenedEmailList.AddRange((From email As HierarchyItem In emailDocumentListForDate Where DirectCast(email, Organization.Document).EmailSubject = emailSubject Select email))

                                    ' A subject with exactly one email is shown as that document
                                    ' itself, with Senders filled in and the empty-brackets label
                                    ' used when no sender text results.
                                    If shortenedEmailList.Count = 1 Then
                                        DirectCast(shortenedEmailList(0), Organization.Document).Senders = EmailListGetSenders(shortenedEmailList)
                                        If String.IsNullOrEmpty(DirectCast(shortenedEmailList(0), Organization.Document).Senders) Then DirectCast(shortenedEmailList(0), Organization.Document).Senders = GartaNia.Fundamentals.Label.GetLabel("@general_emptybrackets", Me.DatabaseProvider)
                                        oUItemList.AddRange(shortenedEmailList)

                                    Else
                                        ' Two or more emails with the same subject collapse into
                                        ' one EmailConversationGroup row named after the subject,
                                        ' or the empty-brackets label for an empty subject.
                                        Dim singleEmail As New GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailConversationGroup(Me.DatabaseProvider)
                                        singleEmail.DisplayName = oEmailDocumentSubject
                                        If String.IsNullOrEmpty(singleEmail.DisplayName) Then singleEmail.DisplayName = GartaNia.Fundamentals.Label.GetLabel("@general_emptybrackets", Me.DatabaseProvider)
                                        singleEmail.Senders = EmailListGetSenders(shortenedEmailList)
                                        If String.IsNullOrEmpty(singleEmail.Senders) Then singleEmail.Senders = GartaNia.Fundamentals.Label.GetLabel("@general_emptybrackets", Me.DatabaseProvider)
                                        If shortenedEmailList.Count > 0 Then

                                            singleEmail.Description = DirectCast(shortenedEmailList(0), Organization.Document).Summary
                                            ' The subject is stripped from the front of the first
                                            ' email's summary. Example: DisplayName "Budget" and
                                            ' Summary "Budget Q3 figures" give "Q3 figures"; a
                                            ' summary equal to the subject becomes empty and gets
                                            ' the placeholder label.
                                            If singleEmail.Description.StartsWith(singleEmail.DisplayName) Then singleEmail.Description = singleEmail.Description.Substring(singleEmail.DisplayName.Length).TrimStart
                                            If String.IsNullOrEmpty(singleEmail.Description) Then singleEmail.Description = GartaNia.Fundamentals.Label.GetLabel("@general_emptybrackets", Me.DatabaseProvider)
                                        End If
                                        ' The group's period, dates and parent context are copied
                                        ' onto the row. The recursive call below encodes this
                                        ' DatePeriod when the conversation is expanded.
                                        singleEmail.DatePeriod = emailGroupItem.DatePeriod
                                        singleEmail.StartDate = emailGroupItem.StartDate
                                        singleEmail.EndDate = emailGroupItem.EndDate
                                        singleEmail.ParentId = parentId
                                        singleEmail.ParentType = parentType
                                        singleEmail.ParentEmailGroupId = emailGroupItem.Id
                                        singleEmail.ParentEmailGroupName = emailGroupItem.DisplayName

                                        ' The first email of the sorted subset stands for the
                                        ' whole conversation: its Id, document type and column
                                        ' data are reused by the conversation row.
                                        If shortenedEmailList IsNot Nothing AndAlso shortenedEmailList.Count > 0 Then
                                            singleEmail.LatestEmailIdInConversation = shortenedEmailList(0).Id
                                            singleEmail.LatestEmailDocumentTypeId = DirectCast(shortenedEmailList(0), Organization.Document).DocumentTypeId
                                            singleEmail.ExplorerColumnDescriptorResponse = shortenedEmailList(0).ExplorerColumnDescriptorResponse
                                        End If
                                        ' EmailNumberInConversation is the size of the subject
                                        ' subset, for example 4 when four emails share the
                                        ' subject.
                                        singleEmail.EmailNumberInConversation = shortenedEmailList.Count

                                        If String.IsNullOrEmpty(singleEmail.ParentEmailGroupName) Then singleEmail.ParentEmailGroupName = GartaNia.Fundamentals.Label.GetLabel("@general_emptybrackets", Me.DatabaseProvider)

                                        counterForSorting += 1
                                        singleEmail.Id = counterForSorting
                                        oUItemList.Add(singleEmail)

                                        ' oUItemList.Last is the conversation row just added. When
                                        ' its name matches the normalized conversation to expand,
                                        ' it is marked expanded and its emails are loaded through
                                        ' LoadByParent with the key CInt(DatePeriod) & ChrW(1) &
                                        ' subject. Example: a DatePeriod with value 2 and subject
                                        ' "Budget" give "2", ChrW(1), "Budget", the two-part shape
                                        ' parsed by the group branch.
                                        If expandEmailConversation AndAlso singleEmail.DisplayName = emailConversationToExpand AndAlso DirectCast(oUItemList.Last, Organization.EmailConversationGroup).EmailNumberInConversation > 1 Then
                                            DirectCast(oUItemList.Last, Organization.EmailConversationGroup).Expanded = True
                                            oUItemList.AddRange(LoadByParent(parentId, parentType, documentViewId, fileViewId, nextNodeId, nextNodeType, isOffline, False, loadOnlyPublishedTemplates, isOpenedFromFavouriteTab, isRootForOfflineFolder, shortCutId, explorerViewId, dateFormat, timeFormat, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, isImageFolder, emailGroup, CInt(singleEmail.DatePeriod).ToString & ChrW(1) & emailConversationToExpand, loadAllEmailGroupDocuments, loadCustomData, True, loadEmailsWithoutEmailGroups, False, "", False, False, FavouritesListFilter.All, False, 0))
                                        End If

                                    End If

                                Next
                            End If

                        End If
                        ' This runs after the group row was already appended, and it changes that
                        ' same object, so the placeholder label still shows in the list.
                        If String.IsNullOrEmpty(fileFolderEmailItem.DisplayName) Then fileFolderEmailItem.DisplayName = GartaNia.Fundamentals.Label.GetLabel("@general_emptybrackets", Me.DatabaseProvider)
                    End If
                Next

            Else
                ' The empty-brackets label shown for unnamed groups is turned back into an empty
                ' name so the document query can match groups stored without a name.
                If emailGroupName = GartaNia.Fundamentals.Label.GetLabel("@general_emptybrackets", Me.DatabaseProvider) Then emailGroupName = ""

                If emailGroup <> EmailGroupType.SentDateConversations Then
                    ' Plain groupings load the named group's documents and shortcuts directly into
                    ' the output. SortEmailList then sorts the whole of oUItemList, including any
                    ' rows it already held on entry.
                    oUItemList.AddRange(LoadDocumentsByParent(parentId, parentType, documentViewId, fileViewId, nextNodeId, nextNodeType, isOffline, columns, fieldNameTypeDictionary, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, metaFieldList, builtInFieldList, emailGroupName, emailGroup, 0, False, False, True, isPagingMode, sortingColumns, GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Regular, False, True))

                    oUItemList.AddRange(LoadDocumentShortCutsByParent(parentId, parentType, documentViewId, columns, fieldNameTypeDictionary, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, metaFieldList, builtInFieldList, emailGroupName, emailGroup, 0, False, True, sortingColumns, True))

                    SortEmailList(oUItemList, explorerViewId, cultureName, sortingColumns)
                Else
                    ' In SentDateConversations the group name is a ChrW(1)-separated key. Three
                    ' parts are read as period, an integer and subject; two parts as period and
                    ' subject. The period and integer parts go through CInt, so non-numeric text
                    ' throws. A key with any other number of parts adds nothing.
                    Dim emailGroupDisplayNames() As String = emailGroupName.Split(ChrW(1))
                    If emailGroupDisplayNames.Count = 3 Then
                        Dim datePeriod As EmailGroupDatePeriod = CType(CInt(emailGroupDisplayNames(0)), EmailGroupDatePeriod)
                        Dim isInbox As Integer = CInt(emailGroupDisplayNames(1))
                        Dim subject As String = emailGroupDisplayNames(2)

                        ' Groups and documents are reloaded and relabelled exactly as in the
                        ' top-level pass, so the gathering below sees the same data and group
                        ' order.
                        fileFolderAndEmailGroupList.AddRange(LoadEmailGroupsByParent(parentId, emailGroup))
                        documentList.AddRange(LoadDocumentsByParent(parentId, parentType, documentViewId, fileViewId, nextNodeId, nextNodeType, isOffline, columns, fieldNameTypeDictionary, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, metaFieldList, builtInFieldList, "", emailGroup, 0, False, loadCustomData, False, isPagingMode, sortingColumns, GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Regular, False, True))
                        documentList.AddRange(LoadDocumentShortCutsByParent(parentId, parentType, documentViewId, columns, fieldNameTypeDictionary, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, metaFieldList, builtInFieldList, "", emailGroup, 0, False, False, sortingColumns, True))

                        SortEmailList(documentList, explorerViewId, cultureName, sortingColumns)

                        Dim d As New Date
                        Dim userId As Integer
                        If Me.DatabaseProvider.CurrentUser IsNot Nothing Then userId = Me.DatabaseProvider.CurrentUser.UserId
                        For Each documentItem As HierarchyItem In documentList
                            If Date.TryParse(DirectCast(documentItem, Organization.Document).EmailGroupName, d) Then
                                Dim emailGroupDatePeriod As EmailGroupDatePeriod = GartaNia.Fundamentals.Functions.DateTime.DateToEmailGroupDatePeriod(d)
                                DirectCast(documentItem, Organization.Document).EmailGroupName = GartaNia.Fundamentals.Functions.DateTime.EmailGroupDatePeriodToString(emailGroupDatePeriod, Me.DatabaseProvider)
                            End If
                        Next

                        ' Every group is run through the subject gathering in order, even those
                        ' with another period, so emails claimed by earlier groups are not claimed
                        ' again here, as in the top-level pass.
                        For Each fileFolderEmailItem As HierarchyItem In fileFolderAndEmailGroupList

                            Dim emailGroupItem As GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailGroup = DirectCast(fileFolderEmailItem, GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailGroup)

                            emailSubjectList.Clear()

                            emailSubjectList.AddRange((From email As HierarchyItem In documentList Where DirectCast(email, Organization.Document).InEmailGroup = emailGroupItem.Id).Select(Function(email) DirectCast(email, Organization.Document).EmailSubject).Distinct)

                            emailDocumentListForDate.Clear()
                            For Each emailSubject As String In emailSubjectList
                                For Each email As GartaNia.Fundamentals.Model.HierachyItems.Organization.Document In documentList
                                    If email.EmailSubject = emailSubject AndAlso Not email.EmailAddedToList Then
                                        emailDocumentListForDate.Add(email)
                                        email.EmailAddedToList = True
                                    End If
                                Next
                            Next

                            ' Only the first group with gathered emails and the requested period
                            ' produces rows. Those rows are built for every subject in that group,
                            ' as in the top-level expanded case but without expanding any
                            ' conversation, and Exit For stops the scan.
                            If emailDocumentListForDate.Count > 0 AndAlso emailGroupItem.DatePeriod = datePeriod Then
                                Dim counterForSorting As Integer = 0
                                For Each oEmailDocumentSubject As String In emailDocumentListForDate.Select(Function(email) DirectCast(email, Organization.Document).EmailSubject).Distinct
                                    Dim emailSubject As String = oEmailDocumentSubject

                                    shortenedEmailList.Clear()
                                    shortenedEmailList.AddRange((From email As HierarchyItem In emailDocumentListForDate Where DirectCast(email, Organization.Document).EmailSubject = emailSubject Select email))

                                    If shortenedEmailList.Count = 1 Then
                                        DirectCast(shortenedEmailList(0), Organization.Document).Senders = EmailListGetSenders(shortenedEmailList)
                                        If String.IsNullOrEmpty(DirectCast(shortenedEmailList(0), Organization.Document).Senders) Then DirectCast(shortenedEmailList(0), Organization.Document).Senders = GartaNia.Fundamentals.Label.GetLabel("@general_emptybrackets", Me.DatabaseProvider)
                                        oUItemList.AddRange(shortenedEmailList)

                                    Else
                                        Dim singleEmail As New GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailConversationGroup(Me.DatabaseProvider)
                                        singleEmail.DisplayName = oEmailDocumentSubject
                                        If String.IsNullOrEmpty(singleEmail.DisplayName) Then singleEmail.DisplayName = GartaNia.Fundamentals.Label.GetLabel("@general_emptybrackets", Me.DatabaseProvider)
                                        singleEmail.Senders = EmailListGetSenders(shortenedEmailList)
                                        If String.IsNullOrEmpty(singleEmail.Senders) Then singleEmail.Senders = GartaNia.Fundamentals.Label.GetLabel("@general_emptybrackets", Me.DatabaseProvider)
                                        If shortenedEmailList.Count > 0 Then

                                            singleEmail.Description = DirectCast(shortenedEmailList(0), Organization.Document).Summary
                                            If singleEmail.Description.StartsWith(singleEmail.DisplayName) Then singleEmail.Description = singleEmail.Description.Substring(singleEmail.DisplayName.Length).TrimStart
                                            If String.IsNullOrEmpty(singleEmail.Description) Then singleEmail.Description = GartaNia.Fundamentals.Label.GetLabel("@general_emptybrackets", Me.DatabaseProvider)
                                        End If
                                        singleEmail.DatePeriod = emailGroupItem.DatePeriod
                                        singleEmail.StartDate = emailGroupItem.StartDate
                                        singleEmail.EndDate = emailGroupItem.EndDate
                                        singleEmail.ParentId = parentId
                                        singleEmail.ParentType = parentType
                                        singleEmail.ParentEmailGroupId = emailGroupItem.Id
                                        singleEmail.ParentEmailGroupName = emailGroupItem.DisplayName

                                        If shortenedEmailList IsNot Nothing AndAlso shortenedEmailList.Count > 0 Then
                                            singleEmail.LatestEmailIdInConversation = shortenedEmailList(0).Id
                                            singleEmail.LatestEmailDocumentTypeId = DirectCast(shortenedEmailList(0), Organization.Document).DocumentTypeId
                                            singleEmail.ExplorerColumnDescriptorResponse = shortenedEmailList(0).ExplorerColumnDescriptorResponse
                                        End If

                                        singleEmail.EmailNumberInConversation = shortenedEmailList.Count
                                        If String.IsNullOrEmpty(singleEmail.ParentEmailGroupName) Then singleEmail.ParentEmailGroupName = GartaNia.Fundamentals.Label.GetLabel("@general_emptybrackets", Me.DatabaseProvider)
                                        counterForSorting += 1
                                        singleEmail.Id = counterForSorting
                                        oUItemList.Add(singleEmail)

                                    End If

                                Next
                                ' Leaving the loop here means later groups with the same period
                                ' are neither gathered nor returned.
                                Exit For
                            End If
                        Next
                    ElseIf emailGroupDisplayNames.Count = 2 Then

                        ' The subject part may carry the empty-brackets label used as a display
                        ' name, so it is mapped back to an empty subject to match emails stored
                        ' without one.
                        Dim subject As String = emailGroupDisplayNames(1)
                        If subject = GartaNia.Fundamentals.Label.GetLabel("@general_emptybrackets", Me.DatabaseProvider) Then subject = ""

                        Dim datePeriod As EmailGroupDatePeriod = CType(CInt(emailGroupDisplayNames(0)), EmailGroupDatePeriod)

                        ' Same reload, sort and date relabelling as the other key forms, so claims
                        ' made by earlier groups line up with the top-level view.
                        fileFolderAndEmailGroupList.AddRange(LoadEmailGroupsByParent(parentId, emailGroup))
                        documentList.AddRange(LoadDocumentsByParent(parentId, parentType, documentViewId, fileViewId, nextNodeId, nextNodeType, isOffline, columns, fieldNameTypeDictionary, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, metaFieldList, builtInFieldList, "", emailGroup, 0, False, loadCustomData, False, isPagingMode, sortingColumns, GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Regular, False, True))

                        documentList.AddRange(LoadDocumentShortCutsByParent(parentId, parentType, documentViewId, columns, fieldNameTypeDictionary, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, metaFieldList, builtInFieldList, "", emailGroup, 0, False, False, sortingColumns, True))

                        SortEmailList(documentList, explorerViewId, cultureName, sortingColumns)

                        Dim d As New Date
                        Dim userId As Integer
                        If Me.DatabaseProvider.CurrentUser IsNot Nothing Then userId = Me.DatabaseProvider.CurrentUser.UserId
                        For Each documentItem As HierarchyItem In documentList
                            If Date.TryParse(DirectCast(documentItem, Organization.Document).EmailGroupName, d) Then
                                Dim emailGroupDatePeriod As EmailGroupDatePeriod = GartaNia.Fundamentals.Functions.DateTime.DateToEmailGroupDatePeriod(d)
                                DirectCast(documentItem, Organization.Document).EmailGroupName = GartaNia.Fundamentals.Functions.DateTime.EmailGroupDatePeriodToString(emailGroupDatePeriod, Me.DatabaseProvider)
                            End If
                        Next

                        For Each fileFolderEmailItem As HierarchyItem In fileFolderAndEmailGroupList

                            Dim emailGroupItem As GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailGroup = DirectCast(fileFolderEmailItem, GartaNia.Fundamentals.Model.HierachyItems.Organization.EmailGroup)

                            emailSubjectList.Clear()

                            emailSubjectList.AddRange((From email As HierarchyItem In documentList Where DirectCast(email, Organization.Document).InEmailGroup = emailGroupItem.Id).Select(Function(email) DirectCast(email, Organization.Document).EmailSubject).Distinct)

                            emailDocumentListForDate.Clear()
                            For Each emailSubject As String In emailSubjectList
                                For Each email As GartaNia.Fundamentals.Model.HierachyItems.Organization.Document In documentList
                                    If email.EmailSubject = emailSubject AndAlso Not email.EmailAddedToList Then
                                        emailDocumentListForDate.Add(email)
                                        email.EmailAddedToList = True
                                        ' Every email gathered for a group is flagged as in a
                                        ' conversation, including emails whose subject differs
                                        ' from the requested one and that are not returned.
                                        email.IsEmailInConversation = True
                                    End If
                                Next
                            Next

                            If emailDocumentListForDate.Count > 0 AndAlso emailGroupItem.DatePeriod = datePeriod Then
                                ' Only gathered emails whose EmailSubject equals the requested
                                ' subject are returned. The gathering above marks every
                                ' collected email as part of a conversation, not only the returned
                                ' ones.
                                oUItemList.AddRange((From email As HierarchyItem In emailDocumentListForDate Where DirectCast(email, Organization.Document).EmailSubject = subject Select email))
                                ' Only the first group that matches the requested period and has
                                ' gathered emails contributes the conversation's emails.
                                Exit For
                            End If
                        Next

                    End If


                End If

            End If

        End Sub
#End Region

#End Region

#End Region

    End Class


End Namespace
