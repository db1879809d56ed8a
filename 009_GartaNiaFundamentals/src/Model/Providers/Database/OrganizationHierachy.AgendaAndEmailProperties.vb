' Maps database result rows of several query shapes onto Document and EmailGroup hierarchy items,
' with the FillProperties overload chosen by the row type passed in. Each Document overload copies
' the row's columns and resolves the checked-out, creator, editor and publisher ids through
' UserInformation.LoadById. It takes Summary from Description, falling back to Summary, and
' derives DocumentUsageType from FileId and the row's Type. The attachment and template overloads
' rebuild Summary for deleted items from the item's folder path, trimming segments off it.
' EmailRemoveLeadingAbbreviations strips reply and forward prefixes one at a time, using
' StartWithPrefix, which hands back the matched prefix through a ByRef parameter.
Imports GartaNia.Fundamentals.Model.Providers.Database.OrganizationHierachy

Namespace Model.Providers.Database

  Partial Public Class OrganizationHierachy
    Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

#Region "Fill Nodes"

    ''' <summary>
    ''' Fills a Document from a row of the agenda-items-by-parent query. Nothing is returned; the
    ''' passed ObjectData is mutated in place, so the caller owns creating it.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As Fundamentals.Model.HierachyItems.Organization.Document, ByVal dr As Database.OrganizationHierachy.OrganizationHierachy_LoadAgendaItemsByParent)
      With ObjectData
        .Id = dr.DocumentId
        .ParentId = dr.RefNodeId
        ' CType from the numeric column to the enum does no range check, so a value with no
        ' matching member is kept as an unnamed enum value.
        .ParentType = CType(dr.NodeType, Enums.NodeType)
        .DisplayName = dr.Title
        .CheckedOutToId = dr.CheckOutTo
        ' The user lookups here and for creator, editor and publisher run for every row mapped,
        ' four LoadById calls per document.
        .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CheckOutTo)
        .Extension = dr.Extension
        .Created = dr.Created
        ' Only DisplayName of the loaded user is kept; the row's stored creator name is passed
        ' along to the lookup as well.
        .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
        .CreatedBy_Id = dr.CreatedBy
        .LastEdited = dr.LastEdited
        .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
        .LastEditedBy_Id = dr.LastEditedBy
        ' The node type is fixed to SingleDocument for this row shape, whatever the row's own
        ' NodeType column holds; that column feeds ParentType instead.
        .Type = Enums.NodeType.SingleDocument
        ' A non-empty Description wins over Summary. For example, Description "" with Summary
        ' "Budget" gives Summary "Budget", while Description "Draft" gives "Draft".
        If String.IsNullOrEmpty(dr.Description) Then
          .Summary = dr.Summary
        Else
          .Summary = dr.Description
        End If
        .FileId = dr.FileId
        .MajorVersion = dr.MajorVersion
        .MinorVersion = dr.MinorVersion
        .Number = dr.Number
        .Published = dr.Published
        .PublishedBy = dr.PublishedBy
        .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
        .PathToPreview = dr.PathToPreview
        .PathToThumbnail = dr.PathToThumbnail
        .ImageSize = dr.ImageSize
        .Deleted = dr.Deleted
        .ReadOnlyExtension = dr.ReadOnlyExtension
        .TypeName = dr.TypeName
        .HasNotes = dr.HasNotes
        .Link = dr.Link
        .LinkType = CType(dr.LinkType, Enums.LinkType)
        .DocumentTypeId = dr.DocumentTypeId
        .TasksCount = dr.TasksCount
        ' FileSize arrives as a string here. When it is null or empty the property is left as it
        ' was. A non-numeric string makes CType throw InvalidCastException.
        If Not String.IsNullOrEmpty(dr.FileSize) Then
          .FileSize = CType(dr.FileSize, Long)
        End If
        .FileStatusId = dr.FileStatus

        ' A FileId of -1 marks the document as a CustomTemplate; any other id makes it a plain
        ' Document. This reads the FileId assigned above, so it must stay after that assignment.
        If .FileId = -1 Then
          .DocumentUsageType = Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.CustomTemplate
        Else
          .DocumentUsageType = Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.Document
        End If

        .MailListId = dr.MailListId
        .CheckOutDate = dr.CheckOutDate
        .DocumentType = CType(dr.Type, Enums.DocumentType)

        ' Overrides the usage type chosen just above when the row is a template whose parent is
        ' itself a single document. It must come after the FileId test, or that test would
        ' overwrite MergeSourceTemplate.
        If dr.Type = CLng(Enums.DocumentType.Template) AndAlso .ParentType = Enums.NodeType.SingleDocument Then
          .DocumentUsageType = Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.MergeSourceTemplate
        End If

        .StatusId = dr.Status
        .Status = dr.StatusName
        .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource
        ' Description is stored separately from Summary, so both can hold the same text when
        ' Description was non-empty.
        .Description = dr.Description
        .OutlookItemKind = CType(dr.OutlookItemKind, Enums.OutlookItemKind)
        .CustomData = dr.CustomData
        .HasShortcut = dr.HasShortcut
        .PathToSlideShow = dr.PathToSlideShow
        .PermissionRootRecordId = dr.PermissionRootRecordId
        .PermissionRootTableId = CType(dr.PermissionRootTableId, Enums.TableId)
        .PermissionsDisconnected = dr.PermissionsDisconnected
        .TemplateVersion = dr.TemplateVersion
        .Locked = dr.Locked
        .ParentFileIsLocked = dr.ParentFileIsLocked
        .Length = dr.Length
        .IdentityValue = dr.IdentityValue

        .DocumentProjectNumber = dr.DocumentProjectNumber
        .DocumentProjectTitle = dr.DocumentProjectTitle
        .ArchivingAction = dr.ArchivingAction
        .LetterMailingListId = dr.LetterMailingListId
        .PublicAccess = CType(dr.PublicAccess, Enums.PublicAccess)
        .ShowIconInGreyTone = dr.ShowIconInGreyTone
        .ShowDocumentAsConfidential = dr.ShowConfidentialIcon
        .PACReferenceId = dr.PACReferenceId
        .AgendaItemId = dr.AgendaItemId
        .Attachments = dr.Attachments

      End With
    End Sub

    ''' <summary>
    ''' Fills a Document from a row of the agenda-items-by-meeting query. The mapping is field for
    ''' field the same as the by-parent overload, so an edit to one needs repeating in the other to
    ''' keep agenda items consistent.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As Fundamentals.Model.HierachyItems.Organization.Document, ByVal dr As Database.OrganizationHierachy.OrganizationHierachy_LoadAgendaItemsByMeeting)
      With ObjectData
        .Id = dr.DocumentId
        .ParentId = dr.RefNodeId
        .ParentType = CType(dr.NodeType, Enums.NodeType)
        .DisplayName = dr.Title
        .CheckedOutToId = dr.CheckOutTo
        .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CheckOutTo)
        .Extension = dr.Extension
        .Created = dr.Created
        .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
        .CreatedBy_Id = dr.CreatedBy
        .LastEdited = dr.LastEdited
        .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
        .LastEditedBy_Id = dr.LastEditedBy
        .Type = Enums.NodeType.SingleDocument
        If String.IsNullOrEmpty(dr.Description) Then
          .Summary = dr.Summary
        Else
          .Summary = dr.Description
        End If
        .FileId = dr.FileId
        .MajorVersion = dr.MajorVersion
        .MinorVersion = dr.MinorVersion
        .Number = dr.Number
        .Published = dr.Published
        .PublishedBy = dr.PublishedBy
        .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
        .PathToPreview = dr.PathToPreview
        .PathToThumbnail = dr.PathToThumbnail
        .ImageSize = dr.ImageSize
        .Deleted = dr.Deleted
        .ReadOnlyExtension = dr.ReadOnlyExtension
        .TypeName = dr.TypeName
        .HasNotes = dr.HasNotes
        .Link = dr.Link
        .LinkType = CType(dr.LinkType, Enums.LinkType)
        .DocumentTypeId = dr.DocumentTypeId
        .TasksCount = dr.TasksCount
        ' Same string-to-Long handling as the by-parent overload: an empty value leaves FileSize
        ' untouched.
        If Not String.IsNullOrEmpty(dr.FileSize) Then
          .FileSize = CType(dr.FileSize, Long)
        End If
        .FileStatusId = dr.FileStatus

        ' FileId -1 gives CustomTemplate, otherwise Document, possibly overridden below.
        If .FileId = -1 Then
          .DocumentUsageType = Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.CustomTemplate
        Else
          .DocumentUsageType = Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.Document
        End If

        .MailListId = dr.MailListId
        .CheckOutDate = dr.CheckOutDate
        .DocumentType = CType(dr.Type, Enums.DocumentType)

        ' The template-under-document case wins over the FileId decision because it runs later.
        If dr.Type = CLng(Enums.DocumentType.Template) AndAlso .ParentType = Enums.NodeType.SingleDocument Then
          .DocumentUsageType = Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.MergeSourceTemplate
        End If

        .StatusId = dr.Status
        .Status = dr.StatusName
        .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource
        .Description = dr.Description
        .OutlookItemKind = CType(dr.OutlookItemKind, Enums.OutlookItemKind)
        .CustomData = dr.CustomData
        .HasShortcut = dr.HasShortcut
        .PathToSlideShow = dr.PathToSlideShow
        .PermissionRootRecordId = dr.PermissionRootRecordId
        .PermissionRootTableId = CType(dr.PermissionRootTableId, Enums.TableId)
        .PermissionsDisconnected = dr.PermissionsDisconnected
        .TemplateVersion = dr.TemplateVersion
        .Locked = dr.Locked
        .ParentFileIsLocked = dr.ParentFileIsLocked
        .Length = dr.Length
        .IdentityValue = dr.IdentityValue

        .DocumentProjectNumber = dr.DocumentProjectNumber
        .DocumentProjectTitle = dr.DocumentProjectTitle
        .ArchivingAction = dr.ArchivingAction
        .LetterMailingListId = dr.LetterMailingListId
        .PublicAccess = CType(dr.PublicAccess, Enums.PublicAccess)
        .ShowIconInGreyTone = dr.ShowIconInGreyTone
        .ShowDocumentAsConfidential = dr.ShowConfidentialIcon
        .PACReferenceId = dr.PACReferenceId
        .AgendaItemId = dr.AgendaItemId
        .Attachments = dr.Attachments

      End With
    End Sub

    ''' <summary>
    ''' Removes leading abbreviations in e-mail subject-lines.
    ''' </summary>
    ''' <param name="subject">The subject related to the e-mail thread.</param>
    ''' <returns>The e-mail subject without leading abbreviations</returns>
    Public Function EmailRemoveLeadingAbbreviations(ByVal subject As String) As String
      ' A null subject is treated as empty, so the method returns "" instead of failing on the
      ' string calls below.
      If subject Is Nothing Then
        subject = ""
      End If

      ' Filled by StartWithPrefix through its ByRef parameter with the prefix that matched, whose
      ' length is then cut off.
      Dim prefix As String = Nothing
      'Remove leading abbreviation defined in the list.
      While StartWithPrefix(prefix, subject)
        ' Cuts the matched prefix and any following whitespace, then loops so stacked prefixes are
        ' all removed. For example, "Re: Fwd: Budget" becomes "Fwd: Budget" after the first pass
        ' and "Budget" after the second. The loop stops once no listed prefix sits at position 0,
        ' including on an empty string.
        subject = subject.Substring(prefix.Length).TrimStart()
      End While

      Return subject
    End Function

    ''' <summary>
    ''' Reports whether subject starts with one of five reply or forward prefixes,
    ''' case-insensitively. The prefix list is rebuilt on every call. Because prefix is the For Each
    ''' control variable, returning True leaves it holding the prefix that matched.
    ''' </summary>
    Private Function StartWithPrefix(ByRef prefix As String, ByVal subject As String) As Boolean
      Dim listOfPrefixes() As String = "RE:;FW:;SV:;VS:;FWD:".Split(";"c)
      For Each prefix In listOfPrefixes
        ' Both sides are lowered so "re:" and "RE:" match alike. Only a match at index 0 counts,
        ' so "Budget RE: x" is not stripped. "FW:" is tried before "FWD:", but it cannot match
        ' "FWD:" because the third characters differ.
        If subject.ToLower().IndexOf(prefix.ToLower()) = 0 Then
          Return True
        End If
      Next

      ' No prefix at the start ends the caller's loop.
      Return False
    End Function

    ''' <summary>
    ''' Fills an EmailGroup from a grouping row. emailGroupType decides whether the row's Title is
    ''' read as a date or used as the display name.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.EmailGroup, ByVal dr As Database.OrganizationHierachy.OrganizationHierachy_LoadEmailGroupsByParent, ByVal emailGroupType As Enums.EmailGroupType)
      With ObjectData

        If (emailGroupType = Enums.EmailGroupType.SentDate OrElse emailGroupType = Enums.EmailGroupType.SentDateConversations) Then
          Dim dateValue As DateTime
          ' When a date grouping's Title does not parse as a date, neither DatePeriod nor
          ' DisplayName is set. The item's StartDate and EndDate are passed to the period
          ' conversion together with the parsed date.
          If DateTime.TryParse(dr.Title, dateValue) = True Then
            .DatePeriod = Functions.DateTime.DateToEmailGroupDatePeriod(dateValue, .StartDate, .EndDate)
          End If
        Else
          ' For every other grouping kind the Title is shown as is.
          .DisplayName = dr.Title
        End If

        .Expanded = dr.Expanded
        .SubitemsNumber = dr.SubitemsNumber
        ' Every group filled here gets node type EmailGroup, whichever grouping kind produced it.
        .Type = Enums.NodeType.EmailGroup

      End With
    End Sub

    ''' <summary>
    ''' Fills a Document from a row of the attachments-by-parents query. This shape carries the most
    ''' columns: shortcut, offline, deletion and viewing state besides the common document fields.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As Fundamentals.Model.HierachyItems.Organization.Document, ByVal dr As Database.OrganizationHierachy.OrganizationHierachy_LoadAttachmentsByParents)
      With ObjectData
        .Id = dr.DocumentId
        .ParentId = dr.RefNodeId
        .ParentType = CType(dr.NodeType, Enums.NodeType)
        .DisplayName = dr.Title
        .CheckedOutToId = dr.CheckOutTo
        .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CheckOutTo)
        .Extension = dr.Extension
        .Created = dr.Created
        .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
        .CreatedBy_Id = dr.CreatedBy
        .LastEdited = dr.LastEdited
        .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
        .LastEditedBy_Id = dr.LastEditedBy
        ' Shortcut rows become Shortcut nodes. All other rows become SingleDocument.
        .Type = If(dr.IsShortCut, Enums.NodeType.Shortcut, Enums.NodeType.SingleDocument)
        If String.IsNullOrEmpty(dr.Description) Then
          .Summary = dr.Summary
        Else
          .Summary = dr.Description
        End If
        ' The attachment count adds the document's own attachments to those reached through
        ' shortcuts, e.g. 2 plus 1 gives 3.
        .Attachments = dr.Attachments + dr.ShortCutAttachments
        .FileId = dr.FileId
        .MajorVersion = dr.MajorVersion
        .MinorVersion = dr.MinorVersion
        .Number = dr.Number
        .Published = dr.Published
        .PublishedBy = dr.PublishedBy
        .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
        .IsOffline = dr.IsOffline
        .PathToPreview = dr.PathToPreview
        .PathToThumbnail = dr.PathToThumbnail
        .ImageSize = dr.ImageSize
        .DeletedDate = dr.DeletedDate
        .Deleted = dr.Deleted
        .DeletedById = dr.DeletedBy
        .DeletedRefNodeId = dr.DeletedRefNodeId
        .DeletedRefNodeType = CType(dr.DeletedNodeType, Enums.NodeType)
        .DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.DeletedBy, "")
        .ReadOnlyExtension = dr.ReadOnlyExtension
        .TypeName = dr.TypeName
        .HasNotes = dr.HasNotes
        .Link = dr.Link
        .LinkType = CType(dr.LinkType, Enums.LinkType)
        .DocumentTypeId = dr.DocumentTypeId
        .TasksCount = dr.TasksCount
        ' Unlike the agenda overloads, FileSize is assigned straight from the row with no string
        ' parsing.
        .FileSize = dr.FileSize

        ' The FullOffline column is only used when the item is offline; otherwise OfflineState is
        ' NotSet regardless of that column. This reads IsOffline as set above, so it must follow
        ' that assignment.
        If .IsOffline Then
          .OfflineState = CType(dr.FullOffline, Enums.OfflineState)
        Else
          .OfflineState = Enums.OfflineState.NotSet
        End If

        ' For deleted items the Summary chosen earlier is overwritten with a trimmed folder path,
        ' so the Description-or-Summary text is lost for them.
        If .Deleted Then
          ' Starts from the full backslash-separated path string of the document; the trimming
          ' below works only on the "\" separators in it.
          .Summary = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, .Id, Enums.NodeType.SingleDocument, False, False)

          ' remove root folder and all subfolders from link (Document type) / template type (Docutype)
          If Model.Nodes.TemplateBase.IsTempleteFolderType(.DeletedRefNodeType) Then
            ' Deleted-from values 0 and -1 map to localized labels fetched by key instead of a
            ' path.
            If .DeletedRefNodeId = 0 Then
              .Summary = Fundamentals.Label.GetLabel("@General_Global", DatabaseProvider)
            ElseIf .DeletedRefNodeId = -1 Then
              .Summary = Fundamentals.Label.GetLabel("@General_MailTemplates", DatabaseProvider)
            Else
              ' The template branch drops up to two trailing segments. "A\B\C\doc" becomes "A\B\C"
              ' and then "A\B", while "A\doc" becomes "A" and then empty, because no separator is
              ' left. A "\" at index 0 is never treated as a separator, since the tests need a
              ' position above 0.
              If .Summary.LastIndexOf("\") > 0 Then
                .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
              End If
              If .Summary.LastIndexOf("\") > 0 Then
                .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
              Else
                .Summary = String.Empty
              End If
            End If
          Else
            ' The other branch first drops the leading root segment. When there is no "\", IndexOf
            ' gives -1 and the +1 keeps the whole string. It then cuts up to two trailing
            ' segments, so "Root\Proj\Sub\doc" becomes "Proj\Sub\doc", then "Proj\Sub", then
            ' "Proj". Unlike the template branch, a single remaining segment is kept rather than
            ' emptied.
            .Summary = .Summary.Substring(.Summary.IndexOf("\") + 1)
            If .Summary.LastIndexOf("\") > 0 Then
              .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
            End If
            If .Summary.LastIndexOf("\") > 0 Then
              .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
            End If
          End If

        End If


        ' FileStatusId is set after the deleted-path handling; the order does not affect either.
        .FileStatusId = dr.FileStatus

        If .FileId = -1 Then
          .DocumentUsageType = Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.CustomTemplate
        Else
          .DocumentUsageType = Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.Document
        End If

        .MailListId = dr.MailListId
        .CheckOutDate = dr.CheckOutDate
        .DocumentType = CType(dr.Type, Enums.DocumentType)

        ' A template directly under a single document becomes a MergeSourceTemplate, overriding
        ' the FileId-based choice just above.
        If dr.Type = CLng(Enums.DocumentType.Template) AndAlso .ParentType = Enums.NodeType.SingleDocument Then
          .DocumentUsageType = Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.MergeSourceTemplate
        End If

        .StatusId = dr.Status
        .Status = dr.StatusName
        .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource

        ' Only a ShortCutType of 1 sets the flag. Any other value leaves
        ' IsLetterMergeSourceShortcut at whatever it already held, rather than setting it False.
        If dr.ShortCutType = 1 Then
          .IsLetterMergeSourceShortcut = True
        End If

        .Description = dr.Description
        .OutlookItemKind = CType(dr.OutlookItemKind, Enums.OutlookItemKind)
        .CustomData = dr.CustomData
        .HasShortcut = dr.HasShortcut
        .PathToSlideShow = dr.PathToSlideShow
        .IsPublishedOnExternalSite = dr.IsPublishedOnExternalSite
        .PermissionRootRecordId = dr.PermissionRootRecordId
        .PermissionRootTableId = CType(dr.PermissionRootTableId, Enums.TableId)
        .PermissionsDisconnected = dr.PermissionsDisconnected
        .TemplateVersion = dr.TemplateVersion
        .DocumentIsBeingEditedNow = dr.DocumentIsBeingEditedNow
        .Length = dr.Length
        .IdentityValue = dr.IdentityValue

        ' Shortcut target location and id are copied alongside IsShortCut, which also decided the
        ' node Type near the top.
        .ShortCutParentId = dr.ShortCutRefNodeId
        .ShortCutParentType = CType(dr.ShortCutNodeType, Enums.NodeType)
        .ShortCutId = dr.ShortCutId
        .IsShortCut = dr.IsShortCut
        .Discussed = dr.Discussed
        .LetterMailingListId = dr.LetterMailingListId
        .ShowIconInGreyTone = dr.ShowIconInGreyTone
        .ShowDocumentAsConfidential = dr.ShowConfidentialIcon
        .AgendaItemId = dr.AgendaItemId
        .Viewed = dr.Viewed
        .LatestActiveVersion_Description = dr.LatestActiveVersion_Description
        .DocumentDirection = dr.DocumentDirection
        .PACReferenceId = dr.PACReferenceId
        .Locked = dr.Locked
        .ParentFileIsLocked = dr.ParentFileIsLocked
        .DateTaken = dr.DateTaken
        .OneDriveId = dr.OneDriveId

      End With
    End Sub

    ''' <summary>
    ''' Fills a Document from a row of the templates-by-title query. This row shape maps fewer
    ''' fields than the attachment overload, with no preview, notes, task or status columns, and
    ''' adds TemplatePath.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As Fundamentals.Model.HierachyItems.Organization.Document, ByVal dr As Database.OrganizationHierachy.OrganizationHierachy_LoadTemplatesByTitle)
      With ObjectData
        .Id = dr.DocumentId
        .ParentId = dr.RefNodeId
        .ParentType = CType(dr.NodeType, Enums.NodeType)
        .DisplayName = dr.Title
        .CheckedOutToId = dr.CheckOutTo
        .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CheckOutTo)
        .Extension = dr.Extension
        .Created = dr.Created
        .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
        .CreatedBy_Id = dr.CreatedBy
        .LastEdited = dr.LastEdited
        .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
        .LastEditedBy_Id = dr.LastEditedBy
        .Type = Enums.NodeType.SingleDocument
        If String.IsNullOrEmpty(dr.Description) Then
          .Summary = dr.Summary
        Else
          .Summary = dr.Description
        End If
        .FileId = dr.FileId
        .MajorVersion = dr.MajorVersion
        .MinorVersion = dr.MinorVersion
        .Number = dr.Number
        .Published = dr.Published
        .PublishedBy = dr.PublishedBy
        .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName

        .DeletedDate = dr.DeletedDate
        .Deleted = dr.Deleted
        .DeletedById = dr.DeletedBy
        .DeletedRefNodeId = dr.DeletedRefNodeId
        .DeletedRefNodeType = CType(dr.DeletedNodeType, Enums.NodeType)
        .DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.DeletedBy, "")

        .ReadOnlyExtension = dr.ReadOnlyExtension
        .TypeName = dr.TypeName
        .Link = dr.Link
        .LinkType = CType(dr.LinkType, Enums.LinkType)
        .DocumentTypeId = dr.DocumentTypeId
        ' No offline columns are read for templates, so OfflineState is always NotSet.
        .OfflineState = Enums.OfflineState.NotSet

        If .Deleted Then

          ' Deleted templates get the same path-based Summary as deleted attachments, with the
          ' same label and trimming rules.
          .Summary = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, .Id, Enums.NodeType.SingleDocument, False, False)

          ' remove root folder and all subfolders from link (Document type) / template type (Docutype)
          If Model.Nodes.TemplateBase.IsTempleteFolderType(.DeletedRefNodeType) Then
            If .DeletedRefNodeId = 0 Then
              .Summary = Fundamentals.Label.GetLabel("@General_Global", DatabaseProvider)
            ElseIf .DeletedRefNodeId = -1 Then
              .Summary = Fundamentals.Label.GetLabel("@General_MailTemplates", DatabaseProvider)
            Else
              If .Summary.LastIndexOf("\") > 0 Then
                .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
              End If
              If .Summary.LastIndexOf("\") > 0 Then
                .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
              Else
                .Summary = String.Empty
              End If
            End If
          Else
            .Summary = .Summary.Substring(.Summary.IndexOf("\") + 1)
            If .Summary.LastIndexOf("\") > 0 Then
              .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
            End If
            If .Summary.LastIndexOf("\") > 0 Then
              .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
            End If
          End If

        End If

        ' There is no template-under-document override here, so the usage type depends on FileId
        ' alone: -1 gives CustomTemplate, anything else Document.
        If .FileId = -1 Then
          .DocumentUsageType = Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.CustomTemplate
        Else
          .DocumentUsageType = Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.Document
        End If

        .MailListId = dr.MailListId
        .CheckOutDate = dr.CheckOutDate
        .Description = dr.Description
        ' TemplatePath is copied only by the two template overloads.
        .TemplatePath = dr.TemplatePath
      End With
    End Sub

    ''' <summary>
    ''' Fills a Document from a row of the templates-by-title-and-root query. It matches the
    ''' templates-by-title overload except that the id comes from the row's Id column.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As Fundamentals.Model.HierachyItems.Organization.Document, ByVal dr As Database.OrganizationHierachy.OrganizationHierachy_LoadTemplatesByTitleAndRoot)
      With ObjectData
        ' This row shape names its key column Id, not DocumentId as the other Document rows do.
        .Id = dr.Id
        .ParentId = dr.RefNodeId
        .ParentType = CType(dr.NodeType, Enums.NodeType)
        .DisplayName = dr.Title
        .CheckedOutToId = dr.CheckOutTo
        .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CheckOutTo)
        .Extension = dr.Extension
        .Created = dr.Created
        .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
        .CreatedBy_Id = dr.CreatedBy
        .LastEdited = dr.LastEdited
        .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
        .LastEditedBy_Id = dr.LastEditedBy
        .Type = Enums.NodeType.SingleDocument
        If String.IsNullOrEmpty(dr.Description) Then
          .Summary = dr.Summary
        Else
          .Summary = dr.Description
        End If
        .FileId = dr.FileId
        .MajorVersion = dr.MajorVersion
        .MinorVersion = dr.MinorVersion
        .Number = dr.Number
        .Published = dr.Published
        .PublishedBy = dr.PublishedBy
        .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName

        .DeletedDate = dr.DeletedDate
        .Deleted = dr.Deleted
        .DeletedById = dr.DeletedBy
        .DeletedRefNodeId = dr.DeletedRefNodeId
        .DeletedRefNodeType = CType(dr.DeletedNodeType, Enums.NodeType)
        .DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.DeletedBy, "")

        .ReadOnlyExtension = dr.ReadOnlyExtension
        .TypeName = dr.TypeName
        .Link = dr.Link
        .LinkType = CType(dr.LinkType, Enums.LinkType)
        .DocumentTypeId = dr.DocumentTypeId
        ' As with templates by title, OfflineState is always NotSet.
        .OfflineState = Enums.OfflineState.NotSet

        If .Deleted Then

          ' The deleted-item path trimming repeats the other overloads exactly, so a change to its
          ' rules must be made in all three places.
          .Summary = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, .Id, Enums.NodeType.SingleDocument, False, False)

          ' remove root folder and all subfolders from link (Document type) / template type (Docutype)
          If Model.Nodes.TemplateBase.IsTempleteFolderType(.DeletedRefNodeType) Then
            If .DeletedRefNodeId = 0 Then
              .Summary = Fundamentals.Label.GetLabel("@General_Global", DatabaseProvider)
            ElseIf .DeletedRefNodeId = -1 Then
              .Summary = Fundamentals.Label.GetLabel("@General_MailTemplates", DatabaseProvider)
            Else
              If .Summary.LastIndexOf("\") > 0 Then
                .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
              End If
              If .Summary.LastIndexOf("\") > 0 Then
                .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
              Else
                .Summary = String.Empty
              End If
            End If
          Else
            .Summary = .Summary.Substring(.Summary.IndexOf("\") + 1)
            If .Summary.LastIndexOf("\") > 0 Then
              .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
            End If
            If .Summary.LastIndexOf("\") > 0 Then
              .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
            End If
          End If

        End If

        ' FileId -1 is the only test for CustomTemplate; there is no MergeSourceTemplate case in
        ' this overload.
        If .FileId = -1 Then
          .DocumentUsageType = Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.CustomTemplate
        Else
          .DocumentUsageType = Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.Document
        End If

        .MailListId = dr.MailListId
        .CheckOutDate = dr.CheckOutDate
        .Description = dr.Description
        .TemplatePath = dr.TemplatePath
      End With
    End Sub

#End Region

  End Class

End Namespace
