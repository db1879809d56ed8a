' Builds a Document from XML produced for a given provider. The three-argument FromXml finds the
' matching child element and creates a new Document bound to the provider. It reads a core set of
' attributes unconditionally and every other attribute only when present, so absent optional
' attributes leave the constructor's values in place. Nested child elements are handed to the
' FromXml of their own types, and most of those nested lists are skipped when the provider is the
' offline provider. FromUserFriendlyXml picks a parser by the version string; the 1.0 parser
' reuses the two-argument FromXml and then adds the uploadFile child element. Each call builds a
' fresh Document and keeps no state between calls.
Namespace Model
Partial Public Class Document
    Inherits GartaNiaObject
    Implements Interfaces.Designer.ICustomData
    Implements Interfaces.Designer.IEditableObject
    Implements Interfaces.IObjectWithParts
    Implements Interfaces.IObjectWithPermissions
    Implements Interfaces.IObjectWithOffline
    Implements Interfaces.IAddigionalLogArgumentsSupport
    Implements Interfaces.IObjectWithConversations

#Region "XML"

    ''' <summary>
    ''' Returns the first child element of parentElement whose name equals name. Later elements with
    ''' the same name are ignored. Returns Nothing when parentElement has no children or none match.
    ''' Shadows hides the base FromXml, so a call made through GartaNiaObject does not reach this
    ''' one.
    ''' </summary>
    Public Shared Shadows Function FromXml(provider As GartaNia.Fundamentals.Model.Provider, parentElement As System.Xml.XmlElement, name As String) As Document

        ' parentElement must not be Nothing, because HasChildNodes is read on it directly. An
        ' element with no children skips the loop and falls through to Return Nothing, which is
        ' the same result an empty For Each would give.
        If parentElement.HasChildNodes Then
            ' ChildNodes holds every node kind, including text, whitespace and comment nodes, so
            ' non-element nodes are visited too and are filtered out by the name test and the
            ' TryCast below.
            For Each item As System.Xml.XmlNode In parentElement.ChildNodes
                ' XmlNode.Name is the qualified name, so a prefixed element such as "x:doc" does
                ' not match a name of "doc". A text node's Name is "#text", and it never matches
                ' an ordinary element name.
                If item.Name = name Then

                    ' A matching node that is not an XmlElement yields Nothing here and the loop
                    ' moves on to the next sibling instead of returning.
                    Dim currentElement As System.Xml.XmlElement = TryCast(item, System.Xml.XmlElement)

                    ' Only the first node that both matches the name and is an element gets to
                    ' this point; the Return further down ends the loop there.
                    If currentElement IsNot Nothing Then
                        ' Each call constructs its own Document for the given provider. Every
                        ' property that a guarded block below does not assign keeps whatever value
                        ' the constructor gave it.
                        Dim resultDocument As New Document(provider)

                        ' a fileId starting at 1 reliably must exist (documents have a file)
                        ' Exception: created offline documents (findder tree: primary files)
                        resultDocument.Id = GetInteger(currentElement, "id")
                        ' ParentId, ParentType, FileId and Title are read without a presence
                        ' check, so whatever GetInteger or GetString yields for a missing
                        ' attribute becomes the stored value.
                        resultDocument.ParentId = GetInteger(currentElement, "parentId")
                        ' CType from Integer to an Enum does not validate the value. For example,
                        ' parentType="99" stores NodeType 99 even if no member has that value, and
                        ' code that selects on the enum has to allow for that.
                        resultDocument.ParentType = CType(GetInteger(currentElement, "parentType"), Enums.NodeType)
                        ' FileId is read with no presence check, the same as Id above.
                        resultDocument.FileId = GetInteger(currentElement, "fileId")
                        ' Title is read unconditionally, like the other core attributes.
                        resultDocument.Title = GetString(currentElement, "title")
                        ' This is the pattern used for most of the method: the attribute is read
                        ' only when it exists. Removing the check would hand a missing attribute
                        ' to GetInteger and overwrite the constructor default.
                        If currentElement.Attributes("phraseMergeType") IsNot Nothing Then
                            ' The integer is cast to PhraseMergeTypeEnum without a range check, so
                            ' an undefined number is stored as is.
                            resultDocument.PhraseMergeType = CType(GetInteger(currentElement, "phraseMergeType"), PhraseMergeTypeEnum)
                        End If
                        ' This custom field id is used together with the PhraseMergeType read just
                        ' above, but the two attributes are checked separately, so either one can
                        ' appear without the other.
                        If currentElement.Attributes("phraseMergeCustomFieldId") IsNot Nothing Then
                            resultDocument.PhraseMergeCustomFieldId = GetInteger(currentElement, "phraseMergeCustomFieldId")
                        End If

                        ' XML attribute lookup is case-sensitive. This one must be spelled
                        ' "DocumentTypeId" with a capital D, unlike its camel-case siblings, and a
                        ' writer that emits "documentTypeId" leaves the property unset.
                        If currentElement.Attributes("DocumentTypeId") IsNot Nothing Then
                            resultDocument.DocumentTypeId = GetInteger(currentElement, "DocumentTypeId")
                        End If

                        ' The guid stays a plain string. It is not parsed or validated here, so
                        ' any text in the attribute is kept.
                        If currentElement.Attributes("guid") IsNot Nothing Then
                            resultDocument.Guid = GetString(currentElement, "guid")
                        End If

                        ' even on web services where the ds is known in the client there is no documentstoreId exposed by the web services. It is determined by the file path only...
                        If currentElement.Attributes("checkOutPath") IsNot Nothing Then
                            ' CheckOutPath is copied as a string; this method does not derive any
                            ' other property from it.
                            resultDocument.CheckOutPath = GetString(currentElement, "checkOutPath")
                        End If

                        ' The id of whoever the document is checked out to comes from its own
                        ' attribute, separate from the path above and from checkOutDate further
                        ' down.
                        If currentElement.Attributes("checkOutToId") IsNot Nothing Then
                            resultDocument.CheckOutToId = GetInteger(currentElement, "checkOutToId")
                        End If

                        ' When documentStoreId is absent, DocumentStoreId keeps its constructor
                        ' value. This method does not derive it from checkOutPath or from any
                        ' other attribute.
                        If currentElement.Attributes("documentStoreId") IsNot Nothing Then
                            resultDocument.DocumentStoreId = GetInteger(currentElement, "documentStoreId")
                        End If
                        ' Deleted is a flag only; the matching deletedBy, deletedDate and
                        ' deletedRef attributes further down are read independently of it and are
                        ' not checked against it.
                        If currentElement.Attributes("deleted") IsNot Nothing Then
                            resultDocument.Deleted = GetBoolean(currentElement, "deleted")
                        End If
                        ' Name is optional, while Title above is always read, so a document can
                        ' carry a title with no name.
                        If currentElement.Attributes("name") IsNot Nothing Then
                            resultDocument.Name = GetString(currentElement, "name")
                        End If
                        ' Extension is read unconditionally, like Title.
                        resultDocument.Extension = GetString(currentElement, "extension")
                        ' CustomData is stored as raw text; the ICustomData implementation gets no
                        ' further parsing from this method.
                        If currentElement.Attributes("customData") IsNot Nothing Then
                            resultDocument.CustomData = GetString(currentElement, "customData")
                        End If
                        If currentElement.Attributes("nearestOUName") IsNot Nothing Then
                            resultDocument.NearestOUName = GetString(currentElement, "nearestOUName")
                        End If

                        ' Created is read without a presence check, while CheckOutDate and others
                        ' are guarded. The text format is whatever GetDate accepts.
                        resultDocument.Created = GetDate(currentElement, "created")
                        If currentElement.Attributes("createdBy") IsNot Nothing Then
                            ' The numeric user id and the two name attributes that follow are
                            ' separate attributes, so the id can be present while either name is
                            ' missing.
                            resultDocument.CreatedBy = GetInteger(currentElement, "createdBy")
                        End If
                        If currentElement.Attributes("createdByName") IsNot Nothing Then
                            resultDocument.CreatedBy_Name = GetString(currentElement, "createdByName")
                        End If
                        If currentElement.Attributes("createdByDisplayName") IsNot Nothing Then
                            resultDocument.CreatedBy_DisplayName = GetString(currentElement, "createdByDisplayName")
                        End If

                        ' LastEdited is read unconditionally, like Created.
                        resultDocument.LastEdited = GetDate(currentElement, "lastEdited")
                        If currentElement.Attributes("lastEditedBy") IsNot Nothing Then
                            resultDocument.LastEditedBy = GetInteger(currentElement, "lastEditedBy")
                        End If
                        If currentElement.Attributes("lastEditedByName") IsNot Nothing Then
                            resultDocument.LastEditedBy_Name = GetString(currentElement, "lastEditedByName")
                        End If
                        ' This attribute starts with a capital L, unlike "lastEditedBy" and
                        ' "lastEditedByName". Because lookup is case-sensitive, a writer must
                        ' match this spelling exactly.
                        If currentElement.Attributes("LastEditedByDisplayName") IsNot Nothing Then
                            resultDocument.LastEditedBy_DisplayName = GetString(currentElement, "LastEditedByDisplayName")
                        End If

                        ' LastUsed is read unconditionally; nothing here checks its order against
                        ' Created or LastEdited.
                        resultDocument.LastUsed = GetDate(currentElement, "lastUsed")
                        If currentElement.Attributes("rank") IsNot Nothing Then
                            ' Rank is taken as an integer as stored; it is not recomputed or
                            ' normalized here.
                            resultDocument.Rank = GetInteger(currentElement, "rank")
                        End If
                        ' Type goes through the same unchecked Integer-to-Enum cast as ParentType.
                        resultDocument.Type = CType(GetInteger(currentElement, "type"), Enums.DocumentType)

                        If currentElement.Attributes("templateId") IsNot Nothing Then
                            ' TemplateId keeps its default when absent; TemplatePath and
                            ' TemplateVersion further down are read separately.
                            resultDocument.TemplateId = GetInteger(currentElement, "templateId")
                        End If

                        If currentElement.Attributes("summary") IsNot Nothing Then
                            resultDocument.Summary = GetString(currentElement, "summary")
                        End If

                        If currentElement.Attributes("searchData") IsNot Nothing Then
                            ' This writes the underscore field directly, unlike the surrounding
                            ' property assignments, so no property setter runs for it.
                            resultDocument._SearchData = GetString(currentElement, "searchData")
                        End If

                        If currentElement.Attributes("fileSize") IsNot Nothing Then
                            ' File size is read as a Long. A 3 GB file is 3,221,225,472 bytes,
                            ' which is more than Integer.MaxValue of 2,147,483,647 but fits a
                            ' Long.
                            resultDocument.FileSize = GetLong(currentElement, "fileSize")
                        End If

                        ' active version
                        resultDocument._ActiveVersion = DocumentVersion.FromXml(provider, currentElement, "activeVersion")
                        ' The active version on the line above is stored straight into the
                        ' _ActiveVersion field, while the latest version goes through its
                        ' property. Each is parsed by DocumentVersion.FromXml from the nested
                        ' element named by the last argument, and neither assignment is guarded.
                        resultDocument.LatestVersion = DocumentVersion.FromXml(provider, currentElement, "latestVersion")
                        ' Number and Published are read unconditionally, while the publisher id
                        ' and names that follow are optional.
                        resultDocument.Number = GetString(currentElement, "number")
                        ' Published is read unconditionally, like Created and LastEdited.
                        resultDocument.Published = GetDate(currentElement, "published")
                        If currentElement.Attributes("publishedBy") IsNot Nothing Then
                            resultDocument.PublishedBy = GetInteger(currentElement, "publishedBy")
                        End If
                        If currentElement.Attributes("publishedByName") IsNot Nothing Then
                            resultDocument.PublishedBy_Name = GetString(currentElement, "publishedByName")
                        End If
                        If currentElement.Attributes("publishedByDisplayName") IsNot Nothing Then
                            resultDocument.PublishedBy_DisplayName = GetString(currentElement, "publishedByDisplayName")
                        End If

                        If currentElement.Attributes("isOffline") IsNot Nothing Then
                            ' IsOffline is optional, but OfflineState on the next line is read
                            ' unconditionally, so the two can come from different sources of
                            ' truth.
                            resultDocument.IsOffline = GetBoolean(currentElement, "isOffline")
                        End If
                        ' OfflineState always receives a value cast from GetInteger, even when the
                        ' attribute is absent.
                        resultDocument.OfflineState = CType(GetInteger(currentElement, "offlineState"), Enums.OfflineState)

                        If currentElement.Attributes("responsible") IsNot Nothing Then
                            ' Responsible and Status are stored as plain integers with no enum
                            ' cast.
                            resultDocument.Responsible = GetInteger(currentElement, "responsible")
                        End If
                        If currentElement.Attributes("status") IsNot Nothing Then
                            resultDocument.Status = GetInteger(currentElement, "status")
                        End If

                        If currentElement.Attributes("readOnlyExtension") IsNot Nothing Then
                            ' ReadOnlyExtension is a boolean flag stored as given; nothing here
                            ' relates it to the Extension value.
                            resultDocument.ReadOnlyExtension = GetBoolean(currentElement, "readOnlyExtension")
                        End If

                        ' Deleted data
                        resultDocument.DeletedBy = Model.Users.UserInformation.FromXml(provider, currentElement, "deletedBy")
                        ' The line above parses DeletedBy as a nested UserInformation element,
                        ' while DeletedById below is a separate attribute. The two are not
                        ' compared, so they can disagree.
                        resultDocument.DeletedDate = GetDate(currentElement, "deletedDate")
                        If currentElement.Attributes("deletedById") IsNot Nothing Then
                            ' DeletedById is only assigned when its attribute exists.
                            resultDocument.DeletedById = GetInteger(currentElement, "deletedById")
                        End If
                        If currentElement.Attributes("deletedRefNodeId") IsNot Nothing Then
                            resultDocument.DeletedRefNodeId = GetInteger(currentElement, "deletedRefNodeId")
                        End If
                        If currentElement.Attributes("deletedRefNodeType") IsNot Nothing Then
                            ' The reference node type uses the same unchecked NodeType cast as
                            ' ParentType.
                            resultDocument.DeletedRefNodeType = CType(GetInteger(currentElement, "deletedRefNodeType"), Enums.NodeType)
                        End If


                        If currentElement.Attributes("entryId") IsNot Nothing Then
                            ' EntryId is a string here, unlike the integer ids around it.
                            resultDocument.EntryId = GetString(currentElement, "entryId")
                        End If

                        ' attachment count
                        If currentElement.Attributes("attachmentCount") IsNot Nothing Then
                            ' A supplied count is stored as given, including 0.
                            resultDocument._AttachmentCount = GetInteger(currentElement, "attachmentCount")
                        Else
                            ' An absent attribute stores -1, so consumers can tell "count not
                            ' supplied" apart from a real count of 0.
                            resultDocument._AttachmentCount = -1
                        End If

                        ' store name
                        If currentElement.Attributes("dsName") IsNot Nothing Then
                            ' The attribute is named "dsName" but fills DocumentStoreName, so a
                            ' writer has to use the short name.
                            resultDocument.DocumentStoreName = GetString(currentElement, "dsName")
                        End If

                        ' online only properties
                        Try
                            ' Everything inside this Try is best effort. If any read throws, the
                            ' exception is discarded, the assignments already made stay, and the
                            ' rest of this block is skipped, but parsing continues with the next
                            ' block.
                            resultDocument.Properties_LastEdited = GetDate(currentElement, "properties_LastEdited")
                            If currentElement.Attributes("properties_LastEditedBy") IsNot Nothing Then
                                resultDocument.Properties_LastEditedBy = GetInteger(currentElement, "properties_LastEditedBy")
                            End If
                            If currentElement.Attributes("properties_LastEditedBy_Name") IsNot Nothing Then
                                resultDocument.Properties_LastEditedBy_Name = GetString(currentElement, "properties_LastEditedBy_Name")
                            End If
                            If currentElement.Attributes("properties_LastEditedBy_DisplayName") IsNot Nothing Then
                                resultDocument.Properties_LastEditedBy_DisplayName = GetString(currentElement, "properties_LastEditedBy_DisplayName")
                            End If
                            If currentElement.Attributes("mailListId") IsNot Nothing Then
                                ' MailListId sits in the same Try as the properties_ values, so a
                                ' failure in an earlier read here also leaves MailListId unset.
                                resultDocument.MailListId = GetInteger(currentElement, "mailListId")
                            End If
                        Catch ex As Exception
                        End Try


                        ' online only properties
                        Try
                            ' A failure reading link or linkType is swallowed by this block's
                            ' empty Catch and does not stop the rest of the document from loading.
                            If currentElement.Attributes("link") IsNot Nothing Then
                                resultDocument.Link = GetString(currentElement, "link")
                            End If
                            If currentElement.Attributes("linkType") IsNot Nothing Then
                                ' LinkType is cast to Enums.LinkType without a range check.
                                resultDocument.LinkType = CType(GetInteger(currentElement, "linkType"), Enums.LinkType)
                            End If
                        Catch ex As Exception
                        End Try

                        ' online only properties
                        Try
                            ' FileStatus has its own Try, so an exception here affects only this
                            ' one property.
                            If currentElement.Attributes("fileStatus") IsNot Nothing Then
                                resultDocument.FileStatus = GetInteger(currentElement, "fileStatus")
                            End If
                        Catch ex As Exception
                        End Try

                        If currentElement.Attributes("reportPath") IsNot Nothing Then
                            ' ReportPath is outside any Try, so an exception from GetString here
                            ' propagates to the caller.
                            resultDocument.ReportPath = GetString(currentElement, "reportPath")
                        End If


                        ' Item returns the first child element with this name. The list is parsed
                        ' only for providers other than the offline provider, so offline documents
                        ' keep the constructor's ExternalPublishList.
                        If currentElement.Item("externalPublishList") IsNot Nothing AndAlso
                            Not TypeOf provider Is Providers.Offline.Provider Then
                            ' The list is parsed with provider.ExternalPublishedElement rather
                            ' than the provider itself.
                            resultDocument.ExternalPublishList = GartaNiaObjectList(Of ExternalPublish.ExternalPublishedElement).FromXml(provider.ExternalPublishedElement, currentElement, "externalPublishList")
                        End If

                        If currentElement.Attributes("description") IsNot Nothing Then
                            resultDocument.Description = GetString(currentElement, "description")
                        End If
                        If currentElement.Attributes("defaultNameFormat") IsNot Nothing Then
                            resultDocument.DefaultNameFormat = GetString(currentElement, "defaultNameFormat")
                        End If
                        If currentElement.Attributes("disableMerge") IsNot Nothing Then
                            ' DisableMerge and DisabledMergeExtension on the next check are
                            ' separate attributes with different spellings, and each sets only its
                            ' own property.
                            resultDocument.DisableMerge = GetBoolean(currentElement, "disableMerge")
                        End If

                        If currentElement.Attributes("disabledMergeExtension") IsNot Nothing Then
                            resultDocument.DisabledMergeExtension = GetBoolean(currentElement, "disabledMergeExtension")
                        End If

                        If currentElement.Attributes("pathToPreview") IsNot Nothing Then
                            ' The preview and thumbnail paths are stored as strings; the byte
                            ' contents further down are read from other attributes and are not
                            ' tied to these paths.
                            resultDocument.PathToPreview = GetString(currentElement, "pathToPreview")
                        End If
                        If currentElement.Attributes("pathToThumbnail") IsNot Nothing Then
                            resultDocument.PathToThumbnail = GetString(currentElement, "pathToThumbnail")
                        End If
                        If currentElement.Attributes("templatePath") IsNot Nothing Then
                            resultDocument.TemplatePath = GetString(currentElement, "templatePath")
                        End If
                        If currentElement.Attributes("documentUsageType") IsNot Nothing Then
                            ' The cast goes to the DocumentUsageTypes enum nested under
                            ' Model.HierachyItems.Organization.Document, not to an enum in Enums.
                            resultDocument.DocumentUsageType = CType(GetInteger(currentElement, "documentUsageType"), Model.HierachyItems.Organization.Document.DocumentUsageTypes)
                        End If

                        If currentElement.Attributes("externalPublishSitePath") IsNot Nothing Then
                            resultDocument.ExternalPublishSitePath = GetString(currentElement, "externalPublishSitePath")
                        End If

                        If currentElement.Attributes("checkOutDate") IsNot Nothing Then
                            ' Unlike Created, this date is guarded, so an absent checkOutDate
                            ' leaves the constructor value.
                            resultDocument.CheckOutDate = GetDate(currentElement, "checkOutDate")
                        End If


                        If currentElement.Attributes("subscriptionId") IsNot Nothing Then
                            resultDocument.SubscriptionId = GetInteger(currentElement, "subscriptionId")
                        End If
                        If currentElement.Attributes("letterMailingListId") IsNot Nothing Then
                            resultDocument.LetterMailingListId = GetInteger(currentElement, "letterMailingListId")
                        End If

                        If currentElement.Attributes("isUsedAsLetterMergeSource") IsNot Nothing Then
                            ' This flag and the shortcut flag below are read independently;
                            ' nothing here checks that they fit together.
                            resultDocument.IsUsedAsLetterMergeSource = GetBoolean(currentElement, "isUsedAsLetterMergeSource")
                        End If
                        If currentElement.Attributes("isLetterMergeSourceShortcut") IsNot Nothing Then
                            resultDocument.IsLetterMergeSourceShortcut = GetBoolean(currentElement, "isLetterMergeSourceShortcut")
                        End If

                        If currentElement.Attributes("treePath") IsNot Nothing Then
                            resultDocument.TreePath = GetString(currentElement, "treePath")
                        End If

                        If currentElement.Attributes("numberSeriesDisplayName") IsNot Nothing Then
                            resultDocument.NumberSeriesDisplayName = GetString(currentElement, "numberSeriesDisplayName")
                        End If
                        If currentElement.Attributes("creationPath") IsNot Nothing Then
                            ' CreationPath and TreePath are stored as given and are not combined
                            ' or checked against each other.
                            resultDocument.CreationPath = GetString(currentElement, "creationPath")
                        End If

                        If currentElement.Item("referencedExcelDocuments") IsNot Nothing Then
                            ' Unlike the other nested lists, this one has no offline-provider
                            ' check, so offline providers parse it too. It is parsed through
                            ' provider.Document.
                            resultDocument.ReferencedExcelDocuments = GartaNiaObjectList(Of Document).FromXml(provider.Document, currentElement, "referencedExcelDocuments")
                        End If

                        If currentElement.Attributes("canViewDocument") IsNot Nothing Then
                            resultDocument.CanViewDocument = GetBoolean(currentElement, "canViewDocument")
                        End If

                        If currentElement.Attributes("outlookItemKind") IsNot Nothing Then
                            ' OutlookItemKind is cast to Enums.OutlookItemKind without validation.
                            resultDocument.OutlookItemKind = CType(GetInteger(currentElement, "outlookItemKind"), Enums.OutlookItemKind)
                        End If

                        If currentElement.Attributes("suppressSettingDefaultValues") IsNot Nothing Then
                            ' This flag is only copied onto the document here; this method does
                            ' not apply or skip any default values based on it.
                            resultDocument.SuppressSettingDefaultValues = GetBoolean(currentElement, "suppressSettingDefaultValues")
                        End If

                        If currentElement.Attributes("hasShortcut") IsNot Nothing Then
                            resultDocument.HasShortcut = GetBoolean(currentElement, "hasShortcut")
                        End If

                        If currentElement.Attributes("hasNotes") IsNot Nothing Then
                            resultDocument.HasNotes = GetBoolean(currentElement, "hasNotes")
                        End If
                        If currentElement.Attributes("hasTasks") IsNot Nothing Then
                            resultDocument.HasTasks = GetBoolean(currentElement, "hasTasks")
                        End If
                        If currentElement.Attributes("enableArchiving") IsNot Nothing Then
                            ' The attribute is named "enableArchiving" but its integer value goes
                            ' into ArchivingAction, so it is read as a number, not a boolean.
                            resultDocument.ArchivingAction = GetInteger(currentElement, "enableArchiving")
                        End If
                        ' HasAttribute gives the same presence test as Attributes(name) IsNot
                        ' Nothing, which the other checks use.
                        If currentElement.HasAttribute("contentPath") Then
                            resultDocument.ContentPath = GetString(currentElement, "contentPath")
                        End If
                        If currentElement.Attributes("thumbnailFileContent") IsNot Nothing Then
                            ' The thumbnail and preview bytes come from attributes, and how the
                            ' text becomes bytes is decided by GetByteArray.
                            resultDocument.ThumbnailFileContent = GetByteArray(currentElement, "thumbnailFileContent")
                        End If
                        If currentElement.Attributes("previewFileContent") IsNot Nothing Then
                            resultDocument.PreviewFileContent = GetByteArray(currentElement, "previewFileContent")
                        End If
                        If currentElement.Attributes("automaticDiscardingState") IsNot Nothing Then
                            ' The discarding state, date and code id at the end of the method are
                            ' read independently and not checked against each other.
                            resultDocument.AutomaticDiscardingState = CType(GetInteger(currentElement, "automaticDiscardingState"), Enums.DiscardingState)
                        End If

                        If currentElement.Attributes("automaticDiscardedDate") IsNot Nothing Then
                            resultDocument.AutomaticDiscardedDate = GetDate(currentElement, "automaticDiscardedDate")
                        End If

                        If currentElement.Attributes("deliveryType") IsNot Nothing Then
                            resultDocument.DeliveryType = GetInteger(currentElement, "deliveryType")
                        End If

                        If currentElement.Attributes("permissionRootRecordId") IsNot Nothing Then
                            ' The root record id and the table id below describe the permission
                            ' root together, but each one is read only when its own attribute
                            ' exists.
                            resultDocument.PermissionRootRecordId = GetInteger(currentElement, "permissionRootRecordId")
                        End If

                        If currentElement.Attributes("permissionRootTableId") IsNot Nothing Then
                            ' The table id is cast to Enums.TableId without validation.
                            resultDocument.PermissionRootTableId = CType(GetInteger(currentElement, "permissionRootTableId"), Enums.TableId)
                        End If

                        If currentElement.Attributes("permissionsDisconnected") IsNot Nothing Then
                            resultDocument.PermissionsDisconnected = GetBoolean(currentElement, "permissionsDisconnected")
                        End If

                        If currentElement.Attributes("templateVersion") IsNot Nothing Then
                            resultDocument.TemplateVersion = GetString(currentElement, "templateVersion")
                        End If

                        If currentElement.Attributes("webEditedDocumentToken") IsNot Nothing Then
                            ' The token is copied as a string and is not interpreted here.
                            resultDocument.WebEditedDocumentToken = GetString(currentElement, "webEditedDocumentToken")
                        End If

                        If currentElement.Attributes("checkOutInWeb") IsNot Nothing Then
                            resultDocument.CheckOutInWeb = GetBoolean(currentElement, "checkOutInWeb")
                        End If

                        If currentElement.Attributes("confidential") IsNot Nothing Then
                            resultDocument.Confidential = GetBoolean(currentElement, "confidential")
                        End If

                        ' mail
                        If currentElement.Item("dailyMailParts") IsNot Nothing AndAlso
                           Not TypeOf provider Is Providers.Offline.Provider Then

                            ' The list is parsed through provider.DocumentMailListPart.
                            resultDocument._DailyMailParts = GartaNiaObjectList(Of MailList.DocumentMailListPart).FromXml(provider.DocumentMailListPart, currentElement, "dailyMailParts")

                        End If

                        If currentElement.Attributes("isDailyMail") IsNot Nothing Then
                            ' IsDailyMail is read from an attribute and is not derived from
                            ' whether dailyMailParts was present.
                            resultDocument.IsDailyMail = GetBoolean(currentElement, "isDailyMail")
                        End If
                        If currentElement.Item("subjects") IsNot Nothing AndAlso
                           Not TypeOf provider Is Providers.Offline.Provider Then

                            ' The subjects are parsed through provider.Subject and, like the other
                            ' nested lists, only for providers other than the offline provider.
                            resultDocument.Subjects = GartaNiaObjectList(Of Subject).FromXml(provider.Subject, currentElement, "subjects")

                        End If
                        If currentElement.Attributes("documentIsBeingEditedNow") IsNot Nothing Then
                            resultDocument.DocumentIsBeingEditedNow = GetBoolean(currentElement, "documentIsBeingEditedNow")
                        End If

                        If currentElement.Attributes("isAttachmentToNotJournalizedDailyMail") IsNot Nothing Then
                            resultDocument.IsAttachmentToNotJournalizedDailyMail = GetBoolean(currentElement, "isAttachmentToNotJournalizedDailyMail")
                        End If

                        If currentElement.Attributes("identityType") IsNot Nothing Then
                            ' IdentityType, IdentityValue and IdentityContactId are read one by
                            ' one, so any combination of them can be present.
                            resultDocument.IdentityType = GetInteger(currentElement, "identityType")
                        End If

                        If currentElement.Attributes("identityValue") IsNot Nothing Then
                            resultDocument.IdentityValue = GetString(currentElement, "identityValue")
                        End If

                        If currentElement.Attributes("identityContactId") IsNot Nothing Then
                            resultDocument.IdentityContactId = GetInteger(currentElement, "identityContactId")
                        End If

                        If currentElement.Attributes("sqlServerUtcDate") IsNot Nothing Then
                            ' The value is taken as given and not converted between time zones
                            ' here.
                            resultDocument.SqlServerUtcDate = GetDate(currentElement, "sqlServerUtcDate")
                        End If

                        If currentElement.Attributes("discussed") IsNot Nothing Then
                            resultDocument.Discussed = GetBoolean(currentElement, "discussed")
                        End If

                        If currentElement.Attributes("imageSize") IsNot Nothing Then
                            ' ImageSize stays text and is not split into dimensions.
                            resultDocument.ImageSize = GetString(currentElement, "imageSize")
                        End If

                        ' documents visit status, this visit status is offline relevant
                        If currentElement.Attributes("visitStatus") IsNot Nothing Then
                            ' The value is cast to Model.Web.VisitStatus, not to an Enums type.
                            resultDocument.VisitStatus = CType(GetInteger(currentElement, "visitStatus"), Model.Web.VisitStatus)
                        End If

                        If currentElement.Attributes("documentDirection") IsNot Nothing Then
                            resultDocument.DocumentDirection = CType(GetInteger(currentElement, "documentDirection"), Enums.DocumentDirection)
                        End If

                        If currentElement.Attributes("publicAccess") IsNot Nothing Then
                            ' PublicAccess and PublicAccessStatus below are separate enums, and
                            ' each comes from its own attribute.
                            resultDocument.PublicAccess = CType(GetInteger(currentElement, "publicAccess"), Enums.PublicAccess)
                        End If

                        If currentElement.Attributes("useAsSource") IsNot Nothing Then
                            resultDocument.UseAsSource = GetBoolean(currentElement, "useAsSource")
                        End If

                        If currentElement.Attributes("pacReferenceId") IsNot Nothing Then
                            resultDocument.PACReferenceId = GetInteger(currentElement, "pacReferenceId")
                        End If

                        If currentElement.Attributes("publicAccessStatus") IsNot Nothing Then
                            resultDocument.PublicAccessStatus = CType(GetInteger(currentElement, "publicAccessStatus"), Enums.PublicAccessStatus)
                        End If

                        ' agenda item
                        If currentElement.Attributes("agendaItemId") IsNot Nothing Then
                            ' AgendaItemId must be set before the next check, which depends on it.
                            resultDocument.AgendaItemId = GetInteger(currentElement, "agendaItemId")
                        End If
                        ' All three conditions must hold. For example, agendaItemId="0" with an
                        ' agendaItem child present parses nothing, and a missing agendaItemId
                        ' leaves the constructor value to decide the test.
                        If resultDocument.AgendaItemId > 0 AndAlso
                           currentElement.Item("agendaItem") IsNot Nothing AndAlso
                           Not TypeOf provider Is Providers.Offline.Provider Then

                            ' FirstChild is the first child node of the agendaItem wrapper
                            ' element, so the agenda data sits one level below the element named
                            ' agendaItem.
                            resultDocument.AgendaItem = Model.Agenda.AgendaItem.FromXml(provider, currentElement.Item("agendaItem").FirstChild)
                        End If

                        ' offline relevant properties
                        If currentElement.Attributes("isWriteProtected") IsNot Nothing Then
                            resultDocument.IsWriteProtected = GetBoolean(currentElement, "isWriteProtected")
                        End If

                        If currentElement.Attributes("currencyId") IsNot Nothing Then
                            resultDocument.CurrencyId = GetInteger(currentElement, "currencyId")
                        End If

                        If currentElement.Attributes("locked") IsNot Nothing Then
                            resultDocument.Locked = GetBoolean(currentElement, "locked")
                        End If

                        If currentElement.HasAttribute("parentFileIsLocked") Then
                            resultDocument.ParentFileIsLocked = GetBoolean(currentElement, "parentFileIsLocked")
                        End If

                        If currentElement.HasAttribute("hasAttachment") Then
                            resultDocument.HasAttachment = GetBoolean(currentElement, "hasAttachment")
                        End If

                        If currentElement.HasAttribute("signingRoleTypeId") Then
                            resultDocument.SigningRoleTypeId = GetInteger(currentElement, "signingRoleTypeId")
                        End If


                        If currentElement.HasAttribute("skipRequestSigningForm") Then
                            resultDocument.SkipRequestSigningForm = GetBoolean(currentElement, "skipRequestSigningForm")
                        End If

                        If currentElement.HasAttribute("skipSigningMarkerEditor") Then
                            resultDocument.SkipSigningMarkerEditor = GetBoolean(currentElement, "skipSigningMarkerEditor")
                        End If

                        If currentElement.HasAttribute("signingMessageId") Then
                            resultDocument.SigningMessageId = GetInteger(currentElement, "signingMessageId")
                        End If

                        If currentElement.HasAttribute("certifiedBySigning") Then
                            ' The integer is cast to SigningEnums.SigningType, not to an Enums
                            ' type.
                            resultDocument.CertifiedBySigning = CType(GetInteger(currentElement, "certifiedBySigning"), SigningEnums.SigningType)
                        End If

                        If currentElement.HasAttribute("phraseMergePostAlias") Then
                            resultDocument.PhraseMergePostAlias = GetString(currentElement, "phraseMergePostAlias")
                        End If

                        If currentElement.HasAttribute("phraseMergeCustomFieldValueString") Then
                            resultDocument.PhraseMergeCustomFieldValueString = GetString(currentElement, "phraseMergeCustomFieldValueString")
                        End If

                        If currentElement.HasAttribute("isPDFProtected") Then
                            resultDocument.IsPDFProtected = GetBoolean(currentElement, "isPDFProtected")
                        End If

                        If currentElement.HasAttribute("dateTaken") Then
                            ' DateTaken is guarded, unlike Created.
                            resultDocument.DateTaken = GetDate(currentElement, "dateTaken")
                        End If

                        ' onedrive
                        If currentElement.Item("oneDriveItem") IsNot Nothing AndAlso
                           Not TypeOf provider Is Providers.Offline.Provider Then
                            ' As with the agenda item, the wrapper element's first child node is
                            ' parsed, and nothing is parsed for the offline provider.
                            resultDocument.OneDriveItem = OneDrive.PublishedToOneDriveItem.FromXml(provider, currentElement.Item("oneDriveItem").FirstChild)
                        End If

                        If currentElement.HasAttribute("isInProcessSigning") Then
                            resultDocument.IsInProcessSigning = GetBoolean(currentElement, "isInProcessSigning")
                        End If

                        If currentElement.Attributes("automaticDiscardingCodeId") IsNot Nothing Then
                            resultDocument.AutomaticDiscardingCodeId = GetInteger(currentElement, "automaticDiscardingCodeId")
                        End If

                        ' Returns straight from inside the loop, so the rest of the sibling nodes
                        ' are never visited.
                        Return resultDocument

                    End If
                End If
            Next
        End If
        ' Reached when there are no children or when no child element matches, so callers must
        ' handle Nothing.
        Return Nothing
    End Function

    ' added UploadPath (in user friendly conventions so it is not needed for FromXml)
    Public Shared Function FromUserFriendlyXml(provider As GartaNia.Fundamentals.Model.Provider, currentElement As System.Xml.XmlElement, version As String) As Document

        ' The version must match exactly, so "1", "1.00" or " 1.0" all fall through to Case Else.
        Select Case version
            Case "1.0"
                ' Version 1.0 is handed to the Protected parser below.
                Return FromUserFriendlyXmlVersion1_0(provider, currentElement)

            Case Else
                ' For example, version "2.0" throws with the message 'Parsing is not implemented
                ' for type "Document" in  version 2.0', with the type name taken from GetType.
                Throw New NotImplementedException("Parsing is not implemented for type """ & GetType(Document).Name & """ in  version " & version)
        End Select

    End Function

    ''' <summary>
    ''' Because it is Protected Shared, this parser can be called from Document and from derived
    ''' types, but not by outside callers, who must go through FromUserFriendlyXml.
    ''' </summary>
    Protected Shared Function FromUserFriendlyXmlVersion1_0(provider As GartaNia.Fundamentals.Model.Provider, currentElement As System.Xml.XmlElement) As Document
        ' currentElement is the document element itself, passed to the two-argument FromXml,
        ' unlike the three-argument overload, which searches the children of a parent.
        Dim result = FromXml(provider, currentElement)

        ' Item finds only a direct child element named uploadFile; deeper descendants are not
        ' searched.
        Dim uploadFileElement = currentElement.Item("uploadFile")
        If uploadFileElement IsNot Nothing Then
            ' The one-argument GetString reads from the uploadFile element itself rather than from
            ' an attribute of currentElement.
            result.UploadFile = GetString(uploadFileElement)
        End If

        ' Without an uploadFile element, UploadFile keeps whatever value the FromXml call
        ' produced.
        Return result

    End Function

#End Region
End Class
End Namespace
