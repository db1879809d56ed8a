' Builds the administration backstage panel: a grid of DotNetBar item panels whose buttons each
' re-raise a parameterless event for whoever hosts the panel. Visibility is set from outside in
' steps. HideNotAllowedButtons and CheckAdminPermissions toggle buttons from a Permission object
' and license modules. ConfigurBackStage then hides any group panel and heading left with no
' visible button, and reports whether anything remains. A shared flag mutes the per-button
' VisibleChanged handler while those batches run, so the follow-up call happens once per batch
' instead of once per button. SetLabels fills every caption from the label store, and a one-shot
' timer started on Load may show a feature ad on the context menu editor button.
Imports DevComponents.DotNetBar
Imports GartaNia.Client.ClientObjects
Imports GartaNia.Client.Common
Imports Enums = GartaNia.Fundamentals.Enums
Imports License = GartaNia.Fundamentals.Model.License
Imports Feature = GartaNia.Fundamentals.Model.Feature

Friend Class AdministrationPanel
#Region "Events"
    ''' <summary>
    ''' Each event carries no data, so a subscriber only learns which button was pressed. Several
    ''' event names differ from their buttons: ReportManager is raised by ReportCenterButtonItem,
    ''' PropertyRulesManager by PropertyRuleManagerButtonItem, StateArchiving by
    ''' ArchivingButtonItem, WebhookManager by WebhooksManagerButtonItem and RuntimeMFRules by
    ''' RuntimeRulesButtonItem.
    ''' </summary>
    Public Event OfflineButtonItemClick()
    Public Event TemplatesButtonItemClick()
    Public Event FormDesignerButtonItemClick()
    Public Event SetUpButtonItemClick()
    Public Event SettingsButtonItemClick()
    Public Event LabeEditButtonItemClick()
    Public Event MenuBuilderButtonItemClick()
    Public Event KeywordEditButtonItemClick()
    Public Event ManageSynonymsButtonItemClick()
    Public Event NoiseListButtonItemClick()
    Public Event ActiveUsersButtonItemClick()
    Public Event HDManagerButtonItemClick()
    Public Event ActiveMobileUsersButtonItemClick()
    Public Event ExplorerViewButtonItemClick()
    Public Event LogButtonItemClick()
    Public Event PermissionLogButtonItemClick()
    Public Event DiagnosticsButtonItemClick()
    Public Event ReindexIndexesButtonItemClick()
    Public Event ActionCenterButtonItemClick()
    Public Event PropertyRulesManagerButtonItemClick()
    Public Event SearchTemplateDesignerButtonItemClick()
    Public Event SearchResultsViewManagerButtonItemClick()
    Public Event ADSyncManagerButtonItemClick()
    Public Event DocumentContextMenuEditorButtonItemClick()
    Public Event FileContextMenuEditorButtonItemClick()
    Public Event SearchLogButtonClick()
    Public Event StateArchivingButtonItemClick()
    Public Event DatabaseConnectionButtonItemClick()
    Public Event ReportManagerButtonItemClick()
    Public Event CurrencyManagerButtonItemClick()
    Public Event ImageLibraryButtonItemClick()
    Public Event ManageModulesButtonItemClick()
    Public Event APIManagerButtonItemClick()
    Public Event VersionHistoryCleanupButtonItemClick()
    Public Event BlockedUsersButtonItemClick()
    Public Event WebhookManagerButtonItemClick()
    Public Event RuntimeMFRulesButtonItemClick()

#End Region

#Region "Fields"
    ''' <summary>
    ''' True while a batch of visibility changes runs, so ButtonItem_VisibleChanged skips its work;
    ''' each batch sets it back to False in a Finally block.
    ''' </summary>
    Private _IgnoreVisibleChangeEvents As Boolean = False
#End Region

#Region "Properties"
    Private Property IgnoreVisibleChangeEvents As Boolean
        Get
            Return _IgnoreVisibleChangeEvents
        End Get
        Set(value As Boolean)
            _IgnoreVisibleChangeEvents = value
        End Set
    End Property
#End Region
#Region "Constructors"
    ''' <summary>
    ''' After designer setup, the three item panels fill and auto-size their table cells. Every item
    ''' in each ItemPanel sitting directly in TableLayoutPanel1 gets the VisibleChanged handler.
    ''' Only items present at construction are hooked, so an item added to a panel later raises no
    ''' call to ButtonItem_VisibleChanged.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AdministrationItemPanel.Dock = DockStyle.Fill
        DiagniosticsItemPanel.Dock = DockStyle.Fill
        ActionCenterItemPanel.Dock = DockStyle.Fill
        AdministrationItemPanel.AutoSize = True
        DiagniosticsItemPanel.AutoSize = True
        ActionCenterItemPanel.AutoSize = True
        For Each c As Control In TableLayoutPanel1.Controls
            If TypeOf (c) Is DevComponents.DotNetBar.ItemPanel Then
                For Each item As BaseItem In CType(c, DevComponents.DotNetBar.ItemPanel).Items()
                    AddHandler item.VisibleChanged, AddressOf ButtonItem_VisibleChanged
                Next
            End If
        Next
    End Sub
