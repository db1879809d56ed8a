' Rebuilds a Document from one XML element by copying its attributes and child elements into the
' new object's properties and backing fields, and adds a few shared helpers that pass document
' requests to the provider. A small set of attributes is read with no presence check, while most
' are read only when present, so absent ones keep the constructor's defaults. Several child
' collections and nested objects are read only when the provider is not the offline provider. Two
' clean-up methods drop the thumbnail and preview byte arrays. The instance MarkDocumentAsViewed
' goes through the shared overload and then sets the local Viewed flag.
Imports SigningEnums

Namespace Model
  Partial Public Class Document
    Inherits GartaNiaObject

#Region " XmlSerializable "
    ''' <summary>
    ''' Shadows hides any base FromXml with the same name, so a call through the Document type lands
    ''' here. The provider is passed into the new Document and into every nested FromXml call, so
    ''' the whole graph shares one provider. The outcome of those calls, including which child
    ''' collections get read, depends on its concrete type.
    ''' </summary>
    Public Shared Shadows Function FromXml(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal currentElement As System.Xml.XmlElement) As Document
      ' The tag name must be exactly the class name "Document". An element written for another
      ' type is rejected before any field is set, so the caller never gets a half-filled object
      ' from the wrong element.
      If currentElement.Name <> GetType(Document).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Document).Name, currentElement.Name))
      End If

      Dim result As New Document(provider)
      ' id, parentId, parentType, fileId and title are read with no presence check. The element is
      ' expected to carry them, and whatever SerializableObject returns for a missing one is
      ' stored as is.
      result.Id = SerializableObject.GetInteger(currentElement, "id")
      result.ParentId = SerializableObject.GetInteger(currentElement, "parentId")
      ' The stored integer is cast straight to NodeType. CType from Integer to an enum does not
      ' check that the value is defined, so an unknown number survives as an undefined NodeType
      ' value.
      result.ParentType = CType(SerializableObject.GetInteger(currentElement, "parentType"), Fundamentals.Enums.NodeType)
      result._FileId = SerializableObject.GetInteger(currentElement, "fileId")
      result.Title = SerializableObject.GetString(currentElement, "title")

      ' From here on, most attributes use this guard. When an attribute is absent, the property or
      ' field keeps the value the constructor gave it rather than being overwritten with a parsed
      ' default.
      If currentElement.Attributes("phraseMergeType") IsNot Nothing Then
        result.PhraseMergeType = CType(SerializableObject.GetInteger(currentElement, "phraseMergeType"), PhraseMergeTypeEnum)
      End If

      If currentElement.Attributes("phraseMergeCustomFieldId") IsNot Nothing Then
        result._PhraseMergeCustomFieldId = SerializableObject.GetInteger(currentElement, "phraseMergeCustomFieldId")
      End If

      ' XML attribute names are case-sensitive, so "DocumentTypeId" must match the writer's casing
      ' exactly. Otherwise the guard sees nothing and the value is silently skipped. The same
      ' holds for "LastEditedByDisplayName" further down.
      If currentElement.Attributes("DocumentTypeId") IsNot Nothing Then
        result.DocumentTypeId = SerializableObject.GetInteger(currentElement, "DocumentTypeId")
      End If

      If currentElement.Attributes("guid") IsNot Nothing Then
        result.Guid = SerializableObject.GetString(currentElement, "guid")
      End If

      If currentElement.Attributes("checkOutPath") IsNot Nothing Then
        result.CheckOutPath = SerializableObject.GetString(currentElement, "checkOutPath")
      End If

      If currentElement.Attributes("checkOutToId") IsNot Nothing Then
        result.CheckOutToId = SerializableObject.GetInteger(currentElement, "checkOutToId")
      End If

      If currentElement.Attributes("documentStoreId") IsNot Nothing Then
        result.DocumentStoreId = SerializableObject.GetInteger(currentElement, "documentStoreId")
      End If

      If currentElement.Attributes("deleted") IsNot Nothing Then
        result._Deleted = SerializableObject.GetBoolean(currentElement, "deleted")
      End If

      If currentElement.Attributes("name") IsNot Nothing Then
        result.Name = SerializableObject.GetString(currentElement, "name")
      End If

      ' extension, created, lastEdited, lastUsed, type, number, published and deletedDate are read
      ' without a guard, unlike their neighbours. The assigned value is whatever the
      ' SerializableObject getter yields for this element.
      result.Extension = SerializableObject.GetString(currentElement, "extension")

      If currentElement.Attributes("customData") IsNot Nothing Then
        result.CustomData = SerializableObject.GetString(currentElement, "customData")
      End If

      If currentElement.Attributes("nearestOUName") IsNot Nothing Then
        result.NearestOUName = SerializableObject.GetString(currentElement, "nearestOUName")
      End If

      ' The attribute name and the property name differ here (emailTemplateSubject feeds
      ' EmailSubject). A rename on either side must keep this mapping in step with the serializer.
      If currentElement.Attributes("emailTemplateSubject") IsNot Nothing Then
        result.EmailSubject = SerializableObject.GetString(currentElement, "emailTemplateSubject")
      End If

      result.Created = SerializableObject.GetDate(currentElement, "created")

      If currentElement.Attributes("createdBy") IsNot Nothing Then
        result.CreatedBy = SerializableObject.GetInteger(currentElement, "createdBy")
      End If

      If currentElement.Attributes("createdByName") IsNot Nothing Then
        result.CreatedBy_Name = SerializableObject.GetString(currentElement, "createdByName")
      End If

      If currentElement.Attributes("createdByDisplayName") IsNot Nothing Then
        result.CreatedBy_DisplayName = SerializableObject.GetString(currentElement, "createdByDisplayName")
      End If

      result.LastEdited = SerializableObject.GetDate(currentElement, "lastEdited")

      If currentElement.Attributes("lastEditedBy") IsNot Nothing Then
        result._LastEditedBy = SerializableObject.GetInteger(currentElement, "lastEditedBy")
      End If

      If currentElement.Attributes("lastEditedByName") IsNot Nothing Then
        result.LastEditedBy_Name = SerializableObject.GetString(currentElement, "lastEditedByName")
      End If

      ' This attribute uses a leading capital L, unlike lastEditedBy and lastEditedByName above.
      ' The writer must emit the same spelling or the display name is never restored.
      If currentElement.Attributes("LastEditedByDisplayName") IsNot Nothing Then
        result.LastEditedBy_DisplayName = SerializableObject.GetString(currentElement, "LastEditedByDisplayName")
      End If

      result.LastUsed = SerializableObject.GetDate(currentElement, "lastUsed")

      If currentElement.Attributes("rank") IsNot Nothing Then
        result.Rank = SerializableObject.GetInteger(currentElement, "rank")
      End If

      ' Like parentType, the integer is cast to DocumentType without validation. An unlisted
      ' number yields an undefined enum value rather than an error.
      result.Type = CType(SerializableObject.GetInteger(currentElement, "type"), Fundamentals.Enums.DocumentType)
      If currentElement.Attributes("templateId") IsNot Nothing Then
        result.TemplateId = SerializableObject.GetInteger(currentElement, "templateId")
      End If

      If currentElement.Attributes("summary") IsNot Nothing Then
        result.Summary = SerializableObject.GetString(currentElement, "summary")
      End If

      If currentElement.Attributes("searchData") IsNot Nothing Then
        result._SearchData = SerializableObject.GetString(currentElement, "searchData")
      End If

      result.Number = SerializableObject.GetString(currentElement, "number")

      ' Both versions are parsed for every provider type, using the names "activeVersion" and
      ' "latestVersion". The active one goes into the backing field while the latest one goes
      ' through its property.
      result._ActiveVersion = DocumentVersion.FromXml(provider, currentElement, "activeVersion")
      result.LatestVersion = DocumentVersion.FromXml(provider, currentElement, "latestVersion")

      ' The offline provider skips all five reads in this block. Parts, taxonomy items,
      ' conversations and the mail list stay at their defaults when a document is loaded for
      ' offline use.
      If TypeOf provider IsNot Providers.Offline.Provider Then
        result._Parts = GartaNiaObjectList(Of Part.Part).FromXml(provider.Part, currentElement, "parts")
        result._JournalItems = GartaNiaObjectList(Of HierachyItems.Taxonomy.Item).FromXml(provider.Item, currentElement, "taxonomy")
        result._ConversationItems = GartaNiaObjectList(Of ConversationV2.Conversation).FromXml(provider.ConversationV2, currentElement, "conversation")
        result._DocumentMailList = MailList.DocumentMailList.FromXml(provider, currentElement, "documentMailList")
        ' This guard uses Item, which looks for a child element rather than an attribute. The
        ' external publish list is read only when an element named externalPublishList is actually
        ' nested inside the document element.
        If currentElement.Item("externalPublishList") IsNot Nothing Then
          result.ExternalPublishList = GartaNiaObjectList(Of ExternalPublish.ExternalPublishedElement).FromXml(provider.ExternalPublishedElement, currentElement, "externalPublishList")
        End If
      End If

      result.Published = SerializableObject.GetDate(currentElement, "published")

      If currentElement.Attributes("publishedBy") IsNot Nothing Then
        result.PublishedBy = SerializableObject.GetInteger(currentElement, "publishedBy")
      End If

      If currentElement.Attributes("publishedByName") IsNot Nothing Then
        result.PublishedBy_Name = SerializableObject.GetString(currentElement, "publishedByName")
      End If

      If currentElement.Attributes("publishedByDisplayName") IsNot Nothing Then
        result.PublishedBy_DisplayName = SerializableObject.GetString(currentElement, "publishedByDisplayName")
      End If

      If currentElement.Attributes("responsible") IsNot Nothing Then
        result.Responsible = SerializableObject.GetInteger(currentElement, "responsible")
      End If

      If currentElement.Attributes("status") IsNot Nothing Then
        result.Status = SerializableObject.GetInteger(currentElement, "status")
      End If

      If currentElement.Attributes("readOnlyExtension") IsNot Nothing Then
        result.ReadOnlyExtension = SerializableObject.GetBoolean(currentElement, "readOnlyExtension")
      End If

      ' The deleting user is rebuilt as a nested UserInformation object. deletedById below is a
      ' separate optional integer, so the two are not derived from each other here.
      result.DeletedBy = Users.UserInformation.FromXml(provider, currentElement, "deletedBy")
      result.DeletedDate = SerializableObject.GetDate(currentElement, "deletedDate")
      If currentElement.Attributes("deletedById") IsNot Nothing Then
        result.DeletedById = SerializableObject.GetInteger(currentElement, "deletedById")
      End If
      If currentElement.Attributes("deletedRefNodeId") IsNot Nothing Then
        result.DeletedRefNodeId = SerializableObject.GetInteger(currentElement, "deletedRefNodeId")
      End If

      If currentElement.Attributes("deletedRefNodeType") IsNot Nothing Then
        result.DeletedRefNodeType = CType(SerializableObject.GetInteger(currentElement, "deletedRefNodeType"), Fundamentals.Enums.NodeType)
      End If
      If currentElement.Attributes("entryId") IsNot Nothing Then
        result.EntryId = SerializableObject.GetString(currentElement, "entryId")
      End If
      ' A missing attachmentCount becomes -1, not 0. This keeps "count not supplied" apart from a
      ' real count. For example, attachmentCount="0" yields 0, while an element without the
      ' attribute yields -1.
      If currentElement.Attributes("attachmentCount") IsNot Nothing Then
        result._AttachmentCount = SerializableObject.GetInteger(currentElement, "attachmentCount")
      Else
        result._AttachmentCount = -1
      End If
      ' The short attribute name dsName maps to DocumentStoreName.
      If currentElement.Attributes("dsName") IsNot Nothing Then
        result.DocumentStoreName = SerializableObject.GetString(currentElement, "dsName")
      End If
      ' Any exception inside this Try is swallowed and ends the block early. If reading
      ' offlineState throws, then mailListId and the properties_* values are not read even when
      ' present. isOffline, already assigned before the failure, is kept.
      Try
        If currentElement.Attributes("isOffline") IsNot Nothing Then
          result._IsOffline = SerializableObject.GetBoolean(currentElement, "isOffline")
        End If
        ' offlineState is read with no presence check and cast to OfflineState. It sits inside the
        ' Try, so a failure here only affects the remaining lines of this block.
        result.OfflineState = CType(SerializableObject.GetInteger(currentElement, "offlineState"), Fundamentals.Enums.OfflineState)
        If currentElement.Attributes("mailListId") IsNot Nothing Then
          result.MailListId = SerializableObject.GetInteger(currentElement, "mailListId")
        End If
        ' The property-edit audit trio is tracked apart from LastEdited and its user attributes
        ' read earlier. Both sets are copied independently.
        result.Properties_LastEdited = SerializableObject.GetDate(currentElement, "properties_LastEdited")

        If currentElement.Attributes("properties_LastEditedBy") IsNot Nothing Then
          result.Properties_LastEditedBy = SerializableObject.GetInteger(currentElement, "properties_LastEditedBy")
        End If

        If currentElement.Attributes("properties_LastEditedBy_Name") IsNot Nothing Then
          result.Properties_LastEditedBy_Name = SerializableObject.GetString(currentElement, "properties_LastEditedBy_Name")
        End If

        If currentElement.Attributes("properties_LastEditedBy_DisplayName") IsNot Nothing Then
          result.Properties_LastEditedBy_DisplayName = SerializableObject.GetString(currentElement, "properties_LastEditedBy_DisplayName")
        End If

      Catch ex As Exception

      End Try

      ' Link is assigned before linkType is read. If the linkType read throws, the Link value
      ' stays set and LinkType keeps its default, with no error reaching the caller.
      Try
        If currentElement.Attributes("link") IsNot Nothing Then
          result.Link = SerializableObject.GetString(currentElement, "link")
        End If
        result.LinkType = CType(SerializableObject.GetInteger(currentElement, "linkType"), Fundamentals.Enums.LinkType)
      Catch ex As Exception

      End Try

      ' fileStatus gets its own Try. A failure reading it cannot stop the attributes that follow
      ' from being read.
      Try
        If currentElement.Attributes("fileStatus") IsNot Nothing Then
          result.FileStatus = SerializableObject.GetInteger(currentElement, "fileStatus")
        End If

      Catch ex As Exception

      End Try

      If currentElement.Attributes("reportPath") IsNot Nothing Then
        result.ReportPath = SerializableObject.GetString(currentElement, "reportPath")
      End If

      If currentElement.Attributes("description") IsNot Nothing Then
        result.Description = SerializableObject.GetString(currentElement, "description")
      End If

      If currentElement.Attributes("defaultNameFormat") IsNot Nothing Then
        result.DefaultNameFormat = SerializableObject.GetString(currentElement, "defaultNameFormat")
      End If

      If currentElement.Attributes("disableMerge") IsNot Nothing Then
        result.DisableMerge = SerializableObject.GetBoolean(currentElement, "disableMerge")
      End If

      If currentElement.Attributes("disabledMergeExtension") IsNot Nothing Then
        result.DisabledMergeExtension = SerializableObject.GetBoolean(currentElement, "disabledMergeExtension")
      End If

      If currentElement.Attributes("pathToPreview") IsNot Nothing Then
        result.PathToPreview = SerializableObject.GetString(currentElement, "pathToPreview")
      End If

      If currentElement.Attributes("pathToThumbnail") IsNot Nothing Then
        result.PathToThumbnail = SerializableObject.GetString(currentElement, "pathToThumbnail")
      End If

      If currentElement.Attributes("templatePath") IsNot Nothing Then
        result.TemplatePath = SerializableObject.GetString(currentElement, "templatePath")
      End If

      If currentElement.Attributes("documentUsageType") IsNot Nothing Then
        result.DocumentUsageType = CType(SerializableObject.GetInteger(currentElement, "documentUsageType"), HierachyItems.Organization.Document.DocumentUsageTypes)
      End If

      If currentElement.Attributes("externalPublishSitePath") IsNot Nothing Then
        result.ExternalPublishSitePath = SerializableObject.GetString(currentElement, "externalPublishSitePath")
      End If

      If currentElement.Attributes("checkOutDate") IsNot Nothing Then
        result.CheckOutDate = SerializableObject.GetDate(currentElement, "checkOutDate")
      End If

      If currentElement.Attributes("subscriptionId") IsNot Nothing Then
        result.SubscriptionId = SerializableObject.GetInteger(currentElement, "subscriptionId")
      End If

      If currentElement.Attributes("letterMailingListId") IsNot Nothing Then
        result.LetterMailingListId = SerializableObject.GetInteger(currentElement, "letterMailingListId")
      End If

      If currentElement.Attributes("isUsedAsLetterMergeSource") IsNot Nothing Then
        result.IsUsedAsLetterMergeSource = SerializableObject.GetBoolean(currentElement, "isUsedAsLetterMergeSource")
      End If

      If currentElement.Attributes("isLetterMergeSourceShortcut") IsNot Nothing Then
        result.IsLetterMergeSourceShortcut = SerializableObject.GetBoolean(currentElement, "isLetterMergeSourceShortcut")
      End If

      If currentElement.Attributes("treePath") IsNot Nothing Then
        result.TreePath = SerializableObject.GetString(currentElement, "treePath")
      End If

      If currentElement.Attributes("numberSeriesDisplayName") IsNot Nothing Then
        result.NumberSeriesDisplayName = SerializableObject.GetString(currentElement, "numberSeriesDisplayName")
      End If

      If currentElement.Attributes("creationPath") IsNot Nothing Then
        result.CreationPath = SerializableObject.GetString(currentElement, "creationPath")
      End If

      ' Unlike the other child lists, referenced Excel documents are read for every provider type,
      ' including offline. Each entry is a Document parsed through provider.Document.
      If currentElement.Item("referencedExcelDocuments") IsNot Nothing Then
        result.ReferencedExcelDocuments = GartaNiaObjectList(Of Document).FromXml(provider.Document, currentElement, "referencedExcelDocuments")
      End If

      If currentElement.Attributes("canViewDocument") IsNot Nothing Then
        result.CanViewDocument = SerializableObject.GetBoolean(currentElement, "canViewDocument")
      End If

      If currentElement.Attributes("outlookItemKind") IsNot Nothing Then
        result.OutlookItemKind = CType(SerializableObject.GetInteger(currentElement, "outlookItemKind"), Fundamentals.Enums.OutlookItemKind)
      End If

      If currentElement.Attributes("suppressSettingDefaultValues") IsNot Nothing Then
        result.SuppressSettingDefaultValues = SerializableObject.GetBoolean(currentElement, "suppressSettingDefaultValues")
      End If

      If currentElement.Attributes("hasShortcut") IsNot Nothing Then
        result.HasShortcut = SerializableObject.GetBoolean(currentElement, "hasShortcut")
      End If

      If currentElement.Attributes("hasNotes") IsNot Nothing Then
        result.HasNotes = SerializableObject.GetBoolean(currentElement, "hasNotes")
      End If

      If currentElement.Attributes("hasTasks") IsNot Nothing Then
        result.HasTasks = SerializableObject.GetBoolean(currentElement, "hasTasks")
      End If

      If currentElement.Attributes("enableArchiving") IsNot Nothing Then
        ' The attribute is named enableArchiving but is stored as an integer in ArchivingAction.
        result.ArchivingAction = SerializableObject.GetInteger(currentElement, "enableArchiving")
      End If

      ' HasAttribute is the XmlElement shortcut for the same presence test the Attributes(...)
      ' IsNot Nothing checks perform elsewhere.
      If currentElement.HasAttribute("contentPath") Then
        result.ContentPath = SerializableObject.GetString(currentElement, "contentPath")
      End If

      If currentElement.Attributes("thumbnailFileContent") IsNot Nothing Then
        ' The thumbnail and preview bytes go into backing fields. These are the arrays that
        ' ClearExcessiveDataBeforeToXmlOnClient and ClearAllContentsFromMemory later release.
        result._ThumbnailFileContent = SerializableObject.GetByteArray(currentElement, "thumbnailFileContent")
      End If

      If currentElement.Attributes("previewFileContent") IsNot Nothing Then
        result._PreviewFileContent = SerializableObject.GetByteArray(currentElement, "previewFileContent")
      End If

      If currentElement.Attributes("automaticDiscardingState") IsNot Nothing Then
        result.AutomaticDiscardingState = CType(SerializableObject.GetInteger(currentElement, "automaticDiscardingState"), Enums.DiscardingState)
      End If

      If currentElement.Attributes("automaticDiscardedDate") IsNot Nothing Then
        result.AutomaticDiscardedDate = SerializableObject.GetDate(currentElement, "automaticDiscardedDate")
      End If

      If currentElement.Attributes("deliveryType") IsNot Nothing Then
        result._DeliveryType = SerializableObject.GetInteger(currentElement, "deliveryType")
      End If

      If currentElement.Attributes("permissionRootRecordId") IsNot Nothing Then
        result.PermissionRootRecordId = SerializableObject.GetInteger(currentElement, "permissionRootRecordId")
      End If

      If currentElement.Attributes("permissionRootTableId") IsNot Nothing Then
        result.PermissionRootTableId = CType(SerializableObject.GetInteger(currentElement, "permissionRootTableId"), Fundamentals.Enums.TableId)
      End If

      If currentElement.Attributes("permissionsDisconnected") IsNot Nothing Then
        result.PermissionsDisconnected = SerializableObject.GetBoolean(currentElement, "permissionsDisconnected")
      End If

      If currentElement.Attributes("templateVersion") IsNot Nothing Then
        result.TemplateVersion = SerializableObject.GetString(currentElement, "templateVersion")
      End If

      If currentElement.Attributes("webEditedDocumentToken") IsNot Nothing Then
        result.WebEditedDocumentToken = SerializableObject.GetString(currentElement, "webEditedDocumentToken")
      End If

      If currentElement.Attributes("checkOutInWeb") IsNot Nothing Then
        result.CheckOutInWeb = SerializableObject.GetBoolean(currentElement, "checkOutInWeb")
      End If

      If currentElement.Attributes("confidential") IsNot Nothing Then
        result.Confidential = SerializableObject.GetBoolean(currentElement, "confidential")
      End If

      ' Daily mail parts need two things: a child element named dailyMailParts and a provider that
      ' is not the offline one. Either missing leaves the field at its default.
      If currentElement.Item("dailyMailParts") IsNot Nothing AndAlso TypeOf provider IsNot Providers.Offline.Provider Then
        result._DailyMailParts = GartaNiaObjectList(Of MailList.DocumentMailListPart).FromXml(provider.DocumentMailListPart, currentElement, "dailyMailParts")
      End If

      If currentElement.Attributes("identityType") IsNot Nothing Then
        result.IdentityType = SerializableObject.GetInteger(currentElement, "identityType")
      End If

      If currentElement.Attributes("identityValue") IsNot Nothing Then
        result.IdentityValue = SerializableObject.GetString(currentElement, "identityValue")
      End If

      If currentElement.Attributes("identityContactId") IsNot Nothing Then
        result.IdentityContactId = SerializableObject.GetInteger(currentElement, "identityContactId")
      End If

      If currentElement.Attributes("isDailyMail") IsNot Nothing Then
        result.IsDailyMail = SerializableObject.GetBoolean(currentElement, "isDailyMail")
      End If

      ' Subjects follow the same rule as daily mail parts: a child element must be present and the
      ' provider must not be offline.
      If currentElement.Item("subjects") IsNot Nothing AndAlso TypeOf provider IsNot Providers.Offline.Provider Then
        result.Subjects = GartaNiaObjectList(Of Subject).FromXml(provider.Subject, currentElement, "subjects")
      End If

      If currentElement.Attributes("isAttachmentToNotJournalizedDailyMail") IsNot Nothing Then
        result.IsAttachmentToNotJournalizedDailyMail = SerializableObject.GetBoolean(currentElement, "isAttachmentToNotJournalizedDailyMail")
      End If

      If currentElement.Attributes("discussed") IsNot Nothing Then
        result.Discussed = SerializableObject.GetBoolean(currentElement, "discussed")
      End If

      If currentElement.Attributes("visitStatus") IsNot Nothing Then
        result.VisitStatus = CType(SerializableObject.GetInteger(currentElement, "visitStatus"), Web.VisitStatus)
      End If

      If currentElement.Attributes("documentDirection") IsNot Nothing Then
        result.DocumentDirection = CType(SerializableObject.GetInteger(currentElement, "documentDirection"), Fundamentals.Enums.DocumentDirection)
      End If

      If currentElement.Attributes("publicAccess") IsNot Nothing Then
        result.PublicAccess = CType(SerializableObject.GetInteger(currentElement, "publicAccess"), Fundamentals.Enums.PublicAccess)
      End If

      If currentElement.Attributes("useAsSource") IsNot Nothing Then
        result.UseAsSource = SerializableObject.GetBoolean(currentElement, "useAsSource")
      End If

      If currentElement.Attributes("pacReferenceId") IsNot Nothing Then
        result.PACReferenceId = SerializableObject.GetInteger(currentElement, "pacReferenceId")
      End If

      If currentElement.Attributes("publicAccessStatus") IsNot Nothing Then
        result.PublicAccessStatus = CType(SerializableObject.GetInteger(currentElement, "publicAccessStatus"), Fundamentals.Enums.PublicAccessStatus)
      End If

      If currentElement.Attributes("agendaItemId") IsNot Nothing Then
        result.AgendaItemId = SerializableObject.GetInteger(currentElement, "agendaItemId")
      End If

      ' This check reads result.AgendaItemId, so agendaItemId must be parsed first. The agenda
      ' item is built only for a positive id, with an agendaItem child present and a provider that
      ' is not offline. The agendaItem element is a wrapper, and its first child holds the
      ' serialized AgendaItem.
      If result.AgendaItemId > 0 AndAlso currentElement.Item("agendaItem") IsNot Nothing AndAlso TypeOf provider IsNot Providers.Offline.Provider Then
        result.AgendaItem = Agenda.AgendaItem.FromXml(provider, currentElement.Item("agendaItem").FirstChild())
      End If

      If currentElement.Attributes("isWriteProtected") IsNot Nothing Then
        result.IsWriteProtected = SerializableObject.GetBoolean(currentElement, "isWriteProtected")
      End If

      If currentElement.Attributes("currencyId") IsNot Nothing Then
        result.CurrencyId = SerializableObject.GetInteger(currentElement, "currencyId")
      End If

      If currentElement.Attributes("locked") IsNot Nothing Then
        result.Locked = SerializableObject.GetBoolean(currentElement, "locked")
      End If

      If currentElement.HasAttribute("parentFileIsLocked") Then
        result.ParentFileIsLocked = SerializableObject.GetBoolean(currentElement, "parentFileIsLocked")
      End If

      If currentElement.HasAttribute("hasAttachment") Then
        result.HasAttachment = SerializableObject.GetBoolean(currentElement, "hasAttachment")
      End If

      If currentElement.HasAttribute("signingRoleTypeId") Then
        result.SigningRoleTypeId = SerializableObject.GetInteger(currentElement, "signingRoleTypeId")
      End If

      If currentElement.HasAttribute("skipRequestSigningForm") Then
        result.SkipRequestSigningForm = SerializableObject.GetBoolean(currentElement, "skipRequestSigningForm")
      End If

      If currentElement.HasAttribute("skipSigningMarkerEditor") Then
        result.SkipSigningMarkerEditor = SerializableObject.GetBoolean(currentElement, "skipSigningMarkerEditor")
      End If

      If currentElement.HasAttribute("signingMessageId") Then
        result.SigningMessageId = SerializableObject.GetInteger(currentElement, "signingMessageId")
      End If

      If currentElement.HasAttribute("certifiedBySigning") Then
        result.CertifiedBySigning = CType(SerializableObject.GetInteger(currentElement, "certifiedBySigning"), SigningType)
      End If

      If currentElement.HasAttribute("phraseMergePostAlias") Then
        result.PhraseMergePostAlias = SerializableObject.GetString(currentElement, "phraseMergePostAlias")
      End If

      If currentElement.HasAttribute("phraseMergeCustomFieldValueString") Then
        result.PhraseMergeCustomFieldValueString = SerializableObject.GetString(currentElement, "phraseMergeCustomFieldValueString")
      End If

      If currentElement.HasAttribute("isPDFProtected") Then
        result.IsPDFProtected = SerializableObject.GetBoolean(currentElement, "isPDFProtected")
      End If

      If currentElement.HasAttribute("dateTaken") Then
        result.DateTaken = SerializableObject.GetDate(currentElement, "dateTaken")
      End If

      If currentElement.Item("oneDriveItem") IsNot Nothing AndAlso TypeOf provider IsNot Providers.Offline.Provider Then
        ' Uses the same wrapper pattern as the agenda item. The first child of the oneDriveItem
        ' element is parsed as the published OneDrive item, and offline providers skip it.
        result.OneDriveItem = OneDrive.PublishedToOneDriveItem.FromXml(provider, currentElement.Item("oneDriveItem").FirstChild())
      End If

      If currentElement.HasAttribute("isInProcessSigning") Then
        result.IsInProcessSigning = SerializableObject.GetBoolean(currentElement, "isInProcessSigning")
      End If

      If currentElement.Attributes("automaticDiscardingCodeId") IsNot Nothing Then
        result.AutomaticDiscardingCodeId = SerializableObject.GetInteger(currentElement, "automaticDiscardingCodeId")
      End If

      ' The returned Document holds every attribute that was present and readable. Anything
      ' absent, skipped for the offline provider, or lost in a swallowed exception keeps its
      ' constructor value.
      Return result
    End Function

    ''' <summary>
    ''' Drops the thumbnail and preview bytes through their properties, for use before serializing
    ''' on the client. Unlike ClearAllContentsFromMemory, it clears without checking and never
    ''' forces a garbage collection.
    ''' </summary>
    Public Sub ClearExcessiveDataBeforeToXmlOnClient()
      ThumbnailFileContent = Nothing
      PreviewFileContent = Nothing
    End Sub

    ''' <summary>
    ''' Method to clear all contents from the document object to free up memory
    ''' </summary>
    ''' <remarks> This is used to free up memory from thumbnail and preview file contents</remarks>
    Private Sub ClearAllContentsFromMemory()
      '' CRL-4587: Need to dispose the document content from memory for thumbnail and preview of documents
      If ThumbnailFileContent IsNot Nothing OrElse PreviewFileContent IsNot Nothing Then
        ' The surrounding guard means the forced collection runs only when at least one of the two
        ' arrays was actually held. Calling this on an already cleared document costs nothing.
        ThumbnailFileContent = Nothing
        PreviewFileContent = Nothing

        'We do clean out the garbage out of the system since this is large objects processed here
        System.GC.Collect()
      End If
    End Sub

#End Region

#Region "Utility methods"

    ''' <summary>
    ''' A null provider throws ArgumentNullException before any lookup. Otherwise the bytes are
    ''' whatever provider.Document returns for the id, and this method neither checks nor caches
    ''' them.
    ''' </summary>
    Public Shared Function GetDocumentContent(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal documentId As Integer) As Byte()
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.Document.GetDocumentContent(documentId)
    End Function

    ''' <summary>
    ''' Passes the user and record ids unchanged to provider.Document.UpdateMRU, after the same
    ''' null-provider check as the other helpers.
    ''' </summary>
    Public Shared Sub UpdateMRU(provider As GartaNia.Fundamentals.Model.Provider, userId As Integer, recordId As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.Document.UpdateMRU(userId, recordId)
    End Sub
#End Region

#Region "Viewed mark"

    ''' <summary>
    ''' Takes an explicit user id, while the overload below passes only the document id. How the two
    ''' differ is decided by provider.Document.
    ''' </summary>
    Public Shared Sub MarkDocumentAsViewedByUser(provider As GartaNia.Fundamentals.Model.Provider, documentId As Integer, userId As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.Document.MarkDocumentAsViewedByUser(documentId, userId)
    End Sub

    ''' <summary>
    ''' Shared form used by the instance method below. It only forwards the call and does not touch
    ''' any Document object's Viewed flag.
    ''' </summary>
    Public Shared Sub MarkDocumentAsViewed(provider As GartaNia.Fundamentals.Model.Provider, documentId As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.Document.MarkDocumentAsViewed(documentId)
    End Sub

    ''' <summary>
    ''' Marks the document as viewed
    ''' </summary>
    Public Sub MarkDocumentAsViewed()
      ' Uses this object's own Provider and Id. Viewed is set only after the provider call
      ' returns, so if it throws (including ArgumentNullException for a missing Provider), the
      ' local flag stays unchanged.
      MarkDocumentAsViewed(Provider, Id)
      Viewed = True
    End Sub
#End Region

  End Class
End Namespace
