<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GartaNiaEmailEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.EmailNotificationTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.WhatToSendComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.AttachDnoLinkLabelX = New DevComponents.DotNetBar.LabelX()
        Me.AttachDnoLinkCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.IsBodyHtmlLabelX = New DevComponents.DotNetBar.LabelX()
        Me.IsBodyHtmlCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.SubjectLabelX = New DevComponents.DotNetBar.LabelX()
        Me.BodyLabelX = New DevComponents.DotNetBar.LabelX()
        Me.WhatToSendLabelX = New DevComponents.DotNetBar.LabelX()
        Me.RecipientsTabControl = New DevComponents.DotNetBar.TabControl()
        Me.ToTabControlPanel = New DevComponents.DotNetBar.TabControlPanel()
        Me.ToTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.CCTabControlPanel = New DevComponents.DotNetBar.TabControlPanel()
        Me.CCTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.BCCTabControlPanel = New DevComponents.DotNetBar.TabControlPanel()
        Me.BCCTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.AttachDnoInstanceLinkCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.SubjectTaggedTextEditor = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.ToPublisherListEditor = New GartaNia.SharedControls.PublisherListEditor()
        Me.CCPublisherListEditor = New GartaNia.SharedControls.PublisherListEditor()
        Me.BCCPublisherListEditor = New GartaNia.SharedControls.PublisherListEditor()
        Me.BodyHtmlEditor = New GartaNia.SharedControls.UserInterface.TaggedHtmlEditor()
        Me.EmailNotificationTableLayoutPanel.SuspendLayout()
        CType(Me.RecipientsTabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RecipientsTabControl.SuspendLayout()
        Me.ToTabControlPanel.SuspendLayout()
        Me.CCTabControlPanel.SuspendLayout()
        Me.BCCTabControlPanel.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'EmailNotificationTableLayoutPanel
        '
        Me.EmailNotificationTableLayoutPanel.BackColor = System.Drawing.Color.Transparent
        Me.EmailNotificationTableLayoutPanel.ColumnCount = 3
        Me.EmailNotificationTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.EmailNotificationTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.EmailNotificationTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.WhatToSendComboBoxEx, 1, 4)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.AttachDnoLinkLabelX, 0, 3)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.AttachDnoLinkCheckBoxX, 2, 3)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.IsBodyHtmlLabelX, 0, 1)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.IsBodyHtmlCheckBoxX, 1, 1)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.SubjectLabelX, 0, 0)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.SubjectTaggedTextEditor, 1, 0)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.BodyLabelX, 0, 2)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.WhatToSendLabelX, 0, 4)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.RecipientsTabControl, 0, 5)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.BodyHtmlEditor, 1, 2)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.AttachDnoInstanceLinkCheckBoxX, 1, 3)
        Me.EmailNotificationTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EmailNotificationTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.EmailNotificationTableLayoutPanel.Name = "EmailNotificationTableLayoutPanel"
        Me.EmailNotificationTableLayoutPanel.RowCount = 5
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 180.0!))
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.EmailNotificationTableLayoutPanel.Size = New System.Drawing.Size(726, 401)
        Me.EmailNotificationTableLayoutPanel.TabIndex = 0
        '
        'WhatToSendComboBoxEx
        '
        Me.EmailNotificationTableLayoutPanel.SetColumnSpan(Me.WhatToSendComboBoxEx, 2)
        Me.WhatToSendComboBoxEx.DisplayMember = "Display"
        Me.WhatToSendComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.WhatToSendComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WhatToSendComboBoxEx.FormattingEnabled = True
        Me.WhatToSendComboBoxEx.ItemHeight = 18
        Me.WhatToSendComboBoxEx.Location = New System.Drawing.Point(153, 271)
        Me.WhatToSendComboBoxEx.Name = "WhatToSendComboBoxEx"
        Me.WhatToSendComboBoxEx.Size = New System.Drawing.Size(284, 20)
        Me.WhatToSendComboBoxEx.TabIndex = 9
        Me.WhatToSendComboBoxEx.ValueMember = "Value"
        Me.WhatToSendComboBoxEx.Visible = False
        '
        'AttachDnoLinkLabelX
        '
        Me.AttachDnoLinkLabelX.AutoSize = True
        '
        '
        '
        Me.AttachDnoLinkLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AttachDnoLinkLabelX.Location = New System.Drawing.Point(3, 242)
        Me.AttachDnoLinkLabelX.Name = "AttachDnoLinkLabelX"
        Me.AttachDnoLinkLabelX.Size = New System.Drawing.Size(75, 15)
        Me.AttachDnoLinkLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.AttachDnoLinkLabelX.TabIndex = 6
        Me.AttachDnoLinkLabelX.Text = "Attach dno link"
        Me.AttachDnoLinkLabelX.Visible = False
        '
        'AttachDnoLinkCheckBoxX
        '
        '
        '
        '
        Me.AttachDnoLinkCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AttachDnoLinkCheckBoxX.Location = New System.Drawing.Point(273, 242)
        Me.AttachDnoLinkCheckBoxX.Name = "AttachDnoLinkCheckBoxX"
        Me.AttachDnoLinkCheckBoxX.Size = New System.Drawing.Size(109, 23)
        Me.AttachDnoLinkCheckBoxX.TabIndex = 7
        Me.AttachDnoLinkCheckBoxX.Text = "to created object"
        Me.AttachDnoLinkCheckBoxX.Visible = False
        '
        'IsBodyHtmlLabelX
        '
        Me.IsBodyHtmlLabelX.AutoSize = True
        '
        '
        '
        Me.IsBodyHtmlLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.IsBodyHtmlLabelX.Location = New System.Drawing.Point(3, 33)
        Me.IsBodyHtmlLabelX.Name = "IsBodyHtmlLabelX"
        Me.IsBodyHtmlLabelX.Size = New System.Drawing.Size(59, 15)
        Me.IsBodyHtmlLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.IsBodyHtmlLabelX.TabIndex = 2
        Me.IsBodyHtmlLabelX.Text = "IsBodyHtml"
        Me.IsBodyHtmlLabelX.Visible = False
        '
        'IsBodyHtmlCheckBoxX
        '
        '
        '
        '
        Me.IsBodyHtmlCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.IsBodyHtmlCheckBoxX.Location = New System.Drawing.Point(153, 33)
        Me.IsBodyHtmlCheckBoxX.Name = "IsBodyHtmlCheckBoxX"
        Me.IsBodyHtmlCheckBoxX.Size = New System.Drawing.Size(75, 23)
        Me.IsBodyHtmlCheckBoxX.TabIndex = 3
        Me.IsBodyHtmlCheckBoxX.Visible = False
        '
        'SubjectLabelX
        '
        Me.SubjectLabelX.AutoSize = True
        '
        '
        '
        Me.SubjectLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SubjectLabelX.Location = New System.Drawing.Point(3, 3)
        Me.SubjectLabelX.Name = "SubjectLabelX"
        Me.SubjectLabelX.Size = New System.Drawing.Size(39, 15)
        Me.SubjectLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.SubjectLabelX.TabIndex = 0
        Me.SubjectLabelX.Text = "Subject"
        '
        'BodyLabelX
        '
        Me.BodyLabelX.AutoSize = True
        '
        '
        '
        Me.BodyLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.BodyLabelX.Location = New System.Drawing.Point(3, 62)
        Me.BodyLabelX.Name = "BodyLabelX"
        Me.BodyLabelX.Size = New System.Drawing.Size(28, 15)
        Me.BodyLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.BodyLabelX.TabIndex = 4
        Me.BodyLabelX.Text = "Body"
        '
        'WhatToSendLabelX
        '
        Me.WhatToSendLabelX.AutoSize = True
        '
        '
        '
        Me.WhatToSendLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WhatToSendLabelX.Location = New System.Drawing.Point(3, 271)
        Me.WhatToSendLabelX.Name = "WhatToSendLabelX"
        Me.WhatToSendLabelX.Size = New System.Drawing.Size(67, 15)
        Me.WhatToSendLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.WhatToSendLabelX.TabIndex = 8
        Me.WhatToSendLabelX.Text = "What to send"
        Me.WhatToSendLabelX.Visible = False
        '
        'RecipientsTabControl
        '
        Me.RecipientsTabControl.BackColor = System.Drawing.Color.Transparent
        Me.RecipientsTabControl.CanReorderTabs = True
        Me.EmailNotificationTableLayoutPanel.SetColumnSpan(Me.RecipientsTabControl, 3)
        Me.RecipientsTabControl.Controls.Add(Me.ToTabControlPanel)
        Me.RecipientsTabControl.Controls.Add(Me.CCTabControlPanel)
        Me.RecipientsTabControl.Controls.Add(Me.BCCTabControlPanel)
        Me.RecipientsTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RecipientsTabControl.Location = New System.Drawing.Point(3, 297)
        Me.RecipientsTabControl.Name = "RecipientsTabControl"
        Me.RecipientsTabControl.Padding = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.RecipientsTabControl.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RecipientsTabControl.SelectedTabIndex = 0
        Me.RecipientsTabControl.Size = New System.Drawing.Size(720, 101)
        Me.RecipientsTabControl.TabIndex = 10
        Me.RecipientsTabControl.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox
        Me.RecipientsTabControl.Tabs.Add(Me.ToTabItem)
        Me.RecipientsTabControl.Tabs.Add(Me.CCTabItem)
        Me.RecipientsTabControl.Tabs.Add(Me.BCCTabItem)
        Me.RecipientsTabControl.Text = "TabControl1"
        '
        'ToTabControlPanel
        '
        Me.ToTabControlPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ToTabControlPanel.Controls.Add(Me.ToPublisherListEditor)
        Me.ToTabControlPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.ToTabControlPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToTabControlPanel.Location = New System.Drawing.Point(0, 26)
        Me.ToTabControlPanel.Name = "ToTabControlPanel"
        Me.ToTabControlPanel.Padding = New System.Windows.Forms.Padding(1, 0, 20, 1)
        Me.ToTabControlPanel.Size = New System.Drawing.Size(720, 75)
        '
        '
        '
        Me.ToTabControlPanel.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(176, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ToTabControlPanel.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.ToTabControlPanel.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.ToTabControlPanel.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(96, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.ToTabControlPanel.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.ToTabControlPanel.Style.GradientAngle = 90
        Me.ToTabControlPanel.TabIndex = 1
        Me.ToTabControlPanel.TabItem = Me.ToTabItem
        '
        'ToTabItem
        '
        Me.ToTabItem.AttachedControl = Me.ToTabControlPanel
        Me.ToTabItem.Name = "ToTabItem"
        Me.ToTabItem.Text = "To"
        '
        'CCTabControlPanel
        '
        Me.CCTabControlPanel.Controls.Add(Me.CCPublisherListEditor)
        Me.CCTabControlPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.CCTabControlPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CCTabControlPanel.Location = New System.Drawing.Point(0, 26)
        Me.CCTabControlPanel.Name = "CCTabControlPanel"
        Me.CCTabControlPanel.Padding = New System.Windows.Forms.Padding(1)
        Me.CCTabControlPanel.Size = New System.Drawing.Size(720, 75)
        '
        '
        '
        Me.CCTabControlPanel.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(176, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CCTabControlPanel.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.CCTabControlPanel.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.CCTabControlPanel.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(96, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.CCTabControlPanel.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.CCTabControlPanel.Style.GradientAngle = 90
        Me.CCTabControlPanel.TabIndex = 2
        Me.CCTabControlPanel.TabItem = Me.CCTabItem
        '
        'CCTabItem
        '
        Me.CCTabItem.AttachedControl = Me.CCTabControlPanel
        Me.CCTabItem.Name = "CCTabItem"
        Me.CCTabItem.Text = "CC"
        Me.CCTabItem.Visible = False
        '
        'BCCTabControlPanel
        '
        Me.BCCTabControlPanel.Controls.Add(Me.BCCPublisherListEditor)
        Me.BCCTabControlPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.BCCTabControlPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BCCTabControlPanel.Location = New System.Drawing.Point(0, 26)
        Me.BCCTabControlPanel.Name = "BCCTabControlPanel"
        Me.BCCTabControlPanel.Padding = New System.Windows.Forms.Padding(1)
        Me.BCCTabControlPanel.Size = New System.Drawing.Size(720, 75)
        '
        '
        '
        Me.BCCTabControlPanel.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(176, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.BCCTabControlPanel.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.BCCTabControlPanel.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.BCCTabControlPanel.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(96, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.BCCTabControlPanel.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.BCCTabControlPanel.Style.GradientAngle = 90
        Me.BCCTabControlPanel.TabIndex = 3
        Me.BCCTabControlPanel.TabItem = Me.BCCTabItem
        '
        'BCCTabItem
        '
        Me.BCCTabItem.AttachedControl = Me.BCCTabControlPanel
        Me.BCCTabItem.Name = "BCCTabItem"
        Me.BCCTabItem.Text = "BCC"
        Me.BCCTabItem.Visible = False
        '
        'AttachDnoInstanceLinkCheckBoxX
        '
        '
        '
        '
        Me.AttachDnoInstanceLinkCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AttachDnoInstanceLinkCheckBoxX.Location = New System.Drawing.Point(153, 242)
        Me.AttachDnoInstanceLinkCheckBoxX.Name = "AttachDnoInstanceLinkCheckBoxX"
        Me.AttachDnoInstanceLinkCheckBoxX.Size = New System.Drawing.Size(113, 23)
        Me.AttachDnoInstanceLinkCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.AttachDnoInstanceLinkCheckBoxX.TabIndex = 11
        Me.AttachDnoInstanceLinkCheckBoxX.Text = "to base object"
        Me.AttachDnoInstanceLinkCheckBoxX.Visible = False
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'SubjectTaggedTextEditor
        '
        Me.SubjectTaggedTextEditor.AutoSize = True
        Me.SubjectTaggedTextEditor.BrowseButtonVisible = False
        Me.EmailNotificationTableLayoutPanel.SetColumnSpan(Me.SubjectTaggedTextEditor, 2)
        Me.SubjectTaggedTextEditor.CursorPosition = New System.Drawing.Point(0, 0)
        Me.SubjectTaggedTextEditor.DnoLinkAllowed = False
        Me.SubjectTaggedTextEditor.DnoLinkTaskAllowed = False
        Me.SubjectTaggedTextEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SubjectTaggedTextEditor.Location = New System.Drawing.Point(153, 3)
        Me.SubjectTaggedTextEditor.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.SubjectTaggedTextEditor.Multiline = False
        Me.SubjectTaggedTextEditor.Name = "SubjectTaggedTextEditor"
        Me.SubjectTaggedTextEditor.RecordId = 0
        Me.SubjectTaggedTextEditor.Size = New System.Drawing.Size(553, 24)
        Me.SubjectTaggedTextEditor.TabIndex = 1
        Me.SubjectTaggedTextEditor.TaggedText = ""
        Me.SubjectTaggedTextEditor.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'ToPublisherListEditor
        '
        Me.ToPublisherListEditor.AddEditDialogHeader = Nothing
        Me.ToPublisherListEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToPublisherListEditor.Location = New System.Drawing.Point(1, 0)
        Me.ToPublisherListEditor.Name = "ToPublisherListEditor"
        Me.ToPublisherListEditor.PublisherColumnName = "@General_DocumentPublisherEditor"
        Me.ToPublisherListEditor.PublisherName = Nothing
        Me.ToPublisherListEditor.Size = New System.Drawing.Size(699, 74)
        Me.ToPublisherListEditor.TabIndex = 0
        '
        'CCPublisherListEditor
        '
        Me.CCPublisherListEditor.AddEditDialogHeader = Nothing
        Me.CCPublisherListEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CCPublisherListEditor.Location = New System.Drawing.Point(1, 1)
        Me.CCPublisherListEditor.Name = "CCPublisherListEditor"
        Me.CCPublisherListEditor.PublisherColumnName = "@General_DocumentPublisherEditor"
        Me.CCPublisherListEditor.PublisherName = Nothing
        Me.CCPublisherListEditor.Size = New System.Drawing.Size(718, 73)
        Me.CCPublisherListEditor.TabIndex = 1
        '
        'BCCPublisherListEditor
        '
        Me.BCCPublisherListEditor.AddEditDialogHeader = Nothing
        Me.BCCPublisherListEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BCCPublisherListEditor.Location = New System.Drawing.Point(1, 1)
        Me.BCCPublisherListEditor.Name = "BCCPublisherListEditor"
        Me.BCCPublisherListEditor.PublisherColumnName = "@General_DocumentPublisherEditor"
        Me.BCCPublisherListEditor.PublisherName = Nothing
        Me.BCCPublisherListEditor.Size = New System.Drawing.Size(718, 73)
        Me.BCCPublisherListEditor.TabIndex = 1
        '
        'BodyHtmlEditor
        '
        Me.BodyHtmlEditor.AutoSize = True
        Me.BodyHtmlEditor.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.EmailNotificationTableLayoutPanel.SetColumnSpan(Me.BodyHtmlEditor, 2)
        Me.BodyHtmlEditor.CursorPosition = New System.Drawing.Point(0, 0)
        Me.BodyHtmlEditor.DnoLinkAllowed = False
        Me.BodyHtmlEditor.DnoLinkTaskAllowed = False
        Me.BodyHtmlEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BodyHtmlEditor.HtmlText = ""
        Me.BodyHtmlEditor.Location = New System.Drawing.Point(153, 62)
        Me.BodyHtmlEditor.Name = "BodyHtmlEditor"
        Me.BodyHtmlEditor.RecordId = 0
        Me.BodyHtmlEditor.SimpleText = ""
        Me.BodyHtmlEditor.Size = New System.Drawing.Size(570, 174)
        Me.BodyHtmlEditor.TabIndex = 5
        Me.BodyHtmlEditor.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'GartaNiaEmailEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.EmailNotificationTableLayoutPanel)
        Me.Name = "GartaNiaEmailEditor"
        Me.Size = New System.Drawing.Size(726, 401)
        Me.EmailNotificationTableLayoutPanel.ResumeLayout(False)
        Me.EmailNotificationTableLayoutPanel.PerformLayout()
        CType(Me.RecipientsTabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RecipientsTabControl.ResumeLayout(False)
        Me.ToTabControlPanel.ResumeLayout(False)
        Me.CCTabControlPanel.ResumeLayout(False)
        Me.BCCTabControlPanel.ResumeLayout(False)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EmailNotificationTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents WhatToSendComboBoxEx As GartaNia.Client.UI.Controls.ComboBox
    Friend WithEvents AttachDnoLinkLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents AttachDnoLinkCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents IsBodyHtmlLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents IsBodyHtmlCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents SubjectLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents SubjectTaggedTextEditor As GartaNia.SharedControls.UserInterface.TaggedTextEditor
    Friend WithEvents BodyLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents WhatToSendLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents RecipientsTabControl As DevComponents.DotNetBar.TabControl
    Friend WithEvents ToTabControlPanel As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents ToPublisherListEditor As PublisherListEditor
    Friend WithEvents ToTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents CCTabControlPanel As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents CCPublisherListEditor As PublisherListEditor
    Friend WithEvents CCTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents BCCTabControlPanel As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents BCCPublisherListEditor As PublisherListEditor
    Friend WithEvents BCCTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents BodyHtmlEditor As GartaNia.SharedControls.UserInterface.TaggedHtmlEditor
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents AttachDnoInstanceLinkCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
End Class
