' The constructor the wizard calls (New SelectParentNodeForAttachment(attachment, category)) and no
' piece of the dialog holds. It creates the creation buttons and the search control that the
' designer piece declares but does not create, runs the dialog's own set-up for the attachment's
' action type and joins the dialog's Load, Shown and button handlers.

Namespace UserInterface.Dialogs
    Partial Class SelectParentNodeForAttachment

        ''' <summary>
        ''' A dialog to pick the location (or, for a new version, the document) of attachment,
        ''' opened at initialNode when given.
        ''' </summary>
        Public Sub New(ByVal attachment As AttachmentDataSourceObject, ByVal initialNode As Fundamentals.Model.Nodes.NodeBase)
            MyBase.New()
            InitializeComponent()
            CreateToolbar()
            Me.Attachment = attachment
            Me.InitialNode = initialNode
            CustomizeViewAfterInitialization(attachment.ActionType)
            ControlLabelRender(attachment.ActionType)
            AddHandler Load, AddressOf SelectGartaNiaItem_Load
            AddHandler Shown, AddressOf SelectGartaNiaItem_Shown
        End Sub

        Private Sub CreateToolbar()
            CreateNewFileButton = New GartaNia.Client.GartaNiaRibbonButton("CreateNewFileButton", Label.GetLabel("@General_NewFile"))
            CreateNewFolderButton = New GartaNia.Client.GartaNiaRibbonButton("CreateNewFolderButton", Label.GetLabel("@General_NewFolder"))
            CreateNewDocumentFolderButton = New GartaNia.Client.GartaNiaRibbonButton("CreateNewDocumentFolderButton", Label.GetLabel("@General_NewDocumentFolder"))
            CreateNewMediaFolderButton = New GartaNia.Client.GartaNiaRibbonButton("CreateNewMediaFolderButton", Label.GetLabel("@General_NewMediaFolder"))
            CreateNewEmailFolderButton = New GartaNia.Client.GartaNiaRibbonButton("CreateNewEmailFolderButton", Label.GetLabel("@General_NewEmailFolder"))
            CreateNewAgendaFolderButton = New GartaNia.Client.GartaNiaRibbonButton("CreateNewAgendaFolderButton", Label.GetLabel("@General_NewAgendaFolder"))
            Dim toolbar As New DevComponents.DotNetBar.Bar() With {.Dock = System.Windows.Forms.DockStyle.Fill, .AutoSize = True}
            toolbar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {CreateNewFileButton, CreateNewFolderButton, CreateNewDocumentFolderButton, CreateNewMediaFolderButton, CreateNewEmailFolderButton, CreateNewAgendaFolderButton})
            SearchOUFileControl = New GartaNia.Client.UserInterface.Search.MultipleMoveSearchOUFile() With {.Dock = System.Windows.Forms.DockStyle.Fill}
            MainTableLayoutPanel.Controls.Add(toolbar, 0, 0)
            MainTableLayoutPanel.Controls.Add(SearchOUFileControl, 1, 0)
            AddHandler CreateNewFileButton.Click, AddressOf CreateNewFileButton_Click
            ' One handler serves all folder buttons; the sender decides the job.
            AddHandler CreateNewFolderButton.Click, AddressOf CreateNewDocumentFolderButton_Click
            AddHandler CreateNewDocumentFolderButton.Click, AddressOf CreateNewDocumentFolderButton_Click
            AddHandler CreateNewMediaFolderButton.Click, AddressOf CreateNewDocumentFolderButton_Click
            AddHandler CreateNewEmailFolderButton.Click, AddressOf CreateNewDocumentFolderButton_Click
            AddHandler CreateNewAgendaFolderButton.Click, AddressOf CreateNewDocumentFolderButton_Click
        End Sub

    End Class
End Namespace
