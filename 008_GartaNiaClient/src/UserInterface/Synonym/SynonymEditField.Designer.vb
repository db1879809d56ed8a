Namespace UserInterface.Synonym
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SynonymEditField
    Inherits GartaNia.Client.UserInterface.BaseClasses.GartaNiaObjectDocumentBase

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
        Me.WordTextBox = New GartaNia.Client.Controls.TextBoxTrim
        Me.WordLabel = New System.Windows.Forms.Label
        Me.RelatedSynonymsLabel = New System.Windows.Forms.Label
        Me.RelatedSynonymsEditor = New GartaNia.Client.RelatedSynonyms
        Me.RibbonBar1 = New DevComponents.DotNetBar.RibbonBar
        Me.ExitButton = New DevComponents.DotNetBar.ButtonItem
        Me.SaveButton = New DevComponents.DotNetBar.ButtonItem
        Me.SuspendLayout()
        '
        'DocumentBaseTopPanel
        '
        Me.DocumentBaseTopPanel.Caption = "Override Property TopPanelTitle"
        Me.DocumentBaseTopPanel.Image = Nothing
        Me.DocumentBaseTopPanel.Size = New System.Drawing.Size(521, 67)
        Me.DocumentBaseTopPanel.SubCaption = "Override Property TopPanelSubTitle"
        '
        'WordTextBox
        '
        Me.WordTextBox.Border.Class = "TextBoxBorder"
        Me.WordTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WordTextBox.ErrorProviderControl = Me.WordTextBox
        Me.WordTextBox.IsMandatory = True
        Me.WordTextBox.Location = New System.Drawing.Point(177, 106)
        Me.WordTextBox.Name = "WordTextBox"
        Me.WordTextBox.Size = New System.Drawing.Size(308, 20)
        Me.WordTextBox.TabIndex = 2
        Me.WordTextBox.UserFriendlyName = Nothing
        '
        'WordLabel
        '
        Me.WordLabel.AutoSize = True
        Me.WordLabel.Location = New System.Drawing.Point(24, 109)
        Me.WordLabel.Name = "WordLabel"
        Me.WordLabel.Size = New System.Drawing.Size(35, 13)
        Me.WordLabel.TabIndex = 9
        Me.WordLabel.Text = "Name"
        '
        'RelatedSynonymsLabel
        '
        Me.RelatedSynonymsLabel.AutoSize = True
        Me.RelatedSynonymsLabel.Location = New System.Drawing.Point(24, 153)
        Me.RelatedSynonymsLabel.Name = "RelatedSynonymsLabel"
        Me.RelatedSynonymsLabel.Size = New System.Drawing.Size(93, 13)
        Me.RelatedSynonymsLabel.TabIndex = 10
        Me.RelatedSynonymsLabel.Text = "Related synonyms"
        '
        'RelatedSynonymsEditor
        '
        Me.RelatedSynonymsEditor.Location = New System.Drawing.Point(177, 153)
        Me.RelatedSynonymsEditor.Name = "RelatedSynonymsEditor"
        Me.RelatedSynonymsEditor.Size = New System.Drawing.Size(308, 228)
        Me.RelatedSynonymsEditor.TabIndex = 11
        '
        'RibbonBar1
        '
        Me.RibbonBar1.AutoOverflowEnabled = True
        Me.RibbonBar1.BackgroundMouseOverStyle.Class = ""
        Me.RibbonBar1.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.BackgroundStyle.Class = ""
        Me.RibbonBar1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.ContainerControlProcessDialogKey = True
        Me.RibbonBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.RibbonBar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SaveButton, Me.ExitButton})
        Me.RibbonBar1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBar1.Location = New System.Drawing.Point(0, 67)
        Me.RibbonBar1.Name = "RibbonBar1"
        Me.RibbonBar1.Size = New System.Drawing.Size(521, 27)
        Me.RibbonBar1.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.RibbonBar1.TabIndex = 12
        Me.RibbonBar1.Text = "RibbonBar1"
        Me.RibbonBar1.TitleStyle.Class = ""
        Me.RibbonBar1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.TitleStyleMouseOver.Class = ""
        Me.RibbonBar1.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.TitleVisible = False
        '
        'ExitButton
        '
        Me.ExitButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ExitButton.Image = Global.GartaNia.Client.My.Resources.Resources.Cancel_16x16
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.SubItemsExpandWidth = 14
        Me.ExitButton.Text = "!Cancel"
        '
        'SaveButton
        '
        Me.SaveButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SaveButton.Image = Global.GartaNia.Client.My.Resources.Resources.Save_16x16
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlS)
        Me.SaveButton.SubItemsExpandWidth = 14
        Me.SaveButton.Text = "!Save"
        '
        'SynonymEditField
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.RibbonBar1)
        Me.Controls.Add(Me.RelatedSynonymsEditor)
        Me.Controls.Add(Me.RelatedSynonymsLabel)
        Me.Controls.Add(Me.WordLabel)
        Me.Controls.Add(Me.WordTextBox)
        Me.Name = "SynonymEditField"
        Me.Size = New System.Drawing.Size(521, 406)
        Me.Controls.SetChildIndex(Me.WordTextBox, 0)
        Me.Controls.SetChildIndex(Me.DocumentBaseTopPanel, 0)
        Me.Controls.SetChildIndex(Me.WordLabel, 0)
        Me.Controls.SetChildIndex(Me.RelatedSynonymsLabel, 0)
        Me.Controls.SetChildIndex(Me.RelatedSynonymsEditor, 0)
        Me.Controls.SetChildIndex(Me.RibbonBar1, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents WordTextBox As GartaNia.Client.Controls.TextBoxTrim
    Friend WithEvents WordLabel As System.Windows.Forms.Label
    Friend WithEvents RelatedSynonymsLabel As System.Windows.Forms.Label
    Friend WithEvents RelatedSynonymsEditor As GartaNia.Client.RelatedSynonyms
    Friend WithEvents RibbonBar1 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ExitButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SaveButton As DevComponents.DotNetBar.ButtonItem

End Class
End Namespace
