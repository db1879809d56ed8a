<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AdministrationPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ActionCenterItemPanel = New DevComponents.DotNetBar.ItemPanel()
        Me.ReindexIndexesButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.ActionCenterButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.ActionCenterLabelX = New DevComponents.DotNetBar.LabelX()
        Me.DiagniosticsItemPanel = New DevComponents.DotNetBar.ItemPanel()
        Me.LogButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.PermissionLogButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.SearchLogButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.DiagnosticsButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.BlockedUsersButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.AdministrationItemPanel = New DevComponents.DotNetBar.ItemPanel()
        Me.TemplatesButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.FormDesignerButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.SetUpButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.SettingsButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.LabeEditButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.MenuBuilderButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.ContextMenuEditorButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.FileContextMenuEditorButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.DocumentContextMenuEditorButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ManageSynonymsButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.NoiseListButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.ActiveUsersButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.HDManagerButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.ActiveMobileUsersButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.ExplorerViewButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.PropertyRuleManagerButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.SearchTemplateDesignerButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ADSyncManagerButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ArchivingButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.DatabaseConnectionManagerButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ReportCenterButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.CurrencyManagerButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ImageLibraryButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ManageModulesButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.APIManagerButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.VersionHistoryCleanupButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.WebhooksManagerButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.RuntimeRulesButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.SystemAdministrationLabelX = New DevComponents.DotNetBar.LabelX()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ShowAdvTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ActionCenterItemPanel
        '
        '
        '
        '
        Me.ActionCenterItemPanel.BackgroundStyle.Class = "ItemPanel"
        Me.ActionCenterItemPanel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ActionCenterItemPanel.ContainerControlProcessDialogKey = True
        Me.ActionCenterItemPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ActionCenterItemPanel.DragDropSupport = True
        Me.ActionCenterItemPanel.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ReindexIndexesButtonItem, Me.ActionCenterButtonItem})
        Me.ActionCenterItemPanel.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ActionCenterItemPanel.Location = New System.Drawing.Point(3, 612)
        Me.ActionCenterItemPanel.MultiLine = True
        Me.ActionCenterItemPanel.Name = "ActionCenterItemPanel"
        Me.ActionCenterItemPanel.ReserveLeftSpace = False
        Me.ActionCenterItemPanel.Size = New System.Drawing.Size(1027, 242)
        Me.ActionCenterItemPanel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.ActionCenterItemPanel.TabIndex = 11
        Me.ActionCenterItemPanel.Text = "ItemPanel1"
        '
        'ReindexIndexesButtonItem
        '
        Me.ReindexIndexesButtonItem.ButtonDescription = Nothing
        Me.ReindexIndexesButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ReindexIndexesButtonItem.ForeColor = System.Drawing.Color.Black
        Me.ReindexIndexesButtonItem.HelpPath = ""
        Me.ReindexIndexesButtonItem.Image = My.Resources.Resources.index_replace_32x32
        Me.ReindexIndexesButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ReindexIndexesButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.ReindexIndexesButtonItem.Name = "ReindexIndexesButtonItem"
        Me.ReindexIndexesButtonItem.PseudoHotKeys = ""
        Me.ReindexIndexesButtonItem.Text = "Reindex"
        '
        'ActionCenterButtonItem
        '
        Me.ActionCenterButtonItem.ButtonDescription = Nothing
        Me.ActionCenterButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ActionCenterButtonItem.ForeColor = System.Drawing.Color.Black
        Me.ActionCenterButtonItem.HelpPath = ""
        Me.ActionCenterButtonItem.Image = My.Resources.Resources.Gear_32x32
        Me.ActionCenterButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ActionCenterButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.ActionCenterButtonItem.Name = "ActionCenterButtonItem"
        Me.ActionCenterButtonItem.PseudoHotKeys = ""
        Me.ActionCenterButtonItem.Text = "Action center"
        '
        'ActionCenterLabelX
        '
        Me.ActionCenterLabelX.AutoSize = True
        Me.ActionCenterLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.ActionCenterLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ActionCenterLabelX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ActionCenterLabelX.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold)
        Me.ActionCenterLabelX.ForeColor = System.Drawing.Color.DimGray
        Me.ActionCenterLabelX.Location = New System.Drawing.Point(3, 576)
        Me.ActionCenterLabelX.Name = "ActionCenterLabelX"
        Me.ActionCenterLabelX.PaddingLeft = 10
        Me.ActionCenterLabelX.PaddingTop = 10
        Me.ActionCenterLabelX.Size = New System.Drawing.Size(94, 30)
        Me.ActionCenterLabelX.TabIndex = 10
        Me.ActionCenterLabelX.Text = "Action center"
        '
        'DiagniosticsItemPanel
        '
        '
        '
        '
        Me.DiagniosticsItemPanel.BackgroundStyle.Class = "ItemPanel"
        Me.DiagniosticsItemPanel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DiagniosticsItemPanel.ContainerControlProcessDialogKey = True
        Me.DiagniosticsItemPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiagniosticsItemPanel.DragDropSupport = True
        Me.DiagniosticsItemPanel.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LogButtonItem, Me.PermissionLogButtonItem, Me.SearchLogButtonItem, Me.DiagnosticsButtonItem, Me.BlockedUsersButtonItem})
        Me.DiagniosticsItemPanel.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.DiagniosticsItemPanel.Location = New System.Drawing.Point(3, 507)
        Me.DiagniosticsItemPanel.MultiLine = True
        Me.DiagniosticsItemPanel.Name = "DiagniosticsItemPanel"
        Me.DiagniosticsItemPanel.ReserveLeftSpace = False
        Me.DiagniosticsItemPanel.Size = New System.Drawing.Size(1027, 63)
        Me.DiagniosticsItemPanel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.DiagniosticsItemPanel.TabIndex = 9
        Me.DiagniosticsItemPanel.Text = "ItemPanel1"
        '
        'LogButtonItem
        '
        Me.LogButtonItem.ButtonDescription = Nothing
        Me.LogButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.LogButtonItem.ForeColor = System.Drawing.Color.Black
        Me.LogButtonItem.HelpPath = ""
        Me.LogButtonItem.Image = My.Resources.Resources.Report_32x32
        Me.LogButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.LogButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.LogButtonItem.Name = "LogButtonItem"
        Me.LogButtonItem.PseudoHotKeys = ""
        Me.LogButtonItem.Text = "Log"
        '
        'PermissionLogButtonItem
        '
        Me.PermissionLogButtonItem.ButtonDescription = Nothing
        Me.PermissionLogButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.PermissionLogButtonItem.ForeColor = System.Drawing.Color.Black
        Me.PermissionLogButtonItem.HelpPath = ""
        Me.PermissionLogButtonItem.Image = My.Resources.Resources.PermissionLog_32x32
        Me.PermissionLogButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.PermissionLogButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.PermissionLogButtonItem.Name = "PermissionLogButtonItem"
        Me.PermissionLogButtonItem.PseudoHotKeys = ""
        Me.PermissionLogButtonItem.Text = "Permission log"
        '
        'SearchLogButtonItem
        '
        Me.SearchLogButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SearchLogButtonItem.ForeColor = System.Drawing.Color.Black
        Me.SearchLogButtonItem.Image = My.Resources.Resources.text_view_32x32
        Me.SearchLogButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.SearchLogButtonItem.Name = "SearchLogButtonItem"
        Me.SearchLogButtonItem.Text = "!Search log"
        '
        'DiagnosticsButtonItem
        '
        Me.DiagnosticsButtonItem.ButtonDescription = Nothing
        Me.DiagnosticsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DiagnosticsButtonItem.ForeColor = System.Drawing.Color.Black
        Me.DiagnosticsButtonItem.HelpPath = ""
        Me.DiagnosticsButtonItem.Image = My.Resources.Resources.Remember_32x32
        Me.DiagnosticsButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.DiagnosticsButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.DiagnosticsButtonItem.Name = "DiagnosticsButtonItem"
        Me.DiagnosticsButtonItem.PseudoHotKeys = ""
        Me.DiagnosticsButtonItem.Text = "Diagnostics"
        '
        'BlockedUsersButtonItem
        '
        Me.BlockedUsersButtonItem.ButtonDescription = Nothing
        Me.BlockedUsersButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.BlockedUsersButtonItem.ForeColor = System.Drawing.Color.Black
        Me.BlockedUsersButtonItem.HelpPath = ""
        Me.BlockedUsersButtonItem.Image = My.Resources.Resources.Sender_Block_32x32
        Me.BlockedUsersButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.BlockedUsersButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.BlockedUsersButtonItem.Name = "BlockedUsersButtonItem"
        Me.BlockedUsersButtonItem.PseudoHotKeys = ""
        Me.BlockedUsersButtonItem.Text = "!Blocked users and IPs"
        '
        'LabelX1
        '
        Me.LabelX1.AutoSize = True
        Me.LabelX1.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelX1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LabelX1.ForeColor = System.Drawing.Color.DimGray
        Me.LabelX1.Location = New System.Drawing.Point(3, 471)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.PaddingLeft = 10
        Me.LabelX1.PaddingTop = 10
        Me.LabelX1.Size = New System.Drawing.Size(83, 30)
        Me.LabelX1.TabIndex = 8
        Me.LabelX1.Text = "Diagnostics"
        '
        'AdministrationItemPanel
        '
        '
        '
        '
        Me.AdministrationItemPanel.BackgroundStyle.Class = "ItemPanel"
        Me.AdministrationItemPanel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AdministrationItemPanel.ContainerControlProcessDialogKey = True
        Me.AdministrationItemPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AdministrationItemPanel.DragDropSupport = True
        Me.AdministrationItemPanel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AdministrationItemPanel.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.TemplatesButtonItem, Me.FormDesignerButtonItem, Me.SetUpButtonItem, Me.SettingsButtonItem, Me.LabeEditButtonItem, Me.MenuBuilderButtonItem, Me.ContextMenuEditorButtonItem, Me.ManageSynonymsButtonItem, Me.NoiseListButtonItem, Me.ActiveUsersButtonItem, Me.HDManagerButtonItem, Me.ActiveMobileUsersButtonItem, Me.ExplorerViewButtonItem, Me.PropertyRuleManagerButtonItem, Me.SearchTemplateDesignerButtonItem, Me.ADSyncManagerButtonItem, Me.ArchivingButtonItem, Me.DatabaseConnectionManagerButtonItem, Me.ReportCenterButtonItem, Me.CurrencyManagerButtonItem, Me.ImageLibraryButtonItem, Me.ManageModulesButtonItem, Me.APIManagerButtonItem, Me.VersionHistoryCleanupButtonItem, Me.WebhooksManagerButtonItem, Me.RuntimeRulesButtonItem})
        Me.AdministrationItemPanel.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.AdministrationItemPanel.Location = New System.Drawing.Point(3, 39)
        Me.AdministrationItemPanel.MultiLine = True
        Me.AdministrationItemPanel.Name = "AdministrationItemPanel"
        Me.AdministrationItemPanel.ReserveLeftSpace = False
        Me.AdministrationItemPanel.Size = New System.Drawing.Size(1027, 426)
        Me.AdministrationItemPanel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.AdministrationItemPanel.TabIndex = 7
        Me.AdministrationItemPanel.Text = "ItemPanel1"
        '
        'TemplatesButtonItem
        '
        Me.TemplatesButtonItem.ButtonDescription = Nothing
        Me.TemplatesButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.TemplatesButtonItem.ForeColor = System.Drawing.Color.Black
        Me.TemplatesButtonItem.HelpPath = ""
        Me.TemplatesButtonItem.Image = My.Resources.Resources.Document_32x32
        Me.TemplatesButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.TemplatesButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.TemplatesButtonItem.Name = "TemplatesButtonItem"
        Me.TemplatesButtonItem.PseudoHotKeys = ""
        Me.TemplatesButtonItem.Text = "Templates"
        '
        'FormDesignerButtonItem
        '
        Me.FormDesignerButtonItem.ButtonDescription = Nothing
        Me.FormDesignerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.FormDesignerButtonItem.ForeColor = System.Drawing.Color.Black
        Me.FormDesignerButtonItem.HelpPath = ""
        Me.FormDesignerButtonItem.Image = My.Resources.Resources.Form_32x32
        Me.FormDesignerButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.FormDesignerButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.FormDesignerButtonItem.Name = "FormDesignerButtonItem"
        Me.FormDesignerButtonItem.PseudoHotKeys = ""
        Me.FormDesignerButtonItem.Text = "Designer"
        '
        'SetUpButtonItem
        '
        Me.SetUpButtonItem.ButtonDescription = Nothing
        Me.SetUpButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SetUpButtonItem.ForeColor = System.Drawing.Color.Black
        Me.SetUpButtonItem.HelpPath = ""
        Me.SetUpButtonItem.Image = My.Resources.Resources.gears_32x32
        Me.SetUpButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.SetUpButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.SetUpButtonItem.Name = "SetUpButtonItem"
        Me.SetUpButtonItem.PseudoHotKeys = ""
        Me.SetUpButtonItem.Text = "Administration"
        '
        'SettingsButtonItem
        '
        Me.SettingsButtonItem.ButtonDescription = Nothing
        Me.SettingsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SettingsButtonItem.ForeColor = System.Drawing.Color.Black
        Me.SettingsButtonItem.HelpPath = ""
        Me.SettingsButtonItem.Image = My.Resources.Resources.ServerExecute_32x32
        Me.SettingsButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.SettingsButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.SettingsButtonItem.Name = "SettingsButtonItem"
        Me.SettingsButtonItem.PseudoHotKeys = ""
        Me.SettingsButtonItem.Text = "Settings"
        '
        'LabeEditButtonItem
        '
        Me.LabeEditButtonItem.ButtonDescription = Nothing
        Me.LabeEditButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.LabeEditButtonItem.ForeColor = System.Drawing.Color.Black
        Me.LabeEditButtonItem.HelpPath = ""
        Me.LabeEditButtonItem.Image = My.Resources.Resources.GlobalTemplate_32x32
        Me.LabeEditButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.LabeEditButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.LabeEditButtonItem.Name = "LabeEditButtonItem"
        Me.LabeEditButtonItem.PseudoHotKeys = ""
        Me.LabeEditButtonItem.Text = "Labels edit"
        '
        'MenuBuilderButtonItem
        '
        Me.MenuBuilderButtonItem.ButtonDescription = Nothing
        Me.MenuBuilderButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MenuBuilderButtonItem.ForeColor = System.Drawing.Color.Black
        Me.MenuBuilderButtonItem.HelpPath = ""
        Me.MenuBuilderButtonItem.Image = My.Resources.Resources.window_sidebar_32x32
        Me.MenuBuilderButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.MenuBuilderButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.MenuBuilderButtonItem.Name = "MenuBuilderButtonItem"
        Me.MenuBuilderButtonItem.PseudoHotKeys = ""
        Me.MenuBuilderButtonItem.Text = "Menu builder"
        '
        'ContextMenuEditorButtonItem
        '
        Me.ContextMenuEditorButtonItem.AutoExpandOnClick = True
        Me.ContextMenuEditorButtonItem.ButtonDescription = Nothing
        Me.ContextMenuEditorButtonItem.ForeColor = System.Drawing.Color.Black
        Me.ContextMenuEditorButtonItem.HelpPath = Nothing
        Me.ContextMenuEditorButtonItem.Image = My.Resources.Resources.context_menu_32x32
        Me.ContextMenuEditorButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ContextMenuEditorButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.ContextMenuEditorButtonItem.Name = "ContextMenuEditorButtonItem"
        Me.ContextMenuEditorButtonItem.PseudoHotKeys = ""
        Me.ContextMenuEditorButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.FileContextMenuEditorButtonItem, Me.DocumentContextMenuEditorButtonItem})
        Me.ContextMenuEditorButtonItem.Text = "!Context menu editor"
        '
        'FileContextMenuEditorButtonItem
        '
        Me.FileContextMenuEditorButtonItem.Image = My.Resources.Resources.FolderClosed_16x16
        Me.FileContextMenuEditorButtonItem.Name = "FileContextMenuEditorButtonItem"
        Me.FileContextMenuEditorButtonItem.Text = "!File"
        '
        'DocumentContextMenuEditorButtonItem
        '
        Me.DocumentContextMenuEditorButtonItem.Image = My.Resources.Resources.Document_16x16
        Me.DocumentContextMenuEditorButtonItem.Name = "DocumentContextMenuEditorButtonItem"
        Me.DocumentContextMenuEditorButtonItem.Text = "!Document"
        '
        'ManageSynonymsButtonItem
        '
        Me.ManageSynonymsButtonItem.ButtonDescription = Nothing
        Me.ManageSynonymsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ManageSynonymsButtonItem.ForeColor = System.Drawing.Color.Black
        Me.ManageSynonymsButtonItem.HelpPath = Nothing
        Me.ManageSynonymsButtonItem.Image = My.Resources.Resources.Synonyms_32x32
        Me.ManageSynonymsButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ManageSynonymsButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.ManageSynonymsButtonItem.Name = "ManageSynonymsButtonItem"
        Me.ManageSynonymsButtonItem.PseudoHotKeys = ""
        Me.ManageSynonymsButtonItem.Text = "Synonyms"
        '
        'NoiseListButtonItem
        '
        Me.NoiseListButtonItem.ButtonDescription = Nothing
        Me.NoiseListButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.NoiseListButtonItem.ForeColor = System.Drawing.Color.Black
        Me.NoiseListButtonItem.HelpPath = ""
        Me.NoiseListButtonItem.Image = My.Resources.Resources.NoteEdit_32x32
        Me.NoiseListButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.NoiseListButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.NoiseListButtonItem.Name = "NoiseListButtonItem"
        Me.NoiseListButtonItem.PseudoHotKeys = ""
        Me.NoiseListButtonItem.Text = "<span align=""center"">Noise list<br/>editor</span>"
        '
        'ActiveUsersButtonItem
        '
        Me.ActiveUsersButtonItem.ButtonDescription = Nothing
        Me.ActiveUsersButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ActiveUsersButtonItem.ForeColor = System.Drawing.Color.Black
        Me.ActiveUsersButtonItem.HelpPath = ""
        Me.ActiveUsersButtonItem.Image = My.Resources.Resources.users3_32x32
        Me.ActiveUsersButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ActiveUsersButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.ActiveUsersButtonItem.Name = "ActiveUsersButtonItem"
        Me.ActiveUsersButtonItem.PseudoHotKeys = ""
        Me.ActiveUsersButtonItem.Text = "ActiveUsers"
        '
        'HDManagerButtonItem
        '
        Me.HDManagerButtonItem.ButtonDescription = Nothing
        Me.HDManagerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.HDManagerButtonItem.ForeColor = System.Drawing.Color.Black
        Me.HDManagerButtonItem.HelpPath = Nothing
        Me.HDManagerButtonItem.Image = My.Resources.Resources.harddisk_edit_32x32
        Me.HDManagerButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.HDManagerButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.HDManagerButtonItem.Name = "HDManagerButtonItem"
        Me.HDManagerButtonItem.PseudoHotKeys = ""
        Me.HDManagerButtonItem.Text = "HD Manager"
        '
        'ActiveMobileUsersButtonItem
        '
        Me.ActiveMobileUsersButtonItem.ButtonDescription = Nothing
        Me.ActiveMobileUsersButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ActiveMobileUsersButtonItem.ForeColor = System.Drawing.Color.Black
        Me.ActiveMobileUsersButtonItem.HelpPath = ""
        Me.ActiveMobileUsersButtonItem.Image = My.Resources.Resources.user_ipad_32x32
        Me.ActiveMobileUsersButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ActiveMobileUsersButtonItem.Job = Global.GartaNia.Fundamentals.Enums.Job.SysAdmin
        Me.ActiveMobileUsersButtonItem.Name = "ActiveMobileUsersButtonItem"
        Me.ActiveMobileUsersButtonItem.PseudoHotKeys = ""
        Me.ActiveMobileUsersButtonItem.Text = "Active Mobile Users"
        '
        'ExplorerViewButtonItem
        '
        Me.ExplorerViewButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ExplorerViewButtonItem.ForeColor = System.Drawing.Color.Black
        Me.ExplorerViewButtonItem.Image = My.Resources.Resources.Table_32x32
        Me.ExplorerViewButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ExplorerViewButtonItem.Name = "ExplorerViewButtonItem"
        Me.ExplorerViewButtonItem.Text = "Manage views"
        '
        'PropertyRuleManagerButtonItem
        '
        Me.PropertyRuleManagerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.PropertyRuleManagerButtonItem.ForeColor = System.Drawing.Color.Black
        Me.PropertyRuleManagerButtonItem.Image = My.Resources.Resources.WatchRefresh_32x32
        Me.PropertyRuleManagerButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.PropertyRuleManagerButtonItem.Name = "PropertyRuleManagerButtonItem"
        Me.PropertyRuleManagerButtonItem.Text = "Manage property change rules"
        '
        'SearchTemplateDesignerButtonItem
        '
        Me.SearchTemplateDesignerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SearchTemplateDesignerButtonItem.ForeColor = System.Drawing.Color.Black
        Me.SearchTemplateDesignerButtonItem.Image = My.Resources.Resources.SearchNReplace_32x32
        Me.SearchTemplateDesignerButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.SearchTemplateDesignerButtonItem.Name = "SearchTemplateDesignerButtonItem"
        Me.SearchTemplateDesignerButtonItem.Text = "Search templates manager"
        '
        'ADSyncManagerButtonItem
        '
        Me.ADSyncManagerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ADSyncManagerButtonItem.ForeColor = System.Drawing.Color.Black
        Me.ADSyncManagerButtonItem.Image = My.Resources.Resources.user1_refresh_32x32
        Me.ADSyncManagerButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ADSyncManagerButtonItem.Name = "ADSyncManagerButtonItem"
        Me.ADSyncManagerButtonItem.Text = "AD Syncronization Manager"
        '
        'ArchivingButtonItem
        '
        Me.ArchivingButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ArchivingButtonItem.ForeColor = System.Drawing.Color.Black
        Me.ArchivingButtonItem.Image = My.Resources.Resources.ada
        Me.ArchivingButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ArchivingButtonItem.Name = "ArchivingButtonItem"
        Me.ArchivingButtonItem.Text = "Statens Arkiver"
        '
        'DatabaseConnectionManagerButtonItem
        '
        Me.DatabaseConnectionManagerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DatabaseConnectionManagerButtonItem.ForeColor = System.Drawing.Color.Black
        Me.DatabaseConnectionManagerButtonItem.Image = My.Resources.Resources.Data_Connection_32x32
        Me.DatabaseConnectionManagerButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.DatabaseConnectionManagerButtonItem.Name = "DatabaseConnectionManagerButtonItem"
        Me.DatabaseConnectionManagerButtonItem.Text = "!Database connection manager"
        '
        'ReportCenterButtonItem
        '
        Me.ReportCenterButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ReportCenterButtonItem.ForeColor = System.Drawing.Color.Black
        Me.ReportCenterButtonItem.Image = My.Resources.Resources.Reportbook_32x32
        Me.ReportCenterButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ReportCenterButtonItem.Name = "ReportCenterButtonItem"
        Me.ReportCenterButtonItem.Text = "!Report manager"
        '
        'CurrencyManagerButtonItem
        '
        Me.CurrencyManagerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CurrencyManagerButtonItem.ForeColor = System.Drawing.Color.Black
        Me.CurrencyManagerButtonItem.Image = My.Resources.Resources.money2_32x32
        Me.CurrencyManagerButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.CurrencyManagerButtonItem.Name = "CurrencyManagerButtonItem"
        Me.CurrencyManagerButtonItem.Text = "!Currency manager"
        '
        'ImageLibraryButtonItem
        '
        Me.ImageLibraryButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ImageLibraryButtonItem.ForeColor = System.Drawing.Color.Black
        Me.ImageLibraryButtonItem.Image = My.Resources.Resources.Photo_32x32
        Me.ImageLibraryButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ImageLibraryButtonItem.Name = "ImageLibraryButtonItem"
        Me.ImageLibraryButtonItem.Text = "Image Library"
        '
        'ManageModulesButtonItem
        '
        Me.ManageModulesButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ManageModulesButtonItem.ForeColor = System.Drawing.Color.Black
        Me.ManageModulesButtonItem.Image = My.Resources.Resources.key_32x32
        Me.ManageModulesButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ManageModulesButtonItem.Name = "ManageModulesButtonItem"
        Me.ManageModulesButtonItem.Text = "!Manage modules"
        '
        'APIManagerButtonItem
        '
        Me.APIManagerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.APIManagerButtonItem.ForeColor = System.Drawing.Color.Black
        Me.APIManagerButtonItem.Image = My.Resources.Resources.Api_Manager_32x32
        Me.APIManagerButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.APIManagerButtonItem.Name = "APIManagerButtonItem"
        Me.APIManagerButtonItem.Text = "!API Manager"
        '
        'VersionHistoryCleanupButtonItem
        '
        Me.VersionHistoryCleanupButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.VersionHistoryCleanupButtonItem.ForeColor = System.Drawing.Color.Black
        Me.VersionHistoryCleanupButtonItem.Image = My.Resources.Resources.Versions_Delete_32x32
        Me.VersionHistoryCleanupButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.VersionHistoryCleanupButtonItem.Name = "VersionHistoryCleanupButtonItem"
        Me.VersionHistoryCleanupButtonItem.Text = "!Version history cleanup"
        '
        'WebhooksManagerButtonItem
        '
        Me.WebhooksManagerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.WebhooksManagerButtonItem.ForeColor = System.Drawing.Color.Black
        Me.WebhooksManagerButtonItem.Image = My.Resources.Resources.Webhook_32x32
        Me.WebhooksManagerButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.WebhooksManagerButtonItem.Name = "WebhooksManagerButtonItem"
        Me.WebhooksManagerButtonItem.Text = "!Manage web hooks"
        Me.WebhooksManagerButtonItem.Visible = False
        '
        'RuntimeRulesButtonItem
        '
        Me.RuntimeRulesButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RuntimeRulesButtonItem.ForeColor = System.Drawing.Color.Black
        Me.RuntimeRulesButtonItem.Image = My.Resources.Resources.Cell_Rules_Manage_32x32
        Me.RuntimeRulesButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.RuntimeRulesButtonItem.Name = "RuntimeRulesButtonItem"
        Me.RuntimeRulesButtonItem.Text = "!Metaform runtime rules"
        Me.RuntimeRulesButtonItem.Visible = False
        '
        'SystemAdministrationLabelX
        '
        Me.SystemAdministrationLabelX.AutoSize = True
        Me.SystemAdministrationLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.SystemAdministrationLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SystemAdministrationLabelX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SystemAdministrationLabelX.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold)
        Me.SystemAdministrationLabelX.ForeColor = System.Drawing.Color.DimGray
        Me.SystemAdministrationLabelX.Location = New System.Drawing.Point(3, 3)
        Me.SystemAdministrationLabelX.Name = "SystemAdministrationLabelX"
        Me.SystemAdministrationLabelX.PaddingLeft = 10
        Me.SystemAdministrationLabelX.PaddingTop = 10
        Me.SystemAdministrationLabelX.Size = New System.Drawing.Size(150, 30)
        Me.SystemAdministrationLabelX.TabIndex = 6
        Me.SystemAdministrationLabelX.Text = "System administration"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.ActionCenterLabelX, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.SystemAdministrationLabelX, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.AdministrationItemPanel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelX1, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.DiagniosticsItemPanel, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.ActionCenterItemPanel, 0, 5)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 6
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1033, 857)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'ShowAdvTimer
        '
        Me.ShowAdvTimer.Interval = 200
        '
        'AdministrationPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "AdministrationPanel"
        Me.Size = New System.Drawing.Size(1033, 857)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ActionCenterItemPanel As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents ReindexIndexesButtonItem As GartaNiaRibbonButton
    Friend WithEvents ActionCenterButtonItem As GartaNiaRibbonButton
    Friend WithEvents ActionCenterLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents DiagniosticsItemPanel As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents LogButtonItem As GartaNiaRibbonButton
    Friend WithEvents PermissionLogButtonItem As GartaNiaRibbonButton
    Friend WithEvents DiagnosticsButtonItem As GartaNiaRibbonButton
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents AdministrationItemPanel As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents TemplatesButtonItem As GartaNiaRibbonButton
    Friend WithEvents FormDesignerButtonItem As GartaNiaRibbonButton
    Private WithEvents SetUpButtonItem As GartaNiaRibbonButton
    Friend WithEvents SettingsButtonItem As GartaNiaRibbonButton
    Friend WithEvents LabeEditButtonItem As GartaNiaRibbonButton
    Friend WithEvents MenuBuilderButtonItem As GartaNiaRibbonButton
    Friend WithEvents ManageSynonymsButtonItem As GartaNiaRibbonButton
    Friend WithEvents NoiseListButtonItem As GartaNiaRibbonButton
    Friend WithEvents ActiveUsersButtonItem As GartaNiaRibbonButton
    Friend WithEvents HDManagerButtonItem As GartaNiaRibbonButton
    Friend WithEvents ActiveMobileUsersButtonItem As GartaNiaRibbonButton
    Friend WithEvents ExplorerViewButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SystemAdministrationLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PropertyRuleManagerButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SearchTemplateDesignerButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ADSyncManagerButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ContextMenuEditorButtonItem As GartaNiaRibbonButton
    Friend WithEvents SearchLogButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ArchivingButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents FileContextMenuEditorButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents DocumentContextMenuEditorButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ShowAdvTimer As Timer
    Friend WithEvents DatabaseConnectionManagerButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ReportCenterButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents CurrencyManagerButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ImageLibraryButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ManageModulesButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents APIManagerButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents VersionHistoryCleanupButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents BlockedUsersButtonItem As GartaNiaRibbonButton
    Friend WithEvents WebhooksManagerButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RuntimeRulesButtonItem As DevComponents.DotNetBar.ButtonItem
End Class
