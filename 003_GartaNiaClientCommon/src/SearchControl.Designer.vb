<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SearchControl
    Inherits System.Windows.Forms.UserControl

    'Виклик Windows Form Designer.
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

    'Є обов'язковою для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примітка: наведена нижче процедура є обов'язковою для конструктора форм Windows Forms
    'Її можна змінити, використовуючи конструктор форм Windows Form.  
    'Не змінюйте її в редакторі коду.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        SearchLabel = New DevComponents.DotNetBar.LabelX()
        SearchTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        SearchButton = New Common.ButtonWithSubItems()
        LayoutPanel = New TableLayoutPanel()
        LayoutPanel.SuspendLayout
        Me.SuspendLayout
        '
        'SearchLabel
        '
        SearchLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        SearchLabel.AutoSize = true
        '
        '
        '
        SearchLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchLabel.ForeColor = System.Drawing.SystemColors.ControlText
        SearchLabel.Location = New System.Drawing.Point(0, 3)
        SearchLabel.Margin = New System.Windows.Forms.Padding(0)
        SearchLabel.Name = "SearchLabel"
        SearchLabel.Size = New System.Drawing.Size(104, 22)
        SearchLabel.TabIndex = 11
        SearchLabel.Text = "!Search contact"
        '
        'SearchTextBox
        '
        '
        '
        '
        SearchTextBox.Border.Class = "TextBoxBorder"
        Me.SearchTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        SearchTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        SearchTextBox.Location = New System.Drawing.Point(104, 0)
        SearchTextBox.Margin = New System.Windows.Forms.Padding(0)
        SearchTextBox.Name = "SearchTextBox"
        SearchTextBox.Size = New System.Drawing.Size(152, 27)
        SearchTextBox.TabIndex = 9
        '
        'SearchButton
        '
        Me.SearchButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.SearchButton.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.SearchButton.Enabled = false
        Me.SearchButton.Image = My.Resources.Resources.Search_16x16
        Me.SearchButton.Location = New System.Drawing.Point(260, 0)
        Me.SearchButton.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.SearchButton.Name = "SearchButton"
        Me.SearchButton.Size = New System.Drawing.Size(40, 29)
        Me.SearchButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.SearchButton.TabIndex = 10
        '
        'LayoutPanel
        '
        LayoutPanel.ColumnCount = 3
        LayoutPanel.ColumnStyles.Add(New ColumnStyle)
        LayoutPanel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100!))
        LayoutPanel.ColumnStyles.Add(New ColumnStyle)
        LayoutPanel.Controls.Add(SearchLabel, 0, 0)
        LayoutPanel.Controls.Add(Me.SearchButton, 2, 0)
        LayoutPanel.Controls.Add(SearchTextBox, 1, 0)
        LayoutPanel.Dock = DockStyle.Fill
        LayoutPanel.Location = New Point(0, 0)
        LayoutPanel.Margin = New Padding(0)
        LayoutPanel.Name = "LayoutPanel"
        LayoutPanel.RowCount = 1
        LayoutPanel.RowStyles.Add(New RowStyle(SizeType.Percent, 100!))
        LayoutPanel.Size = New Size(300, 29)
        LayoutPanel.TabIndex = 12
        '
        'SearchControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120!, 120!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(LayoutPanel)
        Me.Font = New System.Drawing.Font("Segoe UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "SearchControl"
        Me.Size = New System.Drawing.Size(300, 29)
        LayoutPanel.ResumeLayout(false)
        LayoutPanel.PerformLayout
        Me.ResumeLayout(false)

End Sub

    Private WithEvents SearchLabel As DevComponents.DotNetBar.LabelX
    Private WithEvents SearchTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents SearchButton As Common.ButtonWithSubItems
    Friend WithEvents LayoutPanel As TableLayoutPanel
End Class
