' Copies rows returned by the database load queries onto File and Document hierarchy items, with
' one private FillProperties overload per row type, so the caller picks the mapping just by
' passing the row it holds. Each overload writes the item's properties inside a With block and
' resolves creator and editor names through UserInformation.LoadById on the inherited provider. A
' few values are derived on the way rather than copied: display names, offline flags, summaries,
' email fields parsed from the custom data, and a sorting hash. In several overloads a later line
' reads a property set a few lines earlier, so the order of the assignments matters.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions

Namespace Model.Providers.Database
    Partial Public Class OrganizationHierachy
        Inherits Providers.OrganizationHierachy


#Region " Filling Properties "

#Region " Files "

        ''' <summary>
        ''' Fills a File from a row of the offline-files-by-parent query, including its offline
        ''' state, number, display-name pattern and lock flag.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.File,
                                             ByVal dr As OrganizationHierachy_LoadOfflineFilesByParent)

            With ObjectData
                .Id = dr.FileID
                .ParentId = dr.RefNodeId
                .ParentType = CType(dr.NodeType, Enums.NodeType)
                .Title = dr.Title
                .DisplayNamePattern = dr.DisplayNamePattern
                ' Reads .Title and .DisplayNamePattern from the item, so both assignments must
                ' stay above this line; the number comes straight from the row because .Number is
                ' only set on the next line.
                .DisplayName = HierachyItems.Organization.OUItemNameFormatter.GetFileName(.Title, dr.Number, .DisplayNamePattern)
                .Number = dr.Number
                .Created = dr.Created
                ' The row's stored creator name is passed along with the id, and the DisplayName
                ' of the user returned by LoadById is what the item keeps; the result is
                ' dereferenced directly.
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                ' The node type is fixed to File here rather than read from the row; the row's
                ' NodeType column describes the parent, not the item.
                .Type = Enums.NodeType.File
                .Summary = dr.Summary
                .IsOffline = dr.IsOffline
                .TypeName = dr.TypeName
                .HasNotes = dr.HasNotes
                .FileTypeId = dr.FileTypeId
                .TasksCount = dr.TasksCount
                ' IsOffline decides whether the FullOffline column is used at all: when it is
                ' False, OfflineState is NotSet whatever FullOffline holds, so the two properties
                ' always agree after this block.
                If .IsOffline Then
                    ' CType to an enum does not check the number, so a column value outside
                    ' OfflineState is stored as it is.
                    .OfflineState = CType(dr.FullOffline, Enums.OfflineState)
                Else
                    .OfflineState = Enums.OfflineState.NotSet
                End If
                .StatusId = dr.Status
                .SynchronizeSource = dr.SynchronizeSource
                .Description = dr.Description
                .HasShortcut = dr.HasShortcut
                .HasWebPage = dr.HasWebPage
                .Locked = dr.Locked
            End With

        End Sub

        ''' <summary>
        ''' Fills a File from a DNWE-cases row; the mapping matches the offline-files overload
        ''' except that IsOffline and OfflineState are not touched, so they keep whatever values the
        ''' item already had.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.File,
                                             ByVal dr As OrganizationHierachy_LoadDNWECases)

            With ObjectData
                .Id = dr.FileID
                .ParentId = dr.RefNodeId
                .ParentType = CType(dr.NodeType, Enums.NodeType)
                .Title = dr.Title
                .DisplayNamePattern = dr.DisplayNamePattern
                ' Depends on .Title and .DisplayNamePattern being set just above, as in the
                ' offline-files overload.
                .DisplayName = HierachyItems.Organization.OUItemNameFormatter.GetFileName(.Title, dr.Number, .DisplayNamePattern)
                .Number = dr.Number
                .Created = dr.Created
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                .Type = Enums.NodeType.File
                .Summary = dr.Summary
                .TypeName = dr.TypeName
                .HasNotes = dr.HasNotes
                .FileTypeId = dr.FileTypeId
                .TasksCount = dr.TasksCount
                .StatusId = dr.Status
                .SynchronizeSource = dr.SynchronizeSource
                .Description = dr.Description
                .HasShortcut = dr.HasShortcut
                .HasWebPage = dr.HasWebPage
                .Locked = dr.Locked
            End With

        End Sub

        ''' <summary>
        ''' Fills a File from a files-by-contact-account row. Unlike the other File overloads,
        ''' DisplayName is the raw title with no pattern formatting, and Title, Number and the
        ''' pattern are not set; CustomData is copied instead.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.File,
                                             ByVal dr As OrganizationHierachy_LoadFilesByContactAccount)

            With ObjectData
                .Id = dr.FileID
                ' The title is shown unformatted because this row carries no number or
                ' display-name pattern to feed the formatter.
                .DisplayName = dr.Title
                .ParentId = dr.RefNodeId
                .ParentType = CType(dr.NodeType, Enums.NodeType)
                .Created = dr.Created
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                .Type = Enums.NodeType.File
                .Summary = dr.Summary
                .TypeName = dr.TypeName
                .CustomData = dr.CustomData
                .HasWebPage = dr.HasWebPage
            End With

        End Sub

        ''' <summary>
        ''' Fills a File from the contact hierarchy query, which returns files and documents in one
        ''' row shape; the Document overload below reads the same row type, so the caller must
        ''' choose by the item type.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.File,
                                             ByVal dr As OrganizationHierarchy_LoadHierarchyItemsForContact)

            With ObjectData
                .Id = dr.Id
                .ParentId = dr.ParentId
                .ParentType = CType(dr.ParentType, Enums.NodeType)
                ' DisplayName is written twice on purpose: this raw value is read back on the next
                ' line as the title passed to the formatter, so the two lines cannot be swapped or
                ' merged without keeping that input.
                .DisplayName = dr.DisplayName
                .DisplayName = HierachyItems.Organization.OUItemNameFormatter.GetFileName(.DisplayName, dr.Number, dr.DisplayNamePattern)
                .Created = dr.Created
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy_Id, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy_Id
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy_Id, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy_Id
                .Type = Enums.NodeType.File
                .Summary = dr.Summary
                .TypeName = dr.TypeName
                ' This row holds notes as a number; any non-zero value means True, so 3 gives True
                ' and 0 gives False.
                .HasNotes = dr.HasNotes <> 0
                .TasksCount = dr.TasksCount
                ' Here the direction is reversed compared with the by-parent overloads: the stored
                ' OfflineStatus is the source, and IsOffline is derived from it.
                .OfflineState = CType(dr.OfflineStatus, Enums.OfflineState)
                Select Case .OfflineState
                    ' FullOffline, ReadOnly and SmartOffline all count as offline; NotSet or any
                    ' other number, including one outside the enum, yields IsOffline False.
                    Case Enums.OfflineState.FullOffline,
                         Enums.OfflineState.ReadOnly,
                         Enums.OfflineState.SmartOffline
                        .IsOffline = True
                    Case Else
                        .IsOffline = False
                End Select
                .StatusId = dr.Status
                .Status = dr.StatusName
                .Number = dr.Number
                .CustomData = dr.CustomData
                .FileTypeId = dr.FileTypeId
                .HasShortcut = dr.HasShortcut
                .HasWebPage = dr.HasWebPage
                ' Content account
                .IdentityValue = dr.IdentityValue
                .FinishDate = dr.FinishDate
                ' PublicAccess is cast from the row's number without a range check.
                .PublicAccess = CType(dr.PublicAccess, Enums.PublicAccess)
                .Locked = dr.Locked
                .FileTypeIconId = dr.FileTypeIconId
                .FileStatusIconId = dr.FileStatusIconId
            End With

        End Sub

#End Region

#Region " Documents "

        ''' <summary>
        ''' Fills a Document from the same contact hierarchy row used by the File overload above,
        ''' adding version, publishing, check-out, link, signing and lock fields.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.Document,
                                             ByVal dr As OrganizationHierarchy_LoadHierarchyItemsForContact)
            With ObjectData
                .Id = dr.Id
                .DisplayName = dr.DisplayName
                .ParentId = dr.ParentId
                .ParentType = CType(dr.ParentType, Enums.NodeType)
                .Created = dr.Created
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy_Id, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy_Id
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy_Id, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy_Id
                ' Type is fixed to Document; shortcuts returned by other queries are marked
                ' Shortcut in their own overload.
                .Type = Enums.NodeType.Document
                .Summary = dr.Summary
                .TypeName = dr.TypeName
                .HasNotes = dr.HasNotes <> 0
                .TasksCount = dr.TasksCount
                ' Same derivation as in the File overload: IsOffline follows from the three
                ' offline states and is False for every other value.
                .OfflineState = CType(dr.OfflineStatus, Enums.OfflineState)
                Select Case .OfflineState
                    Case Enums.OfflineState.FullOffline,
                         Enums.OfflineState.ReadOnly,
                         Enums.OfflineState.SmartOffline
                        .IsOffline = True
                    Case Else
                        .IsOffline = False
                End Select
                .StatusId = dr.Status
                .Status = dr.StatusName
                .Number = dr.Number
                .CustomData = dr.CustomData
                ' The document type id comes from the FileTypeId column, the same column the File
                ' overload stores as FileTypeId.
                .DocumentTypeId = dr.FileTypeId
                .Extension = dr.Extension
                .MajorVersion = dr.MajorVersion
                .MinorVersion = dr.MinorVersion
                .FileId = dr.FileId
                .Description = dr.Description
                .Published = dr.Published
                .PublishedBy = dr.PublishedBy
                ' The two-argument LoadById is used here without a cached name, and its result is
                ' checked: when no user comes back, PublishedBy_Name is left at its previous value
                ' while PublishedBy still holds the id.
                Dim publishedBy As GartaNia.Fundamentals.Model.Users.UserInformation = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy)
                If publishedBy IsNot Nothing Then
                    .PublishedBy_Name = publishedBy.DisplayName
                End If
                .CheckedOutToId = dr.CheckOutTo
                .Link = dr.LINK
                .LinkType = CType(dr.LinkType, Enums.LinkType)
                .HasShortcut = dr.HasShortcut
                .DocumentType = CType(dr.DocumentType, Enums.DocumentType)
                .FileSize = dr.FileSize
                .CheckOutDate = dr.CheckOutDate
                .IsPublishedOnExternalSite = dr.IsPublishedOnExternalSite
                ' Content account
                .IdentityValue = dr.IdentityValue
                .PublicAccess = CType(dr.PublicAccess, Enums.PublicAccess)
                .AgendaItemId = dr.AgendaItemId
                .LatestActiveVersion_Description = dr.LatestActiveVersion_Description
                .DocumentDirection = dr.DocumentDirection
                .Locked = dr.Locked
                .ParentFileIsLocked = dr.ParentFileIsLocked
                .LatestActiveVersion_Approved = dr.LatestActiveVersion_Approved
                .HasAttachment = dr.HasAttachment
                .IsInProcessSigning = dr.IsInProcessSigning
                .EnvelopesSubStatusesBitSum = dr.EnvelopesSubStatusesBitSum
                ' The signing type is cast from the row's number into SigningEnums.SigningType
                ' without validation.
                .CertifiedBySigning = CType(dr.CertifiedBySigning, SigningEnums.SigningType)
            End With

        End Sub

        ''' <summary>
        ''' Fills a Document that stands for a shortcut to a document. The item's Id is the target
        ''' document's id, while the shortcut row's own id and its parent go into the ShortCut
        ''' properties. Optional arguments switch on email-specific fields and numeric sorting.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.Document,
                                             ByVal dr As OrganizationHierachy_LoadDocumentShortCutsByParent,
                                             Optional emailGroup As Enums.EmailGroupType = EmailGroupType.Undefined,
                                             Optional ByVal numericSorting As Boolean = False)

            Dim customDataValue As String
            With ObjectData
                .Id = dr.DocumentId
                .ParentId = dr.RefNodeId
                ' RealParentId and ParentId both take RefNodeId, and RealParentType takes the
                ' row's NodeType; ParentType is not assigned in this overload.
                .RealParentType = CType(dr.NodeType, Enums.NodeType)
                .RealParentId = dr.RefNodeId
                .DisplayName = dr.Title
                .Extension = dr.Extension
                .Created = dr.Created
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                ' Marks the item as a shortcut even though its Id is that of the target document.
                .Type = Enums.NodeType.Shortcut
                ' A non-empty Description replaces the summary; with Description empty and Summary
                ' "abc", the item shows "abc".
                If String.IsNullOrEmpty(dr.Description) Then
                    .Summary = dr.Summary
                Else
                    .Summary = dr.Description
                End If
                .FileId = dr.FileId
                .MajorVersion = dr.MajorVersion
                .MinorVersion = dr.MinorVersion
                .Number = dr.Number
                .ReadOnlyExtension = dr.ReadOnlyExtension
                .TypeName = dr.TypeName
                .Link = dr.Link
                .LinkType = CType(dr.LinkType, Enums.LinkType)
                .Published = dr.Published
                .PublishedBy = dr.PublishedBy
                .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
                .DocumentTypeId = dr.DocumentTypeId
                .FileStatusId = dr.FileStatus
                ' Sums three attachment counts: the document's own, those of shortcuts, and those
                ' of shortcuts to shortcuts; counts of 2, 1 and 0 give 3.
                .Attachments = dr.Attachments + dr.ShortCutAttachments + dr.ShortCutAttachmentsToShortCut
                'D4110
                .ShortCutParentId = dr.ShortCutRefNodeId   'document's RefNodeId
                .ShortCutParentType = CType(dr.ShortCutNodeType, Enums.NodeType) 'The document's NodeType (RefNodeId --> "file")
                .ShortCutId = dr.ShortCutId             'the shortcut itself (the document row's Id)

                .MailListId = dr.MailListId
                .CheckOutDate = dr.CheckOutDate
                .CheckedOutToId = dr.CheckOutTo
                ' Unlike the creator and editor names, CheckedOutTo keeps the whole user object
                ' returned for the check-out id, looked up through DatabaseProvider.
                .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(DatabaseProvider, dr.CheckOutTo, "")

                .TasksCount = 0
                .HasNotes = dr.HasNotes
                ' The row's task count is what the item ends up with.
                .TasksCount = dr.TasksCount
                .IsOffline = dr.IsOffline
                ' Same rule as the other by-parent mappings: FullOffline is only read when
                ' IsOffline is True, otherwise the state is NotSet.
                If .IsOffline Then
                    .OfflineState = CType(dr.FullOffline, Enums.OfflineState)
                Else
                    .OfflineState = Enums.OfflineState.NotSet
                End If
                .DocumentType = CType(dr.Type, Enums.DocumentType)
                ' A MergeSourceDocx document whose item ParentType is MailTemplate is marked as a
                ' merge-source template; in every other case this overload leaves
                ' DocumentUsageType unchanged.
                If dr.Type = CInt(Enums.DocumentType.MergeSourceDocx) Then
                    If .ParentType = CType(Enums.NodeType.MailTemplate, Enums.NodeType) Then
                        .DocumentUsageType = HierachyItems.Organization.Document.DocumentUsageTypes.MergeSourceTemplate
                    End If
                End If
                .StatusId = dr.Status
                'BE-2624		Mark a DOCX as letter merge source
                If dr.ShortCutType = CInt(Enums.ShortCutType.LetterMergeSource) Then
                    ' The flag is only ever set to True here and is never cleared by this method.
                    .IsLetterMergeSourceShortcut = True
                End If
                .OutlookItemKind = CType(dr.OutlookItemKind, Enums.OutlookItemKind)
                .Description = dr.Description
                .Status = dr.StatusName
                .CustomData = dr.CustomData
                .FileSize = dr.FileSize
                .IsPublishedOnExternalSite = dr.IsPublishedOnExternalSite
                .IsInFavourites = dr.IsInFavourites
                ' Content account
                .PermissionRootRecordId = dr.PermissionRootRecordId
                ' The permission root table id is cast into the TableId enum without a range
                ' check.
                .PermissionRootTableId = CType(dr.PermissionRootTableId, Enums.TableId)
                .PermissionsDisconnected = dr.PermissionsDisconnected
                .TemplateVersion = dr.TemplateVersion
                .DocumentIsBeingEditedNow = dr.DocumentIsBeingEditedNow
                .Discussed = dr.Discussed
                .DocumentProjectNumber = dr.DocumentProjectNumber
                .DocumentProjectTitle = dr.DocumentProjectTitle
                .ArchivingAction = dr.ArchivingAction

                ' Fill the summary for the outlook folder groups which have a special summary
                .EmailGroupName = dr.EmailGroupName
                .ShowIconInGreyTone = dr.ShowIconInGreyTone

                ' Fill the email properties
                If emailGroup = EmailGroupType.SentDateConversations Then
                    ' For the sent-date conversation grouping, subject, date, date period and
                    ' participants are all read out of the custom data by key; the subject passes
                    ' through EmailRemoveLeadingAbbreviations first.
                    .EmailSubject = EmailRemoveLeadingAbbreviations(GartaNiaObject.GetCustomDataValue(dr.CustomData, "outlooksubject"))
                    customDataValue = GartaNiaObject.GetCustomDataValue(dr.CustomData, "outlooksentreceiveddate")
                    If Not String.IsNullOrEmpty(customDataValue) Then
                        ' The stored value is an OLE Automation date number; commas become dots
                        ' and the parse uses the invariant culture, so "45123,5" and "45123.5"
                        ' both read as 45123.5, which FromOADate turns into noon on day 45123
                        ' counted from 30 December 1899. Text that is not a number makes
                        ' Double.Parse throw.
                        .EmailSentReceivedDate = Date.FromOADate(Double.Parse(customDataValue.Replace(","c, "."c), System.Globalization.CultureInfo.InvariantCulture))
                    End If
                    ' The period is worked out from the item's EmailSentReceivedDate, so it
                    ' depends on the parse above having run first; both other arguments are
                    ' Date.MinValue.
                    .EmailDatePeriod = Functions.DateTime.DateToEmailGroupDatePeriod(.EmailSentReceivedDate, Date.MinValue, Date.MinValue)
                    .EmailParticipantList = GartaNiaObject.GetCustomDataValue(dr.CustomData, "outlooktofrom")
                ElseIf emailGroup <> EmailGroupType.Undefined Then
                    ' fill the sent received date so that the item is displayed at the right time when refreshing the email list
                    customDataValue = GartaNiaObject.GetCustomDataValue(dr.CustomData, "outlooksentreceiveddate")
                    ' Every grouping other than Undefined and the sent-date conversation one gets
                    ' only the date; with Undefined none of the email fields are touched.
                    If Not String.IsNullOrEmpty(customDataValue) Then
                        .EmailSentReceivedDate = Date.FromOADate(Double.Parse(customDataValue.Replace(","c, "."c), System.Globalization.CultureInfo.InvariantCulture))
                    End If
                End If
                .AgendaItemId = dr.AgendaItemId
                .UseAsSource = dr.UseAsSource
                .Viewed = dr.Viewed
                .LatestActiveVersion_Description = dr.LatestActiveVersion_Description
                .DocumentDirection = dr.DocumentDirection
                .Locked = dr.Locked
                .ParentFileIsLocked = dr.ParentFileIsLocked
                .LatestActiveVersion_Approved = dr.LatestActiveVersion_Approved
                ' Without numeric sorting the raw key is stored. With it, the key is parsed by
                ' Double.TryParse in the current culture: "12" gives 12.0, while "A12" or an empty
                ' key gives 0.0, so every unparsable key sorts as zero.
                If Not numericSorting Then
                    .SortingHash = dr.SortingKey
                Else
                    Dim num As Double
                    If Double.TryParse(dr.SortingKey, num) Then
                        .SortingHash = num
                    Else
                        .SortingHash = 0.0#
                    End If
                End If
                .HasAttachment = dr.HasAttachment
                .IsInProcessSigning = dr.IsInProcessSigning
                .EnvelopesSubStatusesBitSum = dr.EnvelopesSubStatusesBitSum
                .CertifiedBySigning = CType(dr.CertifiedBySigning, SigningEnums.SigningType)
                ' Date taken
                .DateTaken = dr.DateTaken
                .OneDriveId = dr.OneDriveId
            End With

        End Sub

        ''' <summary>
        ''' Fills a Document from the documents-by-parent query, the fullest mapping here: besides
        ''' the shortcut fields it covers previews, deletion data, usage type, identity,
        ''' confidentiality and automatic discarding.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.Document,
                                             ByVal dr As OrganizationHierachy_LoadDocumentsByParent,
                                             Optional emailGroup As Enums.EmailGroupType = EmailGroupType.Undefined,
                                             Optional ByVal numericSorting As Boolean = False)

            Dim customDataValue As String
            With ObjectData
                .Id = dr.DocumentId
                .NearestOUName = dr.NearestOUName
                .ParentId = dr.RefNodeId
                .ParentType = CType(dr.NodeType, Enums.NodeType)
                .DisplayName = dr.Title
                .CheckedOutToId = dr.CheckOutTo
                ' CheckedOutTo is looked up with the two-argument LoadById on Provider.
                .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CheckOutTo)
                .Extension = dr.Extension
                .Created = dr.Created
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                .Type = Enums.NodeType.Document
                ' As in the shortcut overload, a non-empty Description wins over Summary; a
                ' deleted document's summary is replaced again further down.
                If String.IsNullOrEmpty(dr.Description) Then
                    .Summary = dr.Summary
                Else
                    .Summary = dr.Description
                End If
                ' Only two counts are summed here, the document's own attachments and those of its
                ' shortcuts; 4 and 1 give 5.
                .Attachments = dr.Attachments + dr.ShortCutAttachments
                .FileId = dr.FileId
                .MajorVersion = dr.MajorVersion
                .MinorVersion = dr.MinorVersion
                ' Builds the version text from the two numbers, so major 3 and minor 1 give "3.1".
                .Version = dr.MajorVersion.ToString() & "." & dr.MinorVersion.ToString()
                .Number = dr.Number
                .Published = dr.Published
                .PublishedBy = dr.PublishedBy
                .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
                .IsOffline = dr.IsOffline
                .PathToPreview = dr.PathToPreview
                .PathToThumbnail = dr.PathToThumbnail
                .ImageSize = dr.ImageSize
                .DeletedDate = dr.DeletedDate
                .Deleted = dr.Deleted
                .DeletedById = dr.DeletedBy
                .DeletedRefNodeId = dr.DeletedRefNodeId
                .DeletedRefNodeType = CType(dr.DeletedNodeType, Enums.NodeType)
                .DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.DeletedBy, "")
                .ReadOnlyExtension = dr.ReadOnlyExtension
                .TypeName = dr.TypeName
                .HasNotes = dr.HasNotes
                .Link = dr.Link
                .LinkType = CType(dr.LinkType, Enums.LinkType)
                .DocumentTypeId = dr.DocumentTypeId
                .TasksCount = dr.TasksCount
                .FileSize = dr.FileSize
                ' OfflineState depends on .IsOffline set a few lines above, so that assignment
                ' must stay before this block.
                If .IsOffline Then
                    .OfflineState = CType(dr.FullOffline, Enums.OfflineState)
                Else
                    .OfflineState = Enums.OfflineState.NotSet
                End If
                ' For a deleted document the summary becomes a path built from GetPathString and
                ' then trimmed, replacing the description or summary set earlier.
                If .Deleted Then
                    .Summary = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, .Id, Enums.NodeType.Document, False, False)
                    If GartaNia.Fundamentals.Model.Nodes.TemplateBase.IsTempleteFolderType(.DeletedRefNodeType) Then
                        ' Under a template folder type, DeletedRefNodeId 0 shows the global label
                        ' and -1 the mail-templates label instead of a path.
                        If .DeletedRefNodeId = 0 Then 'custom template
                            .Summary = Label.GetLabel("@General_Global", DatabaseProvider)
                        ElseIf .DeletedRefNodeId = -1 Then
                            .Summary = Label.GetLabel("@General_MailTemplates", DatabaseProvider)
                        Else
                            ' Other template parents drop the last two backslash-separated
                            ' segments: "A\B\C\doc" becomes "A\B\C" and then "A\B". If no
                            ' backslash is left after index 0 at the second step, the summary
                            ' becomes empty.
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
                        ' Outside template folders the first segment is dropped and then up to two
                        ' trailing ones: "R\A\B\doc" gives "A\B\doc", "A\B" and finally "A". With
                        ' no backslash, IndexOf returns -1, so Substring(0) keeps the whole
                        ' string.
                        .Summary = .Summary.Substring(.Summary.IndexOf("\") + 1)
                        If .Summary.LastIndexOf("\") > 0 Then
                            .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                        End If
                        If .Summary.LastIndexOf("\") > 0 Then
                            .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                        End If
                    End If
                End If
                .FileStatusId = dr.FileStatus
                ' A FileId of -1 marks a custom template; every other id is an ordinary document.
                ' The merge-source check below may still overwrite this value, so it must stay
                ' after it.
                If .FileId = -1 Then
                    .DocumentUsageType = HierachyItems.Organization.Document.DocumentUsageTypes.CustomTemplate
                Else
                    .DocumentUsageType = HierachyItems.Organization.Document.DocumentUsageTypes.Document
                End If
                .MailListId = dr.MailListId
                .CheckOutDate = dr.CheckOutDate
                .DocumentType = CType(dr.Type, Enums.DocumentType)
                ' Same merge-source rule as the shortcut overload, here applied after the usage
                ' type has already been set to Document or CustomTemplate.
                If dr.Type = CInt(Enums.DocumentType.MergeSourceDocx) Then
                    If .ParentType = CType(Enums.NodeType.MailTemplate, Enums.NodeType) Then
                        .DocumentUsageType = HierachyItems.Organization.Document.DocumentUsageTypes.MergeSourceTemplate
                    End If
                End If
                .StatusId = dr.Status
                .Status = dr.StatusName
                .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource
                .Description = dr.Description
                .OutlookItemKind = CType(dr.OutlookItemKind, Enums.OutlookItemKind)
                .CustomData = dr.CustomData
                .HasShortcut = dr.HasShortcut
                .IsInFavourites = dr.IsInFavourites
                .PathToSlideShow = dr.PathToSlideShow
                .IsPublishedOnExternalSite = dr.IsPublishedOnExternalSite
                ' Content account
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = CType(dr.PermissionRootTableId, Enums.TableId)
                .PermissionsDisconnected = dr.PermissionsDisconnected
                .TemplateVersion = dr.TemplateVersion
                .DocumentIsBeingEditedNow = dr.DocumentIsBeingEditedNow
                .Discussed = dr.Discussed
                .Length = dr.Length
                .IdentityValue = dr.IdentityValue
                .IdentityType = dr.IdentityType
                .DocumentProjectNumber = dr.DocumentProjectNumber
                .DocumentProjectTitle = dr.DocumentProjectTitle
                .ArchivingAction = dr.ArchivingAction
                .LetterMailingListId = dr.LetterMailingListId
                .PublicAccess = CType(dr.PublicAccess, Enums.PublicAccess)

                ' Fill the summary for the outlook folder groups which have a special summary
                .EmailGroupName = dr.EmailGroupName
                .ShowIconInGreyTone = dr.ShowIconInGreyTone
                .ShowDocumentAsConfidential = dr.ShowConfidentialIcon
                ' The column name is read exactly as the row type spells it.
                .PACReferenceId = dr.PACReferenceiId

                ' Fill the email properties
                If emailGroup = EmailGroupType.SentDateConversations Then
                    ' Email fields follow the same custom-data rules as in the shortcut overload:
                    ' subject, date and participants for sent-date conversations, only the date
                    ' for other groupings, nothing for Undefined.
                    .EmailSubject = EmailRemoveLeadingAbbreviations(GartaNiaObject.GetCustomDataValue(dr.CustomData, "outlooksubject"))
                    customDataValue = GartaNiaObject.GetCustomDataValue(dr.CustomData, "outlooksentreceiveddate")
                    If Not String.IsNullOrEmpty(customDataValue) Then
                        ' Comma or dot decimal separators both parse, because commas are replaced
                        ' before the invariant-culture parse.
                        .EmailSentReceivedDate = Date.FromOADate(Double.Parse(customDataValue.Replace(","c, "."c), System.Globalization.CultureInfo.InvariantCulture))
                    End If
                    ' Uses the date parsed just above, so the two steps must keep this order.
                    .EmailDatePeriod = Functions.DateTime.DateToEmailGroupDatePeriod(.EmailSentReceivedDate, Date.MinValue, Date.MinValue)
                    .EmailParticipantList = GartaNiaObject.GetCustomDataValue(dr.CustomData, "outlooktofrom")
                ElseIf emailGroup <> EmailGroupType.Undefined Then
                    ' fill the sent received date so that the item is displayed at the right time when refreshing the email list
                    customDataValue = GartaNiaObject.GetCustomDataValue(dr.CustomData, "outlooksentreceiveddate")
                    If Not String.IsNullOrEmpty(customDataValue) Then
                        .EmailSentReceivedDate = Date.FromOADate(Double.Parse(customDataValue.Replace(","c, "."c), System.Globalization.CultureInfo.InvariantCulture))
                    End If
                End If
                .AgendaItemId = dr.AgendaItemId
                .UseAsSource = dr.UseAsSource
                .Viewed = dr.Viewed
                .LatestActiveVersion_Description = dr.LatestActiveVersion_Description
                .DocumentDirection = dr.DocumentDirection
                .Locked = dr.Locked
                .ParentFileIsLocked = dr.ParentFileIsLocked
                .LatestActiveVersion_Approved = dr.LatestActiveVersion_Approved
                ' Same sorting rule as the shortcut overload: raw key by default, a
                ' current-culture number when numericSorting is True, and 0.0 when the key does
                ' not parse.
                If Not numericSorting Then
                    .SortingHash = dr.SortingKey
                Else
                    Dim num As Double
                    If Double.TryParse(dr.SortingKey, num) Then
                        .SortingHash = num
                    Else
                        .SortingHash = 0.0#
                    End If
                End If
                .HasAttachment = dr.HasAttachment
                ' HasAttachment and HasAttachments come from two separate columns and are set
                ' independently.
                .HasAttachments = dr.HasAttachments
                .IsInProcessSigning = dr.IsInProcessSigning
                .EnvelopesSubStatusesBitSum = dr.EnvelopesSubStatusesBitSum
                ' The signing certification number is cast into SigningEnums.SigningType without
                ' validation.
                .CertifiedBySigning = CType(dr.CertifiedBySigning, SigningEnums.SigningType)
                ' Date taken
                .DateTaken = dr.DateTaken
                .OneDriveId = dr.OneDriveId
                ' Automatic discarding
                .AutomaticDiscardingState = dr.AutomaticDiscardingState
            End With

        End Sub

#End Region

#End Region

    End Class
End Namespace
