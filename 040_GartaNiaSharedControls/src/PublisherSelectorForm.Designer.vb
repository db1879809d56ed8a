Imports GartaNia.Fundamentals

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PublisherSelectorForm
    Inherits FormWithValidation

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
        Me.components = New System.ComponentModel.Container
        Me.CancelButtonX = New DevComponents.DotNetBar.ButtonX
        Me.OKButtonX = New DevComponents.DotNetBar.ButtonX
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.PublisherSelector = New GartaNia.SharedControls.UserInterface.Controls.PublisherSelector
        Me.SubstitutionsCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.SubstitutionsLabelX = New DevComponents.DotNetBar.LabelX
        Me.ErrorPublisherSelector = New GartaNia.SharedControls.UserInterface.Controls.PublisherSelector
        Me.ErrorLabelX = New DevComponents.DotNetBar.LabelX
        Me.LanguageSelector = New GartaNia.Client.UI.Controls.ComboBox
        Me.LanguageSelectorLabelX = New DevComponents.DotNetBar.LabelX
        Me.InfoPictureBox = New System.Windows.Forms.PictureBox
        Me.InfoLabelX = New DevComponents.DotNetBar.LabelX
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InfoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        ' 
        ' CancelButtonX
        ' 
        Me.CancelButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.CancelButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonX.Location = New System.Drawing.Point(408, 384)
        Me.CancelButtonX.Name = "CancelButtonX"
        Me.CancelButtonX.Size = New System.Drawing.Size(87, 27)
        Me.CancelButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CancelButtonX.TabIndex = 2
        Me.CancelButtonX.Text = "Cancel"
        ' 
        ' OKButtonX
        ' 
        Me.OKButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OKButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.OKButtonX.Location = New System.Drawing.Point(302, 384)
        Me.OKButtonX.Name = "OKButtonX"
        Me.OKButtonX.Size = New System.Drawing.Size(87, 27)
        Me.OKButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.OKButtonX.TabIndex = 1
        Me.OKButtonX.Text = "OK"
        ' 
        ' ErrorProvider1
        ' 
        Me.ErrorProvider1.ContainerControl = Me.PublisherSelector
        ' 
        ' PublisherSelector
        ' 
        Me.PublisherSelector.AllowNoneItem = False
        Me.PublisherSelector.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PublisherSelector.LabelText = "Get publisher as"
        Me.PublisherSelector.Location = New System.Drawing.Point(13, 13)
        Me.PublisherSelector.Name = "PublisherSelector"
        Me.PublisherSelector.Size = New System.Drawing.Size(483, 74)
        Me.PublisherSelector.TabIndex = 0
        Me.PublisherSelector.TypeOpenParentForm = GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.FormShowDialog
        Me.PublisherSelector.UserShouldHavePrimaryEmail = True
        ' 
        ' SubstitutionsCheckBoxX
        ' 
        Me.SubstitutionsCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SubstitutionsCheckBoxX.Location = New System.Drawing.Point(188, 126)
        Me.SubstitutionsCheckBoxX.Name = "SubstitutionsCheckBoxX"
        Me.SubstitutionsCheckBoxX.Size = New System.Drawing.Size(43, 27)
        Me.SubstitutionsCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.SubstitutionsCheckBoxX.TabIndex = 3
        ' 
        ' SubstitutionsLabelX
        ' 
        Me.SubstitutionsLabelX.BackColor = System.Drawing.Color.Transparent
        Me.SubstitutionsLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SubstitutionsLabelX.Location = New System.Drawing.Point(13, 125)
        Me.SubstitutionsLabelX.Name = "SubstitutionsLabelX"
        Me.SubstitutionsLabelX.Size = New System.Drawing.Size(147, 27)
        Me.SubstitutionsLabelX.TabIndex = 4
        Me.SubstitutionsLabelX.Text = "^Substitution"
        ' 
        ' ErrorPublisherSelector
        ' 
        Me.ErrorPublisherSelector.AllowNoneItem = False
        Me.ErrorPublisherSelector.LabelText = "Get publisher as"
        Me.ErrorPublisherSelector.Location = New System.Drawing.Point(13, 231)
        Me.ErrorPublisherSelector.Name = "ErrorPublisherSelector"
        Me.ErrorPublisherSelector.Size = New System.Drawing.Size(483, 74)
        Me.ErrorPublisherSelector.TabIndex = 5
        Me.ErrorPublisherSelector.TypeOpenParentForm = GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.FormShowDialog
        Me.ErrorPublisherSelector.UserShouldHavePrimaryEmail = False
        ' 
        ' ErrorLabelX
        ' 
        Me.ErrorLabelX.BackColor = System.Drawing.Color.Transparent
        Me.ErrorLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ErrorLabelX.Location = New System.Drawing.Point(13, 177)
        Me.ErrorLabelX.Name = "ErrorLabelX"
        Me.ErrorLabelX.Size = New System.Drawing.Size(265, 47)
        Me.ErrorLabelX.TabIndex = 6
        Me.ErrorLabelX.Text = "^No email found, send error to:"
        Me.ErrorLabelX.WordWrap = True
        ' 
        ' LanguageSelector
        ' 
        Me.LanguageSelector.CanRaiseEventsOverride = False
        Me.LanguageSelector.DisplayMember = "Text"
        Me.LanguageSelector.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.LanguageSelector.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LanguageSelector.FormattingEnabled = True
        Me.LanguageSelector.Images = Nothing
        Me.LanguageSelector.IsMirrorField = False
        Me.LanguageSelector.ItemHeight = 18
        Me.LanguageSelector.Location = New System.Drawing.Point(188, 93)
        Me.LanguageSelector.Name = "LanguageSelector"
        Me.LanguageSelector.ParentComboBox = Nothing
        Me.LanguageSelector.ParentTabControlPanel = Nothing
        Me.LanguageSelector.ReadOnly = False
        Me.LanguageSelector.RestoreItemsOnSelectedIndexChanged = False
        Me.LanguageSelector.SelectedValueString = ""
        Me.LanguageSelector.Size = New System.Drawing.Size(307, 24)
        Me.LanguageSelector.SupportSearch = False
        Me.LanguageSelector.TabIndex = 7
        Me.LanguageSelector.TextForReadOnlyControlWithoutItems = ""
        ' 
        ' LanguageSelectorLabelX
        ' 
        Me.LanguageSelectorLabelX.BackColor = System.Drawing.Color.Transparent
        Me.LanguageSelectorLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LanguageSelectorLabelX.Location = New System.Drawing.Point(13, 90)
        Me.LanguageSelectorLabelX.Name = "LanguageSelectorLabelX"
        Me.LanguageSelectorLabelX.Size = New System.Drawing.Size(147, 27)
        Me.LanguageSelectorLabelX.TabIndex = 4
        Me.LanguageSelectorLabelX.Text = "^Select language"
        ' 
        ' InfoPictureBox
        ' 
        Me.InfoPictureBox.Image = Global.GartaNia.SharedControls.My.Resources.Resources.Info_32x32
        Me.InfoPictureBox.Location = New System.Drawing.Point(13, 312)
        Me.InfoPictureBox.Name = "InfoPictureBox"
        Me.InfoPictureBox.Size = New System.Drawing.Size(35, 39)
        Me.InfoPictureBox.TabIndex = 8
        Me.InfoPictureBox.TabStop = False
        Me.InfoPictureBox.Visible = False
        ' 
        ' InfoLabelX
        ' 
        Me.InfoLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.InfoLabelX.Location = New System.Drawing.Point(54, 308)
        Me.InfoLabelX.Name = "InfoLabelX"
        Me.InfoLabelX.Size = New System.Drawing.Size(441, 39)
        Me.InfoLabelX.TabIndex = 9
        Me.InfoLabelX.Text = "!Fallback user is used when responsible can't be find or founded user is disable" & "d."
        Me.InfoLabelX.Visible = False
        Me.InfoLabelX.WordWrap = True
        ' 
        ' PublisherSelectorForm
        ' 
        Me.AcceptButton = Me.OKButtonX
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96F, 96F)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CancelButtonX
        Me.ClientSize = New System.Drawing.Size(517, 425)
        Me.Controls.Add(Me.InfoLabelX)
        Me.Controls.Add(Me.InfoPictureBox)
        Me.Controls.Add(Me.LanguageSelector)
        Me.Controls.Add(Me.ErrorLabelX)
        Me.Controls.Add(Me.ErrorPublisherSelector)
        Me.Controls.Add(Me.LanguageSelectorLabelX)
        Me.Controls.Add(Me.SubstitutionsLabelX)
        Me.Controls.Add(Me.SubstitutionsCheckBoxX)
        Me.Controls.Add(Me.PublisherSelector)
        Me.Controls.Add(Me.CancelButtonX)
        Me.Controls.Add(Me.OKButtonX)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PublisherSelectorForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Document publisher"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InfoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CancelButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents OKButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents PublisherSelector As GartaNia.SharedControls.UserInterface.Controls.PublisherSelector
    Friend WithEvents SubstitutionsCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents SubstitutionsLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents ErrorPublisherSelector As GartaNia.SharedControls.UserInterface.Controls.PublisherSelector
    Friend WithEvents ErrorLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents LanguageSelector As GartaNia.Client.UI.Controls.ComboBox
    Friend WithEvents LanguageSelectorLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents InfoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents InfoLabelX As DevComponents.DotNetBar.LabelX
End Class
