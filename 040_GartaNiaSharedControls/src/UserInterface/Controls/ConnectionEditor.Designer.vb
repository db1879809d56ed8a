Namespace UserInterface.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ConnectionEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.ConnectionButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.SQLButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.OleDbButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ConnectionTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.TableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel
        '
        Me.TableLayoutPanel.AutoSize = True
        Me.TableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel.ColumnCount = 2
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel.Controls.Add(Me.ConnectionButtonX, 1, 0)
        Me.TableLayoutPanel.Controls.Add(Me.ConnectionTextBoxX, 0, 0)
        Me.TableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel.Name = "TableLayoutPanel"
        Me.TableLayoutPanel.RowCount = 1
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel.Size = New System.Drawing.Size(194, 24)
        Me.TableLayoutPanel.TabIndex = 0
        '
        'ConnectionButtonX
        '
        Me.ConnectionButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ConnectionButtonX.AutoExpandOnClick = True
        Me.ConnectionButtonX.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ConnectionButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ConnectionButtonX.Location = New System.Drawing.Point(165, 0)
        Me.ConnectionButtonX.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.ConnectionButtonX.Name = "ConnectionButtonX"
        Me.ConnectionButtonX.Size = New System.Drawing.Size(29, 22)
        Me.ConnectionButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ConnectionButtonX.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SQLButtonItem, Me.OleDbButtonItem})
        Me.ConnectionButtonX.TabIndex = 0
        Me.ConnectionButtonX.Text = "..."
        '
        'SQLButtonItem
        '
        Me.SQLButtonItem.Name = "SQLButtonItem"
        Me.SQLButtonItem.Text = "SQL"
        '
        'OleDbButtonItem
        '
        Me.OleDbButtonItem.Name = "OleDbButtonItem"
        Me.OleDbButtonItem.Text = "OLE DB"
        '
        'ConnectionTextBoxX
        '
        Me.ConnectionTextBoxX.Border.Class = "TextBoxBorder"
        Me.ConnectionTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ConnectionTextBoxX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConnectionTextBoxX.Location = New System.Drawing.Point(0, 0)
        Me.ConnectionTextBoxX.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ConnectionTextBoxX.Name = "ConnectionTextBoxX"
        Me.ConnectionTextBoxX.ReadOnly = True
        Me.ConnectionTextBoxX.Size = New System.Drawing.Size(160, 20)
        Me.ConnectionTextBoxX.TabIndex = 1
        '
        'ConnectionEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.TableLayoutPanel)
        Me.Name = "ConnectionEditor"
        Me.Size = New System.Drawing.Size(194, 24)
        Me.TableLayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ConnectionButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ConnectionTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents SQLButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents OleDbButtonItem As DevComponents.DotNetBar.ButtonItem
End Class
End Namespace
