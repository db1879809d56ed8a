Namespace UserInterface.Forms.PerfomanceTest
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PerformanceEvaluationControl
    Inherits GartaNia.Client.UserInterface.BaseClasses.GartaNiaBaseControl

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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PerformanceEvaluationGrid = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.StatusItemPanel = New DevComponents.DotNetBar.ItemPanel()
        Me.ItemsInformationItemContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.CountActiveUsersProgressBarItem = New DevComponents.DotNetBar.ProgressBarItem()
        Me.ConnectMoreUsersAvailabilityLabeltem = New DevComponents.DotNetBar.LabelItem()
        Me.RunTestInfoListBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.DataGridViewProgressColumn1 = New GartaNia.Client.Controls.DataGridColumns.DataGridViewProgressColumn()
        Me.DataGridViewProgressColumn2 = New GartaNia.Client.Controls.DataGridColumns.DataGridViewProgressColumn()
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TestTypeTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TypeOfTestImageColumn = New System.Windows.Forms.DataGridViewImageColumn()
        Me.RunCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TestTypeNameTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CountAtomIterations = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PreviouseTestsCountRuns = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LastDurationTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PreviouseResultTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CurrentResultTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PersentOfCompleteTextBoxColumn = New GartaNia.Client.Controls.DataGridColumns.DataGridViewProgressColumn()
        CType(Me.PerformanceEvaluationGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RunTestInfoListBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PerformanceEvaluationGrid
        '
        Me.PerformanceEvaluationGrid.AllowUserToAddRows = False
        Me.PerformanceEvaluationGrid.AllowUserToDeleteRows = False
        Me.PerformanceEvaluationGrid.AllowUserToResizeRows = False
        Me.PerformanceEvaluationGrid.BackgroundColor = System.Drawing.Color.White
        Me.PerformanceEvaluationGrid.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PerformanceEvaluationGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.PerformanceEvaluationGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PerformanceEvaluationGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TestTypeTextBoxColumn, Me.TypeOfTestImageColumn, Me.RunCheckBoxColumn, Me.TestTypeNameTextBoxColumn, Me.CountAtomIterations, Me.PreviouseTestsCountRuns, Me.LastDurationTextBoxColumn, Me.PreviouseResultTextBoxColumn, Me.CurrentResultTextBoxColumn, Me.PersentOfCompleteTextBoxColumn})
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle16.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PerformanceEvaluationGrid.DefaultCellStyle = DataGridViewCellStyle16
        Me.PerformanceEvaluationGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PerformanceEvaluationGrid.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.PerformanceEvaluationGrid.HighlightSelectedColumnHeaders = False
        Me.PerformanceEvaluationGrid.Location = New System.Drawing.Point(0, 0)
        Me.PerformanceEvaluationGrid.Margin = New System.Windows.Forms.Padding(0)
        Me.PerformanceEvaluationGrid.MultiSelect = False
        Me.PerformanceEvaluationGrid.Name = "PerformanceEvaluationGrid"
        Me.PerformanceEvaluationGrid.PaintEnhancedSelection = False
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PerformanceEvaluationGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle17
        Me.PerformanceEvaluationGrid.RowHeadersVisible = False
        Me.PerformanceEvaluationGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PerformanceEvaluationGrid.Size = New System.Drawing.Size(822, 374)
        Me.PerformanceEvaluationGrid.TabIndex = 0
        '
        'StatusItemPanel
        '
        '
        '
        '
        Me.StatusItemPanel.BackgroundStyle.BackColor = System.Drawing.Color.LightGray
        Me.StatusItemPanel.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.StatusItemPanel.BackgroundStyle.BorderBottomWidth = 1
        Me.StatusItemPanel.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.StatusItemPanel.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.StatusItemPanel.BackgroundStyle.BorderLeftWidth = 1
        Me.StatusItemPanel.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.StatusItemPanel.BackgroundStyle.BorderRightWidth = 1
        Me.StatusItemPanel.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.StatusItemPanel.BackgroundStyle.BorderTopWidth = 1
        Me.StatusItemPanel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.StatusItemPanel.BackgroundStyle.PaddingBottom = 1
        Me.StatusItemPanel.BackgroundStyle.PaddingLeft = 1
        Me.StatusItemPanel.BackgroundStyle.PaddingRight = 1
        Me.StatusItemPanel.BackgroundStyle.PaddingTop = 1
        Me.StatusItemPanel.ContainerControlProcessDialogKey = True
        Me.StatusItemPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StatusItemPanel.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemsInformationItemContainer, Me.CountActiveUsersProgressBarItem, Me.ConnectMoreUsersAvailabilityLabeltem})
        Me.StatusItemPanel.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.StatusItemPanel.Location = New System.Drawing.Point(0, 310)
        Me.StatusItemPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.StatusItemPanel.MaximumSize = New System.Drawing.Size(0, 25)
        Me.StatusItemPanel.MinimumSize = New System.Drawing.Size(0, 25)
        Me.StatusItemPanel.Name = "StatusItemPanel"
        Me.StatusItemPanel.Size = New System.Drawing.Size(0, 25)
        Me.StatusItemPanel.TabIndex = 4
        Me.StatusItemPanel.Text = "ItemPanel1"
        Me.StatusItemPanel.Visible = False
        '
        'ItemsInformationItemContainer
        '
        '
        '
        '
        Me.ItemsInformationItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemsInformationItemContainer.MinimumSize = New System.Drawing.Size(100, 0)
        Me.ItemsInformationItemContainer.Name = "ItemsInformationItemContainer"
        Me.ItemsInformationItemContainer.ResizeItemsToFit = False
        Me.ItemsInformationItemContainer.Text = "sdfsdfsd"
        '
        '
        '
        Me.ItemsInformationItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'CountActiveUsersProgressBarItem
        '
        '
        '
        '
        Me.CountActiveUsersProgressBarItem.BackStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CountActiveUsersProgressBarItem.ChunkColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.CountActiveUsersProgressBarItem.ChunkColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CountActiveUsersProgressBarItem.ChunkGradientAngle = 90.0!
        Me.CountActiveUsersProgressBarItem.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.CountActiveUsersProgressBarItem.Name = "CountActiveUsersProgressBarItem"
        Me.CountActiveUsersProgressBarItem.RecentlyUsed = False
        Me.CountActiveUsersProgressBarItem.TextVisible = True
        Me.CountActiveUsersProgressBarItem.Width = 196
        '
        'ConnectMoreUsersAvailabilityLabeltem
        '
        Me.ConnectMoreUsersAvailabilityLabeltem.Name = "ConnectMoreUsersAvailabilityLabeltem"
        '
        'DataGridViewProgressColumn1
        '
        Me.DataGridViewProgressColumn1.DataPropertyName = "PersentOfComplete"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewProgressColumn1.DefaultCellStyle = DataGridViewCellStyle18
        Me.DataGridViewProgressColumn1.HeaderText = "%"
        Me.DataGridViewProgressColumn1.MinimumWidth = 40
        Me.DataGridViewProgressColumn1.Name = "DataGridViewProgressColumn1"
        Me.DataGridViewProgressColumn1.ProgressBarColor = System.Drawing.Color.Lime
        Me.DataGridViewProgressColumn1.ReadOnly = True
        Me.DataGridViewProgressColumn1.Width = 80
        '
        'DataGridViewProgressColumn2
        '
        Me.DataGridViewProgressColumn2.DataPropertyName = "PersentOfComplete"
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewProgressColumn2.DefaultCellStyle = DataGridViewCellStyle19
        Me.DataGridViewProgressColumn2.HeaderText = "%"
        Me.DataGridViewProgressColumn2.MinimumWidth = 40
        Me.DataGridViewProgressColumn2.Name = "DataGridViewProgressColumn2"
        Me.DataGridViewProgressColumn2.ProgressBarColor = System.Drawing.Color.Lime
        Me.DataGridViewProgressColumn2.ReadOnly = True
        Me.DataGridViewProgressColumn2.Width = 80
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.DataPropertyName = "ImageOfTest"
        Me.DataGridViewImageColumn1.HeaderText = ""
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        Me.DataGridViewImageColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewImageColumn1.Width = 30
        '
        'DataGridViewCheckBoxColumn1
        '
        Me.DataGridViewCheckBoxColumn1.DataPropertyName = "IsSelectedToRun"
        Me.DataGridViewCheckBoxColumn1.HeaderText = "Run"
        Me.DataGridViewCheckBoxColumn1.MinimumWidth = 40
        Me.DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
        Me.DataGridViewCheckBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewCheckBoxColumn1.Width = 40
        '
        'TestTypeTextBoxColumn
        '
        Me.TestTypeTextBoxColumn.DataPropertyName = "TestType"
        Me.TestTypeTextBoxColumn.HeaderText = ""
        Me.TestTypeTextBoxColumn.Name = "TestTypeTextBoxColumn"
        Me.TestTypeTextBoxColumn.Visible = False
        '
        'TypeOfTestImageColumn
        '
        Me.TypeOfTestImageColumn.DataPropertyName = "ImageOfTest"
        Me.TypeOfTestImageColumn.HeaderText = ""
        Me.TypeOfTestImageColumn.Name = "TypeOfTestImageColumn"
        Me.TypeOfTestImageColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.TypeOfTestImageColumn.Width = 30
        '
        'RunCheckBoxColumn
        '
        Me.RunCheckBoxColumn.DataPropertyName = "IsSelectedToRun"
        Me.RunCheckBoxColumn.HeaderText = "Run"
        Me.RunCheckBoxColumn.MinimumWidth = 40
        Me.RunCheckBoxColumn.Name = "RunCheckBoxColumn"
        Me.RunCheckBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.RunCheckBoxColumn.Width = 40
        '
        'TestTypeNameTextBoxColumn
        '
        Me.TestTypeNameTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.TestTypeNameTextBoxColumn.DataPropertyName = "TestTypeName"
        Me.TestTypeNameTextBoxColumn.HeaderText = "Type of test"
        Me.TestTypeNameTextBoxColumn.Name = "TestTypeNameTextBoxColumn"
        Me.TestTypeNameTextBoxColumn.ReadOnly = True
        Me.TestTypeNameTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'CountAtomIterations
        '
        Me.CountAtomIterations.DataPropertyName = "CountAtomIterations"
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle20.Format = "N0"
        DataGridViewCellStyle20.NullValue = Nothing
        Me.CountAtomIterations.DefaultCellStyle = DataGridViewCellStyle20
        Me.CountAtomIterations.HeaderText = "Count iterations"
        Me.CountAtomIterations.MinimumWidth = 30
        Me.CountAtomIterations.Name = "CountAtomIterations"
        Me.CountAtomIterations.ReadOnly = True
        Me.CountAtomIterations.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CountAtomIterations.Width = 60
        '
        'PreviouseTestsCountRuns
        '
        Me.PreviouseTestsCountRuns.DataPropertyName = "PreviouseTestsCountRuns"
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle21.Format = "N0"
        DataGridViewCellStyle21.NullValue = Nothing
        Me.PreviouseTestsCountRuns.DefaultCellStyle = DataGridViewCellStyle21
        Me.PreviouseTestsCountRuns.HeaderText = "Count of previsious runs"
        Me.PreviouseTestsCountRuns.MinimumWidth = 40
        Me.PreviouseTestsCountRuns.Name = "PreviouseTestsCountRuns"
        Me.PreviouseTestsCountRuns.ReadOnly = True
        Me.PreviouseTestsCountRuns.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PreviouseTestsCountRuns.Width = 80
        '
        'LastDurationTextBoxColumn
        '
        Me.LastDurationTextBoxColumn.DataPropertyName = "LastPreviouseDuration"
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle22.Format = "N0"
        Me.LastDurationTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle22
        Me.LastDurationTextBoxColumn.HeaderText = "Last result"
        Me.LastDurationTextBoxColumn.MinimumWidth = 40
        Me.LastDurationTextBoxColumn.Name = "LastDurationTextBoxColumn"
        Me.LastDurationTextBoxColumn.ReadOnly = True
        Me.LastDurationTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LastDurationTextBoxColumn.Width = 80
        '
        'PreviouseResultTextBoxColumn
        '
        Me.PreviouseResultTextBoxColumn.DataPropertyName = "PreviouseTestsAvgDuration"
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle23.Format = "N0"
        Me.PreviouseResultTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle23
        Me.PreviouseResultTextBoxColumn.HeaderText = "Average results"
        Me.PreviouseResultTextBoxColumn.MinimumWidth = 40
        Me.PreviouseResultTextBoxColumn.Name = "PreviouseResultTextBoxColumn"
        Me.PreviouseResultTextBoxColumn.ReadOnly = True
        Me.PreviouseResultTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PreviouseResultTextBoxColumn.Width = 80
        '
        'CurrentResultTextBoxColumn
        '
        Me.CurrentResultTextBoxColumn.DataPropertyName = "CurrentRunDuration"
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle24.Format = "N0"
        Me.CurrentResultTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle24
        Me.CurrentResultTextBoxColumn.HeaderText = "Current result"
        Me.CurrentResultTextBoxColumn.MinimumWidth = 40
        Me.CurrentResultTextBoxColumn.Name = "CurrentResultTextBoxColumn"
        Me.CurrentResultTextBoxColumn.ReadOnly = True
        Me.CurrentResultTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CurrentResultTextBoxColumn.Width = 80
        '
        'PersentOfCompleteTextBoxColumn
        '
        Me.PersentOfCompleteTextBoxColumn.DataPropertyName = "PersentOfComplete"
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.PersentOfCompleteTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle25
        Me.PersentOfCompleteTextBoxColumn.HeaderText = "%"
        Me.PersentOfCompleteTextBoxColumn.MinimumWidth = 40
        Me.PersentOfCompleteTextBoxColumn.Name = "PersentOfCompleteTextBoxColumn"
        Me.PersentOfCompleteTextBoxColumn.ProgressBarColor = System.Drawing.Color.Lime
        Me.PersentOfCompleteTextBoxColumn.ReadOnly = True
        Me.PersentOfCompleteTextBoxColumn.Width = 80
        '
        'PerformanceEvaluationControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.PerformanceEvaluationGrid)
        Me.Controls.Add(Me.StatusItemPanel)
        Me.Name = "PerformanceEvaluationControl"
        Me.Size = New System.Drawing.Size(822, 374)
        CType(Me.PerformanceEvaluationGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RunTestInfoListBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PerformanceEvaluationGrid As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents RunTestInfoListBindingSource As System.Windows.Forms.BindingSource
    Private WithEvents StatusItemPanel As DevComponents.DotNetBar.ItemPanel
    Private WithEvents ItemsInformationItemContainer As DevComponents.DotNetBar.ItemContainer
    Private WithEvents ConnectMoreUsersAvailabilityLabeltem As DevComponents.DotNetBar.LabelItem
    Private WithEvents CountActiveUsersProgressBarItem As DevComponents.DotNetBar.ProgressBarItem
    Friend WithEvents DataGridViewProgressColumn1 As GartaNia.Client.Controls.DataGridColumns.DataGridViewProgressColumn
    Friend WithEvents DataGridViewProgressColumn2 As GartaNia.Client.Controls.DataGridColumns.DataGridViewProgressColumn
    Friend WithEvents DataGridViewImageColumn1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents DataGridViewCheckBoxColumn1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TestTypeTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TypeOfTestImageColumn As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents RunCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TestTypeNameTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CountAtomIterations As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PreviouseTestsCountRuns As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LastDurationTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PreviouseResultTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CurrentResultTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PersentOfCompleteTextBoxColumn As GartaNia.Client.Controls.DataGridColumns.DataGridViewProgressColumn
End Class
End Namespace
