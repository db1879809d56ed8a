<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExecutionItemForm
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.CommandLabelX = New DevComponents.DotNetBar.LabelX()
        Me.ParametersLabelX = New DevComponents.DotNetBar.LabelX()
        Me.TextBoxXCommand = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.TextBoxXParameters = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.ButtonXOK = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonXCancel = New DevComponents.DotNetBar.ButtonX()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 70.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.CommandLabelX, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ParametersLabelX, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxXCommand, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxXParameters, 1, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(526, 202)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'CommandLabelX
        '
        Me.CommandLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.CommandLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CommandLabelX.Location = New System.Drawing.Point(3, 3)
        Me.CommandLabelX.Name = "CommandLabelX"
        Me.CommandLabelX.Size = New System.Drawing.Size(129, 23)
        Me.CommandLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.CommandLabelX.TabIndex = 0
        Me.CommandLabelX.Text = "Command"
        '
        'ParametersLabelX
        '
        Me.ParametersLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.ParametersLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ParametersLabelX.Location = New System.Drawing.Point(3, 33)
        Me.ParametersLabelX.Name = "ParametersLabelX"
        Me.ParametersLabelX.Size = New System.Drawing.Size(129, 27)
        Me.ParametersLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ParametersLabelX.TabIndex = 1
        Me.ParametersLabelX.Text = "Parameters"
        '
        'TextBoxXCommand
        '
        '
        '
        '
        Me.TextBoxXCommand.Border.Class = "TextBoxBorder"
        Me.TextBoxXCommand.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXCommand.Location = New System.Drawing.Point(160, 3)
        Me.TextBoxXCommand.Name = "TextBoxXCommand"
        Me.TextBoxXCommand.Size = New System.Drawing.Size(338, 23)
        Me.TextBoxXCommand.TabIndex = 2
        '
        'TextBoxXParameters
        '
        Me.TextBoxXParameters.AutoSize = True
        Me.TextBoxXParameters.BrowseButtonVisible = False
        Me.TextBoxXParameters.CursorPosition = New System.Drawing.Point(0, 0)
        Me.TextBoxXParameters.DnoLinkAllowed = False
        Me.TextBoxXParameters.DnoLinkTaskAllowed = False
        Me.TextBoxXParameters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxXParameters.Location = New System.Drawing.Point(160, 33)
        Me.TextBoxXParameters.Multiline = True
        Me.TextBoxXParameters.Name = "TextBoxXParameters"
        Me.TextBoxXParameters.RecordId = 0
        Me.TextBoxXParameters.Size = New System.Drawing.Size(363, 166)
        Me.TextBoxXParameters.TabIndex = 3
        Me.TextBoxXParameters.TaggedText = ""
        Me.TextBoxXParameters.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'ButtonXOK
        '
        Me.ButtonXOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonXOK.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonXOK.Location = New System.Drawing.Point(306, 209)
        Me.ButtonXOK.Name = "ButtonXOK"
        Me.ButtonXOK.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlS)
        Me.ButtonXOK.Size = New System.Drawing.Size(87, 27)
        Me.ButtonXOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonXOK.TabIndex = 1
        Me.ButtonXOK.Text = "OK"
        '
        'ButtonXCancel
        '
        Me.ButtonXCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonXCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonXCancel.Location = New System.Drawing.Point(412, 209)
        Me.ButtonXCancel.Name = "ButtonXCancel"
        Me.ButtonXCancel.Size = New System.Drawing.Size(87, 27)
        Me.ButtonXCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonXCancel.TabIndex = 2
        Me.ButtonXCancel.Text = "Cancel"
        '
        'ExecutionItemForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(526, 245)
        Me.Controls.Add(Me.ButtonXCancel)
        Me.Controls.Add(Me.ButtonXOK)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExecutionItemForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ExecutionItemForm "
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CommandLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents ParametersLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents TextBoxXCommand As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXParameters As GartaNia.SharedControls.UserInterface.TaggedTextEditor
    Friend WithEvents ButtonXOK As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonXCancel As DevComponents.DotNetBar.ButtonX
End Class
