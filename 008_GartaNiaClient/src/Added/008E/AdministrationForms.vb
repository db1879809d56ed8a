' The administration windows the main window opens from its administration panel and ribbon
' (GartaNiaExplorer.66/.76/.77/.79/.81/.82/.83.vb), written from those callers: each lists the
' records of its model (loaded through the provider when the window opens); the windows whose
' records the model of this version does not hold list nothing.
Imports System.Windows.Forms

Namespace UserInterface.Forms

    ''' <summary>
    ''' A window that lists records in a read-only grid (one column per public property of the
    ''' records); Refresh loads them again. The records come from the loader given when made.
    ''' </summary>
    Public Class ModelListForm
        Inherits BaseClasses.GartaNiaBaseForm

        Protected ReadOnly Grid As New DataGridView() With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells}
        Protected ReadOnly ButtonPanel As New FlowLayoutPanel() With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
        Private ReadOnly _CloseButton As New Button() With {.AutoSize = True, .DialogResult = DialogResult.Cancel}
        Private ReadOnly _RefreshButton As New Button() With {.AutoSize = True}
        Private ReadOnly _Loader As Func(Of Fundamentals.Model.Provider, IEnumerable)

        Public Sub New(titleLabel As String, loader As Func(Of Fundamentals.Model.Provider, IEnumerable))
            _Loader = loader
            Text = Client.Label.GetLabel(titleLabel)
            Size = New Size(760, 520)
            StartPosition = FormStartPosition.CenterParent
            _CloseButton.Text = Client.Label.GetLabel("@General_Close")
            _RefreshButton.Text = Client.Label.GetLabel("@General_Refresh")
            ButtonPanel.Controls.Add(_CloseButton)
            ButtonPanel.Controls.Add(_RefreshButton)
            CancelButton = _CloseButton
            Controls.Add(Grid)
            Controls.Add(ButtonPanel)
            AddHandler _RefreshButton.Click, Sub(sender As Object, e As EventArgs) LoadRecords()
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            LoadRecords()
        End Sub

        Protected Shared ReadOnly Property Provider As Fundamentals.Model.Provider
            Get
                Return Common.MyApplication.Provider
            End Get
        End Property

        ''' <summary>The record of the selected row, or Nothing.</summary>
        Public ReadOnly Property SelectedRecord As Object
            Get
                If Grid.CurrentRow Is Nothing Then Return Nothing
                Return Grid.CurrentRow.DataBoundItem
            End Get
        End Property

        ''' <summary>Loads the records (again) into the grid; a failure is shown and leaves the grid empty.</summary>
        Public Sub LoadRecords()
            Dim records As IEnumerable = Nothing
            Try
                If Provider IsNot Nothing AndAlso _Loader IsNot Nothing Then records = _Loader(Provider)
            Catch ex As Exception
                Common.MyApplication.MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try
            Grid.DataSource = If(TryCast(records, IList), New List(Of Object)(If(records, New Object() {}).Cast(Of Object)()))
        End Sub
    End Class

    ''' <summary>A settings window that knows whether the user changed something not yet saved.</summary>
    Public Interface ISettingsEditor
        Function IsChanged() As Boolean
    End Interface

    ''' <summary>
    ''' The user's options: the colour scheme of the windows. OK saves the user's preferences and
    ''' tells the main window (ColorSchemeChanged, SettingsChanged).
    ''' </summary>
    Public Class UserPreferences
        Inherits BaseClasses.GartaNiaBaseForm
        Implements ISettingsEditor

        ''' <summary>Which part of the options the window opens on.</summary>
        Public Enum TypePreferences
            OptionsNew
        End Enum

        Public Event ColorSchemeChanged(colorScheme As DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme)
        Public Event SettingsChanged(sender As Object, e As SettingsChangedArgs)

        Private ReadOnly _ColorSchemeBox As New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .Dock = DockStyle.Top}
        Private ReadOnly _OkButton As New Button() With {.AutoSize = True, .DialogResult = DialogResult.OK}
        Private ReadOnly _CancelButton As New Button() With {.AutoSize = True, .DialogResult = DialogResult.Cancel}
        Private _LoadedScheme As Fundamentals.Model.Preferences.ApplicationUserPreferences.ColorSchemes

        Public ReadOnly Property PreferencesType As TypePreferences
        Public ReadOnly Property IsModal As Boolean

        Public Sub New(type As TypePreferences, isModal As Boolean)
            PreferencesType = type
            Me.IsModal = isModal
            Text = Client.Label.GetLabel("@general_options")
            Size = New Size(420, 160)
            StartPosition = FormStartPosition.CenterParent
            For Each scheme As Fundamentals.Model.Preferences.ApplicationUserPreferences.ColorSchemes In [Enum].GetValues(GetType(Fundamentals.Model.Preferences.ApplicationUserPreferences.ColorSchemes))
                _ColorSchemeBox.Items.Add(scheme)
            Next
            _OkButton.Text = Client.Label.GetLabel("@general_ok")
            _CancelButton.Text = Client.Label.GetLabel("@general_cancel")
            Dim buttons As New FlowLayoutPanel() With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            buttons.Controls.Add(_CancelButton)
            buttons.Controls.Add(_OkButton)
            Controls.Add(_ColorSchemeBox)
            Controls.Add(buttons)
            AcceptButton = _OkButton
            CancelButton = _CancelButton
            AddHandler _OkButton.Click, AddressOf OkButton_Click
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            ShowPreferences()
        End Sub

        Private Sub ShowPreferences()
            Dim preferences As Fundamentals.Model.Preferences.ApplicationUserPreferences = Common.MyApplication.ApplicationUserPreferences
            If preferences IsNot Nothing Then _LoadedScheme = preferences.ColorScheme
            _ColorSchemeBox.SelectedItem = _LoadedScheme
        End Sub

        ''' <summary>Shows the preferences again after the setting was changed elsewhere (the window shows the stored values).</summary>
        Public Sub ReloadSetting(setting As Fundamentals.Model.Setting.SettingEnum)
            ShowPreferences()
        End Sub

        Public Function IsChanged() As Boolean Implements ISettingsEditor.IsChanged
            Return _ColorSchemeBox.SelectedItem IsNot Nothing AndAlso CType(_ColorSchemeBox.SelectedItem, Fundamentals.Model.Preferences.ApplicationUserPreferences.ColorSchemes) <> _LoadedScheme
        End Function

        Private Sub OkButton_Click(sender As Object, e As EventArgs)
            Dim preferences As Fundamentals.Model.Preferences.ApplicationUserPreferences = Common.MyApplication.ApplicationUserPreferences
            If preferences Is Nothing OrElse Not IsChanged() Then Return
            Dim scheme As Fundamentals.Model.Preferences.ApplicationUserPreferences.ColorSchemes = CType(_ColorSchemeBox.SelectedItem, Fundamentals.Model.Preferences.ApplicationUserPreferences.ColorSchemes)
            preferences.ColorScheme = scheme
            preferences.Save()
            _LoadedScheme = scheme
            RaiseEvent ColorSchemeChanged(If(scheme = Fundamentals.Model.Preferences.ApplicationUserPreferences.ColorSchemes.Black,
                                             DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme.Black, DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme.Blue))
            RaiseEvent SettingsChanged(Me, New SettingsChangedArgs(New ChangedSettingsDictionary(), Global.GartaNia.UserInterface.Forms.MsgBoxForm.Jobs.Edit))
        End Sub
    End Class

    ''' <summary>The user defined menus (document, file, contact and global menus), one tab per menu opened.</summary>
    Public Class MenuBuilder
        Inherits ModelListForm

        Public ReadOnly MenuBuilderTabControl As New AdministrationExplorer.AdministrationTabs() With {.Dock = DockStyle.Top, .Height = 160}

        Public Sub New()
            MyBase.New("@General_MenuBuilder", Function(p) [Enum].GetValues(GetType(Fundamentals.Enums.UserDefinedMenuType)).Cast(Of Fundamentals.Enums.UserDefinedMenuType)() _
                                                   .Where(Function(t) t <> Fundamentals.Enums.UserDefinedMenuType.NotSet) _
                                                   .SelectMany(Function(t) Fundamentals.Model.Menu.UserDefinedMenu.LoadByType(p, t)).ToList())
            Controls.Add(MenuBuilderTabControl)
        End Sub
    End Class

    ''' <summary>The reports.</summary>
    Public Class ReportManager
        Inherits ModelListForm

        Public Sub New()
            MyBase.New("@General_ReportManager", Function(p) Fundamentals.Model.LicenseManager.Reporting.Report.LoadAll(p))
        End Sub
    End Class

    ''' <summary>The webhooks: the model of this version holds none, so the list is empty.</summary>
    Public Class WebhooksManagerForm
        Inherits ModelListForm

        Public Sub New()
            MyBase.New("@General_WebhookManager", Nothing)
        End Sub
    End Class

    ''' <summary>The modules of the licence and whether each is licensed.</summary>
    Public Class LicenseModules
        Inherits ModelListForm

        Public Property IsEditMode As Boolean
        Public Property StyleCommandExist As Boolean

        Public Sub New(license As Fundamentals.Model.License.License)
            MyBase.New("@General_LicenseModules", Function(p) [Enum].GetValues(GetType(Fundamentals.Model.License.LicenseType)).Cast(Of Fundamentals.Model.License.LicenseType)().Distinct() _
                                                      .Select(Function(t) New LicenseModuleRow(t, license IsNot Nothing AndAlso license.HasModule(t))).ToList())
        End Sub

        ''' <summary>One module of the licence.</summary>
        Public Class LicenseModuleRow
            Public Sub New(type As Fundamentals.Model.License.LicenseType, licensed As Boolean)
                Me.Module = type
                Me.Licensed = licensed
            End Sub

            Public ReadOnly Property [Module] As Fundamentals.Model.License.LicenseType
            Public ReadOnly Property Licensed As Boolean
        End Class
    End Class

    ''' <summary>The labels (texts) of the user interface.</summary>
    Public Class LabelEditForm
        Inherits ModelListForm

        Public Sub New()
            MyBase.New("@General_Labels", Function(p) Fundamentals.Model.Localization.Label.LoadAll(p))
        End Sub
    End Class

    ''' <summary>The mobile devices of the users.</summary>
    Public Class ActiveMobileUsers
        Inherits ModelListForm

        Public Sub New()
            MyBase.New("@General_ActiveMobileUsers", Function(p) Fundamentals.Model.Users.UserMobile.LoadAll(p))
        End Sub
    End Class

    ''' <summary>The explorer views.</summary>
    Public Class ExplorerViewForm
        Inherits ModelListForm

        Public Sub New()
            MyBase.New("@General_ExplorerViews", Function(p) Fundamentals.Model.Explorers.ExplorerView.LoadAll(p, False))
        End Sub
    End Class

    ''' <summary>
    ''' Picks a contact (of the recently used ones) to write to: OK starts a new e-mail to the
    ''' contact's address in the user's mail program.
    ''' </summary>
    Public Class SelectContactForm
        Inherits ModelListForm

        Private ReadOnly _OkButton As New Button() With {.AutoSize = True}

        Public Sub New()
            MyBase.New("@General_SelectContact", Function(p) Fundamentals.Model.AddressBook.Contact.LoadRecentUsedContacts(p))
            _OkButton.Text = Client.Label.GetLabel("@general_ok")
            ButtonPanel.Controls.Add(_OkButton)
            AddHandler _OkButton.Click, AddressOf OkButton_Click
        End Sub

        Private Sub OkButton_Click(sender As Object, e As EventArgs)
            Dim contact As Fundamentals.Model.AddressBook.Contact = TryCast(SelectedRecord, Fundamentals.Model.AddressBook.Contact)
            If contact Is Nothing OrElse String.IsNullOrEmpty(contact.Email) Then Return
            Try
                System.Diagnostics.Process.Start("mailto:" & contact.Email)
            Catch ex As Exception When TypeOf ex Is System.ComponentModel.Win32Exception OrElse TypeOf ex Is InvalidOperationException
                Common.MyApplication.MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                Return
            End Try
            DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace

Namespace UserInterface.Logs
    ''' <summary>The log of the actions on the records.</summary>
    Partial Public Class Log
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_Log", Function(p) Fundamentals.Model.Log.LogEntry.LoadLog(p, Fundamentals.Model.Log.SearchQuery.Create(p)))
        End Sub
    End Class

    ''' <summary>The log of the permission changes.</summary>
    Public Class PermissionLog
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_PermissionLog", Function(p) Fundamentals.Model.Log.PermissionLogEntry.LoadPermissionLog(p, Fundamentals.Model.Log.PermissionLogSearchQuery.Create(p)))
        End Sub
    End Class

    ''' <summary>The log of the searches.</summary>
    Public Class SearchLog
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_SearchLog", Function(p) Fundamentals.Model.SearchLogItem.LoadLog(p, Fundamentals.Model.Log.SearchQuery.Create(p)))
        End Sub
    End Class
