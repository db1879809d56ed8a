<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WorkflowActivityLogEntryDefinitionEditor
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
        Me.OkButton = New DevComponents.DotNetBar.ButtonX()
        Me.ExitButton = New DevComponents.DotNetBar.ButtonX()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TrackingLevelComboBox = New GartaNia.Client.UI.Controls.ComboBox()
        Me.TrackingLevelLabel = New DevComponents.DotNetBar.LabelX()
        Me.TextLabel = New DevComponents.DotNetBar.LabelX()
        Me.TextTextBox = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OkButton
        '
        Me.OkButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.ColorTable = DevComponents.DotNetBar.eButtonColor.MagentaWithBackground
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(303, 197)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlS)
        Me.OkButton.Size = New System.Drawing.Size(101, 27)
        Me.OkButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.OkButton.TabIndex = 5
        Me.OkButton.Text = "OK"
        '
        'ExitButton
        '
        Me.ExitButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ExitButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExitButton.ColorTable = DevComponents.DotNetBar.eButtonColor.MagentaWithBackground
        Me.ExitButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ExitButton.Location = New System.Drawing.Point(430, 197)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(101, 27)
        Me.ExitButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ExitButton.TabIndex = 6
        Me.ExitButton.Text = "Cancel"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 175.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TrackingLevelComboBox, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TrackingLevelLabel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TextLabel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TextTextBox, 1, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(10, 10)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(545, 165)
        Me.TableLayoutPanel1.TabIndex = 7
        '
        'TrackingLevelComboBox
        '
        Me.TrackingLevelComboBox.DisplayMember = "Name"
        Me.TrackingLevelComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrackingLevelComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.TrackingLevelComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TrackingLevelComboBox.FormattingEnabled = True
        Me.TrackingLevelComboBox.ItemHeight = 18
        Me.TrackingLevelComboBox.Location = New System.Drawing.Point(178, 3)
        Me.TrackingLevelComboBox.Margin = New System.Windows.Forms.Padding(3, 3, 23, 3)
        Me.TrackingLevelComboBox.Name = "TrackingLevelComboBox"
        Me.TrackingLevelComboBox.Size = New System.Drawing.Size(344, 24)
        Me.TrackingLevelComboBox.TabIndex = 0
        Me.TrackingLevelComboBox.ValueMember = "Value"
        '
        'TrackingLevelLabel
        '
        Me.TrackingLevelLabel.AutoSize = True
        Me.TrackingLevelLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TrackingLevelLabel.Location = New System.Drawing.Point(3, 3)
        Me.TrackingLevelLabel.Name = "TrackingLevelLabel"
        Me.TrackingLevelLabel.Size = New System.Drawing.Size(75, 18)
        Me.TrackingLevelLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.TrackingLevelLabel.TabIndex = 4
        Me.TrackingLevelLabel.Text = "Tracking level"
        '
        'TextLabel
        '
        Me.TextLabel.AutoSize = True
        Me.TextLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextLabel.Location = New System.Drawing.Point(3, 33)
        Me.TextLabel.Name = "TextLabel"
        Me.TextLabel.Size = New System.Drawing.Size(25, 18)
        Me.TextLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.TextLabel.TabIndex = 4
        Me.TextLabel.Text = "Text"
        '
        'TextTextBox
        '
        Me.TextTextBox.AutoSize = True
        Me.TextTextBox.BrowseButtonVisible = False
        Me.TextTextBox.CursorPosition = New System.Drawing.Point(0, 0)
        Me.TextTextBox.DnoLinkAllowed = False
        Me.TextTextBox.DnoLinkTaskAllowed = False
        Me.TextTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextTextBox.Location = New System.Drawing.Point(178, 33)
        Me.TextTextBox.Margin = New System.Windows.Forms.Padding(3, 3, 23, 3)
        Me.TextTextBox.Multiline = True
        Me.TextTextBox.Name = "TextTextBox"
        Me.TextTextBox.RecordId = 0
        Me.TextTextBox.Size = New System.Drawing.Size(344, 129)
        Me.TextTextBox.TabIndex = 4
        Me.TextTextBox.TaggedText = ""
        Me.TextTextBox.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'WorkflowActivityLogEntryDefinitionEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ExitButton
        Me.ClientSize = New System.Drawing.Size(567, 238)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.ExitButton)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WorkflowActivityLogEntryDefinitionEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Activity log entry"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OkButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ExitButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TrackingLevelComboBox As GartaNia.Client.UI.Controls.ComboBox
    Friend WithEvents TextTextBox As GartaNia.SharedControls.UserInterface.TaggedTextEditor
    Friend WithEvents TrackingLevelLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents TextLabel As DevComponents.DotNetBar.LabelX
End Class
