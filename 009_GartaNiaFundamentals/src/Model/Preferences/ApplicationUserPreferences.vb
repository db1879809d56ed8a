' Holds one user's application-wide interface preferences and turns them into and out of a single
' XML string kept in the inherited Xml property. PackXml writes each preference as an attribute of
' one element nested under an "object" root. UnPackXml reads those attributes back, putting in
' fallback values for attributes that older or partial documents lack. Several dialogs keep a list
' of FormState entries, one per screen resolution; each has a Get/Set pair that looks up or
' creates the entry for the current resolution. Create builds fresh preferences for a given screen
' size, and LoadByUserIdNew fetches the stored set for a user through the provider.
Imports System.Drawing
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.SerializableObject

Namespace Model.Preferences
  ''' <summary>
  ''' Every property has a backing value that is set before any load, so a freshly constructed
  ''' instance is usable without UnPackXml; UnPackXml then overwrites only what the stored XML and
  ''' its fallbacks supply.
  ''' </summary>
  Public Class ApplicationUserPreferences
    Inherits UserPreferences

#Region "Properties"
    ''' <summary>
    ''' Read back in UnPackXml as an integer cast to this enum, so the member order fixes the stored
    ''' meaning: Blue is 0, Black is 1, Silver is 2. Reordering members would remap saved
    ''' preferences.
    ''' </summary>
    Public Enum ColorSchemes
      Blue
      Black
      Silver
    End Enum

    ''' <summary>
    ''' Left at Blue, the zero member, until UnPackXml assigns it. UnPackXml reads "colorScheme"
    ''' without first checking that the attribute exists.
    ''' </summary>
    Public Property ColorScheme As ColorSchemes

    ''' <summary>
    ''' All four ribbon flags start True. UnPackXml reads them inside one Try that swallows errors,
    ''' so if one read fails, the flags after it keep their current values while the ones before it
    ''' keep what was loaded.
    ''' </summary>
    Private _RibbonExpanded As Boolean = True
    Public Property RibbonExpanded() As Boolean
      Get
        Return _RibbonExpanded
      End Get
      Set(ByVal value As Boolean)
        _RibbonExpanded = value
      End Set
    End Property
    Private _AdministrationExplorer_RibbonExpanded As Boolean = True
    Public Property AdministrationExplorer_RibbonExpanded() As Boolean
      Get
        Return _AdministrationExplorer_RibbonExpanded
      End Get
      Set(ByVal value As Boolean)
        _AdministrationExplorer_RibbonExpanded = value
      End Set
    End Property
    Private _MetaFormsExplorer_RibbonExpanded As Boolean = True
    Public Property MetaFormsExplorer_RibbonExpanded() As Boolean
      Get
        Return _MetaFormsExplorer_RibbonExpanded
      End Get
      Set(ByVal value As Boolean)
        _MetaFormsExplorer_RibbonExpanded = value
      End Set
    End Property
    Private _TemplateExplorer_RibbonExpanded As Boolean = True
    Public Property TemplateExplorer_RibbonExpanded() As Boolean
      Get
        Return _TemplateExplorer_RibbonExpanded
      End Get
      Set(ByVal value As Boolean)
        _TemplateExplorer_RibbonExpanded = value
      End Set
    End Property
    ''' <summary>
    ''' UnPackXml assigns this from "pathToContractFile" on every load with no presence check,
    ''' unlike most string settings further down.
    ''' </summary>
    Public Property PathToContractFile As String
    ''' <summary>
    ''' Nothing until UnPackXml assigns it or a caller does. PackXml skips the "userSettings" data
    ''' when it is Nothing, and Debug_GetSettingsInfo returns an empty string in that case.
    ''' </summary>
    Dim _UserSettings As GartaNiaDictionary(Of SettingEnum, Value)
    Public Property UserSettings() As GartaNiaDictionary(Of SettingEnum, Value)
      Get
        Return _UserSettings
      End Get
      Set(ByVal value As GartaNiaDictionary(Of SettingEnum, Value))
        _UserSettings = value
      End Set
    End Property

    Public Property DocumentViewId As Integer

    ''' <summary>
    ''' LastSelectedExplorerViewId, DocumentViewId and FileViewId are loaded together with PCName
    ''' inside one Try. A failure part way through keeps the values already read and clears PCName
    ''' to String.Empty.
    ''' </summary>
    Dim _LastSelectedExplorerViewId As Integer = 0
    Public Property LastSelectedExplorerViewId() As Integer
      Get
        Return _LastSelectedExplorerViewId
      End Get
      Set(ByVal value As Integer)
        _LastSelectedExplorerViewId = value
      End Set
    End Property

    Dim _FileViewId As Integer
    Public Property FileViewId() As Integer
      Get
        Return _FileViewId
      End Get
      Set(ByVal value As Integer)
        _FileViewId = value
      End Set
    End Property

    Public Property PCName As String

    Dim _OutlookPanelWidth As Integer
    Public Property OutlookPanelWidth As Integer
      Get
        ' A stored 0 reads as 300, so callers never see a zero width. Because PackXml saves the
        ' getter's result, an unset width is written out as 300. When the attribute is missing,
        ' UnPackXml assigns 269 instead.
        Return System.Convert.ToInt32(If(_OutlookPanelWidth <> 0, _OutlookPanelWidth, 300))
      End Get
      Set(ByVal value As Integer)
        _OutlookPanelWidth = value
      End Set
    End Property


    ''' <summary>
    ''' Starts at 0 by 0, but UnPackXml replaces it with 1100 by 700 when
    ''' "createDocumentFromTemplateSize" is absent. PackXml stores it as "width,height", for example
    ''' "1100,700".
    ''' </summary>
    Dim _CreateDocumentFromTemplate As New Size(0, 0)

    Public Property CreateDocumentFromTemplate As Size
      Get
        Return _CreateDocumentFromTemplate
      End Get
      Set(ByVal value As Size)
        _CreateDocumentFromTemplate = value
      End Set
    End Property

    ''' <summary>
    ''' Navigation pane layout XML used by UnPackXml when "mainNavigationPaneLayoutDefinition" is
    ''' missing. It lists seven items, indexes 0 to 6, all visible, and only the first is checked.
    ''' </summary>
    Public Const DEFAULT_LAYOUT_DEFINITION As String =
    "<navbarlayout><navigationbar height=""277"">" &
    "<item index=""0"" name=""OrganizationButtonItem"" visible=""true"" checked=""true"" />" &
    "<item index=""1"" name=""AddressBookButtonItem"" visible=""true"" checked=""false"" />" &
    "<item index=""2"" name=""JournalButtonItem"" visible=""true"" checked=""false"" />" &
    "<item index=""3"" name=""SearchButtonItem"" visible=""true"" checked=""false"" />" &
    "<item index=""4"" name=""TaskButtonItem"" visible=""true"" checked=""false"" />" &
    "<item index=""5"" name=""MailListButtonItem"" visible=""true"" checked=""false"" />" &
    "<item index=""6"" name=""EPButtonItem"" visible=""true"" checked=""false"" />" &
    "</navigationbar></navbarlayout>"

    ''' <summary>
    ''' Create compares the screen size it is given against these two values. Only an exact 1024 by
    ''' 768 match presets the main window and the administration explorer to that size.
    ''' </summary>
    Public Const MINIMUM_SUPPORTED_SCREEN_WIDTH As Integer = 1024
    Public Const MINIMUM_SUPPORTED_SCREEN_HEIGHT As Integer = 768

    ''' <summary>
    ''' Nothing on a fresh instance. After UnPackXml it always has a value: either the stored string
    ''' or DEFAULT_LAYOUT_DEFINITION.
    ''' </summary>
    Public Property MainNavigationPaneLayoutDefinition As String

    ''' <summary>
    ''' Stored as CInt(Style), so each member's position is its saved value: Office2007Black is 0
    ''' and Office2016 is 12. Inserting or reordering members changes how existing saved preferences
    ''' load.
    ''' </summary>
    Public Enum OfficeStyle
      Office2007Black
      Office2007Blue
      Office2007Silver
      Office2007VistaGlass
      Office2010Silver
      Windows7Blue
      Office2010Blue
      Office2010Black
      VisualStudio2010Blue
      Metro
      VisualStudio2012Light
      VisualStudio2012Dark
      Office2016
    End Enum
    ''' <summary>
    ''' A fresh instance uses Office2016. UnPackXml instead picks Office2010Silver when the XML has
    ''' no "style" attribute, so loaded and fresh defaults differ.
    ''' </summary>
    Dim _Style As OfficeStyle = OfficeStyle.Office2016

    Public Property Style() As OfficeStyle
      Get
        Return _Style
      End Get
      Set(ByVal value As OfficeStyle)
        _Style = value
      End Set
    End Property

    ''' <summary>
    ''' Starts at the EmptyColor fallback. StyleColorString's setter returns it to that fallback
    ''' whenever the stored text is missing or too short.
    ''' </summary>
    Dim _StyleColor As Color = EmptyColor
    Public Property StyleColor() As Color
      Get
        Return _StyleColor
      End Get
      Set(ByVal value As Color)
        _StyleColor = value
      End Set
    End Property

    ''' <summary>
    ''' Carries StyleColor through PackXml and UnPackXml as "A|R|G|B" decimal text. For example,
    ''' alpha 255, red 10, green 20, blue 30 becomes "255|10|20|30". Being Private, it is reachable
    ''' only inside this class.
    ''' </summary>
    Private Property StyleColorString() As String
      Get
        Return StyleColor.A & "|" & StyleColor.R.ToString & "|" & StyleColor.G.ToString & "|" & StyleColor.B.ToString
      End Get
      Set(ByVal value As String)
        ' A null or empty string sets the fallback color rather than throwing.
        If Not String.IsNullOrEmpty(value) Then
          ' Text that cannot be converted by CInt throws here. During UnPackXml, that exception
          ' reaches the outer Catch, which logs and rethrows it.
          Dim values = value.Split("|")

          ' Needs at least four parts and uses only the first four. "255|10|20|30|99" gives the
          ' same color as "255|10|20|30", while "10|20|30" gives the fallback.
          If values.Length >= 4 Then
            _StyleColor = Color.FromArgb(CInt(values(0)), CInt(values(1)), CInt(values(2)), CInt(values(3)))
          Else
            _StyleColor = EmptyColor
          End If
        Else
          _StyleColor = EmptyColor
        End If
      End Set
    End Property

    Public ReadOnly Property IsColorEmpty As Boolean
      Get
        ' True only when alpha, red, green and blue are all 0. The EmptyColor fallback has alpha
        ' 255, so it does not count as empty here.
        Return StyleColor.A = 0 And StyleColor.R = 0 And StyleColor.G = 0 And StyleColor.B = 0
      End Get

    End Property

    ''' <summary>
    ''' Builds a new opaque color on each call. Both the field initialiser and StyleColorString use
    ''' it as the color for missing or unreadable stored text.
    ''' </summary>
    Private ReadOnly Property EmptyColor As Color
      Get
        Return Color.FromArgb(255, 31, 73, 125)
      End Get
    End Property

    ''' <summary>
    ''' Holds -1 until Create presets it for a 1024 by 768 screen or UnPackXml finds
    ''' "gartaNiaWidth". A missing attribute leaves the current value unchanged.
    ''' </summary>
    Dim _GartaNiaWidth As Integer = -1

    Public Property GartaNiaWidth() As Integer
      Get
        Return _GartaNiaWidth
      End Get
      Set(ByVal value As Integer)
        _GartaNiaWidth = value
      End Set
    End Property

    Dim _GartaNiaHeight As Integer = -1
    Public Property GartaNiaHeight() As Integer
      Get
        Return _GartaNiaHeight
      End Get
      Set(ByVal value As Integer)
        _GartaNiaHeight = value
      End Set
    End Property

    ''' <summary>
    ''' Zero is FormWindowState.Normal in Windows Forms, so every window state field declared "= 0"
    ''' starts out Normal. PackXml stores it as CInt and UnPackXml casts the integer back.
    ''' </summary>
    Dim _GartaNiaWindowState As FormWindowState = 0
    Public Property GartaNiaWindowState() As FormWindowState
      Get
        Return _GartaNiaWindowState
      End Get
      Set(ByVal value As FormWindowState)
        _GartaNiaWindowState = value
      End Set
    End Property

    ''' <summary>
    ''' Starts at the zero value of DocumentCheckInOption. UnPackXml changes it only when
    ''' "checkInLastUsersChoice" is present, and the same applies to
    ''' UploadNewVersionInLastUsersChoice.
    ''' </summary>
    Dim _CheckInLastUsersChoice As DocumentCheckInOption
    Public Property CheckInLastUsersChoice() As DocumentCheckInOption
      Get
        Return _CheckInLastUsersChoice
      End Get
      Set(ByVal value As DocumentCheckInOption)
        _CheckInLastUsersChoice = value
      End Set
    End Property

    Dim _UploadNewVersionInLastUsersChoice As DocumentCheckInOption
    Public Property UploadNewVersionInLastUsersChoice() As DocumentCheckInOption
      Get
        Return _UploadNewVersionInLastUsersChoice
      End Get
      Set(ByVal value As DocumentCheckInOption)
        _UploadNewVersionInLastUsersChoice = value
      End Set
    End Property

    Dim _WorkflowActivityLogGroupedViewEnabled As Boolean
    Public Property WorkflowActivityLogGroupedViewEnabled() As Boolean
      Get
        Return _WorkflowActivityLogGroupedViewEnabled
      End Get
      Set(ByVal value As Boolean)
        _WorkflowActivityLogGroupedViewEnabled = value
      End Set
    End Property


    ''' <summary>
    ''' Starts at 5. A missing "slideShowTimerInterval" keeps whatever value the instance already
    ''' has, so 5 stays on a fresh instance.
    ''' </summary>
    Dim _SlideShowTimerInterval As Integer = 5

    Public Property SlideShowTimerInterval() As Integer
      Get
        Return _SlideShowTimerInterval
      End Get
      Set(ByVal value As Integer)
        _SlideShowTimerInterval = value
      End Set
    End Property

    Dim _PlaySlideShowInLoop As Boolean = False

    Public Property PlaySlideShowInLoop() As Boolean
      Get
        Return _PlaySlideShowInLoop
      End Get
      Set(ByVal value As Boolean)
        _PlaySlideShowInLoop = value
      End Set
    End Property

    ''' <summary>
    ''' Starts at TermStructure. PackXml saves it as an integer and UnPackXml casts it back without
    ''' checking that the integer names a defined member.
    ''' </summary>
    Dim _SlideShowType As SlideShowType = GartaNia.Fundamentals.Enums.SlideShowType.TermStructure

    Public Property SlideShowType() As SlideShowType
      Get
        Return _SlideShowType
      End Get
      Set(ByVal value As SlideShowType)
        _SlideShowType = value
      End Set
    End Property

    Dim _PictureExplorerDisplayIconType As Client.UserInterface.PictureExplorerDisplayIconType
    Public Property PictureExplorerDisplayIconType() As Client.UserInterface.PictureExplorerDisplayIconType
      Get
        Return _PictureExplorerDisplayIconType
      End Get
      Set(ByVal value As Client.UserInterface.PictureExplorerDisplayIconType)
        _PictureExplorerDisplayIconType = value
      End Set
    End Property

    ''' <summary>
    ''' Starts at 0 on a fresh instance. UnPackXml turns both a missing attribute and a stored 0
    ''' into 1, so after a load the opacity is never 0.
    ''' </summary>
    Public Property SearchWindowOpacity As Double
    ''' <summary>
    ''' After a load, each of the four search window coordinates is either the stored value or 0,
    ''' which UnPackXml sets explicitly when the attribute is missing.
    ''' </summary>
    Public Property SearchWindowPositionX As Integer
    Public Property SearchWindowPositionY As Integer
    Public Property AddressBookSearchWindowPositionX As Integer
    Public Property AddressBookSearchWindowPositionY As Integer


    Public Property PicasaDefaultEmail As String

    ''' <summary>
    ''' The designer starts at 250 for the property panel, 250 for the toolbox and 1046 by 714 for
    ''' the form. UnPackXml writes the same numbers back when the matching attributes are missing.
    ''' </summary>
    Dim _DesignerPropertyWidth As Integer = 250

    Public Property DesignerPropertyWidth As Integer
      Get
        Return _DesignerPropertyWidth
      End Get
      Set(ByVal value As Integer)
        _DesignerPropertyWidth = value
      End Set
    End Property


    Dim _DesignerToolboxWidth As Integer = 250
    Public Property DesignerToolboxWidth As Integer
      Get
        Return _DesignerToolboxWidth
      End Get
      Set(ByVal value As Integer)
        _DesignerToolboxWidth = value
      End Set
    End Property

    Dim _DesignerFormWidth As Integer = 1046

    Public Property DesignerFormWidth As Integer
      Get
        Return _DesignerFormWidth
      End Get
      Set(ByVal value As Integer)
        _DesignerFormWidth = value
      End Set
    End Property

    Dim _DesignerFormHeight As Integer = 714
    Public Property DesignerFormHeight As Integer
      Get
        Return _DesignerFormHeight
      End Get
      Set(ByVal value As Integer)
        _DesignerFormHeight = value
      End Set
    End Property

    ''' <summary>
    ''' Only replaced when "designerWindowState" is present; otherwise the current state stays.
    ''' </summary>
    Dim _DesignerWindowState As FormWindowState = 0

    Public Property DesignerWindowState() As FormWindowState
      Get
        Return _DesignerWindowState
      End Get
      Set(ByVal value As FormWindowState)
        _DesignerWindowState = value
      End Set
    End Property

    ''' <summary>
    ''' Starts at 1200 by 700. UnPackXml restores those numbers when the attributes are missing,
    ''' while a missing "reportManagerWindowState" keeps the current state.
    ''' </summary>
    Dim _ReportManagerFormWidth As Integer = 1200
    Public Property ReportManagerFormWidth As Integer
      Get
        Return _ReportManagerFormWidth
      End Get
      Set(ByVal value As Integer)
        _ReportManagerFormWidth = value
      End Set
    End Property

    Dim _ReportManagerFormHeight As Integer = 700

    Public Property ReportManagerFormHeight As Integer
      Get
        Return _ReportManagerFormHeight
      End Get
      Set(ByVal value As Integer)
        _ReportManagerFormHeight = value
      End Set
    End Property

    Dim _ReportManagerWindowState As FormWindowState = 0
    Public Property ReportManagerWindowState() As FormWindowState
      Get
        Return _ReportManagerWindowState
      End Get
      Set(ByVal value As FormWindowState)
        _ReportManagerWindowState = value
      End Set
    End Property

    ''' <summary>
    ''' Kept as opaque text here; this class neither splits nor checks it. UnPackXml resets it to an
    ''' empty string when the attribute is absent.
    ''' </summary>
    Dim _ReportDataGridColumnsWidths As String = ""
    Public Property ReportDataGridColumnsWidths As String
      Get
        Return _ReportDataGridColumnsWidths
      End Get
      Set(ByVal value As String)
        _ReportDataGridColumnsWidths = value
      End Set
    End Property

    ''' <summary>
    ''' 0 on a fresh instance, but UnPackXml assigns 1 when "invoiceTreeSelectedStatus" is missing,
    ''' so a loaded default differs from a constructed one.
    ''' </summary>
    Public Property InvoiceTreeSelectedStatus As Integer

    ''' <summary>
    ''' Stored as the attribute "officeIntegrationPhrasesTreeExpandedNodesIDs", which drops the
    ''' underscore of the property name. Loading resets it to an empty string when the attribute is
    ''' missing.
    ''' </summary>
    Dim _OfficeIntegration_PhrasesTreeExpandedNodesIDs As String = ""
    Public Property OfficeIntegration_PhrasesTreeExpandedNodesIDs As String
      Get
        Return _OfficeIntegration_PhrasesTreeExpandedNodesIDs
      End Get
      Set(ByVal value As String)
        _OfficeIntegration_PhrasesTreeExpandedNodesIDs = value
      End Set
    End Property

    Dim _AddinImportEmailDocExplorerSortOrder As String = ""
    Public Property AddinImportEmailDocExplorerSortOrder As String
      Get
        Return _AddinImportEmailDocExplorerSortOrder
      End Get
      Set(ByVal value As String)
        _AddinImportEmailDocExplorerSortOrder = value
      End Set
    End Property

    ''' <summary>
    ''' The two address book filters start at All and go through PackXml and UnPackXml as integers.
    ''' </summary>
    Dim _ABUserTypeFilterValue As UserTypeFilter = UserTypeFilter.All
    Public Property ABUserTypeFilterValue As UserTypeFilter
      Get
        Return _ABUserTypeFilterValue
      End Get
      Set(ByVal value As UserTypeFilter)
        _ABUserTypeFilterValue = value
      End Set
    End Property

    Dim _ABUserStatusValue As UserStatusFilter = UserStatusFilter.All
    Public Property ABUserStatusValue As UserStatusFilter
      Get
        Return _ABUserStatusValue
      End Get
      Set(ByVal value As UserStatusFilter)
        _ABUserStatusValue = value
      End Set
    End Property

    ''' <summary>
    ''' Starts at -1, and UnPackXml sets it back to -1 when the attribute is missing.
    ''' </summary>
    Dim _DocumentRegistrationDocumentType As Integer = -1

    Public Property DocumentRegistrationDocumentType As Integer
      Get
        Return _DocumentRegistrationDocumentType
      End Get
      Set(ByVal value As Integer)
        _DocumentRegistrationDocumentType = value
      End Set
    End Property

    ''' <summary>
    ''' Auto-properties with initialisers. UnPackXml resets each of them to these same values
    ''' (Normal, True) when its attribute is absent.
    ''' </summary>
    Public Property InvoiceRecognitionFormState As FormWindowState = 0

    Public Property InvoiceRecognitionFormRibbonExpanded As Boolean = True

    ''' <summary>
    ''' Width and height start at -1, and UnPackXml restores -1 when either attribute is missing.
    ''' </summary>
    Dim _InvoiceRecognitionFormWidth As Integer = -1
    Dim _InvoiceRecognitionFormHeight As Integer = -1

    Public Property InvoiceRecognitionFormWidth As Integer
      Get
        Return _InvoiceRecognitionFormWidth
      End Get
      Set(value As Integer)
        _InvoiceRecognitionFormWidth = value
      End Set
    End Property

    Public Property InvoiceRecognitionFormHeight As Integer
      Get
        Return _InvoiceRecognitionFormHeight
      End Get
      Set(value As Integer)
        _InvoiceRecognitionFormHeight = value
      End Set
    End Property


    ''' <summary>
    ''' Both start False and change only when their attributes are present during a load.
    ''' </summary>
    Public Property DoNotShowCheckOutWarning As Boolean = False
    Public Property DoNotShowOneNoteSyncronizationWarning As Boolean = False

    ''' <summary>
    ''' Starts at FileSearchTemplate. The setter below refuses None, so None can never be stored or
    ''' saved.
    ''' </summary>
    Dim _SearchSelectedTab As SearchCriteriaType = SearchCriteriaType.FileSearchTemplate
    Public Property SearchSelectedTab As SearchCriteriaType
      Get
        Return _SearchSelectedTab
      End Get
      Set(ByVal value As SearchCriteriaType)
        ' A None assignment is silently dropped, including one loaded from XML, and the previous
        ' tab stays. For example, loading a saved None leaves FileSearchTemplate on a fresh
        ' instance.
        If value <> SearchCriteriaType.None Then
          _SearchSelectedTab = value
        End If
      End Set
    End Property

    ''' <summary>
    ''' Starts at SentDateConversations and is kept as an integer in the XML.
    ''' </summary>
    Dim _EmailGroup As EmailGroupType = EmailGroupType.SentDateConversations
    Public Property EmailGroup() As EmailGroupType
      Get
        Return _EmailGroup
      End Get
      Set(ByVal value As EmailGroupType)
        _EmailGroup = value
      End Set
    End Property

    ''' <summary>
    ''' Saved and loaded under the attribute name "SPREADSHEETCOMPAREPath", in upper case unlike the
    ''' other keys. A missing attribute leaves it Nothing on a fresh instance.
    ''' </summary>
    Public Property SPREADSHEETCOMPAREPath As String

    ''' <summary>
    ''' Sort column index starts at 1 and sort direction at False. Each is replaced only when its
    ''' attribute is present.
    ''' </summary>
    Dim _SelectContactFromSortColumnIndex As Integer = 1
    Public Property SelectContactFromSortColumnIndex As Integer
      Get
        Return _SelectContactFromSortColumnIndex
      End Get
      Set(ByVal value As Integer)
        _SelectContactFromSortColumnIndex = value
      End Set
    End Property

    Dim _SelectContactFromSortDirection As Boolean = False
    Public Property SelectContactFromSortDirection As Boolean
      Get
        Return _SelectContactFromSortDirection
      End Get
      Set(ByVal value As Boolean)
        _SelectContactFromSortDirection = value
      End Set
    End Property

    ''' <summary>
    ''' Shared by the document and file front-page settings and saved as the member's position:
    ''' ShowMRU is 0 and ShowFavourites is 7. Reordering members would change how stored choices
    ''' load.
    ''' </summary>
    Public Enum FrontPageView
      ShowMRU
      ShowMFU
      MyDrafts
      MyCheckedOut
      DocumentFormat
      MyCases
      DepartmentCases
      ShowFavourites
    End Enum

    Dim _ActiveDocumentFrontPageView As FrontPageView = FrontPageView.ShowMRU

    ''' <summary>
    ''' The only property whose setter changes another setting. Any view other than DocumentFormat
    ''' clears ActiveDocumentFrontPageFormat.
    ''' </summary>
    Public Property ActiveDocumentFrontPageView As FrontPageView
      Get
        Return _ActiveDocumentFrontPageView
      End Get
      Set(ByVal value As FrontPageView)
        ' For example, switching to MyDrafts empties the format, while setting DocumentFormat
        ' keeps whatever format string is already there.
        If value <> ApplicationUserPreferences.FrontPageView.DocumentFormat Then
          _ActiveDocumentFrontPageFormat = String.Empty
        End If

        _ActiveDocumentFrontPageView = value
      End Set
    End Property
    ''' <summary>
    ''' Only meaningful alongside the DocumentFormat view. Setting ActiveDocumentFrontPageView to
    ''' any other view wipes it, so callers must set the view first and the format second.
    ''' </summary>
    Dim _ActiveDocumentFrontPageFormat As String = String.Empty

    Public Property ActiveDocumentFrontPageFormat As String
      Get
        Return _ActiveDocumentFrontPageFormat
      End Get
      Set(ByVal value As String)
        _ActiveDocumentFrontPageFormat = value
      End Set
    End Property

    ''' <summary>
    ''' Unlike the document view, changing this view does not touch any format string.
    ''' </summary>
    Dim _ActiveFileFrontPageView As FrontPageView = FrontPageView.ShowMRU

    Public Property ActiveFileFrontPageView As FrontPageView
      Get
        Return _ActiveFileFrontPageView
      End Get
      Set(ByVal value As FrontPageView)
        _ActiveFileFrontPageView = value
      End Set
    End Property

    ''' <summary>
    ''' Width and height start at -1. Create presets them to 1024 by 768 for that exact screen size,
    ''' and UnPackXml overwrites them only when their attributes are present.
    ''' </summary>
    Dim _AdministrationExplorerWidth As Integer = -1

    Public Property AdministrationExplorerWidth As Integer
      Get
        Return _AdministrationExplorerWidth
      End Get
      Set(ByVal value As Integer)
        _AdministrationExplorerWidth = value
      End Set
    End Property

    Dim _AdministrationExplorerHeight As Integer = -1

    Public Property AdministrationExplorerHeight As Integer
      Get
        Return _AdministrationExplorerHeight
      End Get
      Set(ByVal value As Integer)
        _AdministrationExplorerHeight = value
      End Set
    End Property

    ''' <summary>
    ''' An Integer starting at 1, with no conversion or range rule in this class.
    ''' </summary>
    Dim _WasOnPrimaryScreen As Integer = 1
    Public Property WasOnPrimaryScreen As Integer
      Get
        Return _WasOnPrimaryScreen
      End Get
      Set(ByVal value As Integer)
        _WasOnPrimaryScreen = value
      End Set
    End Property

    Dim _AdministrationExplorerWindowState As FormWindowState = 0

    Public Property AdministrationExplorerWindowState() As FormWindowState
      Get
        Return _AdministrationExplorerWindowState
      End Get
      Set(ByVal value As FormWindowState)
        _AdministrationExplorerWindowState = value
      End Set
    End Property

    ''' <summary>
    ''' Backing list for the Property Manager form states, one FormState per screen resolution. It
    ''' is created lazily by the property getter below.
    ''' </summary>
    Dim _PropertyManagerFormStates As GartaNiaObjectList(Of FormState)

    Public Property PropertyManagerFormStates() As GartaNiaObjectList(Of FormState)
      Get
        ' Creating the list on first access means callers, including
        ' SetCurrentPropertyManagerFormState, never receive Nothing. It also means that reading
        ' the property allocates an empty list.
        If _PropertyManagerFormStates Is Nothing Then
          _PropertyManagerFormStates = New GartaNiaObjectList(Of FormState)
        End If

        Return _PropertyManagerFormStates
      End Get

      Private Set(value As GartaNiaObjectList(Of FormState))
        _PropertyManagerFormStates = value
      End Set
    End Property

    ''' <summary>
    ''' Finds the entry whose Id equals FormState.GetCurrentScreenResolutionId. It returns Nothing
    ''' when the list is empty or nothing matches, and the first match when several share an Id.
    ''' </summary>
    Public Function GetCurrentPropertyManagerFormState() As FormState
      Dim currentFormState As FormState
      Dim screenResolutionId As String = FormState.GetCurrentScreenResolutionId

      ' With an empty list the lookup is skipped and currentFormState keeps its default of
      ' Nothing, so the function returns Nothing.
      If Me.PropertyManagerFormStates IsNot Nothing AndAlso Me.PropertyManagerFormStates.Count > 0 Then
        currentFormState = Me.PropertyManagerFormStates.Where(Function(o) o.Id = screenResolutionId).FirstOrDefault
      End If

      Return currentFormState
    End Function

    ''' <summary>
    ''' Saves the dialog's size, window state and position for the current screen resolution. It
    ''' updates the existing entry when one is found and otherwise creates and appends a new one.
    ''' </summary>
    Public Sub SetCurrentPropertyManagerFormState(formWidth As Integer, formHeight As Integer,
                                                  formWindowsState As FormWindowState, formLocation_X As Integer, formLocation_Y As Integer)
      Dim currentFormState As FormState

      currentFormState = GetCurrentPropertyManagerFormState()

      ' A new entry records the current screen bounds. An existing entry keeps the ScreenHeight
      ' and ScreenWidth it was created with.
      If currentFormState Is Nothing Then
        currentFormState = New FormState()
        Dim bounds As FormState.ScreenBounds = FormState.GetCurrentScreenBounds

        currentFormState.ScreenHeight = bounds.Height
        currentFormState.ScreenWidth = bounds.Width
      End If

      ' These five values are overwritten on every call, whether the entry is new or found.
      currentFormState.FormWidth = formWidth
      currentFormState.FormHeight = formHeight
      currentFormState.FormWindowState = formWindowsState
      currentFormState.FormLocation_X = formLocation_X
      currentFormState.FormLocation_Y = formLocation_Y

      ' An entry found by the lookup is an object already in the list, so the check stops it being
      ' added a second time; a new entry is appended once. A later lookup finds the new entry only
      ' if its Id matches the current resolution id.
      If Not Me.PropertyManagerFormStates.Contains(currentFormState) Then
        Me.PropertyManagerFormStates.Add(currentFormState)
      End If
    End Sub

    ''' <summary>
    ''' Splitter position starts at -1 and expanded at True. Both are replaced only when their
    ''' attributes are present.
    ''' </summary>
    Dim _DailyMailSplitterPosition As Integer = -1
    Dim _DailyMailSplitterExpanded As Boolean = True

    Public Property DailyMailSplitterPosition() As Integer
      Get
        Return _DailyMailSplitterPosition
      End Get
      Set(ByVal value As Integer)
        _DailyMailSplitterPosition = value
      End Set
    End Property

    Public Property DailyMailSplitterExpanded() As Boolean
      Get
        Return _DailyMailSplitterExpanded
      End Get
      Set(ByVal value As Boolean)
        _DailyMailSplitterExpanded = value
      End Set
    End Property

    ''' <summary>
    ''' Starts at 0 and is stored as a plain integer, with no enum behind it here.
    ''' </summary>
    Dim _WebClientMediaFolderViewMode As Integer
    Public Property WebClientMediaFolderViewMode() As Integer
      Get
        Return _WebClientMediaFolderViewMode
      End Get
      Set(ByVal value As Integer)
        _WebClientMediaFolderViewMode = value
      End Set
    End Property

    ''' <summary>
    ''' Starts at 100 and is kept when "webClientExplorerIconsSizeValue" is missing.
    ''' </summary>
    Dim _WebClientExplorerIconsSizeValue As Integer = 100

    Public Property WebClientExplorerIconsSizeValue() As Integer
      Get
        Return _WebClientExplorerIconsSizeValue
      End Get
      Set(ByVal value As Integer)
        _WebClientExplorerIconsSizeValue = value
      End Set
    End Property

    ''' <summary>
    ''' Starts False. Unlike most flags, it is written last in PackXml and read last in UnPackXml.
    ''' </summary>
    Dim _WebDontShowWarningDownloadDialog As Boolean = False
    Public Property WebDontShowWarningDownloadDialog() As Boolean
      Get
        Return _WebDontShowWarningDownloadDialog
      End Get
      Set(ByVal value As Boolean)
        _WebDontShowWarningDownloadDialog = value
      End Set
    End Property

    ''' <summary>
    ''' Quick search starts on File with the Number parameter. Both go through the XML as integers.
    ''' </summary>
    Dim _QuickSearchSelectedItem As QuickSearchItem = QuickSearchItem.File
    Dim _QuickSearchSelectedParameter As QuickSearchItemParameter = QuickSearchItemParameter.Number

    ''' <summary>
    ''' FileSearch, DocumentSearch and AddressbookSearch are set equal to File, Document and
    ''' AddressBook. Each alias therefore has the same value as its partner and saves as the same
    ''' integer.
    ''' </summary>
    Public Enum QuickSearchItem
      File
      Document
      AddressBook
        ' Further members that callers use, numbered after the last value in order of first use.
        FileSearch = File
        DocumentSearch = Document
        AddressbookSearch = AddressBook
    End Enum

    ''' <summary>
    ''' Each alias here equals a primary member (NumberSearch is Number, and so on), so either name
    ''' compares equal and saves the same integer.
    ''' </summary>
    Public Enum QuickSearchItemParameter
      Number
      Identity
      FreeText
        ' Further members that callers use, numbered after the last value in order of first use.
        NumberSearch = Number
        IdentitySearch = Identity
        FreeTextSearch = FreeText
    End Enum

    Public Property QuickSearchSelectedItem As QuickSearchItem
      Get
        Return _QuickSearchSelectedItem
      End Get
      Set(ByVal value As QuickSearchItem)
        _QuickSearchSelectedItem = value
      End Set
    End Property

    Public Property QuickSearchSelectedParameter As QuickSearchItemParameter
      Get
        Return _QuickSearchSelectedParameter
      End Get
      Set(ByVal value As QuickSearchItemParameter)
        _QuickSearchSelectedParameter = value
      End Set
    End Property

    ''' <summary>
    ''' ExpandedActive is given 3, the next value after Vertical (2). HorizontalPreview and
    ''' VerticalPreview share the values 1 and 2 with Horizontal and Vertical.
    ''' </summary>
    Public Enum PreviewStyle
      NoPreview
      Horizontal
      Vertical
        ' Further members that callers use, numbered after the last value in order of first use.
        ExpandedActive = 3
        HorizontalPreview = Horizontal
        VerticalPreview = Vertical
    End Enum

    ''' <summary>
    ''' Starts at NoPreview, the zero member. It is loaded back with CType, which does not reject
    ''' integers outside the defined members.
    ''' </summary>
    Dim _CurrentPreviewStyle As PreviewStyle = PreviewStyle.NoPreview


    Public Property CurrentPreviewStyle As PreviewStyle
      Get
        Return _CurrentPreviewStyle
      End Get
      Set(ByVal value As PreviewStyle)
        _CurrentPreviewStyle = value
      End Set
    End Property


    ''' <summary>
    ''' Document is 0 and Properties is 1; CurrentDocumentPreviewStyle is stored under those
    ''' numbers.
    ''' </summary>
    Public Enum DocumentPreviewStyle
      Document
      Properties
    End Enum

    Dim _CurrentDocumentPreviewStyle As DocumentPreviewStyle = DocumentPreviewStyle.Document

    Public Property CurrentDocumentPreviewStyle As DocumentPreviewStyle
      Get
        Return _CurrentDocumentPreviewStyle
      End Get
      Set(ByVal value As DocumentPreviewStyle)
        _CurrentDocumentPreviewStyle = value
      End Set
    End Property

    ''' <summary>
    ''' Starts False and is saved under the attribute name "fronPageViewEnabled", spelled as the
    ''' property is.
    ''' </summary>
    Dim _FronPageViewEnabled As Boolean = False
    Public Property FronPageViewEnabled() As Boolean
      Get
        Return _FronPageViewEnabled
      End Get
      Set(ByVal value As Boolean)
        _FronPageViewEnabled = value
      End Set
    End Property

    ''' <summary>
    ''' Starts at 30, and the setter keeps it within 1 to 100.
    ''' </summary>
    Dim _VPreviewOffset As Integer = 30
    Public Property VPreviewOffset() As Integer
      Get
        Return _VPreviewOffset
      End Get
      Set(ByVal value As Integer)
        ' Any value of 0 or below, or above 100, becomes 30. For example, 0 gives 30, 150 gives 30
        ' and 55 stays 55. Because UnPackXml assigns through this setter, a stored out-of-range
        ' value also loads as 30.
        If value <= 0 Or value > 100 Then
          _VPreviewOffset = 30
        Else
          _VPreviewOffset = value
        End If
      End Set
    End Property

    ''' <summary>
    ''' Same rule as VPreviewOffset: values outside 1 to 100 are replaced by 30, also when loaded.
    ''' </summary>
    Dim _HPreviewOffset As Integer = 30
    Public Property HPreviewOffset() As Integer
      Get
        Return _HPreviewOffset
      End Get
      Set(ByVal value As Integer)
        If value <= 0 Or value > 100 Then
          _HPreviewOffset = 30
        Else
          _HPreviewOffset = value
        End If
      End Set
    End Property

    ''' <summary>
    ''' The preview form starts Normal at 860 by 580, located at 100, 100, on the first screen.
    ''' UnPackXml changes each value only when its attribute exists, so missing ones keep these
    ''' values.
    ''' </summary>
    Dim _PreviewFormState As FormWindowState = 0
    Public Property PreviewFormState() As FormWindowState
      Get
        Return _PreviewFormState
      End Get
      Set(ByVal value As FormWindowState)
        _PreviewFormState = value
      End Set
    End Property

    Dim _PreviewFormWidth As Integer = 860
    Public Property PreviewFormWidth As Integer
      Get
        Return _PreviewFormWidth
      End Get
      Set(ByVal value As Integer)
        _PreviewFormWidth = value
      End Set
    End Property
    Dim _PreviewFormHeight As Integer = 580
    Public Property PreviewFormHeight As Integer
      Get
        Return _PreviewFormHeight
      End Get
      Set(ByVal value As Integer)
        _PreviewFormHeight = value
      End Set
    End Property
    Dim _PreviewFormX As Integer = 100
    Public Property PreviewFormX As Integer
      Get
        Return _PreviewFormX
      End Get
      Set(value As Integer)
        _PreviewFormX = value
      End Set
    End Property
    Dim _PreviewFormY As Integer = 100
    Public Property PreviewFormY As Integer
      Get
        Return _PreviewFormY
      End Get
      Set(ByVal value As Integer)
        _PreviewFormY = value
      End Set
    End Property
    Dim _PreviewFormSecondScreen As Boolean = False
    Public Property PreviewFormSecondScreen As Boolean
      Get
        Return _PreviewFormSecondScreen
      End Get
      Set(value As Boolean)
        _PreviewFormSecondScreen = value
      End Set
    End Property
    ''' <summary>
    ''' Starts at 30, and out-of-range assignments fall back to 30 the same way as VPreviewOffset.
    ''' </summary>
    Dim _AgendaMeetingVPreviewOffset As Integer = 30
    Public Property AgendaMeetingVPreviewOffset() As Integer
      Get
        Return _AgendaMeetingVPreviewOffset
      End Get
      Set(ByVal value As Integer)
        If value <= 0 Or value > 100 Then
          _AgendaMeetingVPreviewOffset = 30
        Else
          _AgendaMeetingVPreviewOffset = value
        End If
      End Set
    End Property

    ''' <summary>
    ''' Uses the same 1 to 100 rule as HPreviewOffset, with 30 for anything outside it.
    ''' </summary>
    Dim _AgendaMeetingHPreviewOffset As Integer = 30
    Public Property AgendaMeetingHPreviewOffset() As Integer
      Get
        Return _AgendaMeetingHPreviewOffset
      End Get
      Set(ByVal value As Integer)
        If value <= 0 Or value > 100 Then
          _AgendaMeetingHPreviewOffset = 30
        Else
          _AgendaMeetingHPreviewOffset = value
        End If
      End Set
    End Property
    ''' <summary>
    ''' Compose PDF form states, one per screen resolution. Unlike the Property Manager entries,
    ''' these also carry a FormScale value.
    ''' </summary>
    Dim _ComposePdfFormStates As GartaNiaObjectList(Of FormState)

    Public Property ComposePdfFormStates() As GartaNiaObjectList(Of FormState)
      Get
        ' Created on first read, so callers and SetCurrentComposePdfFormState never see Nothing.
        If _ComposePdfFormStates Is Nothing Then
          _ComposePdfFormStates = New GartaNiaObjectList(Of FormState)
        End If

        Return _ComposePdfFormStates
      End Get

      Private Set(value As GartaNiaObjectList(Of FormState))
        _ComposePdfFormStates = value
      End Set
    End Property

    ''' <summary>
    ''' Returns the first entry whose Id equals the current screen resolution id, or Nothing when
    ''' there is none.
    ''' </summary>
    Public Function GetCurrentComposePdfFormState() As FormState
      Dim currentFormState As FormState
      Dim screenResolutionId As String = FormState.GetCurrentScreenResolutionId

      If Me.ComposePdfFormStates IsNot Nothing AndAlso Me.ComposePdfFormStates.Count > 0 Then
        currentFormState = Me.ComposePdfFormStates.Where(Function(o) o.Id = screenResolutionId).FirstOrDefault
      End If

      Return currentFormState
    End Function

    ''' <summary>
    ''' Stores size, window state, scale and position for the current resolution. The entry is
    ''' reused if found, otherwise created with the current screen bounds and appended.
    ''' </summary>
    Public Sub SetCurrentComposePdfFormState(formWidth As Integer, formHeight As Integer,
                                             formWindowsState As FormWindowState, formScale As Integer, formLocation_X As Integer, formLocation_Y As Integer)
      Dim currentFormState As FormState

      currentFormState = GetCurrentComposePdfFormState()

      If currentFormState Is Nothing Then
        currentFormState = New FormState()
        Dim bounds As FormState.ScreenBounds = FormState.GetCurrentScreenBounds

        currentFormState.ScreenHeight = bounds.Height
        currentFormState.ScreenWidth = bounds.Width
      End If

      currentFormState.FormWidth = formWidth
      currentFormState.FormHeight = formHeight
      currentFormState.FormWindowState = formWindowsState
      ' FormScale is copied only by the Compose PDF and signing tab editor setters; the other form
      ' state setters leave it as the FormState default.
      currentFormState.FormScale = formScale
      currentFormState.FormLocation_X = formLocation_X
      currentFormState.FormLocation_Y = formLocation_Y

      ' A found entry is already in the list and is updated in place. Only a newly created entry
      ' is appended.
      If Not Me.ComposePdfFormStates.Contains(currentFormState) Then
        Me.ComposePdfFormStates.Add(currentFormState)
      End If

    End Sub
    ''' <summary>
    ''' Signing tab editor states per screen resolution. The list is created lazily and replaced
    ''' wholesale only by UnPackXml through the private setter.
    ''' </summary>
    Dim _SigningTabEditorStates As GartaNiaObjectList(Of FormState)

    Public Property SigningTabEditorStates() As GartaNiaObjectList(Of FormState)
      Get
        If _SigningTabEditorStates Is Nothing Then
          _SigningTabEditorStates = New GartaNiaObjectList(Of FormState)
        End If

        Return _SigningTabEditorStates
      End Get

      Private Set(value As GartaNiaObjectList(Of FormState))
        _SigningTabEditorStates = value
      End Set
    End Property

    ''' <summary>
    ''' Looks up the entry for FormState.GetCurrentScreenResolutionId. It returns Nothing for an
    ''' empty list or no match.
    ''' </summary>
    Public Function GetCurrentSigningTabEditorState() As FormState
      Dim currentFormState As FormState
      Dim screenResolutionId As String = FormState.GetCurrentScreenResolutionId

      If Me.SigningTabEditorStates IsNot Nothing AndAlso Me.SigningTabEditorStates.Count > 0 Then
        currentFormState = Me.SigningTabEditorStates.Where(Function(o) o.Id = screenResolutionId).FirstOrDefault
      End If

      Return currentFormState
    End Function

    ''' <summary>
    ''' Same find-or-create-then-overwrite pattern as SetCurrentComposePdfFormState, including
    ''' FormScale.
    ''' </summary>
    Public Sub SetCurrentSigningTabEditorState(formWidth As Integer, formHeight As Integer,
                                               formWindowsState As FormWindowState, formScale As Integer, formLocation_X As Integer, formLocation_Y As Integer)
      Dim currentFormState As FormState

      currentFormState = GetCurrentSigningTabEditorState()

      If currentFormState Is Nothing Then
        currentFormState = New FormState()
        Dim bounds As FormState.ScreenBounds = FormState.GetCurrentScreenBounds

        currentFormState.ScreenHeight = bounds.Height
        currentFormState.ScreenWidth = bounds.Width
      End If

      currentFormState.FormWidth = formWidth
      currentFormState.FormHeight = formHeight
      currentFormState.FormWindowState = formWindowsState
      currentFormState.FormScale = formScale
      currentFormState.FormLocation_X = formLocation_X
      currentFormState.FormLocation_Y = formLocation_Y

      If Not Me.SigningTabEditorStates.Contains(currentFormState) Then
        Me.SigningTabEditorStates.Add(currentFormState)
      End If

    End Sub

    ''' <summary>
    ''' Combine Documents form states per screen resolution, created on first read of the property.
    ''' </summary>
    Dim _CombineDocumentsFormStates As GartaNiaObjectList(Of FormState)

    Public Property CombineDocumentsFormStates() As GartaNiaObjectList(Of FormState)
      Get
        If _CombineDocumentsFormStates Is Nothing Then
          _CombineDocumentsFormStates = New GartaNiaObjectList(Of FormState)
        End If

        Return _CombineDocumentsFormStates
      End Get

      Private Set(value As GartaNiaObjectList(Of FormState))
        _CombineDocumentsFormStates = value
      End Set
    End Property

    ''' <summary>
    ''' Returns the entry for the current resolution id, or Nothing when the list is empty or has no
    ''' match.
    ''' </summary>
    Public Function GetCurrentCombineDocumentsFormState() As FormState
      Dim currentFormState As FormState
      Dim screenResolutionId As String = FormState.GetCurrentScreenResolutionId

      If Me.CombineDocumentsFormStates IsNot Nothing AndAlso Me.CombineDocumentsFormStates.Count > 0 Then
        currentFormState = Me.CombineDocumentsFormStates.Where(Function(o) o.Id = screenResolutionId).FirstOrDefault
      End If

      Return currentFormState
    End Function

    ''' <summary>
    ''' Overwrites size, window state and position for the current resolution. It creates the entry,
    ''' with current screen bounds, only when the lookup finds none.
    ''' </summary>
    Public Sub SetCurrentCombineDocumentsFormState(formWidth As Integer, formHeight As Integer,
                                                   formWindowsState As FormWindowState, formLocation_X As Integer, formLocation_Y As Integer)
      Dim currentFormState As FormState

      currentFormState = GetCurrentCombineDocumentsFormState()

      If currentFormState Is Nothing Then
        currentFormState = New FormState()
        Dim bounds As FormState.ScreenBounds = FormState.GetCurrentScreenBounds

        currentFormState.ScreenHeight = bounds.Height
        currentFormState.ScreenWidth = bounds.Width
      End If

      currentFormState.FormWidth = formWidth
      currentFormState.FormHeight = formHeight
      currentFormState.FormWindowState = formWindowsState
      currentFormState.FormLocation_X = formLocation_X
      currentFormState.FormLocation_Y = formLocation_Y

      If Not Me.CombineDocumentsFormStates.Contains(currentFormState) Then
        Me.CombineDocumentsFormStates.Add(currentFormState)
      End If
    End Sub

    ''' <summary>
    ''' Backing list for CombineDocumentsMaslAndStampFormStates. In the XML it is stored under
    ''' "combineDocumentsMaskAndStampFormStatesString", so the attribute name and the property name
    ''' are spelled differently and must not be aligned in only one place.
    ''' </summary>
    Dim _CombineDocumentsMaslAndStampFormStates As GartaNiaObjectList(Of FormState)

    Public Property CombineDocumentsMaslAndStampFormStates() As GartaNiaObjectList(Of FormState)
      Get
        If _CombineDocumentsMaslAndStampFormStates Is Nothing Then
          _CombineDocumentsMaslAndStampFormStates = New GartaNiaObjectList(Of FormState)
        End If

        Return _CombineDocumentsMaslAndStampFormStates
      End Get

      Private Set(value As GartaNiaObjectList(Of FormState))
        _CombineDocumentsMaslAndStampFormStates = value
      End Set
    End Property

    ''' <summary>
    ''' Returns the first entry in CombineDocumentsMaslAndStampFormStates whose Id equals the
    ''' current screen resolution id, or Nothing.
    ''' </summary>
    Public Function GetCurrentCombineDocumentsMaskAndStamFormState() As FormState
      Dim currentFormState As FormState
      Dim screenResolutionId As String = FormState.GetCurrentScreenResolutionId

      If Me.CombineDocumentsFormStates IsNot Nothing AndAlso Me.CombineDocumentsMaslAndStampFormStates.Count > 0 Then
        currentFormState = Me.CombineDocumentsMaslAndStampFormStates.Where(Function(o) o.Id = screenResolutionId).FirstOrDefault
      End If

      Return currentFormState
    End Function

    ''' <summary>
    ''' Stores the dialog's geometry for the current resolution in
    ''' CombineDocumentsMaslAndStampFormStates. It appends a new entry only when no entry for that
    ''' resolution exists.
    ''' </summary>
    Public Sub SetCurrentCombineDocumentsMaskAbdStampFormState(formWidth As Integer, formHeight As Integer,
                                                               formWindowsState As FormWindowState, formLocation_X As Integer, formLocation_Y As Integer)
      Dim currentFormState As FormState

      currentFormState = GetCurrentCombineDocumentsMaskAndStamFormState()

      If currentFormState Is Nothing Then
        currentFormState = New FormState()
        Dim bounds As FormState.ScreenBounds = FormState.GetCurrentScreenBounds

        currentFormState.ScreenHeight = bounds.Height
        currentFormState.ScreenWidth = bounds.Width
      End If

      currentFormState.FormWidth = formWidth
      currentFormState.FormHeight = formHeight
      currentFormState.FormWindowState = formWindowsState
      currentFormState.FormLocation_X = formLocation_X
      currentFormState.FormLocation_Y = formLocation_Y

      If Not Me.CombineDocumentsMaslAndStampFormStates.Contains(currentFormState) Then
        Me.CombineDocumentsMaslAndStampFormStates.Add(currentFormState)
      End If
    End Sub

    ''' <summary>
    ''' Compose PDF crop form states per screen resolution, created on first read.
    ''' </summary>
    Dim _ComposePDFCropFormStates As GartaNiaObjectList(Of FormState)

    Public Property ComposePDFCropFormStates() As GartaNiaObjectList(Of FormState)
      Get
        If _ComposePDFCropFormStates Is Nothing Then
          _ComposePDFCropFormStates = New GartaNiaObjectList(Of FormState)
        End If

        Return _ComposePDFCropFormStates
      End Get

      Private Set(value As GartaNiaObjectList(Of FormState))
        _ComposePDFCropFormStates = value
      End Set
    End Property

    ''' <summary>
    ''' Searches ComposePDFCropFormStates for the current resolution id and returns the first match
    ''' or Nothing.
    ''' </summary>
    Public Function GetCurrentComposePDFCropFormState() As FormState
      Dim currentFormState As FormState
      Dim screenResolutionId As String = FormState.GetCurrentScreenResolutionId

      If Me.CombineDocumentsFormStates IsNot Nothing AndAlso Me.ComposePDFCropFormStates.Count > 0 Then
        currentFormState = Me.ComposePDFCropFormStates.Where(Function(o) o.Id = screenResolutionId).FirstOrDefault
      End If

      Return currentFormState
    End Function

    ''' <summary>
    ''' Same find-or-create pattern as the other form state setters, without FormScale.
    ''' </summary>
    Public Sub SetCurrentComposePDFCropFormState(formWidth As Integer, formHeight As Integer,
                                                 formWindowsState As FormWindowState, formLocation_X As Integer, formLocation_Y As Integer)
      Dim currentFormState As FormState

      currentFormState = GetCurrentComposePDFCropFormState()

      If currentFormState Is Nothing Then
        currentFormState = New FormState()
        Dim bounds As FormState.ScreenBounds = FormState.GetCurrentScreenBounds

        currentFormState.ScreenHeight = bounds.Height
        currentFormState.ScreenWidth = bounds.Width
      End If

      currentFormState.FormWidth = formWidth
      currentFormState.FormHeight = formHeight
      currentFormState.FormWindowState = formWindowsState
      currentFormState.FormLocation_X = formLocation_X
      currentFormState.FormLocation_Y = formLocation_Y

      If Not Me.ComposePDFCropFormStates.Contains(currentFormState) Then
        Me.ComposePDFCropFormStates.Add(currentFormState)
      End If
    End Sub

    ''' <summary>
    ''' Starts False. UnPackXml assigns it only when its attribute is present.
    ''' </summary>
    Dim _ShareAfterPublishingToOneDrive As Boolean
    Public Property ShareAfterPublishingToOneDrive() As Boolean
      Get
        Return _ShareAfterPublishingToOneDrive
      End Get
      Set(ByVal value As Boolean)
        _ShareAfterPublishingToOneDrive = value
      End Set
    End Property


    ''' <summary>
    ''' Nothing on a fresh instance; UnPackXml sets String.Empty when "applyPropertiesRule" is
    ''' missing.
    ''' </summary>
    Dim _ApplyPropertiesRule As String
    Public Property ApplyPropertiesRule() As String
      Get
        Return _ApplyPropertiesRule
      End Get
      Set(ByVal value As String)
        _ApplyPropertiesRule = value
      End Set
    End Property


    Dim _LastUsedSigningMessageTemplate As Integer
    Public Property LastUsedSigningMessageTemplate() As Integer
      Get
        Return _LastUsedSigningMessageTemplate
      End Get
      Set(ByVal value As Integer)
        _LastUsedSigningMessageTemplate = value
      End Set
    End Property
