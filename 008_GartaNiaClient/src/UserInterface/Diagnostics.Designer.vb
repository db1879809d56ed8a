Namespace UserInterface
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Diagnostics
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Diagnostics))
        Dim ListViewGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Client", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup2 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Server", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup3 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Document store", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup4 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Database", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Client", 0)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("http://documentstore", 3)
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("http://gartania", 2)
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("GartaNia database", 1)
        Me.DiagnosticsTabControl = New DevComponents.DotNetBar.TabControl()
        Me.ServicesTabControlPanel = New DevComponents.DotNetBar.TabControlPanel()
        Me.ExceptionMessageTextBox = New System.Windows.Forms.TextBox()
        Me.ExceptionMessageLabel = New System.Windows.Forms.Label()
        Me.EventsLabel = New System.Windows.Forms.Label()
        Me.EventsListView = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.EventTypeColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.EventColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.EventSourceColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.EventCreatedColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.EventLastFoundColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.EventMessageColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ServicesLabel = New System.Windows.Forms.Label()
        Me.ServicesListView = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.ServicesColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ServicesTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.FirstDiagnosticsPanel = New DevComponents.DotNetBar.TabControlPanel()
        Me.FilesLabel = New System.Windows.Forms.Label()
        Me.FilesListView = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ApplicationsLabel = New System.Windows.Forms.Label()
        Me.ApplicationsListView = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.FirstDiagnosticsTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabItem1 = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabItem2 = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.Bar1 = New DevComponents.DotNetBar.Bar()
        Me.BackButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ForwardButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.RefreshButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ExportButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.SmallImages = New System.Windows.Forms.ImageList(Me.components)
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ControlContainerItem1 = New DevComponents.DotNetBar.ControlContainerItem()
        CType(Me.DiagnosticsTabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DiagnosticsTabControl.SuspendLayout()
        Me.ServicesTabControlPanel.SuspendLayout()
        Me.FirstDiagnosticsPanel.SuspendLayout()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Bar1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DiagnosticsTabControl
        '
        Me.DiagnosticsTabControl.BackColor = System.Drawing.Color.FromArgb(CType(CType(194, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.DiagnosticsTabControl.CanReorderTabs = False
        Me.DiagnosticsTabControl.Controls.Add(Me.FirstDiagnosticsPanel)
        Me.DiagnosticsTabControl.Controls.Add(Me.ServicesTabControlPanel)
        Me.DiagnosticsTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiagnosticsTabControl.Location = New System.Drawing.Point(0, 28)
        Me.DiagnosticsTabControl.Name = "DiagnosticsTabControl"
        Me.DiagnosticsTabControl.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.DiagnosticsTabControl.SelectedTabIndex = 0
        Me.DiagnosticsTabControl.Size = New System.Drawing.Size(918, 659)
        Me.DiagnosticsTabControl.Style = CType(9, DevComponents.DotNetBar.eTabStripStyle)
        Me.DiagnosticsTabControl.TabIndex = 0
        Me.DiagnosticsTabControl.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox
        Me.DiagnosticsTabControl.Tabs.Add(Me.FirstDiagnosticsTabItem)
        Me.DiagnosticsTabControl.Tabs.Add(Me.ServicesTabItem)
        Me.DiagnosticsTabControl.Text = "TabControl1"
        Me.DiagnosticsTabControl.ThemeAware = True
        '
        'ServicesTabControlPanel
        '
        Me.ServicesTabControlPanel.Controls.Add(Me.ExceptionMessageTextBox)
        Me.ServicesTabControlPanel.Controls.Add(Me.ExceptionMessageLabel)
        Me.ServicesTabControlPanel.Controls.Add(Me.EventsLabel)
        Me.ServicesTabControlPanel.Controls.Add(Me.EventsListView)
        Me.ServicesTabControlPanel.Controls.Add(Me.ServicesLabel)
        Me.ServicesTabControlPanel.Controls.Add(Me.ServicesListView)
        Me.ServicesTabControlPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ServicesTabControlPanel.Location = New System.Drawing.Point(0, 22)
        Me.ServicesTabControlPanel.Name = "ServicesTabControlPanel"
        Me.ServicesTabControlPanel.Padding = New System.Windows.Forms.Padding(1)
        Me.ServicesTabControlPanel.Size = New System.Drawing.Size(918, 637)
        Me.ServicesTabControlPanel.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.ServicesTabControlPanel.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.ServicesTabControlPanel.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.ServicesTabControlPanel.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.ServicesTabControlPanel.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.ServicesTabControlPanel.Style.GradientAngle = 90
        Me.ServicesTabControlPanel.TabIndex = 2
        Me.ServicesTabControlPanel.TabItem = Me.ServicesTabItem
        '
        'ExceptionMessageTextBox
        '
        Me.ExceptionMessageTextBox.Location = New System.Drawing.Point(12, 462)
        Me.ExceptionMessageTextBox.Multiline = True
        Me.ExceptionMessageTextBox.Name = "ExceptionMessageTextBox"
        Me.ExceptionMessageTextBox.ReadOnly = True
        Me.ExceptionMessageTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ExceptionMessageTextBox.Size = New System.Drawing.Size(894, 166)
        Me.ExceptionMessageTextBox.TabIndex = 5
        '
        'ExceptionMessageLabel
        '
        Me.ExceptionMessageLabel.AutoSize = True
        Me.ExceptionMessageLabel.BackColor = System.Drawing.Color.Transparent
        Me.ExceptionMessageLabel.Location = New System.Drawing.Point(12, 446)
        Me.ExceptionMessageLabel.Name = "ExceptionMessageLabel"
        Me.ExceptionMessageLabel.Size = New System.Drawing.Size(99, 13)
        Me.ExceptionMessageLabel.TabIndex = 4
        Me.ExceptionMessageLabel.Text = "Exception message"
        '
        'EventsLabel
        '
        Me.EventsLabel.AutoSize = True
        Me.EventsLabel.BackColor = System.Drawing.Color.Transparent
        Me.EventsLabel.Location = New System.Drawing.Point(12, 205)
        Me.EventsLabel.Name = "EventsLabel"
        Me.EventsLabel.Size = New System.Drawing.Size(40, 13)
        Me.EventsLabel.TabIndex = 3
        Me.EventsLabel.Text = "Events"
        '
        'EventsListView
        '
        Me.EventsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.EventTypeColumnHeader, Me.EventColumnHeader, Me.EventSourceColumnHeader, Me.EventCreatedColumnHeader, Me.EventLastFoundColumnHeader, Me.EventMessageColumnHeader})
        Me.EventsListView.FullRowSelect = True
        Me.EventsListView.Location = New System.Drawing.Point(12, 221)
        Me.EventsListView.MultiSelect = False
        Me.EventsListView.Name = "EventsListView"
        Me.EventsListView.Size = New System.Drawing.Size(894, 222)
        Me.EventsListView.TabIndex = 2
        Me.EventsListView.UseCompatibleStateImageBehavior = False
        Me.EventsListView.View = System.Windows.Forms.View.Details
        '
        'EventTypeColumnHeader
        '
        Me.EventTypeColumnHeader.Text = "Type"
        Me.EventTypeColumnHeader.Width = 80
        '
        'EventColumnHeader
        '
        Me.EventColumnHeader.Text = "Event"
        Me.EventColumnHeader.Width = 200
        '
        'EventSourceColumnHeader
        '
        Me.EventSourceColumnHeader.Text = "Source"
        Me.EventSourceColumnHeader.Width = 180
        '
        'EventCreatedColumnHeader
        '
        Me.EventCreatedColumnHeader.Text = "Created"
        Me.EventCreatedColumnHeader.Width = 135
        '
        'EventLastFoundColumnHeader
        '
        Me.EventLastFoundColumnHeader.Text = "Last Found"
        Me.EventLastFoundColumnHeader.Width = 135
        '
        'EventMessageColumnHeader
        '
        Me.EventMessageColumnHeader.Text = "Message"
        Me.EventMessageColumnHeader.Width = 295
        '
        'ServicesLabel
        '
        Me.ServicesLabel.AutoSize = True
        Me.ServicesLabel.BackColor = System.Drawing.Color.Transparent
        Me.ServicesLabel.Location = New System.Drawing.Point(12, 13)
        Me.ServicesLabel.Name = "ServicesLabel"
        Me.ServicesLabel.Size = New System.Drawing.Size(48, 13)
        Me.ServicesLabel.TabIndex = 1
        Me.ServicesLabel.Text = "Services"
        '
        'ServicesListView
        '
        Me.ServicesListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ServicesColumnHeader})
        Me.ServicesListView.FullRowSelect = True
        Me.ServicesListView.Location = New System.Drawing.Point(12, 29)
        Me.ServicesListView.MultiSelect = False
        Me.ServicesListView.Name = "ServicesListView"
        Me.ServicesListView.ShowGroups = False
        Me.ServicesListView.Size = New System.Drawing.Size(894, 173)
        Me.ServicesListView.SmallImageList = Me.ImageList1
        Me.ServicesListView.TabIndex = 0
        Me.ServicesListView.UseCompatibleStateImageBehavior = False
        Me.ServicesListView.View = System.Windows.Forms.View.Details
        '
        'ServicesColumnHeader
        '
        Me.ServicesColumnHeader.Text = "ServiceName"
        Me.ServicesColumnHeader.Width = 890
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Window.png")
        Me.ImageList1.Images.SetKeyName(1, "Database.png")
        Me.ImageList1.Images.SetKeyName(2, "WebServer.png")
        Me.ImageList1.Images.SetKeyName(3, "Harddrive.png")
        '
        'ServicesTabItem
        '
        Me.ServicesTabItem.AttachedControl = Me.ServicesTabControlPanel
        Me.ServicesTabItem.Name = "ServicesTabItem"
        Me.ServicesTabItem.Text = "Services"
        '
        'FirstDiagnosticsPanel
        '
        Me.FirstDiagnosticsPanel.Controls.Add(Me.FilesLabel)
        Me.FirstDiagnosticsPanel.Controls.Add(Me.FilesListView)
        Me.FirstDiagnosticsPanel.Controls.Add(Me.ApplicationsLabel)
        Me.FirstDiagnosticsPanel.Controls.Add(Me.ApplicationsListView)
        Me.FirstDiagnosticsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FirstDiagnosticsPanel.Location = New System.Drawing.Point(0, 22)
        Me.FirstDiagnosticsPanel.Name = "FirstDiagnosticsPanel"
        Me.FirstDiagnosticsPanel.Padding = New System.Windows.Forms.Padding(1)
        Me.FirstDiagnosticsPanel.Size = New System.Drawing.Size(918, 637)
        Me.FirstDiagnosticsPanel.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.FirstDiagnosticsPanel.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.FirstDiagnosticsPanel.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.FirstDiagnosticsPanel.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.FirstDiagnosticsPanel.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.FirstDiagnosticsPanel.Style.GradientAngle = 90
        Me.FirstDiagnosticsPanel.TabIndex = 1
        Me.FirstDiagnosticsPanel.TabItem = Me.FirstDiagnosticsTabItem
        Me.FirstDiagnosticsPanel.Text = "gg"
        '
        'FilesLabel
        '
        Me.FilesLabel.AutoSize = True
        Me.FilesLabel.BackColor = System.Drawing.Color.Transparent
        Me.FilesLabel.Location = New System.Drawing.Point(243, 14)
        Me.FilesLabel.Name = "FilesLabel"
        Me.FilesLabel.Size = New System.Drawing.Size(28, 13)
        Me.FilesLabel.TabIndex = 3
        Me.FilesLabel.Text = "Files"
        '
        'FilesListView
        '
        Me.FilesListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.FilesListView.Location = New System.Drawing.Point(246, 30)
        Me.FilesListView.Name = "FilesListView"
        Me.FilesListView.Size = New System.Drawing.Size(668, 598)
        Me.FilesListView.TabIndex = 2
        Me.FilesListView.UseCompatibleStateImageBehavior = False
        Me.FilesListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Filename"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Size"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Version"
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Created"
        '
        'ApplicationsLabel
        '
        Me.ApplicationsLabel.AutoSize = True
        Me.ApplicationsLabel.BackColor = System.Drawing.Color.Transparent
        Me.ApplicationsLabel.Location = New System.Drawing.Point(9, 14)
        Me.ApplicationsLabel.Name = "ApplicationsLabel"
        Me.ApplicationsLabel.Size = New System.Drawing.Size(64, 13)
        Me.ApplicationsLabel.TabIndex = 1
        Me.ApplicationsLabel.Text = "Applications"
        '
        'ApplicationsListView
        '
        ListViewGroup1.Header = "Client"
        ListViewGroup1.Name = "ClientListViewGroup"
        ListViewGroup2.Header = "Server"
        ListViewGroup2.Name = "ServerListViewGroup"
        ListViewGroup3.Header = "Document store"
        ListViewGroup3.Name = "DocumentStoreListViewGroup"
        ListViewGroup4.Header = "Database"
        ListViewGroup4.Name = "DatabaseListViewGroup"
        Me.ApplicationsListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1, ListViewGroup2, ListViewGroup3, ListViewGroup4})
        ListViewItem1.Group = ListViewGroup1
        ListViewItem2.Group = ListViewGroup3
        ListViewItem3.Group = ListViewGroup2
        ListViewItem4.Group = ListViewGroup4
        Me.ApplicationsListView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4})
        Me.ApplicationsListView.LargeImageList = Me.ImageList1
        Me.ApplicationsListView.Location = New System.Drawing.Point(12, 30)
        Me.ApplicationsListView.MultiSelect = False
        Me.ApplicationsListView.Name = "ApplicationsListView"
        Me.ApplicationsListView.Size = New System.Drawing.Size(220, 598)
        Me.ApplicationsListView.TabIndex = 0
        Me.ApplicationsListView.UseCompatibleStateImageBehavior = False
        Me.ApplicationsListView.View = System.Windows.Forms.View.Tile
        '
        'FirstDiagnosticsTabItem
        '
        Me.FirstDiagnosticsTabItem.AttachedControl = Me.FirstDiagnosticsPanel
        Me.FirstDiagnosticsTabItem.Name = "FirstDiagnosticsTabItem"
        Me.FirstDiagnosticsTabItem.Text = "Diagnostics"
        '
        'TabItem1
        '
        Me.TabItem1.Name = "TabItem1"
        Me.TabItem1.Text = "TabItem1"
        '
        'TabItem2
        '
        Me.TabItem2.Name = "TabItem2"
        Me.TabItem2.Text = "TabItem2"
        '
        'Bar1
        '
        Me.Bar1.Controls.Add(Me.CloseButton)
        Me.Bar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.BackButtonItem, Me.ForwardButtonItem, Me.RefreshButtonItem, Me.ExportButtonItem, Me.ControlContainerItem1})
        Me.Bar1.Location = New System.Drawing.Point(0, 0)
        Me.Bar1.Name = "Bar1"
        Me.Bar1.Size = New System.Drawing.Size(918, 28)
        Me.Bar1.Stretch = True
        Me.Bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Bar1.TabIndex = 2
        Me.Bar1.TabStop = False
        Me.Bar1.Text = "Bar1"
        '
        'BackButtonItem
        '
        Me.BackButtonItem.Image = Global.GartaNia.Client.My.Resources.Resources.Navigateback_16x16
        Me.BackButtonItem.Name = "BackButtonItem"
        Me.BackButtonItem.Text = "Close"
        '
        'ForwardButtonItem
        '
        Me.ForwardButtonItem.Image = Global.GartaNia.Client.My.Resources.Resources.NavigateForward_16x16
        Me.ForwardButtonItem.Name = "ForwardButtonItem"
        Me.ForwardButtonItem.Text = "Forward"
        '
        'RefreshButtonItem
        '
        Me.RefreshButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RefreshButtonItem.Image = Global.GartaNia.Client.My.Resources.Resources.Refresh_16x16
        Me.RefreshButtonItem.Name = "RefreshButtonItem"
        Me.RefreshButtonItem.Text = "Refresh"
        '
        'ExportButtonItem
        '
        Me.ExportButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ExportButtonItem.Image = Global.GartaNia.Client.My.Resources.Resources.DocumentExport_16x161
        Me.ExportButtonItem.Name = "ExportButtonItem"
        Me.ExportButtonItem.Text = "ExportButton"
        '
        'SmallImages
        '
        Me.SmallImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.SmallImages.ImageSize = New System.Drawing.Size(16, 16)
        Me.SmallImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(202, 2)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 3
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ControlContainerItem1
        '
        Me.ControlContainerItem1.AllowItemResize = False
        Me.ControlContainerItem1.Control = Me.CloseButton
        Me.ControlContainerItem1.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem1.Name = "ControlContainerItem1"
        '
        'Diagnostics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(918, 687)
        Me.Controls.Add(Me.DiagnosticsTabControl)
        Me.Controls.Add(Me.Bar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Diagnostics"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GartaNia Diagnostics"
        CType(Me.DiagnosticsTabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DiagnosticsTabControl.ResumeLayout(False)
        Me.ServicesTabControlPanel.ResumeLayout(False)
        Me.ServicesTabControlPanel.PerformLayout()
        Me.FirstDiagnosticsPanel.ResumeLayout(False)
        Me.FirstDiagnosticsPanel.PerformLayout()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Bar1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DiagnosticsTabControl As DevComponents.DotNetBar.TabControl
    Friend WithEvents FirstDiagnosticsPanel As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents FirstDiagnosticsTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents ApplicationsLabel As System.Windows.Forms.Label
    Friend WithEvents ApplicationsListView As DevComponents.DotNetBar.Controls.ListViewEx
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents TabItem1 As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabItem2 As DevComponents.DotNetBar.TabItem
    Friend WithEvents FilesLabel As System.Windows.Forms.Label
    Friend WithEvents FilesListView As DevComponents.DotNetBar.Controls.ListViewEx
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Bar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents BackButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ForwardButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RefreshButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ServicesTabControlPanel As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents ServicesTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents ServicesLabel As System.Windows.Forms.Label
    Friend WithEvents ServicesListView As DevComponents.DotNetBar.Controls.ListViewEx
    Friend WithEvents SmallImages As System.Windows.Forms.ImageList
    Friend WithEvents ExceptionMessageTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExceptionMessageLabel As System.Windows.Forms.Label
    Friend WithEvents EventsLabel As System.Windows.Forms.Label
    Friend WithEvents EventsListView As DevComponents.DotNetBar.Controls.ListViewEx
    Friend WithEvents ExportButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ServicesColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents EventTypeColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents EventColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents EventSourceColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents EventCreatedColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents EventLastFoundColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents EventMessageColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ControlContainerItem1 As DevComponents.DotNetBar.ControlContainerItem

End Class
End Namespace
