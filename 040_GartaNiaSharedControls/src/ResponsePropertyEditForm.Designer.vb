<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResponsePropertyEditForm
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
        Me.components = New System.ComponentModel.Container()
        Me.OKButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.CancelButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.PropertyLabelX = New DevComponents.DotNetBar.LabelX()
        Me.PathLabelX = New DevComponents.DotNetBar.LabelX()
        Me.PathTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.PropertyComboBoxEx = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OKButtonX
        '
        Me.OKButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OKButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.OKButtonX.Location = New System.Drawing.Point(157, 110)
        Me.OKButtonX.Name = "OKButtonX"
        Me.OKButtonX.Size = New System.Drawing.Size(75, 23)
        Me.OKButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.OKButtonX.TabIndex = 0
        Me.OKButtonX.Text = "!OK"
        '
        'CancelButtonX
        '
        Me.CancelButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.CancelButtonX.Location = New System.Drawing.Point(250, 110)
        Me.CancelButtonX.Name = "CancelButtonX"
        Me.CancelButtonX.Size = New System.Drawing.Size(75, 23)
        Me.CancelButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CancelButtonX.TabIndex = 1
        Me.CancelButtonX.Text = "!Cancel"
        '
        'PropertyLabelX
        '
        Me.PropertyLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.PropertyLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PropertyLabelX.Location = New System.Drawing.Point(12, 16)
        Me.PropertyLabelX.Name = "PropertyLabelX"
        Me.PropertyLabelX.Size = New System.Drawing.Size(116, 23)
        Me.PropertyLabelX.TabIndex = 2
        Me.PropertyLabelX.Text = "!Property"
        '
        'PathLabelX
        '
        Me.PathLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.PathLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PathLabelX.Location = New System.Drawing.Point(12, 59)
        Me.PathLabelX.Name = "PathLabelX"
        Me.PathLabelX.Size = New System.Drawing.Size(116, 23)
        Me.PathLabelX.TabIndex = 3
        Me.PathLabelX.Text = "!Path"
        '
        'PathTextBoxX
        '
        '
        '
        '
        Me.PathTextBoxX.Border.Class = "TextBoxBorder"
        Me.PathTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PathTextBoxX.Location = New System.Drawing.Point(134, 59)
        Me.PathTextBoxX.Name = "PathTextBoxX"
        Me.PathTextBoxX.PreventEnterBeep = True
        Me.PathTextBoxX.Size = New System.Drawing.Size(191, 20)
        Me.PathTextBoxX.TabIndex = 4
        '
        'PropertyComboBoxEx
        '
        Me.PropertyComboBoxEx.DisplayMember = "Text"
        Me.PropertyComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.PropertyComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PropertyComboBoxEx.FormattingEnabled = True
        Me.PropertyComboBoxEx.ItemHeight = 15
        Me.PropertyComboBoxEx.Location = New System.Drawing.Point(134, 16)
        Me.PropertyComboBoxEx.Name = "PropertyComboBoxEx"
        Me.PropertyComboBoxEx.Size = New System.Drawing.Size(191, 21)
        Me.PropertyComboBoxEx.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PropertyComboBoxEx.TabIndex = 5
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'ResponsePropertyEditForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(358, 145)
        Me.Controls.Add(Me.PropertyComboBoxEx)
        Me.Controls.Add(Me.PathTextBoxX)
        Me.Controls.Add(Me.PathLabelX)
        Me.Controls.Add(Me.PropertyLabelX)
        Me.Controls.Add(Me.CancelButtonX)
        Me.Controls.Add(Me.OKButtonX)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ResponsePropertyEditForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ResponsePropertyEditForm"
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OKButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CancelButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents PropertyLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents PathLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents PathTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents PropertyComboBoxEx As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
End Class
