' Defines the abstract base for search filter items, together with the shared helpers that turn
' filter values into search text. Subclasses supply the filter text, its display form and Clear,
' while this class holds the Enabled, FilterPosition and Removable state. FromXml restores a saved
' filter by choosing the subclass whose type name equals the XML element name, and
' FromXmlToDictionary and FromDictionaryToXml convert a whole set along with its showFilter flags.
' A numeric range goes through GetSearchString, which parses both bounds with GetValueInfo,
' classifies the pair with GetKingsOfNumbers and writes the query in GetSearchStringForNumbers.
' User, contact and group lists become or-chains of one-value id ranges.
Imports CommonEnums.GlobalEnums
Imports GartaNia.Fundamentals.Model.App_GlobalResources
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.AddressBook

Namespace Model.SearchFilter
    ''' <summary>
    ''' SearchFilterItem
    ''' </summary>
    Public MustInherit Class SearchFilterItem
        Inherits GartaNiaObject

#Region "Constants"
        ''' <summary>
        ''' Element names of saved filters that are no longer read. FromXml and FromXmlToDictionary
        ''' drop them.
        ''' </summary>
        Private Shared ObsoleteSearchFilterItemNameList As String() = {
            "SearchFilterAutomaticDiscardingDate",
            "SearchFilterLatestDocumentPublishDate",
            "SearchFilterInvoiceInvoiceDate",
            "SearchFilterInvoicePaymentDate",
            "SearchFilterInvoiceReceivedDate",
            "SearchFilterInvoiceStartedDate",
            "SearchFilterInvoiceApprovedDate",
            "SearchFilterInvoiceCVR",
            "SearchFilterInvoiceNumber",
            "SearchFilterInvoiceUserBookkeeper",
            "SearchFilterInvoiceUser1stApprover",
            "SearchFilterInvoiceUser2ndApprover",
            "SearchFilterInvoiceUser3rdApprover",
            "SearchFilterInvoiceUser4thApprover",
            "SearchFilterInvoiceUser5thApprover",
            "SearchFilterInvoiceContactVendor",
            "SearchFilterInvoiceDoubleVAT",
            "SearchFilterInvoiceDoubleTotalWithoutTax",
            "SearchFilterInvoiceDoubleTotalWithTax",
            "SearchFilterInvoiceCompany",
            "SearchFilterInvoicePermissionGroup",
            "SearchFilterInvoiceVoucherDate",
            "SearchFilterInvoiceVoucherNumber",
            "SearchFilterInvoiceStatus",
            "SearchFilterAirOriginDestination"
        }
#End Region

#Region "Variables"
        ''' <summary>
        ''' Backing field for Enabled. It starts as True, so a newly built item counts as enabled
        ''' until a caller sets it to False. The two fields below take the language defaults, so
        ''' FilterPosition starts at 0 and Removable at False.
        ''' </summary>
        Private _Enabled As Boolean = True
        Private _FilterPosition As Integer
        Private _Removable As Boolean
#End Region

        ''' <summary>
        ''' Serves the purpose of the filter
        ''' </summary>
        Public MustOverride ReadOnly Property ToFilter(skipXFilter As Boolean, noiseWords As List(Of String)) As String

        ''' <summary>
        ''' Subclasses return the caption and value pairs shown to the user for this filter. The
        ''' shared Convert...ToUserFriendlyFilter helpers further down build such lists with
        ''' FilterItem.CreateArrayFromItem. Those helpers return Nothing rather than a list when
        ''' they are given an empty list.
        ''' </summary>
        Public MustOverride ReadOnly Property ToUserFriendlyFilter() As List(Of FilterItem)

#Region "Properties"
        ''' <summary>
        ''' These are plain accessors with no validation and no side effects. Each setter stores any
        ''' value as given, including a negative FilterPosition, and no code in this class reads the
        ''' three properties back.
        ''' </summary>
        Public Property Enabled() As Boolean
            Get
                Return _Enabled
            End Get
            Set(value As Boolean)
                _Enabled = value
            End Set
        End Property

        Public Property FilterPosition() As Integer
            Get
                Return _FilterPosition
            End Get
            Set(value As Integer)
                _FilterPosition = value
            End Set
        End Property

        Public Property Removable() As Boolean
            Get
                Return _Removable
            End Get
            Set(value As Boolean)
                _Removable = value
            End Set
        End Property
#End Region