#End Region

#Region "Methods"
    Private Sub ReportManagerButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles ReportCenterButtonItem.Click
        RaiseEvent ReportManagerButtonItemClick()
    End Sub

    Private Sub SearchTemplateDesignerButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles SearchTemplateDesignerButtonItem.Click
        RaiseEvent SearchTemplateDesignerButtonItemClick()
    End Sub
    Private Sub TemplatesButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles TemplatesButtonItem.Click
        RaiseEvent TemplatesButtonItemClick()
    End Sub

    Private Sub FormDesignerButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles FormDesignerButtonItem.Click
        RaiseEvent FormDesignerButtonItemClick()
    End Sub

    Private Sub SetUpButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles SetUpButtonItem.Click
        RaiseEvent SetUpButtonItemClick()
    End Sub

    Private Sub SettingsButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles SettingsButtonItem.Click
        RaiseEvent SettingsButtonItemClick()
    End Sub


    Private Sub LabeEditButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles LabeEditButtonItem.Click
        RaiseEvent LabeEditButtonItemClick()
    End Sub

    Private Sub MenuBuilderButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles MenuBuilderButtonItem.Click
        RaiseEvent MenuBuilderButtonItemClick()
    End Sub

    Private Sub KeywordEditButtonItem_Click(sender As System.Object, e As System.EventArgs)
        RaiseEvent KeywordEditButtonItemClick()
    End Sub


    Private Sub ManageSynonymsButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles ManageSynonymsButtonItem.Click
        RaiseEvent ManageSynonymsButtonItemClick()
    End Sub


    Private Sub NoiseListButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles NoiseListButtonItem.Click
        RaiseEvent NoiseListButtonItemClick()
    End Sub


    Private Sub ActiveUsersButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles ActiveUsersButtonItem.Click
        RaiseEvent ActiveUsersButtonItemClick()
    End Sub


    Private Sub HDManagerButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles HDManagerButtonItem.Click
        RaiseEvent HDManagerButtonItemClick()
    End Sub


    Private Sub ActiveMobileUsersButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles ActiveMobileUsersButtonItem.Click
        RaiseEvent ActiveMobileUsersButtonItemClick()
    End Sub


    Private Sub ExplorerViewButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles ExplorerViewButtonItem.Click
        RaiseEvent ExplorerViewButtonItemClick()
    End Sub

    Private Sub LogButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles LogButtonItem.Click
        RaiseEvent LogButtonItemClick()
    End Sub

    Private Sub PermissionLogButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles PermissionLogButtonItem.Click
        RaiseEvent PermissionLogButtonItemClick()
    End Sub

    Private Sub DiagnosticsButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles DiagnosticsButtonItem.Click
        RaiseEvent DiagnosticsButtonItemClick()
    End Sub

    Private Sub ReindexIndexesButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles ReindexIndexesButtonItem.Click
        RaiseEvent ReindexIndexesButtonItemClick()
    End Sub

    Private Sub ActionCenterButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles ActionCenterButtonItem.Click
        RaiseEvent ActionCenterButtonItemClick()
    End Sub

    Private Sub PropertyRuleManagerButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles PropertyRuleManagerButtonItem.Click
        RaiseEvent PropertyRulesManagerButtonItemClick()
    End Sub

    Private Sub ADSyncManagerButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles ADSyncManagerButtonItem.Click
        RaiseEvent ADSyncManagerButtonItemClick()
    End Sub
    Private Sub DocumentContextMenuEditorButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles DocumentContextMenuEditorButtonItem.Click
        RaiseEvent DocumentContextMenuEditorButtonItemClick()
    End Sub
    Private Sub FileContextMenuEditorButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles FileContextMenuEditorButtonItem.Click
        RaiseEvent FileContextMenuEditorButtonItemClick()
    End Sub
    Private Sub SearchResultViewManagerButtonItem_Click(sender As System.Object, e As System.EventArgs)
        RaiseEvent SearchResultsViewManagerButtonItemClick()
    End Sub

    Private Sub SearchLogButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles SearchLogButtonItem.Click
        RaiseEvent SearchLogButtonClick()
    End Sub

    Private Sub ArchivingButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles ArchivingButtonItem.Click
        RaiseEvent StateArchivingButtonItemClick()
    End Sub

    Private Sub DatabaseConnectionManagerButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles DatabaseConnectionManagerButtonItem.Click
        RaiseEvent DatabaseConnectionButtonItemClick()
    End Sub

    Private Sub CurrencyManagerButtonItem_Click(sender As Object, e As EventArgs) Handles CurrencyManagerButtonItem.Click
        RaiseEvent CurrencyManagerButtonItemClick()
    End Sub


    Private Sub ImageLibraryButtonItem_Click(sender As Object, e As EventArgs) Handles ImageLibraryButtonItem.Click
        RaiseEvent ImageLibraryButtonItemClick()
    End Sub


    Private Sub ManageModulesButtonItem_Click(sender As Object, e As EventArgs) Handles ManageModulesButtonItem.Click
        RaiseEvent ManageModulesButtonItemClick()
    End Sub

    Private Sub APIManagerButtonItem_Click(sender As Object, e As EventArgs) Handles APIManagerButtonItem.Click
        RaiseEvent APIManagerButtonItemClick()
    End Sub

    Private Sub VersionHistoryCleanupButtonItem_Click(sender As Object, e As EventArgs) Handles VersionHistoryCleanupButtonItem.Click
        RaiseEvent VersionHistoryCleanupButtonItemClick()
    End Sub

    Private Sub BlockedUsersButtonItem_Click(sender As Object, e As EventArgs) Handles BlockedUsersButtonItem.Click
        RaiseEvent BlockedUsersButtonItemClick()
    End Sub
    Private Sub WebhooksManagerButtonItem_Click(sender As Object, e As EventArgs) Handles WebhooksManagerButtonItem.Click
        RaiseEvent WebhookManagerButtonItemClick()
    End Sub

    Private Sub RuntimeMFRulesButtonItem_Click(sender As Object, e As EventArgs) Handles RuntimeRulesButtonItem.Click
        RaiseEvent RuntimeMFRulesButtonItemClick()
    End Sub
    ''' <summary>
    ''' Sets every group heading and button caption from Label.GetLabel keys; captions change only
    ''' when this runs. LabelX1 is the Diagnostics group heading and shares its key with
    ''' DiagnosticsButtonItem, and the file and document context menu items get the generic file and
    ''' document labels.
    ''' </summary>
    Public Sub SetLabels()
        SystemAdministrationLabelX.Text = Label.GetLabel("@General_SystemAdministration")
        LabelX1.Text = Label.GetLabel("@Diagnostics_Diagnostics")
        ActionCenterLabelX.Text = Label.GetLabel("@General_ActionCenter")
        TemplatesButtonItem.Text = Label.GetLabel("@General_Templates")
        FormDesignerButtonItem.Text = Label.GetLabel("@MetaForms_Designer")
        SetUpButtonItem.Text = Label.GetLabel("@General_SetUp")
        SettingsButtonItem.Text = Label.GetLabel("@General_Settings")
        LogButtonItem.Text = Label.GetLabel("@Function_LogModule")
        PermissionLogButtonItem.Text = Label.GetLabel("@General_PermissionLog")
        DiagnosticsButtonItem.Text = Label.GetLabel("@Diagnostics_Diagnostics")
        LabeEditButtonItem.Text = Label.GetLabel("@LabelEditor")
        MenuBuilderButtonItem.Text = Label.GetLabel("@GartaNiaExplorer_Menuadmin")
        ContextMenuEditorButtonItem.Text = Label.GetLabel("@General_ContextMenuEditor")
        ReindexIndexesButtonItem.Text = Label.GetLabel("@General_ReindexIndexes")
        ActionCenterButtonItem.Text = Label.GetLabel("@General_ActionCenter")
        NoiseListButtonItem.Text = Label.GetLabel("@Document_NoiseListEditor")
        ManageSynonymsButtonItem.Text = Label.GetLabel("@General_Synonyms")
        ActiveUsersButtonItem.Text = Label.GetLabel("@General_ActiveUsers")
        ActiveMobileUsersButtonItem.Text = Label.GetLabel("@General_ActiveMobileUsers")
        HDManagerButtonItem.Text = Label.GetLabel("@General_HDManager")
        ExplorerViewButtonItem.Text = Label.GetLabel("@General_ManageViews")
        PropertyRuleManagerButtonItem.Text = Label.GetLabel("@General_PropertyChangeRules")
        ADSyncManagerButtonItem.Text = Label.GetLabel("@General_ADSyncManager")
        SearchTemplateDesignerButtonItem.Text = Label.GetLabel("@General_SearchTemplatesManager")
        SearchLogButtonItem.Text = Label.GetLabel("@DNWE_SearchLog")
        ArchivingButtonItem.Text = Label.GetLabel("@General_SAManager")
        FileContextMenuEditorButtonItem.Text = Label.GetLabel("@general_file")
        DocumentContextMenuEditorButtonItem.Text = Label.GetLabel("@general_document")
        DatabaseConnectionManagerButtonItem.Text = Label.GetLabel("@General_DatabaseConnectionManager")
        ReportCenterButtonItem.Text = Label.GetLabel("@Report_ReportManager")
        CurrencyManagerButtonItem.Text = Label.GetLabel("@Currency_CurrencyManager")
        ImageLibraryButtonItem.Text = Label.GetLabel("@General_ImageLibrary")
        ManageModulesButtonItem.Text = Label.GetLabel("@Currency_ManageModules")
        APIManagerButtonItem.Text = Label.GetLabel("@AdminPanel_APIManager")
        VersionHistoryCleanupButtonItem.Text = Label.GetLabel("@AdminPanel_VersionHistoryCleanup")
        BlockedUsersButtonItem.Text = Label.GetLabel("@AdminPanel_BlockedUsersAndIP")
        WebhooksManagerButtonItem.Text = Label.GetLabel("@General_ManageWebhooks")
        RuntimeRulesButtonItem.Text = Label.GetLabel("@General_MetaformRuntimeRules")
    End Sub
    ''' <summary>
    ''' Shows each button only when the given Permission grants at least one of the listed
    ''' functions, and for mobile users, archiving and currencies when the license has that module.
    ''' Runs with IgnoreVisibleChangeEvents set, so each toggle skips the VisibleChanged handler.
    ''' Finally clears the flag and runs the cloud check once, even when a permission lookup throws
    ''' midway; in that case the buttons already processed keep their new visibility.
    ''' </summary>
    Public Sub HideNotAllowedButtons(generalPermission As Permission)
        IgnoreVisibleChangeEvents = True
        Try
            ' OrElse stops at the first granted function, so a user holding only SetupAllFunctions
            ' still sees the form designer.
            FormDesignerButtonItem.Visible = generalPermission.HasPermission(Enums.Function.Metadesigner) OrElse generalPermission.HasPermission(Enums.Function.MetaModules) OrElse generalPermission.HasPermission(Enums.Function.ImportMeta) OrElse generalPermission.HasPermission(Enums.Function.CreateMeta) OrElse generalPermission.HasPermission(Enums.Function.SetupAllFunctions)
            TemplatesButtonItem.Visible = generalPermission.HasPermission(Enums.Function.SetupTemplates)
            HDManagerButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ADiskManagement)
            LogButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ModuleLogViewer) OrElse generalPermission.HasPermission(Enums.Function.GeneralLogViewer)
            SearchLogButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ModuleLogViewer) OrElse generalPermission.HasPermission(Enums.Function.GeneralLogViewer)
            PermissionLogButtonItem.Visible = generalPermission.HasPermission(Enums.Function.PermissionLogViewer)
            ManageSynonymsButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ViewSynonyms)
            ActiveUsersButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ActiveUsers)
            PropertyRuleManagerButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ManageMetaFormChangeRules)
            ' Here mobile users depend only on the license; CheckAdminPermissions sets the same
            ' button from a permission instead, so whichever of the two runs last decides it.
            ActiveMobileUsersButtonItem.Visible = My.Application.License.HasModule(License.LicenseType.Mobile)
            ADSyncManagerButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ActiveDirectorySync)
            SearchTemplateDesignerButtonItem.Visible = generalPermission.HasPermission(Enums.Function.FreeTextSearchTemplatesConfigManager)
            ' Uses And, so both the license check and the permission check are evaluated every
            ' time; the button shows only when both are true.
            ArchivingButtonItem.Visible = My.Application.License.HasModule(License.LicenseType.Archiving) And generalPermission.HasPermission(Enums.Function.Archive)
            DatabaseConnectionManagerButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ManageDatabaseConnectionsAccess)
            ReportCenterButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ManageReport)
            ' Always hidden here, whatever the permissions.
            ImageLibraryButtonItem.Visible = False
            CurrencyManagerButtonItem.Visible = My.Application.License.HasModule(License.LicenseType.Currencies) AndAlso generalPermission.HasPermission(Enums.Function.CurrencyManagement)
            ManageModulesButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ManageModulesAccess)
            ' Version history cleanup, blocked users and API manager share the
            ' database-connections permission. Granting or revoking it shows or hides all three
            ' together, along with the set-up, runtime rules and mobile users buttons in
            ' CheckAdminPermissions.
            VersionHistoryCleanupButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ManageDatabaseConnectionsAccess)
            BlockedUsersButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ManageDatabaseConnectionsAccess)
            APIManagerButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ManageDatabaseConnectionsAccess)
            WebhooksManagerButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ManageWebHooks)
        Finally
            IgnoreVisibleChangeEvents = False
            HideNotAllowedInCloudButtons()
        End Try
    End Sub
    ''' <summary>
    ''' Same batch pattern as HideNotAllowedButtons, for the remaining admin buttons. The two
    ''' methods set separate buttons except ActiveMobileUsersButtonItem, which both assign. Settings
    ''' is gated by the same ManageModulesAccess function as the manage modules button.
    ''' </summary>
    Public Sub CheckAdminPermissions(generalPermission As Permission)
        'Do not put dividers between any of the groups. This will increase content hight and result in show more button
        IgnoreVisibleChangeEvents = True
        Try
            SettingsButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ManageModulesAccess)
            LabeEditButtonItem.Visible = generalPermission.HasPermission(Enums.Function.CreateLabels)
            DiagnosticsButtonItem.Visible = generalPermission.HasPermission(Enums.Function.Diagnostics)
            MenuBuilderButtonItem.Visible = generalPermission.HasPermission(Enums.Function.MenuBuilder)
            NoiseListButtonItem.Visible = generalPermission.HasPermission(Enums.Function.EditNoiseTable)
            ActionCenterButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ActionCenter)
            ContextMenuEditorButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ContextMenuEditorAccess)
            SetUpButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ManageDatabaseConnectionsAccess)
            ' Copies the value SetUpButtonItem was just given, so this line must stay after the
            ' one above; placed earlier it would copy the old visibility.
            RuntimeRulesButtonItem.Visible = SetUpButtonItem.Visible
            ActiveMobileUsersButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ManageDatabaseConnectionsAccess)
        Finally
            IgnoreVisibleChangeEvents = False
            HideNotAllowedInCloudButtons()
        End Try
    End Sub
    ''' <summary>
    ''' Reads the permission from CommonFunctions.GeneralPermission rather than a parameter, sets
    ''' the reindex button (gated by the ActionCenter function), then collapses empty groups. Button
    ''' visibility should already be set by the permission methods, because the group check reads
    ''' item.Visible as it stands now. Returns True when at least one group still has a visible
    ''' button. For example, if Action Center has none and the other two have some, the sum is
    ''' 0+1+1=2 and the result is True; 0+0+0 gives False.
    ''' </summary>
    Public Function ConfigurBackStage() As Boolean
        Dim generalPermission As Permission
        generalPermission = CommonFunctions.GeneralPermission
        ReindexIndexesButtonItem.Visible = generalPermission.HasPermission(Enums.Function.ActionCenter)
        HideNotAllowedInCloudButtons()
        Dim result As Integer = 0
        result += HandleEmptyPanels(ActionCenterItemPanel)
        result += HandleEmptyPanels(DiagniosticsItemPanel)
        result += HandleEmptyPanels(AdministrationItemPanel)
        Return result > 0
    End Function
    Public Sub CheckExplorerViewButtonItem()
        ExplorerViewButtonItem.Visible = CommonFunctions.GeneralPermission.HasPermission(Enums.Function.ExplorerView_View)
    End Sub
    ''' <summary>
    ''' Returns 1 as soon as one visible item is found and 0 otherwise, so the caller's sum counts
    ''' non-empty groups, not buttons; a panel with no items at all also gives 0. On 0 it hides the
    ''' panel and its heading label. It never sets them visible again, so a group hidden once stays
    ''' hidden even if a later call finds visible buttons. Each item in panel.Items must be a
    ''' ButtonItem, since the loop variable is typed that way and another item type fails the cast.
    ''' </summary>
    Private Function HandleEmptyPanels(panel As DevComponents.DotNetBar.ItemPanel) As Integer
        Dim result As Integer = 0
        For Each item As ButtonItem In panel.Items
            If item.Visible Then
                result = 1
                Exit For
            End If
        Next
        If result = 0 Then
            panel.Visible = False
            ' Reference comparison picks the heading that belongs to the panel; a panel other than
            ' these three would be hidden without touching any label.
            If panel Is ActionCenterItemPanel Then
                ActionCenterLabelX.Visible = False
            ElseIf panel Is DiagniosticsItemPanel Then
                LabelX1.Visible = False
            ElseIf panel Is AdministrationItemPanel Then
                SystemAdministrationLabelX.Visible = False
            End If
        End If
        Return result
    End Function
    Private Sub HideNotAllowedInCloudButtons()
        If DesignMode Then Return
    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' Lays the table out first so PreferredSize reflects the current content, then grows the
    ''' height to fit but never shrinks it. Example: at 400 high with a preferred height of 520, the
    ''' control becomes 520 high; at 600 it stays 600.
    ''' </summary>
    Private Sub AdministrationPanel_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        TableLayoutPanel1.PerformLayout()
        If Size.Height < PreferredSize.Height Then
            Size = New Size(Size.Width, PreferredSize.Height)
        End If
    End Sub

    ''' <summary>
    ''' Called for each hooked item whenever its visibility changes. During a batch the flag skips
    ''' it, and the batch makes the single call itself in its Finally block.
    ''' </summary>
    Private Sub ButtonItem_VisibleChanged(sender As Object, e As EventArgs)
        If Not IgnoreVisibleChangeEvents Then
            HideNotAllowedInCloudButtons()
        End If
    End Sub


    ''' <summary>
    ''' Expanding or collapsing the context menu editor dropdown closes any feature ad, as does
    ''' showing or hiding the whole panel below.
    ''' </summary>
    Private Sub ContextMenuEditorButtonItem_ExpandChange(sender As Object, e As EventArgs) Handles ContextMenuEditorButtonItem.ExpandChange
        MyApplication.CloseFeatureAd()
    End Sub

    ''' <summary>
    ''' Starts the one-shot timer whose Tick may show the feature ad once the panel has loaded.
    ''' </summary>
    Private Sub AdministrationPanel_Load(sender As Object, e As EventArgs) Handles Me.Load
        ShowAdvTimer.Enabled = True
    End Sub

    Private Sub AdministrationPanel_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        MyApplication.CloseFeatureAd()
    End Sub

    ''' <summary>
    ''' Shows the ad only if the panel and the context menu editor button are both visible at tick
    ''' time, anchored to that button and the parent form. The timer is turned off after the first
    ''' tick either way, so the ad is offered at most once per Load.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles ShowAdvTimer.Tick
        If Me.Visible AndAlso ContextMenuEditorButtonItem.Visible Then
            MyApplication.ShowFeatureAd(Feature.FeatureEnum.ContextMenuEditor, ContextMenuEditorButtonItem, Me.ParentForm)
        End If
        ShowAdvTimer.Enabled = False
    End Sub
#End Region
End Class
