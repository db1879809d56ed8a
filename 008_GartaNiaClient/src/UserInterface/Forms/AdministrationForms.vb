' The administration windows the main window opens from its administration panel and ribbon
' (GartaNiaExplorer.Menus/.SaveAndSendDocument/.DocumentActions/.ActionBase/.ExternalPublishWorkflow/.Closing/.BasicSettings.vb), written from those callers: each lists the
' records of its model (loaded through the provider when the window opens); the windows whose
' records the model of this version does not hold list nothing.
Imports System.Windows.Forms

Namespace UserInterface.Forms

    ''' <summary>
    ''' A window that lists records in a grid (the properties ShowColumns names, else one column per
    ''' public property of the records); Refresh loads them again. The records come from the loader
    ''' given when made. A window that calls AllowEditing lets the user change the properties it
    ''' names and add records (RecordsOf says how they are made, checked and saved): Save checks
    ''' each changed record (a refusal's message is shown and stops the save) and saves it, then
    ''' loads the list again.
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
        Private _Records As IList
        Private _EditableColumns As String() = New String() {}
        ' The records the user changed or added since they were loaded, in that order.
        Private ReadOnly _ChangedRecords As New List(Of Object)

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
            ' The windows are opened modeless (GartaNiaExplorer.OpenForm), where a DialogResult closes nothing; a list
            ' shown in a tab of the set-up window closes that window.
            AddHandler _CloseButton.Click, Sub(sender As Object, e As EventArgs) CType(TopLevelControl, Form).Close()
            AddHandler _RefreshButton.Click, Sub(sender As Object, e As EventArgs) LoadRecords()
            AddHandler Grid.CellValueChanged, AddressOf Grid_CellValueChanged
            AddHandler Grid.DataError, AddressOf Grid_DataError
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

        ''' <summary>The grid shows these properties of the records (of type T), in this order.</summary>
        Protected Sub ShowColumns(Of T)(ParamArray propertyNames As String())
            Grid.AutoGenerateColumns = False
            For Each name As String In propertyNames
                Dim column As DataGridViewColumn
                If GetType(T).GetProperty(name).PropertyType Is GetType(Boolean) Then
                    column = New DataGridViewCheckBoxColumn()
                Else
                    column = New DataGridViewTextBoxColumn()
                End If
                column.Name = name
                column.DataPropertyName = name
                column.HeaderText = name
                Grid.Columns.Add(column)
            Next
        End Sub

        ''' <summary>
        ''' The user may change the named properties; a Save button (and a New button, when withNew)
        ''' is added.
        ''' </summary>
        Protected Sub AllowEditing(withNew As Boolean, ParamArray propertyNames As String())
            _EditableColumns = propertyNames
            Grid.ReadOnly = False
            Dim saveButton As New Button() With {.AutoSize = True, .Text = Client.Label.GetLabel("@General_Save")}
            AddHandler saveButton.Click, Sub(sender As Object, e As EventArgs) SaveChanges()
            ButtonPanel.Controls.Add(saveButton)
            If withNew Then
                Dim newButton As New Button() With {.AutoSize = True, .Text = Client.Label.GetLabel("@General_New")}
                AddHandler newButton.Click, Sub(sender As Object, e As EventArgs) AddNewRecord()
                ButtonPanel.Controls.Add(newButton)
            End If
        End Sub

        ''' <summary>Adds a button that runs action on the selected record and then loads the list again.</summary>
        Protected Sub AddRecordButton(labelAlias As String, action As Action(Of Object))
            Dim button As New Button() With {.AutoSize = True, .Text = Client.Label.GetLabel(labelAlias)}
            AddHandler button.Click, Sub(sender As Object, e As EventArgs)
                                         Dim record As Object = SelectedRecord
                                         If record Is Nothing Then Return
                                         Try
                                             action(record)
                                         Catch ex As Exception
                                             MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                                         End Try
                                         LoadRecords()
                                     End Sub
            ButtonPanel.Controls.Add(button)
        End Sub

        ' How the window makes, checks and saves its records (RecordsOf).
        Private _NewRecord As Func(Of Fundamentals.Model.Provider, Object)
        Private _MandatoryValue As Func(Of Object, String)
        Private _MandatoryLabel As String
        Private _SaveRecord As Action(Of Object)

        ''' <summary>
        ''' The records are of type T: save saves one, create (where given) makes a new one, and a
        ''' record whose mandatory value is empty is refused with the message that the field (its
        ''' label alias given) is mandatory.
        ''' </summary>
        Protected Sub RecordsOf(Of T)(save As Action(Of T), Optional create As Func(Of Fundamentals.Model.Provider, T) = Nothing,
                                      Optional mandatory As Func(Of T, String) = Nothing, Optional mandatoryLabel As String = "@General_Name")
            _SaveRecord = Sub(record) save(DirectCast(record, T))
            If create IsNot Nothing Then _NewRecord = Function(p) create(p)
            If mandatory IsNot Nothing Then _MandatoryValue = Function(record) mandatory(DirectCast(record, T))
            _MandatoryLabel = mandatoryLabel
        End Sub

        ''' <summary>A new record of the list, Nothing where the window adds none.</summary>
        Private Function NewRecord(provider As Fundamentals.Model.Provider) As Object
            Return If(_NewRecord Is Nothing, Nothing, _NewRecord(provider))
        End Function

        ''' <summary>What is wrong with the record, as the message the user is shown; Nothing when it may be saved.</summary>
        Private Function CheckRecord(record As Object) As String
            If _MandatoryValue IsNot Nothing AndAlso String.IsNullOrWhiteSpace(_MandatoryValue(record)) Then Return MandatoryMessage(_MandatoryLabel)
            Return Nothing
        End Function

        Private Sub SaveRecord(record As Object)
            If _SaveRecord IsNot Nothing Then _SaveRecord(record)
        End Sub

        ''' <summary>The message that a field the user must fill in (its label alias given) is empty.</summary>
        Protected Shared Function MandatoryMessage(fieldLabel As String) As String
            Return Client.Label.GetLabel("@General_FieldIsMandatory", Client.Label.GetLabel(fieldLabel))
        End Function

        ''' <summary>Loads the records (again) into the grid; a failure is shown and leaves the grid empty.</summary>
        Public Sub LoadRecords()
            Dim records As IEnumerable = Nothing
            Try
                If Provider IsNot Nothing AndAlso _Loader IsNot Nothing Then records = _Loader(Provider)
            Catch ex As Exception
                Common.MyApplication.MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try
            _ChangedRecords.Clear()
            _Records = If(TryCast(records, IList), New List(Of Object)(If(records, New Object() {}).Cast(Of Object)()))
            BindRecords()
        End Sub

        Private Sub BindRecords()
            Grid.DataSource = Nothing
            Grid.DataSource = _Records
            For Each column As DataGridViewColumn In Grid.Columns
                column.ReadOnly = Not _EditableColumns.Contains(column.DataPropertyName)
            Next
        End Sub

        ''' <summary>Adds a new record (NewRecord) at the end of the list and selects it.</summary>
        Public Sub AddNewRecord()
            Dim record As Object = NewRecord(Provider)
            If record Is Nothing OrElse _Records Is Nothing Then Return
            Grid.EndEdit()
            _Records.Add(record)
            _ChangedRecords.Add(record)
            BindRecords()
            If Grid.Rows.Count > 0 Then Grid.CurrentCell = Grid.Rows(Grid.Rows.Count - 1).Cells.Cast(Of DataGridViewCell)().FirstOrDefault(Function(c) c.Visible AndAlso Not c.ReadOnly)
        End Sub

        ''' <summary>
        ''' Saves the changed and added records. The first that CheckRecord (or the server) refuses is
        ''' selected and its message shown; it and the records after it stay unsaved.
        ''' </summary>
        Public Function SaveChanges() As Boolean
            Grid.EndEdit()
            For Each record As Object In _ChangedRecords.ToList()
                Dim message As String = CheckRecord(record)
                If message Is Nothing Then
                    Try
                        SaveRecord(record)
                    Catch ex As Exception
                        message = ex.Message
                    End Try
                End If
                If message IsNot Nothing Then
                    Dim index As Integer = _Records.IndexOf(record)
                    If index >= 0 AndAlso index < Grid.Rows.Count Then Grid.Rows(index).Selected = True
                    MsgBox(message, MsgBoxStyle.Exclamation)
                    Return False
                End If
                _ChangedRecords.Remove(record)
            Next
            LoadRecords()
            Return True
        End Function

        Private Sub Grid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 OrElse e.RowIndex >= Grid.Rows.Count Then Return
            Dim record As Object = Grid.Rows(e.RowIndex).DataBoundItem
            If record IsNot Nothing AndAlso Not _ChangedRecords.Contains(record) Then _ChangedRecords.Add(record)
        End Sub

        ''' <summary>A value the property cannot take (a text in a number column ...) is refused with its message.</summary>
        Private Sub Grid_DataError(sender As Object, e As DataGridViewDataErrorEventArgs)
            e.ThrowException = False
            If e.Exception IsNot Nothing Then MsgBox(e.Exception.Message, MsgBoxStyle.Exclamation)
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
            ShowColumns(Of Fundamentals.Model.Menu.UserDefinedMenu)("Title", "Type")
            AllowEditing(False, "Title")
            RecordsOf(Of Fundamentals.Model.Menu.UserDefinedMenu)(Sub(r) Fundamentals.Model.Menu.UserDefinedMenu.Save(Provider, r), mandatory:=Function(r) r.Title)
        End Sub
    End Class

    ''' <summary>The reports.</summary>
    Public Class ReportManager
        Inherits ModelListForm

        Public Sub New()
            MyBase.New("@General_ReportManager", Function(p) Fundamentals.Model.LicenseManager.Reporting.Report.LoadAll(p))
            ShowColumns(Of Fundamentals.Model.LicenseManager.Reporting.Report)("ReportName", "Description", "Active")
            AllowEditing(False, "ReportName", "Description", "Active")
            RecordsOf(Of Fundamentals.Model.LicenseManager.Reporting.Report)(Sub(r) r.Save(), mandatory:=Function(r) r.ReportName)
        End Sub
    End Class

    ''' <summary>The webhooks: the address each calls, whether it is enabled.</summary>
    Public Class WebhooksManagerForm
        Inherits ModelListForm

        Public Sub New()
            MyBase.New("@General_WebhookManager", Function(p) Fundamentals.Model.WebHook.WebHook.LoadAll(p))
            ShowColumns(Of Fundamentals.Model.WebHook.WebHook)("Name", "Enabled", "Url", "Description")
            AllowEditing(True, "Name", "Enabled", "Url", "Description")
            RecordsOf(Of Fundamentals.Model.WebHook.WebHook)(Sub(r) r.Save(), Function(p) Fundamentals.Model.WebHook.WebHook.Create(p), Function(r) r.Name)
        End Sub
    End Class

    ''' <summary>
    ''' The modules of the licence: those the licence given holds, else (none given, as when no key
    ''' was entered) those of the licence the program's own check accepted.
    ''' </summary>
    Public Class LicenseModules
        Inherits ModelListForm

        Public Property IsEditMode As Boolean
        Public Property StyleCommandExist As Boolean

        Public Sub New(license As Fundamentals.Model.License.License)
            MyBase.New("@General_LicenseModules", Function(p) If(If(license, Fundamentals.Model.License.License.GetLicense(p))?.LicenseModuleCollection?.Values, Enumerable.Empty(Of Fundamentals.Model.License.LicenseModule)()) _
                                                      .Select(Function(m) New LicenseModuleRow(m)).ToList())
        End Sub

        ''' <summary>One module of the licence.</summary>
        Public Class LicenseModuleRow
            Public Sub New(licenseModule As Fundamentals.Model.License.LicenseModule)
                ModuleId = licenseModule.ModuleId
                Me.Module = Fundamentals.Model.License.License.GetLicenseTypeName(Fundamentals.Model.License.License.GetLicenseTypeByModuleId(licenseModule.ModuleId))
                Count = licenseModule.Count
            End Sub

            Public ReadOnly Property ModuleId As Integer
            Public ReadOnly Property [Module] As String
            Public ReadOnly Property Count As Integer
        End Class
    End Class

    ''' <summary>
    ''' The labels (texts) of the user interface: the original text of each in the user's language
    ''' and the custom text that replaces it, which the user may change.
    ''' </summary>
    Public Class LabelEditForm
        Inherits ModelListForm

        Public Sub New()
            MyBase.New("@General_Labels", AddressOf LoadLabels)
            ShowColumns(Of Fundamentals.Model.Localization.Label)("Alias", "OriginalText", "CustomText")
            AllowEditing(False, "CustomText")
            RecordsOf(Of Fundamentals.Model.Localization.Label)(Sub(r)
                                                                    r.Save()
                                                                    Client.LabelEditChangeTracker.MarkChanged()
                                                                End Sub)
        End Sub

        ''' <summary>The labels, each showing (and taking) its texts in the language of the user.</summary>
        Private Shared Function LoadLabels(provider As Fundamentals.Model.Provider) As IEnumerable
            Dim labels As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Localization.Label) = Fundamentals.Model.Localization.Label.LoadAll(provider)
            For Each label As Fundamentals.Model.Localization.Label In labels
                label.LanguageFilter = CType(provider.CurrentUser.Language, Fundamentals.Enums.Languages)
            Next
            Return labels
        End Function
    End Class

    ''' <summary>The mobile devices signed in by the users; Delete signs the selected one out.</summary>
    Public Class ActiveMobileUsers
        Inherits ModelListForm

        Public Sub New()
            MyBase.New("@General_ActiveMobileUsers", Function(p) Fundamentals.Model.Users.UserMobile.LoadAll(p))
            ShowColumns(Of Fundamentals.Model.Users.UserMobile)("UserName", "DeviceId", "FirstRequest", "LastRequest", "Expires")
            AddRecordButton("@General_Delete", Sub(record) Fundamentals.Model.Users.UserMobile.Delete(Provider, DirectCast(record, Fundamentals.Model.Users.UserMobile).UserMobileId))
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
            ShowColumns(Of Fundamentals.Model.Log.LogEntry)("ActionDate", "PerformedBy_DisplayName", "ActionId", "ItemName")
        End Sub
    End Class

    ''' <summary>The log of the permission changes.</summary>
    Public Class PermissionLog
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_PermissionLog", Function(p) Fundamentals.Model.Log.PermissionLogEntry.LoadPermissionLog(p, Fundamentals.Model.Log.PermissionLogSearchQuery.Create(p)))
            ShowColumns(Of Fundamentals.Model.Log.PermissionLogEntry)("ActionDate", "PerformedBy_DisplayName", "Action", "Name", "Role", "OuItemName")
        End Sub
    End Class

    ''' <summary>The log of the searches.</summary>
    Public Class SearchLog
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_SearchLog", Function(p) Fundamentals.Model.SearchLogItem.LoadLog(p, Fundamentals.Model.Log.SearchQuery.Create(p)))
            ShowColumns(Of Fundamentals.Model.SearchLogItem)("SearchDate", "SearcherName", "Query", "NumberOfResults")
        End Sub
    End Class
End Namespace

Namespace UserInterface.Archiving
    ''' <summary>The mappings of cases to archives.</summary>
    Public Class ArchivingManagerForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_Archiving", Function(p) Fundamentals.Model.DocumentBox.CaseArchiveMapping.LoadAll(p))
            ShowColumns(Of Fundamentals.Model.DocumentBox.CaseArchiveMapping)("Name", "FileTypeIsUsed", "FileTypeId")
            AllowEditing(True, "Name", "FileTypeIsUsed", "FileTypeId")
            RecordsOf(Of Fundamentals.Model.DocumentBox.CaseArchiveMapping)(Sub(r) r.Save(), Function(p) Fundamentals.Model.DocumentBox.CaseArchiveMapping.Create(p), Function(r) r.Name)
        End Sub
    End Class
End Namespace

Namespace UserInterface.DatabaseConnection
    ''' <summary>The connections to outside databases.</summary>
    Public Class DatabaseConnectionManagerForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_DatabaseConnections", Function(p) Fundamentals.Model.DatabaseConnection.DatabaseConnection.LoadAll(p))
            ShowColumns(Of Fundamentals.Model.DatabaseConnection.DatabaseConnection)("Name", "Server", "Database", "User", "Password")
            AllowEditing(True, "Name", "Server", "Database", "User", "Password")
            RecordsOf(Of Fundamentals.Model.DatabaseConnection.DatabaseConnection)(Sub(r) Fundamentals.Model.DatabaseConnection.DatabaseConnection.Save(Provider, r), Function(p) Fundamentals.Model.DatabaseConnection.DatabaseConnection.Create(p), Function(r) r.Name)
        End Sub
    End Class
End Namespace

Namespace UserInterface.Currency
    ''' <summary>The currencies: their codes and names, which is disabled and which is the quote currency.</summary>
    Public Class CurrencyManagerForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_Currencies", Function(p) Fundamentals.Model.Currency.Currency.LoadAll(p))
            ShowColumns(Of Fundamentals.Model.Currency.Currency)("CurrencyCode", "CurrencyName", "Disabled", "IsQuoteCurrency")
            AllowEditing(True, "CurrencyCode", "CurrencyName", "Disabled", "IsQuoteCurrency")
            RecordsOf(Of Fundamentals.Model.Currency.Currency)(Sub(r) r.Save(), Function(p) Fundamentals.Model.Currency.Currency.Create(p), Function(r) r.CurrencyCode, "@Currency_CurrencyCode")
        End Sub
    End Class
End Namespace

Namespace UserInterface.APIManager
    ''' <summary>The applications that use the API.</summary>
    Public Class APIManagerForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_APIManager", Function(p) Fundamentals.Model.API.APIApplication.LoadAll(p))
            ShowColumns(Of Fundamentals.Model.API.APIApplication)("Name", "IsActive", "ApiKey", "CreatedByName")
            AllowEditing(True, "Name", "IsActive")
            RecordsOf(Of Fundamentals.Model.API.APIApplication)(Sub(r) r.Save(), Function(p) Fundamentals.Model.API.APIApplication.Create(p), Function(r) r.Name)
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
    ''' <summary>The property change rules: their names and whether they are enabled.</summary>
    Public Class PropertyChangeRuleForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_PropertyChangeRules", Function(p) Fundamentals.Model.PropertyChangeRule.PropertyChangeRule.LoadAll(p))
            ShowColumns(Of Fundamentals.Model.PropertyChangeRule.PropertyChangeRule)("Name", "Enabled")
            AllowEditing(False, "Name", "Enabled")
            RecordsOf(Of Fundamentals.Model.PropertyChangeRule.PropertyChangeRule)(Sub(r) r.Save(), mandatory:=Function(r) r.Name)
        End Sub
    End Class
End Namespace

Namespace UserInterface.Search
    ''' <summary>The search templates (the saved search criteria of the template types): their names and whether they are shared.</summary>
    Public Class SearchTemplateForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_SearchTemplates", Function(p) New Fundamentals.Enums.SearchCriteriaType() {Fundamentals.Enums.SearchCriteriaType.FileSearchTemplate,
                                                           Fundamentals.Enums.SearchCriteriaType.DocumentSearchTemplate, Fundamentals.Enums.SearchCriteriaType.FolderSearchTemplate,
                                                           Fundamentals.Enums.SearchCriteriaType.OUFolderSearchTemplate, Fundamentals.Enums.SearchCriteriaType.CommonSearchTemplate} _
                                                       .SelectMany(Function(t) Fundamentals.Model.SearchCriteria.LoadByType(p, t)).ToList())
            ShowColumns(Of Fundamentals.Model.SearchCriteria)("Name", "SearchCriteriaType", "Shared")
            AllowEditing(False, "Name", "Shared")
            RecordsOf(Of Fundamentals.Model.SearchCriteria)(Sub(r) r.Save(), mandatory:=Function(r) r.Name)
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
            MenuType = If(tableId = Fundamentals.Enums.TableId.Document, Fundamentals.Enums.UserDefinedMenuType.DocumentMenu, Fundamentals.Enums.UserDefinedMenuType.FileMenu)
            ShowColumns(Of Fundamentals.Model.Menu.UserDefinedMenu)("Title")
            AllowEditing(True, "Title")
            RecordsOf(Of Fundamentals.Model.Menu.UserDefinedMenu)(Sub(r) Fundamentals.Model.Menu.UserDefinedMenu.Save(Provider, r), AddressOf NewMenu, Function(r) r.Title)
        End Sub

        ''' <summary>The kind of menus the editor lists and adds.</summary>
        Public ReadOnly Property MenuType As Fundamentals.Enums.UserDefinedMenuType

        Private Function NewMenu(provider As Fundamentals.Model.Provider) As Fundamentals.Model.Menu.UserDefinedMenu
            Dim menu As Fundamentals.Model.Menu.UserDefinedMenu = Fundamentals.Model.Menu.UserDefinedMenu.Create(provider)
            menu.Type = MenuType
            Return menu
        End Function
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
    ''' <summary>The blocked users: clearing Blocked and saving lets the user sign in again.</summary>
    Public Class BlockedUsersForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_BlockedUsers", Function(p) Fundamentals.Model.Users.User.LoadAll(p).Where(Function(u) u.Blocked).ToList())
            ShowColumns(Of Fundamentals.Model.Users.User)("Account", "UserName", "Blocked")
            AllowEditing(False, "Blocked")
            RecordsOf(Of Fundamentals.Model.Users.User)(Sub(r) r.Save())
        End Sub
    End Class
End Namespace

Namespace UserInterface.User
    ''' <summary>The users: their accounts, names and places in the organisation; New adds a user.</summary>
    Public Class UsersForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@Users_Users", Function(p) Fundamentals.Model.Users.User.LoadAll(p))
            ShowColumns(Of Fundamentals.Model.Users.User)("Account", "UserName", "FirstName", "LastName", "Initials", "Title", "Department", "Company", "Disabled")
            AllowEditing(True, "Account", "UserName", "FirstName", "LastName", "Initials", "Title", "Department", "Company", "Disabled")
            RecordsOf(Of Fundamentals.Model.Users.User)(Sub(r) r.Save(), Function(p) Fundamentals.Model.Users.User.Create(p), Function(r) r.Account, "@General_Account")
        End Sub
    End Class
End Namespace

Namespace UserInterface.OU
    ''' <summary>
    ''' The organisational units, level by level from the top; New adds a unit under the selected
    ''' one (at the top where none is selected).
    ''' </summary>
    Public Class OrganizationalUnitsForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@OrganizationalUnit", AddressOf LoadAllLevels)
            ShowColumns(Of Fundamentals.Model.OrganizationalUnit)("Name", "Description", "Path")
            AllowEditing(True, "Name", "Description")
            RecordsOf(Of Fundamentals.Model.OrganizationalUnit)(Sub(r) r.Save(), AddressOf NewUnit, Function(r) r.Name)
        End Sub

        Private Shared Function LoadAllLevels(provider As Fundamentals.Model.Provider) As IEnumerable
            Dim result As New List(Of Fundamentals.Model.OrganizationalUnit)
            Dim level As IEnumerable(Of Fundamentals.Model.OrganizationalUnit) = Fundamentals.Model.OrganizationalUnit.LoadLevel(provider, 0, True)
            While level IsNot Nothing AndAlso level.Any()
                result.AddRange(level)
                level = level.SelectMany(Function(unit) If(Fundamentals.Model.OrganizationalUnit.LoadLevel(provider, unit.OrganizationalUnitId, True),
                                                           New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.OrganizationalUnit))).ToList()
            End While
            Return result
        End Function

        Private Function NewUnit(provider As Fundamentals.Model.Provider) As Fundamentals.Model.OrganizationalUnit
            Dim unit As Fundamentals.Model.OrganizationalUnit = Fundamentals.Model.OrganizationalUnit.Create(provider)
            Dim parent As Fundamentals.Model.OrganizationalUnit = TryCast(SelectedRecord, Fundamentals.Model.OrganizationalUnit)
            If parent IsNot Nothing Then unit.ParentId = parent.OrganizationalUnitId
            Return unit
        End Function
    End Class
End Namespace

Namespace UserInterface.Forms
    ''' <summary>The document types: their names, the pattern new documents are named by and whether merge is off.</summary>
    Public Class DocumentTypesForm
        Inherits Forms.ModelListForm

        Public Sub New()
            MyBase.New("@General_DocumentType", Function(p) Fundamentals.Model.DocumentType.LoadAll(p))
            ShowColumns(Of Fundamentals.Model.DocumentType)("Name", "DefaultNameFormat", "DisableMerge")
            AllowEditing(True, "Name", "DefaultNameFormat", "DisableMerge")
            RecordsOf(Of Fundamentals.Model.DocumentType)(Sub(r) r.Save(), Function(p) Fundamentals.Model.DocumentType.Create(p), Function(r) r.Name)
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