End Namespace

Namespace UserInterface.Archiving
    ''' <summary>The mappings of cases to archives.</summary>
    Public Class ArchivingManagerForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_Archiving", Function(p) Fundamentals.Model.DocumentBox.CaseArchiveMapping.LoadAll(p))
        End Sub
    End Class
End Namespace

Namespace UserInterface.DatabaseConnection
    ''' <summary>The connections to outside databases.</summary>
    Public Class DatabaseConnectionManagerForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_DatabaseConnections", Function(p) Fundamentals.Model.DatabaseConnection.DatabaseConnection.LoadAll(p))
        End Sub
    End Class
End Namespace

Namespace UserInterface.Currency
    ''' <summary>The currencies.</summary>
    Public Class CurrencyManagerForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_Currencies", Function(p) Fundamentals.Model.Currency.Currency.LoadAll(p))
        End Sub
    End Class
End Namespace

Namespace UserInterface.APIManager
    ''' <summary>The applications that use the API.</summary>
    Public Class APIManagerForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_APIManager", Function(p) Fundamentals.Model.API.APIApplication.LoadAll(p))
        End Sub
    End Class
End Namespace

Namespace UserInterface.RuntimeMFRule
    ''' <summary>The runtime rules of the meta forms of documents.</summary>
    Public Class RuntimeMFRuleForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_RuntimeMFRules", Function(p) Fundamentals.Model.RuntimeMFRule.RuntimeMFRule.LoadAll(p, Fundamentals.Enums.TableId.Document))
        End Sub
    End Class
End Namespace

Namespace UserInterface.PropertyChangeRule
    ''' <summary>The property change rules.</summary>
    Public Class PropertyChangeRuleForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_PropertyChangeRules", Function(p) Fundamentals.Model.PropertyChangeRule.PropertyChangeRule.LoadAll(p))
        End Sub
    End Class
