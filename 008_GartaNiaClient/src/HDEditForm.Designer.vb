<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HDEditForm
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
        Me.SaveButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.CloseButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.SettingTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.AttentionLabelX = New DevComponents.DotNetBar.LabelX()
        Me.SettingLabelX = New DevComponents.DotNetBar.LabelX()
        Me.BrowseButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.HDFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.PathErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        DirectCast(Me.PathErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainDotNetBar
        '
        Me.MainDotNetBar.AutoOverflowEnabled = True
        Me.MainDotNetBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainDotNetBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainDotNetBar.ContainerControlProcessDialogKey = True
        Me.MainDotNetBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainDotNetBar.DragDropSupport = True
        Me.MainDotNetBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SaveButtonItem, Me.CloseButtonItem})
        Me.MainDotNetBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.MainDotNetBar.Location = New System.Drawing.Point(0, 0)
        Me.MainDotNetBar.Name = "MainDotNetBar"
        Me.MainDotNetBar.Size = New System.Drawing.Size(574, 27)
        Me.MainDotNetBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.MainDotNetBar.TabIndex = 0
        Me.MainDotNetBar.Text = "RibbonBar1"
        Me.MainDotNetBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainDotNetBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainDotNetBar.TitleVisible = False
        '
        'SaveButtonItem
        '
        Me.SaveButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SaveButtonItem.Image = My.Resources.Resources.Save_16x16
        Me.SaveButtonItem.Name = "SaveButtonItem"
        Me.SaveButtonItem.Text = "Save"
        '
        'CloseButtonItem
        '
        Me.CloseButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CloseButtonItem.Image = My.Resources.Resources.Cancel_16x16
        Me.CloseButtonItem.Name = "CloseButtonItem"
        Me.CloseButtonItem.Text = "Cancel"
        '
        'SettingTextBoxX
        '
        '
        '
        '
        Me.SettingTextBoxX.Border.Class = "TextBoxBorder"
        Me.SettingTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SettingTextBoxX.Location = New System.Drawing.Point(140, 31)
        Me.SettingTextBoxX.Name = "SettingTextBoxX"
        Me.SettingTextBoxX.Size = New System.Drawing.Size(319, 23)
        Me.SettingTextBoxX.TabIndex = 1
        '
        'AttentionLabelX
        '
        Me.AttentionLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.AttentionLabelX.BackgroundStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.AttentionLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AttentionLabelX.Location = New System.Drawing.Point(12, 57)
        Me.AttentionLabelX.Name = "AttentionLabelX"
        Me.AttentionLabelX.Size = New System.Drawing.Size(468, 23)
        Me.AttentionLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.AttentionLabelX.TabIndex = 2
        Me.AttentionLabelX.Text = "To assign different folder to different users tag [account] should be used"
        '
        'SettingLabelX
        '
        Me.SettingLabelX.BackColor = System.Drawing.Color.Transparent
        Me.SettingLabelX.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        '
        '
        '
        Me.SettingLabelX.BackgroundStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SettingLabelX.BackgroundStyle.BackgroundImageAlpha = CType(0, Byte)
        Me.SettingLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SettingLabelX.Location = New System.Drawing.Point(12, 28)
        Me.SettingLabelX.Name = "SettingLabelX"
        Me.SettingLabelX.Size = New System.Drawing.Size(122, 23)
        Me.SettingLabelX.TabIndex = 3
        Me.SettingLabelX.Text = "Global setting:"
        '
        'BrowseButtonX
        '
        Me.BrowseButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.BrowseButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.BrowseButtonX.Location = New System.Drawing.Point(487, 31)
        Me.BrowseButtonX.Name = "BrowseButtonX"
        Me.BrowseButtonX.Size = New System.Drawing.Size(75, 23)
        Me.BrowseButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.BrowseButtonX.TabIndex = 4
        Me.BrowseButtonX.Text = "Browse..."
        '
        'PathErrorProvider
        '
        Me.PathErrorProvider.ContainerControl = Me
        '
        'HDEditForm
        '
        Me.ClientSize = New System.Drawing.Size(574, 91)
        Me.Controls.Add(Me.BrowseButtonX)
        Me.Controls.Add(Me.SettingLabelX)
        Me.Controls.Add(Me.AttentionLabelX)
        Me.Controls.Add(Me.SettingTextBoxX)
        Me.Controls.Add(Me.MainDotNetBar)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 116)
        Me.Name = "HDEditForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        DirectCast(Me.PathErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainDotNetBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents CloseButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SaveButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SettingTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents AttentionLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents SettingLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents BrowseButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents HDFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents PathErrorProvider As System.Windows.Forms.ErrorProvider
End Class
