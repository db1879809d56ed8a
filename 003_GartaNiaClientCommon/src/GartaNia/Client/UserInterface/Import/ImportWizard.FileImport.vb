' The import wizard window the client (008) opens for files sent to it (SendTo, ScanNote command lines)
' and for files dropped onto its explorers, written from those callers: TryCreate takes the command
' line's file paths, Show lists them with the location they go to and imports each file as a new
' document there (or as a new version of the target document).

Namespace Global.GartaNia.Client.UserInterface.Import
    Partial Public NotInheritable Class ImportWizard
        Inherits System.Windows.Forms.Form

        ''' <summary>The ribbon tab of the main window that was selected when the wizard was opened.</summary>
        Public Shared Property ExplorerOrganisationTab As Object

        ''' <summary>The location the documents go to.</summary>
        Public Property SelectedNode As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase

        ''' <summary>The files come from Outlook (dragged mails or attachments).</summary>
        Public Property IsDnDFromOutlook As Boolean

        ''' <summary>The files were sent by a scanner (ScanNote) rather than by the user.</summary>
        Public Property ImportFromScanNote As Boolean

        Private ReadOnly _Files As New List(Of String)
        Private _TargetDocument As Global.GartaNia.Fundamentals.Model.Document
        Private _AsNewVersion As Boolean
        Private ReadOnly _FilesListBox As New System.Windows.Forms.ListBox() With {.Dock = System.Windows.Forms.DockStyle.Fill, .HorizontalScrollbar = True}
        Private ReadOnly _LocationButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Top, .Height = 28}
        Private ReadOnly _Buttons As New System.Windows.Forms.FlowLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 34, .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft}
        Private ReadOnly _CancelButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Cancel"), .AutoSize = True, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        Private ReadOnly _ImportButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Import"), .AutoSize = True}

        ''' <summary>The number of files the wizard will import.</summary>
        Public ReadOnly Property FileUploadCount As Integer
            Get
                Return _Files.Count
            End Get
        End Property

        ''' <summary>
        ''' A wizard for the files named in commandLineItems (what is no file or folder, such as the
        ''' key /sendto, is skipped; a folder gives the files in it). False when no file is left.
        ''' </summary>
        Public Shared Function TryCreate(ByRef wizard As ImportWizard, commandLineItems As System.Collections.ObjectModel.ReadOnlyCollection(Of String), importFromScanNote As Boolean,
                                         owner As Object, destination As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase) As Boolean
            wizard = Nothing
            If commandLineItems Is Nothing Then Return False
            Dim files As New List(Of String)
            For Each item As String In commandLineItems
                If String.IsNullOrWhiteSpace(item) Then Continue For
                If IO.Directory.Exists(item) Then
                    files.AddRange(IO.Directory.GetFiles(item, "*", IO.SearchOption.AllDirectories))
                ElseIf IO.File.Exists(item) Then
                    files.Add(item)
                End If
            Next
            If files.Count = 0 Then Return False
            wizard = New ImportWizard()
            wizard._Files.AddRange(files)
            wizard.ImportFromScanNote = importFromScanNote
            wizard.SelectedNode = destination
            Return True
        End Function

        ''' <summary>As TryCreate(wizard, commandLineItems, False, Nothing, Nothing).</summary>
        Public Shared Function TryCreate(commandLineItems As System.Collections.ObjectModel.ReadOnlyCollection(Of String), ByRef wizard As ImportWizard) As Boolean
            Return TryCreate(wizard, commandLineItems, False, Nothing, Nothing)
        End Function

        ''' <summary>
        ''' Shows the wizard (as a dialog when modal). With targetDocument and asNewVersion the one
        ''' file becomes a new version of targetDocument; keepExtension keeps the document's extension.
        ''' </summary>
        Public Overloads Sub Show(owner As System.Windows.Forms.IWin32Window, modal As Boolean, targetDocument As Global.GartaNia.Fundamentals.Model.Document, asNewVersion As Boolean, keepExtension As Boolean)
            _TargetDocument = targetDocument
            _AsNewVersion = asNewVersion AndAlso targetDocument IsNot Nothing
            _FilesListBox.Items.Clear()
            _FilesListBox.Items.AddRange(_Files.ToArray())
            UpdateLocation()
            Global.GartaNia.Client.Common.MyApplication.ImportWizardIsOpened = True
            If modal Then
                ShowDialog(owner)
            Else
                MyBase.Show(owner)
            End If
        End Sub

        Private Sub New()
            Text = Global.GartaNia.Fundamentals.Label.GetLabel("@Import_Wizard")
            Size = New System.Drawing.Size(520, 400)
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            _Buttons.Controls.AddRange(New System.Windows.Forms.Control() {_CancelButton, _ImportButton})
            Controls.Add(_FilesListBox)
            Controls.Add(_LocationButton)
            Controls.Add(_Buttons)
            CancelButton = _CancelButton
            AddHandler _LocationButton.Click, AddressOf LocationButton_Click
            AddHandler _ImportButton.Click, AddressOf ImportButton_Click
        End Sub

        Protected Overrides Sub OnFormClosed(e As System.Windows.Forms.FormClosedEventArgs)
            Global.GartaNia.Client.Common.MyApplication.ImportWizardIsOpened = False
            MyBase.OnFormClosed(e)
        End Sub

        Private Sub UpdateLocation()
            If _AsNewVersion Then
                _LocationButton.Text = _TargetDocument.Title
                _LocationButton.Enabled = False
            Else
                _LocationButton.Text = If(SelectedNode Is Nothing, Global.GartaNia.Fundamentals.Label.GetLabel("@General_Location") & " ...", SelectedNode.Name)
            End If
            _ImportButton.Enabled = _AsNewVersion OrElse SelectedNode IsNot Nothing
        End Sub

        Private Sub LocationButton_Click(sender As Object, e As EventArgs)
            Dim location As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = Global.GartaNia.Client.UserInterface.Dialogs.SelectGartaNiaItem.PromptForCreateDocumentLocation(SelectedNode)
            If location IsNot Nothing Then SelectedNode = location
            UpdateLocation()
        End Sub

        Private Sub ImportButton_Click(sender As Object, e As EventArgs)
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try
                For Each path As String In _Files
                    Dim document As Global.GartaNia.Fundamentals.Model.Document
                    Dim createType As Global.GartaNia.Fundamentals.Enums.CreateDocumentType
                    If _AsNewVersion Then
                        document = _TargetDocument
                        createType = Global.GartaNia.Fundamentals.Enums.CreateDocumentType.NewVersion
                    Else
                        document = Global.GartaNia.Fundamentals.Model.Document.Create(provider)
                        document.Title = IO.Path.GetFileNameWithoutExtension(path)
                        document.Extension = IO.Path.GetExtension(path)
                        document.CreationPath = path
                        document.ParentId = SelectedNode.Id
                        document.ParentType = SelectedNode.NodeType
                        document.Responsible = provider.UserId
                        createType = Global.GartaNia.Fundamentals.Enums.CreateDocumentType.Draft
                    End If
                    Dim feedBackMessages As String = String.Empty
                    Global.GartaNia.Fundamentals.Model.Document.CreateDocumentFromUploadedFile(document, path, provider,
                        Global.GartaNia.Fundamentals.Enums.CreateDocumentPrerequisites.CreateSingleDocument, System.Globalization.CultureInfo.CurrentCulture.Name,
                        createType, False, False, 0, 1, False, feedBackMessages,
                        Global.GartaNia.Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile.NoCopy, Nothing, Nothing, False, True)
                    If _AsNewVersion Then Exit For
                Next
            Finally
                Cursor = System.Windows.Forms.Cursors.Default
            End Try
            DialogResult = System.Windows.Forms.DialogResult.OK
            Close()
        End Sub
    End Class
End Namespace