#Region "Methods"
        ''' <summary>
        ''' This class holds no filter values of its own, so all reset logic lives in the overrides.
        ''' </summary>
        Public MustOverride Sub Clear()

        ''' <summary>
        ''' A subclass that does not override this returns an empty string. A caller therefore
        ''' cannot tell that case apart from an override that happens to produce an empty raw
        ''' filter.
        ''' </summary>
        Public Overridable ReadOnly Property RawFilter() As String
            Get
                Return String.Empty
            End Get
        End Property

        Public Shared Function GetFilterItemCaption(searchFilterItemTypeName As String) As String

            ' Every listed case assigns this variable, and the Case Else throws instead, so the
            ' Return at the end only ever sees an assigned value.
            Dim returnString As String

            ' A filter type needs a case both here and in FromXml. Here, any unlisted name throws.
            Select Case searchFilterItemTypeName
                ' Each Case expression is the class's current name, evaluated at run time and
                ' compared with the string that was passed. Renaming a filter class changes what
                ' this case matches. FromXml compares the same names against saved XML element
                ' names, so a rename affects both the captions and the loading of stored filters.
                Case GetType(SearchFilterSearchLocation).Name
                    returnString = Label.GetLabel("@General_Location")
                Case GetType(SearchFilterTextFreeText).Name
                    returnString = Label.GetLabel("@Search_Text")
                Case GetType(SearchFilterTextTitle).Name
                    returnString = Label.GetLabel("@General_Title")
                Case GetType(SearchFilterOUOptions).Name
                    returnString = Label.GetLabel("@General_SearchOptions")
                Case GetType(SearchFilterSearchOUContent).Name
                    returnString = Label.GetLabel("@General_Type")
                Case GetType(SearchFilterTextDescription).Name
                    returnString = Label.GetLabel("@General_Description")
                Case GetType(SearchFilterDocumentFormat).Name
                    returnString = Label.GetLabel("@DocumentFormat")
                Case GetType(SearchFilterDateModified).Name
                    returnString = Label.GetLabel("@General_Lastedited")
                Case GetType(SearchFilterUserModified).Name
                    returnString = Label.GetLabel("@General_Lasteditedby")
                Case GetType(SearchFilterDateCreated).Name
                    returnString = Label.GetLabel("@General_Created")
                Case GetType(SearchFilterUserCreated).Name
                    returnString = Label.GetLabel("@General_CreatedBy")
                Case GetType(SearchFilterDatePublished).Name
                    returnString = Label.GetLabel("@General_Published")
                Case GetType(SearchFilterUserPublished).Name
                    returnString = Label.GetLabel("@General_PublishedBy")
                Case GetType(SearchFilterDateCheckOut).Name
                    returnString = Label.GetLabel("@General_CheckOut")
                Case GetType(SearchFilterDateTaken).Name
                    returnString = Label.GetLabel("@General_DateTaken")
                Case GetType(SearchFilterUserCheckedOut).Name
                    returnString = Label.GetLabel("@Document_CheckedOutBy")
                Case GetType(SearchFilterDocumentStatus).Name
                    returnString = Label.GetLabel("@Document_status")
                Case GetType(SearchFilterParentFileStatus).Name
                    returnString = Label.GetLabel("@General_ParentFileStatus")
                Case GetType(SearchFilterDocumentType).Name
                    returnString = Label.GetLabel("@Document_DocumentType")
                Case GetType(SearchFilterDocumentDirection).Name
                    returnString = Label.GetLabel("@General_DocumentDirection")
                Case GetType(SearchFilterParentFileType).Name
                    returnString = Label.GetLabel("@General_ParentFileType")
                Case GetType(SearchFilterPart).Name
                    returnString = Label.GetLabel("@parts_parts")
                Case GetType(SearchFilterTaxonomy).Name
                    returnString = Label.GetLabel("@journal_items")
                Case GetType(SearchFilterUsedTemplate).Name
                    returnString = Label.GetLabel("@Document_UsedTemplate")
                Case GetType(SearchFilterEditedBy).Name
                    returnString = Label.GetLabel("@general_editedby")
                Case GetType(SearchFilterDeletedBy).Name
                    returnString = Label.GetLabel("@General_DeletedBy")
                Case GetType(SearchFilterDeletedDate).Name
                    returnString = Label.GetLabel("@General_DeletedDate")
                Case GetType(SearchFilterDocumentVersion).Name
                    returnString = Label.GetLabel("@document_documentversion")
                Case GetType(SearchFilterEmailDirection).Name
                    returnString = Label.GetLabel("@General_OutlookEmailDirection")
                Case GetType(SearchFilterArchivingAction).Name
                    returnString = Label.GetLabel("@General_MarkedForSA")
                Case GetType(SearchFilterSubject).Name
                    returnString = Label.GetLabel("@general_subjects")
                Case GetType(SearchFilterAccount).Name
                    returnString = Label.GetLabel("@SKI_AccountPicker")
                Case GetType(SearchFilterIdentity).Name
                    returnString = Label.GetLabel("@General_Identify")
                Case GetType(SearchFilterDocumentNumber).Name
                    returnString = Label.GetLabel("@Document_Number")
                Case GetType(SearchFilterUserParentFileResponsible).Name
                    returnString = Label.GetLabel("@General_ParentFileResponsible")
                Case GetType(SearchFilterHasAttachment).Name
                    returnString = Label.GetLabel("@Property_HasAttachment")
                Case GetType(SearchFilterFileStatus).Name
                    returnString = Label.GetLabel("@File_Status")
                Case GetType(SearchFilterFileType).Name
                    returnString = Label.GetLabel("@FileType_FileType")
                Case GetType(SearchFilterAutomaticDiscardingCode).Name
                    returnString = Label.GetLabel("@General_DiscardingCode")
                Case GetType(SearchFilterJournalDate).Name
                    returnString = Label.GetLabel("@General_JournalDate")
                Case GetType(SearchFilterFinishDate).Name
                    returnString = Label.GetLabel("@Task_FinishDate")
                Case GetType(SearchFilterFileNumber).Name
                    returnString = Label.GetLabel("@File_FileNumber")
                Case GetType(SearchFilterMap).Name
                    returnString = Label.GetLabel("@General_Localization")
                Case GetType(SearchFilterHasWebPage).Name
                    returnString = Label.GetLabel("@General_HasWebPage")
                Case GetType(SearchFilterAddressbookLocation).Name
                    returnString = Label.GetLabel("@General_Location")
                Case GetType(SearchFilterAddressbookFreeText).Name
                    returnString = Label.GetLabel("@Search_Text")
                Case GetType(SearchFilterAddressbookContent).Name
                    returnString = Label.GetLabel("@General_Type")
                Case GetType(SearchFilterTextAccount).Name
                    returnString = Label.GetLabel("@General_Account")
                Case GetType(SearchFilterTextPhone).Name
                    returnString = Label.GetLabel("@scan_phone")
                Case GetType(SearchFilterTextEmail).Name
                    returnString = Label.GetLabel("@AddressBook_Email")
                Case GetType(SearchFilterDisabledContact).Name
                    returnString = Label.GetLabel("@General_Status")
                Case GetType(SearchFilterAddressbookPosition).Name
                    returnString = Label.GetLabel("@general_position")
                Case GetType(SearchFilterAddressBookCPR).Name
                    returnString = Label.GetLabel("@DNWE_CPR")
                Case GetType(SearchFilterAddressbookCity).Name
                    returnString = Label.GetLabel("@AddressBook_City")
                Case GetType(SearchFilterAddressbookCountry).Name
                    returnString = Label.GetLabel("@AddressBook_Country")
                Case GetType(SearchFilterAddressbookName).Name
                    returnString = Label.GetLabel("@Contacts_ContactName")
                Case GetType(SearchFilterAddressbookOptions).Name
                    returnString = Label.GetLabel("@General_SearchOptions")
                Case GetType(SearchFilterAddressbookRegion).Name
                    returnString = Label.GetLabel("@AddressBook_Region")
                Case GetType(SearchFilterAddressbookStreet).Name
                    returnString = Label.GetLabel("@AddressBook_Street")
                Case GetType(SearchFilterAddressbookZipCode).Name
                    returnString = Label.GetLabel("@AddressBook_Zip")
                ' The message holds the method name and the value that was passed, and nothing
                ' else identifies the failure, since the exception is a plain Exception. Callers
                ' that show captions need to pass one of the names listed above.
                Case Else
                    Throw New Exception("Unsupported parameter value '" & searchFilterItemTypeName & "' for SUB GetFilterItemCaption")
            End Select

            Return returnString

        End Function

        ''' <summary>
        ''' Filter items have nothing to reload, so this override has an empty body and a call has
        ''' no effect at this level.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

        ''' <summary>
        ''' Breaks a typed number into sign, absolute integer part and fraction. A comma is treated
        ''' as a decimal point, so "3,25" and "3.25" give the same result. Example: "-12,05" becomes
        ''' "-12.05", so IsNegative is True, IntegerPart is 12, FractionPart is 0.05 and IsDouble is
        ''' True. An empty string fails TryParse and sets NotANumber. The value must not be Nothing,
        ''' because Replace is called on it before any check.
        ''' </summary>
        Private Shared Function GetValueInfo(value As String) As ValueInfo
            ' ValueInfo is used here as a value type. Nothing gives every field its default of
            ' False or 0, and the fields are then written one by one. When the parse fails, the
            ' value is returned with only NotANumber set.
            Dim result As ValueInfo = Nothing
            ' Only the success of the parse below matters. The parsed number itself is never read,
            ' and the sign, integer part and fraction are all taken from the string instead.
            Dim number As Double

            'check if we have number or not
            If Double.TryParse(value.Replace(",", "."), Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.InvariantCulture, number) Then
                ' Every comma is turned into a dot before the parse, so a value that mixes both
                ' separators fails. Example: "1,234.5" becomes "1.234.5", which does not parse
                ' under the invariant culture, so it is NotANumber rather than 1234.5. A single
                ' comma or a single dot both act as the decimal point.
                result.NotANumber = False
                'avoid danish and english separator errors
                Dim workValue As String = value.Replace(",", ".")
                'split value by separator
                Dim values() As String = workValue.Split("."c)
                'check if number is negative
                If workValue.StartsWith("-") Then
                    'number is negative
                    result.IsNegative = True
                Else
                    'number is positive
                    result.IsNegative = False
                End If
                'check if we have double or not
                If values.Length > 1 Then
                    'we have double will take integer part
                    Dim integerPart As Double
                    ' The return value of this parse is ignored, so a split part that does not
                    ' parse leaves integerPart at 0. Example: ".5" splits into "" and "5", giving
                    ' IntegerPart 0 and FractionPart 0.5. "-0,5" gives "-0", so IntegerPart is 0
                    ' with IsNegative True, which is how GetKingsOfNumbers tells -0.5 apart from
                    ' 0.5.
                    Double.TryParse(values(0), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, integerPart)
                    ' Math.Abs drops the sign, which IsNegative already holds. The Math.Min clamp
                    ' keeps the value inside the Int32 range before CInt runs. So an oversized
                    ' integer part, such as the one in 9999999999.5, becomes Integer.MaxValue - 1
                    ' instead of overflowing. The whole-number branch below uses the same ceiling.
                    result.IntegerPart = CInt(Math.Min(Math.Abs(integerPart), Integer.MaxValue - 1))
                    'fraction part convert string to double and take fraction part
                    Dim fractionPartString As String = values(1)
                    Dim fractionPart As Double

                    If Double.TryParse(fractionPartString, Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, fractionPart) Then
                        ' The fraction digits are scaled by their own length so that leading zeros
                        ' survive. "05" gives 5 / 10^2 = 0.05, while "5" gives 0.5. Digits that
                        ' fail the NumberStyles.None parse, such as an exponent, make the fraction
                        ' 0.
                        result.FractionPart = fractionPart / (10 ^ fractionPartString.Length)
                    Else
                        ' This branch runs only when the fraction digits fail NumberStyles.None.
                        ' IsDouble is still set to True below.
                        result.FractionPart = 0
                    End If

                    ' Any separator marks the value as a double, whatever its digits are. Example:
                    ' "5.0" gives IntegerPart 5, FractionPart 0 and IsDouble True. In an integer
                    ' field it therefore fails the integer range branches of GetKingsOfNumbers,
                    ' which require IsDouble False. Two identical strings still reach that
                    ' method's equality branch.
                    result.IsDouble = True
                Else 'integer
                    'we have integer will take integer part
                    Try
                        ' CType converts workValue, and Math.Abs then strips the sign. Example:
                        ' "-7" gives 7 with IsNegative True. "-2147483648" converts, but Math.Abs
                        ' cannot represent its positive value and throws OverflowException. The
                        ' handler below catches it, so that value also becomes Integer.MaxValue -
                        ' 1.
                        result.IntegerPart = Math.Abs(CType(workValue, Integer))
                    Catch ex As OverflowException
                        ' A whole number beyond the Int32 range does not fail. It is clamped to
                        ' Integer.MaxValue - 1.
                        result.IntegerPart = Integer.MaxValue - 1
                    End Try

                    ' A value with no separator has no fraction and is marked as a whole number.
                    ' The integer field branches of GetKingsOfNumbers rely on that mark.
                    result.FractionPart = 0
                    result.IsDouble = False
                End If
            Else
                'we do not have number
                result.NotANumber = True
            End If

            Return result
        End Function

        ''' <summary>
        ''' Builds the search clause for a range from number1 to number2 on the given field. Each
        ''' bound is parsed here and again inside GetKingsOfNumbers, so each string is read twice.
        ''' Neither bound may be Nothing, since GetValueInfo calls Replace on it. The bounds are
        ''' used in the order given, and only the positive same-integer kind swaps them. Example:
        ''' "4,3" and "8,5" on a Double field give the kind
        ''' Double_First_Positive_Second_Positive_Integer_Different.
        ''' </summary>
        Public Shared Function GetSearchString(number1 As String, number2 As String, field As String, fieldType As BaseFieldType, Optional isDate As Boolean = False) As String
            Dim numberKinds As SearchFilterConstants.KindsOfNumbers

            ' For dates the kind is left unset, because GetSearchStringForNumbers returns through
            ' the date branch before reading it.
            If isDate = False Then
                ' Only the kind is chosen here. An unsupported field type throws only once both
                ' strings have parsed. An unparsable bound on such a field therefore returns
                ' NotAllowedCombination and gives an empty clause instead of an exception. With
                ' isDate the field type is not checked at all.
                numberKinds = GetKingsOfNumbers(number1, number2, fieldType)
            End If

            ' These parses feed the builder. GetKingsOfNumbers parses the same strings itself and
            ' passes only the kind back.
            Dim firstNumberInfo As ValueInfo = GetValueInfo(number1)
            Dim secondNumberInfo As ValueInfo = GetValueInfo(number2)

            ' DocumentVersion drops the field_n sign term in the integer kinds.
            GetSearchString = GetSearchStringForNumbers(firstNumberInfo, secondNumberInfo, numberKinds, field, isDate, fieldType = BaseFieldType.DocumentVersion)
        End Function

        ''' <summary>
        ''' Either input being unparsable gives NotAllowedCombination, which later yields an empty
        ''' search string. Branches are tested top-down, and several share conditions, so their
        ''' order decides the kind. A combination matched by no branch leaves the return value at
        ''' the enum's default.
        ''' </summary>
        Private Shared Function GetKingsOfNumbers(firstNumber As String, secondNumber As String, fieldType As BaseFieldType) As SearchFilterConstants.KindsOfNumbers
            ' 1. Validate the input values
            ' 2. Parse it
            Dim firstNumberInfo As ValueInfo = GetValueInfo(firstNumber)
            Dim secondNumberInfo As ValueInfo = GetValueInfo(secondNumber)

            If firstNumberInfo.NotANumber = True OrElse secondNumberInfo.NotANumber = True Then
                Return SearchFilterConstants.KindsOfNumbers.NotAllowedCombination
            End If

            ' 3. Define the kind of numbers ; Checking numbers
            ' I have two numbers 
            ' scarse to develop code to cover all possibilities
            ' comparing both whichever comes first is searchfilter first number ? 

            'if fieldType = IntegerBased:   Numbers can be only Integers
            'if fieldType = DoubleBased:    Numbers can bei Integer or Double 
            If fieldType = BaseFieldType.IntegerBased OrElse fieldType = BaseFieldType.DocumentVersion Then
                ' integers
                If firstNumber = secondNumber Then
                    'equals 
                    If firstNumberInfo.IsNegative = True Then
                        ' The equality test compares the raw strings, not their values. "5" and
                        ' "05" are unequal and go on to the range branches, while equal strings
                        ' land here even when they are fractional. Example: "2.5" and "2.5" in an
                        ' integer field give Integer_Equal_Both_Positive with IntegerPart 2, so
                        ' the clause searches 2. "-0" twice gives Integer_Equal_Both_Negative with
                        ' 0.
                        GetKingsOfNumbers = SearchFilterConstants.KindsOfNumbers.Integer_Equal_Both_Negative
                    Else
                        GetKingsOfNumbers = SearchFilterConstants.KindsOfNumbers.Integer_Equal_Both_Positive
                    End If
                ElseIf firstNumberInfo.IntegerPart >= 0 AndAlso firstNumberInfo.IsNegative = False AndAlso firstNumberInfo.IsDouble = False AndAlso secondNumberInfo.IntegerPart >= 0 AndAlso secondNumberInfo.IsNegative = False AndAlso secondNumberInfo.IsDouble = False Then
                    ' IntegerPart is built from absolute values and is never negative, so the >= 0
                    ' tests always hold, and the sign and IsDouble flags decide the branch. The
                    ' order of the bounds is not checked. "10" and "3" also land here and yield
                    ' the range 10~~3.
                    GetKingsOfNumbers = SearchFilterConstants.KindsOfNumbers.Integer_First_Positive_Second_Positive
                ElseIf firstNumberInfo.IntegerPart >= 0 AndAlso firstNumberInfo.IsNegative = True AndAlso firstNumberInfo.IsDouble = False AndAlso secondNumberInfo.IntegerPart >= 0 AndAlso secondNumberInfo.IsNegative = True AndAlso secondNumberInfo.IsDouble = False Then
                    GetKingsOfNumbers = SearchFilterConstants.KindsOfNumbers.Integer_First_Negative_Second_Negative
                ElseIf firstNumberInfo.IntegerPart >= 0 AndAlso firstNumberInfo.IsNegative = True AndAlso firstNumberInfo.IsDouble = False AndAlso secondNumberInfo.IntegerPart >= 0 AndAlso secondNumberInfo.IsNegative = False AndAlso secondNumberInfo.IsDouble = False Then
                    ' A positive first bound with a negative second, such as "3" and "-2", matches
                    ' none of these branches. The kind is then left at the enum's default value.
                    GetKingsOfNumbers = SearchFilterConstants.KindsOfNumbers.Integer_First_Negative_Second_Positive
                End If
            ElseIf fieldType = BaseFieldType.Double OrElse fieldType = BaseFieldType.Euro Then
                ' doubles
                If firstNumberInfo.IntegerPart >= 0 AndAlso firstNumberInfo.IsNegative = False AndAlso secondNumberInfo.IntegerPart >= 0 AndAlso secondNumberInfo.IsNegative = False AndAlso firstNumberInfo.IntegerPart <> secondNumberInfo.IntegerPart AndAlso Math.Abs(secondNumberInfo.IntegerPart - firstNumberInfo.IntegerPart) <> 1 Then
                    ' The positive double kinds are told apart by the gap between their integer
                    ' parts. Because of Math.Abs, this branch matches in either order, so "8.5" to
                    ' "4.3" lands here too. The next branch needs the second integer part to be
                    ' exactly one higher. Example: "5.2" to "4.3" fails this test (gap 1), fails
                    ' the next (4 - 5 is -1) and fails the same-integer test, so no kind is set.
                    GetKingsOfNumbers = SearchFilterConstants.KindsOfNumbers.Double_First_Positive_Second_Positive_Integer_Different
                ElseIf firstNumberInfo.IntegerPart >= 0 AndAlso firstNumberInfo.IsNegative = False AndAlso secondNumberInfo.IntegerPart >= 0 AndAlso secondNumberInfo.IsNegative = False AndAlso secondNumberInfo.IntegerPart - firstNumberInfo.IntegerPart = 1 Then
                    GetKingsOfNumbers = SearchFilterConstants.KindsOfNumbers.Double_First_Positive_Second_Positive_Integer_DiffersByOne
                ElseIf firstNumberInfo.IntegerPart >= 0 AndAlso firstNumberInfo.IsNegative = False AndAlso secondNumberInfo.IntegerPart >= 0 AndAlso secondNumberInfo.IsNegative = False AndAlso secondNumberInfo.IntegerPart = firstNumberInfo.IntegerPart AndAlso firstNumberInfo.FractionPart <> secondNumberInfo.FractionPart Then
                    ' This branch covers the same integer part with different fractions, in either
                    ' order. The builder swaps the bounds so the lower fraction comes first. Two
                    ' equal values, such as "4.5" and "4.5" or "4" and "4", match no branch here
                    ' because their fractions are equal.
                    GetKingsOfNumbers = SearchFilterConstants.KindsOfNumbers.Double_First_Positive_Second_Positive_Integer_Same_Different_Fraction
                ElseIf firstNumberInfo.IntegerPart > 0 AndAlso firstNumberInfo.IsNegative = True AndAlso secondNumberInfo.IntegerPart > 0 AndAlso secondNumberInfo.IsNegative = False Then
                    ' The positive-first branches are tested first, so a first bound without a
                    ' minus sign, "0" included, never reaches the mixed-sign branches below. The
                    ' mixed-sign kinds are split by which integer parts are zero. Example: "-3.4"
                    ' and "2.5" land here, and "-2.3" and "0.4" land in the next branch.
                    GetKingsOfNumbers = SearchFilterConstants.KindsOfNumbers.Double_First_Negative_Second_Positive
                ElseIf firstNumberInfo.IntegerPart > 0 AndAlso firstNumberInfo.IsNegative = True AndAlso secondNumberInfo.IntegerPart = 0 AndAlso secondNumberInfo.IsNegative = False Then
                    GetKingsOfNumbers = SearchFilterConstants.KindsOfNumbers.Double_First_Negative_Second_Positive_Second_HasInteger_Zero
                ElseIf firstNumberInfo.IntegerPart = 0 AndAlso firstNumberInfo.IsNegative = True AndAlso secondNumberInfo.IntegerPart = 0 AndAlso secondNumberInfo.IsNegative = False Then
                    ' A first bound such as "-0" or "-0,5" has IntegerPart 0 with IsNegative True,
                    ' so it lands in this branch or the next one. Example: "-0" and "3" give
                    ' First_HasInteger_Zero.
                    GetKingsOfNumbers = SearchFilterConstants.KindsOfNumbers.Double_First_Negative_Second_Positive_Integers_Zero
                ElseIf firstNumberInfo.IntegerPart = 0 AndAlso firstNumberInfo.IsNegative = True AndAlso secondNumberInfo.IntegerPart > 0 AndAlso secondNumberInfo.IsNegative = False Then
                    GetKingsOfNumbers = SearchFilterConstants.KindsOfNumbers.Double_First_Negative_Second_Positive_First_HasInteger_Zero
                ElseIf firstNumberInfo.IntegerPart > 0 AndAlso firstNumberInfo.IsNegative = True AndAlso secondNumberInfo.IntegerPart >= 0 AndAlso secondNumberInfo.IsNegative = True AndAlso firstNumberInfo.IntegerPart <> secondNumberInfo.IntegerPart AndAlso Math.Abs(secondNumberInfo.IntegerPart - firstNumberInfo.IntegerPart) <> 1 Then
                    ' Here both bounds are negative. Math.Abs lets this branch and the next one
                    ' match in either order, unlike the positive DiffersByOne test. The first
                    ' integer part must be above zero, so a first bound between -1 and 0 can match
                    ' only the same-integer branch. Example: "-0.5" and "-1.2" have integer parts
                    ' 0 and 1 and match no branch.
                    GetKingsOfNumbers = SearchFilterConstants.KindsOfNumbers.Double_First_Negative_Second_Negative_Integer_Different
                ElseIf firstNumberInfo.IntegerPart > 0 AndAlso firstNumberInfo.IsNegative = True AndAlso secondNumberInfo.IntegerPart >= 0 AndAlso secondNumberInfo.IsNegative = True AndAlso Math.Abs(secondNumberInfo.IntegerPart - firstNumberInfo.IntegerPart) = 1 Then
                    GetKingsOfNumbers = SearchFilterConstants.KindsOfNumbers.Double_First_Negative_Second_Negative_Integer_DiffersByOne
                ElseIf firstNumberInfo.IntegerPart >= 0 AndAlso firstNumberInfo.IsNegative = True AndAlso secondNumberInfo.IntegerPart >= 0 AndAlso secondNumberInfo.IsNegative = True AndAlso secondNumberInfo.IntegerPart = firstNumberInfo.IntegerPart AndAlso firstNumberInfo.FractionPart <> secondNumberInfo.FractionPart Then
                    GetKingsOfNumbers = SearchFilterConstants.KindsOfNumbers.Double_First_Negative_Second_Negative_Integer_Same_Different_Fraction
                End If
            Else
                ' Any other field type raises a plain Exception. This happens only after both
                ' strings have parsed, because the NotAllowedCombination return above comes first.
                Throw New Exception("Unsupported field type")
            End If
        End Function

        ''' <summary>
        ''' The search index holds each numeric value in three fields: field_i for the absolute
        ''' integer part, field_f for the fraction digits padded right to nine places, and field_n
        ''' for the sign (0 or 1). A range is rebuilt from these pieces. The integer kinds are the
        ''' exception and compare the bare field name.
        ''' </summary>
        Private Shared Function GetSearchStringForNumbers(firstNumberInfo As ValueInfo, secondNumberInfo As ValueInfo,
        numberKinds As SearchFilterConstants.KindsOfNumbers, field As String, IsDate As Boolean, IsDocumentVersion As Boolean) As String

            'Search string for:
            '1. positive / positive 
            '3. negative / positive
            '4. negative / negative

            '3. aa_i contains 0~~0 and ((aa_n contains 1~~1) or ((aa_n contains 0~~0) and (aa_f contains ..~~..)))
            '3. aa_i contains ‘1’ or ‘1~~2’ or ‘0~~0’ just for positive


            'Double works this way
            '1. aa_i contains 4 and aa_f contains 0.3~~0.5 and aa_n contains 0
            '2. aa_i contains 4 and aa_f contains 0~~0.2 and aa_n contains 0
            '3. aa_i contains 4~~8 and aa_n contains 0

            'field: default name kan ændres til f.eks. DocumentAttributeString52
            Dim strBuilder As New System.Text.StringBuilder
            ' All three derived names are built on every call. The date branch uses only field_i,
            ' and the integer kinds use the bare field and field_n. The field name is not checked,
            ' so it goes into the query text exactly as given.
            Dim fieldInteger As String = field & "_i"
            Dim fieldFraction As String = field & "_f"
            Dim fieldNegativeCheck As String = field & "_n"

            ' Dates use only the integer parts, and numberKinds is ignored. Sign and fraction are
            ' dropped. Example: 10 and 20 give "((field_i contains 10~~20))".
            If IsDate = True Then
                strBuilder.Append("(")

                strBuilder.Append("(")
                strBuilder.Append(fieldInteger & " contains ")
                strBuilder.Append(firstNumberInfo.IntegerPart.ToString & "~~" & secondNumberInfo.IntegerPart.ToString)
                strBuilder.Append(")")

                strBuilder.Append(")")

                GetSearchStringForNumbers = strBuilder.ToString()

                GoTo Done

            End If

            ' FractionPart.ToString follows the current culture, so a comma is turned back into a
            ' dot before the digits after the point are taken. Example: 0.05 gives "0.05", then
            ' "05", which pads to "050000000". A whole value gives "0".
            Dim fractionFirstPartString As String = firstNumberInfo.FractionPart.ToString.Replace(",", ".")
            Dim valuesSplit() As String = fractionFirstPartString.Split("."c)
            If valuesSplit.Length > 1 Then
                fractionFirstPartString = valuesSplit(1)
            Else
                fractionFirstPartString = "0"
            End If

            Dim fractionSecondPartString As String = secondNumberInfo.FractionPart.ToString.Replace(",", ".")
            valuesSplit = fractionSecondPartString.Split("."c)
            If valuesSplit.Length > 1 Then
                fractionSecondPartString = valuesSplit(1)
            Else
                fractionSecondPartString = "0"
            End If

            ' numberKinds is read only here, so the date path above never depends on its unset
            ' value. Each case writes a whole clause, and the builder is turned into a string
            ' once, after the Select.
            Select Case numberKinds

                Case SearchFilterConstants.KindsOfNumbers.Double_First_Positive_Second_Positive_Integer_Different
                    ' integer part not the same
                    ' double

                    If firstNumberInfo.IntegerPart = secondNumberInfo.IntegerPart Then
                        strBuilder.Append("(")
                        strBuilder.Append(fieldInteger & " contains " & firstNumberInfo.IntegerPart.ToString)
                        strBuilder.Append(")")
                        strBuilder.Append(" and ")
                        strBuilder.Append("(")
                        strBuilder.Append(fieldFraction & " contains ")
                        If firstNumberInfo.FractionPart * 1000000000 <> secondNumberInfo.FractionPart * 1000000000 Then
                            strBuilder.Append(fractionFirstPartString.PadRight(9, "0"c) & "~~" & fractionSecondPartString.PadRight(9, "0"c))
                        Else
                            strBuilder.Append(fractionFirstPartString.PadRight(9, "0"c))
                        End If
                        strBuilder.Append(")")
                        strBuilder.Append(" and ")
                    Else 'not the same or not differ by 1
                        ' This parenthesis groups every alternative: the middle range, the first
                        ' bound's tail and the second bound's head. That way the closing " and "
                        ' sign term applies to all of them. It closes just before that " and ".
                        strBuilder.Append("(")
                        ' A middle range is added only when at least one whole number lies
                        ' strictly between the bounds. Example: 4.3 to 8.5 gives (field_i 5~~7) or
                        ' (field_i 4 and field_f 300000000~~999999999) or (field_i 8 and field_f
                        ' 0~~500000000), and field_n 0.
                        If (firstNumberInfo.IntegerPart + 1) < (secondNumberInfo.IntegerPart) Then
                            strBuilder.Append("(")
                            strBuilder.Append(fieldInteger & " contains ")
                            ' With the bounds in reverse order, such as 8.5 to 4.3, the test above
                            ' fails. No middle range is then written, and the two fraction terms
                            ' name field_i 8 and field_i 4.
                            strBuilder.Append((firstNumberInfo.IntegerPart + 1).ToString & "~~" & (secondNumberInfo.IntegerPart - 1).ToString)
                            strBuilder.Append(")")
                            strBuilder.Append(" or ")
                        End If
                        strBuilder.Append("(")
                        strBuilder.Append("(")
                        strBuilder.Append(fieldInteger & " contains " & firstNumberInfo.IntegerPart.ToString)
                        strBuilder.Append(")")
                        strBuilder.Append(" and ")
                        strBuilder.Append("(")
                        strBuilder.Append(fieldFraction & " contains ")
                        ' The first bound's integer part matches from its own fraction up to
                        ' 999999999, the largest nine-digit fraction. A whole first bound such as
                        ' 4 pads "0" to "000000000", so every value with integer part 4 is
                        ' included.
                        strBuilder.Append(fractionFirstPartString.PadRight(9, "0"c) & "~~999999999")
                        strBuilder.Append(")")
                        strBuilder.Append(")")
                        strBuilder.Append(" or ")
                        strBuilder.Append("(")
                        strBuilder.Append("(")
                        strBuilder.Append(fieldInteger & " contains " & secondNumberInfo.IntegerPart.ToString)
                        strBuilder.Append(")")
                        strBuilder.Append(" and ")
                        strBuilder.Append("(")
                        strBuilder.Append(fieldFraction & " contains ")
                        ' The second bound's integer part matches from fraction 0 up to its own
                        ' fraction. A whole second bound such as 8 gives "0~~000000000", so on
                        ' field_i 8 only the value 8 itself matches. The lower end is written as a
                        ' single 0, not padded to nine digits.
                        strBuilder.Append("0~~" & fractionSecondPartString.PadRight(9, "0"c))
                        strBuilder.Append(")")
                        strBuilder.Append(")")
                        strBuilder.Append(")")
                        strBuilder.Append(" and ")
                    End If
                    strBuilder.Append("(")
                    ' The positive kinds end with field_n 0, so that negative values with the same
                    ' magnitudes are left out.
                    strBuilder.Append(fieldNegativeCheck & " contains 0")
                    strBuilder.Append(")")

                ' Adjacent integer parts split into two half ranges with no middle part. Example:
                ' 4.3 to 5.2 gives (field_i 4 and field_f 300000000~~999999999) or (field_i 5 and
                ' field_f 0~~200000000), and field_n 0.
                Case SearchFilterConstants.KindsOfNumbers.Double_First_Positive_Second_Positive_Integer_DiffersByOne
                    strBuilder.Append("(")

                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldInteger & " contains " & firstNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldFraction & " contains ")
                    ' PadRight lengthens a string but never shortens it. A bound with more than
                    ' nine fraction digits keeps all of them, so that end of the range is longer
                    ' than nine digits.
                    strBuilder.Append(fractionFirstPartString.PadRight(9, "0"c) & "~~999999999")
                    strBuilder.Append(")")
                    strBuilder.Append(")")
                    strBuilder.Append(" or ")
                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldInteger & " contains " & secondNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldFraction & " contains ")
                    strBuilder.Append("0~~" & fractionSecondPartString.PadRight(9, "0"c))
                    strBuilder.Append(")")
                    strBuilder.Append(")")
                    strBuilder.Append(")")

                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldNegativeCheck & " contains 0")
                    strBuilder.Append(")")

                Case SearchFilterConstants.KindsOfNumbers.Double_First_Positive_Second_Positive_Integer_Same_Different_Fraction
                    ' check whichever number is greater fractionwise and swap them accordingly
                    If secondNumberInfo.FractionPart < firstNumberInfo.FractionPart Then
                        ' The numeric and string fractions are swapped together so they stay
                        ' paired, and from here on only the string forms of the fractions are
                        ' read. Example: 4.7 to 4.2 gives field_i 4 and field_f
                        ' 200000000~~700000000 with field_n 0. The integer parts are equal in this
                        ' kind, so it does not matter which one is written.
                        Dim temp As Double = secondNumberInfo.FractionPart
                        secondNumberInfo.FractionPart = firstNumberInfo.FractionPart
                        firstNumberInfo.FractionPart = temp
                        Dim tempString As String = fractionSecondPartString
                        fractionSecondPartString = fractionFirstPartString
                        fractionFirstPartString = tempString
                    End If

                    strBuilder.Append("(")
                    strBuilder.Append(fieldInteger & " contains " & firstNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldFraction & " contains ")
                    strBuilder.Append(fractionFirstPartString.PadRight(9, "0"c) & "~~" & fractionSecondPartString.PadRight(9, "0"c))
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldNegativeCheck & " contains 0")
                    strBuilder.Append(")")

                ' The negative side and the positive side are separate groups, each with its own
                ' field_n term. Example: -3.4 to 2.5 gives ((field_i 0~~2 or (field_i 3 and
                ' field_f 0~~400000000)) and field_n 1) or ((field_i 0~~1 or (field_i 2 and
                ' field_f 0~~500000000)) and field_n 0). The result has a top-level "or" and no
                ' outer parentheses, so a caller adding other terms has to wrap it.
                Case SearchFilterConstants.KindsOfNumbers.Double_First_Negative_Second_Positive
                    strBuilder.Append("(")

                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldInteger & " contains ")
                    ' When the integer part is 1, the whole range is "0~~0". The fractional term
                    ' that follows still ORs in.
                    strBuilder.Append("0~~" & If(firstNumberInfo.IntegerPart > 1, (firstNumberInfo.IntegerPart - 1).ToString, "0"))
                    strBuilder.Append(")")

                    strBuilder.Append(" or ")

                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldInteger & " contains " & firstNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldFraction & " contains ")
                    strBuilder.Append("0~~" & fractionFirstPartString.PadRight(9, "0"c))
                    strBuilder.Append(")")
                    strBuilder.Append(")")

                    strBuilder.Append(")")

                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    ' field_n 1 limits this group to negative values, which are read as
                    ' magnitudes. field_i 0 appears in both groups, once with each sign, so a
                    ' value whose integer part is zero matches under either sign flag.
                    strBuilder.Append(fieldNegativeCheck & " contains 1")
                    strBuilder.Append(")")

                    strBuilder.Append(")")

                    strBuilder.Append(" or ")
                    strBuilder.Append("(")

                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldInteger & " contains ")
                    ' The positive side mirrors the negative side, using the second bound. The
                    ' same If keeps the range at "0~~0" when that integer part is 1.
                    strBuilder.Append("0~~" & If(secondNumberInfo.IntegerPart > 1, (secondNumberInfo.IntegerPart - 1).ToString, "0"))
                    strBuilder.Append(")")

                    strBuilder.Append(" or ")

                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldInteger & " contains " & secondNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldFraction & " contains ")
                    strBuilder.Append("0~~" & fractionSecondPartString.PadRight(9, "0"c))
                    strBuilder.Append(")")
                    strBuilder.Append(")")

                    strBuilder.Append(")")

                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldNegativeCheck & " contains 0")
                    strBuilder.Append(")")

                    strBuilder.Append(")")

                ' Example: -2.3 to 0.4 gives ((field_i 0~~1 or (field_i 2 and field_f
                ' 0~~300000000)) and field_n 1) or ((field_i 0 and field_f 0~~400000000) and
                ' field_n 0).
                Case SearchFilterConstants.KindsOfNumbers.Double_First_Negative_Second_Positive_Second_HasInteger_Zero
                    strBuilder.Append("(")

                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldInteger & " contains ")
                    ' This kind guarantees a first integer part of at least 1. The If therefore
                    ' only decides between "0~~0" and a longer range, as in the general mixed-sign
                    ' case.
                    strBuilder.Append("0~~" & If(firstNumberInfo.IntegerPart > 1, (firstNumberInfo.IntegerPart - 1).ToString, "0"))
                    strBuilder.Append(")")

                    strBuilder.Append(" or ")
                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldInteger & " contains " & firstNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldFraction & " contains ")
                    strBuilder.Append("0~~" & fractionFirstPartString.PadRight(9, "0"c))
                    strBuilder.Append(")")
                    strBuilder.Append(")")

                    strBuilder.Append(")")

                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldNegativeCheck & " contains 1")
                    strBuilder.Append(")")
                    strBuilder.Append(")")

                    ' An upper bound of exactly 0 has no fraction, so no positive-side group is
                    ' added.
                    If secondNumberInfo.FractionPart <> 0 Then
                        strBuilder.Append(" or ")
                        strBuilder.Append("(")
                        strBuilder.Append("(")
                        strBuilder.Append("(")
                        strBuilder.Append(fieldInteger & " contains 0")
                        strBuilder.Append(")")
                        strBuilder.Append(" and ")
                        strBuilder.Append("(")
                        strBuilder.Append(fieldFraction & " contains ")
                        ' On the positive side the integer part can only be 0 here, so one field_i
                        ' 0 term with the second bound's fraction covers it.
                        strBuilder.Append("0~~" & fractionSecondPartString.PadRight(9, "0"c))
                        strBuilder.Append(")")
                        strBuilder.Append(")")
                        strBuilder.Append(" and ")
                        strBuilder.Append("(")
                        strBuilder.Append(fieldNegativeCheck & " contains 0")
                        strBuilder.Append(")")
                        strBuilder.Append(")")
                    End If

                ' Both bounds lie between -1 and 1, so only field_i 0 is searched, once per sign.
                ' Example: -0.2 to 0.7 gives ((field_i 0 and field_f 0~~700000000) and field_n 0)
                ' or ((field_i 0 and field_f 0~~200000000) and field_n 1).
                Case SearchFilterConstants.KindsOfNumbers.Double_First_Negative_Second_Positive_Integers_Zero
                    strBuilder.Append("(")

                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    ' Both integer parts are 0, so no whole-number range is needed. Each side is a
                    ' single fraction range on field_i 0, and the positive side is written first.
                    strBuilder.Append(fieldInteger & " contains 0")
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldFraction & " contains ")
                    strBuilder.Append("0~~" & fractionSecondPartString.PadRight(9, "0"c))
                    strBuilder.Append(")")
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldNegativeCheck & " contains 0")
                    strBuilder.Append(")")

                    strBuilder.Append(")")

                    strBuilder.Append(" or ")
                    strBuilder.Append("(")

                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldInteger & " contains 0")
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldFraction & " contains ")
                    strBuilder.Append("0~~" & fractionFirstPartString.PadRight(9, "0"c))
                    strBuilder.Append(")")
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldNegativeCheck & " contains 1")
                    strBuilder.Append(")")

                    strBuilder.Append(")")

                ' Example: -0.4 to 3.6 gives ((field_i 0~~2 or (field_i 3 and field_f
                ' 0~~600000000)) and field_n 0) or ((field_i 0 and field_f 0~~400000000) and
                ' field_n 1).
                Case SearchFilterConstants.KindsOfNumbers.Double_First_Negative_Second_Positive_First_HasInteger_Zero
                    strBuilder.Append("(")

                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldInteger & " contains ")
                    ' This case has no If guard, unlike the other mixed-sign cases. The kind
                    ' requires a second integer part above 0, so the smallest result is "0~~0".
                    ' Example: -0.4 to 1.6 gives (field_i 0~~0 or (field_i 1 and field_f
                    ' 0~~600000000)) on the positive side.
                    strBuilder.Append("0~~" & (secondNumberInfo.IntegerPart - 1).ToString)
                    strBuilder.Append(")")

                    strBuilder.Append(" or ")
                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldInteger & " contains " & secondNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldFraction & " contains ")
                    strBuilder.Append("0~~" & fractionSecondPartString.PadRight(9, "0"c))
                    strBuilder.Append(")")
                    strBuilder.Append(")")

                    strBuilder.Append(")")

                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldNegativeCheck & " contains 0")
                    strBuilder.Append(")")
                    strBuilder.Append(")")

                    strBuilder.Append(" or ")
                    strBuilder.Append("(")

                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    ' The negative side is the first bound alone, with integer part 0, so one
                    ' fraction range up to that bound's fraction is enough.
                    strBuilder.Append(fieldInteger & " contains 0")
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldFraction & " contains ")
                    strBuilder.Append("0~~" & fractionFirstPartString.PadRight(9, "0"c))
                    strBuilder.Append(")")
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldNegativeCheck & " contains 1")
                    strBuilder.Append(")")

                    strBuilder.Append(")")

                ' Integer parts are absolute values, so the first bound must be the more negative
                ' one. Example: -8.2 to -3.5 gives (field_i 4~~7) or (field_i 8 and field_f
                ' 0~~200000000) or (field_i 3 and field_f 500000000~~999999999), and field_n 1.
                Case SearchFilterConstants.KindsOfNumbers.Double_First_Negative_Second_Negative_Integer_Different
                    strBuilder.Append("(")

                    strBuilder.Append("(")
                    strBuilder.Append(fieldInteger & " contains ")
                    strBuilder.Append((secondNumberInfo.IntegerPart + 1).ToString & "~~" & (firstNumberInfo.IntegerPart - 1).ToString)
                    strBuilder.Append(")")

                    strBuilder.Append(" or ")

                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldInteger & " contains " & firstNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldFraction & " contains ")
                    ' The larger magnitude, the first bound, matches from fraction 0 up to its own
                    ' fraction. The smaller magnitude, the second bound, matches from its own
                    ' fraction up to 999999999. This is the reverse of the positive case, because
                    ' magnitudes grow toward the more negative bound.
                    strBuilder.Append("0~~" & fractionFirstPartString.PadRight(9, "0"c))
                    strBuilder.Append(")")
                    strBuilder.Append(")")

                    strBuilder.Append(" or ")

                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldInteger & " contains " & secondNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldFraction & " contains ")
                    strBuilder.Append(fractionSecondPartString.PadRight(9, "0"c) & "~~999999999")
                    strBuilder.Append(")")
                    strBuilder.Append(")")

                    strBuilder.Append(")")

                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldNegativeCheck & " contains 1")
                    strBuilder.Append(")")

                ' Example: -4.2 to -3.7 gives (field_i 3 and field_f 700000000~~999999999) or
                ' (field_i 4 and field_f 0~~200000000), and field_n 1. The second bound is read as
                ' the one with the smaller magnitude.
                Case SearchFilterConstants.KindsOfNumbers.Double_First_Negative_Second_Negative_Integer_DiffersByOne

                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    ' GetKingsOfNumbers gives this kind for either order. Reversed input such as
                    ' -3.7 to -4.2 writes field_i 4 with field_f 200000000~~999999999 and field_i
                    ' 3 with field_f 0~~700000000.
                    strBuilder.Append(fieldInteger & " contains " & secondNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldFraction & " contains ")
                    strBuilder.Append(fractionSecondPartString.PadRight(9, "0"c) & "~~999999999")
                    strBuilder.Append(")")
                    strBuilder.Append(")")
                    strBuilder.Append(" or ")
                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldInteger & " contains " & firstNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldFraction & " contains ")
                    strBuilder.Append("0~~" & fractionFirstPartString.PadRight(9, "0"c))
                    strBuilder.Append(")")
                    strBuilder.Append(")")
                    strBuilder.Append(")")

                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldNegativeCheck & " contains 1")
                    strBuilder.Append(")")

                ' Unlike the positive case, nothing is swapped here. The range is second~~first,
                ' so the first bound must have the larger fraction. Example: -4.7 to -4.2 gives
                ' field_f 200000000~~700000000.
                Case SearchFilterConstants.KindsOfNumbers.Double_First_Negative_Second_Negative_Integer_Same_Different_Fraction
                    strBuilder.Append("(")
                    strBuilder.Append(fieldInteger & " contains " & firstNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldFraction & " contains ")
                    strBuilder.Append(fractionSecondPartString.PadRight(9, "0"c) & "~~" & fractionFirstPartString.PadRight(9, "0"c))
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldNegativeCheck & " contains 1")
                    strBuilder.Append(")")

                ' Integer kinds compare the bare field name, not field_i. Example: 3 to 10 gives
                ' (field contains 3~~10) and (field_n contains 0). Document versions leave out the
                ' sign term.
                Case SearchFilterConstants.KindsOfNumbers.Integer_First_Positive_Second_Positive
                    strBuilder.Append("(")
                    strBuilder.Append(field & " contains ")
                    strBuilder.Append(firstNumberInfo.IntegerPart.ToString & "~~" & secondNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")

                    If Not IsDocumentVersion Then
                        strBuilder.Append(" and ")
                        strBuilder.Append("(")
                        strBuilder.Append(fieldNegativeCheck & " contains 0")
                        strBuilder.Append(")")
                    End If

                Case SearchFilterConstants.KindsOfNumbers.Integer_First_Negative_Second_Negative
                    strBuilder.Append("(")
                    strBuilder.Append(field & " contains ")
                    ' Magnitudes are reversed, so the first bound must be the more negative one.
                    ' Example: -10 to -3 gives field contains 3~~10 and field_n 1.
                    strBuilder.Append(secondNumberInfo.IntegerPart.ToString & "~~" & firstNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldNegativeCheck & " contains 1")
                    strBuilder.Append(")")

                ' Example: -5 to 7 gives ((field 0~~5) and field_n 1) or ((field 0~~7) and field_n
                ' 0). It has a top-level "or" and no outer parentheses.
                Case SearchFilterConstants.KindsOfNumbers.Integer_First_Negative_Second_Positive
                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(field & " contains ")
                    ' Magnitudes from 0 up to each bound are searched on each sign side. The value
                    ' 0 appears in both groups, once with field_n 1 and once with field_n 0.
                    strBuilder.Append("0~~" & firstNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldNegativeCheck & " contains 1")
                    strBuilder.Append(")")
                    strBuilder.Append(")")
                    strBuilder.Append(" or ")
                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(field & " contains ")
                    strBuilder.Append("0~~" & secondNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")
                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldNegativeCheck & " contains 0")
                    strBuilder.Append(")")
                    strBuilder.Append(")")

                Case SearchFilterConstants.KindsOfNumbers.Integer_Equal_Both_Positive
                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(field & " contains ")
                    ' Equal bounds give a single value rather than a range. Example: "5" and "5"
                    ' give ((field contains 5) and (field_n contains 0)), and for a document
                    ' version they give ((field contains 5)).
                    strBuilder.Append(firstNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")
                    If Not IsDocumentVersion Then
                        strBuilder.Append(" and ")
                        strBuilder.Append("(")
                        strBuilder.Append(fieldNegativeCheck & " contains 0")
                        strBuilder.Append(")")
                    End If

                    strBuilder.Append(")")

                Case SearchFilterConstants.KindsOfNumbers.Integer_Equal_Both_Negative
                    strBuilder.Append("(")
                    strBuilder.Append("(")
                    strBuilder.Append(field & " contains ")
                    ' Unlike the positive equal case, the sign term is kept even for document
                    ' versions. Example: "-5" and "-5" give ((field contains 5) and (field_n
                    ' contains 1)).
                    strBuilder.Append(firstNumberInfo.IntegerPart.ToString)
                    strBuilder.Append(")")

                    strBuilder.Append(" and ")
                    strBuilder.Append("(")
                    strBuilder.Append(fieldNegativeCheck & " contains 1")
                    strBuilder.Append(")")
                    strBuilder.Append(")")
                ' NotAllowedCombination, and any kind without a case here, produce an empty
                ' string.
                Case Else
                    GetSearchStringForNumbers = String.Empty
                    GoTo Done
            End Select

            ' Every case that reaches this point has already appended its clause. The Case Else
            ' has already jumped to Done with an empty string.
            GetSearchStringForNumbers = strBuilder.ToString()

            GoTo Done

' This is the single exit. The function returns whatever was last assigned to
' GetSearchStringForNumbers.
Done:

        End Function

        ''' <returns>Nothing for Obsolete SearchFilterItems</returns>
        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As SearchFilterItem
            ' Obsolete names return Nothing before matching and are not logged. Names not in the
            ' list below are logged and also return Nothing. An element name must equal the filter
            ' class name.
            If ObsoleteSearchFilterItemNameList.Contains(currentElement.Name) Then
                Return Nothing
            End If

            ' Each case hands the element to the matching subclass's own shared FromXml, which
            ' reads that filter's settings. This method only chooses the class.
            Select Case currentElement.Name
                Case GetType(SearchFilterDateCreated).Name
                    Return SearchFilterDateCreated.FromXml(provider, currentElement)
                Case GetType(SearchFilterDateModified).Name
                    Return SearchFilterDateModified.FromXml(provider, currentElement)
                Case GetType(SearchFilterDatePublished).Name
                    Return SearchFilterDatePublished.FromXml(provider, currentElement)
                Case GetType(SearchFilterDateCheckOut).Name
                    Return SearchFilterDateCheckOut.FromXml(provider, currentElement)
                Case GetType(SearchFilterDateTaken).Name
                    Return SearchFilterDateTaken.FromXml(provider, currentElement)
                Case GetType(SearchFilterDocumentFormat).Name
                    Return SearchFilterDocumentFormat.FromXml(provider, currentElement)
                Case GetType(SearchFilterDocumentType).Name
                    Return SearchFilterDocumentType.FromXml(provider, currentElement)
                Case GetType(SearchFilterFileType).Name
                    Return SearchFilterFileType.FromXml(provider, currentElement)
                Case GetType(SearchFilterParentFileType).Name
                    Return SearchFilterParentFileType.FromXml(provider, currentElement)

                ' SearchFilterMetaForms and SearchFilterGroup are recognised here, but
                ' GetFilterItemCaption has no case for them and throws for their names.
                Case GetType(SearchFilterMetaForms).Name
                    Return SearchFilterMetaForms.FromXml(provider, currentElement)
                Case GetType(SearchFilterPart).Name
                    Return SearchFilterPart.FromXml(provider, currentElement)
                Case GetType(SearchFilterTaxonomy).Name
                    Return SearchFilterTaxonomy.FromXml(provider, currentElement)
                Case GetType(SearchFilterUserCreated).Name
                    Return SearchFilterUserCreated.FromXml(provider, currentElement)
                Case GetType(SearchFilterUserModified).Name
                    Return SearchFilterUserModified.FromXml(provider, currentElement)
                Case GetType(SearchFilterUserCheckedOut).Name
                    Return SearchFilterUserCheckedOut.FromXml(provider, currentElement)
                Case GetType(SearchFilterUserParentFileResponsible).Name
                    Return SearchFilterUserParentFileResponsible.FromXml(provider, currentElement)
                Case GetType(SearchFilterUserPublished).Name
                    Return SearchFilterUserPublished.FromXml(provider, currentElement)
                Case GetType(SearchFilterDeletedBy).Name
                    Return SearchFilterDeletedBy.FromXml(provider, currentElement)
                Case GetType(SearchFilterDeletedDate).Name
                    Return SearchFilterDeletedDate.FromXml(provider, currentElement)
                Case GetType(SearchFilterEditedBy).Name
                    Return SearchFilterEditedBy.FromXml(provider, currentElement)
                Case GetType(SearchFilterDocumentStatus).Name
                    Return SearchFilterDocumentStatus.FromXml(provider, currentElement)
                Case GetType(SearchFilterFileStatus).Name
                    Return SearchFilterFileStatus.FromXml(provider, currentElement)
                Case GetType(SearchFilterParentFileStatus).Name
                    Return SearchFilterParentFileStatus.FromXml(provider, currentElement)
                Case GetType(SearchFilterTextAccount).Name
                    Return SearchFilterTextAccount.FromXml(provider, currentElement)
                Case GetType(SearchFilterTextPhone).Name
                    Return SearchFilterTextPhone.FromXml(provider, currentElement)
                Case GetType(SearchFilterTextEmail).Name
                    Return SearchFilterTextEmail.FromXml(provider, currentElement)
                Case GetType(SearchFilterTextFreeText).Name
                    Return SearchFilterTextFreeText.FromXml(provider, currentElement)
                Case GetType(SearchFilterTextTitle).Name
                    Return SearchFilterTextTitle.FromXml(provider, currentElement)
                Case GetType(SearchFilterTextDescription).Name
                    Return SearchFilterTextDescription.FromXml(provider, currentElement)

                Case GetType(SearchFilterGroup).Name
                    Return SearchFilterGroup.FromXml(provider, currentElement)
                Case GetType(SearchFilterUsedTemplate).Name
                    Return SearchFilterUsedTemplate.FromXml(provider, currentElement)
                Case GetType(SearchFilterDisabledContact).Name
                    Return SearchFilterDisabledContact.FromXml(provider, currentElement)
                Case GetType(SearchFilterOUOptions).Name
                    Return SearchFilterOUOptions.FromXml(provider, currentElement)
                Case GetType(SearchFilterSearchOUContent).Name
                    Return SearchFilterSearchOUContent.FromXml(provider, currentElement)
                Case GetType(SearchFilterSearchLocation).Name
                    Return SearchFilterSearchLocation.FromXml(provider, currentElement)

                Case GetType(SearchFilterAddressbookLocation).Name
                    Return SearchFilterAddressbookLocation.FromXml(provider, currentElement)
                Case GetType(SearchFilterAddressbookContent).Name
                    Return SearchFilterAddressbookContent.FromXml(provider, currentElement)
                Case GetType(SearchFilterAddressbookFreeText).Name
                    Return SearchFilterAddressbookFreeText.FromXml(provider, currentElement)
                Case GetType(SearchFilterAddressbookName).Name
                    Return SearchFilterAddressbookName.FromXml(provider, currentElement)
                Case GetType(SearchFilterAddressbookOptions).Name
                    Return SearchFilterAddressbookOptions.FromXml(provider, currentElement)
                Case GetType(SearchFilterAddressbookStreet).Name
                    Return SearchFilterAddressbookStreet.FromXml(provider, currentElement)
                Case GetType(SearchFilterAddressbookRegion).Name
                    Return SearchFilterAddressbookRegion.FromXml(provider, currentElement)
                Case GetType(SearchFilterAddressbookZipCode).Name
                    Return SearchFilterAddressbookZipCode.FromXml(provider, currentElement)
                Case GetType(SearchFilterAddressbookCity).Name
                    Return SearchFilterAddressbookCity.FromXml(provider, currentElement)
                Case GetType(SearchFilterAddressbookCountry).Name
                    Return SearchFilterAddressbookCountry.FromXml(provider, currentElement)

                Case GetType(SearchFilterEmailDirection).Name
                    Return SearchFilterEmailDirection.FromXml(provider, currentElement)
                Case GetType(SearchFilterAutomaticDiscardingCode).Name
                    Return SearchFilterAutomaticDiscardingCode.FromXml(provider, currentElement)
                Case GetType(SearchFilterFinishDate).Name
                    Return SearchFilterFinishDate.FromXml(provider, currentElement)
                Case GetType(SearchFilterJournalDate).Name
                    Return SearchFilterJournalDate.FromXml(provider, currentElement)
                Case GetType(SearchFilterArchivingAction).Name
                    Return SearchFilterArchivingAction.FromXml(provider, currentElement)
                Case GetType(SearchFilterHasAttachment).Name
                    Return SearchFilterHasAttachment.FromXml(provider, currentElement)
                Case GetType(SearchFilterDocumentVersion).Name
                    Return SearchFilterDocumentVersion.FromXml(provider, currentElement)
                Case GetType(SearchFilterAddressbookPosition).Name
                    Return SearchFilterAddressbookPosition.FromXml(provider, currentElement)
                Case GetType(SearchFilterSubject).Name
                    Return SearchFilterSubject.FromXml(provider, currentElement)
                Case GetType(SearchFilterAccount).Name
                    Return SearchFilterAccount.FromXml(provider, currentElement)
                Case GetType(SearchFilterIdentity).Name
                    Return SearchFilterIdentity.FromXml(provider, currentElement)
                Case GetType(SearchFilterDocumentNumber).Name
                    Return SearchFilterDocumentNumber.FromXml(provider, currentElement)
                Case GetType(SearchFilterFileNumber).Name
                    Return SearchFilterFileNumber.FromXml(provider, currentElement)
                Case GetType(SearchFilterMap).Name
                    Return SearchFilterMap.FromXml(provider, currentElement)
                Case GetType(SearchFilterDocumentDirection).Name
                    Return SearchFilterDocumentDirection.FromXml(provider, currentElement)
                Case GetType(SearchFilterAddressBookCPR).Name
                    Return SearchFilterAddressBookCPR.FromXml(provider, currentElement)
                Case GetType(SearchFilterHasWebPage).Name
                    Return SearchFilterHasWebPage.FromXml(provider, currentElement)
                Case Else
                    ' The message carries the element name and the current stack trace, so the log
                    ' shows which saved name was unknown and where it was read. Logging does not
                    ' stop the load, and Nothing is returned below.
                    Dim exceptionMessage As String = String.Format("102171 - Debug: SearchFilterItem.FromXml is Nothing. Name: {0}", currentElement.Name) + vbCrLf + Environment.StackTrace
                    Model.Log.LogException.LogFromServer(provider, exceptionMessage, False)
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Collects every element called name anywhere below currentElement, since
        ''' GetElementsByTagName searches all descendants. Each child is cast to XmlElement, so a
        ''' comment or text child throws. Obsolete names are skipped silently. Unknown names,
        ''' Nothing results and keys already in the dictionary are logged and skipped. The
        ''' showFilter attribute gives each value.
        ''' </summary>
        Public Shared Function FromXmlToDictionary(provider As Provider, currentElement As System.Xml.XmlElement, name As String) As GartaNiaDictionary(Of SearchFilterItem, Boolean)
            Dim resultDictionary As New GartaNiaDictionary(Of SearchFilterItem, Boolean)
            ' Every descendant element with the given tag counts. Container elements nested inside
            ' one another are each processed, and their children are read again.
            For Each searchFilterElement As System.Xml.XmlElement In currentElement.GetElementsByTagName(name)
                For Each itemElement As System.Xml.XmlElement In searchFilterElement.ChildNodes
                    ' Obsolete names are filtered here as well as in FromXml. FromXml would return
                    ' Nothing for them, and the Else branch below would then log each one.
                    ' Checking first keeps them out of the log.
                    If Not ObsoleteSearchFilterItemNameList.Contains(itemElement.Name) Then

                        Dim filterItem As SearchFilterItem = SearchFilterItem.FromXml(provider, itemElement)
                        ' Handling to avoid crash with changed impossible search location selection
                        If Not filterItem Is Nothing AndAlso Not resultDictionary.ContainsKey(filterItem) Then
                            ' The dictionary value is the showFilter flag that FromDictionaryToXml
                            ' writes on each item element.
                            Dim show As Boolean = SerializableObject.GetBoolean(itemElement, "showFilter")
                            resultDictionary.Add(filterItem, show)
                        Else
                            ' The same message is logged whether FromXml returned Nothing or the
                            ' key was already present. A duplicate therefore appears in the log as
                            ' if it had failed to load.
                            Dim exceptionMessage As String = String.Format("102171 - Debug: SearchFilterItem.FromXml is Nothing. itemElement.Name: {0}", itemElement.Name) + vbCrLf + Environment.StackTrace
                            Model.Log.LogException.LogFromServer(provider, exceptionMessage, False)

                        End If
                    End If
                Next
            Next

            ' An empty result is returned as Nothing, not as an empty dictionary.
            If resultDictionary.Count = 0 Then
                Return Nothing
            End If

            Return resultDictionary


        End Function

        ''' <summary>
        ''' The container element is always created and appended, even for an empty dictionary. The
        ''' "showFilter" attribute name must match the one read by FromXmlToDictionary for a round
        ''' trip.
        ''' </summary>
        Public Shared Function FromDictionaryToXml(parentElement As System.Xml.XmlElement, itemDictionary As GartaNiaDictionary(Of SearchFilterItem, Boolean), name As String) As System.Xml.XmlElement
            ' The container is created through parentElement's OwnerDocument, so the parent has to
            ' belong to a document.
            Dim currentElement As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(name)
            parentElement.AppendChild(currentElement)

            For Each item As SearchFilterItem In itemDictionary.Keys
                ' Each item writes its own element under the container, and the element it returns
                ' receives the showFilter flag. FromXml finds the subclass by element name, so
                ' that name has to equal the item's class name for the set to load back.
                Dim itemElement As System.Xml.XmlElement = item.ToXml(currentElement)
                item.SetAttribute(itemElement, "showFilter", itemDictionary(item))
            Next

            Return currentElement

        End Function

        ''' <summary>
        ''' This returns a parenthesised or-chain that matches any listed user on the field named by
        ''' searchConstant. An entry whose UserId is -3 is written with provider.CurrentUser's id,
        ''' through ConvertUserToFilter.
        ''' </summary>
        Public Shared Function ConvertUserListToFilter(provider As Provider, searchConstant As String, userList As GartaNiaObjectList(Of Users.User)) As String
            Dim sbFilter As String = String.Empty

            If Not userList Is Nothing Then
                ' A list that is Nothing or empty yields an empty string, so the caller adds no
                ' term.
                If userList.Count = 0 Then
                    Return String.Empty
                Else
                    For Each listUser As User In userList
                        ' ConvertUserToFilter returns an empty string for a Nothing entry, so such
                        ' entries add nothing. A list that holds only Nothing entries gives "()".
                        sbFilter = sbFilter & ConvertUserToFilter(provider, searchConstant, listUser)
                    Next
                    ' Trim takes a set of characters, not a substring. It strips any ' ', 'o' and
                    ' 'r' from both ends. This is safe only because each part starts with "(" and
                    ' ends with ")" before " or ". Example: users 7 and 12 give "((c contains
                    ' (7~~7)) or (c contains (12~~12)))".
                    sbFilter = sbFilter.Trim(" or ".ToCharArray)

                    ' The parentheses let the or-chain be joined to other terms as a single term.
                    sbFilter = "(" & sbFilter & ")"
                End If

            End If
            Return sbFilter
        End Function

        ''' <summary>
        ''' This follows the same construction as ConvertUserListToFilter, using ContactId values,
        ''' and no id is substituted. Example: contacts 3 and 9 with constant c give "((c contains
        ''' (3~~3)) or (c contains (9~~9)))".
        ''' </summary>
        Public Shared Function ConvertContactListToFilter(provider As Provider, searchConstant As String, contactList As GartaNiaObjectList(Of Contact)) As String

            Dim sbFilter As String = String.Empty

            If Not contactList Is Nothing Then
                If contactList.Count = 0 Then
                    Return String.Empty
                Else
                    For Each listContact As Contact In contactList
                        sbFilter = sbFilter & ConvertContactToFilter(provider, searchConstant, listContact)
                    Next
                    sbFilter = sbFilter.Trim(" or ".ToCharArray)
                    sbFilter = "(" & sbFilter & ")"
                End If

            End If
            Return sbFilter

        End Function

        ''' <summary>
        ''' An empty list returns Nothing. A list that is Nothing still returns one item, with an
        ''' empty value. Names are joined with "; ", and the last one keeps the separator.
        ''' </summary>
        Public Shared Function ConvertUserListToUserFriendlyFilter(provider As Provider, searchConstant As String, userList As GartaNiaObjectList(Of Users.User)) As List(Of FilterItem)
            Dim labelValueString As String = String.Empty
            If Not userList Is Nothing Then
                If userList.Count = 0 Then
                    Return Nothing
                Else
                    For Each listUser As User In userList
                        labelValueString &= listUser.UserName & "; "
                    Next

                End If
            End If

            Dim labelSearchConstant As String
            ' The caption depends only on searchConstant. The user list affects just the value
            ' text.
            Select Case searchConstant
                Case "fielddata_publishedby" : labelSearchConstant = Label.GetLabel("@general_publishedby")
                Case "fielddata_createdby" : labelSearchConstant = Label.GetLabel("@general_createdby")
                Case "fielddata_deletedby" : labelSearchConstant = Label.GetLabel("@General_DeletedBy")
                Case "fielddata_deleteddate" : labelSearchConstant = Label.GetLabel("@General_DeletedDate")
                Case "fielddata_lasteditedby" : labelSearchConstant = Label.GetLabel("@general_lasteditedby")
                Case "fielddata_checkedoutto" : labelSearchConstant = Label.GetLabel("@document_checkedoutby")
                Case "fielddata_editedby" : labelSearchConstant = Label.GetLabel("@general_editedby")
                Case "fielddata_parentfileresponsible" : labelSearchConstant = Label.GetLabel("@general_parentfileresponsible")
                Case "fielddata_invoicebookkeeper" : labelSearchConstant = Label.GetLabel("@general_bookkeeper")
                Case "fielddata_invoice1stapprover" : labelSearchConstant = Label.GetLabel("@general_firstapprover")
                Case "fielddata_invoice2ndapprover" : labelSearchConstant = Label.GetLabel("@general_secondapprover")
                Case "fielddata_invoice3rdapprover" : labelSearchConstant = Label.GetLabel("@general_thirdapprover")
                Case "fielddata_invoice4thapprover" : labelSearchConstant = Label.GetLabel("@invoices_fourthapprover")
                Case "fielddata_invoice5thapprover" : labelSearchConstant = Label.GetLabel("@invoices_fifthapprover")

                ' An unmapped constant is shown as its raw name with a marker text, not as a
                ' label.
                Case Else : labelSearchConstant = searchConstant & " - not implemented!"

            End Select

            ' This returns the one-item list built by FilterItem.CreateArrayFromItem. With a
            ' Nothing list the value text is empty, but the caption is still returned.
            Return FilterItem.CreateArrayFromItem(labelSearchConstant, labelValueString, String.Empty)

        End Function

        ''' <summary>
        ''' This mirrors ConvertUserListToUserFriendlyFilter, using each contact's DisplayName for
        ''' the value text. It gives the same Nothing result for an empty list and the same empty
        ''' value for a Nothing list.
        ''' </summary>
        Public Shared Function ConvertContactListToUserFriendlyFilter(provider As Provider, searchConstant As String, contactList As GartaNiaObjectList(Of Contact)) As List(Of FilterItem)
            Dim labelValueString As String = String.Empty
            If Not contactList Is Nothing Then
                If contactList.Count = 0 Then
                    Return Nothing
                Else
                    For Each listContact As Contact In contactList
                        labelValueString &= listContact.DisplayName & "; "
                    Next
                End If
            End If

            ' Only the invoice vendor constant has a label. Any other constant leaves the caption
            ' Nothing.
            Dim labelSearchConstant As String = Nothing
            Select Case searchConstant
                Case "fielddata_invoicevendor" : labelSearchConstant = Label.GetLabel("@General_InvoiceVendor")

            End Select

            Return FilterItem.CreateArrayFromItem(labelSearchConstant, labelValueString, String.Empty)

        End Function

        ''' <summary>
        ''' This follows the same construction as the user and contact list builders, using the
        ''' GroupId values produced by ConvertGroupToFilter.
        ''' </summary>
        Public Shared Function ConvertGroupListToFilter(provider As Provider, searchConstant As String, groupList As GartaNiaObjectList(Of Users.Group)) As String
            Dim sbFilter As String = String.Empty

            If Not groupList Is Nothing Then
                If groupList.Count = 0 Then
                    Return String.Empty
                Else
                    For Each listGroup As Users.Group In groupList
                        sbFilter = sbFilter & ConvertGroupToFilter(provider, searchConstant, listGroup)
                    Next
                    sbFilter = sbFilter.Trim(" or ".ToCharArray)
                    sbFilter = "(" & sbFilter & ")"
                End If

            End If
            Return sbFilter

        End Function

        ''' <summary>
        ''' Group names are joined with "; " in the same way as user names. An empty list and a
        ''' Nothing list give the same results as in the user version.
        ''' </summary>
        Public Shared Function ConvertGroupListToUserFriendlyFilter(provider As Provider, searchConstant As String, groupList As GartaNiaObjectList(Of Users.Group)) As List(Of FilterItem)
            Dim labelValueString As String = String.Empty
            If Not groupList Is Nothing Then
                If groupList.Count = 0 Then
                    Return Nothing
                Else
                    For Each listGroup As Users.Group In groupList
                        labelValueString &= listGroup.Name & "; "
                    Next
                End If
            End If

            ' The caption is the literal "Groups", not a label lookup.
            Return FilterItem.CreateArrayFromItem("Groups", labelValueString, String.Empty)

        End Function

        ''' <summary>
        ''' This returns one clause for a single user followed by " or ", or an empty string for
        ''' Nothing. The list builders can then concatenate the results directly and trim the last
        ''' separator.
        ''' </summary>
        Public Shared Function ConvertUserToFilter(provider As Provider, searchConstant As String, user As Users.User) As String
            Dim filter As String = String.Empty
            Dim singleUserFilterEqual As String = String.Empty

            If Not user Is Nothing Then
                ' Reassigning the ByVal parameter does not change the entry in the caller's list.
                If user.UserId = -3 Then
                    ' The id -3 is not written into the clause. The id of provider.CurrentUser at
                    ' the time of the call is written instead.
                    user = provider.CurrentUser
                End If

                ' A single id is written as a one-value range, id~~id. The trailing " or " is
                ' removed by the list builders.
                singleUserFilterEqual = "(" & searchConstant & " contains (" & user.UserId & "~~" & user.UserId & "))"
                ' Example: a user with id 7 and constant c gives "(c contains (7~~7)) or ".
                filter = filter & singleUserFilterEqual & " or "
            End If
            Return filter
        End Function

        Public Shared Function ConvertContactToFilter(provider As Provider, searchConstant As String, contact As Contact) As String
            Dim filter As String = String.Empty
            Dim singleFilterEqual As String = String.Empty

            If Not contact Is Nothing Then
                ' Contacts use the same id~~id form with ContactId, and no id is replaced.
                singleFilterEqual = "(" & searchConstant & " contains (" & contact.ContactId & "~~" & contact.ContactId & "))"
                filter = filter & singleFilterEqual & " or "
            End If
            Return filter
        End Function

        Public Shared Function ConvertGroupToFilter(provider As Provider, searchConstant As String, group As Users.Group) As String
            Dim filter As String = String.Empty
            Dim singleGroupFilterEqual As String = String.Empty

            If Not group Is Nothing Then
                ' Groups use the same id~~id form with GroupId, followed by the same trailing " or
                ' ".
                singleGroupFilterEqual = "(" & searchConstant & " contains (" & group.GroupId & "~~" & group.GroupId & "))"
                filter = filter & singleGroupFilterEqual & " or "
            End If
            Return filter
        End Function


#End Region

        ''' <summary>
        ''' New
        ''' </summary>
        Friend Sub New(provider As Provider)
            ' Friend means that subclasses outside this assembly cannot call this constructor. A
            ' subclass passes its provider up to GartaNiaObject through it.
            MyBase.New(provider)
        End Sub

    End Class


End Namespace
