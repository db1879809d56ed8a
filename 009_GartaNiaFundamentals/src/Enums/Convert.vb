' Static helpers that translate between the application's enums: node types to table ids and back,
' form, create and agenda types to node or action types, service configurations to exception
' categories, and country names and languages to cultures. It also offers reflection helpers that
' work on any enum type. The only shared state is a lazily filled cache of enum values, used by
' IsExistsEnumValue. The node-type and table-id mappings are not inverses: shortcut and link node
' types collapse onto one table id, and the reverse mapping returns the base node type. Misses are
' reported through an isDefined flag, a -1 sentinel or a fallback value.
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Configuration


Namespace Enums
''' <summary>
''' Holds only Shared members and no instance data. Callers use it as Convert.X, which can clash
''' with System.Convert, so the namespace-qualified name may be needed.
''' </summary>
Public Class Convert

  ''' <summary>
  ''' Cache keyed by enum System.Type. Each value is an inner Hashtable whose keys are that enum's
  ''' values boxed as Long. It is filled on first use per type and is never cleared, so it lives as
  ''' long as the process.
  ''' </summary>
  Private Shared _EnumHashtable As Hashtable = New Hashtable


  ''' <summary>
  ''' Checks whether NodeType can be translated to TableId
  ''' </summary>
  ''' <returns>True when NodeType can be translated to TableId</returns>
  Public Shared Function CanConvertNodeTypeToTableId(ByVal nodeType As GartaNia.Fundamentals.Enums.NodeType) As Boolean
    ' This whitelist is kept by hand and is separate from NodeTypeToTableId. For example, OU, File
    ' and FileFolder have a table there but return False here, while None returns True and maps to
    ' Admin.
    Select Case nodeType
      Case NodeType.None, _
            NodeType.Document, _
            NodeType.ProjectSubFolder, _
            NodeType.CaseTitle, _
            NodeType.DocumentLink, _
            NodeType.Project, _
            NodeType.Template, _
            NodeType.SubEntityLink, _
            NodeType.Register, _
            NodeType.Criteria, _
            NodeType.ProjectShortcut, _
            NodeType.CaseTitleShortcut, _
            NodeType.ProjectLink, _
            NodeType.Classification, _
            NodeType.Department, _
            NodeType.DepartmentLink, _
            NodeType.SubEntity, _
            NodeType.PaymentGroup, _
            NodeType.Language, _
            NodeType.RegisterShortcut, _
            NodeType.CriteriaShortcut, _
            NodeType.LanguageLink, _
            NodeType.CaseTitleLink, _
            NodeType.Address, _
            NodeType.CriteriaLink, _
            NodeType.CriteriaComment, _
            NodeType.StatusLink, _
            NodeType.CriteriaEnum, _
            NodeType.AddressLink, _
            NodeType.PaymentGroupLink, _
            NodeType.CriteriaUserLink, _
            NodeType.WorkFlowTemplate, _
            NodeType.WorkFlowState, _
            NodeType.WorkFlow, _
            NodeType.WorkFlowTemplateState, _
            NodeType.CaseTitleObjectLink, _
            NodeType.HistoryLetterLink

        Return True
    End Select

    Return False
  End Function

  ''' <summary>
  ''' Maps a node type to the table its data lives in. Several node types share a table: Document
  ''' and ShortCutDocument both give Document, and ProjectLink, ProjectShortcut and Project all give
  ''' Project. Callers may omit isDefined; when it is passed, it reports whether a mapping was
  ''' found.
  ''' </summary>
  Public Shared Function NodeTypeToTableId(ByVal nodeType As GartaNia.Fundamentals.Enums.NodeType, Optional ByRef isDefined As Boolean = True) As GartaNia.Fundamentals.Enums.TableId
    ' Set to True first, so a value the caller passes in is always overwritten and only the Case
    ' Else branch can clear it.
    isDefined = True

    Select Case nodeType
      Case NodeType.CaseTitle
        Return GartaNia.Fundamentals.Enums.TableId.CaseTitle
      Case NodeType.Document, NodeType.ShortCutDocument
        Return GartaNia.Fundamentals.Enums.TableId.Document
      Case NodeType.OU
        Return GartaNia.Fundamentals.Enums.TableId.OU
      Case NodeType.OUFolder
        Return GartaNia.Fundamentals.Enums.TableId.OUFolder
      Case NodeType.File, NodeType.ShortCutFile
        Return GartaNia.Fundamentals.Enums.TableId.File
      Case NodeType.FileFolder
        Return GartaNia.Fundamentals.Enums.TableId.FileFolder
      Case NodeType.Project
        Return GartaNia.Fundamentals.Enums.TableId.Project
      Case NodeType.Criteria
        Return GartaNia.Fundamentals.Enums.TableId.Criteria
      Case NodeType.Register
        ' Register node types are stored in the table called ID. TableIdToNodeType and
        ' FormTypeToNodeType use the same Register/ID pairing.
        Return GartaNia.Fundamentals.Enums.TableId.ID
      Case NodeType.CriteriaShortcut
        Return GartaNia.Fundamentals.Enums.TableId.Criteria
      Case NodeType.RegisterShortcut
        Return GartaNia.Fundamentals.Enums.TableId.ID
      Case NodeType.DocumentLink
        Return GartaNia.Fundamentals.Enums.TableId.DocumentLink
      Case NodeType.CaseTitleShortcut
        Return GartaNia.Fundamentals.Enums.TableId.CaseTitle
      Case NodeType.ProjectShortcut
        Return GartaNia.Fundamentals.Enums.TableId.Project
      Case NodeType.SubEntity
        Return GartaNia.Fundamentals.Enums.TableId.SubEntity
      Case NodeType.Classification
        Return GartaNia.Fundamentals.Enums.TableId.Classification
      Case NodeType.ProjectSubFolder
        Return GartaNia.Fundamentals.Enums.TableId.ProjectSubFolder
      Case NodeType.DepartmentLink
        Return GartaNia.Fundamentals.Enums.TableId.DepartmentLink
      Case NodeType.ProjectLink
        Return GartaNia.Fundamentals.Enums.TableId.Project
      Case NodeType.SubEntityLink, NodeType.SubEntityShortcut
        Return GartaNia.Fundamentals.Enums.TableId.SubEntityLink
      Case NodeType.Language
        Return GartaNia.Fundamentals.Enums.TableId.Language
      Case NodeType.LanguageLink
        Return GartaNia.Fundamentals.Enums.TableId.LanguageLink
      Case NodeType.CaseTitleLink
        Return GartaNia.Fundamentals.Enums.TableId.CaseTitleLink
      Case NodeType.Address
        Return GartaNia.Fundamentals.Enums.TableId.Address
      Case NodeType.AddressLink
        Return GartaNia.Fundamentals.Enums.TableId.AddressLink
      Case NodeType.ImportFolderLink
        Return GartaNia.Fundamentals.Enums.TableId.ImportFolderLink
      Case NodeType.ImportObjectLink
        Return GartaNia.Fundamentals.Enums.TableId.ImportObjectLink
      ' None maps to Admin rather than to TableId.None. Admin has no case in TableIdToNodeType, so
      ' converting NodeType.None there and back gives None with isDefined False.
      Case NodeType.None
        Return GartaNia.Fundamentals.Enums.TableId.Admin
      Case NodeType.Department
        Return GartaNia.Fundamentals.Enums.TableId.Department
      Case NodeType.CriteriaLink
        Return GartaNia.Fundamentals.Enums.TableId.CriteriaLink
      Case NodeType.CriteriaComment
        Return GartaNia.Fundamentals.Enums.TableId.CriteriaComment
      Case NodeType.CriteriaEnum
        Return GartaNia.Fundamentals.Enums.TableId.CriteriaEnum
      Case NodeType.PaymentGroup
        Return GartaNia.Fundamentals.Enums.TableId.PaymentGroup
      Case NodeType.Template
        Return GartaNia.Fundamentals.Enums.TableId.Template
      Case NodeType.StatusLink
        Return GartaNia.Fundamentals.Enums.TableId.StatusLink
      Case NodeType.PaymentGroupLink
        Return GartaNia.Fundamentals.Enums.TableId.PaymentGroupLink
      Case NodeType.CriteriaUserLink
        Return GartaNia.Fundamentals.Enums.TableId.CriteriaUserLink
      Case NodeType.CriteriaOrganizationUnitLink
        Return GartaNia.Fundamentals.Enums.TableId.CriteriaOrganizationUnitLink
      Case NodeType.CriteriaFieldValueLink
        Return GartaNia.Fundamentals.Enums.TableId.CriteriaFieldValueLink
      Case NodeType.WorkFlow
        Return GartaNia.Fundamentals.Enums.TableId.WorkFlow
      Case NodeType.WorkFlowTemplate
        Return GartaNia.Fundamentals.Enums.TableId.WorkFlowTemplate
      Case NodeType.WorkFlowState
        Return GartaNia.Fundamentals.Enums.TableId.WorkFlowState
      Case NodeType.WorkFlowTemplateState
        Return GartaNia.Fundamentals.Enums.TableId.WorkFlowTemplateState
      Case NodeType.WorkFlowAction
        Return GartaNia.Fundamentals.Enums.TableId.WorkFlowAction
      Case NodeType.WorkFlowTemplateAction
        Return GartaNia.Fundamentals.Enums.TableId.WorkFlowTemplateAction
      Case NodeType.CaseTitleObjectLink
        Return GartaNia.Fundamentals.Enums.TableId.CaseTitleObjectLink
      Case NodeType.CaseFolder
        Return GartaNia.Fundamentals.Enums.TableId.CaseFolder
      Case NodeType.Area
        Return GartaNia.Fundamentals.Enums.TableId.Area
      Case NodeType.AreaLink
        Return GartaNia.Fundamentals.Enums.TableId.AreaLink
      Case NodeType.ClassificationLink
        Return TableId.ClassificationLink
      Case NodeType.ClassificationFolder
        Return TableId.ClassificationFolder
      Case NodeType.HistoryLetterLink
        Return TableId.HistoryLetterLink
      Case NodeType.SignSession
        Return TableId.SignSession
      Case NodeType.ClassificationLog
        Return TableId.ClassificationLog
      Case NodeType.DocumentLinkShortcut
        Return TableId.DocumentLink
      Case NodeType.VolumeLink
        Return TableId.VolumeLink
      Case NodeType.ProjectSubFolderLink
        Return TableId.ProjectSubFolderLink
      Case NodeType.CriteriaEnumLink
        Return TableId.CriteriaEnumLink
      Case NodeType.MainLink
        Return TableId.MainLink
      Case NodeType.TemplateLink
        Return TableId.TemplateLink
      Case NodeType.ImportFileLink
        Return TableId.ImportFileLink
      Case NodeType.FullTextLink
        Return TableId.FullTextLink
      Case NodeType.Archive
        Return TableId.Archive
      Case NodeType.FullText
        Return TableId.FullText
      Case NodeType.Lock
        Return TableId.Lock
      Case NodeType.DepartmentShortcut
        Return TableId.Department
      Case NodeType.AgendaObjectCombinedField
        Return TableId.AgendaObjectCombinedField
      Case NodeType.AgendaClassification
        Return TableId.AgendaClassification
      Case NodeType.Main
        Return TableId.Main
      Case NodeType.EntryLog
        Return TableId.EntryLog
      ' Unmapped node types, such as the agenda node types, return TableId.None with isDefined
      ' False. Callers can tell a miss apart from a real mapping only by checking the flag.
      Case Else
        isDefined = False
        Return GartaNia.Fundamentals.Enums.TableId.None

    End Select

  End Function

  ''' <summary>
  ''' Reverse of NodeTypeToTableId, covering fewer types and always returning the base node type.
  ''' For example, RegisterShortcut goes to ID, and ID comes back as Register, not RegisterShortcut.
  ''' OU, File and Admin have no case here, while ProcessingState appears only in this direction.
  ''' </summary>
  Public Shared Function TableIdToNodeType(ByVal TableId As GartaNia.Fundamentals.Enums.TableId, Optional ByRef isDefined As Boolean = True) As GartaNia.Fundamentals.Enums.NodeType
    isDefined = True

    Select Case TableId

      Case GartaNia.Fundamentals.Enums.TableId.CaseTitle
        Return NodeType.CaseTitle
      Case GartaNia.Fundamentals.Enums.TableId.Document
        Return NodeType.Document
      Case GartaNia.Fundamentals.Enums.TableId.Project
        Return NodeType.Project
      Case GartaNia.Fundamentals.Enums.TableId.Criteria
        Return NodeType.Criteria
      Case GartaNia.Fundamentals.Enums.TableId.ID
        Return NodeType.Register
      Case GartaNia.Fundamentals.Enums.TableId.Area
        Return NodeType.Area
      Case GartaNia.Fundamentals.Enums.TableId.AreaLink
        Return NodeType.AreaLink
      Case GartaNia.Fundamentals.Enums.TableId.DocumentLink
        Return NodeType.DocumentLink
      Case GartaNia.Fundamentals.Enums.TableId.SubEntity
        Return NodeType.SubEntity
      Case GartaNia.Fundamentals.Enums.TableId.Classification
        Return NodeType.Classification
      Case GartaNia.Fundamentals.Enums.TableId.ProjectSubFolder
        Return NodeType.ProjectSubFolder
      Case GartaNia.Fundamentals.Enums.TableId.DepartmentLink
        Return NodeType.DepartmentLink
      Case GartaNia.Fundamentals.Enums.TableId.SubEntityLink
        Return NodeType.SubEntityLink
      Case GartaNia.Fundamentals.Enums.TableId.Language
        Return NodeType.Language
      Case GartaNia.Fundamentals.Enums.TableId.LanguageLink
        Return NodeType.LanguageLink
      Case GartaNia.Fundamentals.Enums.TableId.CaseTitleLink
        Return NodeType.CaseTitleLink
      Case GartaNia.Fundamentals.Enums.TableId.Address
        Return NodeType.Address
      Case GartaNia.Fundamentals.Enums.TableId.AddressLink
        Return NodeType.AddressLink
      Case GartaNia.Fundamentals.Enums.TableId.Department
        Return NodeType.Department
      Case GartaNia.Fundamentals.Enums.TableId.CriteriaLink
        Return NodeType.CriteriaLink
      Case GartaNia.Fundamentals.Enums.TableId.CriteriaComment
        Return NodeType.CriteriaComment
      Case GartaNia.Fundamentals.Enums.TableId.CriteriaEnum
        Return NodeType.CriteriaEnum
      Case GartaNia.Fundamentals.Enums.TableId.PaymentGroup
        Return GartaNia.Fundamentals.Enums.NodeType.PaymentGroup
      Case GartaNia.Fundamentals.Enums.TableId.Template
        Return NodeType.Template
      Case GartaNia.Fundamentals.Enums.TableId.StatusLink
        Return NodeType.StatusLink
      Case GartaNia.Fundamentals.Enums.TableId.PaymentGroupLink
        Return NodeType.PaymentGroupLink
      Case GartaNia.Fundamentals.Enums.TableId.CriteriaUserLink
        Return NodeType.CriteriaUserLink
      Case GartaNia.Fundamentals.Enums.TableId.CriteriaOrganizationUnitLink
        Return NodeType.CriteriaOrganizationUnitLink
      Case GartaNia.Fundamentals.Enums.TableId.CriteriaFieldValueLink
        Return NodeType.CriteriaFieldValueLink
      Case GartaNia.Fundamentals.Enums.TableId.WorkFlow
        Return NodeType.WorkFlow
      Case GartaNia.Fundamentals.Enums.TableId.WorkFlowTemplate
        Return NodeType.WorkFlowTemplate
      Case GartaNia.Fundamentals.Enums.TableId.WorkFlowState
        Return NodeType.WorkFlowState
      Case GartaNia.Fundamentals.Enums.TableId.WorkFlowTemplateState
        Return NodeType.WorkFlowTemplateState
      Case GartaNia.Fundamentals.Enums.TableId.WorkFlowAction
        Return NodeType.WorkFlowAction
      Case GartaNia.Fundamentals.Enums.TableId.WorkFlowTemplateAction
        Return NodeType.WorkFlowTemplateAction
      Case GartaNia.Fundamentals.Enums.TableId.CaseTitleObjectLink
        Return NodeType.CaseTitleObjectLink
      Case GartaNia.Fundamentals.Enums.TableId.ClassificationLink
        Return NodeType.ClassificationLink
      Case GartaNia.Fundamentals.Enums.TableId.ClassificationFolder
        Return NodeType.ClassificationFolder
      Case GartaNia.Fundamentals.Enums.TableId.HistoryLetterLink
        Return NodeType.HistoryLetterLink
      Case GartaNia.Fundamentals.Enums.TableId.SignSession
        Return NodeType.SignSession
      Case GartaNia.Fundamentals.Enums.TableId.ClassificationLog
        Return NodeType.ClassificationLog
      Case GartaNia.Fundamentals.Enums.TableId.VolumeLink
        Return NodeType.VolumeLink
      Case GartaNia.Fundamentals.Enums.TableId.ProcessingState
        Return NodeType.ProcessingState
      Case GartaNia.Fundamentals.Enums.TableId.Main
        Return NodeType.Main
      ' Any table without a case gives NodeType.None and clears isDefined. This is the only way to
      ' tell a miss from a real result.
      Case Else
        isDefined = False
        Return NodeType.None
    End Select
  End Function

  ''' <summary>
  ''' Whitelist of node types for which a log view is offered. Shortcut forms of Project and
  ''' CaseTitle are listed explicitly because there is no equality grouping here.
  ''' </summary>
  Public Shared Function IsNodeTypeSupportLogView(ByVal nodeType As NodeType) As Boolean
    Select Case nodeType
      Case NodeType.Document, NodeType.ProjectSubFolder, NodeType.CaseTitle, NodeType.DocumentLink, NodeType.Project _
      , NodeType.ProjectShortcut, NodeType.CaseTitleShortcut, NodeType.UserRole, NodeType.DepartmentLink, NodeType.SubEntity _
      , NodeType.AgendaClassification, NodeType.AgendaObjectCombinedField
        Return True
    End Select
    Return False
  End Function

  ''' <summary>
  ''' Maps the week-numbering setting values onto .NET CalendarWeekRule.
  ''' </summary>
  Public Shared Function SettingDropDownItemNewToCalendarWeekRule(ByVal settingDropDownItemNew As GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew) As System.Globalization.CalendarWeekRule
    Select Case settingDropDownItemNew
      Case Fundamentals.Model.Setting.SettingDropDownItemNew.WeekNumberingRule_FirstDay
        Return Globalization.CalendarWeekRule.FirstDay
      Case Fundamentals.Model.Setting.SettingDropDownItemNew.WeekNumberingRule_FirstFourDayWeek
        Return Globalization.CalendarWeekRule.FirstFourDayWeek
      Case Fundamentals.Model.Setting.SettingDropDownItemNew.WeekNumberingRule_FirstFullWeek
        Return Globalization.CalendarWeekRule.FirstFullWeek
      ' Any other setting value falls out of the Select without a Return. The function then
      ' returns the default CalendarWeekRule, which is FirstDay (value 0).
      Case Else
    End Select
  End Function

  ''' <summary>
  ''' Picks a UI language from a directory country name and falls back to the stored language
  ''' setting when the name is unknown. isDefinedBySetting is ByRef and is only ever set to True,
  ''' never cleared. A caller should reset it before the call if it wants to see whether the setting
  ''' or fallback path decided the result.
  ''' </summary>
  Public Shared Function ADCountryToLanguage(ByVal Country As String, ByVal provider As Model.Provider, ByRef isDefinedBySetting As Boolean) As Languages
    ' Turns Nothing into an empty string so that ToUpper below cannot fail. An empty country then
    ' takes the Case Else path.
    If String.IsNullOrEmpty(Country) Then
      Country = String.Empty
    End If

    ' Danish is the starting value. It is kept when the setting lookup is skipped (provider is
    ' Nothing) or throws.
    Dim lang As Languages = Languages.Danish
    ' The match ignores case but not spacing. For example, "sweden" becomes "SWEDEN" and gives
    ' Swedish, while "UK" or "England" go to Case Else.
    Select Case Country.ToUpper
      Case "DENMARK"
        lang = Languages.Danish
      Case "UNITED KINGDOM"
        lang = Languages.Uk
      Case "SWEDEN"
        lang = Languages.Swedish
      Case Else
        ' Without a provider the setting cannot be read. The result then stays Danish and the flag
        ' is not touched.
        If provider IsNot Nothing Then
          Try
            ' The flag is set only after the setting is read. If reading throws, lang stays Danish
            ' and the flag is left as it was.
            lang = Fundamentals.Model.Setting.Values.GetCurrentLanguage(provider)
            isDefinedBySetting = True
          Catch ex As Exception
          End Try
        End If

    End Select
    'we can not set language to not supported language
    If (Not (LanguagesExtension.IsLanguageInSupportedActiveLanguages(lang))) Then
      isDefinedBySetting = True
      lang = Languages.Danish
    End If
    Return lang

  End Function

  ''' <summary>
  ''' Returns a specific culture name (language-region) for each known language. Uk and Us share a
  ''' language but differ in region. Norwegian uses the Bokmål code nb.
  ''' </summary>
  Public Shared Function LanguageToCultureName(ByVal language As Languages) As String
    Select Case language
      Case Languages.Danish
        Return "da-DK"
      Case Languages.Uk
        Return "en-GB"
      Case Languages.Us
        Return "en-US"
      Case Languages.Swedish
        Return "sv-SE"
      Case Languages.Norwegian
        Return "nb-NO"
      Case Languages.Finnish
        Return "fi-FI"
      Case Languages.Polish
        Return "pl-PL"
      Case Languages.Czech
        Return "cs-CZ"
      Case Languages.German
        Return "de-DE"
      Case Languages.French
        Return "fr-FR"
      Case Languages.Hungarian
        Return "hu-HU"
      Case Languages.Slovak
        Return "sk-SK"
      Case Languages.Nederland
        Return "nl-NL"
      Case Languages.Russia
        Return "ru-RU"
      Case Languages.Faroese
        Return "fo-FO"
      Case Languages.Latvian
        Return "lv-LV"
      Case Languages.Slovenian
        Return "sl-SI"
      Case Languages.Estonian
        Return "et-EE"
      Case Languages.Lithuanian
        Return "lt-LT"
      Case Languages.Ukrainian
        Return "uk-UA"
      ' Languages without a case give an empty string. Callers must handle that result before
      ' building a CultureInfo from it.
      Case Else
        Return ""
    End Select
  End Function

  ''' <summary>
  ''' Checks whether a numeric value is a declared member of the given enum type, using a per-type
  ''' set built once and then reused.
  ''' </summary>
  Public Shared Function IsExistsEnumValue(ByVal aType As System.Type, ByVal value As Long) As Boolean

    ' Only types that derive directly from System.Enum are accepted. Anything else throws a plain
    ' Exception.
    If aType.BaseType.FullName <> "System.Enum" Then
      Throw New Exception("In function IsExistsEnumValue is possible take argument as Enum")
    End If

    Dim itemHashTable As Hashtable
    ' On a repeat call for the same type, the cached set is reused and reflection is skipped.
    If _EnumHashtable.ContainsKey(aType) = True Then
      ' Enum table alredy exists -> take from hash
      itemHashTable = CType(_EnumHashtable(aType), Hashtable)
    Else
      ' First call of IsExistsEnumValue for aType, create enum hash
      itemHashTable = New Hashtable
      Dim all As Array = [Enum].GetValues(aType)
      ' Each enum value is converted to Long before it is stored. ContainsKey on a boxed Long only
      ' matches keys that are also boxed Longs, so the caller's Long value can be found whatever
      ' the enum's underlying type.
      For Each enumElement As Long In all
        itemHashTable.Add(enumElement, enumElement)
      Next
      _EnumHashtable.Add(aType, itemHashTable)
    End If

    ' Returns False for values that fit the enum's type but are not declared. For example, 5 in an
    ' enum declared with 0, 1 and 2 gives False.
    Return itemHashTable.ContainsKey(value)

  End Function


  ''' <summary>
  ''' Finds the enum value whose name matches itemName, ignoring case, and returns it as Long. Every
  ''' miss returns defaultValue.
  ''' </summary>
  Public Shared Function ConvertItemNameToItemValue(ByVal aType As System.Type, ByVal itemName As String, ByVal defaultValue As System.Nullable(Of Long)) As Long

    ' When no default is given, the enum's smallest value is used. This can throw for a non-enum
    ' type or an enum with no members, as GetMinEnumValue does.
    If defaultValue Is Nothing Then
      defaultValue = GetMinEnumValue(aType)
    End If

    ' An empty or missing name goes straight to the default without reflection.
    If String.IsNullOrEmpty(itemName) Then
      Return defaultValue
    End If

    Dim itemNames() As String = [Enum].GetNames(aType)
    Dim itemValues As List(Of String) = itemNames.Select(Function(s) s).ToList

    ' Compares lower-cased names. For example, "publish" matches a member named "Publish", and the
    ' real member name is used for the parse.
    Dim itemValue As String = itemValues.FirstOrDefault(Function(s) s.ToLower() = itemName.ToLower())
    If String.IsNullOrEmpty(itemValue) Then
      Return defaultValue
    Else
      ' itemValue came from the enum's own name list, so both checks hold whenever the lookup
      ' above found a name.
      If itemValues.Contains(itemValue) AndAlso [Enum].IsDefined(aType, itemValue) Then
        ' Enum.Parse returns the member as an Object, which is implicitly converted to the Long
        ' result.
        Return [Enum].Parse(aType, itemValue, True)
      End If
    End If

    ' Reached only if the found name fails the checks above. The default is returned in that case
    ' too.
    Return defaultValue

  End Function

  ''' <summary>
  ''' Returns the smallest declared value as Long. An enum with no members throws from Min, because
  ''' the sequence is empty.
  ''' </summary>
  Public Shared Function GetMinEnumValue(ByVal aType As Type) As Long

    If aType.BaseType.FullName <> "System.Enum" Then
      Throw New Exception("In function GetMaxEnumValue is possible take argument as Enum")
    End If

    Dim enumValues = [Enum].GetValues(aType).Cast(Of Object)
    ' Each boxed enum value is converted to Long before the comparison, so enums of any integral
    ' underlying type are compared numerically.
    Return enumValues.Min(Function(itemValue) CType(itemValue, Long))

  End Function

  ''' <summary>
  ''' Returns the largest declared value, but as Integer, unlike GetMinEnumValue, which returns
  ''' Long.
  ''' </summary>
  Public Shared Function GetMaxEnumValue(ByVal aType As System.Type) As Integer

    If aType.BaseType.FullName <> "System.Enum" Then
      Throw New Exception("In function GetMaxEnumValue is possible take argument as Enum")
    End If

    ' Starting at Integer.MinValue means an enum with no members returns Integer.MinValue instead
    ' of throwing.
    Dim maxVal As Integer = Integer.MinValue
    ' Each value is converted to Integer in the loop.
    For Each enumElement As Integer In [Enum].GetValues(aType)
      maxVal = Math.Max(maxVal, enumElement)
    Next

    Return maxVal

  End Function

  Public Shared Function IsBuiltInFieldSupportsReadOnly(builtInField As BuiltInField) As Boolean
    'Here we should add all builtin fields that haves its values in array FieldValue in CriteriaLogic.GetClientJson()
    Select Case builtInField
      Case BuiltInField.AgendaCommittee_Relation,
           BuiltInField.AgendaMaster_Relation,
           BuiltInField.AgendaMeeting_Date,
           BuiltInField.AgendaMeeting_Location,
           BuiltInField.DescriptionOfService_Reference,
           BuiltInField.CVR_Custom_Other,
           BuiltInField.CPRNumber_Custom_Other,
           BuiltInField.DUNS_Custom_Other,
           BuiltInField.Country_Custom_Other,
           BuiltInField.City_Custom_Other,
           BuiltInField.ZipCode_Custom_Other,
           BuiltInField.Country_Custom_Job,
           BuiltInField.City_Custom_Job,
           BuiltInField.ZipCode_Custom_Job,
           BuiltInField.Province_Custom_Job,
           BuiltInField.EAN_Custom_Job,
           BuiltInField.CPRNumber_Custom_Person
        Return True
      Case Else
        Return False
    End Select
  End Function

  ''' <summary>
  ''' Maps a form kind to the node type it edits. FormType.ID becomes Register, in line with the ID
  ''' table holding Register nodes. Forms with no case give None.
  ''' </summary>
  Public Shared Function FormTypeToNodeType(ByVal formType As FormType) As Enums.NodeType
    Select Case formType
      Case FormType.ID
        Return NodeType.Register
      Case FormType.Project
        Return NodeType.Project
      Case FormType.CaseTitle
        Return NodeType.CaseTitle
      Case FormType.SubEntity
        Return NodeType.SubEntity
      Case FormType.Classification
        Return NodeType.Classification
      Case FormType.Criteria
        Return NodeType.Criteria
      Case FormType.CaseFolder
        Return NodeType.CaseFolder
      Case Else
        Return NodeType.None
    End Select
  End Function

  ''' <summary>
  ''' Maps a document creation mode to the action type of the same name.
  ''' </summary>
  Public Shared Function CreateTypeToActionType(ByVal createType As CreateDocumentType) As ActionType
    Select Case createType
      Case CreateDocumentType.Draft
        Return ActionType.Draft
      Case CreateDocumentType.Publish
        Return ActionType.Publish
      Case CreateDocumentType.Custom
        Return ActionType.Custom
      Case Else
        ' Unknown creation modes return -1 converted to ActionType. Callers compare against -1 to
        ' detect a miss.
        Return -1
    End Select
  End Function

  ''' <summary>
  ''' Equality groups are symmetric. Register equals RegisterShortcut and Criteria equals
  ''' CriteriaShortcut. Project equals ProjectShortcut but not ProjectLink. All
  ''' other types compare directly.
  ''' </summary>
  Public Shared Function IsNodeTypeOrItsShortCutEqual(ByVal firstNodeType As NodeType, ByVal secondNodeType As NodeType) As Boolean
    ' Each group checks membership on both sides, so swapping the arguments gives the same answer.
    Select Case firstNodeType

      Case NodeType.Project, NodeType.ProjectShortcut
        Select Case secondNodeType
          Case NodeType.Project, NodeType.ProjectShortcut
            Return True
          Case Else
            Return False
        End Select

      ' CaseTitle and CaseTitleShortcut form their own group, handled the same way as Project.
      Case NodeType.CaseTitle, NodeType.CaseTitleShortcut
        Select Case secondNodeType
          Case NodeType.CaseTitle, NodeType.CaseTitleShortcut
            Return True
          Case Else
            Return False
        End Select


      Case NodeType.Register, NodeType.RegisterShortcut
        Select Case secondNodeType
          Case NodeType.Register, NodeType.RegisterShortcut
            Return True
          Case Else
            Return False
        End Select

      Case NodeType.Criteria, NodeType.CriteriaShortcut
        Select Case secondNodeType
          Case NodeType.Criteria, NodeType.CriteriaShortcut
            Return True
          Case Else
            Return False
        End Select


      ' All other types, including every Link type, fall back to exact equality. For example,
      ' ProjectLink against Project gives False because ProjectLink is not in the Project group.
      Case Else
        Return firstNodeType = secondNodeType
    End Select

  End Function

  ''' <summary>
  ''' Maps each agenda committee child kind to the node type of the same name.
  ''' </summary>
  Public Shared Function AgendaCommitteeChildToNodeType(ByVal agendaCommitteeChild As AgendaCommitteeChild) As NodeType
    ' Starts at the zero value of NodeType, so a child kind without a case returns that zero value
    ' rather than failing.
    Dim nType As NodeType = Nothing
    Select Case agendaCommitteeChild
      Case Enums.AgendaCommitteeChild.AgendaCommittee
        nType = NodeType.AgendaCommittee
      Case Enums.AgendaCommitteeChild.AgendaCommitteeGallery
        nType = NodeType.AgendaCommitteeGallery
      Case Enums.AgendaCommitteeChild.AgendaMeeting
        nType = NodeType.AgendaMeeting
      Case Enums.AgendaCommitteeChild.AgendaPoint
        nType = NodeType.AgendaPoint
      Case Enums.AgendaCommitteeChild.AgendaPointGallery
        nType = NodeType.AgendaPointGallery
    End Select
    Return nType
  End Function

  ''' <summary>
  ''' Reverse of AgendaCommitteeChildToNodeType, but several meeting-related node types collapse to
  ''' AgendaMeeting. -1 is the sentinel for no match, and CanCovertNodeTypeToAgendaCommitteeChild
  ''' relies on it.
  ''' </summary>
  Public Shared Function NodeTypeToAgendaCommitteeChild(ByVal nodeType As NodeType) As AgendaCommitteeChild
    Dim result As AgendaCommitteeChild = -1
    Select Case nodeType
      Case NodeType.AgendaCommittee
        result = AgendaCommitteeChild.AgendaCommittee
      Case NodeType.AgendaCommitteeGallery
        result = AgendaCommitteeChild.AgendaCommitteeGallery
      ' The combined-field, meeting-group and deleted-meeting-group nodes are all treated as a
      ' meeting. For example, AgendaMeetingGroup gives AgendaMeeting.
      Case NodeType.AgendaObjectCombinedField, NodeType.AgendaMeetingGroup, NodeType.AgendaCommitteeDeletedMeetingGroup, NodeType.AgendaMeeting
        result = AgendaCommitteeChild.AgendaMeeting
      Case NodeType.AgendaPoint
        result = AgendaCommitteeChild.AgendaPoint
      Case NodeType.AgendaPointGallery
        result = AgendaCommitteeChild.AgendaPointGallery
      ' These three cases are listed but assign nothing, so they return -1 just like any node type
      ' not listed.
      Case NodeType.AgendaPointDeletedMeetingGallery
      Case NodeType.AgendaCommitteeDeletedMeetingGroupGallery
      Case NodeType.AgendaMeetingGallery
    End Select

    Return result
  End Function

  ''' <summary>
  ''' True exactly when the mapping above does not return the -1 sentinel. It takes its coverage
  ''' from that method, so adding a case there widens this check too.
  ''' </summary>
  Public Shared Function CanCovertNodeTypeToAgendaCommitteeChild(ByVal nodeType As NodeType) As Boolean
    Return NodeTypeToAgendaCommitteeChild(nodeType) <> -1
  End Function

  ''' <summary>
  ''' Independent list of node types treated as meetings. It includes AgendaMeetingGallery but not
  ''' AgendaMeeting, which is the opposite of NodeTypeToAgendaCommitteeChild.
  ''' </summary>
  Public Shared Function IsAgendaMeetingNodeType(ByVal nodeType As NodeType) As Boolean
    Select Case nodeType
      Case NodeType.AgendaObjectCombinedField, NodeType.AgendaMeetingGroup, NodeType.AgendaCommitteeDeletedMeetingGroup, NodeType.AgendaMeetingGallery
        Return True
    End Select
    Return False
  End Function

  ''' <summary>
  ''' Sorts an agenda node into an object category. Committee children are checked first, and the
  ''' specific node types are tried only when that check fails.
  ''' </summary>
  Public Shared Function NodeTypeToAgendaObjectType(ByVal nodeType As NodeType) As AgendaObjectType

    ' Any node that maps to a committee child is reported as AgendaCommitteeChild, even if it also
    ' appears in one of the branches below.
    If CanCovertNodeTypeToAgendaCommitteeChild(nodeType) = True Then
      Return AgendaObjectType.AgendaCommitteeChild
    Else
      ' -1 is returned when none of the branches below matches.
      Dim objectType As AgendaObjectType = -1
      If nodeType = NodeType.AgendaFolder Then
        objectType = AgendaObjectType.AgendaFolder
      ElseIf nodeType = NodeType.AgendaClassification Then
        objectType = AgendaObjectType.Classification
      ElseIf nodeType = NodeType.AgendaLocation Then
        objectType = AgendaObjectType.Location
      ElseIf nodeType = NodeType.AgendaObjectCombinedField Then
        objectType = AgendaObjectType.AgendaObjectCombinedField
      End If

      Return objectType

    End If
  End Function

  ''' <summary>
  ''' Picks the exception category used to log errors for a given service configuration. Almost
  ''' every entry maps to the member of the same name.
  ''' </summary>
  Public Shared Function GetExceptionTypeByServiceType(ByVal serviceType As Fundamentals.Model.Configuration.ConfigurationEnum) As Fundamentals.Model.Log.ExceptionType
    Select Case serviceType
      Case ConfigurationEnum.Client
        Return ExceptionType.Client
      Case ConfigurationEnum.Server
        Return ExceptionType.Server
      Case ConfigurationEnum.DocumentStore
        Return ExceptionType.DocumentStore
      Case ConfigurationEnum.ADSyncronizationService
        Return ExceptionType.ADSyncronizationService
      Case ConfigurationEnum.DtSearchIndexingService
        Return ExceptionType.DtSearchIndexingService
      Case ConfigurationEnum.ImageTextExtractionService
        Return ExceptionType.ImageTextExtractionService
      Case ConfigurationEnum.NotificationService
        Return ExceptionType.NotificationService
      Case ConfigurationEnum.ReplyService
        Return ExceptionType.ReplyService
      Case ConfigurationEnum.TextExtractionService
        Return ExceptionType.TextExtractionService
      Case ConfigurationEnum.WorkflowEmailService
        Return ExceptionType.WorkflowEmailService
      Case ConfigurationEnum.WorkFlowEventManager
        Return ExceptionType.WorkflowEventManager
      Case ConfigurationEnum.MailRoomImportService
        Return ExceptionType.MailRoomImportService
      Case ConfigurationEnum.WFStudio
        Return ExceptionType.WFStudio
      Case ConfigurationEnum.ThumbnailPreviewCreationService
        Return ExceptionType.ThumbnailPreviewCreationService
      Case ConfigurationEnum.DocumentImportService
        Return ExceptionType.DocumentImportService
      Case ConfigurationEnum.PermissionChangeTrackingService
        Return ExceptionType.PermissionChangeTrackingService
      Case ConfigurationEnum.TIFFCreation
        Return ExceptionType.TIFFCreation
      Case ConfigurationEnum.Mobile
        Return ExceptionType.Mobile
      Case ConfigurationEnum.PropertyMonitorService
        Return ExceptionType.PropertyMonitorService
      Case ConfigurationEnum.AutomaticDiscardingService
        Return ExceptionType.AutomaticDiscardingService
      Case ConfigurationEnum.EmailDispatcherService
        Return ExceptionType.EmailDispatcherService
      Case ConfigurationEnum.VideoConvertorService
        Return ExceptionType.VideoConvertorService
      Case ConfigurationEnum.CVRImportingService
        Return ExceptionType.CVRImportingService
      ' RageServer does not have its own category. Its errors are reported under
      ' MailRoomImportService.
      Case ConfigurationEnum.RageServer
        Return ExceptionType.MailRoomImportService
      Case ConfigurationEnum.DNWENotificationService
        Return ExceptionType.DNWENotificationService
      Case ConfigurationEnum.MobileAlertsService
        Return ExceptionType.MobileAlertsService
      Case ConfigurationEnum.SigningService
        Return ExceptionType.SigningService
      Case ConfigurationEnum.WebHookService
        Return ExceptionType.WebHookService
      Case ConfigurationEnum.GartaniaCVRService
        Return ExceptionType.GartaniaCVRService
      Case ConfigurationEnum.GartaNiaVacationService
        Return ExceptionType.GartaNiaVacationService
      Case ConfigurationEnum.ngDPService
        Return ExceptionType.ngDPService
      Case ConfigurationEnum.EntraIdSyncService
        Return ExceptionType.EntraIdSyncService
      ' Any configuration not listed, including ones added later, is logged under the generic
      ' BaseService category.
      Case Else
        Return ExceptionType.BaseService
    End Select
  End Function

End Class
End Namespace
