' Shared vocabulary for building search filter text: indexed field names, comparison and logical
' connectors, brackets, the contains and range syntax, format templates that derive field names,
' an enum that classifies numeric range bounds, a regex pattern and a date tick limit. Nothing
' here is computed; callers either concatenate these values or pass the templates to
' String.Format. SearchFilterAutomaticDiscardingCode writes its field name, contains and range
' text inline, so changing a value here does not change that output.
Namespace Model.SearchFilter
Public Class SearchFilterConstants

#Region " Constants "

#Region " Fields "
    ''' <summary>
    ''' Most field names carry the fielddata_ prefix, but the taxonomy, part and plain text fields
    ''' further down do not, so each must be used exactly as spelled.
    ''' </summary>
    Public Const FilterTitleField As String = "fielddata_title"
    Public Const FilterDateCreatedField As String = "fielddata_created"
    Public Const FilterDateModifiedField As String = "fielddata_lastedited"
    Public Const FilterDatePublishedField As String = "fielddata_published"
    Public Const FilterUserCreatedField As String = "fielddata_createdby"
    Public Const FilterUserModifiedField As String = "fielddata_lasteditedby"
    Public Const FilterUserCheckedOutField As String = "fielddata_checkedoutto"
    Public Const FilterUserPublishedField As String = "fielddata_publishedby"
    Public Const FilterUserEditedByField As String = "fielddata_editedby"
    Public Const FilterUserDeletedByField As String = "fielddata_deletedby"
    Public Const FilterUserResponsibleField As String = "fielddata_responsible"
    Public Const FilterDocumentStatusField As String = "fielddata_status"
    ''' <summary>
    ''' FilterDocumentStatusField and FilterFileStatusField hold the same name, so document and file
    ''' status filters address one field.
    ''' </summary>
    Public Const FilterFileStatusField As String = "fielddata_status"
    Public Const FilterDocumentTypeField As String = "fielddata_documenttype"
    Public Const FilterFileTypeField As String = "fielddata_filetype"
    Public Const FilterTaxonomyField As String = "journaldata"
    Public Const FilterPartPersonField As String = "partdataperson"
    Public Const FilterPartCompanyField As String = "partdatacompany"
    Public Const FilterPartUserField As String = "partdatauser"
    Public Const FilterPartGroupField As String = "partdatagroup"
    Public Const FilterDocumentFormatField As String = "fielddata_documentextension"
    ''' <summary>
    ''' FilterDocumentFormatField and FilterItemPickerField both resolve to
    ''' fielddata_documentextension.
    ''' </summary>
    Public Const FilterItemPickerField As String = "fielddata_documentextension"
    Public Const FilterDescriptionField As String = "fielddata_description"
    Public Const FilterDateCheckOutDateField As String = "fielddata_checkoutdate"
    Public Const FilterDateDeletedDateField As String = "fielddata_deleteddate"
    Public Const FilterDateTakenField As String = "fielddata_datetaken"
    Public Const FilterUsedTemplate As String = "fielddata_usedtemplate"
    Public Const FilterDocumentPublished As String = "fielddata_publishedversion"
    Public Const FilterEmailDirection As String = "fielddata_emaildirection"
    Public Const FilterArchivingAction As String = "fielddata_archivingaction"
    Public Const FilterHasAttachment As String = "fielddata_hasattachment"
    Public Const FilterDocumentVersion As String = "fielddata_documentversion"
    Public Const FilterFinishDate As String = "fielddata_finishdate"
    Public Const FilterSubjectId As String = "fielddata_subjectid"
    Public Const FilterAccountId As String = "fielddata_accountid"
    Public Const FilterIdentityValue As String = "fielddata_identityvalue"
    Public Const FilterDocumentNumber As String = "fielddata_documentnumber"
    Public Const FilterFileNumber As String = "fielddata_filenumber"
    Public Const FilterJournalDate As String = "fielddata_journaldate"
    Public Const FilterDocumentDirection As String = "fielddata_documentdirection"
    Public Const FilterAirOrigin As String = "fielddata_airorigin"
    Public Const FilterAirDestination As String = "fielddata_airdestination"
    Public Const FilterHasWebPage As String = "fielddata_haswebpage"
    Public Const FilterAutomaticDiscardingCodeId As String = "fielddata_automaticdiscardingcodeid"
    Public Const FilterInDiscardingRecycleBin As String = "fielddata_indiscardingrecyclebin"
    Public Const FilterInRecycleBin As String = "fielddata_inrecyclebin"
    Public Const FilterInvoiceInvoiceDate As String = "fielddata_invoiceinvoicedate"
    Public Const FilterInvoicePaymentDate As String = "fielddata_invoicepaymentdate"
    Public Const FilterInvoiceReceivedDate As String = "fielddata_invoicereceiveddate"
    Public Const FilterInvoiceStartedDate As String = "fielddata_invoicestarteddate"
    Public Const FilterInvoiceApprovedDate As String = "fielddata_invoiceapproveddate"
    Public Const FilterInvoiceCVR As String = "fielddata_invoicecvr"
    Public Const FilterInvoiceNumber As String = "fielddata_invoicenumber"
    Public Const FilterInvoiceUserBookkeeper As String = "fielddata_invoicebookkeeper"
    Public Const FilterInvoiceUser1stApprover As String = "fielddata_invoice1stapprover"
    Public Const FilterInvoiceUser2ndApprover As String = "fielddata_invoice2ndapprover"
    Public Const FilterInvoiceUser3rdApprover As String = "fielddata_invoice3rdapprover"
    Public Const FilterInvoiceUser4thApprover As String = "fielddata_invoice4thapprover"
    Public Const FilterInvoiceUser5thApprover As String = "fielddata_invoice5thapprover"
    Public Const FilterInvoiceContactVendor As String = "fielddata_invoicevendor"
    ''' <summary>
    ''' The Double Parts templates take any base name; for example String.Format(IntegerPart,
    ''' FilterInvoiceDoubleVAT) gives fielddata_invoicevat_i.
    ''' </summary>
    Public Const FilterInvoiceDoubleVAT As String = "fielddata_invoicevat"
    Public Const FilterInvoiceDoubleTotalWithoutTax As String = "fielddata_invoicetotalwithouttax"
    Public Const FilterInvoiceDoubleTotalWithTax As String = "fielddata_invoicetotalwithtax"
    Public Const FilterInvoiceCompany As String = "fielddata_invoicecompany"
    Public Const FilterInvoicePermissionGroup As String = "fielddata_invoicepermissiongroup"
    Public Const FilterInvoiceVoucherDate As String = "fielddata_invoicevoucherdate"
    Public Const FilterInvoiceVoucherNumber As String = "fielddata_invoicevouchernumber"
    Public Const FilterInvoiceStatus As String = "fielddata_invoicestatus"
    Public Const FilterParentFileStatusField As String = "fielddata_parentfilestatus"
    Public Const FilterParentFileTypeField As String = "fielddata_parentfiletype"
    Public Const FilterUserParentFileResponsibleField As String = "fielddata_parentfileresponsible"
    ''' <summary>
    ''' Address and contact text fields use short names with no prefix, such as street and zip.
    ''' </summary>
    Public Const FilterTextStreetField As String = "street"
    Public Const FilterTextRegionField As String = "region"
    Public Const FilterTextZipCodeField As String = "zip"
    Public Const FilterCityNameField As String = "city"
    Public Const FilterCountryField As String = "country"
    Public Const FilterPositionField As String = "position"
    Public Const FilterTextAccountField As String = "account"
    Public Const FilterTextPhoneField As String = "phone"
    Public Const FilterTextEmailField As String = "email"
    Public Const FilterCheckBoxDisabledContact As String = "fielddata_contactdisabled"
    Public Const FilterCPR As String = "fielddata_cpr"
    Public Const FilterPunit As String = "fielddata_punit"

    ''' <summary>
    ''' These are templates rather than field names, and String.Format fills {0};
    ''' String.Format(FilterUserPickerField, FilterUserResponsibleField) gives
    ''' fielddata_responsible_user.
    ''' </summary>
    Public Const FilterGroupPickerField As String = "{0}_group"
    Public Const FilterUserPickerField As String = "{0}_user"
    Public Const FilterEPPPersonField As String = "{0}_contact"
    ''' <summary>
    ''' Formatted with the same base as FilterEPPPersonField, this gives the _company half of a
    ''' _contact/_company pair for one field.
    ''' </summary>
    Public Const FilterEPPCompanyField As String = "{0}_company"
#End Region

#Region " Connectors "
    'Equals
    Public Const AreEqual_Type_One As String = ":="
    ''' <summary>
    ''' Equality has two spellings, ":=" and a bare colon. The ordering connectors below are stored
    ''' as HTML entities rather than the raw &gt; and &lt; characters.
    ''' </summary>
    Public Const AreEqual_Type_Two As String = ":"

    'Greater Then (:>)
    Public Const Greater_Then As String = ":&gt;"
    'Greater Then Or Equal To (:>=)
    Public Const Greater_Then_Or_Equal_To As String = ":&ge;"
    'Less Then Or Equal To (:<=)
    Public Const Less_Then_Or_Equal_To As String = ":&le;"
    'Less Then (:<)
    Public Const Less_Then As String = ":&lt;"

    ' As connectors we can use also  "and, not, or" words 
    Public Const Or_Connector As String = " | "
    ''' <summary>
    ''' Each connector carries its own surrounding spaces, so terms are joined directly with no
    ''' added blanks; a &amp; And_Connector &amp; b gives "a &amp; b".
    ''' </summary>
    Public Const And_Connector As String = " & "

    ' When two meta filters are EPPCompanyField and EPPPersonField
    ' They should be connected as: desired_one_contact_AND_desired_one_company
    Public Const And_MetaField_Connector As String = " "

#End Region

#Region " Modifiers "

    ''' <summary>
    ''' Used to group terms, like the outer pair SearchFilterAutomaticDiscardingCode puts around its
    ''' or-joined items.
    ''' </summary>
    Public Const Opened_Bracket As String = "("
    Public Const Closed_Bracket As String = ")"

#End Region

#Region " Range Sign "
    ''' <summary>
    ''' Contains carries its own spaces and Range separates the low and high ends, so field &amp;
    ''' Contains &amp; "(" &amp; low &amp; Range &amp; high &amp; ")" gives fielddata_filenumber
    ''' contains (10~~20). Equal ends express an exact value.
    ''' </summary>
    Public Const Contains As String = " contains "
    Public Const Range As String = "~~"

    ' Connectors inside contains brackets
    Public Const dtSearch_OR As String = " or "
    ''' <summary>
    ''' These words are spaced like the connectors above, whereas the clause words in the second
    ''' Connectors region are bare.
    ''' </summary>
    Public Const dtSearch_AND As String = " and "
#End Region

#Region " Double Parts "
    ''' <summary>
    ''' Each template appends its own suffix (_i, _f or _n) to a base name, so one base name yields
    ''' three distinct field names.
    ''' </summary>
    Public Const IntegerPart As String = "{0}_i"
    Public Const FractionPart As String = "{0}_f"
    Public Const NegativePart As String = "{0}_n"

    ''' <summary>
    ''' Kept as text, a run of nine nines, so it can be concatenated straight into range text.
    ''' </summary>
    Public Const MAX_FRACTION As String = "999999999"
#End Region

#Region " Connectors "

    ''' <summary>
    ''' Bare lowercase words with no spaces, unlike dtSearch_OR and dtSearch_AND, so callers add
    ''' their own spacing.
    ''' </summary>
    Public Const OR_CLAUSE As String = "or"
    Public Const AND_ClAUSE As String = "and"
    Public Const NOT_CLAUSE As String = "not"

#End Region

    ''' <summary>
    ''' Regex for six digits, a hyphen and four characters from a-z or 0-9; 123456-ab12 matches,
    ''' while uppercase letters match only under a case-insensitive comparison.
    ''' </summary>
    Public Const XFilter_Field_CprPattern As String = "\d{6}[-][a-z0-9]{4}"


    ''' <summary>
    ''' Classifies a pair of numeric bounds by integer or double, by the sign of each bound and, for
    ''' doubles, by how their integer parts relate: different, one apart, or the same with different
    ''' fractions. Equal pairs have their own members. The seventeen ordinary members take the
    ''' values 0 to 16 by default, and NotAllowedCombination is fixed at 99 so it cannot clash with
    ''' them.
    ''' </summary>
    Enum KindsOfNumbers
        Double_First_Positive_Second_Positive_Integer_Different
        Double_First_Positive_Second_Positive_Integer_DiffersByOne
        Double_First_Positive_Second_Positive_Integer_Same_Different_Fraction

        Double_First_Negative_Second_Positive
        Double_First_Negative_Second_Positive_Second_HasInteger_Zero
        Double_First_Negative_Second_Positive_Integers_Zero
        Double_First_Negative_Second_Positive_First_HasInteger_Zero

        Double_First_Negative_Second_Negative_Integer_Different
        Double_First_Negative_Second_Negative_Integer_DiffersByOne
        Double_First_Negative_Second_Negative_Integer_Same_Different_Fraction

        Integer_First_Positive_Second_Positive
        Integer_First_Negative_Second_Negative
        Integer_First_Negative_Second_Positive

        Double_Equal_Both_Positive
        Double_Equal_Both_Negative

        Integer_Equal_Both_Positive
        Integer_Equal_Both_Negative

        NotAllowedCombination = 99
    End Enum


#Region " Serialization "

#End Region


    'We have added .999 , because our smallest time interval is a second (1 = 0:00:01) 
    'That is we don't consider milliseconds 
    Public Shared MAX_DATE_TICKS As Long = 3155378111980000000

#End Region

End Class
End Namespace
