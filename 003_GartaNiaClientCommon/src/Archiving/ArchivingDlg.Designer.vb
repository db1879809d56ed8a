Option Explicit On
Imports DevComponents.DotNetBar

Namespace Archiving
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ArchivingDlg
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
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.MainGrid = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.StatusColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LocationColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ProgressPictureBox = New System.Windows.Forms.PictureBox()
        Me.ProgressLabel = New DevComponents.DotNetBar.LabelX()
        Me.MainToolStrip = New DevComponents.DotNetBar.RibbonBar()
        Me.CancelButton = New DevComponents.DotNetBar.ButtonItem()
        Me.PrintAsPdfButton = New DevComponents.DotNetBar.ButtonItem()
        Me.PrintAsExcelButton = New DevComponents.DotNetBar.ButtonItem()
        CType(Me.MainGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainGrid
        '
        Me.MainGrid.AllowUserToResizeRows = False
        Me.MainGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.MainGrid.BackgroundColor = System.Drawing.SystemColors.Window
        Me.MainGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MainGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.StatusColumn, Me.NameColumn, Me.LocationColumn})
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.MainGrid.DefaultCellStyle = DataGridViewCellStyle17
        Me.MainGrid.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.MainGrid.HighlightSelectedColumnHeaders = False
        Me.MainGrid.Location = New System.Drawing.Point(0, 31)
        Me.MainGrid.MultiSelect = False
        Me.MainGrid.Name = "MainGrid"
        Me.MainGrid.PaintEnhancedSelection = False
        Me.MainGrid.ReadOnly = True
        Me.MainGrid.RowHeadersVisible = False
        Me.MainGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.MainGrid.Size = New System.Drawing.Size(779, 252)
        Me.MainGrid.TabIndex = 1
        '
        'StatusColumn
        '
        Me.StatusColumn.DataPropertyName = "State"
        Me.StatusColumn.FillWeight = 5.878734!
        Me.StatusColumn.HeaderText = ""
        Me.StatusColumn.Name = "StatusColumn"
        Me.StatusColumn.ReadOnly = True
        Me.StatusColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'NameColumn
        '
        Me.NameColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.NameColumn.DataPropertyName = "MailDisplayText"
        DataGridViewCellStyle18.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.NameColumn.DefaultCellStyle = DataGridViewCellStyle18
        Me.NameColumn.FillWeight = 65.69488!
        Me.NameColumn.HeaderText = "Name"
        Me.NameColumn.Name = "NameColumn"
        Me.NameColumn.ReadOnly = True
        Me.NameColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'LocationColumn
        '
        Me.LocationColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.LocationColumn.DataPropertyName = "CurrentImportLocationName"
        Me.LocationColumn.FillWeight = 228.4264!
        Me.LocationColumn.HeaderText = "!Location"
        Me.LocationColumn.Name = "LocationColumn"
        Me.LocationColumn.ReadOnly = True
        Me.LocationColumn.Width = 150
        '
        'ProgressPictureBox
        '
        Me.ProgressPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.ProgressPictureBox.Image = My.Resources.Resources.reportserver
        Me.ProgressPictureBox.InitialImage = My.Resources.Resources.reportserver
        Me.ProgressPictureBox.Location = New System.Drawing.Point(6, 315)
        Me.ProgressPictureBox.Name = "ProgressPictureBox"
        Me.ProgressPictureBox.Size = New System.Drawing.Size(44, 43)
        Me.ProgressPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ProgressPictureBox.TabIndex = 2
        Me.ProgressPictureBox.TabStop = False
        '
        'ProgressLabel
        '
        Me.ProgressLabel.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.ProgressLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressLabel.Location = New System.Drawing.Point(58, 297)
        Me.ProgressLabel.Name = "ProgressLabel"
        Me.ProgressLabel.Size = New System.Drawing.Size(513, 85)
        Me.ProgressLabel.TabIndex = 3
        Me.ProgressLabel.Text = "LabelX1"
        Me.ProgressLabel.WordWrap = True
        '
        'MainToolStrip
        '
        Me.MainToolStrip.AutoOverflowEnabled = True
        '
        '
        '
        Me.MainToolStrip.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainToolStrip.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainToolStrip.ContainerControlProcessDialogKey = True
        Me.MainToolStrip.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainToolStrip.DragDropSupport = True
        Me.MainToolStrip.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.CancelButton, Me.PrintAsPdfButton, Me.PrintAsExcelButton})
        Me.MainToolStrip.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.MainToolStrip.Size = New System.Drawing.Size(783, 31)
        Me.MainToolStrip.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.MainToolStrip.TabIndex = 4
        Me.MainToolStrip.Text = "RibbonBar1"
        '
        '
        '
        Me.MainToolStrip.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainToolStrip.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainToolStrip.TitleVisible = False
        '
        'CancelButton
        '
        Me.CancelButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CancelButton.Image = My.Resources.Resources.cancel_16x16
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.SubItemsExpandWidth = 14
        Me.CancelButton.Text = "!Cancel"
        '
        'PrintAsPdfButton
        '
        Me.PrintAsPdfButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.PrintAsPdfButton.Image = My.Resources.Resources.Printer_16x16
        Me.PrintAsPdfButton.Name = "PrintAsPdfButton"
        Me.PrintAsPdfButton.SubItemsExpandWidth = 14
        Me.PrintAsPdfButton.Text = "!Print list as PDF"
        '
        'PrintAsExcelButton
        '
        Me.PrintAsExcelButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.PrintAsExcelButton.Image = My.Resources.Resources.Printer_16x16
        Me.PrintAsExcelButton.Name = "PrintAsExcelButton"
        Me.PrintAsExcelButton.SubItemsExpandWidth = 14
        Me.PrintAsExcelButton.Text = "!Print list as Excel"
        '
        'ArchivingDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(783, 384)
        Me.ControlBox = False
        Me.Controls.Add(Me.MainGrid)
        Me.Controls.Add(Me.MainToolStrip)
        Me.Controls.Add(Me.ProgressLabel)
        Me.Controls.Add(Me.ProgressPictureBox)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ArchivingDlg"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Archiving selected items"
        Me.TopMost = True
        CType(Me.MainGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents MainGrid As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents ProgressPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents StatusColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LocationColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents ProgressLabel As DevComponents.DotNetBar.LabelX
    Private WithEvents MainToolStrip As DevComponents.DotNetBar.RibbonBar
    Private WithEvents CancelButton As DevComponents.DotNetBar.ButtonItem
    Private WithEvents PrintAsPdfButton As DevComponents.DotNetBar.ButtonItem
    Private WithEvents PrintAsExcelButton As DevComponents.DotNetBar.ButtonItem
End Class
End Namespace