#End Region


    ''' <summary>
    ''' Friend, so only code in the same assembly constructs instances directly; Create is the
    ''' public way in. The base constructor runs first with the same provider.
    ''' </summary>
    Friend Sub New(ByVal provider As Model.Provider)
      MyBase.New(provider)

      ' Marks the instance as application preferences. LoadByUserIdNew requests this same enum
      ' value when loading.
      Me.Type = UserPreferencesEnum.ApplicationPreferences
      ' A Nothing provider is accepted here and simply leaves UserId unset. Create and
      ' LoadByUserIdNew reject Nothing themselves.
      If Not provider Is Nothing Then
        Me.UserId = provider.UserId
      End If
    End Sub

    ''' <summary>
    ''' Rebuilds Me.Xml from scratch on every call from the current property values. Any attributes
    ''' that the previous Xml held but this method does not write are dropped.
    ''' </summary>
    Public Overrides Sub PackXml()

      Dim xDocument As New XmlDocument
      ' The document shape is <object><TypeName .../></object>. UnPackXml accepts either this
      ' shape or a bare root element.
      Dim objectElement As XmlElement = xDocument.CreateElement("object")
      ' The element name comes from the runtime type name, so a subclass would write its own name.
      ' UnPackXml takes the first child of "object" whatever it is called.
      Dim node As XmlElement = objectElement.OwnerDocument.CreateElement(Me.GetType.Name)

      objectElement.AppendChild(node)
      xDocument.AppendChild(objectElement)

      SetAttribute(node, "colorScheme", Me.ColorScheme)
      SetAttribute(node, "ribbonExpanded", Me.RibbonExpanded)
      SetAttribute(node, "gartaNiaWidth", Me.GartaNiaWidth)
      SetAttribute(node, "gartaNiaHeight", Me.GartaNiaHeight)
      ' Window states and other enums are written as CInt values so the XML holds plain integers,
      ' which UnPackXml converts back with CType.
      SetAttribute(node, "gartaNiaWindowState", CInt(Me.GartaNiaWindowState))
      SetAttribute(node, "administrationExplorer_RibbonExpanded", Me.AdministrationExplorer_RibbonExpanded)
      SetAttribute(node, "metaFormsExplorer_RibbonExpanded", Me.MetaFormsExplorer_RibbonExpanded)

      SetAttribute(node, "templateExplorer_RibbonExpanded", Me.TemplateExplorer_RibbonExpanded)

      SetAttribute(node, "pathToContractFile", Me.PathToContractFile)
      ' Settings are written only when the dictionary exists. UnPackXml reads "userSettings" back
      ' on every load regardless.
      If Me.UserSettings IsNot Nothing Then
        Value.FromDictionaryToXML(node, Me.UserSettings, "userSettings")
      End If

      SetAttribute(node, "documentViewId", Me.DocumentViewId)
      SetAttribute(node, "lastSelectedExplorerViewId", Me.LastSelectedExplorerViewId)
      SetAttribute(node, "fileViewId", Me.FileViewId)
      SetAttribute(node, "pcName", Me.PCName)
      ' Saves the getter's value, so a width of 0 is written as 300.
      SetAttribute(node, "outlookPanelWidth", Me.OutlookPanelWidth)
      SetAttribute(node, "mainNavigationPaneLayoutDefinition", Me.MainNavigationPaneLayoutDefinition)

      SetAttribute(node, "style", CInt(Me.Style))
      ' Writes the private "A|R|G|B" form of StyleColor, which the same-named setter parses back.
      SetAttribute(node, "styleColorString", StyleColorString)
      ' Saved as "width,height" with no spaces, for example "1100,700". UnPackXml splits on the
      ' comma and expects exactly this order.
      SetAttribute(node, "createDocumentFromTemplateSize", String.Format("{0},{1}", Me.CreateDocumentFromTemplate.Width.ToString(), Me.CreateDocumentFromTemplate.Height.ToString()))

      SetAttribute(node, "checkInLastUsersChoice", CInt(Me.CheckInLastUsersChoice))
      SetAttribute(node, "uploadNewVersionInLastUsersChoice", CInt(Me.UploadNewVersionInLastUsersChoice))
      SetAttribute(node, "workflowActivityLogGroupedViewEnabled", Me.WorkflowActivityLogGroupedViewEnabled)

      SetAttribute(node, "slideShowTimerInterval", Me.SlideShowTimerInterval)
      SetAttribute(node, "slideShowType", CInt(Me.SlideShowType))
      SetAttribute(node, "playSlideShowInLoop", Me.PlaySlideShowInLoop)

      SetAttribute(node, "pictureExplorerDisplayIconType", CInt(Me.PictureExplorerDisplayIconType))

      SetAttribute(node, "searchWindowOpacity", Me.SearchWindowOpacity)
      SetAttribute(node, "searchWindowPositionX", Me.SearchWindowPositionX)
      SetAttribute(node, "searchWindowPositionY", Me.SearchWindowPositionY)
      SetAttribute(node, "addressBookSearchWindowPositionX", Me.AddressBookSearchWindowPositionX)
      SetAttribute(node, "addressBookSearchWindowPositionY", Me.AddressBookSearchWindowPositionY)

      SetAttribute(node, "picasaDefaultEmail", Me.PicasaDefaultEmail)

      SetAttribute(node, "designerPropertyWidth", Me.DesignerPropertyWidth)
      SetAttribute(node, "designerToolboxWidth", Me.DesignerToolboxWidth)
      SetAttribute(node, "designerFormWidth", Me.DesignerFormWidth)
      SetAttribute(node, "designerFormHeight", Me.DesignerFormHeight)
      SetAttribute(node, "designerWindowState", CInt(Me.DesignerWindowState))

      SetAttribute(node, "reportManagerFormWidth", Me.ReportManagerFormWidth)
      SetAttribute(node, "reportManagerFormHeight", Me.ReportManagerFormHeight)
      SetAttribute(node, "reportManagerWindowState", CInt(Me.ReportManagerWindowState))
      SetAttribute(node, "reportDataGridColumnsWidths", Me.ReportDataGridColumnsWidths)

      SetAttribute(node, "addinImportEmailDocExplorerSortOrder", Me.AddinImportEmailDocExplorerSortOrder)

      SetAttribute(node, "officeIntegrationPhrasesTreeExpandedNodesIDs", Me.OfficeIntegration_PhrasesTreeExpandedNodesIDs)

      SetAttribute(node, "invoiceTreeSelectedStatus", Me.InvoiceTreeSelectedStatus)

      SetAttribute(node, "documentRegistrationDocumentType", Me.DocumentRegistrationDocumentType)

      SetAttribute(node, "invoiceRecognitionFormState", CInt(Me.InvoiceRecognitionFormState))
      SetAttribute(node, "invoiceRecognitionFormRibbonExpanded", Me.InvoiceRecognitionFormRibbonExpanded)
      SetAttribute(node, "invoiceRecognitionFormWidth", Me.InvoiceRecognitionFormWidth)
      SetAttribute(node, "invoiceRecognitionFormHeight", Me.InvoiceRecognitionFormHeight)

      SetAttribute(node, "searchSelectedTab", CInt(Me.SearchSelectedTab))
      SetAttribute(node, "emailGroup", CInt(Me.EmailGroup))

      SetAttribute(node, "administrationExplorerWidth", Me.AdministrationExplorerWidth)
      SetAttribute(node, "administrationExplorerHeight", Me.AdministrationExplorerHeight)
      SetAttribute(node, "administrationExplorerWindowState", CInt(Me.AdministrationExplorerWindowState))

      SetAttribute(node, "doNotShowCheckOutWarning", Me.DoNotShowCheckOutWarning)
      SetAttribute(node, "doNotShowOneNoteSyncronizationWarning", Me.DoNotShowOneNoteSyncronizationWarning)

      SetAttribute(node, "dailyMailSplitterPosition", Me.DailyMailSplitterPosition)
      SetAttribute(node, "dailyMailSplitterExpanded", Me.DailyMailSplitterExpanded)

      SetAttribute(node, "webClientMediaFolderViewMode", Me.WebClientMediaFolderViewMode)
      SetAttribute(node, "webClientExplorerIconsSizeValue", Me.WebClientExplorerIconsSizeValue)
      SetAttribute(node, "currentPreviewStyle", CInt(Me.CurrentPreviewStyle))
      SetAttribute(node, "currentDocumentPreviewStyle", CInt(Me.CurrentDocumentPreviewStyle))
      SetAttribute(node, "fronPageViewEnabled", Me.FronPageViewEnabled)
      SetAttribute(node, "vPreviewOffset", Me.VPreviewOffset)
      SetAttribute(node, "hPreviewOffset", Me.HPreviewOffset)
      SetAttribute(node, "agendaMeetingVPreviewOffset", Me.AgendaMeetingVPreviewOffset)
      SetAttribute(node, "agendaMeetingHPreviewOffset", Me.AgendaMeetingHPreviewOffset)
      SetAttribute(node, "previewFormState", CInt(Me.PreviewFormState))
      SetAttribute(node, "previewFormWidth", Me.PreviewFormWidth)
      SetAttribute(node, "previewFormHeight", Me.PreviewFormHeight)
      SetAttribute(node, "previewFormX", Me.PreviewFormX)
      SetAttribute(node, "previewFormY", Me.PreviewFormY)
      SetAttribute(node, "previewFormSecondScreen", Me.PreviewFormSecondScreen)
      SetAttribute(node, "SPREADSHEETCOMPAREPath", Me.SPREADSHEETCOMPAREPath)

      SetAttribute(node, "selectContactFromSortColumnIndex", Me.SelectContactFromSortColumnIndex)

      SetAttribute(node, "selectContactFromSortDirection", Me.SelectContactFromSortDirection)

      SetAttribute(node, "activeDocumentFrontPageView", CInt(Me.ActiveDocumentFrontPageView))
      SetAttribute(node, "activeDocumentFrontPageFormat", Me.ActiveDocumentFrontPageFormat)

      SetAttribute(node, "activeFileFrontPageView", CInt(Me.ActiveFileFrontPageView))

      ' Each form state list is written only when it has entries. Reading the property creates an
      ' empty list, so the IsNot Nothing test always passes and only the Count check decides.
      If Me.ComposePdfFormStates IsNot Nothing AndAlso Me.ComposePdfFormStates.Count > 0 Then
        Dim formStatesString = Me.ComposePdfFormStates.ToXmlString
        SetAttribute(node, "composePdfFormStatesString", formStatesString)
      End If

      If Me.SigningTabEditorStates IsNot Nothing AndAlso Me.SigningTabEditorStates.Count > 0 Then
        Dim formStatesString = Me.SigningTabEditorStates.ToXmlString
        SetAttribute(node, "signingTabEditorStatesString", formStatesString)
      End If

      If Me.PropertyManagerFormStates IsNot Nothing AndAlso Me.PropertyManagerFormStates.Count > 0 Then
        Dim formStatesString = Me.PropertyManagerFormStates.ToXmlString
        SetAttribute(node, "propertyManagerFormStatesString", formStatesString)
      End If

      If Me.CombineDocumentsFormStates IsNot Nothing AndAlso Me.CombineDocumentsFormStates.Count > 0 Then
        Dim formStatesString = Me.CombineDocumentsFormStates.ToXmlString
        SetAttribute(node, "combineDocumentsFormStatesString", formStatesString)
      End If
      If Me.ComposePDFCropFormStates IsNot Nothing AndAlso Me.ComposePDFCropFormStates.Count > 0 Then
        Dim formStatesString = Me.ComposePDFCropFormStates.ToXmlString
        SetAttribute(node, "composePDFCropFormStatesString", formStatesString)
      End If

      If Me.CombineDocumentsMaslAndStampFormStates IsNot Nothing AndAlso Me.CombineDocumentsMaslAndStampFormStates.Count > 0 Then
        Dim formStatesString = Me.CombineDocumentsMaslAndStampFormStates.ToXmlString
        SetAttribute(node, "combineDocumentsMaskAndStampFormStatesString", formStatesString)
      End If


      SetAttribute(node, "quickSearchSelectedItem", CInt(Me.QuickSearchSelectedItem))
      SetAttribute(node, "quickSearchSelectedParameter", CInt(Me.QuickSearchSelectedParameter))

      SetAttribute(node, "abUserTypeFilterValue", CInt(Me.ABUserTypeFilterValue))
      SetAttribute(node, "abUserStatusValue", CInt(Me.ABUserStatusValue))

      SetAttribute(node, "shareAfterPublishingToOneDrive", Me.ShareAfterPublishingToOneDrive)
      SetAttribute(node, "applyPropertiesRule", Me.ApplyPropertiesRule)

      SetAttribute(node, "webDontShowWarningDownloadDialog", Me.WebDontShowWarningDownloadDialog)

      ' Replaces the stored XML in one step at the end, so Me.Xml never holds a half-built
      ' document.
      Me.Xml = xDocument.OuterXml
    End Sub

    ''' <summary>
    ''' Loads properties back from Me.Xml. Many attributes fall back to defaults or keep the current
    ''' value when missing, and any unhandled failure is logged and rethrown wrapped in a new
    ''' exception.
    ''' </summary>
    Public Overrides Sub UnPackXml()
      Try
        Dim xDocument As New XmlDocument
        Dim node As XmlElement
        Dim content As XmlElement

        ' Null or malformed Xml makes LoadXml throw, which lands in the outer Catch below.
        xDocument.LoadXml(Me.Xml)
        ' The preferred layout is an "object" root whose first child holds the attributes. Without
        ' it, the document's root element itself is used.
        content = TryCast(xDocument.SelectSingleNode("object"), XmlElement)

        If content IsNot Nothing AndAlso content.HasChildNodes AndAlso content.ChildNodes.Count > 0 Then
          ' TryCast yields Nothing when the first child is not an element, such as a text node. In
          ' that case the whole load is skipped and no property changes.
          node = TryCast(content.ChildNodes(0), XmlElement)
        Else
          node = TryCast(xDocument.SelectSingleNode("/*"), XmlElement)
        End If

        If node IsNot Nothing Then

          ' Read with no presence check, unlike most other attributes.
          Me.ColorScheme = CType(GetInteger(node, "colorScheme"), ColorSchemes)
          ' Failures while reading the four ribbon flags are swallowed on purpose, so the rest of
          ' the load continues.
          Try
            Me.RibbonExpanded = GetBoolean(node, "ribbonExpanded")
            Me.AdministrationExplorer_RibbonExpanded = GetBoolean(node, "administrationExplorer_RibbonExpanded")
            Me.MetaFormsExplorer_RibbonExpanded = GetBoolean(node, "metaFormsExplorer_RibbonExpanded")
            Me.TemplateExplorer_RibbonExpanded = GetBoolean(node, "templateExplorer_RibbonExpanded")
          Catch

          End Try
          ' A missing "style" gives Office2010Silver, not the Office2016 that a fresh instance
          ' starts with.
          If node.HasAttribute("style") Then
            Me.Style = CType(GetInteger(node, "style"), OfficeStyle)
          Else
            Me.Style = OfficeStyle.Office2010Silver
          End If
          ' Without the attribute StyleColor keeps its current value. With an empty or short value
          ' the setter falls back to EmptyColor.
          If node.HasAttribute("styleColorString") Then
            Me.StyleColorString = GetString(node, "styleColorString")
          End If

          Me.PathToContractFile = GetString(node, "pathToContractFile")

          ' A missing width becomes 269. This is distinct from the getter's 300 substitute, which
          ' applies only to a stored 0.
          If Not node.Attributes("outlookPanelWidth") Is Nothing Then
            Me.OutlookPanelWidth = GetInteger(node, "outlookPanelWidth")
          Else
            Me.OutlookPanelWidth = 269
          End If

          If Not node.Attributes("mainNavigationPaneLayoutDefinition") Is Nothing Then
            Me.MainNavigationPaneLayoutDefinition = GetString(node, "mainNavigationPaneLayoutDefinition")
          Else
            Me.MainNavigationPaneLayoutDefinition = DEFAULT_LAYOUT_DEFINITION
          End If

          If Not node.Attributes("createDocumentFromTemplateSize") Is Nothing Then
            ' A value without a comma gives a one-element array, so size(1) throws
            ' IndexOutOfRangeException. That error goes to the outer Catch and aborts the rest of
            ' the load.
            Dim size = GetString(node, "createDocumentFromTemplateSize").Split(",".ToCharArray)

            Me.CreateDocumentFromTemplate = New Size(System.Convert.ToInt32(size(0)), System.Convert.ToInt32(size(1)))
          Else
            ' A missing size attribute gives 1100 by 700 rather than the field's initial 0 by 0.
            Me.CreateDocumentFromTemplate = New Size(1100, 700)
          End If

          ' Assigned unconditionally, so this replaces any dictionary the instance already had.
          Me.UserSettings = Value.FromXMLToDictionary(Me.Provider, node, "userSettings")
          ' The Catch empties PCName only. Any view ids read before the failure stay assigned.
          Try
            Me.LastSelectedExplorerViewId = GetInteger(node, "lastSelectedExplorerViewId")
            Me.DocumentViewId = GetInteger(node, "documentViewId")
            Me.FileViewId = GetInteger(node, "fileViewId")
            Me.PCName = GetString(node, "pcName")
          Catch ex As Exception
            Me.PCName = String.Empty
          End Try

          ' From here on most attributes are guarded by HasAttribute and simply skipped when
          ' absent, keeping the instance's current values.
          If node.HasAttribute("gartaNiaWidth") Then
            Me.GartaNiaWidth = GetInteger(node, "gartaNiaWidth")
          End If

          If node.HasAttribute("gartaNiaHeight") Then
            Me.GartaNiaHeight = GetInteger(node, "gartaNiaHeight")
          End If

          If node.HasAttribute("gartaNiaWindowState") Then
            Me.GartaNiaWindowState = CType(GetInteger(node, "gartaNiaWindowState"), FormWindowState)
          End If


          If node.HasAttribute("checkInLastUsersChoice") Then
            Me.CheckInLastUsersChoice = CType(GetInteger(node, "checkInLastUsersChoice"), DocumentCheckInOption)
          End If

          If node.HasAttribute("uploadNewVersionInLastUsersChoice") Then
            Me.UploadNewVersionInLastUsersChoice = CType(GetInteger(node, "uploadNewVersionInLastUsersChoice"), DocumentCheckInOption)
          End If

          If node.HasAttribute("workflowActivityLogGroupedViewEnabled") Then
            Me.WorkflowActivityLogGroupedViewEnabled = GetBoolean(node, "workflowActivityLogGroupedViewEnabled")
          End If

          If node.HasAttribute("slideShowTimerInterval") Then
            Me.SlideShowTimerInterval = GetInteger(node, "slideShowTimerInterval")
          End If

          If node.HasAttribute("slideShowType") Then
            Me.SlideShowType = CType(GetInteger(node, "slideShowType"), GartaNia.Fundamentals.Enums.SlideShowType)
          End If

          If node.HasAttribute("playSlideShowInLoop") Then
            Me.PlaySlideShowInLoop = GetBoolean(node, "playSlideShowInLoop")
          End If

          If node.HasAttribute("pictureExplorerDisplayIconType") Then
            Me.PictureExplorerDisplayIconType = CType(GetInteger(node, "pictureExplorerDisplayIconType"), Client.UserInterface.PictureExplorerDisplayIconType)
          End If

          If node.HasAttribute("searchWindowOpacity") Then
            Me.SearchWindowOpacity = GetDouble(node, "searchWindowOpacity")

            ' A stored 0 is treated as unset and becomes fully opaque (1), as does a missing
            ' attribute.
            If SearchWindowOpacity = 0 Then
              SearchWindowOpacity = 1
            End If
          Else
            SearchWindowOpacity = 1
          End If
          If node.HasAttribute("searchWindowPositionX") Then
            Me.SearchWindowPositionX = GetInteger(node, "searchWindowPositionX")
          Else
            Me.SearchWindowPositionX = 0
          End If
          If node.HasAttribute("searchWindowPositionY") Then
            Me.SearchWindowPositionY = GetInteger(node, "searchWindowPositionY")
          Else
            Me.SearchWindowPositionY = 0
          End If
          If node.HasAttribute("addressBookSearchWindowPositionX") Then
            Me.AddressBookSearchWindowPositionX = GetInteger(node, "addressBookSearchWindowPositionX")
          Else
            Me.AddressBookSearchWindowPositionX = 0
          End If
          If node.HasAttribute("addressBookSearchWindowPositionY") Then
            Me.AddressBookSearchWindowPositionY = GetInteger(node, "addressBookSearchWindowPositionY")
          Else
            Me.AddressBookSearchWindowPositionY = 0
          End If


          ' The same presence test is written with node.Attributes(...) here; for a missing
          ' attribute it returns Nothing, as HasAttribute would return False.
          If Not node.Attributes("picasaDefaultEmail") Is Nothing Then
            Me.PicasaDefaultEmail = GetString(node, "picasaDefaultEmail")
          Else
            Me.PicasaDefaultEmail = String.Empty
          End If

          If Not node.Attributes("designerPropertyWidth") Is Nothing Then
            Me.DesignerPropertyWidth = GetInteger(node, "designerPropertyWidth")
          Else
            Me.DesignerPropertyWidth = 250
          End If

          If Not node.Attributes("designerToolboxWidth") Is Nothing Then
            Me.DesignerToolboxWidth = GetInteger(node, "designerToolboxWidth")
          Else
            Me.DesignerToolboxWidth = 250
          End If

          If Not node.Attributes("designerFormWidth") Is Nothing Then
            Me.DesignerFormWidth = GetInteger(node, "designerFormWidth")
          Else
            Me.DesignerFormWidth = 1046
          End If

          If Not node.Attributes("designerFormHeight") Is Nothing Then
            Me.DesignerFormHeight = GetInteger(node, "designerFormHeight")
          Else
            Me.DesignerFormHeight = 714
          End If
          If node.HasAttribute("designerWindowState") Then
            Me.DesignerWindowState = CType(GetInteger(node, "designerWindowState"), FormWindowState)
          End If

          If Not node.Attributes("addinImportEmailDocExplorerSortOrder") Is Nothing Then
            Me.AddinImportEmailDocExplorerSortOrder = GetString(node, "addinImportEmailDocExplorerSortOrder")
          Else
            Me.AddinImportEmailDocExplorerSortOrder = ""
          End If

          If Not node.Attributes("reportManagerFormWidth") Is Nothing Then
            Me.ReportManagerFormWidth = GetInteger(node, "reportManagerFormWidth")
          Else
            Me.ReportManagerFormWidth = 1200
          End If

          If Not node.Attributes("reportManagerFormHeight") Is Nothing Then
            Me.ReportManagerFormHeight = GetInteger(node, "reportManagerFormHeight")
          Else
            Me.ReportManagerFormHeight = 700
          End If

          If node.HasAttribute("reportManagerWindowState") Then
            Me.ReportManagerWindowState = CType(GetInteger(node, "reportManagerWindowState"), FormWindowState)
          End If

          If node.HasAttribute("reportDataGridColumnsWidths") Then
            Me.ReportDataGridColumnsWidths = GetString(node, "reportDataGridColumnsWidths")
          Else
            Me.ReportDataGridColumnsWidths = ""
          End If

          If node.HasAttribute("officeIntegrationPhrasesTreeExpandedNodesIDs") Then
            Me.OfficeIntegration_PhrasesTreeExpandedNodesIDs = GetString(node, "officeIntegrationPhrasesTreeExpandedNodesIDs")
          Else
            Me.OfficeIntegration_PhrasesTreeExpandedNodesIDs = ""
          End If

          ' A missing status loads as 1, not the 0 a fresh instance has.
          If Not node.Attributes("invoiceTreeSelectedStatus") Is Nothing Then
            Me.InvoiceTreeSelectedStatus = GetInteger(node, "invoiceTreeSelectedStatus")
          Else
            Me.InvoiceTreeSelectedStatus = 1
          End If

          If node.HasAttribute("documentRegistrationDocumentType") Then
            Me.DocumentRegistrationDocumentType = GetInteger(node, "documentRegistrationDocumentType")
          Else
            Me.DocumentRegistrationDocumentType = -1
          End If

          If node.HasAttribute("invoiceRecognitionFormState") Then
            Me.InvoiceRecognitionFormState = CType(GetInteger(node, "invoiceRecognitionFormState"), FormWindowState)
          Else
            Me.InvoiceRecognitionFormState = 0
          End If

          If node.HasAttribute("invoiceRecognitionFormRibbonExpanded") Then
            Me.InvoiceRecognitionFormRibbonExpanded = GetBoolean(node, "invoiceRecognitionFormRibbonExpanded")
          Else
            Me.InvoiceRecognitionFormRibbonExpanded = True
          End If
          If node.HasAttribute("invoiceRecognitionFormWidth") Then
            Me.InvoiceRecognitionFormWidth = GetInteger(node, "invoiceRecognitionFormWidth")
          Else
            Me.InvoiceRecognitionFormWidth = -1
          End If

          If node.HasAttribute("invoiceRecognitionFormHeight") Then
            Me.InvoiceRecognitionFormHeight = GetInteger(node, "invoiceRecognitionFormHeight")
          Else
            Me.InvoiceRecognitionFormHeight = -1
          End If

          If node.HasAttribute("searchSelectedTab") Then
            ' Goes through the SearchSelectedTab setter, so a stored None is ignored and the
            ' current tab stays.
            Me.SearchSelectedTab = CType(GetInteger(node, "searchSelectedTab"), SearchCriteriaType)
          End If


          If node.HasAttribute("emailGroup") Then
            Me.EmailGroup = CType(GetInteger(node, "emailGroup"), EmailGroupType)
          End If

          If node.HasAttribute("administrationExplorerWidth") Then
            Me.AdministrationExplorerWidth = GetInteger(node, "administrationExplorerWidth")
          End If

          If node.HasAttribute("administrationExplorerHeight") Then
            Me.AdministrationExplorerHeight = GetInteger(node, "administrationExplorerHeight")
          End If

          If node.HasAttribute("administrationExplorerWindowState") Then
            Me.AdministrationExplorerWindowState = CType(GetInteger(node, "administrationExplorerWindowState"), FormWindowState)
          End If

          If node.HasAttribute("doNotShowCheckOutWarning") Then
            Me.DoNotShowCheckOutWarning = GetBoolean(node, "doNotShowCheckOutWarning")
          End If
          If node.HasAttribute("doNotShowOneNoteSyncronizationWarning") Then
            Me.DoNotShowOneNoteSyncronizationWarning = GetBoolean(node, "doNotShowOneNoteSyncronizationWarning")
          End If

          If node.HasAttribute("dailyMailSplitterPosition") Then
            Me.DailyMailSplitterPosition = GetInteger(node, "dailyMailSplitterPosition")
          End If

          If node.HasAttribute("dailyMailSplitterExpanded") Then
            Me.DailyMailSplitterExpanded = GetBoolean(node, "dailyMailSplitterExpanded")
          End If

          If node.HasAttribute("webClientMediaFolderViewMode") Then
            Me.WebClientMediaFolderViewMode = GetInteger(node, "webClientMediaFolderViewMode")
          End If
          If node.HasAttribute("webClientExplorerIconsSizeValue") Then
            Me.WebClientExplorerIconsSizeValue = GetInteger(node, "webClientExplorerIconsSizeValue")
          End If


          If node.HasAttribute("currentPreviewStyle") Then
            Me.CurrentPreviewStyle = CType(GetInteger(node, "currentPreviewStyle"), PreviewStyle)
          End If

          If node.HasAttribute("currentDocumentPreviewStyle") Then
            Me.CurrentDocumentPreviewStyle = CType(GetInteger(node, "currentDocumentPreviewStyle"), DocumentPreviewStyle)
          End If


          If node.HasAttribute("fronPageViewEnabled") Then
            Me.FronPageViewEnabled = GetBoolean(node, "fronPageViewEnabled")
          End If

          If node.HasAttribute("vPreviewOffset") Then
            ' These offsets pass through their clamping setters, so a saved value outside 1 to 100
            ' loads as 30.
            Me.VPreviewOffset = GetInteger(node, "vPreviewOffset")
          End If


          If node.HasAttribute("hPreviewOffset") Then
            Me.HPreviewOffset = GetInteger(node, "hPreviewOffset")
          End If

          If node.HasAttribute("agendaMeetingVPreviewOffset") Then
            Me.AgendaMeetingVPreviewOffset = GetInteger(node, "agendaMeetingVPreviewOffset")
          End If


          If node.HasAttribute("agendaMeetingHPreviewOffset") Then
            Me.AgendaMeetingHPreviewOffset = GetInteger(node, "agendaMeetingHPreviewOffset")
          End If

          If node.HasAttribute("previewFormState") Then
            Me.PreviewFormState = CType(GetInteger(node, "previewFormState"), FormWindowState)
          End If
          If node.HasAttribute("previewFormWidth") Then
            Me.PreviewFormWidth = GetInteger(node, "previewFormWidth")
          End If
          If node.HasAttribute("previewFormHeight") Then
            Me.PreviewFormHeight = GetInteger(node, "previewFormHeight")
          End If
          If node.HasAttribute("previewFormX") Then
            Me.PreviewFormX = GetInteger(node, "previewFormX")
          End If
          If node.HasAttribute("previewFormY") Then
            Me.PreviewFormY = GetInteger(node, "previewFormY")
          End If

          If node.HasAttribute("previewFormSecondScreen") Then
            Me.PreviewFormSecondScreen = GetBoolean(node, "previewFormSecondScreen")
          End If

          If node.HasAttribute("SPREADSHEETCOMPAREPath") Then
            Me.SPREADSHEETCOMPAREPath = GetString(node, "SPREADSHEETCOMPAREPath")
          End If

          If node.HasAttribute("selectContactFromSortColumnIndex") Then
            Me.SelectContactFromSortColumnIndex = GetInteger(node, "selectContactFromSortColumnIndex")
          End If

          If node.HasAttribute("selectContactFromSortDirection") Then
            Me.SelectContactFromSortDirection = GetBoolean(node, "selectContactFromSortDirection")
          End If

          If node.HasAttribute("activeDocumentFrontPageView") Then
            ' The view must be restored before the format. Setting a view other than
            ' DocumentFormat clears ActiveDocumentFrontPageFormat, and the next step then writes
            ' the saved format back.
            Me.ActiveDocumentFrontPageView = CType(GetInteger(node, "activeDocumentFrontPageView"), FrontPageView)
          End If
          If node.HasAttribute("activeDocumentFrontPageFormat") Then
            Me.ActiveDocumentFrontPageFormat = GetString(node, "activeDocumentFrontPageFormat")
          End If


          If node.HasAttribute("activeFileFrontPageView") Then
            Me.ActiveFileFrontPageView = CType(GetInteger(node, "activeFileFrontPageView"), FrontPageView)
          End If


          ' Each list is replaced only when its attribute exists and is non-empty. Otherwise the
          ' current list, possibly created lazily, stays.
          If node.HasAttribute("composePdfFormStatesString") Then
            Dim formStates = GetString(node, "composePdfFormStatesString")

            If Not String.IsNullOrEmpty(formStates) Then
              Me.ComposePdfFormStates = GartaNiaObjectList(Of FormState).FromXmlString(formStates)
            End If
          End If

          If node.HasAttribute("signingTabEditorStatesString") Then
            Dim formStates = GetString(node, "signingTabEditorStatesString")

            If Not String.IsNullOrEmpty(formStates) Then
              Me.SigningTabEditorStates = GartaNiaObjectList(Of FormState).FromXmlString(formStates)
            End If
          End If

          If node.HasAttribute("propertyManagerFormStatesString") Then
            Dim formStates = GetString(node, "propertyManagerFormStatesString")

            If Not String.IsNullOrEmpty(formStates) Then
              Me.PropertyManagerFormStates = GartaNiaObjectList(Of FormState).FromXmlString(formStates)
            End If
          End If

          If node.HasAttribute("combineDocumentsFormStatesString") Then
            Dim formStates = GetString(node, "combineDocumentsFormStatesString")

            If Not String.IsNullOrEmpty(formStates) Then
              Me.CombineDocumentsFormStates = GartaNiaObjectList(Of FormState).FromXmlString(formStates)
            End If
          End If

          ' Reads the "Mask" spelling of the attribute and assigns it to the "Masl" property
          ' through its private setter.
          If node.HasAttribute("combineDocumentsMaskAndStampFormStatesString") Then
            Dim formStates = GetString(node, "combineDocumentsMaskAndStampFormStatesString")

            If Not String.IsNullOrEmpty(formStates) Then
              Me.CombineDocumentsMaslAndStampFormStates = GartaNiaObjectList(Of FormState).FromXmlString(formStates)
            End If
          End If


          If node.HasAttribute("composePDFCropFormStatesString") Then
            Dim formStates = GetString(node, "composePDFCropFormStatesString")

            If Not String.IsNullOrEmpty(formStates) Then
              Me.ComposePDFCropFormStates = GartaNiaObjectList(Of FormState).FromXmlString(formStates)
            End If
          End If

          If node.HasAttribute("quickSearchSelectedItem") Then
            Me.QuickSearchSelectedItem = CType(GetInteger(node, "quickSearchSelectedItem"), QuickSearchItem)
          End If

          If node.HasAttribute("quickSearchSelectedParameter") Then
            Me.QuickSearchSelectedParameter = CType(GetInteger(node, "quickSearchSelectedParameter"), QuickSearchItemParameter)
          End If

          If node.HasAttribute("abUserTypeFilterValue") Then
            Me.ABUserTypeFilterValue = CType(GetInteger(node, "abUserTypeFilterValue"), UserTypeFilter)
          End If


          If node.HasAttribute("abUserStatusValue") Then
            Me.ABUserStatusValue = CType(GetInteger(node, "abUserStatusValue"), UserStatusFilter)
          End If


          If node.HasAttribute("shareAfterPublishingToOneDrive") Then
            ' Unlike its neighbours, this line assigns without the Me prefix; the effect is the
            ' same.
            ShareAfterPublishingToOneDrive = GetBoolean(node, "shareAfterPublishingToOneDrive")
          End If

          If node.HasAttribute("applyPropertiesRule") Then
            Me.ApplyPropertiesRule = GetString(node, "applyPropertiesRule")
          Else
            Me.ApplyPropertiesRule = String.Empty
          End If

          If node.HasAttribute("webDontShowWarningDownloadDialog") Then
            Me.WebDontShowWarningDownloadDialog = GetBoolean(node, "webDontShowWarningDownloadDialog")
          End If


        End If
      Catch ex As Exception
        ' The message carries the user id, the preferences Type and the current stack trace to
        ' help identify which stored record failed to load.
        Dim m As String = String.Format("96933 - Debug: UnPackXml: userId: {0}, type: {1}", Me.UserId, Me.Type.ToString) & vbNewLine & Environment.StackTrace
        Dim exc As New Exception(m, ex)

        ' The second argument to LogFromServer is True; its meaning is defined by that method.
        Log.LogException.LogFromServer(Me.Provider, exc, True)

        ' Callers receive the new wrapper exception, not the original one; the original stays
        ' reachable as its InnerException.
        Throw exc
      End Try
    End Sub


    ''' <summary>
    ''' Returns a new, unsaved preferences object for the provider's user. A Nothing provider is
    ''' rejected here with ArgumentNullException before construction.
    ''' </summary>
    Public Shared Function Create(provider As Model.Provider, screenWidth As Integer, screenHeight As Integer) As ApplicationUserPreferences
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Dim appUserPrefs As New ApplicationUserPreferences(provider)

      ' Only an exact 1024 by 768 screen presets the sizes. For example, 1280 by 1024 or 1024 by
      ' 800 leaves the window and explorer sizes at -1.
      If screenWidth = MINIMUM_SUPPORTED_SCREEN_WIDTH And screenHeight = MINIMUM_SUPPORTED_SCREEN_HEIGHT Then
        appUserPrefs.GartaNiaWidth = MINIMUM_SUPPORTED_SCREEN_WIDTH
        appUserPrefs.GartaNiaHeight = MINIMUM_SUPPORTED_SCREEN_HEIGHT
        appUserPrefs.AdministrationExplorerWidth = MINIMUM_SUPPORTED_SCREEN_WIDTH
        appUserPrefs.AdministrationExplorerHeight = MINIMUM_SUPPORTED_SCREEN_HEIGHT

      End If

      Return appUserPrefs
    End Function

    ''' <summary>
    ''' Loads the stored application preferences for a user. It returns the first entry the provider
    ''' yields, or Nothing when the list is Nothing or empty.
    ''' </summary>
    Public Shared Function LoadByUserIdNew(provider As Model.Provider, userId As Integer) As ApplicationUserPreferences
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If


      Dim preferencesList As GartaNiaObjectList(Of UserPreferences)

      ' For a web service provider the load runs on the object returned by Clone. That object is
      ' disposed afterwards, and the provider passed in is never disposed by this method.
      If TypeOf provider Is Providers.WebService.Provider Then
        Dim wsProvider As Providers.WebService.Provider = DirectCast(provider, Providers.WebService.Provider).Clone

        preferencesList = wsProvider.UserPreferences.LoadByUserIdNew(userId, UserPreferencesEnum.ApplicationPreferences)

        If Not wsProvider Is Nothing Then
          wsProvider.Dispose()
        End If

        wsProvider = Nothing
      Else
        preferencesList = provider.UserPreferences.LoadByUserIdNew(userId, UserPreferencesEnum.ApplicationPreferences)
      End If

      If preferencesList IsNot Nothing AndAlso preferencesList.Count > 0 Then
        ' Only the first entry is used; any others are ignored. DirectCast throws
        ' InvalidCastException if that entry is not an ApplicationUserPreferences.
        Return DirectCast(preferencesList.Item(0), ApplicationUserPreferences)
      Else
        Return Nothing
      End If
    End Function

    ''' <summary>
    ''' Builds a diagnostic text listing how many settings exist and each key as "Name (number)",
    ''' one per line. With two keys the result has three lines: the count line and one per key.
    ''' </summary>
    Public Function Debug_GetSettingsInfo() As String
      If Me.UserSettings Is Nothing Then
        Return String.Empty
      Else
        Dim sb As New System.Text.StringBuilder

        sb.AppendLine(String.Format("Count of UserSettings: {0}", Me.UserSettings.Count))

        ' Keys are listed in the order the dictionary enumerates them; CInt shows each key's
        ' underlying enum number.
        For Each enumValue In Me.UserSettings.Keys
          sb.AppendLine(String.Format("{0} ({1})", enumValue.ToString, CInt(enumValue).ToString))
        Next

        Return sb.ToString
      End If
    End Function


  End Class
End Namespace
