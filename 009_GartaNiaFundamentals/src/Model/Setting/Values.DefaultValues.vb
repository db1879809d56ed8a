' Builds the default for a setting, first as text and then, on request, as a typed Value object.
' Both public properties ask ValueType for the setting's value type and pass it to the private
' DefaultStringValue overload. That overload chooses a text for the value type, then overrides it
' for a few settings that carry their own default. DefaultValue wraps that text in the Value
' subclass matching the type, and for object-list settings also picks the element type from the
' setting itself. Settings or value types not covered here are handed to Value's reporting
' routines, together with a short label naming where they were met.
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Localization
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Signing
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.PseudoTuples

Namespace Model.Setting
Partial Public Class Values

#Region "Public Methods"
    ''' <summary>
    ''' Returns only the default text and builds no typed object. The value type is looked up here
    ''' so callers pass just the setting, and the private overload with three parameters does the
    ''' work.
    ''' </summary>
    Public Shared ReadOnly Property DefaultStringValue(provider As Provider, setting As SettingEnum) As String
        Get
            ' ValueType maps the setting to its value type. That type decides the default text
            ' and, in DefaultValue, also the class that is built.
            Dim enSettingValueType = ValueType(setting)
            Return DefaultStringValue(provider, enSettingValueType, setting)
        End Get
    End Property

    ''' <summary>
    ''' Builds a typed Value holding the setting's default text. Every branch passes the same text
    ''' and an empty fourth argument, so the results differ only in their concrete class and, for
    ''' object lists, their element type.
    ''' </summary>
    Public Shared ReadOnly Property DefaultValue(provider As Provider, setting As SettingEnum) As Value
        Get
            Dim result As Value
            Dim enSettingValueType = ValueType(setting)
            ' The text is computed once, before branching. It matches what the public
            ' DefaultStringValue gives for the same setting, except that a date default is read
            ' from the clock at each call.
            Dim strDefaultValue = DefaultStringValue(provider, enSettingValueType, setting)

            ' The outer branch follows the value type. A setting whose type has no branch here
            ' falls through to the Case Else report.
            Select Case enSettingValueType
                Case SettingValueType.DateValue
                    ' Each scalar value type maps one-to-one to the Value subclass of the same
                    ' name, built straight from the default text.
                    result = New DateValue(provider, setting, strDefaultValue, String.Empty)
                Case SettingValueType.IntegerValue
                    result = New IntegerValue(provider, setting, strDefaultValue, String.Empty)
                Case SettingValueType.UrlValue
                    result = New UrlValue(provider, setting, strDefaultValue, String.Empty)
                Case SettingValueType.PasswordValue
                    result = New PasswordValue(provider, setting, strDefaultValue, String.Empty)
                Case SettingValueType.DoubleValue
                    result = New DoubleValue(provider, setting, strDefaultValue, String.Empty)
                Case SettingValueType.StringValue
                    result = New StringValue(provider, setting, strDefaultValue, String.Empty)
                Case SettingValueType.EmailValue
                    result = New EmailValue(provider, setting, strDefaultValue, String.Empty)
                Case SettingValueType.DropDownValueNew
                    result = New DropDownValueNew(provider, setting, strDefaultValue, String.Empty)
                Case SettingValueType.BooleanValue
                    result = New BooleanValue(provider, setting, strDefaultValue, String.Empty)
                Case SettingValueType.TimeSpanValue
                    result = New TimeSpanValue(provider, setting, strDefaultValue, String.Empty)
                Case SettingValueType.ColourValue
                    result = New ColourValue(provider, setting, strDefaultValue, String.Empty)
                ' Object-list settings all share the default text "0", so the only choice made
                ' here is the element type, decided by the setting itself. For example,
                ' SettingEnum.OriginCountry lands in the Country case and yields a
                ' GartaNiaObjectListValue(Of Country) built from "0". A setting typed as an object
                ' list but named in no case below reaches the inner Case Else.
                Case SettingValueType.GartaniaObjectListValue
                    Select Case setting
                        Case SettingEnum.DocumentNumbering
                            result = New GartaNiaObjectListValue(Of NumberSeries)(provider, setting, strDefaultValue, String.Empty)
                        ' These three settings get the same NumberSeries list type as
                        ' DocumentNumbering, just through a separate case.
                        Case SettingEnum.ProjectNumbering,
                         SettingEnum.NumberSeriesType_TemplateGUID,
                         SettingEnum.NumberSeriesType_DefaultDocumentNumberSerieGUID
                            result = New GartaNiaObjectListValue(Of NumberSeries)(provider, setting, strDefaultValue, String.Empty)

                        ' Every setting in this group is read as a list of DocumentType, including
                        ' the two pre-selected types and the various default type GUID settings.
                        Case SettingEnum.FirstPreSelectedDocumentType,
                         SettingEnum.SecondPreSelectedDocumentType,
                         SettingEnum.DocumentTypes,
                         SettingEnum.InvoiceDocumentTypes,
                         SettingEnum.OCRHandlingRuleDocumentTypes,
                         SettingEnum.ExternalSignatureDocumentTypes,
                         SettingEnum.DocumentType_DefaultDocumentTypeGUID,
                         SettingEnum.DocumentType_foreTelse,
                         SettingEnum.DocumentType_handleCasesDocumentTypeGUIDs,
                         SettingEnum.DocumentType_defaultAgendaTemplateEmailDocumentType,
                         SettingEnum.DocumentType_ReportDocumentType_GUID,
                         SettingEnum.DocumentType_DocumentRegistration_CheckInDocumentTypeGUID,
                         SettingEnum.DictatingSettings_DefaultTypeTemplate,
                         SettingEnum.SendToExplorer_DocumentTypeGUID
                            result = New GartaNiaObjectListValue(Of DocumentType)(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.OriginCountry, SettingEnum.Countries_AllCountries
                            result = New GartaNiaObjectListValue(Of Country)(provider, setting, strDefaultValue, String.Empty)
                        Case SettingEnum.DefaultApplicationGroup, SettingEnum.OrganizationalRole_GUID
                            result = New GartaNiaObjectListValue(Of OrganizationalRole)(provider, setting, strDefaultValue, String.Empty)
                        ' Although its name mentions number series, this setting is built as a
                        ' list of DocumentType, not NumberSeries.
                        Case SettingEnum.InvoiceDocumentTypeNumberSeries
                            result = New GartaNiaObjectListValue(Of DocumentType)(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.DefaultLanguages,
                         SettingEnum.Language,
                         SettingEnum.Setting39_Language,
                         SettingEnum.Languages_foreTelse,
                         SettingEnum.SigningLanguageId
                            result = New GartaNiaObjectListValue(Of Language)(provider, setting, strDefaultValue, String.Empty)

                        ' A mixed group of settings whose entries are held as integer-and-text
                        ' pairs rather than as a specific model type. Adding a setting here
                        ' changes only the element type; its default text stays "0".
                        Case SettingEnum.PDFCreatorTempPrinterPorts,
                         SettingEnum.ExchangeRateProvider,
                         SettingEnum.InvoiceRuleFieldBy,
                         SettingEnum.InvoiceRuleFieldType,
                         SettingEnum.InvoiceRuleFieldTitle,
                         SettingEnum.InvoiceRuleFieldLinesTitle,
                         SettingEnum.InvoiceRuleFieldLinesType,
                         SettingEnum.InvoiceRuleFieldLinesDirection,
                         SettingEnum.InvoiceRuleFieldFirstTop,
                         SettingEnum.InvoiceRuleFieldFirstLeft,
                         SettingEnum.InvoiceRuleFieldFirstRight,
                         SettingEnum.InvoiceRuleFieldFirstBottom,
                         SettingEnum.InvoiceRuleFieldSecondTop,
                         SettingEnum.DocumentTypeNumberSeriesArchiveDocument,
                         SettingEnum.SpecialInvoiceIntakeGroup,
                         SettingEnum.RelatedCasesView,
                         SettingEnum.PublicAccess_PublicAccessFileType,
                         SettingEnum.SagsstyringVisForAlleAfJuraenhed,
                         SettingEnum.CultureInfo_DisplayName,
                         SettingEnum.CultureInfo_LCID,
                         SettingEnum.AgendaTemplate_SystemActions_ChangeDocument_ParentId,
                         SettingEnum.AgendaTemplate_SystemActions_Default_ParentId,
                         SettingEnum.AgendaTemplate_SystemActions_Meeting_ParentId,
                         SettingEnum.AgendaTemplate_SystemActions_Regardless_ParentId,
                         SettingEnum.AgendaTemplate_SystemActions_Sms_ParentId,
                         SettingEnum.AgendaTemplate_SystemActions_ChangeDocument_ParentId_MS,
                         SettingEnum.AgendaTemplate_SystemActions_Default_ParentId_MS,
                         SettingEnum.AgendaTemplate_SystemActions_Meeting_ParentId_MS,
                         SettingEnum.AgendaTemplate_SystemActions_Regardless_ParentId_MS,
                         SettingEnum.Searching_ListView_FileTypeId,
                         SettingEnum.Searching_ListView_DocumentTypeGUID,
                         SettingEnum.ReportManagement_NumberSeriesReport_ReportGuid,
                         SettingEnum.ReportManagement_NumberSeriesReport_ReportGuid_MS
                            result = New GartaNiaObjectListValue(Of PseudoTuple(Of Integer, String))(provider, setting, strDefaultValue, String.Empty)

                        ' The meta-field and text-field settings in this group resolve to lists of
                        ' FieldInfo.
                        Case SettingEnum.DefaultMetaFieldsToBeShownWhenReplaceDocument,
                         SettingEnum.MetaFieldsToBeShownWhenReplaceDocument,
                         SettingEnum.CCRecipientContactPicker,
                         SettingEnum.Agenda_TextFieldID,
                         SettingEnum.Agenda_OnlyTextFieldID,
                         SettingEnum.WebContentType_WebElement_HeadLine_FieldID
                            result = New GartaNiaObjectListValue(Of FieldInfo)(provider, setting, strDefaultValue, String.Empty)

                        ' Column layouts, last-used views and allowed custom views all resolve to
                        ' lists of ExplorerView.
                        Case SettingEnum.InvoiceCasesExplorerViews,
                         SettingEnum.DocumentCasesExplorerViews,
                         SettingEnum.CasesMobileExplorerViews,
                         SettingEnum.MobileDocumentCasesExplorerViews,
                         SettingEnum.EmailIntakeGroup,
                         SettingEnum.InvoiceDocumentExplorerViews,
                         SettingEnum.SpecialInvoiceIntakeView,
                         SettingEnum.ExternalSignatureExplorerViews,
                         SettingEnum.DocumentMailListExplorerView,
                         SettingEnum.Explorer_ColumnLayoutFolder,
                         SettingEnum.Explorer_ColumnLayoutOU,
                         SettingEnum.Explorer_ColumnLayoutFile,
                         SettingEnum.Explorer_ColumnLayoutFolderEMail,
                         SettingEnum.Explorer_ColumnLayoutFolderWinExplorer,
                         SettingEnum.SubordinatedColumnViewLevel,
                         SettingEnum.FileColumnViewLevel,
                         SettingEnum.AccumulatedTasksColumnViewLevel,
                         SettingEnum.UploadQueueColumnViewLevel,
                         SettingEnum.AddressBook_ColumnView_For_MailList,
                         SettingEnum.ColumnViewForAddressBook,
                         SettingEnum.EmailFoldersDefault,
                         SettingEnum.DocumentFoldersDefault,
                         SettingEnum.OUVW_COLUMNS,
                         SettingEnum.OUFLDRVW_COLUMNS,
                         SettingEnum.FILEVW_COLUMNS,
                         SettingEnum.MAILLISTVW_COLUMNS,
                         SettingEnum.FileFolder_Emails_ColumnView,
                         SettingEnum.FLDRVW_COLUMNS,
                         SettingEnum.AB_SEARCH_COLUMNS,
                         SettingEnum.searchingGridLastExplorerView,
                         SettingEnum.externalSearchExplorerViewId,
                         SettingEnum.recentFilesGridLastExplorerView,
                         SettingEnum.recentDocumentsGridLastExplorerView,
                         SettingEnum.addressbookGridlastExplorerView,
                         SettingEnum.lastGlobalSearchExplorerViewId,
                         SettingEnum.BookingCalendar_AllowedCustomViews,
                         SettingEnum.DocumentExplorer_AllowedCustomViews_FolderType,
                         SettingEnum.DocumentExplorer_AllowedCustomViews_Cases,
                         SettingEnum.DocumentExplorer_AllowedCustomViews_Meetings,
                         SettingEnum.GartaNia_NewSubMeeting,
                         SettingEnum.BookingCalendar_AllowedCustomViews_Meetings,
                         SettingEnum.GartaNia_DocumentListView_Notices,
                         SettingEnum.AddressBook_AllowedCustomViews_Document,
                         SettingEnum.Explorer_RelatedProjectsInABView,
                         SettingEnum.Document_ColumnViewForMailList
                            result = New GartaNiaObjectListValue(Of ExplorerView)(provider, setting, strDefaultValue, String.Empty)

                        ' Each pair of web settings here maps to one web model type: sites,
                        ' themes, theme layouts, zone templates and style sheets each get their
                        ' own element type.
                        Case SettingEnum.Sites, SettingEnum.Web_DefaultMasterPage
                            result = New GartaNiaObjectListValue(Of WebSite)(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.SiteTheme, SettingEnum.WebSiteTheme
                            result = New GartaNiaObjectListValue(Of WebSiteTheme)(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.SiteThemeLayouts, SettingEnum.WebThemeLayout
                            result = New GartaNiaObjectListValue(Of WebSiteThemeLayout)(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.SiteThemeZoneTemplate, SettingEnum.WebContentTemplate
                            result = New GartaNiaObjectListValue(Of WebSiteZoneTemplate)(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.StyleSheets, SettingEnum.Web_DefaultStyleSheet
                            result = New GartaNiaObjectListValue(Of WebStyleSheet)(provider, setting, strDefaultValue, String.Empty)

                        ' These message-related settings resolve to lists of SigningMessage,
                        ' including the email-case GUID and the default email message GUID.
                        Case SettingEnum.ConnectedSigningMessageShowCriteriaIsSet,
                         SettingEnum.ExternalSigningMessageShowCriteriaIsSet,
                         SettingEnum.DictatorDefaultEmailCaseGui,
                         SettingEnum.AgendaTemplate_Actions_EmailSending_DefaultEmailMessageGUID
                            result = New GartaNiaObjectListValue(Of SigningMessage)(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.LicenseService_CurrentLanguage
                            result = New GartaNiaObjectListValue(Of LicenseManager.LicenseLanguage)(provider, setting, strDefaultValue, String.Empty)

                        ' The label names the object-list branch, so this report can be told apart
                        ' from the outer report for a value type with no branch.
                        Case Else
                            Value.ProcessingUnknownSetting(provider, setting,
                             "DefaultValue (for GartaNiaObjectListValue) (SettingEnum.vb)")
                    End Select

                Case Else
                    Value.ProcessingUnknownSetting(provider, setting, "DefaultValue (SettingEnum.vb)")
            End Select

            Return result
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Chooses the default text in two passes: first by value type, then by specific setting, and
    ''' the second pass wins. For example, if View_TreeView_Indentation is integer-typed, it first
    ''' gets "0", which is then replaced by the text of DEFAULT_INDENT_IN_TREEVIEW. Settings not
    ''' named in the second pass keep the text chosen by type.
    ''' </summary>
    Private Shared ReadOnly Property DefaultStringValue(provider As Provider, enSettingValueType As SettingValueType, setting As SettingEnum) As String
        Get
            Dim result As String

            Select Case enSettingValueType
                Case SettingValueType.DateValue
                    ' The date default is the moment of the call, formatted by Convert.ToString
                    ' with the current culture. It therefore changes between calls and between
                    ' machines with different regional settings.
                    result = System.Convert.ToString(DateTime.Now)
                Case SettingValueType.IntegerValue,
                 SettingValueType.DoubleValue,
                 SettingValueType.ColourValue
                    ' Integers, doubles and colours share the text "0", which parses as zero for
                    ' each of them (a colour of 0 is transparent black).
                    result = "0"
                Case SettingValueType.UrlValue,
                 SettingValueType.PasswordValue,
                 SettingValueType.StringValue,
                 SettingValueType.EmailValue
                    result = String.Empty
                ' The drop-down default is "-1", distinct from the "0" used for the numeric types.
                Case SettingValueType.DropDownValueNew
                    result = System.Convert.ToString(-1)
                ' TimeSpan.Zero formats as "00:00:00".
                Case SettingValueType.TimeSpanValue
                    result = TimeSpan.Zero.ToString()
                Case SettingValueType.BooleanValue
                    ' Booleans use "0" as well, the same text as the numeric types.
                    result = "0"
                Case SettingValueType.GartaniaObjectListValue
                    ' Every object list starts from "0"; DefaultValue picks only the element type
                    ' and passes this same text on.
                    result = "0"
                ' An unrecognised value type is reported together with the setting that produced
                ' it.
                Case Else
                    Value.ProcessingUnknownValueTypeError(provider, enSettingValueType, "..\SettingEnum.vb, DefaultStringValue", setting)
            End Select

            ' The settings whose readers or constants name a default of their own: the package size
            ' DocumentContent falls back to, the declared defaults, and the last checks, which their
            ' readers count as never made while no date is stored.
            Select Case setting
                ' A fixed literal, unlike the named constants used by the neighbouring cases.
                Case SettingEnum.Document_ContentPackageSize
                    result = "5000000"
                ' Each of these settings takes the text of its named constant, replacing the text
                ' chosen for its type above.
                Case SettingEnum.View_TreeView_Indentation
                    result = DEFAULT_INDENT_IN_TREEVIEW.ToString()
                Case SettingEnum.DocumentLinkGarretraTimeInMinutes
                    result = DNWE_Document_GARRETRA_Link_Lifetime_DEFAULT.ToString()
                Case SettingEnum.DefaultTemplateDesign
                    result = DEFAULT_DESIGN_ID_FOR_TEMPLATE.ToString()
                Case SettingEnum.LogModule_SaveLogForDays
                    result = DEFAULT_COUNTDAYS_OF_SAVE_LOG_MODULE.ToString()
                ' This empty text overrides the first pass, which for a date type would otherwise
                ' have given the current time.
                Case SettingEnum.SystemMonitoring_LastDateTimeCheck,
                 SettingEnum.SystemMonitoring_LastDateTimeCheckOfFreeDiskSpaceOnDocumentStore,
                 SettingEnum.SystemService_LastExecutionChecklogTime
                    result = String.Empty
            End Select

            Return result
        End Get
    End Property
End Class
End Namespace
