' Writes a Document's state into System.Xml as attributes and nested child elements through two
' ToXml overloads. The overloads share most keys but differ in which values they always write. The
' Sub overload builds a new element with a caller-chosen name, fills it and appends it to the
' parent last. The Function overload fills the element returned by the base class ToXml and hands
' it back. Both finish with AddContentToXml, which checks a size total before attaching thumbnail
' and preview content. ToUserFriendlyXmlVersion1_0 routes to the Function overload.
Imports System.Xml
Imports Gartania.CustomDataFields
Imports Gartania.CustomDataFields.DataTypes
Imports Gartania.CustomDataFields.IoC
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.IoC
Imports GartaNia.Fundamentals.Model.Basic.Attribute
Imports GartaNia.Fundamentals.Model.Providers.DialogResults
Imports GartaNia.Fundamentals.Model.Providers.Offline
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Interfaces.GartaNia
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Model.Extensions
Imports GartaNia.Provider.Functions
Imports GartaNia.Fundamentals.Model.Exceptions

Namespace Model

    Partial Public Class Document
        Inherits GartaNiaObject
        Implements ICustomData
        Implements IObjectWithParts
        Implements IEditableObject
        Implements IObjectWithPermissions
        Implements IObjectWithOffline
        Implements IAddigionalLogArgumentsSupport
        Implements IObjectWithConversations

        ''' <summary>
        ''' Serializes into a new element whose name the caller chooses. Compared with the Function
        ''' overload, it always writes several keys the other writes only when set, such as
        ''' isOffline, responsible, status, deletedById and description. It alone writes fileSize
        ''' and imageSize. It never writes parts, taxonomy, conversation, documentMailList or
        ''' emailTemplateSubject. The element is appended only after every attribute and child is in
        ''' place, so an exception from any step, including AddContentToXml, leaves parentElement
        ''' unchanged.
        ''' </summary>
        Public Overloads Sub ToXml(parentElement As XmlElement, name As String)


            ' The element is created through the parent's OwnerDocument because an XmlElement can
            ' only be appended to a node of the document that created it. It stays detached until
            ' the final AppendChild.
            Dim projectNode As XmlElement = parentElement.OwnerDocument.CreateElement(name)


            SetAttribute(projectNode, "id", Id)
            SetAttribute(projectNode, "parentId", ParentId)
            SetAttribute(projectNode, "parentType", ParentType)
            SetAttribute(projectNode, "fileId", FileId)
            SetAttribute(projectNode, "fileStatus", FileStatus)
            SetAttribute(projectNode, "title", Title)
            SetAttribute(projectNode, "phraseMergeType", PhraseMergeType)
            ' Numeric ids throughout are written only when positive. An id of 0 therefore produces
            ' no phraseMergeCustomFieldId attribute at all, rather than one holding 0.
            If PhraseMergeCustomFieldId > 0 Then SetAttribute(projectNode, "phraseMergeCustomFieldId", PhraseMergeCustomFieldId)

            ' This key is capitalised unlike its neighbours. XML attribute names are
            ' case-sensitive, so changing its case changes the output key.
            SetAttribute(projectNode, "DocumentTypeId", DocumentTypeId)
            ' String values are guarded with IsNullOrEmpty, so both Nothing and an empty string
            ' leave the attribute out.
            If Not String.IsNullOrEmpty(Guid) Then SetAttribute(projectNode, "guid", Guid)
            If Not String.IsNullOrEmpty(CheckOutPath) Then SetAttribute(projectNode, "checkOutPath", CheckOutPath)
            If CheckOutToId > 0 Then SetAttribute(projectNode, "checkOutToId", CheckOutToId)
            If DocumentStoreId > 0 Then SetAttribute(projectNode, "documentStoreId", DocumentStoreId)
            ' Boolean flags in this overload are mostly written only when True, so a False value
            ' and a missing key look the same in the output.
            If Deleted Then SetAttribute(projectNode, "deleted", Deleted)

            ' Me is required here. The parameter called name shadows the Name property inside this
            ' method, since VB names are case-insensitive. Without Me, the check and the value
            ' would read the element name passed in.
            If Not String.IsNullOrEmpty(Me.Name) Then SetAttribute(projectNode, "name", Me.Name)
            SetAttribute(projectNode, "extension", Extension)

            If Not String.IsNullOrEmpty(CustomData) Then SetAttribute(projectNode, "customData", CustomData)
            If Not String.IsNullOrEmpty(NearestOUName) Then SetAttribute(projectNode, "nearestOUName", NearestOUName)

            SetAttribute(projectNode, "created", Created)
            If CreatedBy > 0 Then SetAttribute(projectNode, "createdBy", CreatedBy)
            If Not String.IsNullOrEmpty(CreatedBy_Name) Then SetAttribute(projectNode, "createdByName", CreatedBy_Name)
            If Not String.IsNullOrEmpty(CreatedBy_DisplayName) Then SetAttribute(projectNode, "createdByDisplayName", CreatedBy_DisplayName)

            SetAttribute(projectNode, "lastEdited", LastEdited)
            If LastEditedBy > 0 Then SetAttribute(projectNode, "lastEditedBy", LastEditedBy)
            If Not String.IsNullOrEmpty(LastEditedBy_Name) Then SetAttribute(projectNode, "lastEditedByName", LastEditedBy_Name)
            ' The capital L in LastEditedByDisplayName is part of the key, and the Function
            ' overload uses the same spelling.
            If Not String.IsNullOrEmpty(LastEditedBy_DisplayName) Then SetAttribute(projectNode, "LastEditedByDisplayName", LastEditedBy_DisplayName)

            SetAttribute(projectNode, "lastUsed", LastUsed)
            If Rank > 0 Then SetAttribute(projectNode, "rank", Rank)
            SetAttribute(projectNode, "type", Type)
            If TemplateId > 0 Then SetAttribute(projectNode, "templateId", TemplateId)
            ' Summary and Description are the only values run through RemoveIllegalXMLChars before
            ' being stored. Other strings such as Title are written unchanged.
            If Not String.IsNullOrEmpty(Summary) Then SetAttribute(projectNode, "summary", StringHelperFunctions.String.RemoveIllegalXMLChars(Summary))
            ' Reads the _SearchData field directly rather than a property.
            If Not String.IsNullOrEmpty(_SearchData) Then SetAttribute(projectNode, "searchData", _SearchData)
            SetAttribute(projectNode, "number", Number)
            SetAttribute(projectNode, "published", Published)
            If PublishedBy > 0 Then SetAttribute(projectNode, "publishedBy", PublishedBy)
            If Not String.IsNullOrEmpty(PublishedBy_Name) Then SetAttribute(projectNode, "publishedByName", PublishedBy_Name)
            If Not String.IsNullOrEmpty(PublishedBy_DisplayName) Then SetAttribute(projectNode, "publishedByDisplayName", PublishedBy_DisplayName)
            SetAttribute(projectNode, "fileSize", FileSize)
            SetAttribute(projectNode, "isOffline", IsOffline)
            SetAttribute(projectNode, "offlineState", OfflineState)
            SetAttribute(projectNode, "responsible", Responsible)
            SetAttribute(projectNode, "status", Status)
            SetAttribute(projectNode, "readOnlyExtension", ReadOnlyExtension)
            SetAttribute(projectNode, "deletedDate", DeletedDate)
            SetAttribute(projectNode, "deletedById", DeletedById)
            ' DeletedBy becomes a child element, not an attribute. Child elements are part of
            ' InnerXml, so it counts toward the size total checked in AddContentToXml.
            If Not DeletedBy Is Nothing Then DeletedBy.ToXml(projectNode, "deletedBy")
            SetAttribute(projectNode, "deletedRefNodeId", DeletedRefNodeId)
            SetAttribute(projectNode, "deletedRefNodeType", DeletedRefNodeType)
            SetAttribute(projectNode, "entryId", EntryId)
            SetAttribute(projectNode, "properties_LastEdited", Properties_LastEdited)
            SetAttribute(projectNode, "properties_LastEditedBy", Properties_LastEditedBy)
            SetAttribute(projectNode, "properties_LastEditedBy_Name", Properties_LastEditedBy_Name)
            SetAttribute(projectNode, "properties_LastEditedBy_DisplayName", Properties_LastEditedBy_DisplayName)
            ' A negative _AttachmentCount is left out while 0 is written. For example, -1 yields
            ' no attachmentCount attribute, and 0 yields one.
            If _AttachmentCount >= 0 Then
                SetAttribute(projectNode, "attachmentCount", _AttachmentCount)
            End If
            SetAttribute(projectNode, "dsName", DocumentStoreName)
            SetAttribute(projectNode, "link", Link)
            SetAttribute(projectNode, "linkType", LinkType)
            If MailListId > 0 Then SetAttribute(projectNode, "mailListId", MailListId)

            ' _ActiveVersion is read from its field, while LatestVersion here goes through the
            ' property. The Function overload reads the _LatestVersion field instead.
            If _ActiveVersion IsNot Nothing Then _ActiveVersion.ToXml(projectNode, "activeVersion")
            If LatestVersion IsNot Nothing Then LatestVersion.ToXml(projectNode, "latestVersion")

            ' In this overload Description is written even when it is empty. The Function overload
            ' skips it when it is null or empty.
            SetAttribute(projectNode, "description", StringHelperFunctions.String.RemoveIllegalXMLChars(Description))
            SetAttribute(projectNode, "defaultNameFormat", DefaultNameFormat)
            If DisableMerge Then SetAttribute(projectNode, "disableMerge", DisableMerge)
            ' HasValue is tested on the nullable backing field, and the value is then written
            ' through the DisabledMergeExtension property. Without a value the key is omitted.
            If _DisabledMergeExtension.HasValue Then SetAttribute(projectNode, "disabledMergeExtension", DisabledMergeExtension)

            If Not String.IsNullOrEmpty(ReportPath) Then SetAttribute(projectNode, "reportPath", ReportPath)
            If Not String.IsNullOrEmpty(PathToPreview) Then SetAttribute(projectNode, "pathToPreview", PathToPreview)
            If Not String.IsNullOrEmpty(PathToThumbnail) Then SetAttribute(projectNode, "pathToThumbnail", PathToThumbnail)
            If Not String.IsNullOrEmpty(TemplatePath) Then SetAttribute(projectNode, "templatePath", TemplatePath)
            SetAttribute(projectNode, "documentUsageType", DocumentUsageType)
            ' TypeOf ... Is matches the Offline Provider and any class derived from it. For such
            ' providers the external publish list is not serialized at all.
            If Not TypeOf Provider Is Providers.Offline.Provider Then
                If ExternalPublishList IsNot Nothing Then ExternalPublishList.ToXml(projectNode, "externalPublishList")
            End If

            If Not String.IsNullOrEmpty(ExternalPublishSitePath) Then SetAttribute(projectNode, "externalPublishSitePath", ExternalPublishSitePath)
            SetAttribute(projectNode, "checkOutDate", CheckOutDate)
            If SubscriptionId > 0 Then SetAttribute(projectNode, "subscriptionId", SubscriptionId)
            If LetterMailingListId > 0 Then SetAttribute(projectNode, "letterMailingListId", LetterMailingListId)
            If IsUsedAsLetterMergeSource Then SetAttribute(projectNode, "isUsedAsLetterMergeSource", IsUsedAsLetterMergeSource)
            If IsLetterMergeSourceShortcut Then SetAttribute(projectNode, "isLetterMergeSourceShortcut", IsLetterMergeSourceShortcut)
            If Not String.IsNullOrEmpty(TreePath) Then SetAttribute(projectNode, "treePath", TreePath)
            ' Here numberSeriesDisplayName is always written, even when empty. The Function
            ' overload tests it first.
            SetAttribute(projectNode, "numberSeriesDisplayName", NumberSeriesDisplayName(False))
            If Not String.IsNullOrEmpty(CreationPath) Then SetAttribute(projectNode, "creationPath", CreationPath)
            ' Uses the _ReferencedExcelDocuments field, whereas the Function overload reads the
            ' ReferencedExcelDocuments property.
            If _ReferencedExcelDocuments IsNot Nothing Then _ReferencedExcelDocuments.ToXml(projectNode, "referencedExcelDocuments")
            If CanViewDocument Then SetAttribute(projectNode, "canViewDocument", CanViewDocument)
            SetAttribute(projectNode, "outlookItemKind", OutlookItemKind)
            If SuppressSettingDefaultValues Then SetAttribute(projectNode, "suppressSettingDefaultValues", SuppressSettingDefaultValues)
            If HasShortcut Then SetAttribute(projectNode, "hasShortcut", HasShortcut)
            If HasNotes Then SetAttribute(projectNode, "hasNotes", HasNotes)
            If HasTasks Then SetAttribute(projectNode, "hasTasks", HasTasks)
            ' The key enableArchiving carries ArchivingAction. The key and property names differ,
            ' so trace this value by its key.
            SetAttribute(projectNode, "enableArchiving", ArchivingAction)
            If Discussed Then SetAttribute(projectNode, "discussed", Discussed)
            SetAttribute(projectNode, "automaticDiscardingState", AutomaticDiscardingState)
            SetAttribute(projectNode, "automaticDiscardedDate", AutomaticDiscardedDate)
            SetAttribute(projectNode, "deliveryType", DeliveryType)

            ' These three permission values are written unconditionally in both overloads.
            SetAttribute(projectNode, "permissionRootRecordId", PermissionRootRecordId)
            SetAttribute(projectNode, "permissionRootTableId", PermissionRootTableId)
            SetAttribute(projectNode, "permissionsDisconnected", PermissionsDisconnected)

            SetAttribute(projectNode, "templateVersion", TemplateVersion)
            SetAttribute(projectNode, "webEditedDocumentToken", WebEditedDocumentToken)
            If CheckOutInWeb Then SetAttribute(projectNode, "checkOutInWeb", CheckOutInWeb)
            If Confidential Then SetAttribute(projectNode, "confidential", Confidential)

            ' Like the external publish list, _DailyMailParts is skipped for the Offline Provider
            ' and its subclasses.
            If Not TypeOf Provider Is Providers.Offline.Provider Then
                If _DailyMailParts IsNot Nothing Then _DailyMailParts.ToXml(projectNode, "dailyMailParts")
            End If

            SetAttribute(projectNode, "identityType", IdentityType)
            SetAttribute(projectNode, "identityValue", IdentityValue)

            If IdentityContactId > 0 Then SetAttribute(projectNode, "identityContactId", IdentityContactId)

            If IsDailyMail Then SetAttribute(projectNode, "isDailyMail", IsDailyMail)

            If _Subjects IsNot Nothing Then _Subjects.ToXml(projectNode, "subjects")

            If DocumentIsBeingEditedNow Then SetAttribute(projectNode, "documentIsBeingEditedNow", DocumentIsBeingEditedNow)

            If IsAttachmentToNotJournalizedDailyMail Then SetAttribute(projectNode, "isAttachmentToNotJournalizedDailyMail", IsAttachmentToNotJournalizedDailyMail)
            SetAttribute(projectNode, "sqlServerUtcDate", SqlServerUtcDate)

            SetAttribute(projectNode, "imageSize", ImageSize)

            SetAttribute(projectNode, "visitStatus", VisitStatus)

            SetAttribute(projectNode, "documentDirection", DocumentDirection)

            SetAttribute(projectNode, "publicAccess", PublicAccess)

            If UseAsSource Then SetAttribute(projectNode, "useAsSource", UseAsSource)

            If PACReferenceId > 0 Then SetAttribute(projectNode, "pacReferenceId", PACReferenceId)

            SetAttribute(projectNode, "publicAccessStatus", PublicAccessStatus)

            If AgendaItemId > 0 Then SetAttribute(projectNode, "agendaItemId", AgendaItemId)
            ' AndAlso short-circuits, so AgendaItem(False) is not called at all when AgendaItemId
            ' is 0 or less. When the id is positive it is called twice: once for the test and once
            ' to write the child.
            If AgendaItemId > 0 AndAlso AgendaItem(False) IsNot Nothing Then
                AgendaItem(False).ToXml(projectNode, "agendaItem")
            End If

            If IsWriteProtected Then SetAttribute(projectNode, "isWriteProtected", IsWriteProtected)

            If CurrencyId > 0 Then SetAttribute(projectNode, "currencyId", CurrencyId)
            If Locked Then SetAttribute(projectNode, "locked", Locked)
            If ParentFileIsLocked Then SetAttribute(projectNode, "parentFileIsLocked", ParentFileIsLocked)
            If HasAttachment Then SetAttribute(projectNode, "hasAttachment", HasAttachment)
            If SigningRoleTypeId > 0 Then SetAttribute(projectNode, "signingRoleTypeId", SigningRoleTypeId)
            If SkipRequestSigningForm Then SetAttribute(projectNode, "skipRequestSigningForm", SkipRequestSigningForm)
            If SkipSigningMarkerEditor Then SetAttribute(projectNode, "skipSigningMarkerEditor", SkipSigningMarkerEditor)
            If SigningMessageId > 0 Then SetAttribute(projectNode, "signingMessageId", SigningMessageId)
            ' CertifiedBySigning(False) is evaluated once for the Select and again for the value.
            ' Only results from -1 through 3 inclusive are written, converted with CInt. For
            ' example, 2 writes the attribute, while 4 or -2 write nothing.
            Select Case CertifiedBySigning(False)
                Case -1 To 3
                    SetAttribute(projectNode, "certifiedBySigning", CInt(CertifiedBySigning(False)))
            End Select
            If Not String.IsNullOrEmpty(PhraseMergePostAlias) Then SetAttribute(projectNode, "phraseMergePostAlias", PhraseMergePostAlias)
            If Not String.IsNullOrEmpty(PhraseMergeCustomFieldValueString) Then SetAttribute(projectNode, "phraseMergeCustomFieldValueString", PhraseMergeCustomFieldValueString)
            If IsPDFProtected Then SetAttribute(projectNode, "isPDFProtected", IsPDFProtected)
            ' The dateTaken key depends on the IsDateTakenDateFilled flag, not on DateTaken
            ' itself.
            If IsDateTakenDateFilled Then SetAttribute(projectNode, "dateTaken", DateTaken)
            If Not OneDriveItem Is Nothing Then OneDriveItem.ToXml(projectNode, "oneDriveItem")

            If Not String.IsNullOrEmpty(ContentPath) Then SetAttribute(projectNode, "contentPath", ContentPath)
            If IsInProcessSigning Then SetAttribute(projectNode, "isInProcessSigning", IsInProcessSigning)
            If AutomaticDiscardingCodeId > 0 Then SetAttribute(projectNode, "automaticDiscardingCodeId", AutomaticDiscardingCodeId)
            ' Runs after all child elements are appended, so its size check sees their XML. If it
            ' throws RequestMaxLengthExceedException, projectNode is never attached to
            ' parentElement.
            AddContentToXml(projectNode)

            parentElement.AppendChild(projectNode)

        End Sub


        ''' <summary>
        ''' Fills the element returned by the base class ToXml and returns it, so the base decides
        ''' the element's name. It adds emailTemplateSubject and, for non-offline providers, the
        ''' parts, taxonomy, conversation and documentMailList children. Many zero, False, None or
        ''' empty values are written only when set. It always writes disableMerge,
        ''' isUsedAsLetterMergeSource, isLetterMergeSourceShortcut and canViewDocument. The Sub
        ''' overload writes those four only when True or non-empty.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim projectNode As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(projectNode, "id", Id)
            SetAttribute(projectNode, "parentId", ParentId)
            SetAttribute(projectNode, "parentType", ParentType)
            SetAttribute(projectNode, "fileId", FileId)
            SetAttribute(projectNode, "fileStatus", FileStatus)
            SetAttribute(projectNode, "title", Title)
            SetAttribute(projectNode, "phraseMergeType", PhraseMergeType)
            If PhraseMergeCustomFieldId > 0 Then SetAttribute(projectNode, "phraseMergeCustomFieldId", PhraseMergeCustomFieldId)
            SetAttribute(projectNode, "DocumentTypeId", DocumentTypeId)



            If Not String.IsNullOrEmpty(Guid) Then SetAttribute(projectNode, "guid", Guid)
            If Not String.IsNullOrEmpty(CheckOutPath) Then SetAttribute(projectNode, "checkOutPath", CheckOutPath)
            If CheckOutToId > 0 Then SetAttribute(projectNode, "checkOutToId", CheckOutToId)
            If DocumentStoreId > 0 Then SetAttribute(projectNode, "documentStoreId", DocumentStoreId)
            If Deleted Then SetAttribute(projectNode, "deleted", Deleted)

            ' No parameter is named name here, so Name refers to the document's own property.
            If Not String.IsNullOrEmpty(Name) Then SetAttribute(projectNode, "name", Name)
            SetAttribute(projectNode, "extension", Extension)

            If Not String.IsNullOrEmpty(CustomData) Then SetAttribute(projectNode, "customData", CustomData)
            If Not String.IsNullOrEmpty(NearestOUName) Then SetAttribute(projectNode, "nearestOUName", NearestOUName)

            ' emailTemplateSubject carries EmailSubject and appears only in this overload.
            If Not String.IsNullOrEmpty(EmailSubject) Then SetAttribute(projectNode, "emailTemplateSubject", EmailSubject)

            SetAttribute(projectNode, "created", Created)
            If CreatedBy > 0 Then SetAttribute(projectNode, "createdBy", CreatedBy)
            If Not String.IsNullOrEmpty(CreatedBy_Name) Then SetAttribute(projectNode, "createdByName", CreatedBy_Name)
            If Not String.IsNullOrEmpty(CreatedBy_DisplayName) Then SetAttribute(projectNode, "createdByDisplayName", CreatedBy_DisplayName)

            SetAttribute(projectNode, "lastEdited", LastEdited)
            If LastEditedBy > 0 Then SetAttribute(projectNode, "lastEditedBy", LastEditedBy)
            If Not String.IsNullOrEmpty(LastEditedBy_Name) Then SetAttribute(projectNode, "lastEditedByName", LastEditedBy_Name)
            If Not String.IsNullOrEmpty(LastEditedBy_DisplayName) Then SetAttribute(projectNode, "LastEditedByDisplayName", LastEditedBy_DisplayName)

            SetAttribute(projectNode, "lastUsed", LastUsed)
            If Rank > 0 Then SetAttribute(projectNode, "rank", Rank)
            SetAttribute(projectNode, "type", Type)
            If TemplateId > 0 Then SetAttribute(projectNode, "templateId", TemplateId)
            If Not String.IsNullOrEmpty(Summary) Then SetAttribute(projectNode, "summary", StringHelperFunctions.String.RemoveIllegalXMLChars(Summary))
            If Not String.IsNullOrEmpty(_SearchData) Then SetAttribute(projectNode, "searchData", _SearchData)
            SetAttribute(projectNode, "number", Number)
            SetAttribute(projectNode, "published", Published)
            If PublishedBy > 0 Then SetAttribute(projectNode, "publishedBy", PublishedBy)
            If Not String.IsNullOrEmpty(PublishedBy_Name) Then SetAttribute(projectNode, "publishedByName", PublishedBy_Name)
            If Not String.IsNullOrEmpty(PublishedBy_DisplayName) Then SetAttribute(projectNode, "publishedByDisplayName", PublishedBy_DisplayName)

            If _ActiveVersion IsNot Nothing Then _ActiveVersion.ToXml(projectNode, "activeVersion")
            ' Reads the _LatestVersion field, not the LatestVersion property used by the Sub
            ' overload.
            If _LatestVersion IsNot Nothing Then _LatestVersion.ToXml(projectNode, "latestVersion")

            ' All four collections are skipped for the Offline Provider and its subclasses.
            ' _JournalItems is written under the key taxonomy and _ConversationItems under
            ' conversation.
            If Not TypeOf Provider Is Providers.Offline.Provider Then
                If _Parts IsNot Nothing Then _Parts.ToXml(projectNode, "parts")
                If _JournalItems IsNot Nothing Then _JournalItems.ToXml(projectNode, "taxonomy")
                If _ConversationItems IsNot Nothing Then _ConversationItems.ToXml(projectNode, "conversation")
                If _DocumentMailList IsNot Nothing Then _DocumentMailList.ToXml(projectNode, "documentMailList")
            End If


            ' Unlike the Sub overload, isOffline appears only when True, and responsible and
            ' status only when positive.
            If IsOffline Then SetAttribute(projectNode, "isOffline", IsOffline)

            SetAttribute(projectNode, "offlineState", OfflineState)
            If Responsible > 0 Then SetAttribute(projectNode, "responsible", Responsible)
            If Status > 0 Then SetAttribute(projectNode, "status", Status)
            If ReadOnlyExtension Then SetAttribute(projectNode, "readOnlyExtension", ReadOnlyExtension)
            SetAttribute(projectNode, "deletedDate", DeletedDate)
            If DeletedById > 0 Then SetAttribute(projectNode, "deletedById", DeletedById)
            If Not DeletedBy Is Nothing Then DeletedBy.ToXml(projectNode, "deletedBy")
            If DeletedRefNodeId > 0 Then SetAttribute(projectNode, "deletedRefNodeId", DeletedRefNodeId)
            ' The enum comparison writes deletedRefNodeType only for values ordered above
            ' NodeType.None. None itself, and anything below it, is omitted.
            If DeletedRefNodeType > Enums.NodeType.None Then SetAttribute(projectNode, "deletedRefNodeType", DeletedRefNodeType)
            If Not String.IsNullOrEmpty(EntryId) Then SetAttribute(projectNode, "entryId", EntryId)
            SetAttribute(projectNode, "properties_LastEdited", Properties_LastEdited)
            If Properties_LastEditedBy > 0 Then SetAttribute(projectNode, "properties_LastEditedBy", Properties_LastEditedBy)
            If Not String.IsNullOrEmpty(Properties_LastEditedBy_Name) Then SetAttribute(projectNode, "properties_LastEditedBy_Name", Properties_LastEditedBy_Name)
            If Not String.IsNullOrEmpty(Properties_LastEditedBy_DisplayName) Then SetAttribute(projectNode, "properties_LastEditedBy_DisplayName", Properties_LastEditedBy_DisplayName)
            ' Same rule as the Sub overload: -1 omits the key, 0 writes it.
            If _AttachmentCount >= 0 Then
                SetAttribute(projectNode, "attachmentCount", _AttachmentCount)
            End If
            If Not String.IsNullOrEmpty(DocumentStoreName) Then SetAttribute(projectNode, "dsName", DocumentStoreName)
            If Not String.IsNullOrEmpty(Link) Then SetAttribute(projectNode, "link", Link)
            SetAttribute(projectNode, "linkType", LinkType)
            If MailListId > 0 Then SetAttribute(projectNode, "mailListId", MailListId)

            If Not String.IsNullOrEmpty(Description) Then SetAttribute(projectNode, "description", StringHelperFunctions.String.RemoveIllegalXMLChars(Description))
            If Not String.IsNullOrEmpty(DefaultNameFormat) Then SetAttribute(projectNode, "defaultNameFormat", DefaultNameFormat)
            ' disableMerge is always written here, including False, while the Sub overload writes
            ' it only when True. isUsedAsLetterMergeSource, isLetterMergeSourceShortcut and
            ' canViewDocument below follow the same contrast.
            SetAttribute(projectNode, "disableMerge", DisableMerge)
            If _DisabledMergeExtension.HasValue Then SetAttribute(projectNode, "disabledMergeExtension", DisabledMergeExtension)

            If Not String.IsNullOrEmpty(ReportPath) Then SetAttribute(projectNode, "reportPath", ReportPath)
            If Not String.IsNullOrEmpty(PathToPreview) Then SetAttribute(projectNode, "pathToPreview", PathToPreview)
            If Not String.IsNullOrEmpty(PathToThumbnail) Then SetAttribute(projectNode, "pathToThumbnail", PathToThumbnail)
            If Not String.IsNullOrEmpty(TemplatePath) Then SetAttribute(projectNode, "templatePath", TemplatePath)
            SetAttribute(projectNode, "documentUsageType", DocumentUsageType)
            ' Reads the _ExternalPublishList field. AndAlso means the null test runs only for
            ' non-offline providers.
            If Not TypeOf Provider Is Providers.Offline.Provider AndAlso _ExternalPublishList IsNot Nothing Then _ExternalPublishList.ToXml(projectNode, "externalPublishList")

            If Not String.IsNullOrEmpty(ExternalPublishSitePath) Then SetAttribute(projectNode, "externalPublishSitePath", ExternalPublishSitePath)
            SetAttribute(projectNode, "checkOutDate", CheckOutDate)
            If SubscriptionId > 0 Then SetAttribute(projectNode, "subscriptionId", SubscriptionId)
            If LetterMailingListId > 0 Then SetAttribute(projectNode, "letterMailingListId", LetterMailingListId)
            SetAttribute(projectNode, "isUsedAsLetterMergeSource", IsUsedAsLetterMergeSource)
            SetAttribute(projectNode, "isLetterMergeSourceShortcut", IsLetterMergeSourceShortcut)
            If Not String.IsNullOrEmpty(TreePath) Then SetAttribute(projectNode, "treePath", TreePath)
            ' NumberSeriesDisplayName(False) is called twice: once for the empty test and once for
            ' the value.
            If Not String.IsNullOrEmpty(NumberSeriesDisplayName(False)) Then SetAttribute(projectNode, "numberSeriesDisplayName", NumberSeriesDisplayName(False))
            If Not String.IsNullOrEmpty(CreationPath) Then SetAttribute(projectNode, "creationPath", CreationPath)
            ' Goes through the ReferencedExcelDocuments property, whereas the Sub overload reads
            ' the field.
            If ReferencedExcelDocuments IsNot Nothing Then ReferencedExcelDocuments.ToXml(projectNode, "referencedExcelDocuments")
            SetAttribute(projectNode, "canViewDocument", CanViewDocument)
            ' Like deletedRefNodeType, outlookItemKind is written only for enum values above
            ' OutlookItemKind.None. The Sub overload writes it always.
            If OutlookItemKind > Enums.OutlookItemKind.None Then SetAttribute(projectNode, "outlookItemKind", OutlookItemKind)
            If SuppressSettingDefaultValues Then SetAttribute(projectNode, "suppressSettingDefaultValues", SuppressSettingDefaultValues)
            If HasShortcut Then SetAttribute(projectNode, "hasShortcut", HasShortcut)
            If HasNotes Then SetAttribute(projectNode, "hasNotes", HasNotes)
            If HasTasks Then SetAttribute(projectNode, "hasTasks", HasTasks)
            SetAttribute(projectNode, "enableArchiving", ArchivingAction)
            If Discussed Then SetAttribute(projectNode, "discussed", Discussed)
            SetAttribute(projectNode, "automaticDiscardingState", AutomaticDiscardingState)
            SetAttribute(projectNode, "automaticDiscardedDate", AutomaticDiscardedDate)
            SetAttribute(projectNode, "deliveryType", DeliveryType)

            SetAttribute(projectNode, "permissionRootRecordId", PermissionRootRecordId)
            SetAttribute(projectNode, "permissionRootTableId", PermissionRootTableId)
            SetAttribute(projectNode, "permissionsDisconnected", PermissionsDisconnected)

            If Not String.IsNullOrEmpty(TemplateVersion) Then SetAttribute(projectNode, "templateVersion", TemplateVersion)
            If Not String.IsNullOrEmpty(WebEditedDocumentToken) Then SetAttribute(projectNode, "webEditedDocumentToken", WebEditedDocumentToken)
            If CheckOutInWeb Then SetAttribute(projectNode, "checkOutInWeb", CheckOutInWeb)
            If Confidential Then SetAttribute(projectNode, "confidential", Confidential)

            ' Same offline exclusion as the collections above, written as a single AndAlso line.
            If Not TypeOf Provider Is Providers.Offline.Provider AndAlso _DailyMailParts IsNot Nothing Then _DailyMailParts.ToXml(projectNode, "dailyMailParts")

            SetAttribute(projectNode, "identityType", IdentityType)
            If Not String.IsNullOrEmpty(IdentityValue) Then SetAttribute(projectNode, "identityValue", IdentityValue)

            If IdentityContactId > 0 Then SetAttribute(projectNode, "identityContactId", IdentityContactId)

            If IsDailyMail Then SetAttribute(projectNode, "isDailyMail", IsDailyMail)

            If _Subjects IsNot Nothing Then _Subjects.ToXml(projectNode, "subjects")

            If IsAttachmentToNotJournalizedDailyMail Then SetAttribute(projectNode, "isAttachmentToNotJournalizedDailyMail", IsAttachmentToNotJournalizedDailyMail)
            SetAttribute(projectNode, "sqlServerUtcDate", SqlServerUtcDate)
            ' visitStatus follows directly, since this overload writes no imageSize.
            SetAttribute(projectNode, "visitStatus", VisitStatus)


            SetAttribute(projectNode, "documentDirection", DocumentDirection)

            SetAttribute(projectNode, "publicAccess", PublicAccess)

            If UseAsSource Then SetAttribute(projectNode, "useAsSource", UseAsSource)

            If PACReferenceId > 0 Then SetAttribute(projectNode, "pacReferenceId", PACReferenceId)

            SetAttribute(projectNode, "publicAccessStatus", PublicAccessStatus)


            ' The agenda item child is nested inside the positive-id check, so AgendaItem(False)
            ' is never called for an id of 0 or less.
            If AgendaItemId > 0 Then
                SetAttribute(projectNode, "agendaItemId", AgendaItemId)


                If AgendaItem(False) IsNot Nothing Then
                    AgendaItem(False).ToXml(projectNode, "agendaItem")
                End If

            End If

            If IsWriteProtected Then SetAttribute(projectNode, "isWriteProtected", IsWriteProtected)

            If CurrencyId > 0 Then SetAttribute(projectNode, "currencyId", CurrencyId)
            If Locked Then SetAttribute(projectNode, "locked", Locked)
            If ParentFileIsLocked Then SetAttribute(projectNode, "parentFileIsLocked", ParentFileIsLocked)
            If HasAttachment Then SetAttribute(projectNode, "hasAttachment", HasAttachment)
            If SigningRoleTypeId > 0 Then SetAttribute(projectNode, "signingRoleTypeId", SigningRoleTypeId)
            If SkipRequestSigningForm Then SetAttribute(projectNode, "skipRequestSigningForm", SkipRequestSigningForm)
            If SkipSigningMarkerEditor Then SetAttribute(projectNode, "skipSigningMarkerEditor", SkipSigningMarkerEditor)
            If SigningMessageId > 0 Then SetAttribute(projectNode, "signingMessageId", SigningMessageId)
            ' Same filter as the Sub overload: only -1 through 3 are written.
            Select Case CertifiedBySigning(False)
                Case -1 To 3
                    SetAttribute(projectNode, "certifiedBySigning", CInt(CertifiedBySigning(False)))
            End Select

            If Not String.IsNullOrEmpty(PhraseMergePostAlias) Then SetAttribute(projectNode, "phraseMergePostAlias", PhraseMergePostAlias)
            If Not String.IsNullOrEmpty(PhraseMergeCustomFieldValueString) Then SetAttribute(projectNode, "phraseMergeCustomFieldValueString", PhraseMergeCustomFieldValueString)
            If IsPDFProtected Then SetAttribute(projectNode, "isPDFProtected", IsPDFProtected)
            If IsDateTakenDateFilled Then SetAttribute(projectNode, "dateTaken", DateTaken)
            If Not OneDriveItem Is Nothing Then OneDriveItem.ToXml(projectNode, "oneDriveItem")

            If IsInProcessSigning Then SetAttribute(projectNode, "isInProcessSigning", IsInProcessSigning)
            If Not String.IsNullOrEmpty(ContentPath) Then SetAttribute(projectNode, "contentPath", ContentPath)
            If AutomaticDiscardingCodeId > 0 Then SetAttribute(projectNode, "automaticDiscardingCodeId", AutomaticDiscardingCodeId)

            ' Called last so the size check counts every child element appended above.
            AddContentToXml(projectNode)

            ' This method never calls AppendChild itself. The element comes from MyBase.ToXml and
            ' is handed back as it stands.
            Return projectNode

        End Function

        ''' <summary>
        ''' Adds thumbnail and preview content to an already-filled element only while a size total
        ''' stays below responseLengthLimitation. Otherwise it throws
        ''' RequestMaxLengthExceedException. The total sums the two content lengths and the byte
        ''' count of the element's InnerXml. ClearAllContentsFromMemory runs before both throws and
        ''' after the attributes are set.
        ''' </summary>
        Private Sub AddContentToXml(ByRef currentElement As XmlElement)
            ' The total is compared with >=, so a total exactly equal to this limit already fails.
            Const responseLengthLimitation As Integer = 104857600
            Const ByteCountForAnhangGrösse As Integer = 0

            ' The running total starts from ByteCountForAnhangGrösse and is checked once before
            ' any content length is added.
            Dim responseLength As Integer = ByteCountForAnhangGrösse
            If responseLength >= responseLengthLimitation Then
                ClearAllContentsFromMemory()
                Throw New RequestMaxLengthExceedException("Request max length exceed", responseLength, responseLength)
            End If

            ' Each content length is added only when the value is not Nothing, so a missing
            ' thumbnail or preview contributes nothing.
            If Me.ThumbnailFileContent IsNot Nothing Then
                responseLength += Me.ThumbnailFileContent.Length
            End If
            If Me.PreviewFileContent IsNot Nothing Then
                responseLength += Me.PreviewFileContent.Length
            End If

            ' InnerXml covers the serialized child nodes, such as versions, lists and the agenda
            ' item. Attributes set on currentElement itself are outside InnerXml and are not
            ' counted. For example, lengths of 1,000 and 2,000 plus 500 bytes of child XML give
            ' 3,500, far below the limit, so both contents are written.
            responseLength += Functions.String.GeByteCount(currentElement.InnerXml)

            ' This check runs before any content attribute is set, so a rejected element carries
            ' neither thumbnailFileContent nor previewFileContent.
            If responseLength >= responseLengthLimitation Then
                ClearAllContentsFromMemory()
                Throw New RequestMaxLengthExceedException("Request max length exceed", responseLength)
            End If

            ' Each content attribute is written only when its value is not Nothing. The limit
            ' check above uses the same test.
            If Me.ThumbnailFileContent IsNot Nothing Then SetAttribute(currentElement, "thumbnailFileContent", Me.ThumbnailFileContent)
            If Me.PreviewFileContent IsNot Nothing Then
                SetAttribute(currentElement, "previewFileContent", Me.PreviewFileContent)
            End If

            ' Runs after a successful write as well as on both failure paths, so
            ' ClearAllContentsFromMemory is reached whether the content is written or rejected.
            ClearAllContentsFromMemory()
        End Sub
        ''' <summary>
        ''' The version 1.0 user-friendly output is the same element the ToXml override builds,
        ''' including the size check and content attributes.
        ''' </summary>
        Protected Overrides Function ToUserFriendlyXmlVersion1_0(parentElement As XmlElement) As XmlElement
            Return ToXml(parentElement)
        End Function

    End Class
End Namespace
