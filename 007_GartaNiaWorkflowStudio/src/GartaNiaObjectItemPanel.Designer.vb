<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GartaNiaObjectItemPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl örtülenleri temizleme işlemiyle formu temizler.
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

    'Windows Form Tasarımcısı için gerekli
    Private components As System.ComponentModel.IContainer

    'NOT: Aşağıdaki yordam Windows Form Tasarımcısı için gereklidir.
    'Windows Form Tasarımcısı kullanılarak değiştirilebilir.  
    'Kod düzenleyicisini kullanarak değiştirmeyin.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ItemPanel = New DevComponents.DotNetBar.ItemPanel()
        Me.DocumentButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.FileButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.CompanyButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.PersonButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.FormDataButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.NotificationButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.SuspendLayout()
        '
        'ItemPanel
        '
        Me.ItemPanel.BackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.ItemPanel.BackgroundStyle.BackColorGradientAngle = 90
        Me.ItemPanel.BackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ItemPanel.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel.BackgroundStyle.BorderBottomWidth = 1
        Me.ItemPanel.BackgroundStyle.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ItemPanel.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemPanel.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel.BackgroundStyle.BorderRightWidth = 1
        Me.ItemPanel.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel.BackgroundStyle.BorderTopWidth = 1
        Me.ItemPanel.BackgroundStyle.Class = ""
        Me.ItemPanel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanel.ContainerControlProcessDialogKey = True
        Me.ItemPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemPanel.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.DocumentButtonItem, Me.FileButtonItem, Me.CompanyButtonItem, Me.PersonButtonItem, Me.FormDataButtonItem, Me.NotificationButtonItem})
        Me.ItemPanel.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanel.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanel.Location = New System.Drawing.Point(0, 0)
        Me.ItemPanel.Name = "ItemPanel"
        Me.ItemPanel.Size = New System.Drawing.Size(155, 251)
        Me.ItemPanel.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.ItemPanel.TabIndex = 2
        Me.ItemPanel.Text = "GartaniaObjectItemPanel"
        '
        'DocumentButtonItem
        '
        Me.DocumentButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DocumentButtonItem.Image = My.Resources.Resources.Document_32x32
        Me.DocumentButtonItem.Name = "DocumentButtonItem"
        Me.DocumentButtonItem.Text = "Document"
        '
        'FileButtonItem
        '
        Me.FileButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.FileButtonItem.Image = My.Resources.Resources.FolderClosed_32x32
        Me.FileButtonItem.Name = "FileButtonItem"
        Me.FileButtonItem.Text = "File"
        '
        'CompanyButtonItem
        '
        Me.CompanyButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CompanyButtonItem.Image = My.Resources.Resources.company_32x32
        Me.CompanyButtonItem.Name = "CompanyButtonItem"
        Me.CompanyButtonItem.Text = "Company"
        '
        'PersonButtonItem
        '
        Me.PersonButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.PersonButtonItem.Image = My.Resources.Resources.User_32x32
        Me.PersonButtonItem.Name = "PersonButtonItem"
        Me.PersonButtonItem.Text = "Person"
        '
        'FormDataButtonItem
        '
        Me.FormDataButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.FormDataButtonItem.Image = My.Resources.Resources.Form_32x32
        Me.FormDataButtonItem.Name = "FormDataButtonItem"
        Me.FormDataButtonItem.Text = "FormData"
        '
        'NotificationButtonItem
        '
        Me.NotificationButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.NotificationButtonItem.Image = My.Resources.Resources.TaskBoard_32x32
        Me.NotificationButtonItem.Name = "NotificationButtonItem"
        Me.NotificationButtonItem.Text = "Task"
        '
        'DcuNoteObjectItemPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.ItemPanel)
        Me.Name = "GartaNiaObjectItemPanel"
        Me.Size = New System.Drawing.Size(155, 251)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ItemPanel As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents DocumentButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents FileButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents CompanyButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents PersonButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents FormDataButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents NotificationButtonItem As DevComponents.DotNetBar.ButtonItem
End Class
