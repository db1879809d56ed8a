Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExecuteWebRequest
    Inherits ActivityPropertiesBaseForm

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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ActivityTabControl = New DevComponents.DotNetBar.TabControl()
        Me.TabControlPanel2 = New DevComponents.DotNetBar.TabControlPanel()
        Me.HeadersLabelX = New DevComponents.DotNetBar.LabelX()
        Me.HeadersRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.AddHeaderButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.DeleteHeaderButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.HeadersDataGridViewX = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.KeyColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BodyTextBoxX = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.BodyLabelX = New DevComponents.DotNetBar.LabelX()
        Me.MethodComboBoxEx = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.UrlTextBoxX = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.MethodLabelX = New DevComponents.DotNetBar.LabelX()
        Me.UrlLabelX = New DevComponents.DotNetBar.LabelX()
        Me.RequestTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel1 = New DevComponents.DotNetBar.TabControlPanel()
        Me.PropertyListLabelX = New DevComponents.DotNetBar.LabelX()
        Me.ResponseLabelX = New DevComponents.DotNetBar.LabelX()
        Me.PropertiesRibbonBar = New DevComponents.DotNetBar.RibbonBar()
        Me.AddItemButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EditButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.DeleteButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ResponseTypeComboBoxEx = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.PropertiesDataGridViewX = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.PropertyColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FieldColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ResponseTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.RibbonTabItem1 = New DevComponents.DotNetBar.RibbonTabItem()
        Me.HeadersBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.PropertyPathBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.ActivityTabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ActivityTabControl.SuspendLayout()
        Me.TabControlPanel2.SuspendLayout()
        CType(Me.HeadersDataGridViewX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControlPanel1.SuspendLayout()
        CType(Me.PropertiesDataGridViewX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HeadersBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PropertyPathBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ActivityTabControl
        '
        Me.ActivityTabControl.BackColor = System.Drawing.Color.FromArgb(CType(CType(194, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.ActivityTabControl.CanReorderTabs = True
        Me.ActivityTabControl.Controls.Add(Me.TabControlPanel2)
        Me.ActivityTabControl.Controls.Add(Me.TabControlPanel1)
        Me.ActivityTabControl.Location = New System.Drawing.Point(9, 73)
        Me.ActivityTabControl.Name = "ActivityTabControl"
        Me.ActivityTabControl.SelectedTabFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.ActivityTabControl.SelectedTabIndex = 0
        Me.ActivityTabControl.Size = New System.Drawing.Size(709, 563)
        Me.ActivityTabControl.TabIndex = 20
        Me.ActivityTabControl.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox
        Me.ActivityTabControl.Tabs.Add(Me.RequestTabItem)
        Me.ActivityTabControl.Tabs.Add(Me.ResponseTabItem)
        Me.ActivityTabControl.Text = "TabControl1"
        '
        'TabControlPanel2
        '
        Me.TabControlPanel2.Controls.Add(Me.HeadersLabelX)
        Me.TabControlPanel2.Controls.Add(Me.HeadersRibbonBar)
        Me.TabControlPanel2.Controls.Add(Me.HeadersDataGridViewX)
        Me.TabControlPanel2.Controls.Add(Me.BodyTextBoxX)
        Me.TabControlPanel2.Controls.Add(Me.BodyLabelX)
        Me.TabControlPanel2.Controls.Add(Me.MethodComboBoxEx)
        Me.TabControlPanel2.Controls.Add(Me.UrlTextBoxX)
        Me.TabControlPanel2.Controls.Add(Me.MethodLabelX)
        Me.TabControlPanel2.Controls.Add(Me.UrlLabelX)
        Me.TabControlPanel2.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel2.Location = New System.Drawing.Point(0, 26)
        Me.TabControlPanel2.Name = "TabControlPanel2"
        Me.TabControlPanel2.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel2.Size = New System.Drawing.Size(709, 537)
        Me.TabControlPanel2.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(142, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.TabControlPanel2.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel2.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.TabControlPanel2.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel2.Style.GradientAngle = 90
        Me.TabControlPanel2.TabIndex = 5
        Me.TabControlPanel2.TabItem = Me.RequestTabItem
        '
        'HeadersLabelX
        '
        Me.HeadersLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.HeadersLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.HeadersLabelX.Location = New System.Drawing.Point(12, 107)
        Me.HeadersLabelX.Name = "HeadersLabelX"
        Me.HeadersLabelX.Size = New System.Drawing.Size(75, 23)
        Me.HeadersLabelX.TabIndex = 8
        Me.HeadersLabelX.Text = "!Headers"
        '
        'HeadersRibbonBar
        '
        Me.HeadersRibbonBar.AutoOverflowEnabled = True
        Me.HeadersRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.HeadersRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.HeadersRibbonBar.ContainerControlProcessDialogKey = True
        Me.HeadersRibbonBar.DragDropSupport = True
        Me.HeadersRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AddHeaderButtonItem, Me.DeleteHeaderButtonItem})
        Me.HeadersRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.HeadersRibbonBar.Location = New System.Drawing.Point(123, 107)
        Me.HeadersRibbonBar.Name = "HeadersRibbonBar"
        Me.HeadersRibbonBar.Size = New System.Drawing.Size(566, 25)
        Me.HeadersRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.HeadersRibbonBar.TabIndex = 7
        Me.HeadersRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.HeadersRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.HeadersRibbonBar.TitleVisible = False
        '
        'AddHeaderButtonItem
        '
        Me.AddHeaderButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AddHeaderButtonItem.Image = My.Resources.Resources.add_16x16
        Me.AddHeaderButtonItem.Name = "AddHeaderButtonItem"
        Me.AddHeaderButtonItem.SubItemsExpandWidth = 14
        Me.AddHeaderButtonItem.Text = "!Add"
        '
        'DeleteHeaderButtonItem
        '
        Me.DeleteHeaderButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DeleteHeaderButtonItem.Image = My.Resources.Resources.Delete_16x16
        Me.DeleteHeaderButtonItem.Name = "DeleteHeaderButtonItem"
        Me.DeleteHeaderButtonItem.SubItemsExpandWidth = 14
        Me.DeleteHeaderButtonItem.Text = "!Delete"
        '
        'HeadersDataGridViewX
        '
        Me.HeadersDataGridViewX.AllowUserToAddRows = False
        Me.HeadersDataGridViewX.AllowUserToDeleteRows = False
        Me.HeadersDataGridViewX.AllowUserToResizeColumns = False
        Me.HeadersDataGridViewX.AllowUserToResizeRows = False
        Me.HeadersDataGridViewX.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.HeadersDataGridViewX.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.HeadersDataGridViewX.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.HeadersDataGridViewX.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.KeyColumn, Me.ValueColumn})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.HeadersDataGridViewX.DefaultCellStyle = DataGridViewCellStyle2
        Me.HeadersDataGridViewX.EnableHeadersVisualStyles = False
        Me.HeadersDataGridViewX.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.HeadersDataGridViewX.HighlightSelectedColumnHeaders = False
        Me.HeadersDataGridViewX.Location = New System.Drawing.Point(123, 133)
        Me.HeadersDataGridViewX.MultiSelect = False
        Me.HeadersDataGridViewX.Name = "HeadersDataGridViewX"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.HeadersDataGridViewX.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.HeadersDataGridViewX.RowHeadersVisible = False
        Me.HeadersDataGridViewX.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HeadersDataGridViewX.Size = New System.Drawing.Size(566, 154)
        Me.HeadersDataGridViewX.TabIndex = 6
        '
        'KeyColumn
        '
        Me.KeyColumn.DataPropertyName = "Key"
        Me.KeyColumn.FillWeight = 150.0!
        Me.KeyColumn.HeaderText = "!Header"
        Me.KeyColumn.Name = "KeyColumn"
        Me.KeyColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ValueColumn
        '
        Me.ValueColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ValueColumn.DataPropertyName = "Value"
        Me.ValueColumn.HeaderText = "!Value"
        Me.ValueColumn.Name = "ValueColumn"
        Me.ValueColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'BodyTextBoxX
        '
        Me.BodyTextBoxX.AutoSize = True
        Me.BodyTextBoxX.BrowseButtonVisible = False
        Me.BodyTextBoxX.CursorPosition = New System.Drawing.Point(0, 0)
        Me.BodyTextBoxX.DnoLinkAllowed = False
        Me.BodyTextBoxX.DnoLinkTaskAllowed = False
        Me.BodyTextBoxX.Location = New System.Drawing.Point(123, 309)
        Me.BodyTextBoxX.Multiline = True
        Me.BodyTextBoxX.Name = "BodyTextBoxX"
        Me.BodyTextBoxX.RecordId = 0
        Me.BodyTextBoxX.Size = New System.Drawing.Size(566, 207)
        Me.BodyTextBoxX.TabIndex = 5
        Me.BodyTextBoxX.TaggedText = ""
        Me.BodyTextBoxX.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'BodyLabelX
        '
        Me.BodyLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.BodyLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.BodyLabelX.Location = New System.Drawing.Point(13, 309)
        Me.BodyLabelX.Name = "BodyLabelX"
        Me.BodyLabelX.Size = New System.Drawing.Size(75, 23)
        Me.BodyLabelX.TabIndex = 4
        Me.BodyLabelX.Text = "!Body"
        '
        'MethodComboBoxEx
        '
        Me.MethodComboBoxEx.DisplayMember = "Text"
        Me.MethodComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.MethodComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MethodComboBoxEx.FormattingEnabled = True
        Me.MethodComboBoxEx.ItemHeight = 18
        Me.MethodComboBoxEx.Location = New System.Drawing.Point(123, 61)
        Me.MethodComboBoxEx.Name = "MethodComboBoxEx"
        Me.MethodComboBoxEx.Size = New System.Drawing.Size(566, 24)
        Me.MethodComboBoxEx.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.MethodComboBoxEx.TabIndex = 3
        '
        'UrlTextBoxX
        '
        Me.UrlTextBoxX.AutoSize = True
        Me.UrlTextBoxX.BrowseButtonVisible = False
        Me.UrlTextBoxX.CursorPosition = New System.Drawing.Point(0, 0)
        Me.UrlTextBoxX.DnoLinkAllowed = False
        Me.UrlTextBoxX.DnoLinkTaskAllowed = False
        Me.UrlTextBoxX.Location = New System.Drawing.Point(123, 16)
        Me.UrlTextBoxX.Multiline = False
        Me.UrlTextBoxX.Name = "UrlTextBoxX"
        Me.UrlTextBoxX.RecordId = 0
        Me.UrlTextBoxX.Size = New System.Drawing.Size(566, 23)
        Me.UrlTextBoxX.TabIndex = 2
        Me.UrlTextBoxX.TaggedText = ""
        Me.UrlTextBoxX.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'MethodLabelX
        '
        Me.MethodLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.MethodLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MethodLabelX.Location = New System.Drawing.Point(12, 61)
        Me.MethodLabelX.Name = "MethodLabelX"
        Me.MethodLabelX.Size = New System.Drawing.Size(75, 23)
        Me.MethodLabelX.TabIndex = 1
        Me.MethodLabelX.Text = "!Method"
        '
        'UrlLabelX
        '
        Me.UrlLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.UrlLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UrlLabelX.Location = New System.Drawing.Point(13, 16)
        Me.UrlLabelX.Name = "UrlLabelX"
        Me.UrlLabelX.Size = New System.Drawing.Size(75, 23)
        Me.UrlLabelX.TabIndex = 0
        Me.UrlLabelX.Text = "!Url"
        '
        'RequestTabItem
        '
        Me.RequestTabItem.AttachedControl = Me.TabControlPanel2
        Me.RequestTabItem.Name = "RequestTabItem"
        Me.RequestTabItem.Text = "!Request"
        '
        'TabControlPanel1
        '
        Me.TabControlPanel1.Controls.Add(Me.PropertyListLabelX)
        Me.TabControlPanel1.Controls.Add(Me.ResponseLabelX)
        Me.TabControlPanel1.Controls.Add(Me.PropertiesRibbonBar)
        Me.TabControlPanel1.Controls.Add(Me.ResponseTypeComboBoxEx)
        Me.TabControlPanel1.Controls.Add(Me.PropertiesDataGridViewX)
        Me.TabControlPanel1.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel1.Location = New System.Drawing.Point(0, 26)
        Me.TabControlPanel1.Name = "TabControlPanel1"
        Me.TabControlPanel1.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel1.Size = New System.Drawing.Size(709, 537)
        Me.TabControlPanel1.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(142, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.TabControlPanel1.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel1.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.TabControlPanel1.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel1.Style.GradientAngle = 90
        Me.TabControlPanel1.TabIndex = 1
        Me.TabControlPanel1.TabItem = Me.ResponseTabItem
        '
        'PropertyListLabelX
        '
        Me.PropertyListLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.PropertyListLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PropertyListLabelX.Location = New System.Drawing.Point(5, 61)
        Me.PropertyListLabelX.Name = "PropertyListLabelX"
        Me.PropertyListLabelX.Size = New System.Drawing.Size(112, 43)
        Me.PropertyListLabelX.TabIndex = 4
        Me.PropertyListLabelX.Text = "!Properties mappping"
        Me.PropertyListLabelX.WordWrap = True
        '
        'ResponseLabelX
        '
        Me.ResponseLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.ResponseLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ResponseLabelX.Location = New System.Drawing.Point(4, 16)
        Me.ResponseLabelX.Name = "ResponseLabelX"
        Me.ResponseLabelX.Size = New System.Drawing.Size(113, 23)
        Me.ResponseLabelX.TabIndex = 3
        Me.ResponseLabelX.Text = "!Parse response as:"
        '
        'PropertiesRibbonBar
        '
        Me.PropertiesRibbonBar.AutoOverflowEnabled = True
        Me.PropertiesRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.PropertiesRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PropertiesRibbonBar.ContainerControlProcessDialogKey = True
        Me.PropertiesRibbonBar.DragDropSupport = True
        Me.PropertiesRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AddItemButtonItem, Me.EditButtonItem, Me.DeleteButtonItem})
        Me.PropertiesRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.PropertiesRibbonBar.Location = New System.Drawing.Point(123, 61)
        Me.PropertiesRibbonBar.Name = "PropertiesRibbonBar"
        Me.PropertiesRibbonBar.Size = New System.Drawing.Size(566, 25)
        Me.PropertiesRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PropertiesRibbonBar.TabIndex = 2
        Me.PropertiesRibbonBar.Text = "RibbonBar2"
        Me.PropertiesRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PropertiesRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PropertiesRibbonBar.TitleVisible = False
        '
        'AddItemButtonItem
        '
        Me.AddItemButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AddItemButtonItem.Image = My.Resources.Resources.add_16x16
        Me.AddItemButtonItem.Name = "AddItemButtonItem"
        Me.AddItemButtonItem.SubItemsExpandWidth = 14
        Me.AddItemButtonItem.Text = "!Add"
        '
        'EditButtonItem
        '
        Me.EditButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EditButtonItem.Image = My.Resources.Resources.Properties_16x16
        Me.EditButtonItem.Name = "EditButtonItem"
        Me.EditButtonItem.SubItemsExpandWidth = 14
        Me.EditButtonItem.Text = "!Edit"
        '
        'DeleteButtonItem
        '
        Me.DeleteButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DeleteButtonItem.Image = My.Resources.Resources.Delete_16x16
        Me.DeleteButtonItem.Name = "DeleteButtonItem"
        Me.DeleteButtonItem.SubItemsExpandWidth = 14
        Me.DeleteButtonItem.Text = "!Delete"
        '
        'ResponseTypeComboBoxEx
        '
        Me.ResponseTypeComboBoxEx.DisplayMember = "Text"
        Me.ResponseTypeComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ResponseTypeComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ResponseTypeComboBoxEx.FormattingEnabled = True
        Me.ResponseTypeComboBoxEx.ItemHeight = 18
        Me.ResponseTypeComboBoxEx.Location = New System.Drawing.Point(123, 16)
        Me.ResponseTypeComboBoxEx.Name = "ResponseTypeComboBoxEx"
        Me.ResponseTypeComboBoxEx.Size = New System.Drawing.Size(566, 24)
        Me.ResponseTypeComboBoxEx.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ResponseTypeComboBoxEx.TabIndex = 1
        '
        'PropertiesDataGridViewX
        '
        Me.PropertiesDataGridViewX.AllowUserToAddRows = False
        Me.PropertiesDataGridViewX.AllowUserToDeleteRows = False
        Me.PropertiesDataGridViewX.AllowUserToResizeColumns = False
        Me.PropertiesDataGridViewX.AllowUserToResizeRows = False
        Me.PropertiesDataGridViewX.BackgroundColor = System.Drawing.Color.White
        Me.PropertiesDataGridViewX.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PropertiesDataGridViewX.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PropertyColumn, Me.FieldColumn})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PropertiesDataGridViewX.DefaultCellStyle = DataGridViewCellStyle4
        Me.PropertiesDataGridViewX.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.PropertiesDataGridViewX.EnableHeadersVisualStyles = False
        Me.PropertiesDataGridViewX.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.PropertiesDataGridViewX.HighlightSelectedColumnHeaders = False
        Me.PropertiesDataGridViewX.Location = New System.Drawing.Point(123, 87)
        Me.PropertiesDataGridViewX.MultiSelect = False
        Me.PropertiesDataGridViewX.Name = "PropertiesDataGridViewX"
        Me.PropertiesDataGridViewX.RowHeadersVisible = False
        Me.PropertiesDataGridViewX.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PropertiesDataGridViewX.Size = New System.Drawing.Size(566, 422)
        Me.PropertiesDataGridViewX.TabIndex = 0
        '
        'PropertyColumn
        '
        Me.PropertyColumn.DataPropertyName = "Key"
        Me.PropertyColumn.HeaderText = "!Property"
        Me.PropertyColumn.Name = "PropertyColumn"
        Me.PropertyColumn.Width = 150
        '
        'FieldColumn
        '
        Me.FieldColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FieldColumn.DataPropertyName = "Value"
        Me.FieldColumn.HeaderText = "!Mapping"
        Me.FieldColumn.Name = "FieldColumn"
        '
        'ResponseTabItem
        '
        Me.ResponseTabItem.AttachedControl = Me.TabControlPanel1
        Me.ResponseTabItem.Name = "ResponseTabItem"
        Me.ResponseTabItem.Text = "!Response"
        '
        'RibbonTabItem1
        '
        Me.RibbonTabItem1.Checked = True
        Me.RibbonTabItem1.Name = "RibbonTabItem1"
        Me.RibbonTabItem1.Text = "RibbonTabItem1"
        '
        'ExecuteWebRequest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(727, 687)
        Me.Controls.Add(Me.ActivityTabControl)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "ExecuteWebRequest"
        Me.Controls.SetChildIndex(Me.ActivityTabControl, 0)
        CType(Me.ActivityTabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ActivityTabControl.ResumeLayout(False)
        Me.TabControlPanel2.ResumeLayout(False)
        Me.TabControlPanel2.PerformLayout()
        CType(Me.HeadersDataGridViewX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControlPanel1.ResumeLayout(False)
        CType(Me.PropertiesDataGridViewX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HeadersBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PropertyPathBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ActivityTabControl As DevComponents.DotNetBar.TabControl
    Friend WithEvents TabControlPanel1 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents ResponseTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabControlPanel2 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents RequestTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents HeadersDataGridViewX As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents BodyTextBoxX As GartaNia.SharedControls.UserInterface.TaggedTextEditor
    Friend WithEvents BodyLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents MethodComboBoxEx As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents UrlTextBoxX As GartaNia.SharedControls.UserInterface.TaggedTextEditor
    Friend WithEvents MethodLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents UrlLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents HeadersLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents HeadersRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents AddHeaderButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents DeleteHeaderButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonTabItem1 As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents HeadersBindingSource As BindingSource
    Friend WithEvents PropertiesRibbonBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents AddItemButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents DeleteButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ResponseTypeComboBoxEx As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents PropertiesDataGridViewX As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents ResponseLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents EditButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents PropertyPathBindingSource As BindingSource
    Friend WithEvents PropertyListLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents KeyColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValueColumn As DataGridViewTextBoxColumn
    Friend WithEvents PropertyColumn As DataGridViewTextBoxColumn
    Friend WithEvents FieldColumn As DataGridViewTextBoxColumn
End Class
End Namespace
