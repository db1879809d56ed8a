<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InstanceFilterControl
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
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.WorkflowBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.FilterTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.CompletedLabelX = New DevComponents.DotNetBar.LabelX()
        Me.TableIdLabelX = New DevComponents.DotNetBar.LabelX()
        Me.TableIdComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.StateLabelX = New DevComponents.DotNetBar.LabelX()
        Me.StateComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.WorkflowComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.WorkflowLabelX = New DevComponents.DotNetBar.LabelX()
        Me.StartedDateFilterControl = New GartaNia.Client.UserInterface.Forms.ExternalPublish.DateFilterControl()
        Me.StartedLabelX = New DevComponents.DotNetBar.LabelX()
        Me.CompletedDateFilterControl = New GartaNia.Client.UserInterface.Forms.ExternalPublish.DateFilterControl()
        Me.SearchButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.ScrollPanelEx = New DevComponents.DotNetBar.PanelEx()
        Me.WorkflowGridIncrementalSearch = New GartaNia.Client.UserInterface.General.GridIncrementalSearch(Me.components)
        Me.InfoLabelX = New DevComponents.DotNetBar.LabelX()
        Me.InfoPictureBox = New System.Windows.Forms.PictureBox()
        CType(Me.WorkflowBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FilterTableLayoutPanel.SuspendLayout()
        Me.ScrollPanelEx.SuspendLayout()
        CType(Me.InfoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FilterTableLayoutPanel
        '
        Me.FilterTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FilterTableLayoutPanel.ColumnCount = 2
        Me.FilterTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FilterTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FilterTableLayoutPanel.Controls.Add(Me.CompletedLabelX, 0, 5)
        Me.FilterTableLayoutPanel.Controls.Add(Me.TableIdLabelX, 0, 0)
        Me.FilterTableLayoutPanel.Controls.Add(Me.TableIdComboBoxEx, 1, 0)
        Me.FilterTableLayoutPanel.Controls.Add(Me.StateLabelX, 0, 1)
        Me.FilterTableLayoutPanel.Controls.Add(Me.StateComboBoxEx, 1, 1)
        Me.FilterTableLayoutPanel.Controls.Add(Me.WorkflowComboBoxEx, 1, 2)
        Me.FilterTableLayoutPanel.Controls.Add(Me.WorkflowLabelX, 0, 2)
        Me.FilterTableLayoutPanel.Controls.Add(Me.StartedDateFilterControl, 0, 4)
        Me.FilterTableLayoutPanel.Controls.Add(Me.StartedLabelX, 0, 3)
        Me.FilterTableLayoutPanel.Controls.Add(Me.CompletedDateFilterControl, 0, 6)
        Me.FilterTableLayoutPanel.Controls.Add(Me.SearchButtonX, 1, 7)
        Me.FilterTableLayoutPanel.Controls.Add(Me.InfoLabelX, 1, 8)
        Me.FilterTableLayoutPanel.Controls.Add(Me.InfoPictureBox, 0, 8)
        Me.FilterTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.FilterTableLayoutPanel.MinimumSize = New System.Drawing.Size(253, 273)
        Me.FilterTableLayoutPanel.Name = "FilterTableLayoutPanel"
        Me.FilterTableLayoutPanel.RowCount = 10
        Me.FilterTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FilterTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FilterTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FilterTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FilterTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FilterTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FilterTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FilterTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FilterTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.FilterTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FilterTableLayoutPanel.Size = New System.Drawing.Size(288, 378)
        Me.FilterTableLayoutPanel.TabIndex = 0
        '
        'CompletedLabelX
        '
        Me.CompletedLabelX.AutoSize = True
        Me.CompletedLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.[Square]
        Me.CompletedLabelX.Location = New System.Drawing.Point(3, 172)
        Me.CompletedLabelX.Name = "CompletedLabelX"
        Me.CompletedLabelX.Size = New System.Drawing.Size(61, 18)
        Me.CompletedLabelX.TabIndex = 8
        Me.CompletedLabelX.Text = "Completed"
        '
        'TableIdLabelX
        '
        Me.TableIdLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.[Square]
        Me.TableIdLabelX.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableIdLabelX.Location = New System.Drawing.Point(3, 3)
        Me.TableIdLabelX.Name = "TableIdLabelX"
        Me.TableIdLabelX.Size = New System.Drawing.Size(61, 18)
        Me.TableIdLabelX.TabIndex = 0
        Me.TableIdLabelX.Text = "Table Id"
        '
        'TableIdComboBoxEx
        '
        Me.TableIdComboBoxEx.CanRaiseEventsOverride = False
        Me.TableIdComboBoxEx.DisplayMember = "Text"
        Me.TableIdComboBoxEx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableIdComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.TableIdComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TableIdComboBoxEx.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TableIdComboBoxEx.FormattingEnabled = True
        Me.TableIdComboBoxEx.Images = Nothing
        Me.TableIdComboBoxEx.IsMirrorField = False
        Me.TableIdComboBoxEx.ItemHeight = 18
        Me.TableIdComboBoxEx.Location = New System.Drawing.Point(70, 3)
        Me.TableIdComboBoxEx.Name = "TableIdComboBoxEx"
        Me.TableIdComboBoxEx.ParentComboBox = Nothing
        Me.TableIdComboBoxEx.ParentTabControlPanel = Nothing
        Me.TableIdComboBoxEx.ReadOnly = False
        Me.TableIdComboBoxEx.RestoreItemsOnSelectedIndexChanged = False
        Me.TableIdComboBoxEx.SelectedValueString = ""
        Me.TableIdComboBoxEx.Size = New System.Drawing.Size(215, 24)
        Me.TableIdComboBoxEx.SupportSearch = False
        Me.TableIdComboBoxEx.SuppressWndProc = False
        Me.TableIdComboBoxEx.TabIndex = 1
        Me.TableIdComboBoxEx.TextForReadOnlyControlWithoutItems = ""
        '
        'StateLabelX
        '
        Me.StateLabelX.AutoSize = True
        Me.StateLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.[Square]
        Me.StateLabelX.Location = New System.Drawing.Point(3, 33)
        Me.StateLabelX.Name = "StateLabelX"
        Me.StateLabelX.Size = New System.Drawing.Size(29, 18)
        Me.StateLabelX.TabIndex = 2
        Me.StateLabelX.Text = "State"
        '
        'StateComboBoxEx
        '
        Me.StateComboBoxEx.CanRaiseEventsOverride = False
        Me.StateComboBoxEx.DisplayMember = "Text"
        Me.StateComboBoxEx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StateComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.StateComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StateComboBoxEx.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StateComboBoxEx.FormattingEnabled = True
        Me.StateComboBoxEx.Images = Nothing
        Me.StateComboBoxEx.IsMirrorField = False
        Me.StateComboBoxEx.ItemHeight = 18
        Me.StateComboBoxEx.Location = New System.Drawing.Point(70, 33)
        Me.StateComboBoxEx.Name = "StateComboBoxEx"
        Me.StateComboBoxEx.ParentComboBox = Nothing
        Me.StateComboBoxEx.ParentTabControlPanel = Nothing
        Me.StateComboBoxEx.ReadOnly = False
        Me.StateComboBoxEx.RestoreItemsOnSelectedIndexChanged = False
        Me.StateComboBoxEx.SelectedValueString = ""
        Me.StateComboBoxEx.Size = New System.Drawing.Size(215, 24)
        Me.StateComboBoxEx.SupportSearch = False
        Me.StateComboBoxEx.SuppressWndProc = False
        Me.StateComboBoxEx.TabIndex = 3
        Me.StateComboBoxEx.TextForReadOnlyControlWithoutItems = ""
        '
        'WorkflowComboBoxEx
        '
        Me.WorkflowComboBoxEx.CanRaiseEventsOverride = False
        Me.WorkflowComboBoxEx.DisplayMember = "Text"
        Me.WorkflowComboBoxEx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WorkflowComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.WorkflowComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WorkflowComboBoxEx.Enabled = False
        Me.WorkflowComboBoxEx.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WorkflowComboBoxEx.FormattingEnabled = True
        Me.WorkflowComboBoxEx.Images = Nothing
        Me.WorkflowComboBoxEx.IsMirrorField = False
        Me.WorkflowComboBoxEx.ItemHeight = 18
        Me.WorkflowComboBoxEx.Location = New System.Drawing.Point(70, 63)
        Me.WorkflowComboBoxEx.Name = "WorkflowComboBoxEx"
        Me.WorkflowComboBoxEx.ParentComboBox = Nothing
        Me.WorkflowComboBoxEx.ParentTabControlPanel = Nothing
        Me.WorkflowComboBoxEx.ReadOnly = False
        Me.WorkflowComboBoxEx.RestoreItemsOnSelectedIndexChanged = False
        Me.WorkflowComboBoxEx.SelectedValueString = ""
        Me.WorkflowComboBoxEx.Size = New System.Drawing.Size(215, 24)
        Me.WorkflowComboBoxEx.SupportSearch = False
        Me.WorkflowComboBoxEx.SuppressWndProc = False
        Me.WorkflowComboBoxEx.TabIndex = 4
        Me.WorkflowComboBoxEx.TextForReadOnlyControlWithoutItems = ""
        '
        'WorkflowLabelX
        '
        Me.WorkflowLabelX.AutoSize = True
        Me.WorkflowLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.[Square]
        Me.WorkflowLabelX.Location = New System.Drawing.Point(3, 63)
        Me.WorkflowLabelX.Name = "WorkflowLabelX"
        Me.WorkflowLabelX.Size = New System.Drawing.Size(53, 18)
        Me.WorkflowLabelX.TabIndex = 5
        Me.WorkflowLabelX.Text = "Workflow"
        '
        'StartedDateFilterControl
        '
        Me.StartedDateFilterControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.StartedDateFilterControl.BackColor = System.Drawing.Color.Transparent
        Me.FilterTableLayoutPanel.SetColumnSpan(Me.StartedDateFilterControl, 2)
        Me.StartedDateFilterControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StartedDateFilterControl.Location = New System.Drawing.Point(3, 114)
        Me.StartedDateFilterControl.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.StartedDateFilterControl.Name = "StartedDateFilterControl"
        Me.StartedDateFilterControl.Size = New System.Drawing.Size(282, 55)
        Me.StartedDateFilterControl.TabIndex = 6
        '
        'StartedLabelX
        '
        Me.StartedLabelX.AutoSize = True
        Me.StartedLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.[Square]
        Me.StartedLabelX.Location = New System.Drawing.Point(3, 93)
        Me.StartedLabelX.Name = "StartedLabelX"
        Me.StartedLabelX.Size = New System.Drawing.Size(41, 18)
        Me.StartedLabelX.TabIndex = 7
        Me.StartedLabelX.Text = "Started"
        '
        'CompletedDateFilterControl
        '
        Me.CompletedDateFilterControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CompletedDateFilterControl.BackColor = System.Drawing.Color.Transparent
        Me.FilterTableLayoutPanel.SetColumnSpan(Me.CompletedDateFilterControl, 2)
        Me.CompletedDateFilterControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CompletedDateFilterControl.Location = New System.Drawing.Point(3, 193)
        Me.CompletedDateFilterControl.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.CompletedDateFilterControl.Name = "CompletedDateFilterControl"
        Me.CompletedDateFilterControl.Size = New System.Drawing.Size(282, 55)
        Me.CompletedDateFilterControl.TabIndex = 9
        '
        'SearchButtonX
        '
        Me.SearchButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.SearchButtonX.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SearchButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.SearchButtonX.Dock = System.Windows.Forms.DockStyle.Right
        Me.SearchButtonX.Location = New System.Drawing.Point(210, 251)
        Me.SearchButtonX.Name = "SearchButtonX"
        Me.SearchButtonX.Size = New System.Drawing.Size(75, 24)
        Me.SearchButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SearchButtonX.TabIndex = 10
        Me.SearchButtonX.Text = "Search"
        '
        'ScrollPanelEx
        '
        Me.ScrollPanelEx.AutoScroll = True
        Me.ScrollPanelEx.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ScrollPanelEx.CanvasColor = System.Drawing.Color.Transparent
        Me.ScrollPanelEx.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ScrollPanelEx.Controls.Add(Me.FilterTableLayoutPanel)
        Me.ScrollPanelEx.DisabledBackColor = System.Drawing.Color.Empty
        Me.ScrollPanelEx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScrollPanelEx.Location = New System.Drawing.Point(0, 0)
        Me.ScrollPanelEx.Margin = New System.Windows.Forms.Padding(0)
        Me.ScrollPanelEx.Name = "ScrollPanelEx"
        Me.ScrollPanelEx.Size = New System.Drawing.Size(298, 378)
        Me.ScrollPanelEx.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.ScrollPanelEx.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ScrollPanelEx.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.ScrollPanelEx.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.ScrollPanelEx.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ScrollPanelEx.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.ScrollPanelEx.Style.GradientAngle = 90
        Me.ScrollPanelEx.TabIndex = 1
        '
        'WorkflowGridIncrementalSearch
        '
        Me.WorkflowGridIncrementalSearch.ColumnName = "NameDataGridViewTextBoxColumn"
        Me.WorkflowGridIncrementalSearch.Grid = Nothing
        '
        'InfoLabelX
        '
        Me.InfoLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.[Square]
        Me.InfoLabelX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InfoLabelX.Location = New System.Drawing.Point(70, 281)
        Me.InfoLabelX.Name = "InfoLabelX"
        Me.InfoLabelX.Size = New System.Drawing.Size(215, 34)
        Me.InfoLabelX.TabIndex = 11
        Me.InfoLabelX.Text = "Only first {0} items are displayed. Please use filter further options"
        Me.InfoLabelX.Visible = False
        Me.InfoLabelX.WordWrap = True
        '
        'InfoPictureBox
        '
        Me.InfoPictureBox.Image = My.Resources.Resources.Info_32x32
        Me.InfoPictureBox.Location = New System.Drawing.Point(3, 281)
        Me.InfoPictureBox.MaximumSize = New System.Drawing.Size(45, 35)
        Me.InfoPictureBox.Name = "InfoPictureBox"
        Me.InfoPictureBox.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.InfoPictureBox.Size = New System.Drawing.Size(45, 34)
        Me.InfoPictureBox.TabIndex = 12
        Me.InfoPictureBox.TabStop = False
        Me.InfoPictureBox.Visible = False
        '
        'InstanceFilterControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.ScrollPanelEx)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "InstanceFilterControl"
        Me.Size = New System.Drawing.Size(298, 378)
        CType(Me.WorkflowBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FilterTableLayoutPanel.ResumeLayout(False)
        Me.FilterTableLayoutPanel.PerformLayout()
        Me.ScrollPanelEx.ResumeLayout(False)
        CType(Me.InfoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents WorkflowGridIncrementalSearch As GartaNia.Client.UserInterface.General.GridIncrementalSearch
    Friend WithEvents WorkflowBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents FilterTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents StartedDateFilterControl As GartaNia.Client.UserInterface.Forms.ExternalPublish.DateFilterControl
    Friend WithEvents CompletedDateFilterControl As GartaNia.Client.UserInterface.Forms.ExternalPublish.DateFilterControl
    Private WithEvents TableIdLabelX As DevComponents.DotNetBar.LabelX
    Private WithEvents TableIdComboBoxEx As GartaNia.Client.UI.Controls.ComboBox
    Private WithEvents StateLabelX As DevComponents.DotNetBar.LabelX
    Private WithEvents StateComboBoxEx As GartaNia.Client.UI.Controls.ComboBox
    Private WithEvents WorkflowComboBoxEx As GartaNia.Client.UI.Controls.ComboBox
    Private WithEvents WorkflowLabelX As DevComponents.DotNetBar.LabelX
    Private WithEvents CompletedLabelX As DevComponents.DotNetBar.LabelX
    Private WithEvents StartedLabelX As DevComponents.DotNetBar.LabelX
    Private WithEvents SearchButtonX As DevComponents.DotNetBar.ButtonX
    Private WithEvents ScrollPanelEx As DevComponents.DotNetBar.PanelEx
    Friend WithEvents InfoLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents InfoPictureBox As PictureBox
End Class
