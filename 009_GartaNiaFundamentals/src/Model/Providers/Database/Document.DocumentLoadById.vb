' Declares, inside the partial Document provider class, a private nested DocumentLoadById class
' that derives from Provider.StoredProcedureWrapperBase and holds one private Integer field per
' column name of a loaded document record. No field has an initializer, so each starts at the
' Integer default of 0. Being Private, the fields can only be reached from code inside
' DocumentLoadById itself.
Imports GartaNia.Fundamentals.Model.Providers.Interfaces
Imports GartaNia.Fundamentals.Common
Imports StringHelperFunctions
Imports GartaNia

Namespace Model.Providers.Database
Partial Public Class Document
    Inherits Providers.Document

    Partial Private Class DocumentLoadById
        Inherits Provider.StoredProcedureWrapperBase
        ''' <summary>
        ''' Column positions for the load-by-id result set, the widest of the document readers here.
        ''' Among others, it adds the email template subject, offline flags, merge settings, the
        ''' check-out date, signing options and a server UTC date. As in the other readers, each
        ''' field holds a position, not a value, and stays 0 until assigned. Because 0 is the first
        ''' column, an unassigned position reads that column rather than failing.
        ''' </summary>
        Private _DocumentId As Integer
        ''' <summary>
        ''' _RefNodeId and _NodeType are separate from _DeletedRefNodeId and _DeletedNodeType
        ''' further down. Each name gets its own field, so assigning one of a pair leaves the other
        ''' at 0.
        ''' </summary>
        Private _RefNodeId As Integer
        Private _NodeType As Integer
        Private _FileId As Integer
        Private _Title As Integer
        Private _EmailTemplateSubject As Integer
        Private _GUID As Integer
        Private _CheckOutPath As Integer
        Private _CheckOutTo As Integer
        Private _DocumentStoreId As Integer
        Private _Deleted As Integer
        Private _Name As Integer
        Private _Extension As Integer
        Private _DocumentTypeId As Integer
        Private _CustomData As Integer
        ''' <summary>
        ''' _Created, _LastEdited and _Published each sit beside a By and a By_Name field. The three
        ''' fields in each group are independent Integers, so setting _CreatedBy does not set
        ''' _CreatedBy_Name.
        ''' </summary>
        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _CreatedBy_Name As Integer
        Private _LastEdited As Integer
        Private _LastEditedBy As Integer
        Private _LastEditedBy_Name As Integer
        Private _Type As Integer
        Private _TemplateId As Integer
        Private _Summary As Integer
        Private _Number As Integer
        Private _Published As Integer
        Private _PublishedBy As Integer
        Private _PublishedBy_Name As Integer
        Private _Responsible As Integer
        Private _Status As Integer
        Private _Link As Integer
        Private _LinkType As Integer
        Private _PermissionRootRecordId As Integer
        Private _PermissionRootTableId As Integer
        Private _PermissionsDisconnected As Integer
        Private _PathToPreview As Integer
        Private _PathToThumbnail As Integer
        Private _IsOffline As Integer
        ''' <summary>
        ''' From _DocumentVersionId to _vCreatedBy_Name, some names such as _vGUID,
        ''' _vDocumentStoreId and _vCreated repeat earlier names with a v prefix. They are distinct
        ''' fields, so using _GUID where _vGUID is meant would give a different column.
        ''' </summary>
        Private _DocumentVersionId As Integer
        Private _RefDocumentId As Integer
        Private _MajorVersion As Integer
        Private _MinorVersion As Integer
        Private _Active As Integer
        Private _ActiveDraft As Integer
        Private _Path As Integer
        Private _vGUID As Integer
        Private _VersionDescription As Integer
        Private _vDocumentStoreId As Integer
        Private _vCreated As Integer
        Private _vCreatedBy As Integer
        Private _vCreatedBy_Name As Integer
        Private _DocumentData As Integer
        ''' <summary>
        ''' _IndexErrorMessage, _IndexLastError and _IndexErrorCount are three unrelated Integers as
        ''' far as this class goes. Nothing here links them, so each needs its own assignment.
        ''' </summary>
        Private _IndexErrorMessage As Integer
        Private _IndexLastError As Integer
        Private _IndexErrorCount As Integer
        ''' <summary>
        ''' An Integer like every other position, even though this column's value is read as a Long
        ''' by the sequence-year reader.
        ''' </summary>
        Private _FileSize As Integer
        Private _HasHtmVersion As Integer
        Private _HasPdfVersion As Integer
        Private _HtmErrorMessage As Integer
        Private _ImageSize As Integer
        Private _PathToPdf As Integer
        Private _PathToPdfA As Integer
        Private _LatestActiveVersion_Approved As Integer
        Private _CertifiedBySigning As Integer
        Private _ReadOnlyExtension As Integer
        Private _DeletedRefNodeId As Integer
        Private _DeletedNodeType As Integer
        Private _DeletedDate As Integer
        Private _DeletedBy As Integer
        ''' <summary>
        ''' The _Properties_LastEdited group is distinct from _LastEdited, _LastEditedBy and
        ''' _LastEditedBy_Name declared above. The two edit groups never share a field.
        ''' </summary>
        Private _Properties_LastEdited As Integer
        Private _Properties_LastEditedBy As Integer
        Private _Properties_LastEditedBy_Name As Integer
        Private _DocumentStoreName As Integer
        Private _MailListId As Integer
        Private _FullOffline As Integer
        Private _FileStatus As Integer
        Private _Description As Integer
        Private _DefaultNameFormat As Integer
        Private _DisableMerge As Integer
        Private _DisabledMergeExtension As Integer
        Private _ExternalPublishSitePath As Integer
        ''' <summary>
        ''' _CheckOutDate is declared well apart from _CheckOutPath and _CheckOutTo near the top.
        ''' Declaration order has no effect on the values, since each field is reached by its own
        ''' name.
        ''' </summary>
        Private _CheckOutDate As Integer
        Private _SubscriptionId As Integer
        Private _LetterMailingListId As Integer
        Private _DocumentIsUsedAsLetterMergeSource As Integer
        Private _CurrencyId As Integer
        Private _NumberSeriesDisplayName As Integer
        Private _CreationPath As Integer
        Private _OutlookItemKind As Integer
        Private _HasShortcut As Integer
        Private _HasNotes As Integer
        Private _ArchivingAction As Integer
        Private _AutomaticDiscardingState As Integer
        Private _DeliveryType As Integer
        Private _InvoiceStatus As Integer
        Private _TemplateVersion As Integer
        Private _CheckOutInWeb As Integer
        Private _Confidential As Integer
        Private _IdentityType As Integer
        Private _IdentityValue As Integer
        Private _IsDailyMail As Integer
        Private _IdentityContactId As Integer
        Private _SqlServerUtcDate As Integer
        ''' <summary>
        ''' Only the name string passed to GetOrdinal has to match the column. The spelling of the
        ''' field name does not affect the lookup.
        ''' </summary>
        Private _discussed As Integer
        Private _DocumentDirection As Integer
        Private _PublicAccess As Integer
        Private _UseAsSource As Integer
        Private _PACReferenceId As Integer
        Private _PublicAccessStatus As Integer
        Private _AgendaItemId As Integer
        Private _IsWriteProtected As Integer
        Private _Locked As Integer
        Private _PhraseMergeType As Integer
        Private _PhraseMergeCustomFieldId As Integer
        Private _HasAttachment As Integer
        Private _NearestOUName As Integer
        Private _SigningRoleTypeId As Integer
        ''' <summary>
        ''' The phrase merge fields (_PhraseMergeType, _PhraseMergeCustomFieldId,
        ''' _PhraseMergePostAlias and _PhraseMergeCustomFieldValueString) are spread over several
        ''' lines rather than grouped. Each is still a separate field that is looked up by name.
        ''' </summary>
        Private _PhraseMergePostAlias As Integer
        Private _PhraseMergeCustomFieldValueString As Integer
        Private _IsPDFProtected As Integer
        Private _SkipRequestSigningForm As Integer
        Private _SkipSigningMarkerEditor As Integer
        Private _ParentFileIsLocked As Integer
        Private _SigningMessageId As Integer
        Private _IsInProcessSigning As Integer
        Private _DateTaken As Integer
        ''' <summary>
        ''' _AutomaticDiscardingCodeId closes the list and is separate from
        ''' _AutomaticDiscardingState declared earlier. Like every field above, it keeps the value 0
        ''' until it is assigned.
        ''' </summary>
        Private _AutomaticDiscardingCodeId As Integer
    End Class
End Class
End Namespace
