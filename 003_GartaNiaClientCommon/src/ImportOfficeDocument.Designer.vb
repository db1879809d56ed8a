<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ImportOfficeDocument
    Inherits GartaNia.Client.UserInterface.BaseClasses.GartaNiaBaseOfficeForm

    'Form overrides dispose to clean up the component list.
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
        Me.FileControlContainerItem = New DevComponents.DotNetBar.ControlContainerItem()
        Me.ContactControlContainerItem = New DevComponents.DotNetBar.ControlContainerItem()
        Me.DocumentInfoControl = New DocumentInfoControl()
        Me.CentralPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.Bar = New DevComponents.DotNetBar.RibbonBar()
        Me.NewOuFolderContainer = New DevComponents.DotNetBar.ControlContainerItem()
        Me.NewFileContainer = New DevComponents.DotNetBar.ControlContainerItem()
        Me.NewFolderContainer = New DevComponents.DotNetBar.ControlContainerItem()
        Me.PropertiesContainer = New DevComponents.DotNetBar.ControlContainerItem()
        Me.DummyItemContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.SearchItemContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.BottomPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.SaveAndClose_Button = New DevComponents.DotNetBar.ButtonX()
        Me.Save_Button = New DevComponents.DotNetBar.ButtonX()
        Me.Cancel_Button = New DevComponents.DotNetBar.ButtonX()
        Me.DeleteSourceCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.MainPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.BottomPanel.SuspendLayout()
        Me.MainPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FileControlContainerItem
        '
        Me.FileControlContainerItem.AllowItemResize = True
        Me.FileControlContainerItem.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.FileControlContainerItem.Name = "FileControlContainerItem"
        Me.FileControlContainerItem.Text = "File"
        '
        'ContactControlContainerItem
        '
        Me.ContactControlContainerItem.AllowItemResize = True
        Me.ContactControlContainerItem.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ContactControlContainerItem.Name = "ContactControlContainerItem"
        Me.ContactControlContainerItem.Text = "Contact"
        '
        'DocumentInfoControl
        '
        Me.DocumentInfoControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocumentInfoControl.Location = New System.Drawing.Point(3, 5)
        Me.DocumentInfoControl.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.DocumentInfoControl.Name = "DocumentInfoControl"
        Me.DocumentInfoControl.Padding = New System.Windows.Forms.Padding(0, 0, 0, 4)
        Me.DocumentInfoControl.Size = New System.Drawing.Size(1076, 188)
        Me.DocumentInfoControl.TabIndex = 19
        '
        'CentralPanel
        '
        Me.CentralPanel.ColumnCount = 2
        Me.CentralPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.CentralPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.CentralPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CentralPanel.Location = New System.Drawing.Point(0, 234)
        Me.CentralPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.CentralPanel.Name = "CentralPanel"
        Me.CentralPanel.RowCount = 1
        Me.CentralPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.CentralPanel.Size = New System.Drawing.Size(1082, 401)
        Me.CentralPanel.TabIndex = 16
        '
        'Bar
        '
        Me.Bar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bar.AutoOverflowEnabled = False
        Me.Bar.BackColor = System.Drawing.Color.Transparent
        Me.Bar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Bar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Bar.ContainerControlProcessDialogKey = True
        Me.Bar.DragDropSupport = True
        Me.Bar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.NewOuFolderContainer, Me.NewFileContainer, Me.NewFolderContainer, Me.PropertiesContainer, Me.DummyItemContainer, Me.SearchItemContainer})
        Me.Bar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.Bar.Location = New System.Drawing.Point(4, 198)
        Me.Bar.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.Bar.Name = "Bar"
        Me.Bar.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.Bar.Size = New System.Drawing.Size(1078, 36)
        Me.Bar.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.Bar.TabIndex = 15
        Me.Bar.Text = "RibbonBar1"
        Me.Bar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Bar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Bar.TitleVisible = False
        '
        'NewOuFolderContainer
        '
        Me.NewOuFolderContainer.AllowItemResize = False
        Me.NewOuFolderContainer.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.NewOuFolderContainer.Name = "NewOuFolderContainer"
        Me.NewOuFolderContainer.Text = "NewOuFolder"
        '
        'NewFileContainer
        '
        Me.NewFileContainer.AllowItemResize = False
        Me.NewFileContainer.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.NewFileContainer.Name = "NewFileContainer"
        Me.NewFileContainer.Text = "NewFile"
        '
        'NewFolderContainer
        '
        Me.NewFolderContainer.AllowItemResize = True
        Me.NewFolderContainer.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.NewFolderContainer.Name = "NewFolderContainer"
        Me.NewFolderContainer.Text = "NewFolder"
        '
        'PropertiesContainer
        '
        Me.PropertiesContainer.AllowItemResize = False
        Me.PropertiesContainer.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.PropertiesContainer.Name = "PropertiesContainer"
        Me.PropertiesContainer.Text = "Properties"
        '
        'DummyItemContainer
        '
        Me.DummyItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DummyItemContainer.Name = "DummyItemContainer"
        Me.DummyItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DummyItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'SearchItemContainer
        '
        Me.SearchItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchItemContainer.Name = "SearchItemContainer"
        Me.SearchItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.FileControlContainerItem, Me.ContactControlContainerItem})
        Me.SearchItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'BottomPanel
        '
        Me.BottomPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BottomPanel.ColumnCount = 5
        Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BottomPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.BottomPanel.Controls.Add(Me.SaveAndClose_Button, 3, 0)
        Me.BottomPanel.Controls.Add(Me.Save_Button, 2, 0)
        Me.BottomPanel.Controls.Add(Me.Cancel_Button, 4, 0)
        Me.BottomPanel.Controls.Add(Me.DeleteSourceCheckBox, 1, 0)
        Me.BottomPanel.Location = New System.Drawing.Point(4, 639)
        Me.BottomPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.RowCount = 1
        Me.BottomPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.BottomPanel.Size = New System.Drawing.Size(1074, 35)
        Me.BottomPanel.TabIndex = 14
        '
        'SaveAndClose_Button
        '
        Me.SaveAndClose_Button.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.SaveAndClose_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveAndClose_Button.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SaveAndClose_Button.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.SaveAndClose_Button.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SaveAndClose_Button.Location = New System.Drawing.Point(826, 4)
        Me.SaveAndClose_Button.Margin = New System.Windows.Forms.Padding(4)
        Me.SaveAndClose_Button.Name = "SaveAndClose_Button"
        Me.SaveAndClose_Button.Size = New System.Drawing.Size(118, 27)
        Me.SaveAndClose_Button.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.SaveAndClose_Button.TabIndex = 11
        Me.SaveAndClose_Button.Text = "Save and close"
        '
        'Save_Button
        '
        Me.Save_Button.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.Save_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Save_Button.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Save_Button.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.Save_Button.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Save_Button.Location = New System.Drawing.Point(674, 4)
        Me.Save_Button.Margin = New System.Windows.Forms.Padding(4)
        Me.Save_Button.MaximumSize = New System.Drawing.Size(180, 28)
        Me.Save_Button.Name = "Save_Button"
        Me.Save_Button.Size = New System.Drawing.Size(144, 27)
        Me.Save_Button.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.Save_Button.TabIndex = 10
        Me.Save_Button.Text = "Save and continue editing"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.Cancel_Button.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel_Button.Location = New System.Drawing.Point(952, 4)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(4)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(118, 27)
        Me.Cancel_Button.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.Cancel_Button.TabIndex = 9
        Me.Cancel_Button.Text = "!&Cancel"
        '
        'DeleteSourceCheckBox
        '
        Me.DeleteSourceCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DeleteSourceCheckBox.AutoSize = True
        Me.DeleteSourceCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DeleteSourceCheckBox.Location = New System.Drawing.Point(568, 8)
        Me.DeleteSourceCheckBox.Margin = New System.Windows.Forms.Padding(4)
        Me.DeleteSourceCheckBox.Name = "DeleteSourceCheckBox"
        Me.DeleteSourceCheckBox.Size = New System.Drawing.Size(98, 18)
        Me.DeleteSourceCheckBox.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.DeleteSourceCheckBox.TabIndex = 12
        Me.DeleteSourceCheckBox.Text = "!Delete source"
        '
        'MainPanel
        '
        Me.MainPanel.ColumnCount = 1
        Me.MainPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainPanel.Controls.Add(Me.BottomPanel, 0, 3)
        Me.MainPanel.Controls.Add(Me.Bar, 0, 1)
        Me.MainPanel.Controls.Add(Me.CentralPanel, 0, 2)
        Me.MainPanel.Controls.Add(Me.DocumentInfoControl, 0, 0)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.RowCount = 4
        Me.MainPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.MainPanel.Size = New System.Drawing.Size(1082, 678)
        Me.MainPanel.TabIndex = 7
        '
        'ImportOfficeDocument
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1082, 678)
        Me.Controls.Add(Me.MainPanel)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(900, 500)
        Me.Name = "ImportOfficeDocument"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ImportOfficeDocument"
        Me.BottomPanel.ResumeLayout(False)
        Me.BottomPanel.PerformLayout()
        Me.MainPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TitleNumberSearchUserControl As New SearchControl
    Friend WithEvents ContactSearchUserControl As New SearchControl
    Friend WithEvents FileControlContainerItem As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents ContactControlContainerItem As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents DocumentInfoControl As DocumentInfoControl
    Friend WithEvents CentralPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Bar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents DummyItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents SearchItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents BottomPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SaveAndClose_Button As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Save_Button As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Cancel_Button As DevComponents.DotNetBar.ButtonX
    Friend WithEvents DeleteSourceCheckBox As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents MainPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents NewFolderContainer As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents NewOuFolderContainer As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents NewFileContainer As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents PropertiesContainer As DevComponents.DotNetBar.ControlContainerItem
End Class
