<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HDManagerForm
    Inherits GartaNia.Client.UserInterface.BaseClasses.GartaNiaBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MainDotNetBar = New DevComponents.DotNetBar.RibbonBar()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CloseButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ClearButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EditButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EditGlobalButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ControlContainerItem1 = New DevComponents.DotNetBar.ControlContainerItem()
        Me.RefreshButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.UserListBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.UserListDataGridView = New GartaNia.Client.UI.Controls.DataGridViewX()
        Me.UserName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Account = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HDType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HomeDirectory = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HDFixedColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanelAll = New System.Windows.Forms.TableLayoutPanel()
        Me.GlobalSettingLabelX = New DevComponents.DotNetBar.LabelX()
        Me.HelpButtonItem = New GartaNia.Client.GartaNiaRibbonButton()
        Me.MainDotNetBar.SuspendLayout()
        CType(Me.UserListBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserListDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanelAll.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainDotNetBar
        '
        Me.MainDotNetBar.AutoOverflowEnabled = True
        Me.MainDotNetBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainDotNetBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainDotNetBar.ContainerControlProcessDialogKey = True
        Me.MainDotNetBar.Controls.Add(Me.Button1)
        Me.MainDotNetBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainDotNetBar.DragDropSupport = True
        Me.MainDotNetBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.CloseButtonItem, Me.ClearButtonItem, Me.EditButtonItem, Me.EditGlobalButtonItem, Me.ControlContainerItem1, Me.RefreshButtonItem, Me.HelpButtonItem})
        Me.MainDotNetBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.MainDotNetBar.Location = New System.Drawing.Point(0, 0)
        Me.MainDotNetBar.Name = "MainDotNetBar"
        Me.MainDotNetBar.Size = New System.Drawing.Size(795, 27)
        Me.MainDotNetBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.MainDotNetBar.TabIndex = 0
        Me.MainDotNetBar.Text = "RibbonBar1"
        Me.MainDotNetBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainDotNetBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainDotNetBar.TitleVisible = False
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.Location = New System.Drawing.Point(348, 13)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(0, 0)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'CloseButtonItem
        '
        Me.CloseButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CloseButtonItem.Image = Global.GartaNia.Client.My.Resources.Resources.Cancel_16x16
        Me.CloseButtonItem.Name = "CloseButtonItem"
        Me.CloseButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.AltF4)
        Me.CloseButtonItem.Text = "Close"
        Me.CloseButtonItem.Tooltip = "Close"
        '
        'ClearButtonItem
        '
        Me.ClearButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ClearButtonItem.Image = Global.GartaNia.Client.My.Resources.Resources.Delete_16x16
        Me.ClearButtonItem.Name = "ClearButtonItem"
        Me.ClearButtonItem.Text = "Clear Fixed"
        '
        'EditButtonItem
        '
        Me.EditButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EditButtonItem.Image = Global.GartaNia.Client.My.Resources.Resources.NoteEdit_16x16
        Me.EditButtonItem.Name = "EditButtonItem"
        Me.EditButtonItem.Text = "Edit Fixed"
        '
        'EditGlobalButtonItem
        '
        Me.EditGlobalButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EditGlobalButtonItem.Image = Global.GartaNia.Client.My.Resources.Resources.NoteEdit_16x16
        Me.EditGlobalButtonItem.Name = "EditGlobalButtonItem"
        Me.EditGlobalButtonItem.Text = "Edit Global Setting"
        '
        'ControlContainerItem1
        '
        Me.ControlContainerItem1.AllowItemResize = False
        Me.ControlContainerItem1.Control = Me.Button1
        Me.ControlContainerItem1.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem1.Name = "ControlContainerItem1"
        '
        'RefreshButtonItem
        '
        Me.RefreshButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RefreshButtonItem.Image = Global.GartaNia.Client.My.Resources.Resources.Refresh_16x16
        Me.RefreshButtonItem.Name = "RefreshButtonItem"
        Me.RefreshButtonItem.Text = "Refresh"
        '
        'UserListDataGridView
        '
        Me.UserListDataGridView.AllowUserToAddRows = False
        Me.UserListDataGridView.AllowUserToDeleteRows = False
        Me.UserListDataGridView.AllowUserToResizeRows = False
        Me.UserListDataGridView.AutoGenerateColumns = False
        Me.UserListDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.UserListDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.UserName, Me.Account, Me.HDType, Me.HomeDirectory, Me.HDFixedColumn})
        Me.UserListDataGridView.DataSource = Me.UserListBindingSource
        Me.UserListDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.UserListDataGridView.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.UserListDataGridView.HighlightSelectedColumnHeaders = False
        Me.UserListDataGridView.Location = New System.Drawing.Point(3, 28)
        Me.UserListDataGridView.Name = "UserListDataGridView"
        Me.UserListDataGridView.ReadOnly = True
        Me.UserListDataGridView.RowHeadersVisible = False
        Me.UserListDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.UserListDataGridView.Size = New System.Drawing.Size(789, 288)
        Me.UserListDataGridView.TabIndex = 2
        '
        'UserName
        '
        Me.UserName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.UserName.DataPropertyName = "UserName"
        Me.UserName.FillWeight = 15.46391!
        Me.UserName.HeaderText = "Name"
        Me.UserName.Name = "UserName"
        Me.UserName.ReadOnly = True
        Me.UserName.Width = 200
        '
        'Account
        '
        Me.Account.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Account.DataPropertyName = "Account"
        Me.Account.FillWeight = 269.0722!
        Me.Account.HeaderText = "Account"
        Me.Account.Name = "Account"
        Me.Account.ReadOnly = True
        '
        'HDType
        '
        Me.HDType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.HDType.HeaderText = "HDType"
        Me.HDType.Name = "HDType"
        Me.HDType.ReadOnly = True
        '
        'HomeDirectory
        '
        Me.HomeDirectory.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.HomeDirectory.DataPropertyName = "HomeDirectory"
        Me.HomeDirectory.FillWeight = 15.46391!
        Me.HomeDirectory.HeaderText = "HomeDirectory"
        Me.HomeDirectory.Name = "HomeDirectory"
        Me.HomeDirectory.ReadOnly = True
        Me.HomeDirectory.Width = 200
        '
        'HDFixedColumn
        '
        Me.HDFixedColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.HDFixedColumn.DataPropertyName = "HomeDirFixed"
        Me.HDFixedColumn.HeaderText = "HD Fixed"
        Me.HDFixedColumn.Name = "HDFixedColumn"
        Me.HDFixedColumn.ReadOnly = True
        '
        'TableLayoutPanelAll
        '
        Me.TableLayoutPanelAll.ColumnCount = 1
        Me.TableLayoutPanelAll.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelAll.Controls.Add(Me.UserListDataGridView, 0, 1)
        Me.TableLayoutPanelAll.Controls.Add(Me.GlobalSettingLabelX, 0, 0)
        Me.TableLayoutPanelAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelAll.Location = New System.Drawing.Point(0, 27)
        Me.TableLayoutPanelAll.Name = "TableLayoutPanelAll"
        Me.TableLayoutPanelAll.RowCount = 2
        Me.TableLayoutPanelAll.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanelAll.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanelAll.Size = New System.Drawing.Size(795, 316)
        Me.TableLayoutPanelAll.TabIndex = 3
        '
        'GlobalSettingLabelX
        '
        Me.GlobalSettingLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GlobalSettingLabelX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GlobalSettingLabelX.Location = New System.Drawing.Point(3, 3)
        Me.GlobalSettingLabelX.Name = "GlobalSettingLabelX"
        Me.GlobalSettingLabelX.Size = New System.Drawing.Size(789, 19)
        Me.GlobalSettingLabelX.TabIndex = 3
        '
        'HelpButtonItem
        '
        Me.HelpButtonItem.ButtonDescription = Nothing
        Me.HelpButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.HelpButtonItem.HelpPath = "HDManager"
        Me.HelpButtonItem.Image = Global.GartaNia.Client.My.Resources.Resources.Help2_16x16
        Me.HelpButtonItem.Job = GartaNia.Fundamentals.Enums.Job.NotSet
        Me.HelpButtonItem.Name = "HelpButtonItem"
        Me.HelpButtonItem.PseudoHotKeys = ""
        Me.HelpButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        Me.HelpButtonItem.Text = "Help"
        '
        'HDManagerForm
        '
        Me.CancelButton = Me.Button1
        Me.ClientSize = New System.Drawing.Size(795, 343)
        Me.Controls.Add(Me.TableLayoutPanelAll)
        Me.Controls.Add(Me.MainDotNetBar)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 200)
        Me.Name = "HDManagerForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.MainDotNetBar.ResumeLayout(False)
        CType(Me.UserListBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserListDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanelAll.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UserListBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents UserListDataGridView As UI.Controls.DataGridViewX
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanelAll As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents UserName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Account As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HDType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HomeDirectory As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HDFixedColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents MainDotNetBar As DevComponents.DotNetBar.RibbonBar
    Private WithEvents CloseButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents EditButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ClearButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents EditGlobalButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ControlContainerItem1 As DevComponents.DotNetBar.ControlContainerItem
    Private WithEvents GlobalSettingLabelX As DevComponents.DotNetBar.LabelX
    Private WithEvents RefreshButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents HelpButtonItem As GartaNiaRibbonButton
End Class
