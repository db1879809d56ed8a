<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SearchMeasureInfoForm
    Inherits GartaNia.Client.UserInterface.BaseClasses.GartaNiaBaseForm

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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.SearchResultsLabel = New DevComponents.DotNetBar.LabelX
        Me.OKButtonX = New DevComponents.DotNetBar.ButtonX
        Me.RefineLabel = New DevComponents.DotNetBar.LabelX
        Me.EngineTimeValueLabelX = New DevComponents.DotNetBar.LabelX
        Me.EngineTimeLabelX = New DevComponents.DotNetBar.LabelX
        Me.SQLTimeLabelX = New DevComponents.DotNetBar.LabelX
        Me.NEtworkTimeLabelX = New DevComponents.DotNetBar.LabelX
        Me.UITimeLabelX = New DevComponents.DotNetBar.LabelX
        Me.TotalLabelX = New DevComponents.DotNetBar.LabelX
        Me.SQLServerTimeValueLabelX = New DevComponents.DotNetBar.LabelX
        Me.WebServerTimValueLabelX = New DevComponents.DotNetBar.LabelX
        Me.UITimeValueLabelX = New DevComponents.DotNetBar.LabelX
        Me.TotalValueLabelX = New DevComponents.DotNetBar.LabelX
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 63.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.SearchResultsLabel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OKButtonX, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.RefineLabel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.EngineTimeValueLabelX, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.EngineTimeLabelX, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.SQLTimeLabelX, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.NEtworkTimeLabelX, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.UITimeLabelX, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.TotalLabelX, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.SQLServerTimeValueLabelX, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.WebServerTimValueLabelX, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.UITimeValueLabelX, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.TotalValueLabelX, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelX1, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelX2, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelX3, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelX4, 2, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelX5, 2, 6)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 8)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(12, 7, 7, 7)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 9
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(243, 227)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'SearchResultsLabel
        '
        Me.SearchResultsLabel.AutoSize = True
        Me.SearchResultsLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TableLayoutPanel1.SetColumnSpan(Me.SearchResultsLabel, 3)
        Me.SearchResultsLabel.Location = New System.Drawing.Point(3, 3)
        Me.SearchResultsLabel.Name = "SearchResultsLabel"
        Me.SearchResultsLabel.Size = New System.Drawing.Size(44, 18)
        Me.SearchResultsLabel.TabIndex = 10
        Me.SearchResultsLabel.Text = "LabelX6"
        '
        'OKButtonX
        '
        Me.OKButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OKButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.TableLayoutPanel1.SetColumnSpan(Me.OKButtonX, 2)
        Me.OKButtonX.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButtonX.Location = New System.Drawing.Point(149, 203)
        Me.OKButtonX.Name = "OKButtonX"
        Me.OKButtonX.Size = New System.Drawing.Size(91, 21)
        Me.OKButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.OKButtonX.TabIndex = 9
        Me.OKButtonX.Text = "OK"
        '
        'RefineLabel
        '
        Me.RefineLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TableLayoutPanel1.SetColumnSpan(Me.RefineLabel, 3)
        Me.RefineLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RefineLabel.Location = New System.Drawing.Point(3, 27)
        Me.RefineLabel.Name = "RefineLabel"
        Me.RefineLabel.Size = New System.Drawing.Size(237, 35)
        Me.RefineLabel.TabIndex = 11
        Me.RefineLabel.Text = "LabelX7"
        Me.RefineLabel.WordWrap = True
        '
        'EngineTimeValueLabelX
        '
        Me.EngineTimeValueLabelX.BackColor = System.Drawing.Color.Transparent
        Me.EngineTimeValueLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EngineTimeValueLabelX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EngineTimeValueLabelX.Location = New System.Drawing.Point(133, 68)
        Me.EngineTimeValueLabelX.Name = "EngineTimeValueLabelX"
        Me.EngineTimeValueLabelX.Size = New System.Drawing.Size(44, 21)
        Me.EngineTimeValueLabelX.TabIndex = 1
        '
        'EngineTimeLabelX
        '
        Me.EngineTimeLabelX.BackColor = System.Drawing.Color.Transparent
        Me.EngineTimeLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EngineTimeLabelX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EngineTimeLabelX.Location = New System.Drawing.Point(3, 68)
        Me.EngineTimeLabelX.Name = "EngineTimeLabelX"
        Me.EngineTimeLabelX.Size = New System.Drawing.Size(124, 21)
        Me.EngineTimeLabelX.TabIndex = 0
        Me.EngineTimeLabelX.Text = "Search engine"
        '
        'SQLTimeLabelX
        '
        Me.SQLTimeLabelX.BackColor = System.Drawing.Color.Transparent
        Me.SQLTimeLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SQLTimeLabelX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SQLTimeLabelX.Location = New System.Drawing.Point(3, 95)
        Me.SQLTimeLabelX.Name = "SQLTimeLabelX"
        Me.SQLTimeLabelX.Size = New System.Drawing.Size(124, 21)
        Me.SQLTimeLabelX.TabIndex = 1
        Me.SQLTimeLabelX.Text = "SQL server"
        '
        'NEtworkTimeLabelX
        '
        Me.NEtworkTimeLabelX.BackColor = System.Drawing.Color.Transparent
        Me.NEtworkTimeLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.NEtworkTimeLabelX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NEtworkTimeLabelX.Location = New System.Drawing.Point(3, 122)
        Me.NEtworkTimeLabelX.Name = "NEtworkTimeLabelX"
        Me.NEtworkTimeLabelX.Size = New System.Drawing.Size(124, 21)
        Me.NEtworkTimeLabelX.TabIndex = 2
        Me.NEtworkTimeLabelX.Text = "Web Service / Network"
        '
        'UITimeLabelX
        '
        Me.UITimeLabelX.BackColor = System.Drawing.Color.Transparent
        Me.UITimeLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UITimeLabelX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UITimeLabelX.Location = New System.Drawing.Point(3, 149)
        Me.UITimeLabelX.Name = "UITimeLabelX"
        Me.UITimeLabelX.Size = New System.Drawing.Size(124, 21)
        Me.UITimeLabelX.TabIndex = 3
        Me.UITimeLabelX.Text = "User Interface"
        '
        'TotalLabelX
        '
        Me.TotalLabelX.BackColor = System.Drawing.Color.Transparent
        Me.TotalLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TotalLabelX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TotalLabelX.Location = New System.Drawing.Point(3, 176)
        Me.TotalLabelX.Name = "TotalLabelX"
        Me.TotalLabelX.Size = New System.Drawing.Size(124, 21)
        Me.TotalLabelX.TabIndex = 4
        Me.TotalLabelX.Text = "Total"
        '
        'SQLServerTimeValueLabelX
        '
        Me.SQLServerTimeValueLabelX.BackColor = System.Drawing.Color.Transparent
        Me.SQLServerTimeValueLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SQLServerTimeValueLabelX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SQLServerTimeValueLabelX.Location = New System.Drawing.Point(133, 95)
        Me.SQLServerTimeValueLabelX.Name = "SQLServerTimeValueLabelX"
        Me.SQLServerTimeValueLabelX.Size = New System.Drawing.Size(44, 21)
        Me.SQLServerTimeValueLabelX.TabIndex = 5
        '
        'WebServerTimValueLabelX
        '
        Me.WebServerTimValueLabelX.BackColor = System.Drawing.Color.Transparent
        Me.WebServerTimValueLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WebServerTimValueLabelX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebServerTimValueLabelX.Location = New System.Drawing.Point(133, 122)
        Me.WebServerTimValueLabelX.Name = "WebServerTimValueLabelX"
        Me.WebServerTimValueLabelX.Size = New System.Drawing.Size(44, 21)
        Me.WebServerTimValueLabelX.TabIndex = 6
        '
        'UITimeValueLabelX
        '
        Me.UITimeValueLabelX.BackColor = System.Drawing.Color.Transparent
        Me.UITimeValueLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UITimeValueLabelX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UITimeValueLabelX.Location = New System.Drawing.Point(133, 149)
        Me.UITimeValueLabelX.Name = "UITimeValueLabelX"
        Me.UITimeValueLabelX.Size = New System.Drawing.Size(44, 21)
        Me.UITimeValueLabelX.TabIndex = 7
        '
        'TotalValueLabelX
        '
        Me.TotalValueLabelX.BackColor = System.Drawing.Color.Transparent
        Me.TotalValueLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TotalValueLabelX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TotalValueLabelX.Location = New System.Drawing.Point(133, 176)
        Me.TotalValueLabelX.Name = "TotalValueLabelX"
        Me.TotalValueLabelX.Size = New System.Drawing.Size(44, 21)
        Me.TotalValueLabelX.TabIndex = 8
        '
        'LabelX1
        '
        Me.LabelX1.BackColor = System.Drawing.Color.Transparent
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(183, 68)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(57, 21)
        Me.LabelX1.TabIndex = 9
        '
        'LabelX2
        '
        Me.LabelX2.BackColor = System.Drawing.Color.Transparent
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Location = New System.Drawing.Point(183, 95)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(57, 21)
        Me.LabelX2.TabIndex = 10
        '
        'LabelX3
        '
        Me.LabelX3.BackColor = System.Drawing.Color.Transparent
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Location = New System.Drawing.Point(183, 122)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(57, 21)
        Me.LabelX3.TabIndex = 11
        '
        'LabelX4
        '
        Me.LabelX4.BackColor = System.Drawing.Color.Transparent
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Location = New System.Drawing.Point(183, 149)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(57, 21)
        Me.LabelX4.TabIndex = 12
        '
        'LabelX5
        '
        Me.LabelX5.BackColor = System.Drawing.Color.Transparent
        Me.LabelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX5.Location = New System.Drawing.Point(183, 176)
        Me.LabelX5.Name = "LabelX5"
        Me.LabelX5.Size = New System.Drawing.Size(57, 21)
        Me.LabelX5.TabIndex = 13
        '
        'SearchMeasureInfoForm
        '
        Me.AcceptButton = Me.OKButtonX
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(251, 234)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SearchMeasureInfoForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Search measure info"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents EngineTimeLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents SQLTimeLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents NEtworkTimeLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents UITimeLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents TotalLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents SQLServerTimeValueLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents WebServerTimValueLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents UITimeValueLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents TotalValueLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents OKButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents EngineTimeValueLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents SearchResultsLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents RefineLabel As DevComponents.DotNetBar.LabelX

End Class