End Namespace

Namespace UserInterface.Search
    ''' <summary>The search templates: the model of this version holds none, so the list is empty.</summary>
    Public Class SearchTemplateForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_SearchTemplates", Nothing)
        End Sub
    End Class
End Namespace

Namespace UserInterface.ContextMenu
    ''' <summary>The user defined context menus of documents (TableId.Document) or of files and folders.</summary>
    Public Class ContextMenuEditor
        Inherits Forms.ModelListForm

        Public Sub New(tableId As Fundamentals.Enums.TableId)
            MyBase.New("@General_ContextMenu", Function(p) Fundamentals.Model.Menu.UserDefinedMenu.LoadByType(p, If(tableId = Fundamentals.Enums.TableId.Document,
                                                                                                                  Fundamentals.Enums.UserDefinedMenuType.DocumentMenu, Fundamentals.Enums.UserDefinedMenuType.FileMenu)))
        End Sub
    End Class
End Namespace

Namespace UserInterface.AdMapping
    ''' <summary>The mappings of directory groups.</summary>
    Public Class AdMappingForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_ADSyncManager", Function(p) Fundamentals.Model.AD.AdMappingItem.LoadAll(p))
        End Sub
    End Class
End Namespace

Namespace UserInterface.DocumentVersion
    ''' <summary>The clean-up of version histories: the model of this version holds no clean-up jobs, so the list is empty.</summary>
    Public Class VersionHistoryCleanupForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_VersionHistoryCleanup", Nothing)
        End Sub
    End Class
End Namespace

Namespace UserInterface.User
    ''' <summary>The blocked users.</summary>
    Public Class BlockedUsersForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_BlockedUsers", Function(p) Fundamentals.Model.Users.User.LoadAll(p).Where(Function(u) u.Blocked).ToList())
        End Sub
    End Class
End Namespace

Namespace UserInterface.Favourite
    ''' <summary>The favourite tabs the user may see.</summary>
    Public Class FavouriteTabForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_FavouriteTabs", Function(p) Fundamentals.Model.Favourites.FavouriteTab.LoadAllowedByUserId(p, p.UserId))
        End Sub
    End Class
End Namespace
