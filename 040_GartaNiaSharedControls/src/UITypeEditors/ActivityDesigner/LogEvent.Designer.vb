Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LogEvent
    Inherits GartaNia.SharedControls.UITypeEditors.ActivityDesigner.AtomicActivityPropertiesBaseForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FilePathTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.FilePathLabel = New DevComponents.DotNetBar.LabelX()
        Me.TextMessageLabel = New DevComponents.DotNetBar.LabelX()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TextMessageTextEditor = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FilePathTextBox
        '
        '
        '
        '
        Me.FilePathTextBox.Border.Class = "TextBoxBorder"
        Me.FilePathTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FilePathTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilePathTextBox.Location = New System.Drawing.Point(153, 3)
        Me.FilePathTextBox.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.FilePathTextBox.Name = "FilePathTextBox"
        Me.FilePathTextBox.Size = New System.Drawing.Size(263, 23)
        Me.FilePathTextBox.TabIndex = 0
        '
        'FilePathLabel
        '
        Me.FilePathLabel.AutoSize = True
        '
        '
        '
        Me.FilePathLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FilePathLabel.Location = New System.Drawing.Point(3, 3)
        Me.FilePathLabel.Name = "FilePathLabel"
        Me.FilePathLabel.Size = New System.Drawing.Size(47, 18)
        Me.FilePathLabel.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.FilePathLabel.TabIndex = 4
        Me.FilePathLabel.Text = "File Path"
        '
        'TextMessageLabel
        '
        Me.TextMessageLabel.AutoSize = True
        '
        '
        '
        Me.TextMessageLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextMessageLabel.Location = New System.Drawing.Point(3, 29)
        Me.TextMessageLabel.Name = "TextMessageLabel"
        Me.TextMessageLabel.Size = New System.Drawing.Size(75, 18)
        Me.TextMessageLabel.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.TextMessageLabel.TabIndex = 4
        Me.TextMessageLabel.Text = "Text Message"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.FilePathTextBox, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.FilePathLabel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TextMessageLabel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TextMessageTextEditor, 1, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(9, 73)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(436, 304)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'TextMessageTextEditor
        '
        Me.TextMessageTextEditor.AutoSize = True
        Me.TextMessageTextEditor.BrowseButtonVisible = False
        Me.TextMessageTextEditor.CursorPosition = New System.Drawing.Point(0, 0)
        Me.TextMessageTextEditor.DnoLinkAllowed = False
        Me.TextMessageTextEditor.DnoLinkTaskAllowed = False
        Me.TextMessageTextEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextMessageTextEditor.Location = New System.Drawing.Point(153, 29)
        Me.TextMessageTextEditor.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.TextMessageTextEditor.Multiline = True
        Me.TextMessageTextEditor.Name = "TextMessageTextEditor"
        Me.TextMessageTextEditor.RecordId = 0
        Me.TextMessageTextEditor.Size = New System.Drawing.Size(263, 272)
        Me.TextMessageTextEditor.TabIndex = 5
        Me.TextMessageTextEditor.TaggedText = ""
        Me.TextMessageTextEditor.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'LogEvent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(454, 551)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "LogEvent"
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FilePathTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents FilePathLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents TextMessageLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TextMessageTextEditor As UserInterface.TaggedTextEditor
End Class
End Namespace
