Namespace UserInterface.Helper
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActionCenterForm
    Inherits GartaNia.Client.UserInterface.BaseClasses.GartaNiaBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ForceADSynchronizationButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.ReExtractGroupPanel = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.ReextractButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.DateFromDateTimeInput = New GartaNia.Client.Controls.DateTimePickerControl()
        Me.DateFromLabelX = New DevComponents.DotNetBar.LabelX()
        Me.DocumentExtensionLabelX = New DevComponents.DotNetBar.LabelX()
        Me.ExtensionComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.DateLastADSyncLabelX = New DevComponents.DotNetBar.LabelX()
        Me.ActiveDirectoryGroupPanel = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.CloseButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ButtonX2 = New DevComponents.DotNetBar.ButtonX()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.DiscardingGroupPanel = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.DiscardingButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.DateLastDiscardingLabelX = New DevComponents.DotNetBar.LabelX()
        Me.EntraIdSyncGroupPanel = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.EntraIdButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.EntraIdLabelX = New DevComponents.DotNetBar.LabelX()
        Me.ReExtractGroupPanel.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.ActiveDirectoryGroupPanel.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.DiscardingGroupPanel.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.EntraIdSyncGroupPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ForceADSynchronizationButtonX
        '
        Me.ForceADSynchronizationButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ForceADSynchronizationButtonX.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ForceADSynchronizationButtonX.AutoSize = True
        Me.ForceADSynchronizationButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ForceADSynchronizationButtonX.Location = New System.Drawing.Point(119, 58)
        Me.ForceADSynchronizationButtonX.Margin = New System.Windows.Forms.Padding(3, 3, 3, 17)
        Me.ForceADSynchronizationButtonX.Name = "ForceADSynchronizationButtonX"
        Me.ForceADSynchronizationButtonX.Size = New System.Drawing.Size(161, 27)
        Me.ForceADSynchronizationButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ForceADSynchronizationButtonX.TabIndex = 5
        Me.ForceADSynchronizationButtonX.Text = "Force AD synchronization"
        '
        'ReExtractGroupPanel
        '
        Me.ReExtractGroupPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReExtractGroupPanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.ReExtractGroupPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.TableLayoutPanel1.SetColumnSpan(Me.ReExtractGroupPanel, 2)
        Me.ReExtractGroupPanel.Controls.Add(Me.TableLayoutPanel2)
        Me.ReExtractGroupPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.ReExtractGroupPanel.Location = New System.Drawing.Point(10, 447)
        Me.ReExtractGroupPanel.Margin = New System.Windows.Forms.Padding(10, 15, 10, 3)
        Me.ReExtractGroupPanel.Name = "ReExtractGroupPanel"
        Me.ReExtractGroupPanel.Size = New System.Drawing.Size(405, 137)
        '
        '
        '
        Me.ReExtractGroupPanel.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.ReExtractGroupPanel.Style.BackColorGradientAngle = 90
        Me.ReExtractGroupPanel.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ReExtractGroupPanel.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ReExtractGroupPanel.Style.BorderBottomWidth = 1
        Me.ReExtractGroupPanel.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ReExtractGroupPanel.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ReExtractGroupPanel.Style.BorderLeftWidth = 1
        Me.ReExtractGroupPanel.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ReExtractGroupPanel.Style.BorderRightWidth = 1
        Me.ReExtractGroupPanel.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ReExtractGroupPanel.Style.BorderTopWidth = 1
        Me.ReExtractGroupPanel.Style.CornerDiameter = 4
        Me.ReExtractGroupPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.ReExtractGroupPanel.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.ReExtractGroupPanel.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.ReExtractGroupPanel.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.ReExtractGroupPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ReExtractGroupPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ReExtractGroupPanel.TabIndex = 20
        Me.ReExtractGroupPanel.Text = "Re-extract"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.ReextractButtonX, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.DateFromDateTimeInput, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.DateFromLabelX, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.DocumentExtensionLabelX, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.ExtensionComboBoxEx, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(399, 113)
        Me.TableLayoutPanel2.TabIndex = 43
        '
        'ReextractButtonX
        '
        Me.ReextractButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ReextractButtonX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReextractButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.TableLayoutPanel2.SetColumnSpan(Me.ReextractButtonX, 2)
        Me.ReextractButtonX.Location = New System.Drawing.Point(120, 69)
        Me.ReextractButtonX.Margin = New System.Windows.Forms.Padding(120, 15, 120, 17)
        Me.ReextractButtonX.Name = "ReextractButtonX"
        Me.ReextractButtonX.Size = New System.Drawing.Size(159, 25)
        Me.ReextractButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ReextractButtonX.TabIndex = 42
        Me.ReextractButtonX.Text = "Re-extract"
        '
        'DateFromDateTimeInput
        '
        Me.DateFromDateTimeInput.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DateFromDateTimeInput.AppointmentTitleTemplate = ""
        Me.DateFromDateTimeInput.ButtonAddAsAppointmentVisible = False
        Me.DateFromDateTimeInput.ButtonPosition = GartaNia.Fundamentals.Enums.Designer.DateTimePicker.ButtonPosition.InLine
        Me.DateFromDateTimeInput.CanGenerateEvents = True
        Me.DateFromDateTimeInput.Date = New Date(1900, 1, 2, 0, 0, 0, 0)
        Me.DateFromDateTimeInput.FieldName = ""
        Me.DateFromDateTimeInput.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateFromDateTimeInput.FormDesign = Nothing
        Me.DateFromDateTimeInput.FormFieldId = 0
        Me.DateFromDateTimeInput.FreeTextEntryMode = True
        Me.DateFromDateTimeInput.IsCalendarShown = False
        Me.DateFromDateTimeInput.IsEmpty = True
        Me.DateFromDateTimeInput.IsMirrorField = False
        Me.DateFromDateTimeInput.Location = New System.Drawing.Point(199, 26)
        Me.DateFromDateTimeInput.Margin = New System.Windows.Forms.Padding(0)
        Me.DateFromDateTimeInput.MaxDate = New Date(9000, 1, 1, 0, 0, 0, 0)
        Me.DateFromDateTimeInput.MinimumSize = New System.Drawing.Size(100, 0)
        Me.DateFromDateTimeInput.MirrorredFieldSource = GartaNia.Fundamentals.Model.Designer.MirrorExistingField.SourceParentField.None
        Me.DateFromDateTimeInput.Name = "DateFromDateTimeInput"
        Me.DateFromDateTimeInput.ParentObject = Nothing
        Me.DateFromDateTimeInput.ParentTabControlPanel = Nothing
        Me.DateFromDateTimeInput.Placeholder = ""
        Me.DateFromDateTimeInput.ReadOnly = False
        Me.DateFromDateTimeInput.ShowCheckBox = False
        Me.DateFromDateTimeInput.Size = New System.Drawing.Size(200, 26)
        Me.DateFromDateTimeInput.TabIndex = 25
        Me.DateFromDateTimeInput.Value = New Date(1900, 1, 2, 0, 0, 0, 0)
        Me.DateFromDateTimeInput.XamlDateTimePicker = Nothing
        '
        'DateFromLabelX
        '
        Me.DateFromLabelX.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DateFromLabelX.AutoSize = True
        Me.DateFromLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.DateFromLabelX.BackgroundStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DateFromLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DateFromLabelX.Location = New System.Drawing.Point(202, 3)
        Me.DateFromLabelX.Name = "DateFromLabelX"
        Me.DateFromLabelX.Size = New System.Drawing.Size(58, 18)
        Me.DateFromLabelX.TabIndex = 3
        Me.DateFromLabelX.Text = "Date From"
        '
        'DocumentExtensionLabelX
        '
        Me.DocumentExtensionLabelX.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DocumentExtensionLabelX.AutoSize = True
        Me.DocumentExtensionLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.DocumentExtensionLabelX.BackgroundStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DocumentExtensionLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentExtensionLabelX.Location = New System.Drawing.Point(3, 3)
        Me.DocumentExtensionLabelX.Name = "DocumentExtensionLabelX"
        Me.DocumentExtensionLabelX.Size = New System.Drawing.Size(112, 18)
        Me.DocumentExtensionLabelX.TabIndex = 2
        Me.DocumentExtensionLabelX.Text = "Document extension"
        '
        'ExtensionComboBoxEx
        '
        Me.ExtensionComboBoxEx.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExtensionComboBoxEx.CanRaiseEventsOverride = False
        Me.ExtensionComboBoxEx.DisplayMember = "Text"
        Me.ExtensionComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ExtensionComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ExtensionComboBoxEx.FormattingEnabled = True
        Me.ExtensionComboBoxEx.Images = Nothing
        Me.ExtensionComboBoxEx.IsMirrorField = False
        Me.ExtensionComboBoxEx.ItemHeight = 18
        Me.ExtensionComboBoxEx.Location = New System.Drawing.Point(3, 27)
        Me.ExtensionComboBoxEx.Name = "ExtensionComboBoxEx"
        Me.ExtensionComboBoxEx.ParentComboBox = Nothing
        Me.ExtensionComboBoxEx.ParentTabControlPanel = Nothing
        Me.ExtensionComboBoxEx.ReadOnly = False
        Me.ExtensionComboBoxEx.RestoreItemsOnSelectedIndexChanged = False
        Me.ExtensionComboBoxEx.SelectedValueString = ""
        Me.ExtensionComboBoxEx.Size = New System.Drawing.Size(193, 24)
        Me.ExtensionComboBoxEx.SupportSearch = False
        Me.ExtensionComboBoxEx.SuppressWndProc = False
        Me.ExtensionComboBoxEx.TabIndex = 22
        Me.ExtensionComboBoxEx.TextForReadOnlyControlWithoutItems = ""
        '
        'DateLastADSyncLabelX
        '
        Me.DateLastADSyncLabelX.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DateLastADSyncLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.DateLastADSyncLabelX.BackgroundStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DateLastADSyncLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DateLastADSyncLabelX.Location = New System.Drawing.Point(3, 3)
        Me.DateLastADSyncLabelX.Name = "DateLastADSyncLabelX"
        Me.DateLastADSyncLabelX.Size = New System.Drawing.Size(393, 49)
        Me.DateLastADSyncLabelX.TabIndex = 3
        Me.DateLastADSyncLabelX.Text = "AD synchronization has been initiated by administrator. If you see this message " & _
            "for a long period of time, check that AD Sync service is running."
        Me.DateLastADSyncLabelX.TextAlignment = System.Drawing.StringAlignment.Center
        Me.DateLastADSyncLabelX.WordWrap = True
        '
        'ActiveDirectoryGroupPanel
        '
        Me.ActiveDirectoryGroupPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActiveDirectoryGroupPanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.ActiveDirectoryGroupPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.TableLayoutPanel1.SetColumnSpan(Me.ActiveDirectoryGroupPanel, 2)
        Me.ActiveDirectoryGroupPanel.Controls.Add(Me.TableLayoutPanel4)
        Me.ActiveDirectoryGroupPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.ActiveDirectoryGroupPanel.Location = New System.Drawing.Point(10, 15)
        Me.ActiveDirectoryGroupPanel.Margin = New System.Windows.Forms.Padding(10, 15, 10, 3)
        Me.ActiveDirectoryGroupPanel.Name = "ActiveDirectoryGroupPanel"
        Me.ActiveDirectoryGroupPanel.Size = New System.Drawing.Size(405, 126)
        '
        '
        '
        Me.ActiveDirectoryGroupPanel.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.ActiveDirectoryGroupPanel.Style.BackColorGradientAngle = 90
        Me.ActiveDirectoryGroupPanel.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ActiveDirectoryGroupPanel.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ActiveDirectoryGroupPanel.Style.BorderBottomWidth = 1
        Me.ActiveDirectoryGroupPanel.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ActiveDirectoryGroupPanel.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ActiveDirectoryGroupPanel.Style.BorderLeftWidth = 1
        Me.ActiveDirectoryGroupPanel.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ActiveDirectoryGroupPanel.Style.BorderRightWidth = 1
        Me.ActiveDirectoryGroupPanel.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ActiveDirectoryGroupPanel.Style.BorderTopWidth = 1
        Me.ActiveDirectoryGroupPanel.Style.CornerDiameter = 4
        Me.ActiveDirectoryGroupPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.ActiveDirectoryGroupPanel.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.ActiveDirectoryGroupPanel.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.ActiveDirectoryGroupPanel.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.ActiveDirectoryGroupPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ActiveDirectoryGroupPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ActiveDirectoryGroupPanel.TabIndex = 3
        Me.ActiveDirectoryGroupPanel.Text = "Active Directory"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.DateLastADSyncLabelX, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.ForceADSynchronizationButtonX, 0, 1)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 2
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(399, 102)
        Me.TableLayoutPanel4.TabIndex = 6
        '
        'CloseButtonX
        '
        Me.CloseButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CloseButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.CloseButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButtonX.Location = New System.Drawing.Point(328, 596)
        Me.CloseButtonX.Margin = New System.Windows.Forms.Padding(3, 5, 10, 10)
        Me.CloseButtonX.Name = "CloseButtonX"
        Me.CloseButtonX.Size = New System.Drawing.Size(87, 27)
        Me.CloseButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.CloseButtonX.TabIndex = 60
        Me.CloseButtonX.Text = "Close"
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.Location = New System.Drawing.Point(91, 342)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(0, 0)
        Me.Button1.TabIndex = 53
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'RefreshTimer
        '
        Me.RefreshTimer.Interval = 2000
        '
        'ButtonX2
        '
        Me.ButtonX2.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonX2.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonX2.Location = New System.Drawing.Point(10, 596)
        Me.ButtonX2.Margin = New System.Windows.Forms.Padding(10, 5, 3, 10)
        Me.ButtonX2.Name = "ButtonX2"
        Me.ButtonX2.Size = New System.Drawing.Size(75, 27)
        Me.ButtonX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonX2.TabIndex = 55
        Me.ButtonX2.Text = "ShowWPF"
        Me.ButtonX2.Visible = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonX2, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.CloseButtonX, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.ReExtractGroupPanel, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.ActiveDirectoryGroupPanel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DiscardingGroupPanel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.EntraIdSyncGroupPanel, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 140.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(425, 633)
        Me.TableLayoutPanel1.TabIndex = 56
        '
        'DiscardingGroupPanel
        '
        Me.DiscardingGroupPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DiscardingGroupPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.TableLayoutPanel1.SetColumnSpan(Me.DiscardingGroupPanel, 2)
        Me.DiscardingGroupPanel.Controls.Add(Me.TableLayoutPanel3)
        Me.DiscardingGroupPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.DiscardingGroupPanel.Location = New System.Drawing.Point(10, 159)
        Me.DiscardingGroupPanel.Margin = New System.Windows.Forms.Padding(10, 15, 10, 3)
        Me.DiscardingGroupPanel.Name = "DiscardingGroupPanel"
        Me.DiscardingGroupPanel.Size = New System.Drawing.Size(405, 126)
        '
        '
        '
        Me.DiscardingGroupPanel.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.DiscardingGroupPanel.Style.BackColorGradientAngle = 90
        Me.DiscardingGroupPanel.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.DiscardingGroupPanel.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.DiscardingGroupPanel.Style.BorderBottomWidth = 1
        Me.DiscardingGroupPanel.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.DiscardingGroupPanel.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.DiscardingGroupPanel.Style.BorderLeftWidth = 1
        Me.DiscardingGroupPanel.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.DiscardingGroupPanel.Style.BorderRightWidth = 1
        Me.DiscardingGroupPanel.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.DiscardingGroupPanel.Style.BorderTopWidth = 1
        Me.DiscardingGroupPanel.Style.CornerDiameter = 4
        Me.DiscardingGroupPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.DiscardingGroupPanel.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.DiscardingGroupPanel.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.DiscardingGroupPanel.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.DiscardingGroupPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.DiscardingGroupPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DiscardingGroupPanel.TabIndex = 7
        Me.DiscardingGroupPanel.Text = "!Discarding"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.DiscardingButtonX, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.DateLastDiscardingLabelX, 0, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(399, 102)
        Me.TableLayoutPanel3.TabIndex = 6
        '
        'DiscardingButtonX
        '
        Me.DiscardingButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.DiscardingButtonX.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.DiscardingButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.DiscardingButtonX.Location = New System.Drawing.Point(119, 58)
        Me.DiscardingButtonX.Margin = New System.Windows.Forms.Padding(3, 3, 3, 17)
        Me.DiscardingButtonX.Name = "DiscardingButtonX"
        Me.DiscardingButtonX.Size = New System.Drawing.Size(161, 27)
        Me.DiscardingButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.DiscardingButtonX.TabIndex = 10
        Me.DiscardingButtonX.Text = "!Force Discarding process"
        '
        'DateLastDiscardingLabelX
        '
        Me.DateLastDiscardingLabelX.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DateLastDiscardingLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.DateLastDiscardingLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DateLastDiscardingLabelX.Location = New System.Drawing.Point(3, 3)
        Me.DateLastDiscardingLabelX.Name = "DateLastDiscardingLabelX"
        Me.DateLastDiscardingLabelX.Size = New System.Drawing.Size(393, 49)
        Me.DateLastDiscardingLabelX.TabIndex = 6
        Me.DateLastDiscardingLabelX.Text = "!Discarding has been initiated by administrator. If you see this message for a lo" & _
            "ng period of time, check that Recycle Bin service is running."
        Me.DateLastDiscardingLabelX.TextAlignment = System.Drawing.StringAlignment.Center
        Me.DateLastDiscardingLabelX.WordWrap = True
        '
        'EntraIdSyncGroupPanel
        '
        Me.EntraIdSyncGroupPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EntraIdSyncGroupPanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.EntraIdSyncGroupPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.TableLayoutPanel1.SetColumnSpan(Me.EntraIdSyncGroupPanel, 2)
        Me.EntraIdSyncGroupPanel.Controls.Add(Me.EntraIdButtonX)
        Me.EntraIdSyncGroupPanel.Controls.Add(Me.EntraIdLabelX)
        Me.EntraIdSyncGroupPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.EntraIdSyncGroupPanel.Location = New System.Drawing.Point(10, 303)
        Me.EntraIdSyncGroupPanel.Margin = New System.Windows.Forms.Padding(10, 15, 10, 3)
        Me.EntraIdSyncGroupPanel.Name = "EntraIdSyncGroupPanel"
        Me.EntraIdSyncGroupPanel.Size = New System.Drawing.Size(405, 122)
        '
        '
        '
        Me.EntraIdSyncGroupPanel.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.EntraIdSyncGroupPanel.Style.BackColorGradientAngle = 90
        Me.EntraIdSyncGroupPanel.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.EntraIdSyncGroupPanel.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.EntraIdSyncGroupPanel.Style.BorderBottomWidth = 1
        Me.EntraIdSyncGroupPanel.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.EntraIdSyncGroupPanel.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.EntraIdSyncGroupPanel.Style.BorderLeftWidth = 1
        Me.EntraIdSyncGroupPanel.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.EntraIdSyncGroupPanel.Style.BorderRightWidth = 1
        Me.EntraIdSyncGroupPanel.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.EntraIdSyncGroupPanel.Style.BorderTopWidth = 1
        Me.EntraIdSyncGroupPanel.Style.CornerDiameter = 4
        Me.EntraIdSyncGroupPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.EntraIdSyncGroupPanel.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.EntraIdSyncGroupPanel.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.EntraIdSyncGroupPanel.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.EntraIdSyncGroupPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.EntraIdSyncGroupPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EntraIdSyncGroupPanel.TabIndex = 12
        Me.EntraIdSyncGroupPanel.Text = "!EntraId"
        '
        'EntraIdButtonX
        '
        Me.EntraIdButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.EntraIdButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.EntraIdButtonX.Location = New System.Drawing.Point(88, 59)
        Me.EntraIdButtonX.Name = "EntraIdButtonX"
        Me.EntraIdButtonX.Size = New System.Drawing.Size(223, 27)
        Me.EntraIdButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.EntraIdButtonX.TabIndex = 15
        Me.EntraIdButtonX.Text = "!Force EntraId synchronization"
        '
        'EntraIdLabelX
        '
        Me.EntraIdLabelX.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EntraIdLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.EntraIdLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EntraIdLabelX.Location = New System.Drawing.Point(3, 3)
        Me.EntraIdLabelX.Name = "EntraIdLabelX"
        Me.EntraIdLabelX.Size = New System.Drawing.Size(396, 54)
        Me.EntraIdLabelX.TabIndex = 0
        Me.EntraIdLabelX.Text = "EntraId synchronization has been initiated by administrator. If you see this mess" & _
            "age for a long period of time, check that EntraIdSynchronization service is runn" & _
            "ing."
        Me.EntraIdLabelX.TextAlignment = System.Drawing.StringAlignment.Center
        Me.EntraIdLabelX.WordWrap = True
        '
        'ActionCenterForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.Button1
        Me.ClientSize = New System.Drawing.Size(425, 633)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.Button1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ActionCenterForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Reindex form"
        Me.ReExtractGroupPanel.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ActiveDirectoryGroupPanel.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.DiscardingGroupPanel.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.EntraIdSyncGroupPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents ForceADSynchronizationButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Private WithEvents ReExtractGroupPanel As DevComponents.DotNetBar.Controls.GroupPanel
    Private WithEvents ActiveDirectoryGroupPanel As DevComponents.DotNetBar.Controls.GroupPanel
    Private WithEvents CloseButtonX As DevComponents.DotNetBar.ButtonX
    Private WithEvents ExtensionComboBoxEx As GartaNia.Client.UI.Controls.ComboBox
    Private WithEvents DateFromDateTimeInput As GartaNia.Client.Controls.DateTimePickerControl
    Private WithEvents DateFromLabelX As DevComponents.DotNetBar.LabelX
    Private WithEvents DateLastADSyncLabelX As DevComponents.DotNetBar.LabelX
    Private WithEvents DocumentExtensionLabelX As DevComponents.DotNetBar.LabelX
    Private WithEvents ReextractButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents DiscardingGroupPanel As DevComponents.DotNetBar.Controls.GroupPanel
    Private WithEvents DiscardingButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents ButtonX2 As DevComponents.DotNetBar.ButtonX
    Private WithEvents DateLastDiscardingLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents EntraIdSyncGroupPanel As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents EntraIdButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents EntraIdLabelX As DevComponents.DotNetBar.LabelX

End Class
End Namespace
