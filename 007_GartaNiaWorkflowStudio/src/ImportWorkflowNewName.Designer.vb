<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportWorkflowNewName
    Inherits DevComponents.DotNetBar.Office2007Form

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
        Me.components = New System.ComponentModel.Container()
        Me.OKButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.CancelAllButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.NameLabelX = New DevComponents.DotNetBar.LabelX()
        Me.NameTextBoxTrim = New GartaNia.SharedControls.UserInterface.Controls.TextBoxTrim()
        Me.CancelButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OKButtonX
        '
        Me.OKButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OKButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.MagentaWithBackground
        Me.OKButtonX.Location = New System.Drawing.Point(251, 69)
        Me.OKButtonX.Name = "OKButtonX"
        Me.OKButtonX.Size = New System.Drawing.Size(87, 27)
        Me.OKButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.OKButtonX.TabIndex = 2
        Me.OKButtonX.Text = "OK"
        '
        'CancelAllButtonX
        '
        Me.CancelAllButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelAllButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelAllButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.MagentaWithBackground
        Me.CancelAllButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelAllButtonX.Location = New System.Drawing.Point(440, 69)
        Me.CancelAllButtonX.Name = "CancelAllButtonX"
        Me.CancelAllButtonX.Size = New System.Drawing.Size(87, 27)
        Me.CancelAllButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CancelAllButtonX.TabIndex = 3
        Me.CancelAllButtonX.Text = "Cancel All"
        '
        'NameLabelX
        '
        Me.NameLabelX.AutoSize = True
        '
        '
        '
        Me.NameLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.NameLabelX.Location = New System.Drawing.Point(3, 3)
        Me.NameLabelX.Name = "NameLabelX"
        Me.NameLabelX.Size = New System.Drawing.Size(59, 18)
        Me.NameLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.NameLabelX.TabIndex = 2
        Me.NameLabelX.Text = "New name"
        Me.NameLabelX.WordWrap = True
        '
        'NameTextBoxTrim
        '
        Me.NameTextBoxTrim.ErrorProviderControl = CType(Me.NameTextBoxTrim, System.Windows.Forms.Control)
        Me.NameTextBoxTrim.IsMandatory = True
        Me.NameTextBoxTrim.Location = New System.Drawing.Point(178, 3)
        Me.NameTextBoxTrim.Name = "NameTextBoxTrim"
        Me.NameTextBoxTrim.Size = New System.Drawing.Size(308, 23)
        Me.NameTextBoxTrim.TabIndex = 4
        Me.NameTextBoxTrim.UserFriendlyName = ""
        '
        'CancelButtonX
        '
        Me.CancelButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.MagentaWithBackground
        Me.CancelButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonX.Location = New System.Drawing.Point(345, 69)
        Me.CancelButtonX.Name = "CancelButtonX"
        Me.CancelButtonX.Size = New System.Drawing.Size(87, 27)
        Me.CancelButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CancelButtonX.TabIndex = 5
        Me.CancelButtonX.Text = "Cancel"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 175.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.NameLabelX, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.NameTextBoxTrim, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(14, 9)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(513, 32)
        Me.TableLayoutPanel1.TabIndex = 6
        '
        'ImportWorkflowNewName
        '
        Me.AcceptButton = Me.OKButtonX
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CancelAllButtonX
        Me.ClientSize = New System.Drawing.Size(541, 110)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.CancelButtonX)
        Me.Controls.Add(Me.CancelAllButtonX)
        Me.Controls.Add(Me.OKButtonX)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportWorkflowNewName"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Workflow import"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OKButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CancelAllButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents NameLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents NameTextBoxTrim As SharedControls.UserInterface.Controls.TextBoxTrim
    Friend WithEvents CancelButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
End Class
