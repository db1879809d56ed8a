Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits BaseClasses.FormBase

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart6()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GartaNiaExplorer))
        CType(Me.TaskSendToButtonItem, DevComponents.DotNetBar.ButtonItem).SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.TaskSendToFileButtonItem, Me.TaskSendToEmailButtonItem, Me.TaskSendToClipBoardButtonItem, Me.TaskSendToURLButtonItem})
        CType(Me.TaskSendToButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Send to"
        Me.TaskSendToFileButtonItem.ButtonDescription = Nothing
        Me.TaskSendToFileButtonItem.HelpPath = ""
        CType(Me.TaskSendToFileButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("TaskSendToFileButtonItem.Image"), System.Drawing.Image)
        Me.TaskSendToFileButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.TaskSendToFileButtonItem.Name = "TaskSendToFileButtonItem"
        Me.TaskSendToFileButtonItem.PseudoHotKeys = ""
        CType(Me.TaskSendToFileButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "!This PC"
        Me.TaskSendToEmailButtonItem.ButtonDescription = Nothing
        Me.TaskSendToEmailButtonItem.HelpPath = ""
        CType(Me.TaskSendToEmailButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("TaskSendToEmailButtonItem.Image"), System.Drawing.Image)
        Me.TaskSendToEmailButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.TaskSendToEmailButtonItem.Name = "TaskSendToEmailButtonItem"
        Me.TaskSendToEmailButtonItem.PseudoHotKeys = ""
        CType(Me.TaskSendToEmailButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Send by email"
        Me.TaskSendToClipBoardButtonItem.ButtonDescription = Nothing
        Me.TaskSendToClipBoardButtonItem.HelpPath = ""
        CType(Me.TaskSendToClipBoardButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("TaskSendToClipBoardButtonItem.Image"), System.Drawing.Image)
        Me.TaskSendToClipBoardButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.TaskSendToClipBoardButtonItem.Name = "TaskSendToClipBoardButtonItem"
        Me.TaskSendToClipBoardButtonItem.PseudoHotKeys = ""
        CType(Me.TaskSendToClipBoardButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Copy to clipboard"
        Me.TaskSendToURLButtonItem.ButtonDescription = Nothing
        Me.TaskSendToURLButtonItem.HelpPath = ""
        CType(Me.TaskSendToURLButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("TaskSendToURLButtonItem.Image"), System.Drawing.Image)
        Me.TaskSendToURLButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.TaskSendToURLButtonItem.Name = "TaskSendToURLButtonItem"
        Me.TaskSendToURLButtonItem.PseudoHotKeys = ""
        CType(Me.TaskSendToURLButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Save to URL"
        Me.TaskSendEmailButtonItem.ButtonDescription = Nothing
        CType(Me.TaskSendEmailButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.TaskSendEmailButtonItem.Enabled = False
        Me.TaskSendEmailButtonItem.HelpPath = ""
        CType(Me.TaskSendEmailButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("TaskSendEmailButtonItem.Image"), System.Drawing.Image)
        Me.TaskSendEmailButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.TaskSendEmailButtonItem.Name = "TaskSendEmailButtonItem"
        Me.TaskSendEmailButtonItem.PseudoHotKeys = ""
        CType(Me.TaskSendEmailButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Send email to specified user"
        Me.TaskRelatedItemsRibbonBar.AutoOverflowEnabled = True
        Me.TaskRelatedItemsRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskRelatedItemsRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskRelatedItemsRibbonBar.ContainerControlProcessDialogKey = True
        Me.TaskRelatedItemsRibbonBar.DragDropSupport = True
        Me.TaskRelatedItemsRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.TaskRelatedFilesItemContainer, Me.TaskRelatedDocumentsItemContainer})
        Me.TaskRelatedItemsRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.TaskRelatedItemsRibbonBar.Location = New System.Drawing.Point(330, 0)
        Me.TaskRelatedItemsRibbonBar.Name = "TaskRelatedItemsRibbonBar"
        Me.TaskRelatedItemsRibbonBar.Size = New System.Drawing.Size(341, 100)
        Me.TaskRelatedItemsRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.TaskRelatedItemsRibbonBar.TabIndex = 2
        Me.TaskRelatedItemsRibbonBar.Text = "Find"
        Me.TaskRelatedItemsRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskRelatedItemsRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'TaskRelatedFilesItemContainer
        '
        Me.TaskRelatedFilesItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskRelatedFilesItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.TaskRelatedFilesItemContainer.Name = "TaskRelatedFilesItemContainer"
        Me.TaskRelatedFilesItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.TaskLocateFileButtonItem, Me.TaskShowRelatedFilePropertiesButtonItem})
        Me.TaskRelatedFilesItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskRelatedFilesItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'TaskLocateFileButtonItem
        '
        Me.TaskLocateFileButtonItem.ButtonDescription = Nothing
        Me.TaskLocateFileButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.TaskLocateFileButtonItem.HelpPath = ""
        CType(Me.TaskLocateFileButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("TaskLocateFileButtonItem.Image"), System.Drawing.Image)
        Me.TaskLocateFileButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.TaskLocateFileButtonItem.Name = "TaskLocateFileButtonItem"
        Me.TaskLocateFileButtonItem.PseudoHotKeys = ""
        CType(Me.TaskLocateFileButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Locate file in tree"
        '
        'TaskShowRelatedFilePropertiesButtonItem
        '
        Me.TaskShowRelatedFilePropertiesButtonItem.ButtonDescription = Nothing
        CType(Me.TaskShowRelatedFilePropertiesButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.TaskShowRelatedFilePropertiesButtonItem.HelpPath = ""
        CType(Me.TaskShowRelatedFilePropertiesButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("TaskShowRelatedFilePropertiesButtonItem.Image"), System.Drawing.Image)
        Me.TaskShowRelatedFilePropertiesButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.TaskShowRelatedFilePropertiesButtonItem.Name = "TaskShowRelatedFilePropertiesButtonItem"
        Me.TaskShowRelatedFilePropertiesButtonItem.PseudoHotKeys = ""
        CType(Me.TaskShowRelatedFilePropertiesButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Show file properties"
        '
        'TaskRelatedDocumentsItemContainer
        '
        Me.TaskRelatedDocumentsItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskRelatedDocumentsItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.TaskRelatedDocumentsItemContainer.Name = "TaskRelatedDocumentsItemContainer"
        Me.TaskRelatedDocumentsItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.TaskLocateDocumentButtonItem, Me.TaskShowRelatedDocumentPropertiesButtonItem, Me.TaskShowRelatedDocumentButtonItem})
        Me.TaskRelatedDocumentsItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskRelatedDocumentsItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'TaskLocateDocumentButtonItem
        '
        Me.TaskLocateDocumentButtonItem.ButtonDescription = Nothing
        Me.TaskLocateDocumentButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.TaskLocateDocumentButtonItem.HelpPath = ""
        CType(Me.TaskLocateDocumentButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("TaskLocateDocumentButtonItem.Image"), System.Drawing.Image)
        Me.TaskLocateDocumentButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.TaskLocateDocumentButtonItem.Name = "TaskLocateDocumentButtonItem"
        Me.TaskLocateDocumentButtonItem.PseudoHotKeys = ""
        CType(Me.TaskLocateDocumentButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Locate document in tree"
        '
        'TaskShowRelatedDocumentPropertiesButtonItem
        '
        Me.TaskShowRelatedDocumentPropertiesButtonItem.ButtonDescription = Nothing
        CType(Me.TaskShowRelatedDocumentPropertiesButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.TaskShowRelatedDocumentPropertiesButtonItem.HelpPath = ""
        CType(Me.TaskShowRelatedDocumentPropertiesButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("TaskShowRelatedDocumentPropertiesButtonItem.Image"), System.Drawing.Image)
        Me.TaskShowRelatedDocumentPropertiesButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.TaskShowRelatedDocumentPropertiesButtonItem.Name = "TaskShowRelatedDocumentPropertiesButtonItem"
        Me.TaskShowRelatedDocumentPropertiesButtonItem.PseudoHotKeys = ""
        CType(Me.TaskShowRelatedDocumentPropertiesButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Show document properties"
        '
        'TaskShowRelatedDocumentButtonItem
        '
        Me.TaskShowRelatedDocumentButtonItem.ButtonDescription = Nothing
        CType(Me.TaskShowRelatedDocumentButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.TaskShowRelatedDocumentButtonItem.HelpPath = ""
        CType(Me.TaskShowRelatedDocumentButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("TaskShowRelatedDocumentButtonItem.Image"), System.Drawing.Image)
        Me.TaskShowRelatedDocumentButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.TaskShowRelatedDocumentButtonItem.Name = "TaskShowRelatedDocumentButtonItem"
        Me.TaskShowRelatedDocumentButtonItem.PseudoHotKeys = ""
        CType(Me.TaskShowRelatedDocumentButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Show document"
        '
        'TaskCreateRibbonBar
        '
        Me.TaskCreateRibbonBar.AutoOverflowEnabled = True
        Me.TaskCreateRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskCreateRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskCreateRibbonBar.ContainerControlProcessDialogKey = True
        Me.TaskCreateRibbonBar.DragDropSupport = True
        Me.TaskCreateRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.CreateTaskListButtonItem, Me.TaskAddGeneralButtonItem})
        Me.TaskCreateRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.TaskCreateRibbonBar.Location = New System.Drawing.Point(3, 0)
        Me.TaskCreateRibbonBar.Name = "TaskCreateRibbonBar"
        Me.TaskCreateRibbonBar.Size = New System.Drawing.Size(149, 100)
        Me.TaskCreateRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.TaskCreateRibbonBar.TabIndex = 1
        Me.TaskCreateRibbonBar.Text = "Create"
        Me.TaskCreateRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskCreateRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'CreateTaskListButtonItem
        '
        Me.CreateTaskListButtonItem.ButtonDescription = Nothing
        CType(Me.CreateTaskListButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CreateTaskListButtonItem.HelpPath = ""
        CType(Me.CreateTaskListButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("CreateTaskListButtonItem.Image"), System.Drawing.Image)
        CType(Me.CreateTaskListButtonItem, DevComponents.DotNetBar.ButtonItem).ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.CreateTaskListButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.CreateTaskListButtonItem.Name = "CreateTaskListButtonItem"
        Me.CreateTaskListButtonItem.PseudoHotKeys = ""
        CType(Me.CreateTaskListButtonItem, DevComponents.DotNetBar.ButtonItem).SubItemsExpandWidth = 14
        CType(Me.CreateTaskListButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "New task list"
        '
        'TaskAddGeneralButtonItem
        '
        CType(Me.TaskAddGeneralButtonItem, DevComponents.DotNetBar.ButtonItem).AutoExpandOnClick = True
        Me.TaskAddGeneralButtonItem.ButtonDescription = Nothing
        CType(Me.TaskAddGeneralButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.TaskAddGeneralButtonItem.HelpPath = ""
        CType(Me.TaskAddGeneralButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("TaskAddGeneralButtonItem.Image"), System.Drawing.Image)
        CType(Me.TaskAddGeneralButtonItem, DevComponents.DotNetBar.ButtonItem).ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.TaskAddGeneralButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.TaskAddGeneralButtonItem.Name = "TaskAddGeneralButtonItem"
        Me.TaskAddGeneralButtonItem.PseudoHotKeys = ""
        CType(Me.TaskAddGeneralButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Add general task"
        '
        'TaskEditRibbonBar
        '
        Me.TaskEditRibbonBar.AutoOverflowEnabled = True
        Me.TaskEditRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskEditRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskEditRibbonBar.ContainerControlProcessDialogKey = True
        Me.TaskEditRibbonBar.DragDropSupport = True
        Me.TaskEditRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.TaskEditItemContainer, Me.TaskMoveItemContainer})
        Me.TaskEditRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.TaskEditRibbonBar.Location = New System.Drawing.Point(155, 0)
        Me.TaskEditRibbonBar.Name = "TaskEditRibbonBar"
        Me.TaskEditRibbonBar.Size = New System.Drawing.Size(173, 100)
        Me.TaskEditRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.TaskEditRibbonBar.TabIndex = 0
        Me.TaskEditRibbonBar.Text = "Tasks"
        Me.TaskEditRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskEditRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'TaskEditItemContainer
        '
        Me.TaskEditItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskEditItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.TaskEditItemContainer.Name = "TaskEditItemContainer"
        Me.TaskEditItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.TaskEditButtonItem, Me.TaskDeleteButtonItem, Me.RefreshTasksButtonItem})
        Me.TaskEditItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskEditItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'TaskEditButtonItem
        '
        Me.TaskEditButtonItem.ButtonDescription = Nothing
        CType(Me.TaskEditButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.TaskEditButtonItem.Enabled = False
        Me.TaskEditButtonItem.HelpPath = ""
        CType(Me.TaskEditButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("TaskEditButtonItem.Image"), System.Drawing.Image)
        Me.TaskEditButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.TaskEditButtonItem.Name = "TaskEditButtonItem"
        Me.TaskEditButtonItem.PseudoHotKeys = ""
        Me.TaskEditButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlE)
        CType(Me.TaskEditButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Properties"
        CType(Me.TaskEditButtonItem, DevComponents.DotNetBar.ButtonItem).Tooltip = "Properties"
        '
        'TaskDeleteButtonItem
        '
        Me.TaskDeleteButtonItem.ButtonDescription = Nothing
        CType(Me.TaskDeleteButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.TaskDeleteButtonItem.Enabled = False
        Me.TaskDeleteButtonItem.HelpPath = ""
        CType(Me.TaskDeleteButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("TaskDeleteButtonItem.Image"), System.Drawing.Image)
        Me.TaskDeleteButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.TaskDeleteButtonItem.Name = "TaskDeleteButtonItem"
        Me.TaskDeleteButtonItem.PseudoHotKeys = ""
        Me.TaskDeleteButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        CType(Me.TaskDeleteButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Delete"
        CType(Me.TaskDeleteButtonItem, DevComponents.DotNetBar.ButtonItem).Tooltip = "Delete"
        '
        'RefreshTasksButtonItem
        '
        Me.RefreshTasksButtonItem.ButtonDescription = Nothing
        CType(Me.RefreshTasksButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RefreshTasksButtonItem.HelpPath = ""
        CType(Me.RefreshTasksButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("RefreshTasksButtonItem.Image"), System.Drawing.Image)
        Me.RefreshTasksButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.RefreshTasksButtonItem.Name = "RefreshTasksButtonItem"
        Me.RefreshTasksButtonItem.PseudoHotKeys = ""
        Me.RefreshTasksButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F5)
        Me.RefreshTasksButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlR)
        CType(Me.RefreshTasksButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Refresh"
        CType(Me.RefreshTasksButtonItem, DevComponents.DotNetBar.ButtonItem).Tooltip = "Refresh"
        '
        'TaskMoveItemContainer
        '
        Me.TaskMoveItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskMoveItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.TaskMoveItemContainer.Name = "TaskMoveItemContainer"
        Me.TaskMoveItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.TaskMoveButtonItem})
        Me.TaskMoveItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaskMoveItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'TaskMoveButtonItem
        '
        Me.TaskMoveButtonItem.ButtonDescription = Nothing
        CType(Me.TaskMoveButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.TaskMoveButtonItem.HelpPath = ""
        CType(Me.TaskMoveButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("TaskMoveButtonItem.Image"), System.Drawing.Image)
        Me.TaskMoveButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.TaskMoveButtonItem.Name = "TaskMoveButtonItem"
        Me.TaskMoveButtonItem.PseudoHotKeys = ""
        CType(Me.TaskMoveButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Move"
        CType(Me.TaskMoveButtonItem, DevComponents.DotNetBar.ButtonItem).Tooltip = "Move"
        '
        'SearchRibbonPanel
        '
        Me.SearchRibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SearchRibbonPanel.Controls.Add(Me.SearchHelpRibbonBar)
        Me.SearchRibbonPanel.Controls.Add(Me.SearchStatisticsRibbonBar)
        Me.SearchRibbonPanel.Controls.Add(Me.PrintSearchResultsRibbonBar)
        Me.SearchRibbonPanel.Controls.Add(Me.SearchViewRibbonBar)
        Me.SearchRibbonPanel.Controls.Add(Me.SearchRibbonBar)
        Me.SearchRibbonPanel.Controls.Add(Me.SearchSettingsRibbonBar)
        Me.SearchRibbonPanel.Controls.Add(Me.SearchNavigationRibbonBar)
        Me.SearchRibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SearchRibbonPanel.Location = New System.Drawing.Point(0, 65)
        Me.SearchRibbonPanel.Name = "SearchRibbonPanel"
        Me.SearchRibbonPanel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.SearchRibbonPanel.Size = New System.Drawing.Size(1273, 97)
        Me.SearchRibbonPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchRibbonPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchRibbonPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchRibbonPanel.TabIndex = 5
        Me.SearchRibbonPanel.Visible = False
        '
        'SearchHelpRibbonBar
        '
        Me.SearchHelpRibbonBar.AutoOverflowEnabled = True
        Me.SearchHelpRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchHelpRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchHelpRibbonBar.ContainerControlProcessDialogKey = True
        Me.SearchHelpRibbonBar.DragDropSupport = True
        Me.SearchHelpRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SearchHelpButtonItem})
        Me.SearchHelpRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SearchHelpRibbonBar.Location = New System.Drawing.Point(1075, 0)
        Me.SearchHelpRibbonBar.Name = "SearchHelpRibbonBar"
        Me.SearchHelpRibbonBar.Size = New System.Drawing.Size(83, 110)
        Me.SearchHelpRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SearchHelpRibbonBar.TabIndex = 34
        Me.SearchHelpRibbonBar.Text = "!Help"
        Me.SearchHelpRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchHelpRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'SearchHelpButtonItem
        '
        Me.SearchHelpButtonItem.ButtonDescription = Nothing
        CType(Me.SearchHelpButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SearchHelpButtonItem.HelpPath = Nothing
        CType(Me.SearchHelpButtonItem, DevComponents.DotNetBar.ButtonItem).Image = My.Resources.Resources.Help2_32x32
        CType(Me.SearchHelpButtonItem, DevComponents.DotNetBar.ButtonItem).ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.SearchHelpButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.SearchHelpButtonItem.Name = "SearchHelpButtonItem"
        Me.SearchHelpButtonItem.PseudoHotKeys = ""
        Me.SearchHelpButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        CType(Me.SearchHelpButtonItem, DevComponents.DotNetBar.ButtonItem).SubItemsExpandWidth = 14
        CType(Me.SearchHelpButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "!Help"
        CType(Me.SearchHelpButtonItem, DevComponents.DotNetBar.ButtonItem).Tooltip = "!Help"
        '
        'SearchStatisticsRibbonBar
        '
        Me.SearchStatisticsRibbonBar.AutoOverflowEnabled = True
        Me.SearchStatisticsRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchStatisticsRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchStatisticsRibbonBar.ContainerControlProcessDialogKey = True
        Me.SearchStatisticsRibbonBar.DragDropSupport = True
        Me.SearchStatisticsRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SearchStatisticsButtonItem})
        Me.SearchStatisticsRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SearchStatisticsRibbonBar.Location = New System.Drawing.Point(990, 0)
        Me.SearchStatisticsRibbonBar.Name = "SearchStatisticsRibbonBar"
        Me.SearchStatisticsRibbonBar.Size = New System.Drawing.Size(83, 110)
        Me.SearchStatisticsRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SearchStatisticsRibbonBar.TabIndex = 33
        Me.SearchStatisticsRibbonBar.Text = "RibbonBar1"
        Me.SearchStatisticsRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchStatisticsRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'SearchStatisticsButtonItem
        '
        Me.SearchStatisticsButtonItem.ButtonDescription = Nothing
        CType(Me.SearchStatisticsButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SearchStatisticsButtonItem.HelpPath = Nothing
        CType(Me.SearchStatisticsButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("SearchStatisticsButtonItem.Image"), System.Drawing.Image)
        CType(Me.SearchStatisticsButtonItem, DevComponents.DotNetBar.ButtonItem).ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.SearchStatisticsButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.SearchStatisticsButtonItem.Name = "SearchStatisticsButtonItem"
        Me.SearchStatisticsButtonItem.PseudoHotKeys = ""
        CType(Me.SearchStatisticsButtonItem, DevComponents.DotNetBar.ButtonItem).SubItemsExpandWidth = 14
        CType(Me.SearchStatisticsButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "ButtonItem2"
        '
        'PrintSearchResultsRibbonBar
        '
        Me.PrintSearchResultsRibbonBar.AutoOverflowEnabled = True
        Me.PrintSearchResultsRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PrintSearchResultsRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PrintSearchResultsRibbonBar.ContainerControlProcessDialogKey = True
        Me.PrintSearchResultsRibbonBar.DragDropSupport = True
        Me.PrintSearchResultsRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.PrintSearchResultsButtonItem})
        Me.PrintSearchResultsRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.PrintSearchResultsRibbonBar.Location = New System.Drawing.Point(905, 0)
        Me.PrintSearchResultsRibbonBar.Name = "PrintSearchResultsRibbonBar"
        Me.PrintSearchResultsRibbonBar.Size = New System.Drawing.Size(79, 110)
        Me.PrintSearchResultsRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.PrintSearchResultsRibbonBar.TabIndex = 32
        Me.PrintSearchResultsRibbonBar.Text = "Print search results"
        Me.PrintSearchResultsRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PrintSearchResultsRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'PrintSearchResultsButtonItem
        '
        Me.PrintSearchResultsButtonItem.ButtonDescription = Nothing
        CType(Me.PrintSearchResultsButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.PrintSearchResultsButtonItem.Enabled = False
        Me.PrintSearchResultsButtonItem.HelpPath = ""
        CType(Me.PrintSearchResultsButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("PrintSearchResultsButtonItem.Image"), System.Drawing.Image)
        CType(Me.PrintSearchResultsButtonItem, DevComponents.DotNetBar.ButtonItem).ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.PrintSearchResultsButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.PrintSearchResultsButtonItem.Name = "PrintSearchResultsButtonItem"
        Me.PrintSearchResultsButtonItem.PseudoHotKeys = ""
        CType(Me.PrintSearchResultsButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Print search results"
        '
        'SearchViewRibbonBar
        '
        Me.SearchViewRibbonBar.AutoOverflowEnabled = True
        Me.SearchViewRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchViewRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchViewRibbonBar.ContainerControlProcessDialogKey = True
        Me.SearchViewRibbonBar.DragDropSupport = True
        Me.SearchViewRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SearchListViewContainer})
        Me.SearchViewRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SearchViewRibbonBar.Location = New System.Drawing.Point(3, 0)
        Me.SearchViewRibbonBar.Name = "SearchViewRibbonBar"
        Me.SearchViewRibbonBar.Size = New System.Drawing.Size(177, MAX_NOTIFICATION_MARK_NUMBER)
        Me.SearchViewRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SearchViewRibbonBar.TabIndex = 31
        Me.SearchViewRibbonBar.Text = "View"
        Me.SearchViewRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchViewRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'SearchListViewContainer
        '
        Me.SearchListViewContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchListViewContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.SearchListViewContainer.Name = "SearchListViewContainer"
        Me.SearchListViewContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SearchDetailedViewButtonItem, Me.SearchListViewButtonItem, Me.SearchResultViewComboBox})
        Me.SearchListViewContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchListViewContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'SearchDetailedViewButtonItem
        '
        Me.SearchDetailedViewButtonItem.ButtonDescription = Nothing
        Me.SearchDetailedViewButtonItem.HelpPath = ""
        Me.SearchDetailedViewButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.SearchDetailedViewButtonItem.Name = "SearchDetailedViewButtonItem"
        Me.SearchDetailedViewButtonItem.PseudoHotKeys = ""
        CType(Me.SearchDetailedViewButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "DetailedResult"
        '
        'SearchListViewButtonItem
        '
        Me.SearchListViewButtonItem.ButtonDescription = Nothing
        Me.SearchListViewButtonItem.HelpPath = ""
        Me.SearchListViewButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.SearchListViewButtonItem.Name = "SearchListViewButtonItem"
        Me.SearchListViewButtonItem.PseudoHotKeys = ""
        CType(Me.SearchListViewButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "List result"
        '
        'SearchResultViewComboBox
        '
        Me.SearchResultViewComboBox.Caption = "SearchResultViewComboBox"
        Me.SearchResultViewComboBox.ComboWidth = 164
        Me.SearchResultViewComboBox.DropDownHeight = 106
        Me.SearchResultViewComboBox.ItemHeight = 18
        Me.SearchResultViewComboBox.Name = "SearchResultViewComboBox"
        '
        'SearchRibbonBar
        '
        Me.SearchRibbonBar.AutoOverflowEnabled = True
        Me.SearchRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchRibbonBar.ContainerControlProcessDialogKey = True
        Me.SearchRibbonBar.DragDropSupport = True
        Me.SearchRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SearchListAllButtonItem})
        Me.SearchRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SearchRibbonBar.Location = New System.Drawing.Point(828, 0)
        Me.SearchRibbonBar.Name = "SearchRibbonBar"
        Me.SearchRibbonBar.Size = New System.Drawing.Size(70, 110)
        Me.SearchRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SearchRibbonBar.TabIndex = 30
        Me.SearchRibbonBar.Text = "General_Search"
        Me.SearchRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'SearchListAllButtonItem
        '
        Me.SearchListAllButtonItem.ButtonDescription = Nothing
        CType(Me.SearchListAllButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SearchListAllButtonItem.HelpPath = ""
        CType(Me.SearchListAllButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("SearchListAllButtonItem.Image"), System.Drawing.Image)
        CType(Me.SearchListAllButtonItem, DevComponents.DotNetBar.ButtonItem).ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.SearchListAllButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.SearchListAllButtonItem.Name = "SearchListAllButtonItem"
        Me.SearchListAllButtonItem.PseudoHotKeys = ""
        CType(Me.SearchListAllButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "List all my searches"
        '
        'SearchSettingsRibbonBar
        '
        Me.SearchSettingsRibbonBar.AutoOverflowEnabled = True
        Me.SearchSettingsRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchSettingsRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchSettingsRibbonBar.ContainerControlProcessDialogKey = True
        Me.SearchSettingsRibbonBar.DragDropSupport = True
        Me.SearchSettingsRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemsPerPageContainer, Me.SearchResultSortSettingContainer, Me.SearchResultNumberSettingContainer})
        Me.SearchSettingsRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SearchSettingsRibbonBar.Location = New System.Drawing.Point(292, 0)
        Me.SearchSettingsRibbonBar.Name = "SearchSettingsRibbonBar"
        Me.SearchSettingsRibbonBar.Size = New System.Drawing.Size(530, MAX_NOTIFICATION_MARK_NUMBER)
        Me.SearchSettingsRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SearchSettingsRibbonBar.TabIndex = 4
        Me.SearchSettingsRibbonBar.Text = "Settings"
        Me.SearchSettingsRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchSettingsRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemsPerPageContainer
        '
        Me.ItemsPerPageContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemsPerPageContainer.ItemSpacing = 0
        Me.ItemsPerPageContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemsPerPageContainer.Name = "ItemsPerPageContainer"
        Me.ItemsPerPageContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemsPerPageLabel, Me.ItemsComboBox})
        Me.ItemsPerPageContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemsPerPageContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemsPerPageLabel
        '
        Me.ItemsPerPageLabel.Name = "ItemsPerPageLabel"
        Me.ItemsPerPageLabel.PaddingLeft = 3
        Me.ItemsPerPageLabel.Text = "Items per page"
        '
        'ItemsComboBox
        '
        Me.ItemsComboBox.ComboWidth = 100
        Me.ItemsComboBox.DropDownHeight = 106
        Me.ItemsComboBox.ItemHeight = 18
        Me.ItemsComboBox.Name = "ItemsComboBox"
        '
        'SearchResultSortSettingContainer
        '
        Me.SearchResultSortSettingContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchResultSortSettingContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.SearchResultSortSettingContainer.Name = "SearchResultSortSettingContainer"
        Me.SearchResultSortSettingContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SortByLabel, Me.SortComboBox})
        Me.SearchResultSortSettingContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchResultSortSettingContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'SortByLabel
        '
        Me.SortByLabel.Name = "SortByLabel"
        Me.SortByLabel.PaddingLeft = 3
        Me.SortByLabel.Text = "Sort by"
        '
        'SortComboBox
        '
        Me.SortComboBox.ComboWidth = 180
        Me.SortComboBox.DropDownHeight = 120
        Me.SortComboBox.DropDownWidth = 180
        Me.SortComboBox.ItemHeight = 18
        Me.SortComboBox.Name = "SortComboBox"
        '
        'SearchResultNumberSettingContainer
        '
        Me.SearchResultNumberSettingContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchResultNumberSettingContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.SearchResultNumberSettingContainer.Name = "SearchResultNumberSettingContainer"
        Me.SearchResultNumberSettingContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SearchResultNumberLabel, Me.SearchResultNumberComboBox})
        Me.SearchResultNumberSettingContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchResultNumberSettingContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'SearchResultNumberLabel
        '
        Me.SearchResultNumberLabel.Name = "SearchResultNumberLabel"
        Me.SearchResultNumberLabel.PaddingLeft = 3
        Me.SearchResultNumberLabel.Text = "Number of search results"
        '
        'SearchResultNumberComboBox
        '
        Me.SearchResultNumberComboBox.ComboWidth = 230
        Me.SearchResultNumberComboBox.DropDownHeight = 120
        Me.SearchResultNumberComboBox.DropDownWidth = 180
        Me.SearchResultNumberComboBox.ItemHeight = 18
        Me.SearchResultNumberComboBox.Name = "SearchResultNumberComboBox"
        '
        'SearchNavigationRibbonBar
        '
        Me.SearchNavigationRibbonBar.AutoOverflowEnabled = True
        Me.SearchNavigationRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchNavigationRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchNavigationRibbonBar.ContainerControlProcessDialogKey = True
        Me.SearchNavigationRibbonBar.DragDropSupport = True
        Me.SearchNavigationRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SelectPageResultSearchItemContainer})
        Me.SearchNavigationRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.SearchNavigationRibbonBar.Location = New System.Drawing.Point(182, 0)
        Me.SearchNavigationRibbonBar.Name = "SearchNavigationRibbonBar"
        Me.SearchNavigationRibbonBar.Size = New System.Drawing.Size(108, MAX_NOTIFICATION_MARK_NUMBER)
        Me.SearchNavigationRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SearchNavigationRibbonBar.TabIndex = 3
        Me.SearchNavigationRibbonBar.Text = "Navigation"
        Me.SearchNavigationRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchNavigationRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'SelectPageResultSearchItemContainer
        '
        Me.SelectPageResultSearchItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SelectPageResultSearchItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.SelectPageResultSearchItemContainer.Name = "SelectPageResultSearchItemContainer"
        Me.SelectPageResultSearchItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SelectPageLabelItem, Me.PageComboBox, Me.PageNavigatorSearchResultItemContainer})
        Me.SelectPageResultSearchItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SelectPageResultSearchItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'SelectPageLabelItem
        '
        Me.SelectPageLabelItem.Name = "SelectPageLabelItem"
        Me.SelectPageLabelItem.PaddingLeft = 3
        Me.SelectPageLabelItem.Text = "Go to page"
        '
        'PageComboBox
        '
        Me.PageComboBox.DropDownHeight = 106
        Me.PageComboBox.ItemHeight = 18
        Me.PageComboBox.Name = "PageComboBox"
        '
        'PageNavigatorSearchResultItemContainer
        '
        Me.PageNavigatorSearchResultItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PageNavigatorSearchResultItemContainer.Name = "PageNavigatorSearchResultItemContainer"
        Me.PageNavigatorSearchResultItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.FirstPageButton, Me.PreviousPageButton, Me.NextPageButton, Me.LastPageButton})
        Me.PageNavigatorSearchResultItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PageNavigatorSearchResultItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'FirstPageButton
        '
        Me.FirstPageButton.ButtonDescription = Nothing
        Me.FirstPageButton.Enabled = False
        Me.FirstPageButton.HelpPath = ""
        CType(Me.FirstPageButton, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("FirstPageButton.Image"), System.Drawing.Image)
        Me.FirstPageButton.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.FirstPageButton.Name = "FirstPageButton"
        Me.FirstPageButton.PseudoHotKeys = ""
        CType(Me.FirstPageButton, DevComponents.DotNetBar.ButtonItem).Text = "ButtonItem3"
        '
        'PreviousPageButton
        '
        Me.PreviousPageButton.ButtonDescription = Nothing
        Me.PreviousPageButton.Enabled = False
        Me.PreviousPageButton.HelpPath = ""
        CType(Me.PreviousPageButton, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("PreviousPageButton.Image"), System.Drawing.Image)
        Me.PreviousPageButton.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.PreviousPageButton.Name = "PreviousPageButton"
        Me.PreviousPageButton.PseudoHotKeys = ""
        CType(Me.PreviousPageButton, DevComponents.DotNetBar.ButtonItem).Text = "PreviousPageButton"
        '
        'NextPageButton
        '
        Me.NextPageButton.ButtonDescription = Nothing
        Me.NextPageButton.Enabled = False
        Me.NextPageButton.HelpPath = ""
        CType(Me.NextPageButton, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("NextPageButton.Image"), System.Drawing.Image)
        Me.NextPageButton.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.NextPageButton.Name = "NextPageButton"
        Me.NextPageButton.PseudoHotKeys = ""
        CType(Me.NextPageButton, DevComponents.DotNetBar.ButtonItem).Text = "AB_SaveToDesktopButtonItem"
        '
        'LastPageButton
        '
        Me.LastPageButton.ButtonDescription = Nothing
        Me.LastPageButton.Enabled = False
        Me.LastPageButton.HelpPath = ""
        CType(Me.LastPageButton, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("LastPageButton.Image"), System.Drawing.Image)
        Me.LastPageButton.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.LastPageButton.Name = "LastPageButton"
        Me.LastPageButton.PseudoHotKeys = ""
        CType(Me.LastPageButton, DevComponents.DotNetBar.ButtonItem).Text = "AB_SendByEmailButtonItem"
        '
        'TaxonomiRibbonPanel
        '
        Me.TaxonomiRibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.TaxonomiRibbonPanel.Controls.Add(Me.TaxonomyCreateRibbonBar)
        Me.TaxonomiRibbonPanel.Controls.Add(Me.JournalRibbonBar)
        Me.TaxonomiRibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaxonomiRibbonPanel.Location = New System.Drawing.Point(0, 65)
        Me.TaxonomiRibbonPanel.Name = "TaxonomiRibbonPanel"
        Me.TaxonomiRibbonPanel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.TaxonomiRibbonPanel.Size = New System.Drawing.Size(1273, 97)
        Me.TaxonomiRibbonPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaxonomiRibbonPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaxonomiRibbonPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaxonomiRibbonPanel.TabIndex = 3
        Me.TaxonomiRibbonPanel.Visible = False
        '
        'TaxonomyCreateRibbonBar
        '
        Me.TaxonomyCreateRibbonBar.AutoOverflowEnabled = True
        Me.TaxonomyCreateRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaxonomyCreateRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaxonomyCreateRibbonBar.ContainerControlProcessDialogKey = True
        Me.TaxonomyCreateRibbonBar.DragDropSupport = True
        Me.TaxonomyCreateRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.JournalCreateButtonItem})
        Me.TaxonomyCreateRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.TaxonomyCreateRibbonBar.Location = New System.Drawing.Point(3, 0)
        Me.TaxonomyCreateRibbonBar.Name = "TaxonomyCreateRibbonBar"
        Me.TaxonomyCreateRibbonBar.Size = New System.Drawing.Size(59, 100)
        Me.TaxonomyCreateRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.TaxonomyCreateRibbonBar.TabIndex = 4
        Me.TaxonomyCreateRibbonBar.Text = "Create"
        Me.TaxonomyCreateRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaxonomyCreateRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'JournalCreateButtonItem
        '
        Me.JournalCreateButtonItem.ButtonDescription = Nothing
        CType(Me.JournalCreateButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.JournalCreateButtonItem.HelpPath = ""
        CType(Me.JournalCreateButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("JournalCreateButtonItem.Image"), System.Drawing.Image)
        CType(Me.JournalCreateButtonItem, DevComponents.DotNetBar.ButtonItem).ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.JournalCreateButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.JournalCreateButtonItem.Name = "JournalCreateButtonItem"
        Me.JournalCreateButtonItem.PseudoHotKeys = ""
        Me.JournalCreateButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlN)
        CType(Me.JournalCreateButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Create"
        '
        'JournalRibbonBar
        '
        Me.JournalRibbonBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.JournalRibbonBar.AutoOverflowEnabled = True
        Me.JournalRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.JournalRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.JournalRibbonBar.ContainerControlProcessDialogKey = True
        Me.JournalRibbonBar.DragDropSupport = True
        Me.JournalRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer16, Me.ItemContainer6})
        Me.JournalRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.JournalRibbonBar.Location = New System.Drawing.Point(-11, 0)
        Me.JournalRibbonBar.Name = "JournalRibbonBar"
        Me.JournalRibbonBar.Size = New System.Drawing.Size(237, 100)
        Me.JournalRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.JournalRibbonBar.TabIndex = 3
        Me.JournalRibbonBar.Text = "Action"
        Me.JournalRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.JournalRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer16
        '
        Me.ItemContainer16.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer16.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer16.Name = "ItemContainer16"
        Me.ItemContainer16.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.JournalEditButtonItem, Me.JournalDeleteButtonItem, Me.JournalRefreshButtonItem})
        Me.ItemContainer16.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer16.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'JournalEditButtonItem
        '
        Me.JournalEditButtonItem.ButtonDescription = Nothing
        CType(Me.JournalEditButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.JournalEditButtonItem.HelpPath = ""
        CType(Me.JournalEditButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("JournalEditButtonItem.Image"), System.Drawing.Image)
        Me.JournalEditButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.JournalEditButtonItem.Name = "JournalEditButtonItem"
        Me.JournalEditButtonItem.PseudoHotKeys = ""
        Me.JournalEditButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlE)
        CType(Me.JournalEditButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Properties"
        '
        'JournalDeleteButtonItem
        '
        Me.JournalDeleteButtonItem.ButtonDescription = Nothing
        CType(Me.JournalDeleteButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.JournalDeleteButtonItem.HelpPath = ""
        CType(Me.JournalDeleteButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("JournalDeleteButtonItem.Image"), System.Drawing.Image)
        Me.JournalDeleteButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.JournalDeleteButtonItem.Name = "JournalDeleteButtonItem"
        Me.JournalDeleteButtonItem.PseudoHotKeys = ""
        Me.JournalDeleteButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        CType(Me.JournalDeleteButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Delete"
        '
        'JournalRefreshButtonItem
        '
        Me.JournalRefreshButtonItem.ButtonDescription = Nothing
        CType(Me.JournalRefreshButtonItem, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.JournalRefreshButtonItem.HelpPath = ""
        CType(Me.JournalRefreshButtonItem, DevComponents.DotNetBar.ButtonItem).Image = CType(resources.GetObject("JournalRefreshButtonItem.Image"), System.Drawing.Image)
        Me.JournalRefreshButtonItem.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Me.JournalRefreshButtonItem.Name = "JournalRefreshButtonItem"
        Me.JournalRefreshButtonItem.PseudoHotKeys = ""
        Me.JournalRefreshButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F5)
        Me.JournalRefreshButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlR)
        CType(Me.JournalRefreshButtonItem, DevComponents.DotNetBar.ButtonItem).Text = "Refresh"
    End Sub
End Class
End Namespace
