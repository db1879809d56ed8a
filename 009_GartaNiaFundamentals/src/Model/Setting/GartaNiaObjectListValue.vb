' Builds the pick lists and reads the stored integer choice for settings whose value selects one
' item from a list of model objects. ValueList switches on the SettingEnum to load the matching
' objects or (Integer, String) PseudoTuples, often with placeholder entries put first, and returns
' them typed as T. The private helpers build tuple lists for file types, document types, reports,
' agenda templates and cultures, and the ById functions look up one id in the same lists to turn a
' stored id back into a display tuple. The Value property parses the user or admin string kept by
' the base class as an Integer, and GetDefaultEmailMessage uses it to resolve a message, with
' 10000 meaning that the admin level applies. All Shared fields, caches included, exist once per
' closed type T.
Imports System.Globalization
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.LicenseManager
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.LicenseManager.Reporting
Imports GartaNia.Fundamentals.Model.Signing
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Localization
Imports GartaNia.Fundamentals.PseudoTuples
Imports CommonClasses
Namespace Model.Setting
''' <summary>
'''
'''Det kan se lidt underligt ud, at vi har en iprincippen en intstans af denne klasse for hvert setting.
'''Men årsagen til dette, er at vi så har kunnet strikke en smart Architecture sammen.
'''Da en setting - afhængig af en GUI selector som bestemmer SettingEnum - muligvis kan være et selectbox, en liste, chekboxe eller hvad vi ellers har lyst til.
'''Detailer og udfordringer findes f.eks. her:
'''a) Settings er oftes globale - men i denne automatik, kan man ikke oprette et item-instanse i lighed med Setting (som ofte mangler private og public constructor og indeholder kun static - men stå for loading, reload, unload
'''b) Der er sømrå variationer, og det vil være problematisk at lave det uden en instanse.
'''(gerne med PseudoProvider)...
'''</summary>
Public Class GartaNiaObjectListValue(Of T As Class)
    Inherits Value
    ''' <summary>
    ''' Each setting gets its own instance for its stored value, but the lists and caches in this
    ''' class are Shared. In a generic class that means one copy per closed type T, so for example
    ''' GartaNiaObjectListValue(Of Country) and GartaNiaObjectListValue(Of DocumentType) never see
    ''' each other's fields.
    ''' </summary>
    Private Shared _FirstValueList As GartaNiaObjectList(Of T)
    ''' <summary>
    ''' ValueList reads this field when numberList is Second, just as it reads _FirstValueList for
    ''' First.
    ''' </summary>
    Private Shared _SecondValueList As GartaNiaObjectList(Of T)
    ''' <summary>
    ''' Only code in the same assembly can create these values; every argument goes unchanged to the
    ''' base Value constructor.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider, ByVal Setting As SettingEnum, ByVal valueString As String, ByVal valueUserString As String)
        MyBase.New(provider, Setting, valueString, valueUserString)
    End Sub
    ''' <summary>
    ''' Chooses which of the two Shared list fields ValueList reads first. The contents of a freshly
    ''' built list depend only on settingEnum, not on this choice.
    ''' </summary>
    Public Enum NumberValueList
        First = 0
        Second = 1
    End Enum

    ''' <summary>
    ''' Builds the choice list for one setting by switching on settingEnum. Each branch loads source
    ''' objects, converts them to T and may add placeholder entries. If no Case matches, list stays
    ''' as the selected Shared field left it, which is Nothing when that field is empty.
    ''' </summary>
    Public Shared ReadOnly Property ValueList(provider As provider, ByVal settingEnum As SettingEnum, Optional numberList As NumberValueList = NumberValueList.First) As GartaNiaObjectList(Of T)
        Get
            Dim list As GartaNiaObjectList(Of T)
            Select Case numberList
                Case NumberValueList.First
                    list = _FirstValueList
                Case NumberValueList.Second
                    list = _SecondValueList
            End Select

            If list Is Nothing Then   'Only load if not found in memory
                Select Case settingEnum
                    ' Number series are loaded by type, and the type is chosen from which of the
                    ' two settings was asked for.
                    Case SettingEnum.NumberSeriesType_TemplateGUID, SettingEnum.NumberSeriesType_DefaultDocumentNumberSerieGUID
                        Dim Type As GartaNiaObjectList(Of NumberSeries), numberSerieType As NumberSeries.NumberSeriesType

                        If settingEnum = SettingEnum.NumberSeriesType_TemplateGUID Then
                            numberSerieType = NumberSeries.NumberSeriesType.Template
                        ElseIf settingEnum = SettingEnum.NumberSeriesType_DefaultDocumentNumberSerieGUID Then
                            numberSerieType = NumberSeries.NumberSeriesType.Document
                        Else
                            ' The outer Case admits only these two settings, so this Throw runs
                            ' only if that Case list and this If stop matching.
                            Throw New Exception("..\Fundamentals\Model\Setting\SettingValues\GartaNiaObjectListValue.vb - wrong setting in ValueList property")
                        End If
                        Type = NumberSeries.LoadByType(provider, numberSerieType)


                        Dim o As New GartaNiaObjectList(Of T)
                        For Each f As NumberSeries In Type
                            ' TryCast gives Nothing when T is not NumberSeries or a base of it, so
                            ' a mismatched T adds Nothing entries instead of failing.
                            o.Add(TryCast(f, T))
                        Next
                        ' Sorting by the DisplayName property name keeps the number series in
                        ' alphabetical order for display.
                        o.Sort("DisplayName", ListSortDirection.Ascending)
                        list = o

                    Case SettingEnum.DocumentType_DefaultDocumentTypeGUID, SettingEnum.DocumentType_foreTelse,
                         SettingEnum.DocumentType_handleCasesDocumentTypeGUIDs, SettingEnum.DocumentType_defaultAgendaTemplateEmailDocumentType, SettingEnum.DocumentType_ReportDocumentType_GUID,
                         SettingEnum.DocumentType_DocumentRegistration_CheckInDocumentTypeGUID, SettingEnum.DictatingSettings_DefaultTypeTemplate
                        Dim documentTypeAccessibility As DocumentTypeAccessibility
                        ' The check-in setting lists document types available for registrations,
                        ' and every other setting in this group lists regular document types.
                        If settingEnum = SettingEnum.DocumentType_DocumentRegistration_CheckInDocumentTypeGUID Then
                            documentTypeAccessibility = DocumentTypeAccessibility.DocumentRegistrations
                        Else
                            documentTypeAccessibility = DocumentTypeAccessibility.RegularDocuments
                        End If
                        Dim Types As GartaNiaObjectList(Of DocumentType) = DocumentType.LoadAllGeneral(provider, documentTypeAccessibility)
                        Dim listValue As New GartaNiaObjectList(Of T)

                        Select Case settingEnum
                            ' Only these two settings get the extra remember-last-item entry, and
                            ' it is added before the loaded types so it sits at index 0.
                            Case SettingEnum.DocumentType_DefaultDocumentTypeGUID, SettingEnum.DocumentType_DocumentRegistration_CheckInDocumentTypeGUID
                                Dim pseudoT As T = TryCast(Values.DocumentTypeGetPseudoForRememberLastItem(provider), T)
                                If pseudoT IsNot Nothing Then
                                    listValue.Add(pseudoT)
                                End If
                        End Select
                        If Types IsNot Nothing AndAlso Types.Count > 0 Then
                            ' Cast(Of T) throws InvalidCastException if a DocumentType cannot be
                            ' seen as T, unlike the TryCast used in the other branches.
                            For Each f As T In Types.Cast(Of T)()
                                If f IsNot Nothing Then
                                    listValue.Add(f)
                                End If
                            Next
                        End If

                        list = listValue

                    Case SettingEnum.Countries_AllCountries
                        Dim Types As GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.AddressBook.Country) = Global.GartaNia.Fundamentals.Model.AddressBook.Country.LoadAll(provider, False)
                        ' A Nothing result is replaced with an empty list so the placeholder
                        ' insert below still works and the list holds at least the dummy country.
                        If Types Is Nothing Then Types = New GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.AddressBook.Country)

                        Dim dummyCountry As Global.GartaNia.Fundamentals.Model.AddressBook.Country = Global.GartaNia.Fundamentals.Model.AddressBook.Country.Create(provider)
                        ' The dummy country gets CountryId -1 and is inserted at index 0 of the
                        ' loaded list itself, so it comes ahead of every real country.
                        dummyCountry.CountryId = -1
                        Types.Insert(0, dummyCountry)

                        Dim listValue As New GartaNiaObjectList(Of T)
                        For Each f As Global.GartaNia.Fundamentals.Model.AddressBook.Country In Types
                            listValue.Add(TryCast(f, T))
                        Next

                        list = listValue

                    Case SettingEnum.OrganizationalRole_GUID
                        Dim Types As GartaNiaObjectList(Of OrganizationalRole) = OrganizationalRole.LoadAll(provider)
                        If Types Is Nothing Then Types = New GartaNiaObjectList(Of OrganizationalRole)

                        ' The dummy role from CreateDummyRole is inserted at index 0, so the list
                        ' always begins with it, even when LoadAll returns nothing.
                        Dim role As OrganizationalRole = OrganizationalRole.CreateDummyRole(provider)
                        Types.Insert(0, role)

                        Dim listValue As New GartaNiaObjectList(Of T)
                        For Each f As OrganizationalRole In Types
                            listValue.Add(TryCast(f, T))
                        Next
                        list = listValue

                    Case SettingEnum.SendToExplorer_DocumentTypeGUID
                        ' Unlike the DocumentType group above, this branch adds no pseudo entry
                        ' and always uses regular document accessibility.
                        Dim Types As GartaNiaObjectList(Of DocumentType) = DocumentType.LoadAllGeneral(provider, Enums.DocumentTypeAccessibility.RegularDocuments)
                        If Types Is Nothing Then Types = New GartaNiaObjectList(Of DocumentType)

                        Dim listValue As New GartaNiaObjectList(Of T)
                        For Each f As DocumentType In Types
                            listValue.Add(TryCast(f, T))
                        Next
                        list = listValue

                    Case SettingEnum.Languages_foreTelse
                        Dim Types As GartaNiaObjectList(Of Language) = Language.LoadAll(provider)
                        Dim listValue As New GartaNiaObjectList(Of T)
                        ' Languages are copied in the order LoadAll returns them, with no sort and
                        ' no placeholder.
                        For Each f As Language In Types
                            listValue.Add(TryCast(f, T))
                        Next
                        list = listValue

                    Case SettingEnum.CultureInfo_DisplayName, SettingEnum.CultureInfo_LCID
                        'Not a proper an instance loaded from DB so we use the actual application

                        Dim listValue As New GartaNiaObjectList(Of T)
                        ' The culture list is a Shared cache of (LCID, DisplayName) tuples, so T
                        ' must be PseudoTuple(Of Integer, String) for Cast(Of T) to succeed.
                        Dim cultureInfos As GartaNiaObjectList(Of PseudoTuple(Of Integer, String)) = GetListCultureInfo()
                        If cultureInfos IsNot Nothing AndAlso cultureInfos.Count > 0 Then
                            For Each f As T In cultureInfos.Cast(Of T)()
                                If f IsNot Nothing Then
                                    listValue.Add(f)
                                End If
                            Next
                        End If
                        list = listValue

                    Case SettingEnum.AgendaTemplate_SystemActions_ChangeDocument_ParentId, SettingEnum.AgendaTemplate_SystemActions_Default_ParentId,
                            SettingEnum.AgendaTemplate_SystemActions_Meeting_ParentId,
                            SettingEnum.AgendaTemplate_SystemActions_Regardless_ParentId,
                            SettingEnum.AgendaTemplate_SystemActions_Sms_ParentId,
                            SettingEnum.AgendaTemplate_SystemActions_ChangeDocument_ParentId_MS,
                            SettingEnum.AgendaTemplate_SystemActions_Default_ParentId_MS,
                            SettingEnum.AgendaTemplate_SystemActions_Meeting_ParentId_MS,
                            SettingEnum.AgendaTemplate_SystemActions_Regardless_ParentId_MS
                        Dim listValue As New GartaNiaObjectList(Of T)
                        ' The inner Select replaces -1 with the parent id for every setting the
                        ' outer Case admits. Each _MS setting maps to the same parent id as the
                        ' setting it mirrors, for example both ChangeDocument settings give -10.
                        Dim parentId As Integer = -1
                        Select Case settingEnum
                            Case SettingEnum.AgendaTemplate_SystemActions_ChangeDocument_ParentId, SettingEnum.AgendaTemplate_SystemActions_ChangeDocument_ParentId_MS
                                parentId = -10
                            Case SettingEnum.AgendaTemplate_SystemActions_Default_ParentId, SettingEnum.AgendaTemplate_SystemActions_Default_ParentId_MS
                                parentId = -11
                            Case SettingEnum.AgendaTemplate_SystemActions_Meeting_ParentId, SettingEnum.AgendaTemplate_SystemActions_Meeting_ParentId_MS
                                parentId = -12
                            Case SettingEnum.AgendaTemplate_SystemActions_Regardless_ParentId, SettingEnum.AgendaTemplate_SystemActions_Regardless_ParentId_MS
                                parentId = -13
                            Case SettingEnum.AgendaTemplate_SystemActions_Sms_ParentId
                                parentId = -14
                        End Select
                        ' Templates come from the Shared agenda template cache, filtered to those
                        ' whose ParentId equals parentId.
                        Dim listAgendaTemplates As List(Of PseudoTuple(Of Integer, String)) = GetAgendaTemplatesByParentId(provider, parentId)
                        If listAgendaTemplates IsNot Nothing AndAlso listAgendaTemplates.Count > 0 Then
                            For Each f As T In listAgendaTemplates.Cast(Of T)()
                                If f IsNot Nothing Then
                                    listValue.Add(f)
                                End If
                            Next
                        End If

                        list = listValue

                    Case SettingEnum.Searching_ListView_FileTypeId,
                         SettingEnum.Searching_ListView_DocumentTypeGUID,
                         SettingEnum.ReportManagement_NumberSeriesReport_ReportGuid,
                         SettingEnum.ReportManagement_NumberSeriesReport_ReportGuid_MS
                        Dim listValue As New GartaNiaObjectList(Of T)
                        ' The error string is only passed through to the report load, and this
                        ' branch does not read it back.
                        Dim licenseServerError As String  'The string below is aslo used in MS
                        Dim listPseudoTupleList As List(Of PseudoTuple(Of Integer, String)) = Nothing
                        Select Case settingEnum
                            Case SettingEnum.Searching_ListView_FileTypeId
                                ' File type and document type tuples are loaded again on every
                                ' call. Report tuples are limited to reports whose table is
                                ' NumberSeries.
                                listPseudoTupleList = GetFileTypePseudoTuplesList(provider)
                            Case SettingEnum.Searching_ListView_DocumentTypeGUID
                                listPseudoTupleList = GetDocumentTypePseudoTuplesList(provider)
                            Case SettingEnum.ReportManagement_NumberSeriesReport_ReportGuid,
                                 SettingEnum.ReportManagement_NumberSeriesReport_ReportGuid_MS
                                licenseServerError = ""
                                listPseudoTupleList = GetListReportIdAndReportNamesByTableId(provider, Enums.TableId.NumberSeries, licenseServerError)
                            Case Else
                                ' The outer Case lists only the three cases handled above, so this
                                ' Throw runs only if the two Case lists stop matching.
                                Throw New NotImplementedException("GartaNiaObjectListValue.ValueList - not implemented case")
                        End Select


                        ' Every helper here can return Nothing, which this check turns into an
                        ' empty list.
                        If listPseudoTupleList IsNot Nothing AndAlso listPseudoTupleList.Count > 0 Then
                            For Each f As T In listPseudoTupleList.Cast(Of T)()
                                If f IsNot Nothing Then
                                    listValue.Add(f)
                                End If
                            Next
                        End If

                        list = listValue
                    Case SettingEnum.Agenda_TextFieldID, SettingEnum.Agenda_OnlyTextFieldID
                        Dim listValue As New GartaNiaObjectList(Of T)
                        ' Id -3 is the "show none" entry and -2 the "all parts" entry. Both come
                        ' before the real text fields, which are added sorted by display name with
                        ' their FieldId.
                        listValue.Add(TryCast(New FieldInfo(-3, Label.GetLabel("@Settings_ShowNone", provider)), T))
                        listValue.Add(TryCast(New FieldInfo(-2, Label.GetLabel("@DNObjectListValue_AllParts", provider)), T))

                        'Add all text based fields
                        Dim Fields As GartaNiaObjectList(Of Field) = Field.LoadByType(provider, BaseFieldType.TextValue)
                        If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                            Fields.Sort("DisplayName", ListSortDirection.Ascending)
                            For Each Field As Field In Fields
                                listValue.Add(TryCast(New FieldInfo(Field.FieldId, Field.DisplayName), T))
                            Next
                        End If

                        list = listValue
                    Case SettingEnum.BookingCalendar_AllowedCustomViews
                        ' Every custom view branch uses GetCustomViewItems, which puts a default
                        ' entry with ExplorerViewId 0 first and skips the permission check.
                        list = GetCustomViewItems(provider, ExplorerView.ExplorerViewType.DocumentExplorer, NodeType.FileType)
                    Case SettingEnum.DocumentExplorer_AllowedCustomViews_FolderType
                        list = GetCustomViewItems(provider, ExplorerView.ExplorerViewType.DocumentExplorer, NodeType.FolderType)

                    Case SettingEnum.DocumentExplorer_AllowedCustomViews_Cases
                        list = GetCustomViewItems(provider, ExplorerView.ExplorerViewType.DocumentExplorer, NodeType.CaseType)

                    Case SettingEnum.DocumentExplorer_AllowedCustomViews_Meetings
                        list = GetCustomViewItems(provider, ExplorerView.ExplorerViewType.DocumentExplorer, NodeType.MeetingType)

                    Case SettingEnum.GartaNia_NewSubMeeting
                        list = GetCustomViewItems(provider, ExplorerView.ExplorerViewType.DocumentExplorer, NodeType.SubMeeting)

                    Case SettingEnum.BookingCalendar_AllowedCustomViews_Meetings
                        list = GetCustomViewItems(provider, ExplorerView.ExplorerViewType.DocumentExplorer, NodeType.BookingCalendarMeeting)

                    Case SettingEnum.GartaNia_DocumentListView_Notices
                        list = GetCustomViewItems(provider, ExplorerView.ExplorerViewType.DocumentExplorer, NodeType.SystemEntityTemplate)

                    Case SettingEnum.AddressBook_AllowedCustomViews_Document
                        ' For the AddressBook view type LoadViewsForCustomViewSetting ignores
                        ' nodeType, so the value 248 passed here does not affect which views load.
                        list = GetCustomViewItems(provider, ExplorerView.ExplorerViewType.AddressBook, 248) 'AddressBookContact

                    Case SettingEnum.Web_DefaultMasterPage
                        ' The GartaNiaObjectList constructor that takes a sequence is used here,
                        ' so the items keep the order the loader returns.
                        list = New GartaNiaObjectList(Of T)(Web.WebSite.LoadByWebSiteType(provider, Web.WebSiteType.MasterPage).Cast(Of T)())

                    Case SettingEnum.WebSiteTheme
                        list = New GartaNiaObjectList(Of T)(Web.WebSiteTheme.LoadAll(provider).Cast(Of T)())

                    Case SettingEnum.WebThemeLayout
                        list = New GartaNiaObjectList(Of T)(Web.WebSiteThemeLayout.LoadAll(provider).Cast(Of T)())

                    Case SettingEnum.Web_DefaultStyleSheet
                        Dim WebStyleSheets As GartaNiaObjectList(Of Web.WebStyleSheet) = Web.WebStyleSheet.LoadAll(provider)
                        ' Only top-level style sheets, those with ParentId 0, are offered as the
                        ' default.
                        list = New GartaNiaObjectList(Of T)(WebStyleSheets.Where(Function(s) s.ParentId = 0).Cast(Of T)())

                    Case SettingEnum.WebContentTemplate
                        list = New GartaNiaObjectList(Of T)(Web.WebSiteZoneTemplate.LoadAll(provider).Cast(Of T)())

                    Case SettingEnum.WebContentType_WebElement_HeadLine_FieldID
                        Dim listValue As New GartaNiaObjectList(Of T)
                        listValue.Add(TryCast(New FieldInfo(-3, Label.GetLabel("@Settings_ShowNone", provider)), T))
                        listValue.Add(TryCast(New FieldInfo(-2, Label.GetLabel("@DNObjectListValue_AllParts", provider)), T))

                        'Add all text based fields
                        Dim Fields As GartaNiaObjectList(Of Field) = Field.LoadByType(provider, BaseFieldType.TextValue)
                        If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                            Fields.Sort("DisplayName", ListSortDirection.Ascending)
                            For Each Field As Field In Fields
                                listValue.Add(TryCast(New FieldInfo(Field.FieldId, Field.DisplayName), T))
                            Next
                        End If

                        list = listValue

                    Case SettingEnum.DictatorDefaultEmailCaseGui, SettingEnum.AgendaTemplate_Actions_EmailSending_DefaultEmailMessageGUID
                        list = New GartaNiaObjectList(Of T)

                        ' The admin-level default message id, or -1 when none is set. A disabled
                        ' message is still listed when its id equals this value.
                        Dim defaultMessageId As Integer = GetDefaultEmailMessageId(provider, settingEnum)
                        Dim defaultMessage As T
                        Dim listMessages As New GartaNiaObjectList(Of T)
                        Dim allAgendas As GartaNiaObjectList(Of SigningMessage) = SigningMessage.LoadAll(provider)
                        If allAgendas IsNot Nothing AndAlso allAgendas.Count > 0 Then
                            ' Messages are sorted by Title before filtering, so the list shows
                            ' them in title order.
                            allAgendas.Sort("Title", ListSortDirection.Ascending)
                            For Each item As SigningMessage In allAgendas
                                If item IsNot Nothing Then
                                    ' A message is left out only when it is disabled and is not
                                    ' the admin default. With message 3 disabled, message 4
                                    ' enabled and default 3, both are listed. With default 4,
                                    ' message 3 is left out.
                                    If Not (item.Disabled And item.MessageId <> defaultMessageId) Then
                                        defaultMessage = TryCast(item, T)
                                        If defaultMessage IsNot Nothing Then
                                            ' Messages that TryCast cannot turn into T are
                                            ' skipped, so the list never holds Nothing here.
                                            list.Add(defaultMessage)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                End Select
            End If

            Return list
        End Get
    End Property

    ''' <summary>
    ''' Builds the admin-side custom view list for ValueList. Views load without a permission check
    ''' and are sorted by DisplayName, and an unsaved ExplorerView with id 0 and the general default
    ''' label is placed first.
    ''' </summary>
    Private Shared Function GetCustomViewItems(provider As provider, ExplorerViewType As ExplorerView.ExplorerViewType, nodeType As NodeType) As GartaNiaObjectList(Of T)
        'Get List
        Dim customViewsList As GartaNiaObjectList(Of ExplorerView) = LoadViewsForCustomViewSetting(provider, ExplorerViewType, nodeType, False)
        ' The sort runs before the dummy is added, so the dummy stays first whatever its label
        ' sorts to.
        customViewsList.Sort("DisplayName", ListSortDirection.Ascending)

        'Add "None" (Normally standard while the setting is default in the db and the customviews is free)
        Dim dummy As ExplorerView = ExplorerView.Create(provider)
        dummy.ExplorerViewId = 0
        dummy.DisplayName = Label.GetLabel("@general_default", provider)

        'Convert to displayList of GartaNiaObjection into GartaNiaObjectList(Of T) to create display list
        Dim displayList As New GartaNiaObjectList(Of T)
        ' All entries are converted with TryCast, so a T that ExplorerView cannot be cast to gives
        ' a list of Nothing entries.
        displayList.Add(TryCast(dummy, T))

        For Each ExplorerView As ExplorerView In customViewsList 'Copy the rest
            displayList.Add(TryCast(ExplorerView, T))
        Next

        Return displayList
    End Function

    ''' <summary>
    ''' Builds the user-side list. It differs from GetCustomViewItems in three ways: it checks
    ''' permissions, its default entry has ExplorerViewId 99999 and the classic view label, and it
    ''' returns ExplorerView objects, not T.
    ''' </summary>
    Public Shared Function GetCustomViewForUserSetting(provider As provider, ExplorerViewType As ExplorerView.ExplorerViewType, nodeType As NodeType) As GartaNiaObjectList(Of ExplorerView)
        'Get List
        Dim customViewsList As GartaNiaObjectList(Of ExplorerView) = LoadViewsForCustomViewSetting(provider, ExplorerViewType, nodeType, True)
        customViewsList.Sort("DisplayName", ListSortDirection.Ascending)

        Dim dummy As ExplorerView = ExplorerView.Create(provider)
        dummy.ExplorerViewId = 99999
        dummy.DisplayName = Label.GetLabel("@General_DefaultClassicView", provider)

        ' The dummy is inserted into the loaded and sorted list itself, at index 0, after sorting.
        customViewsList.Insert(0, dummy) 'Only return customViewsList - with a Default item added

        Return customViewsList
    End Function

    ''' <summary>
    ''' Picks the loader by view type. Address book views load by view type alone, and every other
    ''' type loads by the given node type. checkPermissions is passed to both.
    ''' </summary>
    Private Shared Function LoadViewsForCustomViewSetting(provider As provider, ExplorerViewType As ExplorerView.ExplorerViewType, nodeType As NodeType, checkPermissions As Boolean) As GartaNiaObjectList(Of ExplorerView)
        'Get ValueList
        Dim customViewsList As GartaNiaObjectList(Of ExplorerView)
        If ExplorerViewType = ExplorerView.ExplorerViewType.AddressBook Then
            customViewsList = ExplorerView.LoadByType(provider, ExplorerViewType, checkPermissions, True, False)
        Else
            customViewsList = ExplorerView.LoadByNodeType(provider, ExplorerViewType, nodeType, checkPermissions, False)
        End If

        Return customViewsList
    End Function

    ''' <summary>
    ''' User reads pass onlyForComboboxPref to the base class, while admin reads never do.
    ''' </summary>
    ''' <summary>The value at the level typeSetting names, as the default property gives it.</summary>
    Public Property Item(ByVal typeSetting As TypeSetting) As Integer
        Get
            ' Goes through the default property with onlyForComboboxPref left False, so an empty
            ' stored value reads as 0, never 10000.
            Return Me.Value(typeSetting)
        End Get
        Set(value As Integer)
            ' Writes through the default property, which stores the decimal string of value at
            ' this level.
            Me.Value(typeSetting) = value
        End Set
    End Property

    ''' <summary>
    ''' Turns the stored string for one level into an Integer, with fixed fallbacks when the string
    ''' is empty or not numeric.
    ''' </summary>
    Default Public Property Value(ByVal typeSetting As TypeSetting, Optional ByVal onlyForComboboxPref As Boolean = False) As Integer
        Get
            Dim valueString As String

            If typeSetting = TypeSetting.UserSetting Then
                valueString = MyBase.GetValueString(TypeSetting.UserSetting, onlyForComboboxPref)
            Else
                valueString = MyBase.GetValueString(TypeSetting.AdminSetting)
            End If

            ' Empty or Nothing strings get a fallback. A combobox preference read gives 10000,
            ' which GetDefaultEmailMessage treats as a sign to use the admin level, and every
            ' other read gives 0.
            If String.IsNullOrEmpty(valueString) Then
                If onlyForComboboxPref Then
                    valueString = 10000.ToString
                Else
                    valueString = 0.ToString
                End If
            End If

            Dim parsedValue As Integer
            ' A string that is not an integer, such as a GUID, fails TryParse and reads as 0, the
            ' same as an empty admin value.
            If Integer.TryParse(valueString, parsedValue) Then
                Return parsedValue
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Integer)
            ' Stores the integer as its decimal string, which the getter parses back.
            ' onlyForComboboxPref plays no part in writing.
            SetValueString(typeSetting) = value.ToString
        End Set
    End Property
    ''' <summary>
    ''' Overrides the base Reload with an empty body, so a reload of this value does nothing here.
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub
    ''' <summary>
    ''' Returns the base clone converted to this generic type. The conversion throws
    ''' InvalidCastException at run time if the base returns an object of another type.
    ''' </summary>
    Public Overloads Function Clone() As GartaNiaObjectListValue(Of T)
        Return MyBase.Clone
    End Function

    ''' <summary>
    ''' Maps a setting to the Type of the items its list holds. It covers a subset of the ValueList
    ''' cases, and any other setting, such as the agenda template, web, report and most custom view
    ''' settings, gives Nothing.
    ''' </summary>
    Public Shared Function GetItemsTypeBySettingEnum(ByVal settingEnum As SettingEnum) As Type
        Dim itemsType As Type
        Select Case settingEnum
            Case SettingEnum.NumberSeriesType_TemplateGUID, SettingEnum.NumberSeriesType_DefaultDocumentNumberSerieGUID
                itemsType = GetType(NumberSeries)
            Case SettingEnum.DocumentType_DefaultDocumentTypeGUID, SettingEnum.DocumentType_foreTelse,
                 SettingEnum.DocumentType_handleCasesDocumentTypeGUIDs, SettingEnum.DocumentType_defaultAgendaTemplateEmailDocumentType, SettingEnum.DocumentType_ReportDocumentType_GUID,
                 SettingEnum.DocumentType_DocumentRegistration_CheckInDocumentTypeGUID, SettingEnum.DictatingSettings_DefaultTypeTemplate
                itemsType = GetType(DocumentType)
            Case SettingEnum.Countries_AllCountries
                itemsType = GetType(Global.GartaNia.Fundamentals.Model.AddressBook.Country)
            Case SettingEnum.OrganizationalRole_GUID
                itemsType = GetType(OrganizationalRole)
            Case SettingEnum.SendToExplorer_DocumentTypeGUID
                itemsType = GetType(DocumentType)
            Case SettingEnum.Languages_foreTelse
                itemsType = GetType(Language)
            Case SettingEnum.CultureInfo_DisplayName, SettingEnum.CultureInfo_LCID
                ' The culture settings map to Integer, the LCID part of each (LCID, DisplayName)
                ' tuple, not to the tuple type ValueList returns.
                itemsType = GetType(Integer)
            Case SettingEnum.Agenda_TextFieldID, SettingEnum.Agenda_OnlyTextFieldID, SettingEnum.WebContentType_WebElement_HeadLine_FieldID
                itemsType = GetType(Field)
            Case SettingEnum.DocumentExplorer_AllowedCustomViews_FolderType, SettingEnum.BookingCalendar_AllowedCustomViews
                itemsType = GetType(ExplorerView)
            Case Else
                itemsType = Nothing
        End Select
        Return itemsType
    End Function

    ''' <summary>
    ''' An LCID value, comparable with T1Prop of the tuples from GetListCultureInfo and usable with
    ''' GetCultureInfoByLCID.
    ''' </summary>
    Public Const CULTUREINFO_DEFAULTCULTURE_DANISH As Integer = 1030
    ''' <summary>
    ''' Shared cache of (LCID, DisplayName) tuples, filled on first use.
    ''' </summary>
    Private Shared ListCultureInfo As GartaNiaObjectList(Of PseudoTuple(Of Integer, String))
    ''' <summary>
    ''' Builds the culture list once from every specific culture the runtime reports and sorts it by
    ''' display name. An empty cache counts as unbuilt, so it is rebuilt on the next call.
    ''' </summary>
    Public Shared Function GetListCultureInfo() As GartaNiaObjectList(Of PseudoTuple(Of Integer, String))
        If ListCultureInfo Is Nothing OrElse ListCultureInfo.Count = 0 Then
            ListCultureInfo = New GartaNiaObjectList(Of PseudoTuple(Of Integer, String))
            For Each ci As CultureInfo In CultureInfo.GetCultures(CultureTypes.SpecificCultures)
                Dim pseudo As New PseudoTuple(Of Integer, String) With {.T1Prop = ci.LCID,
                           .T2Prop = ci.DisplayName
                        }
                ListCultureInfo.Add(pseudo)
            Next
            If ListCultureInfo IsNot Nothing AndAlso ListCultureInfo.Count > 0 Then
                ' Sorting by the T2Prop property name orders the cultures by DisplayName, not by
                ' LCID.
                ListCultureInfo.Sort("T2Prop", ListSortDirection.Ascending)
            End If

        End If
        Return ListCultureInfo
    End Function
    ''' <summary>
    ''' Finds the tuple whose LCID equals the argument, or returns Nothing. The second
    ''' GetListCultureInfo call reuses the cache the first call built.
    ''' </summary>
    Public Shared Function GetCultureInfoByLCID(LCID As Integer) As PseudoTuple(Of Integer, String)
        Return If(GetListCultureInfo() IsNot Nothing, GetListCultureInfo.Where(Function(o) o.T1Prop = LCID).FirstOrDefault, Nothing)
    End Function

    ''' <summary>
    ''' Shared cache of (ParentId, TemplateId, TemplateName) tuples for every agenda template, read
    ''' by the ByParentId and ById lookups.
    ''' </summary>
    Private Shared ListAgendaTemplateIdNames As List(Of PseudoTuple(Of Integer, Integer, String)) 'ParentId,TemplateId,TemplateName
    ''' <summary>
    ''' Fills the cache from one load of all agenda templates so the per-parent lists can be
    ''' filtered in memory. If that load returns nothing, the field stays Nothing, this call returns
    ''' Nothing, and the next call tries again.
    ''' </summary>
    Private Shared Function GetListAgendaTemplateIdNames(provider As Provider) As List(Of PseudoTuple(Of Integer, Integer, String))
        'I GartaNiaObhectListValue<T>.ValueList had tid to load all AgendaTemplats based on the  many TemplateParenID setting. 
        'a lot of recursive DB requests would seem to be raised. Therefore we first load a memoryCash and refine it with the alternative method.

        If ListAgendaTemplateIdNames Is Nothing OrElse ListAgendaTemplateIdNames.Count = 0 Then
            Dim listHierarchy As GartaNiaObjectList(Of HierachyItems.HierarchyItem) = HierachyItems.Organization.OrganizationItem.LoadAllAgendaTemplates(provider) 'Cashed load
            If listHierarchy IsNot Nothing AndAlso listHierarchy.Count > 0 Then
                ListAgendaTemplateIdNames = New List(Of PseudoTuple(Of Integer, Integer, String))

                Dim pseudo As PseudoTuple(Of Integer, Integer, String)
                For Each organizationItem As HierachyItems.HierarchyItem In listHierarchy
                    pseudo = New PseudoTuple(Of Integer, Integer, String) With {
                        .T1Prop = organizationItem.ParentId,
                        .T2Prop = organizationItem.Id,
                        .T3Prop = organizationItem.DisplayName
                    }
                    ListAgendaTemplateIdNames.Add(pseudo)
                Next
            End If
        End If
        Return ListAgendaTemplateIdNames
    End Function
    ''' <summary>
    ''' Projects cached templates whose ParentId equals parentId into (TemplateId, Name) tuples. For
    ''' example, cached (-10, 42, "Minutes") with parentId -10 gives (42, "Minutes"). It returns
    ''' Nothing when the cache is empty and an empty list when nothing matches.
    ''' </summary>
    Private Shared Function GetAgendaTemplatesByParentId(provider As Provider, parentId As Integer) As List(Of PseudoTuple(Of Integer, String))
        Dim listHierarchy As List(Of PseudoTuple(Of Integer, Integer, String)) = GetListAgendaTemplateIdNames(provider) 'Normally only here as a dirty memestash which is based on the load version

        If listHierarchy Is Nothing OrElse listHierarchy.Count = 0 Then
            Return Nothing
        Else
            Dim listTemplatesByParentId As New List(Of PseudoTuple(Of Integer, String))

            Dim pseudo As PseudoTuple(Of Integer, String)
            For Each pseudoT As PseudoTuple(Of Integer, Integer, String) In listHierarchy
                If pseudoT.T1Prop = parentId Then
                    pseudo = New PseudoTuple(Of Integer, String) With {
                        .T1Prop = pseudoT.T2Prop,
                        .T2Prop = pseudoT.T3Prop
                    }
                    listTemplatesByParentId.Add(pseudo)
                End If
            Next
            Return listTemplatesByParentId
        End If
    End Function
    ''' <summary>
    ''' Looks up one template by its own id, T2Prop, whatever its parent. It returns a new
    ''' (TemplateId, Name) tuple, or Nothing when the cache is empty or holds no such id.
    ''' </summary>
    Friend Shared Function GetAgendaTemplatesPseudoTupleById(provider As Provider, id As Integer) As PseudoTuple(Of Integer, String)
        Dim listHierarchy As List(Of PseudoTuple(Of Integer, Integer, String)) = GetListAgendaTemplateIdNames(provider)

        If listHierarchy Is Nothing OrElse listHierarchy.Count = 0 Then
            Return Nothing
        Else
            Dim pseudoT As PseudoTuple(Of Integer, Integer, String) = listHierarchy.Where(Function(o) o.T2Prop = id).FirstOrDefault
            If pseudoT IsNot Nothing Then
                Return New PseudoTuple(Of Integer, String) With {
            .T1Prop = pseudoT.T2Prop,
            .T2Prop = pseudoT.T3Prop
        }
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads every file type on each call, with no cache, and maps each one to a (FileTypeId, Name)
    ''' tuple. Nothing is returned when no file types load.
    ''' </summary>
    Private Shared Function GetFileTypePseudoTuplesList(provider As Provider) As List(Of PseudoTuple(Of Integer, String))
        Dim listFileTypes As GartaNiaObjectList(Of FileType) = FileType.LoadAll(provider)

        If listFileTypes Is Nothing OrElse listFileTypes.Count = 0 Then
            Return Nothing
        Else
            Dim listPseudoTuples As New List(Of PseudoTuple(Of Integer, String))

            For Each fileType As FileType In listFileTypes
                Dim pseudoT As New PseudoTuple(Of Integer, String) With {
                    .T1Prop = fileType.FileTypeId,
                    .T2Prop = fileType.Name
                }
                listPseudoTuples.Add(pseudoT)
            Next
            Return listPseudoTuples
        End If
    End Function
    ''' <summary>
    ''' Loads the full file type tuple list again for each lookup and returns the first tuple with
    ''' the given FileTypeId, or Nothing.
    ''' </summary>
    Friend Shared Function GetFileTypePseudoTupleById(provider As Provider, id As Integer) As PseudoTuple(Of Integer, String)
        Dim listFileTypes As List(Of PseudoTuple(Of Integer, String)) = GetFileTypePseudoTuplesList(provider)


        If listFileTypes Is Nothing OrElse listFileTypes.Count = 0 Then
            Return Nothing
        Else
            Return listFileTypes.Where(Function(o) o.T1Prop = id).FirstOrDefault
        End If
    End Function

    ''' <summary>
    ''' Uses Any accessibility, so this list can contain document types that the RegularDocuments
    ''' and DocumentRegistrations loads in ValueList leave out.
    ''' </summary>
    Private Shared Function GetDocumentTypePseudoTuplesList(provider As Provider) As List(Of PseudoTuple(Of Integer, String))
        Dim listDocumentTypes As GartaNiaObjectList(Of DocumentType) = DocumentType.LoadAllGeneral(provider, DocumentTypeAccessibility.Any)

        If listDocumentTypes Is Nothing OrElse listDocumentTypes.Count = 0 Then
            Return Nothing
        Else
            Dim listPseudoTuples As New List(Of PseudoTuple(Of Integer, String))

            For Each documentType As DocumentType In listDocumentTypes
                Dim pseudoT As New PseudoTuple(Of Integer, String) With {
                    .T1Prop = documentType.DocumentTypeId,
                    .T2Prop = documentType.Name
                }
                listPseudoTuples.Add(pseudoT)
            Next
            Return listPseudoTuples
        End If
    End Function
    ''' <summary>
    ''' Resolves a stored DocumentTypeId to its (Id, Name) tuple by reloading the full list, and
    ''' returns Nothing when the id is missing or nothing loads.
    ''' </summary>
    Friend Shared Function GetDocumentTypePseudoTupleById(provider As Provider, id As Integer) As PseudoTuple(Of Integer, String)
        Dim pseudoTlist As List(Of PseudoTuple(Of Integer, String)) = GetDocumentTypePseudoTuplesList(provider)

        If pseudoTlist Is Nothing OrElse pseudoTlist.Count = 0 Then
            Return Nothing
        Else
            Dim pseudoT As PseudoTuple(Of Integer, String) = pseudoTlist.Where(Function(o) o.T1Prop = id).FirstOrDefault
            Return pseudoT
        End If
    End Function

    ''' <summary>
    ''' Lists (ReportId, ReportName) for report headers whose TableId matches, or for all headers
    ''' when tableId is AllTables. With no current license it returns an empty list.
    ''' </summary>
    Private Shared Function GetListReportIdAndReportNamesByTableId(provider As Provider, tableId As Enums.TableId, ByRef licenseServerError As String) As List(Of PseudoTuple(Of Integer, String))
        Try
            Dim currentLicense As License.License = Settings.SharedLicense(provider)
            Dim listPseudoTuples As New List(Of PseudoTuple(Of Integer, String))
            If Not currentLicense Is Nothing Then
                Dim installationId As Integer = Values.GetInstallationId(provider)

                ' licenseServerError is passed on by reference, so anything the header load writes
                ' to it reaches this function's caller.
                Dim allReportHeaders As GartaNiaObjectList(Of Report) = Report.AllReportHeadersCashe(provider, installationId, licenseServerError)
                If allReportHeaders IsNot Nothing AndAlso allReportHeaders.Count > 0 Then
                    Dim pseudoT As PseudoTuple(Of Integer, String)
                    For Each report As Report In allReportHeaders
                        ' AllTables works as a wildcard, so GetReportPseudoTupleById can find a
                        ' report from any table with a single call.
                        If tableId = TableId.AllTables Or tableId = report.TableId Then
                            pseudoT = New PseudoTuple(Of Integer, String) With {
                            .T1Prop = report.ReportId,
                            .T2Prop = report.ReportName
                            }
                            listPseudoTuples.Add(pseudoT)
                        End If
                    Next
                End If
            End If
            ' If any step throws, the empty Catch lets control fall out of the function, which in
            ' Visual Basic returns Nothing. The callers check for Nothing.
            Return listPseudoTuples
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Searches the reports of all tables, not only NumberSeries, so an id is found whatever table
    ''' its report belongs to.
    ''' </summary>
    Friend Shared Function GetReportPseudoTupleById(provider As Provider, id As Integer) As PseudoTuple(Of Integer, String)
        Dim licenseServerError As String = "" 'The pêseudoTupleList is also used in MS
        Dim pseudoTlist As List(Of PseudoTuple(Of Integer, String)) = GetListReportIdAndReportNamesByTableId(provider, Enums.TableId.AllTables, licenseServerError)

        If pseudoTlist Is Nothing OrElse pseudoTlist.Count = 0 Then
            Return Nothing
        Else
            Dim pseudoT As PseudoTuple(Of Integer, String) = pseudoTlist.Where(Function(o) o.T1Prop = id).FirstOrDefault
            Return pseudoT
        End If
    End Function

    ''' <summary>
    ''' Resolves the message a setting names at the given level. A value of 0 or less gives Nothing.
    ''' 10000 switches to the admin value, so a user value of 10000 with admin value 7 loads message
    ''' 7, while an admin value of 0 gives Nothing.
    ''' </summary>
    Public Shared Function GetDefaultEmailMessage(provider As Provider, setting As SettingEnum, typeSetting As TypeSetting) As SigningMessage
        Dim configuredSetting As Setting = Settings.AllSettings(setting)

        ' Only a setting whose value is a GartaNiaObjectListValue(Of SigningMessage) can name a
        ' message, so any other setting gives Nothing.
        If configuredSetting Is Nothing OrElse configuredSetting.Value Is Nothing OrElse TypeOf configuredSetting.Value IsNot GartaNiaObjectListValue(Of Signing.SigningMessage) Then
            Return Nothing
        End If

        Dim value As GartaNiaObjectListValue(Of Signing.SigningMessage) = TryCast(configuredSetting.Value, GartaNiaObjectListValue(Of Signing.SigningMessage))
        If value Is Nothing Then
            Return Nothing
        End If

        ' onlyForComboboxPref is False here, so an empty string reads as 0, and the 10000 branch
        ' is taken only when 10000 is the stored value itself.
        Dim id As Integer = value.Value(typeSetting, False)

        If id <= 0 Then
            Return Nothing
        End If

        If id = 10000 Then  'Santinel value
            id = value.Value(TypeSetting.AdminSetting, False)
            If id <= 0 Then
                Return Nothing
            End If
        End If

        ' Only a positive id reaches LoadById, taken from the requested level or, after the 10000
        ' fallback, from the admin level.
        Return Signing.SigningMessage.LoadById(provider, id)
    End Function
    ''' <summary>
    ''' Returns the admin-level message id, or -1 when the setting is missing, holds another value
    ''' type, or its id is 0 or less. ValueList uses the result so that a disabled default message
    ''' stays in the list.
    ''' </summary>
    Private Shared Function GetDefaultEmailMessageId(provider As Provider, setting As SettingEnum) As Integer
        Dim configuredSetting As Setting = Settings.AllSettings(setting)

        If configuredSetting Is Nothing OrElse configuredSetting.Value Is Nothing OrElse TypeOf configuredSetting.Value IsNot GartaNiaObjectListValue(Of Signing.SigningMessage) Then
            Return -1
        End If

        Dim value As GartaNiaObjectListValue(Of Signing.SigningMessage) = TryCast(configuredSetting.Value, GartaNiaObjectListValue(Of Signing.SigningMessage))
        If value Is Nothing Then
            Return -1
        End If

        ' Always reads the admin level, whatever level the caller is working with.
        Dim id As Integer = value.Value(TypeSetting.AdminSetting, False)

        If id <= 0 Then
            Return -1
        End If

        Return id
    End Function

End Class
End Namespace
