Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SendEmailBaseForm
    Inherits GartaNia.SharedControls.UITypeEditors.ActivityDesigner.AtomicActivityPropertiesBaseForm

    'Form overrides dispose to clean up the component list.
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
        Me.GartaNiaEmailEditor = New GartaNia.SharedControls.GartaNiaEmailEditor()
        Me.WorkflowEmailDocumentListEditor = New GartaNia.SharedControls.WorkflowEmailDocumentListEditor()
        Me.PDFCopyTabControl = New DevComponents.DotNetBar.TabControl()
        Me.TabControlPanel1 = New DevComponents.DotNetBar.TabControlPanel()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.EmailPropertiesTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel3 = New DevComponents.DotNetBar.TabControlPanel()
        Me.PanelEx2 = New DevComponents.DotNetBar.PanelEx()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.CopyPDFLabelX = New DevComponents.DotNetBar.LabelX()
        Me.CopyLocationLabelX = New DevComponents.DotNetBar.LabelX()
        Me.CopyTitlePatternLabelX = New DevComponents.DotNetBar.LabelX()
        Me.SavePDFCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CopyPDFTitleTextBoxX = New GartaNia.Client.Controls.TextBoxWithContextMenu()
        Me.CopyPDFDocumentTypeComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.PDFCopyDocumentTypeLabelX = New DevComponents.DotNetBar.LabelX()
        Me.PanelEx3 = New DevComponents.DotNetBar.PanelEx()
        Me.PDFLocationSelector = New GartaNia.SharedControls.WorkflowItemLocationSelector()
        Me.DocFolderPathTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.DocFolderPathLabelX = New DevComponents.DotNetBar.LabelX()
        Me.PDFCopyTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel2 = New DevComponents.DotNetBar.TabControlPanel()
        Me.DocumentsTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        CType(Me.PDFCopyTabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PDFCopyTabControl.SuspendLayout()
        Me.TabControlPanel1.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.TabControlPanel3.SuspendLayout()
        Me.PanelEx2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PanelEx3.SuspendLayout()
        Me.TabControlPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GartaNiaEmailEditor
        '
        Me.GartaNiaEmailEditor.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GartaNiaEmailEditor.BackColor = System.Drawing.Color.Transparent
        Me.GartaNiaEmailEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GartaNiaEmailEditor.Location = New System.Drawing.Point(0, 0)
        Me.GartaNiaEmailEditor.Name = "GartaNiaEmailEditor"
        Me.GartaNiaEmailEditor.Size = New System.Drawing.Size(724, 418)
        Me.GartaNiaEmailEditor.TabIndex = 1
        '
        'WorkflowEmailDocumentListEditor
        '
        Me.WorkflowEmailDocumentListEditor.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.WorkflowEmailDocumentListEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WorkflowEmailDocumentListEditor.Location = New System.Drawing.Point(1, 1)
        Me.WorkflowEmailDocumentListEditor.Name = "WorkflowEmailDocumentListEditor"
        Me.WorkflowEmailDocumentListEditor.Size = New System.Drawing.Size(724, 418)
        Me.WorkflowEmailDocumentListEditor.TabIndex = 1
        '
        'PDFCopyTabControl
        '
        Me.PDFCopyTabControl.BackColor = System.Drawing.Color.Transparent
        Me.PDFCopyTabControl.CanReorderTabs = True
        Me.PDFCopyTabControl.Controls.Add(Me.TabControlPanel1)
        Me.PDFCopyTabControl.Controls.Add(Me.TabControlPanel3)
        Me.PDFCopyTabControl.Controls.Add(Me.TabControlPanel2)
        Me.PDFCopyTabControl.Location = New System.Drawing.Point(9, 73)
        Me.PDFCopyTabControl.Name = "PDFCopyTabControl"
        Me.PDFCopyTabControl.SelectedTabFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PDFCopyTabControl.SelectedTabIndex = 0
        Me.PDFCopyTabControl.Size = New System.Drawing.Size(726, 449)
        Me.PDFCopyTabControl.Style = DevComponents.DotNetBar.eTabStripStyle.Office2007Document
        Me.PDFCopyTabControl.TabIndex = 1
        Me.PDFCopyTabControl.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox
        Me.PDFCopyTabControl.Tabs.Add(Me.EmailPropertiesTabItem)
        Me.PDFCopyTabControl.Tabs.Add(Me.DocumentsTabItem)
        Me.PDFCopyTabControl.Tabs.Add(Me.PDFCopyTabItem)
        Me.PDFCopyTabControl.Text = "!PDF Copy"
        '
        'TabControlPanel1
        '
        Me.TabControlPanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.TabControlPanel1.Controls.Add(Me.PanelEx1)
        Me.TabControlPanel1.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel1.Location = New System.Drawing.Point(0, 29)
        Me.TabControlPanel1.Name = "TabControlPanel1"
        Me.TabControlPanel1.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel1.Size = New System.Drawing.Size(726, 420)
        Me.TabControlPanel1.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.TabControlPanel1.Style.BackColor2.Color = System.Drawing.Color.White
        Me.TabControlPanel1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel1.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(172, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.TabControlPanel1.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel1.Style.GradientAngle = 90
        Me.TabControlPanel1.TabIndex = 1
        Me.TabControlPanel1.TabItem = Me.EmailPropertiesTabItem
        '
        'PanelEx1
        '
        Me.PanelEx1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx1.Controls.Add(Me.GartaNiaEmailEditor)
        Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(1, 1)
        Me.PanelEx1.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(724, 418)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 2
        Me.PanelEx1.Text = "PanelEx1"
        '
        'EmailPropertiesTabItem
        '
        Me.EmailPropertiesTabItem.AttachedControl = Me.TabControlPanel1
        Me.EmailPropertiesTabItem.Name = "EmailPropertiesTabItem"
        Me.EmailPropertiesTabItem.Text = "General"
        '
        'TabControlPanel3
        '
        Me.TabControlPanel3.Controls.Add(Me.PanelEx2)
        Me.TabControlPanel3.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel3.Location = New System.Drawing.Point(0, 29)
        Me.TabControlPanel3.Name = "TabControlPanel3"
        Me.TabControlPanel3.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel3.Size = New System.Drawing.Size(726, 420)
        Me.TabControlPanel3.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.TabControlPanel3.Style.BackColor2.Color = System.Drawing.Color.White
        Me.TabControlPanel3.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel3.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(172, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.TabControlPanel3.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel3.Style.GradientAngle = 90
        Me.TabControlPanel3.TabIndex = 3
        Me.TabControlPanel3.TabItem = Me.PDFCopyTabItem
        '
        'PanelEx2
        '
        Me.PanelEx2.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx2.Controls.Add(Me.TableLayoutPanel1)
        Me.PanelEx2.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx2.Location = New System.Drawing.Point(1, 1)
        Me.PanelEx2.Name = "PanelEx2"
        Me.PanelEx2.Size = New System.Drawing.Size(724, 418)
        Me.PanelEx2.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx2.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx2.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx2.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx2.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx2.Style.GradientAngle = 90
        Me.PanelEx2.TabIndex = 0
        Me.PanelEx2.Text = "PanelEx2"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.85194!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65.14806!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 278.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.CopyPDFLabelX, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CopyLocationLabelX, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.CopyTitlePatternLabelX, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.SavePDFCheckBoxX, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CopyPDFTitleTextBoxX, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.CopyPDFDocumentTypeComboBoxEx, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.PDFCopyDocumentTypeLabelX, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.PanelEx3, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.DocFolderPathTextBoxX, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.DocFolderPathLabelX, 0, 3)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 8
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 3.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 105.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(724, 418)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'CopyPDFLabelX
        '
        '
        '
        '
        Me.CopyPDFLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CopyPDFLabelX.Location = New System.Drawing.Point(3, 6)
        Me.CopyPDFLabelX.Name = "CopyPDFLabelX"
        Me.CopyPDFLabelX.Size = New System.Drawing.Size(117, 21)
        Me.CopyPDFLabelX.TabIndex = 0
        Me.CopyPDFLabelX.Text = "Save pdf document"
        '
        'CopyLocationLabelX
        '
        '
        '
        '
        Me.CopyLocationLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CopyLocationLabelX.Location = New System.Drawing.Point(3, 33)
        Me.CopyLocationLabelX.Name = "CopyLocationLabelX"
        Me.CopyLocationLabelX.Size = New System.Drawing.Size(117, 21)
        Me.CopyLocationLabelX.TabIndex = 1
        Me.CopyLocationLabelX.Text = "Document location"
        '
        'CopyTitlePatternLabelX
        '
        '
        '
        '
        Me.CopyTitlePatternLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CopyTitlePatternLabelX.Location = New System.Drawing.Point(3, 165)
        Me.CopyTitlePatternLabelX.Name = "CopyTitlePatternLabelX"
        Me.CopyTitlePatternLabelX.Size = New System.Drawing.Size(117, 21)
        Me.CopyTitlePatternLabelX.TabIndex = 2
        Me.CopyTitlePatternLabelX.Text = "Document title"
        '
        'SavePDFCheckBoxX
        '
        '
        '
        '
        Me.SavePDFCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SavePDFCheckBoxX.Location = New System.Drawing.Point(146, 6)
        Me.SavePDFCheckBoxX.Name = "SavePDFCheckBoxX"
        Me.SavePDFCheckBoxX.Size = New System.Drawing.Size(20, 21)
        Me.SavePDFCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SavePDFCheckBoxX.TabIndex = 3
        '
        'CopyPDFTitleTextBoxX
        '
        '
        '
        '
        Me.CopyPDFTitleTextBoxX.Border.Class = "TextBoxBorder"
        Me.CopyPDFTitleTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CopyPDFTitleTextBoxX.Enabled = False
        Me.CopyPDFTitleTextBoxX.ErrorProviderControl = Me.CopyPDFTitleTextBoxX
        Me.CopyPDFTitleTextBoxX.Expression = ""
        Me.CopyPDFTitleTextBoxX.ExpressionSample = ""
        Me.CopyPDFTitleTextBoxX.IsMirrorField = False
        Me.CopyPDFTitleTextBoxX.Location = New System.Drawing.Point(146, 165)
        Me.CopyPDFTitleTextBoxX.Name = "CopyPDFTitleTextBoxX"
        Me.CopyPDFTitleTextBoxX.ParentTabControlPanel = Nothing
        Me.CopyPDFTitleTextBoxX.PreventEnterBeep = True
        Me.CopyPDFTitleTextBoxX.Size = New System.Drawing.Size(261, 23)
        Me.CopyPDFTitleTextBoxX.TabIndex = 4
        Me.CopyPDFTitleTextBoxX.TagString = Nothing
        Me.CopyPDFTitleTextBoxX.TrimTextAtLostFocus = True
        Me.CopyPDFTitleTextBoxX.UserFriendlyName = Nothing
        '
        'CopyPDFDocumentTypeComboBoxEx
        '
        Me.CopyPDFDocumentTypeComboBoxEx.DisplayMember = "Name"
        Me.CopyPDFDocumentTypeComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.CopyPDFDocumentTypeComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CopyPDFDocumentTypeComboBoxEx.Enabled = False
        Me.CopyPDFDocumentTypeComboBoxEx.FormattingEnabled = True
        Me.CopyPDFDocumentTypeComboBoxEx.ItemHeight = 18
        Me.CopyPDFDocumentTypeComboBoxEx.Location = New System.Drawing.Point(146, 192)
        Me.CopyPDFDocumentTypeComboBoxEx.Name = "CopyPDFDocumentTypeComboBoxEx"
        Me.CopyPDFDocumentTypeComboBoxEx.Size = New System.Drawing.Size(261, 24)
        Me.CopyPDFDocumentTypeComboBoxEx.TabIndex = 5
        Me.CopyPDFDocumentTypeComboBoxEx.ValueMember = "documentTypeId"
        '
        'PDFCopyDocumentTypeLabelX
        '
        '
        '
        '
        Me.PDFCopyDocumentTypeLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PDFCopyDocumentTypeLabelX.Location = New System.Drawing.Point(3, 192)
        Me.PDFCopyDocumentTypeLabelX.Name = "PDFCopyDocumentTypeLabelX"
        Me.PDFCopyDocumentTypeLabelX.Size = New System.Drawing.Size(117, 21)
        Me.PDFCopyDocumentTypeLabelX.TabIndex = 6
        Me.PDFCopyDocumentTypeLabelX.Text = "!Document type"
        '
        'PanelEx3
        '
        Me.PanelEx3.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx3.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx3.Controls.Add(Me.PDFLocationSelector)
        Me.PanelEx3.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx3.Location = New System.Drawing.Point(146, 33)
        Me.PanelEx3.Name = "PanelEx3"
        Me.PanelEx3.Size = New System.Drawing.Size(261, 99)
        Me.PanelEx3.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx3.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx3.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx3.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx3.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx3.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx3.Style.GradientAngle = 90
        Me.PanelEx3.TabIndex = 10
        '
        'PDFLocationSelector
        '
        Me.PDFLocationSelector.BackColor = System.Drawing.Color.Transparent
        Me.PDFLocationSelector.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDFLocationSelector.Location = New System.Drawing.Point(0, 0)
        Me.PDFLocationSelector.Name = "PDFLocationSelector"
        Me.PDFLocationSelector.Size = New System.Drawing.Size(261, 99)
        Me.PDFLocationSelector.TabIndex = 9
        '
        'DocFolderPathTextBoxX
        '
        '
        '
        '
        Me.DocFolderPathTextBoxX.Border.Class = "TextBoxBorder"
        Me.DocFolderPathTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocFolderPathTextBoxX.Location = New System.Drawing.Point(146, 138)
        Me.DocFolderPathTextBoxX.Name = "DocFolderPathTextBoxX"
        Me.DocFolderPathTextBoxX.PreventEnterBeep = True
        Me.DocFolderPathTextBoxX.Size = New System.Drawing.Size(261, 23)
        Me.DocFolderPathTextBoxX.TabIndex = 12
        '
        'DocFolderPathLabelX
        '
        '
        '
        '
        Me.DocFolderPathLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocFolderPathLabelX.Location = New System.Drawing.Point(3, 138)
        Me.DocFolderPathLabelX.Name = "DocFolderPathLabelX"
        Me.DocFolderPathLabelX.Size = New System.Drawing.Size(137, 21)
        Me.DocFolderPathLabelX.TabIndex = 11
        Me.DocFolderPathLabelX.Text = "!DocFolderPAth"
        '
        'PDFCopyTabItem
        '
        Me.PDFCopyTabItem.AttachedControl = Me.TabControlPanel3
        Me.PDFCopyTabItem.Name = "PDFCopyTabItem"
        Me.PDFCopyTabItem.Text = "!PDF Copy"
        '
        'TabControlPanel2
        '
        Me.TabControlPanel2.Controls.Add(Me.WorkflowEmailDocumentListEditor)
        Me.TabControlPanel2.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel2.Location = New System.Drawing.Point(0, 29)
        Me.TabControlPanel2.Name = "TabControlPanel2"
        Me.TabControlPanel2.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel2.Size = New System.Drawing.Size(726, 420)
        Me.TabControlPanel2.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.TabControlPanel2.Style.BackColor2.Color = System.Drawing.Color.White
        Me.TabControlPanel2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel2.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(172, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.TabControlPanel2.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel2.Style.GradientAngle = 90
        Me.TabControlPanel2.TabIndex = 2
        Me.TabControlPanel2.TabItem = Me.DocumentsTabItem
        '
        'DocumentsTabItem
        '
        Me.DocumentsTabItem.AttachedControl = Me.TabControlPanel2
        Me.DocumentsTabItem.Name = "DocumentsTabItem"
        Me.DocumentsTabItem.Text = "Documents"
        '
        'SendEmailBaseForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(744, 701)
        Me.Controls.Add(Me.PDFCopyTabControl)
        Me.Name = "SendEmailBaseForm"
        Me.Text = "EmailNotificationOptions"
        Me.Controls.SetChildIndex(Me.PDFCopyTabControl, 0)
        CType(Me.PDFCopyTabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PDFCopyTabControl.ResumeLayout(False)
        Me.TabControlPanel1.ResumeLayout(False)
        Me.PanelEx1.ResumeLayout(False)
        Me.TabControlPanel3.ResumeLayout(False)
        Me.PanelEx2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.PanelEx3.ResumeLayout(False)
        Me.TabControlPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GartaNiaEmailEditor As GartaNiaEmailEditor
    Friend WithEvents PDFCopyTabControl As DevComponents.DotNetBar.TabControl
    Friend WithEvents TabControlPanel1 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents EmailPropertiesTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabControlPanel2 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents DocumentsTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents WorkflowEmailDocumentListEditor As WorkflowEmailDocumentListEditor
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents TabControlPanel3 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents PDFCopyTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents PanelEx2 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CopyPDFLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents CopyLocationLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents CopyTitlePatternLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents SavePDFCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CopyPDFTitleTextBoxX As GartaNia.Client.Controls.TextBoxWithContextMenu
    Friend WithEvents CopyPDFDocumentTypeComboBoxEx As GartaNia.Client.UI.Controls.ComboBox
    Friend WithEvents PDFCopyDocumentTypeLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents PDFLocationSelector As WorkflowItemLocationSelector
    Friend WithEvents PanelEx3 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents DocFolderPathLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents DocFolderPathTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX
End Class
End Namespace
