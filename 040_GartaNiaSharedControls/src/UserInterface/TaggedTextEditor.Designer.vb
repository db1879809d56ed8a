Namespace UserInterface
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaggedTextEditor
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.BrowseButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.TaggedTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.TaggedContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.BrowseButtonX, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TaggedTextBoxX, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(238, 24)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'BrowseButtonX
        '
        Me.BrowseButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.BrowseButtonX.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.BrowseButtonX.Location = New System.Drawing.Point(163, 0)
        Me.BrowseButtonX.Margin = New System.Windows.Forms.Padding(0)
        Me.BrowseButtonX.Name = "BrowseButtonX"
        Me.BrowseButtonX.Size = New System.Drawing.Size(75, 20)
        Me.BrowseButtonX.TabIndex = 0
        Me.BrowseButtonX.Text = "Browse"
        '
        'TaggedTextBoxX
        '
        Me.TaggedTextBoxX.Border.Class = "TextBoxBorder"
        Me.TaggedTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaggedTextBoxX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaggedTextBoxX.Location = New System.Drawing.Point(0, 0)
        Me.TaggedTextBoxX.Margin = New System.Windows.Forms.Padding(0)
        Me.TaggedTextBoxX.Name = "TaggedTextBoxX"
        Me.TaggedTextBoxX.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TaggedTextBoxX.Size = New System.Drawing.Size(163, 20)
        Me.TaggedTextBoxX.TabIndex = 1
        '
        'TaggedContextMenu
        '
        Me.TaggedContextMenu.Name = "TaggedContextMenu"
        Me.TaggedContextMenu.Size = New System.Drawing.Size(153, 26)
        '
        'TaggedTextEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "TaggedTextEditor"
        Me.Size = New System.Drawing.Size(238, 24)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TaggedContextMenu As System.Windows.Forms.ContextMenuStrip
    Private WithEvents BrowseButtonX As DevComponents.DotNetBar.ButtonX
    Private WithEvents TaggedTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX

End Class
End Namespace
