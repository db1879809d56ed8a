<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailInformationForm
    Inherits DevComponents.DotNetBar.Office2007Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EmailInformationForm))
        Me.FoundTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.CaseNameInfoLabelX = New DevComponents.DotNetBar.LabelX()
        Me.CaseNameLabelX = New DevComponents.DotNetBar.LabelX()
        Me.ArchivedLabelX = New DevComponents.DotNetBar.LabelX()
        Me.ArchivedByLabelX = New DevComponents.DotNetBar.LabelX()
        Me.CaseNumberLabelX = New DevComponents.DotNetBar.LabelX()
        Me.ArchivedInfoLabelX = New DevComponents.DotNetBar.LabelX()
        Me.ArchivedByInfoLabelX = New DevComponents.DotNetBar.LabelX()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.OKButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.ViewInGartaNiaLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.CaseNumberInfoTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.MainTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.NotFoundTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK2ButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.NotArchivedLabelX = New DevComponents.DotNetBar.LabelX()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.FoundTableLayoutPanel.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.MainTableLayoutPanel.SuspendLayout()
        Me.NotFoundTableLayoutPanel.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FoundTableLayoutPanel
        '
        Me.FoundTableLayoutPanel.ColumnCount = 4
        Me.FoundTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 43.0!))
        Me.FoundTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FoundTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FoundTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 43.0!))
        Me.FoundTableLayoutPanel.Controls.Add(Me.CaseNameInfoLabelX, 2, 1)
        Me.FoundTableLayoutPanel.Controls.Add(Me.CaseNameLabelX, 1, 1)
        Me.FoundTableLayoutPanel.Controls.Add(Me.ArchivedLabelX, 1, 2)
        Me.FoundTableLayoutPanel.Controls.Add(Me.ArchivedByLabelX, 1, 3)
        Me.FoundTableLayoutPanel.Controls.Add(Me.CaseNumberLabelX, 1, 4)
        Me.FoundTableLayoutPanel.Controls.Add(Me.ArchivedInfoLabelX, 2, 2)
        Me.FoundTableLayoutPanel.Controls.Add(Me.ArchivedByInfoLabelX, 2, 3)
        Me.FoundTableLayoutPanel.Controls.Add(Me.TableLayoutPanel2, 1, 5)
        Me.FoundTableLayoutPanel.Controls.Add(Me.CaseNumberInfoTextBoxX, 2, 4)
        Me.FoundTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.FoundTableLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.FoundTableLayoutPanel.Name = "FoundTableLayoutPanel"
        Me.FoundTableLayoutPanel.RowCount = 7
        Me.FoundTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.FoundTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.FoundTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.FoundTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.FoundTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FoundTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FoundTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5.0!))
        Me.FoundTableLayoutPanel.Size = New System.Drawing.Size(324, 171)
        Me.FoundTableLayoutPanel.TabIndex = 8
        '
        'CaseNameInfoLabelX
        '
        Me.CaseNameInfoLabelX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CaseNameInfoLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CaseNameInfoLabelX.Location = New System.Drawing.Point(130, 18)
        Me.CaseNameInfoLabelX.Name = "CaseNameInfoLabelX"
        Me.CaseNameInfoLabelX.Size = New System.Drawing.Size(148, 18)
        Me.CaseNameInfoLabelX.TabIndex = 10
        Me.CaseNameInfoLabelX.Text = "Case name info"
        '
        'CaseNameLabelX
        '
        Me.CaseNameLabelX.AutoSize = True
        Me.CaseNameLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CaseNameLabelX.Location = New System.Drawing.Point(46, 18)
        Me.CaseNameLabelX.Name = "CaseNameLabelX"
        Me.CaseNameLabelX.Size = New System.Drawing.Size(66, 18)
        Me.CaseNameLabelX.TabIndex = 9
        Me.CaseNameLabelX.Text = "!Case name:"
        '
        'ArchivedLabelX
        '
        Me.ArchivedLabelX.AutoSize = True
        Me.ArchivedLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ArchivedLabelX.Location = New System.Drawing.Point(46, 42)
        Me.ArchivedLabelX.Name = "ArchivedLabelX"
        Me.ArchivedLabelX.Size = New System.Drawing.Size(55, 18)
        Me.ArchivedLabelX.TabIndex = 0
        Me.ArchivedLabelX.Text = "!Archived:"
        '
        'ArchivedByLabelX
        '
        Me.ArchivedByLabelX.AutoSize = True
        Me.ArchivedByLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ArchivedByLabelX.Location = New System.Drawing.Point(46, 66)
        Me.ArchivedByLabelX.Name = "ArchivedByLabelX"
        Me.ArchivedByLabelX.Size = New System.Drawing.Size(71, 18)
        Me.ArchivedByLabelX.TabIndex = 1
        Me.ArchivedByLabelX.Text = "!Archived by:"
        '
        'CaseNumberLabelX
        '
        Me.CaseNumberLabelX.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CaseNumberLabelX.AutoSize = True
        Me.CaseNumberLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CaseNumberLabelX.Location = New System.Drawing.Point(46, 92)
        Me.CaseNumberLabelX.Name = "CaseNumberLabelX"
        Me.CaseNumberLabelX.Size = New System.Drawing.Size(78, 18)
        Me.CaseNumberLabelX.TabIndex = 2
        Me.CaseNumberLabelX.Text = "!Case number:"
        '
        'ArchivedInfoLabelX
        '
        Me.ArchivedInfoLabelX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ArchivedInfoLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ArchivedInfoLabelX.Location = New System.Drawing.Point(130, 42)
        Me.ArchivedInfoLabelX.Name = "ArchivedInfoLabelX"
        Me.ArchivedInfoLabelX.Size = New System.Drawing.Size(148, 18)
        Me.ArchivedInfoLabelX.TabIndex = 3
        Me.ArchivedInfoLabelX.Text = "Archived info"
        '
        'ArchivedByInfoLabelX
        '
        Me.ArchivedByInfoLabelX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ArchivedByInfoLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ArchivedByInfoLabelX.Location = New System.Drawing.Point(130, 66)
        Me.ArchivedByInfoLabelX.Name = "ArchivedByInfoLabelX"
        Me.ArchivedByInfoLabelX.Size = New System.Drawing.Size(148, 18)
        Me.ArchivedByInfoLabelX.TabIndex = 4
        Me.ArchivedByInfoLabelX.Text = "Archived by info"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.FoundTableLayoutPanel.SetColumnSpan(Me.TableLayoutPanel2, 3)
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.OKButtonX, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.ViewInGartaNiaLinkLabel, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(43, 129)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0, 13, 0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(281, 30)
        Me.TableLayoutPanel2.TabIndex = 8
        '
        'OKButtonX
        '
        Me.OKButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OKButtonX.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.OKButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.OKButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OKButtonX.Location = New System.Drawing.Point(190, 3)
        Me.OKButtonX.Margin = New System.Windows.Forms.Padding(3, 3, 23, 3)
        Me.OKButtonX.Name = "OKButtonX"
        Me.OKButtonX.Size = New System.Drawing.Size(68, 24)
        Me.OKButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.OKButtonX.TabIndex = 7
        Me.OKButtonX.TabStop = False
        Me.OKButtonX.Text = "!OK"
        '
        'ViewInGartaNiaLinkLabel
        '
        Me.ViewInGartaNiaLinkLabel.ActiveLinkColor = System.Drawing.Color.Maroon
        Me.ViewInGartaNiaLinkLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ViewInGartaNiaLinkLabel.AutoSize = True
        Me.ViewInGartaNiaLinkLabel.LinkColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.ViewInGartaNiaLinkLabel.Location = New System.Drawing.Point(0, 7)
        Me.ViewInGartaNiaLinkLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ViewInGartaNiaLinkLabel.Name = "ViewInGartaNiaLinkLabel"
        Me.ViewInGartaNiaLinkLabel.Size = New System.Drawing.Size(105, 15)
        Me.ViewInGartaNiaLinkLabel.TabIndex = 8
        Me.ViewInGartaNiaLinkLabel.TabStop = True
        Me.ViewInGartaNiaLinkLabel.Text = "!View in GartaNia"
        '
        'CaseNumberInfoTextBoxX
        '
        Me.CaseNumberInfoTextBoxX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.CaseNumberInfoTextBoxX.Border.Class = "TextBoxBorder"
        Me.CaseNumberInfoTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CaseNumberInfoTextBoxX.ButtonCustom.Image = My.Resources.Resources.Copy_16x16
        Me.CaseNumberInfoTextBoxX.ButtonCustom.Tooltip = "!Copy to clipboard"
        Me.CaseNumberInfoTextBoxX.Location = New System.Drawing.Point(130, 90)
        Me.CaseNumberInfoTextBoxX.Name = "CaseNumberInfoTextBoxX"
        Me.CaseNumberInfoTextBoxX.PreventEnterBeep = True
        Me.CaseNumberInfoTextBoxX.ReadOnly = True
        Me.CaseNumberInfoTextBoxX.Size = New System.Drawing.Size(148, 23)
        Me.CaseNumberInfoTextBoxX.TabIndex = 0
        '
        'MainTableLayoutPanel
        '
        Me.MainTableLayoutPanel.AutoSize = True
        Me.MainTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MainTableLayoutPanel.ColumnCount = 2
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MainTableLayoutPanel.Controls.Add(Me.NotFoundTableLayoutPanel, 1, 0)
        Me.MainTableLayoutPanel.Controls.Add(Me.FoundTableLayoutPanel, 0, 0)
        Me.MainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainTableLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.MainTableLayoutPanel.Name = "MainTableLayoutPanel"
        Me.MainTableLayoutPanel.RowCount = 1
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainTableLayoutPanel.Size = New System.Drawing.Size(656, 171)
        Me.MainTableLayoutPanel.TabIndex = 9
        '
        'NotFoundTableLayoutPanel
        '
        Me.NotFoundTableLayoutPanel.ColumnCount = 4
        Me.NotFoundTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.NotFoundTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.NotFoundTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.NotFoundTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.NotFoundTableLayoutPanel.Controls.Add(Me.TableLayoutPanel6, 1, 2)
        Me.NotFoundTableLayoutPanel.Controls.Add(Me.NotArchivedLabelX, 2, 1)
        Me.NotFoundTableLayoutPanel.Controls.Add(Me.PictureBox1, 1, 1)
        Me.NotFoundTableLayoutPanel.Location = New System.Drawing.Point(324, 0)
        Me.NotFoundTableLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.NotFoundTableLayoutPanel.Name = "NotFoundTableLayoutPanel"
        Me.NotFoundTableLayoutPanel.RowCount = 4
        Me.NotFoundTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.NotFoundTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.NotFoundTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.NotFoundTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5.0!))
        Me.NotFoundTableLayoutPanel.Size = New System.Drawing.Size(332, 94)
        Me.NotFoundTableLayoutPanel.TabIndex = 9
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 1
        Me.NotFoundTableLayoutPanel.SetColumnSpan(Me.TableLayoutPanel6, 2)
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.OK2ButtonX, 0, 0)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(20, 52)
        Me.TableLayoutPanel6.Margin = New System.Windows.Forms.Padding(0, 13, 0, 0)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 1
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(292, 30)
        Me.TableLayoutPanel6.TabIndex = 8
        '
        'OK2ButtonX
        '
        Me.OK2ButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OK2ButtonX.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK2ButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.OK2ButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OK2ButtonX.Location = New System.Drawing.Point(112, 3)
        Me.OK2ButtonX.Name = "OK2ButtonX"
        Me.OK2ButtonX.Size = New System.Drawing.Size(68, 24)
        Me.OK2ButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.OK2ButtonX.TabIndex = 7
        Me.OK2ButtonX.TabStop = False
        Me.OK2ButtonX.Text = "!OK"
        '
        'NotArchivedLabelX
        '
        Me.NotArchivedLabelX.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.NotArchivedLabelX.AutoSize = True
        Me.NotArchivedLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.NotArchivedLabelX.Location = New System.Drawing.Point(45, 18)
        Me.NotArchivedLabelX.Name = "NotArchivedLabelX"
        Me.NotArchivedLabelX.Size = New System.Drawing.Size(191, 18)
        Me.NotArchivedLabelX.TabIndex = 9
        Me.NotArchivedLabelX.Text = "!This email hasn't been archived yet"
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackgroundImage = My.Resources.Resources.Info_16x16
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox1.Location = New System.Drawing.Point(23, 18)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 18)
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        '
        'EmailInformationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CancelButton = Me.OKButtonX
        Me.ClientSize = New System.Drawing.Size(656, 171)
        Me.Controls.Add(Me.MainTableLayoutPanel)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EmailInformationForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "!Email information"
        Me.FoundTableLayoutPanel.ResumeLayout(False)
        Me.FoundTableLayoutPanel.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.MainTableLayoutPanel.ResumeLayout(False)
        Me.NotFoundTableLayoutPanel.ResumeLayout(False)
        Me.NotFoundTableLayoutPanel.PerformLayout()
        Me.TableLayoutPanel6.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FoundTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ArchivedLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents ArchivedByLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents CaseNumberLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents ArchivedInfoLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents ArchivedByInfoLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents OKButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ViewInGartaNiaLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents CaseNameInfoLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents CaseNameLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents MainTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents NotFoundTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents NotArchivedLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents OK2ButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents CaseNumberInfoTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX
End Class
