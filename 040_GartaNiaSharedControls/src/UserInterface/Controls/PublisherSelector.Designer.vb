Namespace UserInterface.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PublisherSelector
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
        Me.PublisherPanel = New System.Windows.Forms.Panel()
        Me.EmailTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.UserPickerControl = New GartaNia.Client.UserInterface.User.UserPickerControl()
        Me.PublishedByTypeLabelX = New DevComponents.DotNetBar.LabelX()
        Me.PublishedByComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.UserGroupControl = New GartaNia.Client.UserInterface.User.UserGroupControl()
        Me.PublishedByTypeComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.PublishedByLabelX = New DevComponents.DotNetBar.LabelX()
        Me.PublisherPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'PublisherPanel
        '
        Me.PublisherPanel.Controls.Add(Me.EmailTextBoxX)
        Me.PublisherPanel.Controls.Add(Me.UserPickerControl)
        Me.PublisherPanel.Controls.Add(Me.PublishedByTypeLabelX)
        Me.PublisherPanel.Controls.Add(Me.PublishedByComboBoxEx)
        Me.PublisherPanel.Controls.Add(Me.UserGroupControl)
        Me.PublisherPanel.Controls.Add(Me.PublishedByTypeComboBoxEx)
        Me.PublisherPanel.Controls.Add(Me.PublishedByLabelX)
        Me.PublisherPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PublisherPanel.Location = New System.Drawing.Point(0, 0)
        Me.PublisherPanel.Name = "PublisherPanel"
        Me.PublisherPanel.Size = New System.Drawing.Size(327, 64)
        Me.PublisherPanel.TabIndex = 11
        '
        'EmailTextBoxX
        '
        Me.EmailTextBoxX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.EmailTextBoxX.Border.Class = "TextBoxBorder"
        Me.EmailTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EmailTextBoxX.Location = New System.Drawing.Point(150, 35)
        Me.EmailTextBoxX.Name = "EmailTextBoxX"
        Me.EmailTextBoxX.Size = New System.Drawing.Size(177, 20)
        Me.EmailTextBoxX.TabIndex = 10
        '
        'UserPickerControl
        '
        Me.UserPickerControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UserPickerControl.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.UserPickerControl.BackColor = System.Drawing.Color.Transparent
        Me.UserPickerControl.CanRaiseEvents = True
        Me.UserPickerControl.Caption = ""
        Me.UserPickerControl.CopyDocumentPartsToParent = CType(10000, GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew)
        Me.UserPickerControl.CurrentUserAllowed = False
        Me.UserPickerControl.CustomData = ""
        Me.UserPickerControl.GartaNiaObject = Nothing
        Me.UserPickerControl.ForeColor = System.Drawing.Color.Black
        Me.UserPickerControl.GroupList = Nothing
        Me.UserPickerControl.IsMirrorField = False
        Me.UserPickerControl.IsSearchFilterControl = False
        Me.UserPickerControl.Location = New System.Drawing.Point(150, 32)
        Me.UserPickerControl.MaxUsers = 1
        Me.UserPickerControl.MinUsers = 0
        Me.UserPickerControl.Multiline = False
        Me.UserPickerControl.Name = "UserPickerControl"
        Me.UserPickerControl.OneUserOnly = False
        Me.UserPickerControl.OpenSource = GartaNia.Client.UserInterface.User.UserPickerControl.OpenSources.None
        Me.UserPickerControl.ParentTabControlPanel = Nothing
        Me.UserPickerControl.PropertyButtonBehaviour = GartaNia.Fundamentals.Enums.Designer.Picker.SearchMethod.AdvancedSearch
        Me.UserPickerControl.RelatedTo = Nothing
        Me.UserPickerControl.RemoveButtonVisible = False
        Me.UserPickerControl.ShowCaption = False
        Me.UserPickerControl.Size = New System.Drawing.Size(177, 25)
        Me.UserPickerControl.TabIndex = 8
        Me.UserPickerControl.UserGroupIdString = ""
        Me.UserPickerControl.UserId = 0
        Me.UserPickerControl.UserMapXml = "<dictionary />"
        Me.UserPickerControl.UserShouldHavePrimaryEmail = False
        Me.UserPickerControl.Visible = False
        '
        'PublishedByTypeLabelX
        '
        Me.PublishedByTypeLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.PublishedByTypeLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PublishedByTypeLabelX.Location = New System.Drawing.Point(0, 3)
        Me.PublishedByTypeLabelX.Name = "PublishedByTypeLabelX"
        Me.PublishedByTypeLabelX.Size = New System.Drawing.Size(137, 23)
        Me.PublishedByTypeLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PublishedByTypeLabelX.TabIndex = 0
        Me.PublishedByTypeLabelX.Text = "Get publisher as"
        '
        'PublishedByComboBoxEx
        '
        Me.PublishedByComboBoxEx.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PublishedByComboBoxEx.DisplayMember = "Text"
        Me.PublishedByComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.PublishedByComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PublishedByComboBoxEx.FormattingEnabled = True
        Me.PublishedByComboBoxEx.ItemHeight = 18
        Me.PublishedByComboBoxEx.Location = New System.Drawing.Point(150, 35)
        Me.PublishedByComboBoxEx.Name = "PublishedByComboBoxEx"
        Me.PublishedByComboBoxEx.Size = New System.Drawing.Size(177, 20)
        Me.PublishedByComboBoxEx.Sorted = True
        Me.PublishedByComboBoxEx.TabIndex = 7
        Me.PublishedByComboBoxEx.Visible = False
        '
        'UserGroupControl
        '
        Me.UserGroupControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UserGroupControl.Caption = "Caption"
        Me.UserGroupControl.CopyDocumentPartsToParent = CType(10000, GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew)
        Me.UserGroupControl.Field = Nothing
        Me.UserGroupControl.GroupMapXml = "<dictionary />"
        Me.UserGroupControl.IsMirrorField = False
        Me.UserGroupControl.Location = New System.Drawing.Point(150, 32)
        Me.UserGroupControl.MaxGroups = 1
        Me.UserGroupControl.MinGroups = 0
        Me.UserGroupControl.Multiline = False
        Me.UserGroupControl.Name = "UserGroupControl"
        Me.UserGroupControl.ParentTabControlPanel = Nothing
        Me.UserGroupControl.PropertyButtonBehaviour = GartaNia.Fundamentals.Enums.Designer.Picker.SearchMethod.AdvancedSearch
        Me.UserGroupControl.ShowCaption = False
        Me.UserGroupControl.ShowEmail = False
        Me.UserGroupControl.Size = New System.Drawing.Size(177, 27)
        Me.UserGroupControl.TabIndex = 9
        Me.UserGroupControl.TypeOpenParentForm = GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.Design
        Me.UserGroupControl.UserGroupId = 0
        Me.UserGroupControl.UserGroups = Nothing
        Me.UserGroupControl.Visible = False
        '
        'PublishedByTypeComboBoxEx
        '
        Me.PublishedByTypeComboBoxEx.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PublishedByTypeComboBoxEx.DisplayMember = "Text"
        Me.PublishedByTypeComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.PublishedByTypeComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PublishedByTypeComboBoxEx.FormattingEnabled = True
        Me.PublishedByTypeComboBoxEx.ItemHeight = 18
        Me.PublishedByTypeComboBoxEx.Location = New System.Drawing.Point(150, 6)
        Me.PublishedByTypeComboBoxEx.MaxDropDownItems = 12
        Me.PublishedByTypeComboBoxEx.Name = "PublishedByTypeComboBoxEx"
        Me.PublishedByTypeComboBoxEx.Size = New System.Drawing.Size(177, 20)
        Me.PublishedByTypeComboBoxEx.Sorted = True
        Me.PublishedByTypeComboBoxEx.TabIndex = 1
        '
        'PublishedByLabelX
        '
        Me.PublishedByLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.PublishedByLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PublishedByLabelX.Location = New System.Drawing.Point(0, 32)
        Me.PublishedByLabelX.Name = "PublishedByLabelX"
        Me.PublishedByLabelX.Size = New System.Drawing.Size(137, 23)
        Me.PublishedByLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PublishedByLabelX.TabIndex = 6
        Me.PublishedByLabelX.Text = "Select publisher"
        Me.PublishedByLabelX.Visible = False
        '
        'PublisherSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.PublisherPanel)
        Me.Name = "PublisherSelector"
        Me.Size = New System.Drawing.Size(327, 64)
        Me.PublisherPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PublisherPanel As Panel
    Friend WithEvents UserPickerControl As GartaNia.Client.UserInterface.User.UserPickerControl
    Friend WithEvents UserGroupControl As GartaNia.Client.UserInterface.User.UserGroupControl
    Private WithEvents PublishedByTypeLabelX As DevComponents.DotNetBar.LabelX
    Private WithEvents PublishedByComboBoxEx As GartaNia.Client.UI.Controls.ComboBox
    Private WithEvents PublishedByLabelX As DevComponents.DotNetBar.LabelX
    Private WithEvents PublishedByTypeComboBoxEx As GartaNia.Client.UI.Controls.ComboBox
    Private WithEvents EmailTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX
End Class
End Namespace
