' Holds the explorer form's state as properties. Most are plain flags over private backing fields
' that other parts of the form read and set. The search filter control, the global menu, the
' explorer-view setting and the identifier are built on first read and kept in their fields, so
' later reads return the same value. The selection queries combine the OU tree explorer and the
' media explorer, and the type checks walk GetSelectedOUItems. The constructor chains to the
' parameterless constructor, records identity, creation time and start-up input, then measures
' text to decide IsBigFontUsed.
Imports System.Collections.ObjectModel
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Rendering
Imports GartaNia.Client.UserInterface.Search.SearchFilterFlowControlBase
Imports GartaNia.Client.UserInterface.Search
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Client.UserInterface.ExplorerControls
Imports System.Web
Imports GartaNia.Client.UserInterface.OU
Imports System.Messaging
Imports GartaNia.Client.UserInterface.HierachyItems
Imports GartaNia.Fundamentals.Model.GartaNiaWorkClasses
Imports DevComponents.DotNetBar.SuperGrid
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Menu
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Client.ClientInterfaces
Imports GartaNia.Client.UserInterface.Forms.ExternalPublish
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Client.UserInterface.HierarchyItems
Imports GartaNia.Client.UserInterface.Helpers
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.SupportForms


Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

#Region "Variables/Properties"

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses on this field attach to whatever instance is
    ''' assigned; assigning a new form moves those handlers to it.
    ''' </summary>
    Public WithEvents UserPreferencesForm As UserPreferences
    Private Property RecordId() As String
        Get
            Return _RecordId
        End Get
        Set(ByVal Value As String)
            _RecordId = Value
        End Set
    End Property

    ''' <summary>
    ''' Set only by the argument constructor below, from the command-line arguments it receives.
    ''' </summary>
    Friend Property CommandLines() As ReadOnlyCollection(Of String)

    ''' <summary>
    ''' Holds the XML document passed to the argument constructor alongside the command-line
    ''' arguments.
    ''' </summary>
    Private Property XmlDocumentFromShortcut() As System.Xml.XmlDocument

    ''' <summary>
    ''' Built lazily: the first read creates and configures the control and places it in
    ''' SearchLayoutPanel, so SearchLayoutPanel must already exist when this is first read.
    ''' </summary>
    Public Property SearchFilterFlowControl As SearchFilterFlowControl
        Get
            ' The control is built only while the backing field is empty; a control assigned
            ' through the setter is returned as it is, without this configuration or placement.
            If _SearchFilterFlowControl Is Nothing Then
                _SearchFilterFlowControl = New SearchFilterFlowControl
                _SearchFilterFlowControl.AutoScrollMargin = New System.Drawing.Size(10, 10)
                _SearchFilterFlowControl.BackColor = System.Drawing.Color.Transparent
                _SearchFilterFlowControl.CanResize = True
                _SearchFilterFlowControl.DisableSearchFilterSearchLocation = False
                _SearchFilterFlowControl.Dock = System.Windows.Forms.DockStyle.Fill
                _SearchFilterFlowControl.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                _SearchFilterFlowControl.HideTabs = False
                _SearchFilterFlowControl.InDesign = False
                ' Integers are cast straight into the enum types here; such a cast does not check
                ' that a member with that value exists.
                _SearchFilterFlowControl.ItemsPerPage = CType(20, SearchItemsPerPage)
                _SearchFilterFlowControl.LastABSearchPreference = Nothing
                _SearchFilterFlowControl.LastSearchPreference = Nothing
                _SearchFilterFlowControl.LocateIfOne = False
                _SearchFilterFlowControl.Name = "SearchFilterFlowControl"
                _SearchFilterFlowControl.NumberOfSearchResults = CType(0, SearchResultNumber)
                _SearchFilterFlowControl.ParentColorScheme = CType(0, eOffice2007ColorScheme)
                _SearchFilterFlowControl.SearchDrafts = False
                _SearchFilterFlowControl.SearchPhonetic = False
                _SearchFilterFlowControl.SearchResultViewId = 0
                _SearchFilterFlowControl.SearchResultViewName = Nothing
                _SearchFilterFlowControl.SearchSynonyms = False
                _SearchFilterFlowControl.SearchText = ""
                _SearchFilterFlowControl.SelectedNodeBase = Nothing
                _SearchFilterFlowControl.Sorting = CType(0, SearchSorting)
                _SearchFilterFlowControl.StartNodeDict = Nothing
                _SearchFilterFlowControl.SuppressLoadingPreferences = False
                _SearchFilterFlowControl.TabIndex = 2
                If SearchLayoutPanel.Controls.Contains(_SearchFilterFlowControl) Then
                    SearchLayoutPanel.Controls.Remove(_SearchFilterFlowControl)
                End If
                ' Adding with column and row places the control in the first cell, column 0 and
                ' row 0, of the layout panel.
                SearchLayoutPanel.Controls.Add(_SearchFilterFlowControl, 0, 0)

            End If
            Return _SearchFilterFlowControl
        End Get
        Set(value As SearchFilterFlowControl)
            ' Replaces only the reference; the old control stays in SearchLayoutPanel and the new
            ' one is not added there.
            _SearchFilterFlowControl = value
        End Set
    End Property

    Public Property RespondToSelect() As Boolean
        Get
            Return _RespondToSelect
        End Get
        Set(ByVal Value As Boolean)
            _RespondToSelect = Value
        End Set
    End Property

    Public Property LocateInOUInProgress() As Boolean
        Get
            Return _LocateInOUInProgress
        End Get
        Set(ByVal value As Boolean)
            _LocateInOUInProgress = value
        End Set
    End Property

    Public Property AskForSynchronization_Start() As Boolean
        Get
            Return _AskForSynchronization_Start
        End Get
        Set(ByVal Value As Boolean)
            _AskForSynchronization_Start = Value
        End Set
    End Property

    Public Property AskForSynchronization_Exit() As Boolean
        Get
            Return _AskForSynchronization_Exit
        End Get
        Set(ByVal Value As Boolean)
            _AskForSynchronization_Exit = Value
        End Set
    End Property


    Public Property DetailedSearchView() As Boolean
        Get
            Return _DetailedSearchView
        End Get
        Set(ByVal Value As Boolean)
            _DetailedSearchView = Value
        End Set
    End Property

    Public Property ExistListSearchResult() As Boolean
        Get
            Return _ExistListSearchResult
        End Get
        Set(ByVal Value As Boolean)
            _ExistListSearchResult = Value
        End Set
    End Property


    ''' <summary>
    ''' A missing SearchResults counts the same as an empty one, so this is True only for a non-null
    ''' result list holding at least one item.
    ''' </summary>
    Public ReadOnly Property ExistDetailSearchResult() As Boolean
        Get
            If SearchResults IsNot Nothing AndAlso SearchResults.ItemCount > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Property SuppressSearch() As Boolean
        Get
            Return _SuppressSearch
        End Get
        Set(ByVal Value As Boolean)
            _SuppressSearch = Value
        End Set
    End Property

    Public Property IsSearchListActive() As Boolean
        Get
            Return _IsSearchListActive
        End Get
        Set(ByVal Value As Boolean)
            _IsSearchListActive = Value
        End Set
    End Property


    Public Property IsBigFontUsed() As Boolean
        Get
            Return _IsBigFontUsed
        End Get
        Set(ByVal value As Boolean)
            _IsBigFontUsed = value
        End Set
    End Property

    Public Property OfflineGartaNiaSize As Size
        Get
            Return _OfflineGartaNiaSize
        End Get
        Set(ByVal value As Size)
            _OfflineGartaNiaSize = value
        End Set
    End Property

    Public Property OfflineGartaNiaWindowState As FormWindowState
        Get
            Return _OfflineGartaNiaWindowState
        End Get
        Set(ByVal value As FormWindowState)
            _OfflineGartaNiaWindowState = value
        End Set
    End Property


    ''' <summary>
    ''' The OU tree explorer is checked first. The media explorer counts only when it is visible and
    ''' has more than one selected item, so two selected items in a hidden media explorer give
    ''' False.
    ''' </summary>
    Public ReadOnly Property ExporerMultipleSelectionExist() As Boolean
        Get
            If Me.CurrentOUTreeExplorer IsNot Nothing AndAlso Me.CurrentOUTreeExplorer.MultipleSelectionExist Then
                Return True
            ElseIf Me.MediaExplorer IsNot Nothing AndAlso Me.MediaExplorer.SelectedHierarchyItems.Count > 1 AndAlso Me.MediaExplorer.Visible Then
                Return True
            Else

                Return False
            End If

        End Get


    End Property
    ''' <summary>
    ''' This and the three type checks below share one pattern: the first item of another type
    ''' returns False. An empty selection never enters the loop and therefore yields True.
    ''' </summary>
    Public ReadOnly Property ExporerMultipleSelectionContainsOnlyOUs() As Boolean
        Get

            For Each item As OUItem In GetSelectedOUItems()
                If item.Type <> NodeType.OrganizationUnit Then
                    Return False
                End If
            Next
            Return True

        End Get
    End Property


    Public ReadOnly Property ExporerMultipleSelectionContainsOnlyOUFolders() As Boolean
        Get

            For Each item As OUItem In GetSelectedOUItems()
                If item.Type <> NodeType.OrganizationUnitFolder Then
                    Return False
                End If
            Next
            Return True

        End Get
    End Property

    Public ReadOnly Property ExporerMultipleSelectionContainsOnlyFiles() As Boolean
        Get

            For Each item As OUItem In GetSelectedOUItems()
                ' Files and recordings both count as files, so a selection mixing the two still
                ' returns True.
                If item.Type <> NodeType.File AndAlso item.Type <> NodeType.Recording Then
                    Return False
                End If
            Next
            Return True

        End Get
    End Property


    Public ReadOnly Property ExporerMultipleSelectionContainsOnlyFileFolders() As Boolean
        Get

            For Each item As OUItem In GetSelectedOUItems()
                If item.Type <> NodeType.FileFolder Then
                    Return False
                End If
            Next
            Return True

        End Get
    End Property

    Public ReadOnly Property ExporerMultipleSelectionContainsOnlyDocuments() As Boolean
        Get

            For Each item As OUItem In GetSelectedOUItems()
                ' Plain documents and DocuShare documents both pass, so a mixed selection of the
                ' two returns True.
                If item.Type <> NodeType.Document AndAlso item.Type <> NodeType.DocuShareDocument Then
                    Return False
                End If
            Next
            Return True

        End Get
    End Property


    ''' <summary>
    ''' Stays False unless the OU tree explorer exists, has a multiple selection and reports all
    ''' selected items as pictures. A single selected picture therefore gives False, and the media
    ''' explorer is never consulted.
    ''' </summary>
    Public ReadOnly Property AreAllSelectedItemsPictures As Boolean
        Get
            Dim result As Boolean = False
            If Me.CurrentOUTreeExplorer IsNot Nothing Then
                If Me.CurrentOUTreeExplorer.MultipleSelectionExist Then
                    If Me.CurrentOUTreeExplorer.AreAllSelectedItemsPictures Then
                        result = Me.CurrentOUTreeExplorer.AreAllSelectedItemsPictures
                    End If
                End If
            End If
            Return result

        End Get
    End Property


#Region "Color Scheme"
    ''' <summary>
    ''' Read from the main ribbon on every call rather than cached, so it follows any change made to
    ''' the ribbon's color table.
    ''' </summary>
    Public ReadOnly Property ColorScheme() As eOffice2007ColorScheme
        Get
            Return MainRibbon.Office2007ColorTable
        End Get
    End Property

#End Region


    Public Property NeedPerformHiddenOnLoadActions() As Boolean
        Get
            Return _NeedPerformHiddenOnLoadActions
        End Get
        Set(ByVal Value As Boolean)
            _NeedPerformHiddenOnLoadActions = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts as True and is exposed through IHiddableForm, so the close actions run unless
    ''' something clears this flag first.
    ''' </summary>
    Public Property NeedPerformCloseActions() As Boolean = True Implements IHiddableForm.NeedPerformCloseActions

    ''' <summary>
    ''' Both conditions must hold: in hidden mode, any explorer instance other than the main form
    ''' still returns False.
    ''' </summary>
    Public ReadOnly Property IsHiddenMode() As Boolean
        Get
            Return My.Application.IsHiddenMode AndAlso Me.Equals(My.MyApplication._MainForm)
        End Get
    End Property


    Private Property ExplorerWasShown As Boolean

    ''' <summary>
    ''' Shared and read from the global settings on every access. DirectCast throws if the stored
    ''' value is not a DropDownValueNew.
    ''' </summary>
    Public Shared ReadOnly Property NumberOfMRU() As Integer
        Get
            Return DirectCast(GartaNia.Fundamentals.Model.Settings.AllSettings(GartaNia.Fundamentals.Model.Setting.SettingEnum.MaxNumberOfMRUOnPage).Value, GartaNia.Fundamentals.Model.Setting.DropDownValueNew).GetMRUOnPage(GartaNia.Fundamentals.Model.Setting.TypeSetting.WindowsIntegratedLogin)
        End Get
    End Property

    ''' <summary>
    ''' Computed once and cached in a nullable field. The setting counts as present whenever
    ''' GetSetting returns an entry, whatever that entry holds, and later changes are not picked up
    ''' by this instance.
    ''' </summary>
    Public ReadOnly Property IsExplorerViewUserSetting As Boolean
        Get
            If Not _IsExplorerViewUserSetting.HasValue Then
                If Settings.UserSettingsDictionary.GetSetting(GartaNia.Fundamentals.Model.Setting.SettingEnum.ToggleExplorerView) IsNot Nothing Then
                    _IsExplorerViewUserSetting = True
                Else
                    _IsExplorerViewUserSetting = False
                End If
            End If
            Return _IsExplorerViewUserSetting
        End Get
    End Property

    Private Property IsLoaded As Boolean
    ''' <summary>
    ''' Recomputed on every read from the ribbon's currently selected tab, so it is never stale.
    ''' </summary>
    Private ReadOnly Property SelectedMainRibbonTab() As RibbonTabEnumItem
        Get
            Return GetRibbonTabEnumItemByMainRibbonSelectedTab()
        End Get
    End Property

    Private Property IsBeingClosed As Boolean
    Private Property IsBeingLoggedOut As Boolean

    ''' <summary>
    ''' The first read tries to load the stored global menu and falls back to creating a new one
    ''' when loading returns Nothing. Assigning Nothing through the setter makes the next read load
    ''' it again.
    ''' </summary>
    Public Property GlobalMenu As GartaNia.Fundamentals.Model.Menu.UserDefinedMenu
        Get
            If _GlobalMenu Is Nothing Then
                _GlobalMenu = Fundamentals.Model.Menu.UserDefinedMenu.LoadGlobalMenu(GartaNia.Client.Common.MyApplication.Provider)
                If _GlobalMenu Is Nothing Then
                    _GlobalMenu = Fundamentals.Model.Menu.UserDefinedMenu.Create(GartaNia.Client.Common.MyApplication.Provider)
                End If
            End If
            Return _GlobalMenu
        End Get
        Set(ByVal value As GartaNia.Fundamentals.Model.Menu.UserDefinedMenu)
            _GlobalMenu = value
        End Set
    End Property

    ''' <summary>
    ''' True only when the agenda tab is checked and the agenda explorer exists and is visible; a
    ''' checked tab with a hidden explorer gives False.
    ''' </summary>
    Public ReadOnly Property IsAgendaExplorerActive As Boolean
        Get
            If Me.AgendaRibbonTabItem.Checked AndAlso Me.AgendaExplorer IsNot Nothing AndAlso Me.AgendaExplorer.Visible Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private ReadOnly Property EnableCustomViews As Boolean
        Get
            'everyone is allowed to create a custom view
            _EnableCustomViews = True

            Return _EnableCustomViews
        End Get
    End Property

    Public ReadOnly Property QuickSearchTextBoxIsFocused As Boolean
        Get
            ' Passes the question straight to ParentFileControl, so that control must exist before
            ' this is read.
            Return ParentFileControl.QuickSearchTextBoxIsFocused
        End Get
    End Property


    ''' <summary>
    ''' Generated on demand: if the field is still empty, a new GUID string is created and kept, so
    ''' the value stays the same for the form's life.
    ''' </summary>
    Public ReadOnly Property Identifier As String
        Get
            If String.IsNullOrEmpty(_Identifier) Then
                _Identifier = Guid.NewGuid().ToString
            End If
            Return _Identifier
        End Get
    End Property
    ''' <summary>
    ''' Filled in by the argument constructor at the moment the form is built.
    ''' </summary>
    Friend ReadOnly Property Created As Date
        Get
            Return _Created
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The parameterless constructor runs first, so the form and its controls exist before the
    ''' fields below are set and before CreateGraphics is called on the form.
    ''' </summary>
    Public Sub New(ByVal commandLineArguments As ReadOnlyCollection(Of String), ByVal xmlDocument As System.Xml.XmlDocument)
        Me.New()
        _Identifier = Guid.NewGuid().ToString
        _Created = Date.Now
        CommandLines = commandLineArguments
        XmlDocumentFromShortcut = xmlDocument
        Dim textSize As Size
        ' Measures one lowercase letter in the form's current font; the Using block disposes the
        ' Graphics object once the size is taken.
        Using g As System.Drawing.Graphics = Me.CreateGraphics()
            textSize = TextRenderer.MeasureText(g, "a", Me.Font)
        End Using
        ' A measured width of 15 pixels or more sets IsBigFontUsed, while 14 leaves the flag as it
        ' was. The flag is never cleared here.
        If textSize.Width >= 15 Then
            IsBigFontUsed = True
        End If
    End Sub

End Class
End Namespace
