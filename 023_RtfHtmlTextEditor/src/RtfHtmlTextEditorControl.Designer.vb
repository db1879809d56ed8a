Imports DevComponents

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RtfHtmlTextEditorControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RtfHtmlTextEditorControl))
        Me.barStatus = New DevComponents.DotNetBar.Bar()
        Me.labelStatus = New DevComponents.DotNetBar.LabelItem()
        Me.ZoomSlider = New DevComponents.DotNetBar.SliderItem()
        Me.dotNetBarManager1 = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.barBottomDockSite = New DevComponents.DotNetBar.DockSite()
        Me.barLeftDockSite = New DevComponents.DotNetBar.DockSite()
        Me.barRightDockSite = New DevComponents.DotNetBar.DockSite()
        Me.DockSite4 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite1 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite2 = New DevComponents.DotNetBar.DockSite()
        Me.DockSiteTop = New DevComponents.DotNetBar.DockSite()
        Me.BarFile = New DevComponents.DotNetBar.Bar()
        Me.buttonSave = New DevComponents.DotNetBar.ButtonItem()
        Me.BarFont = New DevComponents.DotNetBar.Bar()
        Me.comboFont = New DevComponents.DotNetBar.ComboBoxItem()
        Me.FontSizeLabelItem = New DevComponents.DotNetBar.LabelItem()
        Me.comboFontSize = New DevComponents.DotNetBar.ComboBoxItem()
        Me.ComboItem1 = New DevComponents.Editors.ComboItem()
        Me.ComboItem2 = New DevComponents.Editors.ComboItem()
        Me.ComboItem3 = New DevComponents.Editors.ComboItem()
        Me.ComboItem4 = New DevComponents.Editors.ComboItem()
        Me.ComboItem5 = New DevComponents.Editors.ComboItem()
        Me.ComboItem6 = New DevComponents.Editors.ComboItem()
        Me.ComboItem7 = New DevComponents.Editors.ComboItem()
        Me.ComboItem8 = New DevComponents.Editors.ComboItem()
        Me.ComboItem9 = New DevComponents.Editors.ComboItem()
        Me.ComboItem10 = New DevComponents.Editors.ComboItem()
        Me.ComboItem11 = New DevComponents.Editors.ComboItem()
        Me.ComboItem12 = New DevComponents.Editors.ComboItem()
        Me.ComboItem13 = New DevComponents.Editors.ComboItem()
        Me.ComboItem14 = New DevComponents.Editors.ComboItem()
        Me.ComboItem15 = New DevComponents.Editors.ComboItem()
        Me.ComboItem16 = New DevComponents.Editors.ComboItem()
        Me.BarFormat = New DevComponents.DotNetBar.Bar()
        Me.buttonFontBold = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonFontItalic = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonFontUnderline = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonFontStrike = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonAlignLeft = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonAlignCenter = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonAlignRight = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonFillColor = New DevComponents.DotNetBar.ColorPickerDropDown()
        Me.buttonTextColor = New DevComponents.DotNetBar.ColorPickerDropDown()
        Me.TagButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.GeneralButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.btnLogo = New DevComponents.DotNetBar.ButtonItem()
        Me.btnEnvelope_ReplyEmail = New DevComponents.DotNetBar.ButtonItem()
        Me.btnEnvelope_ReplyFullName = New DevComponents.DotNetBar.ButtonItem()
        Me.btnEnvelope_ReplyCompany = New DevComponents.DotNetBar.ButtonItem()
        Me.btnEnvelope_ReplyPicture = New DevComponents.DotNetBar.ButtonItem()
        Me.btnEnvelope_SignerPhone = New DevComponents.DotNetBar.ButtonItem()
        Me.btnEnvelope_Note = New DevComponents.DotNetBar.ButtonItem()
        Me.btnEnvelope_DocumentNames = New DevComponents.DotNetBar.ButtonItem()
        Me.btnEnvelope_DocumentNames_List = New DevComponents.DotNetBar.ButtonItem()
        Me.btnEnvelope_Signers_List = New DevComponents.DotNetBar.ButtonItem()
        Me.btnEnvelope_DocumentNames_Details_List = New DevComponents.DotNetBar.ButtonItem()
        Me.SignerButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSigner_Email = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSigner_Name = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSigner_MobilePhone = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSigner_Language = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSigner_SignerType = New DevComponents.DotNetBar.ButtonItem()
        Me.LinkButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSigner_ManualUrl = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSigner_HelpUrl = New DevComponents.DotNetBar.ButtonItem()
        Me.btnButtons_Sign = New DevComponents.DotNetBar.ButtonItem()
        Me.btnButtons_Reject = New DevComponents.DotNetBar.ButtonItem()
        Me.btnButtons_Delegate = New DevComponents.DotNetBar.ButtonItem()
        Me.btnButtons_Sign_Reject = New DevComponents.DotNetBar.ButtonItem()
        Me.btnButtons_Sign_Reject_Delegate = New DevComponents.DotNetBar.ButtonItem()
        Me.BarEdit = New DevComponents.DotNetBar.Bar()
        Me.buttonUndo = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonCut = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonCopy = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonPaste = New DevComponents.DotNetBar.ButtonItem()
        Me.barTopDockSite = New DevComponents.DotNetBar.DockSite()
        Me.TaskPane1 = New DevComponents.DotNetBar.DockContainerItem()
        Me.TaskPane2 = New DevComponents.DotNetBar.DockContainerItem()
        Me.rtfText = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuBar1 = New DevComponents.DotNetBar.ContextMenuBar()
        Me.bEditPopup = New DevComponents.DotNetBar.ButtonItem()
        Me.bCut = New DevComponents.DotNetBar.ButtonItem()
        Me.bCopy = New DevComponents.DotNetBar.ButtonItem()
        Me.bPaste = New DevComponents.DotNetBar.ButtonItem()
        Me.MenuTagButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.MenuGeneralButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuLogo = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuEnvelope_ReplyEmail = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuEnvelope_ReplyFullName = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuEnvelope_ReplyCompany = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuEnvelope_ReplyPicture = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuEnvelope_ReplyPhone = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuEnvelope_Note = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuEnvelope_DocumentNames_Details_List = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuEnvelope_DocumentNames = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuEnvelope_DocumentNames_List = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuEnvelope_Signers_List = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuEnvelope_SigningExpireDate = New DevComponents.DotNetBar.ButtonItem()
        Me.MenuSignerButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuSigner_Email = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuSigner_Name = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuSigner_MobilePhone = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuSigner_Language = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuSigner_SignerType = New DevComponents.DotNetBar.ButtonItem()
        Me.MenuLinkButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuSigner_ManualUrl = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuSigner_HelpUrl = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuButtons_Sign = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuButtons_Reject = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuButtons_Delegate = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuButtons_Sign_Reject = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuButtons_Sign_Reject_Delegate = New DevComponents.DotNetBar.ButtonItem()
        Me.bSelectAll = New DevComponents.DotNetBar.ButtonItem()
        Me.btnEnvelope_SigningExpireDate = New DevComponents.DotNetBar.ButtonItem()
        CType(Me.barStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DockSiteTop.SuspendLayout()
        CType(Me.BarFile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarFont, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarFormat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ContextMenuBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'barStatus
        '
        Me.barStatus.AccessibleDescription = "DotNetBar Bar (barStatus)"
        Me.barStatus.AccessibleName = "DotNetBar Bar"
        Me.barStatus.AntiAlias = True
        Me.barStatus.BarType = DevComponents.DotNetBar.eBarType.StatusBar
        Me.barStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barStatus.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.barStatus.IsMaximized = False
        Me.barStatus.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.labelStatus, Me.ZoomSlider})
        Me.barStatus.ItemSpacing = 2
        Me.barStatus.Location = New System.Drawing.Point(0, 329)
        Me.barStatus.Name = "barStatus"
        Me.barStatus.PaddingLeft = 5
        Me.barStatus.PaddingRight = 10
        Me.barStatus.Size = New System.Drawing.Size(790, 22)
        Me.barStatus.Stretch = True
        Me.barStatus.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.barStatus.TabIndex = 10
        Me.barStatus.TabStop = False
        '
        'labelStatus
        '
        Me.labelStatus.Name = "labelStatus"
        Me.labelStatus.PaddingLeft = 2
        Me.labelStatus.PaddingRight = 2
        Me.labelStatus.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.labelStatus.Stretch = True
        '
        'ZoomSlider
        '
        Me.ZoomSlider.Maximum = 200
        Me.ZoomSlider.Name = "ZoomSlider"
        Me.ZoomSlider.Step = 5
        Me.ZoomSlider.Text = "100%"
        Me.ZoomSlider.Value = 100
        '
        'dotNetBarManager1
        '
        Me.dotNetBarManager1.BottomDockSite = Me.barBottomDockSite
        Me.dotNetBarManager1.LeftDockSite = Me.barLeftDockSite
        Me.dotNetBarManager1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.dotNetBarManager1.MdiSystemItemVisible = False
        Me.dotNetBarManager1.ParentForm = Nothing
        Me.dotNetBarManager1.RightDockSite = Me.barRightDockSite
        Me.dotNetBarManager1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.dotNetBarManager1.ToolbarBottomDockSite = Me.DockSite4
        Me.dotNetBarManager1.ToolbarLeftDockSite = Me.DockSite1
        Me.dotNetBarManager1.ToolbarRightDockSite = Me.DockSite2
        Me.dotNetBarManager1.ToolbarTopDockSite = Me.DockSiteTop
        Me.dotNetBarManager1.TopDockSite = Me.barTopDockSite
        '
        'barBottomDockSite
        '
        Me.barBottomDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barBottomDockSite.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barBottomDockSite.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer()
        Me.barBottomDockSite.Location = New System.Drawing.Point(0, 351)
        Me.barBottomDockSite.Name = "barBottomDockSite"
        Me.barBottomDockSite.Size = New System.Drawing.Size(790, 0)
        Me.barBottomDockSite.TabIndex = 19
        Me.barBottomDockSite.TabStop = False
        '
        'barLeftDockSite
        '
        Me.barLeftDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barLeftDockSite.Dock = System.Windows.Forms.DockStyle.Left
        Me.barLeftDockSite.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer()
        Me.barLeftDockSite.Location = New System.Drawing.Point(0, 27)
        Me.barLeftDockSite.Name = "barLeftDockSite"
        Me.barLeftDockSite.Size = New System.Drawing.Size(0, 324)
        Me.barLeftDockSite.TabIndex = 14
        Me.barLeftDockSite.TabStop = False
        '
        'barRightDockSite
        '
        Me.barRightDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barRightDockSite.Dock = System.Windows.Forms.DockStyle.Right
        Me.barRightDockSite.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer()
        Me.barRightDockSite.Location = New System.Drawing.Point(790, 27)
        Me.barRightDockSite.Name = "barRightDockSite"
        Me.barRightDockSite.Size = New System.Drawing.Size(0, 324)
        Me.barRightDockSite.TabIndex = 16
        Me.barRightDockSite.TabStop = False
        '
        'DockSite4
        '
        Me.DockSite4.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockSite4.Location = New System.Drawing.Point(0, 351)
        Me.DockSite4.Name = "DockSite4"
        Me.DockSite4.Size = New System.Drawing.Size(790, 0)
        Me.DockSite4.TabIndex = 23
        Me.DockSite4.TabStop = False
        '
        'DockSite1
        '
        Me.DockSite1.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite1.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockSite1.Location = New System.Drawing.Point(0, 27)
        Me.DockSite1.Name = "DockSite1"
        Me.DockSite1.Size = New System.Drawing.Size(0, 324)
        Me.DockSite1.TabIndex = 20
        Me.DockSite1.TabStop = False
        '
        'DockSite2
        '
        Me.DockSite2.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite2.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockSite2.Location = New System.Drawing.Point(790, 27)
        Me.DockSite2.Name = "DockSite2"
        Me.DockSite2.Size = New System.Drawing.Size(0, 324)
        Me.DockSite2.TabIndex = 21
        Me.DockSite2.TabStop = False
        '
        'DockSiteTop
        '
        Me.DockSiteTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSiteTop.BackColor2 = System.Drawing.SystemColors.Control
        Me.DockSiteTop.BackColorGradientAngle = 0
        Me.DockSiteTop.Controls.Add(Me.BarFile)
        Me.DockSiteTop.Controls.Add(Me.BarFont)
        Me.DockSiteTop.Controls.Add(Me.BarFormat)
        Me.DockSiteTop.Controls.Add(Me.BarEdit)
        Me.DockSiteTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockSiteTop.Location = New System.Drawing.Point(0, 0)
        Me.DockSiteTop.Name = "DockSiteTop"
        Me.DockSiteTop.Size = New System.Drawing.Size(790, 27)
        Me.DockSiteTop.TabIndex = 22
        Me.DockSiteTop.TabStop = False
        '
        'BarFile
        '
        Me.BarFile.AccessibleDescription = "DotNetBar Bar (BarFile)"
        Me.BarFile.AccessibleName = "DotNetBar Bar"
        Me.BarFile.DockSide = DevComponents.DotNetBar.eDockSide.Top
        Me.BarFile.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BarFile.IsMaximized = False
        Me.BarFile.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonSave})
        Me.BarFile.Location = New System.Drawing.Point(0, 0)
        Me.BarFile.Name = "BarFile"
        Me.BarFile.Size = New System.Drawing.Size(27, 25)
        Me.BarFile.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.BarFile.TabIndex = 31
        Me.BarFile.TabStop = False
        '
        'buttonSave
        '
        Me.buttonSave.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonSave.Category = "File"
        Me.buttonSave.GlobalName = "bSave"
        Me.buttonSave.Image = My.Resources.Resources.Save_16x16
        Me.buttonSave.Name = "buttonSave"
        Me.buttonSave.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlS)
        '
        'BarFont
        '
        Me.BarFont.AccessibleDescription = "DotNetBar Bar (BarFont)"
        Me.BarFont.AccessibleName = "DotNetBar Bar"
        Me.BarFont.DockOffset = 27
        Me.BarFont.DockSide = DevComponents.DotNetBar.eDockSide.Top
        Me.BarFont.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BarFont.IsMaximized = False
        Me.BarFont.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.comboFont, Me.FontSizeLabelItem, Me.comboFontSize})
        Me.BarFont.Location = New System.Drawing.Point(29, 0)
        Me.BarFont.Name = "BarFont"
        Me.BarFont.Size = New System.Drawing.Size(229, 27)
        Me.BarFont.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.BarFont.TabIndex = 31
        Me.BarFont.TabStop = False
        '
        'comboFont
        '
        Me.comboFont.ComboWidth = 120
        Me.comboFont.DropDownHeight = 106
        Me.comboFont.DropDownWidth = 242
        Me.comboFont.FontCombo = True
        Me.comboFont.ItemHeight = 16
        Me.comboFont.Name = "comboFont"
        '
        'FontSizeLabelItem
        '
        Me.FontSizeLabelItem.Name = "FontSizeLabelItem"
        Me.FontSizeLabelItem.PaddingLeft = 5
        Me.FontSizeLabelItem.PaddingRight = 5
        Me.FontSizeLabelItem.Text = "!Font size:"
        Me.FontSizeLabelItem.Visible = False
        '
        'comboFontSize
        '
        Me.comboFontSize.ComboWidth = 36
        Me.comboFontSize.DropDownHeight = 106
        Me.comboFontSize.DropDownWidth = 36
        Me.comboFontSize.ItemHeight = 16
        Me.comboFontSize.Items.AddRange(New Object() {Me.ComboItem1, Me.ComboItem2, Me.ComboItem3, Me.ComboItem4, Me.ComboItem5, Me.ComboItem6, Me.ComboItem7, Me.ComboItem8, Me.ComboItem9, Me.ComboItem10, Me.ComboItem11, Me.ComboItem12, Me.ComboItem13, Me.ComboItem14, Me.ComboItem15, Me.ComboItem16})
        Me.comboFontSize.Name = "comboFontSize"
        '
        'ComboItem1
        '
        Me.ComboItem1.Text = "8"
        '
        'ComboItem2
        '
        Me.ComboItem2.Text = "9"
        '
        'ComboItem3
        '
        Me.ComboItem3.Text = "10"
        '
        'ComboItem4
        '
        Me.ComboItem4.Text = "11"
        '
        'ComboItem5
        '
        Me.ComboItem5.Text = "12"
        '
        'ComboItem6
        '
        Me.ComboItem6.Text = "14"
        '
        'ComboItem7
        '
        Me.ComboItem7.Text = "16"
        '
        'ComboItem8
        '
        Me.ComboItem8.Text = "18"
        '
        'ComboItem9
        '
        Me.ComboItem9.Text = "20"
        '
        'ComboItem10
        '
        Me.ComboItem10.Text = "22"
        '
        'ComboItem11
        '
        Me.ComboItem11.Text = "24"
        '
        'ComboItem12
        '
        Me.ComboItem12.Text = "26"
        '
        'ComboItem13
        '
        Me.ComboItem13.Text = "28"
        '
        'ComboItem14
        '
        Me.ComboItem14.Text = "36"
        '
        'ComboItem15
        '
        Me.ComboItem15.Text = "48"
        '
        'ComboItem16
        '
        Me.ComboItem16.Text = "72"
        '
        'BarFormat
        '
        Me.BarFormat.AccessibleDescription = "DotNetBar Bar (BarFormat)"
        Me.BarFormat.AccessibleName = "DotNetBar Bar"
        Me.BarFormat.DockOffset = 174
        Me.BarFormat.DockSide = DevComponents.DotNetBar.eDockSide.Top
        Me.BarFormat.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BarFormat.IsMaximized = False
        Me.BarFormat.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonFontBold, Me.buttonFontItalic, Me.buttonFontUnderline, Me.buttonFontStrike, Me.buttonAlignLeft, Me.buttonAlignCenter, Me.buttonAlignRight, Me.buttonFillColor, Me.buttonTextColor, Me.TagButtonItem})
        Me.BarFormat.Location = New System.Drawing.Point(260, 0)
        Me.BarFormat.Name = "BarFormat"
        Me.BarFormat.Size = New System.Drawing.Size(296, 25)
        Me.BarFormat.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.BarFormat.TabIndex = 32
        Me.BarFormat.TabStop = False
        Me.BarFormat.Text = "Bar2"
        '
        'buttonFontBold
        '
        Me.buttonFontBold.AutoCheckOnClick = True
        Me.buttonFontBold.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonFontBold.Category = "Format"
        Me.buttonFontBold.Enabled = False
        Me.buttonFontBold.GlobalName = "bBold"
        Me.buttonFontBold.Image = My.Resources.Resources.Font_Bold_16x16
        Me.buttonFontBold.Name = "buttonFontBold"
        Me.buttonFontBold.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.SystemDefault
        Me.buttonFontBold.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlB)
        Me.buttonFontBold.Tooltip = "Bold"
        '
        'buttonFontItalic
        '
        Me.buttonFontItalic.AutoCheckOnClick = True
        Me.buttonFontItalic.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonFontItalic.Category = "Format"
        Me.buttonFontItalic.Enabled = False
        Me.buttonFontItalic.GlobalName = "bItalic"
        Me.buttonFontItalic.Image = My.Resources.Resources.Font_Italic_16x16
        Me.buttonFontItalic.Name = "buttonFontItalic"
        Me.buttonFontItalic.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.SystemDefault
        Me.buttonFontItalic.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlI)
        Me.buttonFontItalic.Tooltip = "Italic"
        '
        'buttonFontUnderline
        '
        Me.buttonFontUnderline.AutoCheckOnClick = True
        Me.buttonFontUnderline.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonFontUnderline.Category = "Format"
        Me.buttonFontUnderline.Enabled = False
        Me.buttonFontUnderline.GlobalName = "bUnderline"
        Me.buttonFontUnderline.Image = My.Resources.Resources.Font_Underline_16x16
        Me.buttonFontUnderline.Name = "buttonFontUnderline"
        Me.buttonFontUnderline.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.SystemDefault
        Me.buttonFontUnderline.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlU)
        Me.buttonFontUnderline.Tooltip = "Underline"
        '
        'buttonFontStrike
        '
        Me.buttonFontStrike.AutoCheckOnClick = True
        Me.buttonFontStrike.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonFontStrike.Category = "Format"
        Me.buttonFontStrike.Enabled = False
        Me.buttonFontStrike.GlobalName = "bStrikethrough"
        Me.buttonFontStrike.Image = My.Resources.Resources.Font_Strike_16x16
        Me.buttonFontStrike.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.buttonFontStrike.Name = "buttonFontStrike"
        Me.buttonFontStrike.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.SystemDefault
        Me.buttonFontStrike.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlT)
        '
        'buttonAlignLeft
        '
        Me.buttonAlignLeft.AutoCheckOnClick = True
        Me.buttonAlignLeft.BeginGroup = True
        Me.buttonAlignLeft.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonAlignLeft.Category = "Format"
        Me.buttonAlignLeft.Enabled = False
        Me.buttonAlignLeft.GlobalName = "bAlignLeft"
        Me.buttonAlignLeft.Image = My.Resources.Resources.FontAligne_Left_16x16
        Me.buttonAlignLeft.Name = "buttonAlignLeft"
        Me.buttonAlignLeft.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.SystemDefault
        Me.buttonAlignLeft.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlL)
        Me.buttonAlignLeft.Tooltip = "Align Left"
        '
        'buttonAlignCenter
        '
        Me.buttonAlignCenter.AutoCheckOnClick = True
        Me.buttonAlignCenter.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonAlignCenter.Category = "Format"
        Me.buttonAlignCenter.Enabled = False
        Me.buttonAlignCenter.GlobalName = "bAlignCenter"
        Me.buttonAlignCenter.Image = My.Resources.Resources.FontAligne_Center_16x16
        Me.buttonAlignCenter.Name = "buttonAlignCenter"
        Me.buttonAlignCenter.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.SystemDefault
        Me.buttonAlignCenter.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlE)
        Me.buttonAlignCenter.Tooltip = "Align Center"
        '
        'buttonAlignRight
        '
        Me.buttonAlignRight.AutoCheckOnClick = True
        Me.buttonAlignRight.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonAlignRight.Category = "Format"
        Me.buttonAlignRight.Enabled = False
        Me.buttonAlignRight.GlobalName = "bAlignRight"
        Me.buttonAlignRight.Image = My.Resources.Resources.FontAligne_Right_16x16
        Me.buttonAlignRight.Name = "buttonAlignRight"
        Me.buttonAlignRight.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.SystemDefault
        Me.buttonAlignRight.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlR)
        Me.buttonAlignRight.Tooltip = "Align Right"
        '
        'buttonFillColor
        '
        Me.buttonFillColor.BeginGroup = True
        Me.buttonFillColor.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonFillColor.Image = CType(resources.GetObject("buttonFillColor.Image"), System.Drawing.Image)
        Me.buttonFillColor.ImageListSizeSelection = DevComponents.DotNetBar.eButtonImageListSelection.Auto
        Me.buttonFillColor.Name = "buttonFillColor"
        Me.buttonFillColor.SelectedColorImageRectangle = New System.Drawing.Rectangle(0, 13, 16, 3)
        '
        'buttonTextColor
        '
        Me.buttonTextColor.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonTextColor.Image = CType(resources.GetObject("buttonTextColor.Image"), System.Drawing.Image)
        Me.buttonTextColor.Name = "buttonTextColor"
        Me.buttonTextColor.SelectedColorImageRectangle = New System.Drawing.Rectangle(0, 13, 16, 3)
        '
        'TagButtonItem
        '
        Me.TagButtonItem.Image = CType(resources.GetObject("TagButtonItem.Image"), System.Drawing.Image)
        Me.TagButtonItem.Name = "TagButtonItem"
        Me.TagButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.GeneralButtonItem, Me.SignerButtonItem, Me.LinkButtonItem})
        '
        'GeneralButtonItem
        '
        Me.GeneralButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.GeneralButtonItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GeneralButtonItem.Name = "GeneralButtonItem"
        Me.GeneralButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnLogo, Me.btnEnvelope_ReplyEmail, Me.btnEnvelope_ReplyFullName, Me.btnEnvelope_ReplyCompany, Me.btnEnvelope_ReplyPicture, Me.btnEnvelope_SignerPhone, Me.btnEnvelope_Note, Me.btnEnvelope_DocumentNames, Me.btnEnvelope_DocumentNames_List, Me.btnEnvelope_Signers_List, Me.btnEnvelope_DocumentNames_Details_List, Me.btnEnvelope_SigningExpireDate})
        Me.GeneralButtonItem.Text = "!General"
        '
        'btnLogo
        '
        Me.btnLogo.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.btnLogo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnLogo.Name = "btnLogo"
        Me.btnLogo.Text = "[Logo]"
        '
        'btnEnvelope_ReplyEmail
        '
        Me.btnEnvelope_ReplyEmail.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.btnEnvelope_ReplyEmail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnEnvelope_ReplyEmail.Name = "btnEnvelope_ReplyEmail"
        Me.btnEnvelope_ReplyEmail.Text = "[Envelope_ReplyEmail]"
        '
        'btnEnvelope_ReplyFullName
        '
        Me.btnEnvelope_ReplyFullName.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.btnEnvelope_ReplyFullName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnEnvelope_ReplyFullName.Name = "btnEnvelope_ReplyFullName"
        Me.btnEnvelope_ReplyFullName.Text = "[Envelope_ReplyFullName]"
        '
        'btnEnvelope_ReplyCompany
        '
        Me.btnEnvelope_ReplyCompany.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.btnEnvelope_ReplyCompany.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnEnvelope_ReplyCompany.Name = "btnEnvelope_ReplyCompany"
        Me.btnEnvelope_ReplyCompany.Text = "[Envelope_ReplyCompany]"
        '
        'btnEnvelope_ReplyPicture
        '
        Me.btnEnvelope_ReplyPicture.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.btnEnvelope_ReplyPicture.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnEnvelope_ReplyPicture.Name = "btnEnvelope_ReplyPicture"
        Me.btnEnvelope_ReplyPicture.Text = "[Envelope_ReplyPicture]"
        '
        'btnEnvelope_SignerPhone
        '
        Me.btnEnvelope_SignerPhone.Name = "btnEnvelope_SignerPhone"
        Me.btnEnvelope_SignerPhone.Text = "[Envelope_ReplyPhone]"
        '
        'btnEnvelope_Note
        '
        Me.btnEnvelope_Note.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.btnEnvelope_Note.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnEnvelope_Note.Name = "btnEnvelope_Note"
        Me.btnEnvelope_Note.Text = "[Envelope_Note]"
        '
        'btnEnvelope_DocumentNames
        '
        Me.btnEnvelope_DocumentNames.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.btnEnvelope_DocumentNames.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnEnvelope_DocumentNames.Name = "btnEnvelope_DocumentNames"
        Me.btnEnvelope_DocumentNames.Text = "[Envelope_DocumentNames]"
        '
        'btnEnvelope_DocumentNames_List
        '
        Me.btnEnvelope_DocumentNames_List.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.btnEnvelope_DocumentNames_List.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnEnvelope_DocumentNames_List.Name = "btnEnvelope_DocumentNames_List"
        Me.btnEnvelope_DocumentNames_List.Text = "[Envelope_DocumentNames_List]"
        '
        'btnEnvelope_Signers_List
        '
        Me.btnEnvelope_Signers_List.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.btnEnvelope_Signers_List.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnEnvelope_Signers_List.Name = "btnEnvelope_Signers_List"
        Me.btnEnvelope_Signers_List.Text = "[Envelope_Signers_List]"
        '
        'btnEnvelope_DocumentNames_Details_List
        '
        Me.btnEnvelope_DocumentNames_Details_List.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.btnEnvelope_DocumentNames_Details_List.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnEnvelope_DocumentNames_Details_List.Name = "btnEnvelope_DocumentNames_Details_List"
        Me.btnEnvelope_DocumentNames_Details_List.Text = "[Envelope_DocumentNames_Details_List]"
        '
        'SignerButtonItem
        '
        Me.SignerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.SignerButtonItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SignerButtonItem.Name = "SignerButtonItem"
        Me.SignerButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnSigner_Email, Me.btnSigner_Name, Me.btnSigner_MobilePhone, Me.btnSigner_Language, Me.btnSigner_SignerType})
        Me.SignerButtonItem.Text = "!Signer"
        '
        'btnSigner_Email
        '
        Me.btnSigner_Email.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSigner_Email.Name = "btnSigner_Email"
        Me.btnSigner_Email.Text = "[Signer_Email]"
        '
        'btnSigner_Name
        '
        Me.btnSigner_Name.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSigner_Name.Name = "btnSigner_Name"
        Me.btnSigner_Name.Text = "[Signer_Name]"
        '
        'btnSigner_MobilePhone
        '
        Me.btnSigner_MobilePhone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSigner_MobilePhone.Name = "btnSigner_MobilePhone"
        Me.btnSigner_MobilePhone.Text = "[Signer_MobilePhone]"
        '
        'btnSigner_Language
        '
        Me.btnSigner_Language.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSigner_Language.Name = "btnSigner_Language"
        Me.btnSigner_Language.Text = "[Signer_Language]"
        '
        'btnSigner_SignerType
        '
        Me.btnSigner_SignerType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSigner_SignerType.Name = "btnSigner_SignerType"
        Me.btnSigner_SignerType.Text = "[Signer_SignerType]"
        '
        'LinkButtonItem
        '
        Me.LinkButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.LinkButtonItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LinkButtonItem.Name = "LinkButtonItem"
        Me.LinkButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnSigner_ManualUrl, Me.btnSigner_HelpUrl, Me.btnButtons_Sign, Me.btnButtons_Reject, Me.btnButtons_Delegate, Me.btnButtons_Sign_Reject, Me.btnButtons_Sign_Reject_Delegate})
        Me.LinkButtonItem.Text = "!Link"
        '
        'btnSigner_ManualUrl
        '
        Me.btnSigner_ManualUrl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSigner_ManualUrl.Name = "btnSigner_ManualUrl"
        Me.btnSigner_ManualUrl.Text = "[Signer_ManualUrl]"
        '
        'btnSigner_HelpUrl
        '
        Me.btnSigner_HelpUrl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSigner_HelpUrl.Name = "btnSigner_HelpUrl"
        Me.btnSigner_HelpUrl.Text = "[Signer_HelpUrl]"
        '
        'btnButtons_Sign
        '
        Me.btnButtons_Sign.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnButtons_Sign.Name = "btnButtons_Sign"
        Me.btnButtons_Sign.Text = "[Buttons#Sign#]"
        '
        'btnButtons_Reject
        '
        Me.btnButtons_Reject.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnButtons_Reject.Name = "btnButtons_Reject"
        Me.btnButtons_Reject.Text = "[Buttons#Reject#]"
        '
        'btnButtons_Delegate
        '
        Me.btnButtons_Delegate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnButtons_Delegate.Name = "btnButtons_Delegate"
        Me.btnButtons_Delegate.Text = "[Buttons#Delegate#]"
        '
        'btnButtons_Sign_Reject
        '
        Me.btnButtons_Sign_Reject.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnButtons_Sign_Reject.Name = "btnButtons_Sign_Reject"
        Me.btnButtons_Sign_Reject.Text = "[Buttons#Sign#Reject#]"
        '
        'btnButtons_Sign_Reject_Delegate
        '
        Me.btnButtons_Sign_Reject_Delegate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnButtons_Sign_Reject_Delegate.Name = "btnButtons_Sign_Reject_Delegate"
        Me.btnButtons_Sign_Reject_Delegate.Text = "[Buttons#Sign#Reject#Delegate#]"
        '
        'BarEdit
        '
        Me.BarEdit.AccessibleDescription = "DotNetBar Bar (BarEdit)"
        Me.BarEdit.AccessibleName = "DotNetBar Bar"
        Me.BarEdit.DockOffset = 267
        Me.BarEdit.DockSide = DevComponents.DotNetBar.eDockSide.Top
        Me.BarEdit.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.BarEdit.IsMaximized = False
        Me.BarEdit.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonUndo, Me.buttonCut, Me.buttonCopy, Me.buttonPaste})
        Me.BarEdit.Location = New System.Drawing.Point(558, 0)
        Me.BarEdit.Name = "BarEdit"
        Me.BarEdit.Size = New System.Drawing.Size(105, 25)
        Me.BarEdit.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.BarEdit.TabIndex = 33
        Me.BarEdit.TabStop = False
        Me.BarEdit.Text = "Bar3"
        '
        'buttonUndo
        '
        Me.buttonUndo.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonUndo.Enabled = False
        Me.buttonUndo.GlobalName = "bUndo"
        Me.buttonUndo.Image = My.Resources.Resources.Cancel_16x16
        Me.buttonUndo.Name = "buttonUndo"
        Me.buttonUndo.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.SystemDefault
        Me.buttonUndo.Tooltip = "Undo last action"
        '
        'buttonCut
        '
        Me.buttonCut.BeginGroup = True
        Me.buttonCut.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonCut.Enabled = False
        Me.buttonCut.GlobalName = "bCut"
        Me.buttonCut.Image = My.Resources.Resources.Cut_16x16
        Me.buttonCut.Name = "buttonCut"
        Me.buttonCut.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.SystemDefault
        Me.buttonCut.Tooltip = "Cut selected text"
        '
        'buttonCopy
        '
        Me.buttonCopy.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonCopy.Enabled = False
        Me.buttonCopy.GlobalName = "bCopy"
        Me.buttonCopy.Image = My.Resources.Resources.Copy_16x16
        Me.buttonCopy.Name = "buttonCopy"
        Me.buttonCopy.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.SystemDefault
        Me.buttonCopy.Tooltip = "Copy selected text"
        '
        'buttonPaste
        '
        Me.buttonPaste.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonPaste.Enabled = False
        Me.buttonPaste.GlobalName = "bPaste"
        Me.buttonPaste.Image = My.Resources.Resources.Paste_16x16
        Me.buttonPaste.Name = "buttonPaste"
        Me.buttonPaste.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.SystemDefault
        Me.buttonPaste.Tooltip = "Paste text from clipboard"
        '
        'barTopDockSite
        '
        Me.barTopDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barTopDockSite.Dock = System.Windows.Forms.DockStyle.Top
        Me.barTopDockSite.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer()
        Me.barTopDockSite.Location = New System.Drawing.Point(0, 27)
        Me.barTopDockSite.Name = "barTopDockSite"
        Me.barTopDockSite.Size = New System.Drawing.Size(790, 0)
        Me.barTopDockSite.TabIndex = 18
        Me.barTopDockSite.TabStop = False
        '
        'TaskPane1
        '
        Me.TaskPane1.DefaultFloatingSize = New System.Drawing.Size(193, 290)
        Me.TaskPane1.GlobalItem = True
        Me.TaskPane1.GlobalName = "TaskPane1"
        Me.TaskPane1.Name = "TaskPane1"
        Me.TaskPane1.Text = "Getting Started"
        '
        'TaskPane2
        '
        Me.TaskPane2.DefaultFloatingSize = New System.Drawing.Size(193, 290)
        Me.TaskPane2.GlobalItem = True
        Me.TaskPane2.GlobalName = "TaskPane2"
        Me.TaskPane2.Name = "TaskPane2"
        Me.TaskPane2.Text = "Research"
        '
        'rtfText
        '
        Me.rtfText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfText.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtfText.HideSelection = False
        Me.rtfText.Location = New System.Drawing.Point(0, 27)
        Me.rtfText.Name = "rtfText"
        Me.rtfText.Size = New System.Drawing.Size(790, 302)
        Me.rtfText.TabIndex = 26
        Me.rtfText.Text = ""
        '
        'ContextMenuBar1
        '
        Me.ContextMenuBar1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContextMenuBar1.IsMaximized = False
        Me.ContextMenuBar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bEditPopup})
        Me.ContextMenuBar1.Location = New System.Drawing.Point(322, 163)
        Me.ContextMenuBar1.Name = "ContextMenuBar1"
        Me.ContextMenuBar1.Size = New System.Drawing.Size(175, 25)
        Me.ContextMenuBar1.Stretch = True
        Me.ContextMenuBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ContextMenuBar1.TabIndex = 27
        Me.ContextMenuBar1.TabStop = False
        '
        'bEditPopup
        '
        Me.bEditPopup.AutoExpandOnClick = True
        Me.bEditPopup.GlobalName = "bEditPopup"
        Me.bEditPopup.Name = "bEditPopup"
        Me.bEditPopup.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.SystemDefault
        Me.bEditPopup.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.bCut, Me.bCopy, Me.bPaste, Me.MenuTagButtonItem, Me.bSelectAll})
        Me.bEditPopup.Text = "bEditPopup"
        '
        'bCut
        '
        Me.bCut.BeginGroup = True
        Me.bCut.GlobalName = "bCut"
        Me.bCut.Image = My.Resources.Resources.Cut_16x16
        Me.bCut.Name = "bCut"
        Me.bCut.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.SystemDefault
        Me.bCut.Text = "Cu&t"
        '
        'bCopy
        '
        Me.bCopy.GlobalName = "bCopy"
        Me.bCopy.Image = My.Resources.Resources.Copy_16x16
        Me.bCopy.Name = "bCopy"
        Me.bCopy.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.SystemDefault
        Me.bCopy.Text = "&Copy"
        '
        'bPaste
        '
        Me.bPaste.GlobalName = "bPaste"
        Me.bPaste.Image = My.Resources.Resources.Paste_16x16
        Me.bPaste.Name = "bPaste"
        Me.bPaste.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.SystemDefault
        Me.bPaste.Text = "&Paste"
        '
        'MenuTagButtonItem
        '
        Me.MenuTagButtonItem.CanCustomize = False
        Me.MenuTagButtonItem.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.MenuTagButtonItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MenuTagButtonItem.Image = CType(resources.GetObject("MenuTagButtonItem.Image"), System.Drawing.Image)
        Me.MenuTagButtonItem.Name = "MenuTagButtonItem"
        Me.MenuTagButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MenuGeneralButtonItem, Me.MenuSignerButtonItem, Me.MenuLinkButtonItem})
        Me.MenuTagButtonItem.Text = "!Insert Tag"
        '
        'MenuGeneralButtonItem
        '
        Me.MenuGeneralButtonItem.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.MenuGeneralButtonItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MenuGeneralButtonItem.Name = "MenuGeneralButtonItem"
        Me.MenuGeneralButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnMenuLogo, Me.btnMenuEnvelope_ReplyEmail, Me.btnMenuEnvelope_ReplyFullName, Me.btnMenuEnvelope_ReplyCompany, Me.btnMenuEnvelope_ReplyPicture, Me.btnMenuEnvelope_ReplyPhone, Me.btnMenuEnvelope_Note, Me.btnMenuEnvelope_DocumentNames_Details_List, Me.btnMenuEnvelope_DocumentNames, Me.btnMenuEnvelope_DocumentNames_List, Me.btnMenuEnvelope_Signers_List, Me.btnMenuEnvelope_SigningExpireDate})
        Me.MenuGeneralButtonItem.Text = "!General"
        '
        'btnMenuLogo
        '
        Me.btnMenuLogo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuLogo.Name = "btnMenuLogo"
        Me.btnMenuLogo.Text = "[Logo]"
        '
        'btnMenuEnvelope_ReplyEmail
        '
        Me.btnMenuEnvelope_ReplyEmail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuEnvelope_ReplyEmail.Name = "btnMenuEnvelope_ReplyEmail"
        Me.btnMenuEnvelope_ReplyEmail.Text = "[Envelope_ReplyEmail]"
        '
        'btnMenuEnvelope_ReplyFullName
        '
        Me.btnMenuEnvelope_ReplyFullName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuEnvelope_ReplyFullName.Name = "btnMenuEnvelope_ReplyFullName"
        Me.btnMenuEnvelope_ReplyFullName.Text = "[Envelope_ReplyFullName]"
        '
        'btnMenuEnvelope_ReplyCompany
        '
        Me.btnMenuEnvelope_ReplyCompany.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuEnvelope_ReplyCompany.Name = "btnMenuEnvelope_ReplyCompany"
        Me.btnMenuEnvelope_ReplyCompany.Text = "[Envelope_ReplyCompany]"
        '
        'btnMenuEnvelope_ReplyPicture
        '
        Me.btnMenuEnvelope_ReplyPicture.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuEnvelope_ReplyPicture.Name = "btnMenuEnvelope_ReplyPicture"
        Me.btnMenuEnvelope_ReplyPicture.Text = "[Envelope_ReplyPicture]"
        '
        'btnMenuEnvelope_ReplyPhone
        '
        Me.btnMenuEnvelope_ReplyPhone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuEnvelope_ReplyPhone.Name = "btnMenuEnvelope_ReplyPhone"
        Me.btnMenuEnvelope_ReplyPhone.Text = "[Envelope_ReplyPhone]"
        '
        'btnMenuEnvelope_Note
        '
        Me.btnMenuEnvelope_Note.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuEnvelope_Note.Name = "btnMenuEnvelope_Note"
        Me.btnMenuEnvelope_Note.Text = "[Envelope_Note]"
        '
        'btnMenuEnvelope_DocumentNames_Details_List
        '
        Me.btnMenuEnvelope_DocumentNames_Details_List.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuEnvelope_DocumentNames_Details_List.Name = "btnMenuEnvelope_DocumentNames_Details_List"
        Me.btnMenuEnvelope_DocumentNames_Details_List.Text = "[Envelope_DocumentNames_Details_List]"
        '
        'btnMenuEnvelope_DocumentNames
        '
        Me.btnMenuEnvelope_DocumentNames.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuEnvelope_DocumentNames.Name = "btnMenuEnvelope_DocumentNames"
        Me.btnMenuEnvelope_DocumentNames.Text = "[Envelope_DocumentNames]"
        '
        'btnMenuEnvelope_DocumentNames_List
        '
        Me.btnMenuEnvelope_DocumentNames_List.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuEnvelope_DocumentNames_List.Name = "btnMenuEnvelope_DocumentNames_List"
        Me.btnMenuEnvelope_DocumentNames_List.Text = "[Envelope_DocumentNames_List]"
        '
        'btnMenuEnvelope_Signers_List
        '
        Me.btnMenuEnvelope_Signers_List.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuEnvelope_Signers_List.Name = "btnMenuEnvelope_Signers_List"
        Me.btnMenuEnvelope_Signers_List.Text = "[Envelope_Signers_List]"
        '
        'btnMenuEnvelope_SigningExpireDate
        '
        Me.btnMenuEnvelope_SigningExpireDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuEnvelope_SigningExpireDate.Name = "btnMenuEnvelope_SigningExpireDate"
        Me.btnMenuEnvelope_SigningExpireDate.Text = "[Envelope_Signing_Expire_Date]"
        '
        'MenuSignerButtonItem
        '
        Me.MenuSignerButtonItem.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.MenuSignerButtonItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MenuSignerButtonItem.Name = "MenuSignerButtonItem"
        Me.MenuSignerButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnMenuSigner_Email, Me.btnMenuSigner_Name, Me.btnMenuSigner_MobilePhone, Me.btnMenuSigner_Language, Me.btnMenuSigner_SignerType})
        Me.MenuSignerButtonItem.Text = "!Signer"
        '
        'btnMenuSigner_Email
        '
        Me.btnMenuSigner_Email.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuSigner_Email.Name = "btnMenuSigner_Email"
        Me.btnMenuSigner_Email.Text = "[Signer_Email]"
        '
        'btnMenuSigner_Name
        '
        Me.btnMenuSigner_Name.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuSigner_Name.Name = "btnMenuSigner_Name"
        Me.btnMenuSigner_Name.Text = "[Signer_Name]"
        '
        'btnMenuSigner_MobilePhone
        '
        Me.btnMenuSigner_MobilePhone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuSigner_MobilePhone.Name = "btnMenuSigner_MobilePhone"
        Me.btnMenuSigner_MobilePhone.Text = "[Signer_MobilePhone]"
        '
        'btnMenuSigner_Language
        '
        Me.btnMenuSigner_Language.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuSigner_Language.Name = "btnMenuSigner_Language"
        Me.btnMenuSigner_Language.Text = "[Signer_Language]"
        '
        'btnMenuSigner_SignerType
        '
        Me.btnMenuSigner_SignerType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuSigner_SignerType.Name = "btnMenuSigner_SignerType"
        Me.btnMenuSigner_SignerType.Text = "[Signer_SignerType]"
        '
        'MenuLinkButtonItem
        '
        Me.MenuLinkButtonItem.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.MenuLinkButtonItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MenuLinkButtonItem.Name = "MenuLinkButtonItem"
        Me.MenuLinkButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnMenuSigner_ManualUrl, Me.btnMenuSigner_HelpUrl, Me.btnMenuButtons_Sign, Me.btnMenuButtons_Reject, Me.btnMenuButtons_Delegate, Me.btnMenuButtons_Sign_Reject, Me.btnMenuButtons_Sign_Reject_Delegate})
        Me.MenuLinkButtonItem.Text = "!Link"
        '
        'btnMenuSigner_ManualUrl
        '
        Me.btnMenuSigner_ManualUrl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuSigner_ManualUrl.Name = "btnMenuSigner_ManualUrl"
        Me.btnMenuSigner_ManualUrl.Text = "[Signer_ManualUrl]"
        '
        'btnMenuSigner_HelpUrl
        '
        Me.btnMenuSigner_HelpUrl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuSigner_HelpUrl.Name = "btnMenuSigner_HelpUrl"
        Me.btnMenuSigner_HelpUrl.Text = "[Signer_HelpUrl]"
        '
        'btnMenuButtons_Sign
        '
        Me.btnMenuButtons_Sign.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuButtons_Sign.Name = "btnMenuButtons_Sign"
        Me.btnMenuButtons_Sign.Text = "[Buttons#Sign#]"
        '
        'btnMenuButtons_Reject
        '
        Me.btnMenuButtons_Reject.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuButtons_Reject.Name = "btnMenuButtons_Reject"
        Me.btnMenuButtons_Reject.Text = "[Buttons#Reject#]"
        '
        'btnMenuButtons_Delegate
        '
        Me.btnMenuButtons_Delegate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuButtons_Delegate.Name = "btnMenuButtons_Delegate"
        Me.btnMenuButtons_Delegate.Text = "[Buttons#Delegate#]"
        '
        'btnMenuButtons_Sign_Reject
        '
        Me.btnMenuButtons_Sign_Reject.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuButtons_Sign_Reject.Name = "btnMenuButtons_Sign_Reject"
        Me.btnMenuButtons_Sign_Reject.Text = "[Buttons#Sign#Reject#]"
        '
        'btnMenuButtons_Sign_Reject_Delegate
        '
        Me.btnMenuButtons_Sign_Reject_Delegate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMenuButtons_Sign_Reject_Delegate.Name = "btnMenuButtons_Sign_Reject_Delegate"
        Me.btnMenuButtons_Sign_Reject_Delegate.Text = "[Buttons#Sign#Reject#Delegate#]"
        '
        'bSelectAll
        '
        Me.bSelectAll.BeginGroup = True
        Me.bSelectAll.GlobalName = "bSelectAll"
        Me.bSelectAll.Name = "bSelectAll"
        Me.bSelectAll.PopupAnimation = DevComponents.DotNetBar.ePopupAnimation.SystemDefault
        Me.bSelectAll.Text = "Select &All"
        '
        'btnEnvelope_SigningExpireDate
        '
        Me.btnEnvelope_SigningExpireDate.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.btnEnvelope_SigningExpireDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnEnvelope_SigningExpireDate.Name = "btnEnvelope_SigningExpireDate"
        Me.btnEnvelope_SigningExpireDate.Text = "[Envelope_Signing_Expire_Date]"
        '
        'RtfHtmlTextEditorControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.ContextMenuBar1)
        Me.Controls.Add(Me.rtfText)
        Me.Controls.Add(Me.barStatus)
        Me.Controls.Add(Me.barTopDockSite)
        Me.Controls.Add(Me.barBottomDockSite)
        Me.Controls.Add(Me.barLeftDockSite)
        Me.Controls.Add(Me.barRightDockSite)
        Me.Controls.Add(Me.DockSite1)
        Me.Controls.Add(Me.DockSite2)
        Me.Controls.Add(Me.DockSiteTop)
        Me.Controls.Add(Me.DockSite4)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "RtfHtmlTextEditorControl"
        Me.Size = New System.Drawing.Size(790, 351)
        CType(Me.barStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DockSiteTop.ResumeLayout(False)
        CType(Me.BarFile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarFont, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarFormat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ContextMenuBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

	Private WithEvents barStatus As DevComponents.DotNetBar.Bar
	Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem3 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem4 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem5 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem6 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem7 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem8 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem9 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem10 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem11 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem12 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem13 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem14 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem15 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem16 As DevComponents.Editors.ComboItem
	Private WithEvents labelStatus As DevComponents.DotNetBar.LabelItem
	Private WithEvents ZoomSlider As DevComponents.DotNetBar.SliderItem
	Private WithEvents dotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager
	Private WithEvents barBottomDockSite As DevComponents.DotNetBar.DockSite
	Private WithEvents barLeftDockSite As DevComponents.DotNetBar.DockSite
	Private WithEvents barRightDockSite As DevComponents.DotNetBar.DockSite
	Private WithEvents barTopDockSite As DevComponents.DotNetBar.DockSite
	Private WithEvents TaskPane1 As DevComponents.DotNetBar.DockContainerItem
	Private WithEvents TaskPane2 As DevComponents.DotNetBar.DockContainerItem
	Private WithEvents DockSite4 As DevComponents.DotNetBar.DockSite
	Private WithEvents DockSite1 As DevComponents.DotNetBar.DockSite
	Private WithEvents DockSite2 As DevComponents.DotNetBar.DockSite
	Private WithEvents DockSiteTop As DevComponents.DotNetBar.DockSite
	Private WithEvents ContextMenuBar1 As DevComponents.DotNetBar.ContextMenuBar
	Private WithEvents bEditPopup As DevComponents.DotNetBar.ButtonItem
	Private WithEvents bCut As DevComponents.DotNetBar.ButtonItem
	Private WithEvents bCopy As DevComponents.DotNetBar.ButtonItem
	Private WithEvents bPaste As DevComponents.DotNetBar.ButtonItem
	Private WithEvents bSelectAll As DevComponents.DotNetBar.ButtonItem
	Private WithEvents BarFile As DevComponents.DotNetBar.Bar
	Private WithEvents BarFont As DevComponents.DotNetBar.Bar
	Private WithEvents BarFormat As DevComponents.DotNetBar.Bar
	Private WithEvents BarEdit As DevComponents.DotNetBar.Bar
	Private WithEvents comboFont As DevComponents.DotNetBar.ComboBoxItem
	Private WithEvents comboFontSize As DevComponents.DotNetBar.ComboBoxItem
	Private WithEvents buttonFontBold As DevComponents.DotNetBar.ButtonItem
	Private WithEvents buttonFontItalic As DevComponents.DotNetBar.ButtonItem
	Private WithEvents buttonFontUnderline As DevComponents.DotNetBar.ButtonItem
	Private WithEvents buttonFontStrike As DevComponents.DotNetBar.ButtonItem
	Private WithEvents buttonAlignLeft As DevComponents.DotNetBar.ButtonItem
	Private WithEvents buttonAlignCenter As DevComponents.DotNetBar.ButtonItem
	Private WithEvents buttonAlignRight As DevComponents.DotNetBar.ButtonItem
	Private WithEvents buttonTextColor As DevComponents.DotNetBar.ColorPickerDropDown
	Private WithEvents buttonUndo As DevComponents.DotNetBar.ButtonItem
	Private WithEvents buttonCut As DevComponents.DotNetBar.ButtonItem
	Private WithEvents buttonCopy As DevComponents.DotNetBar.ButtonItem
	Private WithEvents buttonPaste As DevComponents.DotNetBar.ButtonItem
	Private WithEvents buttonFillColor As DevComponents.DotNetBar.ColorPickerDropDown
	Private WithEvents buttonSave As DevComponents.DotNetBar.ButtonItem
	Friend WithEvents buttonTags As DevComponents.DotNetBar.ButtonItem
	Friend WithEvents ButtonItem1 As DotNetBar.ButtonItem
	Friend WithEvents GeneralButtonItem As DotNetBar.ButtonItem
	Friend WithEvents SignerButtonItem As DotNetBar.ButtonItem
	Friend WithEvents LinkButtonItem As DotNetBar.ButtonItem
	Friend WithEvents MenuTagButtonItem As DotNetBar.ButtonItem
	Public WithEvents rtfText As System.Windows.Forms.RichTextBox
	Friend WithEvents TagButtonItem As DotNetBar.ButtonItem
	Friend WithEvents btnButtons_Sign_Reject_Delegate As DotNetBar.ButtonItem
	Friend WithEvents MenuGeneralButtonItem As DotNetBar.ButtonItem
	Friend WithEvents MenuSignerButtonItem As DotNetBar.ButtonItem
	Friend WithEvents MenuLinkButtonItem As DotNetBar.ButtonItem
	Friend WithEvents btnLogo As DotNetBar.ButtonItem
	Friend WithEvents btnEnvelope_ReplyEmail As DotNetBar.ButtonItem
	Friend WithEvents btnEnvelope_ReplyFullName As DotNetBar.ButtonItem
	Friend WithEvents btnEnvelope_ReplyCompany As DotNetBar.ButtonItem
	Friend WithEvents btnEnvelope_ReplyPicture As DotNetBar.ButtonItem
	Friend WithEvents btnEnvelope_Note As DotNetBar.ButtonItem
	Friend WithEvents btnEnvelope_DocumentNames As DotNetBar.ButtonItem
	Friend WithEvents btnEnvelope_DocumentNames_List As DotNetBar.ButtonItem
	Friend WithEvents btnEnvelope_Signers_List As DotNetBar.ButtonItem
	Friend WithEvents btnEnvelope_DocumentNames_Details_List As DotNetBar.ButtonItem
	Friend WithEvents btnSigner_Email As DotNetBar.ButtonItem
	Friend WithEvents btnSigner_Name As DotNetBar.ButtonItem
	Friend WithEvents btnSigner_MobilePhone As DotNetBar.ButtonItem
	Friend WithEvents btnSigner_Language As DotNetBar.ButtonItem
	Friend WithEvents btnSigner_SignerType As DotNetBar.ButtonItem
	Friend WithEvents btnSigner_ManualUrl As DotNetBar.ButtonItem
	Friend WithEvents btnSigner_HelpUrl As DotNetBar.ButtonItem
	Friend WithEvents btnButtons_Sign As DotNetBar.ButtonItem
	Friend WithEvents btnButtons_Reject As DotNetBar.ButtonItem
	Friend WithEvents btnButtons_Delegate As DotNetBar.ButtonItem
	Friend WithEvents btnButtons_Sign_Reject As DotNetBar.ButtonItem
	Friend WithEvents btnMenuLogo As DotNetBar.ButtonItem
	Friend WithEvents btnMenuEnvelope_ReplyEmail As DotNetBar.ButtonItem
	Friend WithEvents btnMenuEnvelope_ReplyFullName As DotNetBar.ButtonItem
	Friend WithEvents btnMenuEnvelope_ReplyCompany As DotNetBar.ButtonItem
	Friend WithEvents btnMenuEnvelope_ReplyPicture As DotNetBar.ButtonItem
	Friend WithEvents btnMenuEnvelope_Note As DotNetBar.ButtonItem
	Friend WithEvents btnMenuEnvelope_DocumentNames As DotNetBar.ButtonItem
	Friend WithEvents btnMenuEnvelope_DocumentNames_List As DotNetBar.ButtonItem
	Friend WithEvents btnMenuEnvelope_Signers_List As DotNetBar.ButtonItem
	Friend WithEvents btnMenuEnvelope_DocumentNames_Details_List As DotNetBar.ButtonItem
	Friend WithEvents btnMenuSigner_Email As DotNetBar.ButtonItem
	Friend WithEvents btnMenuSigner_Name As DotNetBar.ButtonItem
	Friend WithEvents btnMenuSigner_MobilePhone As DotNetBar.ButtonItem
	Friend WithEvents btnMenuSigner_Language As DotNetBar.ButtonItem
	Friend WithEvents btnMenuSigner_SignerType As DotNetBar.ButtonItem
	Friend WithEvents btnMenuSigner_ManualUrl As DotNetBar.ButtonItem
	Friend WithEvents btnMenuSigner_HelpUrl As DotNetBar.ButtonItem
	Friend WithEvents btnMenuButtons_Sign As DotNetBar.ButtonItem
	Friend WithEvents btnMenuButtons_Reject As DotNetBar.ButtonItem
	Friend WithEvents btnMenuButtons_Delegate As DotNetBar.ButtonItem
	Friend WithEvents btnMenuButtons_Sign_Reject As DotNetBar.ButtonItem
	Friend WithEvents btnMenuButtons_Sign_Reject_Delegate As DotNetBar.ButtonItem
	Friend WithEvents FontSizeLabelItem As DotNetBar.LabelItem
	Friend WithEvents btnEnvelope_SignerPhone As DotNetBar.ButtonItem
	Friend WithEvents btnMenuEnvelope_ReplyPhone As DotNetBar.ButtonItem
	Friend WithEvents btnMenuEnvelope_SigningExpireDate As DotNetBar.ButtonItem
	Friend WithEvents btnEnvelope_SigningExpireDate As DotNetBar.ButtonItem
End Class
