<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditCurrentUserEmailsForm
    Inherits UserInterface.BaseClasses.GartaNiaBaseForm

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
        Me.Bar = New DevComponents.DotNetBar.Bar()
        Me.SaveButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.CancelButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.EmailAddressList1 = New GartaNia.Client.UserInterface.User.EmailAddressListImproved()
        CType(Me.Bar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Bar
        '
        Me.Bar.AccessibleDescription = "DotNetBar Bar (Bar)"
        Me.Bar.AccessibleName = "DotNetBar Bar"
        Me.Bar.Dock = System.Windows.Forms.DockStyle.Top
        Me.Bar.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bar.IsMaximized = False
        Me.Bar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SaveButtonItem, Me.CancelButtonItem})
        Me.Bar.Location = New System.Drawing.Point(0, 0)
        Me.Bar.Name = "Bar"
        Me.Bar.Size = New System.Drawing.Size(443, 25)
        Me.Bar.Stretch = True
        Me.Bar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Bar.TabIndex = 5
        Me.Bar.TabStop = False
        '
        'SaveButtonItem
        '
        Me.SaveButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SaveButtonItem.Image = My.Resources.Resources.Save_16x16
        Me.SaveButtonItem.Name = "SaveButtonItem"
        Me.SaveButtonItem.Text = "!Save"
        '
        'CancelButtonItem
        '
        Me.CancelButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CancelButtonItem.Image = My.Resources.Resources.Cancel_16x16
        Me.CancelButtonItem.Name = "CancelButtonItem"
        Me.CancelButtonItem.Text = "!Cancel"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'EmailAddressList1
        '
        Me.EmailAddressList1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmailAddressList1.Location = New System.Drawing.Point(12, 31)
        Me.EmailAddressList1.MaximumSize = New System.Drawing.Size(370, 0)
        Me.EmailAddressList1.MinimumSize = New System.Drawing.Size(370, 32)
        Me.EmailAddressList1.Name = "EmailAddressList1"
        Me.EmailAddressList1.ParentTabControlPanel = Nothing
        Me.EmailAddressList1.ReadOnly = False
        Me.EmailAddressList1.Size = New System.Drawing.Size(370, 32)
        Me.EmailAddressList1.TabIndex = 6
        '
        'EditCurrentUserEmailsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(443, 219)
        Me.Controls.Add(Me.EmailAddressList1)
        Me.Controls.Add(Me.Bar)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditCurrentUserEmailsForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "!Edit emails"
        CType(Me.Bar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Bar As DevComponents.DotNetBar.Bar
    Friend WithEvents CancelButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SaveButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents EmailAddressList1 As UserInterface.User.EmailAddressListImproved
End Class
