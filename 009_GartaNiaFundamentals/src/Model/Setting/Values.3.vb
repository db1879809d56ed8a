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
    ''' Public overload for when only the setting is known: it looks up the setting's value type and
    ''' hands both to the private overload, so callers cannot pass a type that disagrees with the
    ''' setting.
    ''' </summary>
    Public Shared ReadOnly Property DefaultStringValue(provider As Provider, setting As SettingEnum) As String
        Get
            Dim enSettingValueType = ValueType(setting)
            Return DefaultStringValue(provider, enSettingValueType, setting)
        End Get
    End Property

    ''' <summary>
    ''' Builds the typed default value for a setting. The wrapper class is chosen by the setting's
    ''' value type, and list settings also by the setting itself. Unknown settings or types are
    ''' reported, and the result stays Nothing if the reporting call returns.
    ''' </summary>
    Public Shared ReadOnly Property DefaultValue(provider As Provider, setting As SettingEnum) As Value
        Get
            Dim result As Value
            Dim enSettingValueType = ValueType(setting)
            ' The default text comes from the same value type that picks the wrapper class below,
            ' so each wrapper gets text meant for its own type.
            Dim strDefaultValue = DefaultStringValue(provider, enSettingValueType, setting)

            Select Case enSettingValueType
                Case SettingValueType.DateValue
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
                Case SettingValueType.GartaniaObjectListValue
                    ' The list item type depends on the setting, not on the value type. A new
                    ' list-valued setting needs its own Case here, or it falls through to the
                    ' unknown-setting report.
                    Select Case setting
                        Case SettingEnum.DocumentNumbering
                            result = New GartaNiaObjectListValue(Of NumberSeries)(provider, setting, strDefaultValue, String.Empty)
                        Case SettingEnum.ProjectNumbering
                            result = New GartaNiaObjectListValue(Of NumberSeries)(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.FirstPreSelectedDocumentType,
                         SettingEnum.SecondPreSelectedDocumentType,
                         SettingEnum.DocumentTypes,
                         SettingEnum.InvoiceDocumentTypes,
                         SettingEnum.OCRHandlingRuleDocumentTypes,
                         SettingEnum.ExternalSignatureDocumentTypes
                            result = New GartaNiaObjectListValue(Of DocumentType)(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.OriginCountry
                            result = New GartaNiaObjectListValue(Of Country)(provider, setting, strDefaultValue, String.Empty)
                        Case SettingEnum.DefaultApplicationGroup
                            result = New GartaNiaObjectListValue(Of OrganizationalRole)(provider, setting, strDefaultValue, String.Empty)
                        Case SettingEnum.InvoiceDocumentTypeNumberSeries
                            result = New GartaNiaObjectListValue(Of DocumentType)(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.DefaultLanguages
                            result = New GartaNiaObjectListValue(Of Language)(provider, setting, strDefaultValue, String.Empty)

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
                         SettingEnum.RelatedCasesView
                            result = New GartaNiaObjectListValue(Of PseudoTuple(Of Integer, String))(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.DefaultMetaFieldsToBeShownWhenReplaceDocument,
                         SettingEnum.MetaFieldsToBeShownWhenReplaceDocument
                            result = New GartaNiaObjectListValue(Of FieldInfo)(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.InvoiceCasesExplorerViews,
                         SettingEnum.DocumentCasesExplorerViews,
                         SettingEnum.CasesMobileExplorerViews,
                         SettingEnum.MobileDocumentCasesExplorerViews,
                         SettingEnum.EmailIntakeGroup,
                         SettingEnum.InvoiceDocumentExplorerViews,
                         SettingEnum.SpecialInvoiceIntakeView,
                         SettingEnum.ExternalSignatureExplorerViews
                            result = New GartaNiaObjectListValue(Of ExplorerView)(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.Sites
                            result = New GartaNiaObjectListValue(Of WebSite)(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.SiteTheme
                            result = New GartaNiaObjectListValue(Of WebSiteTheme)(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.SiteThemeLayouts
                            result = New GartaNiaObjectListValue(Of WebSiteThemeLayout)(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.SiteThemeZoneTemplate
                            result = New GartaNiaObjectListValue(Of WebSiteZoneTemplate)(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.StyleSheets
                            result = New GartaNiaObjectListValue(Of WebStyleSheet)(provider, setting, strDefaultValue, String.Empty)

                        Case SettingEnum.ConnectedSigningMessageShowCriteriaIsSet,
                         SettingEnum.ExternalSigningMessageShowCriteriaIsSet
                            result = New GartaNiaObjectListValue(Of SigningMessage)(provider, setting, strDefaultValue, String.Empty)

                        ' The report only runs for list-valued settings not listed above; result
                        ' is not assigned on this path.
                        Case Else
                            Value.ProcessingUnknownSetting(provider, setting,
                             "DefaultValue (for GartaNiaObjectListValue) (SettingEnum.vb)")
                    End Select

                ' Reached for a value type with no wrapper class here; result is not assigned on
                ' this path.
                Case Else
                    Value.ProcessingUnknownSetting(provider, setting, "DefaultValue (SettingEnum.vb)")
            End Select

            Return result
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Maps a value type to the text stored as its default. The result is Nothing if the value type
    ''' is unknown and the reporting call returns.
    ''' </summary>
    Private Shared ReadOnly Property DefaultStringValue(provider As Provider, enSettingValueType As SettingValueType, setting As SettingEnum) As String
        Get
            Dim result As String

            Select Case enSettingValueType
                Case SettingValueType.DateValue
                    ' Converted with the current culture and taken at call time, so the text
                    ' differs between cultures and between calls.
                    result = System.Convert.ToString(DateTime.Now)
                Case SettingValueType.IntegerValue,
                 SettingValueType.DoubleValue
                    ' Integers and doubles share the text "0", which parses as zero for either
                    ' type.
                    result = "0"
                Case SettingValueType.UrlValue,
                 SettingValueType.PasswordValue,
                 SettingValueType.StringValue,
                 SettingValueType.EmailValue
                    ' Text-based types (URL, password, plain text, email) default to empty text
                    ' rather than Nothing.
                    result = String.Empty
                Case SettingValueType.DropDownValueNew
                    result = System.Convert.ToString(-1)
                Case SettingValueType.BooleanValue
                    ' Yes/no settings are stored as numeric text, with "0" as the default.
                    result = "0"
                Case SettingValueType.GartaniaObjectListValue
                    ' Every list setting gets the same "0" default, whatever its item type.
                    result = "0"
                Case Else
                    Value.ProcessingUnknownValueTypeError(provider, enSettingValueType, "..\SettingEnum.vb, DefaultStringValue", setting)
            End Select

            Return result
        End Get
    End Property
End Class
End Namespace
