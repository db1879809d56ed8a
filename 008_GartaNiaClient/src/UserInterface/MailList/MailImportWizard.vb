' The window that imports files into a mail list, written from its caller in this part
' (GartaNiaExplorer.MailList.vb: opened with the type of the current filter; on OK the filter shows the
' chosen type, for today).

Namespace UserInterface.MailList

    ''' <summary>
    ''' Imports files as new documents of a mail list: the mail list type, the case or folder the
    ''' documents go into and the files. Each file becomes a published document registered in the
    ''' mail list of the chosen type; the files themselves stay where they are. OK after the import;
    ''' MailListType is the type chosen.
    ''' </summary>
    Public Class MailImportWizard
        Inherits System.Windows.Forms.Form

        Private ReadOnly _Layout As New System.Windows.Forms.TableLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Fill, .ColumnCount = 2, .RowCount = 4}
        Private ReadOnly _TypeComboBox As New System.Windows.Forms.ComboBox() With {.Dock = System.Windows.Forms.DockStyle.Fill, .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList}
        Private ReadOnly _LocationButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Fill, .Text = "..."}
        Private ReadOnly _FilesListBox As New System.Windows.Forms.ListBox() With {.Dock = System.Windows.Forms.DockStyle.Fill, .SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended, .HorizontalScrollbar = True}
        Private ReadOnly _FileButtons As New System.Windows.Forms.FlowLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Fill, .FlowDirection = System.Windows.Forms.FlowDirection.TopDown, .AutoSize = True}
        Private ReadOnly _AddButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Add"), .AutoSize = True}
        Private ReadOnly _RemoveButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Remove"), .AutoSize = True}
        Private ReadOnly _Buttons As New System.Windows.Forms.FlowLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 34, .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft}
        Private ReadOnly _CancelButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Cancel"), .AutoSize = True, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        Private ReadOnly _ImportButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Import"), .AutoSize = True, .Enabled = False}
        Private ReadOnly _PreselectedTypeId As Integer?
        Private _MailListTypes As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.MailList.MailListType)
        Private _Location As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase

        ''' <summary>The wizard with the type mailListTypeId chosen (Nothing or -1: none).</summary>
        Public Sub New(mailListTypeId As Integer?)
            _PreselectedTypeId = mailListTypeId
            Text = Global.GartaNia.Fundamentals.Label.GetLabel("@MailList_Import")
            Size = New Size(520, 420)
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            ShowInTaskbar = False
            _Layout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
            _Layout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100))
            _Layout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            _Layout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            _Layout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100))
            _Layout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            _Layout.Controls.Add(New System.Windows.Forms.Label() With {.AutoSize = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@MailList_Type")}, 0, 0)
            _Layout.Controls.Add(_TypeComboBox, 1, 0)
            _Layout.Controls.Add(New System.Windows.Forms.Label() With {.AutoSize = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Location")}, 0, 1)
            _Layout.Controls.Add(_LocationButton, 1, 1)
            _Layout.Controls.Add(New System.Windows.Forms.Label() With {.AutoSize = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Files")}, 0, 2)
            _Layout.Controls.Add(_FilesListBox, 1, 2)
            _FileButtons.Controls.AddRange(New System.Windows.Forms.Control() {_AddButton, _RemoveButton})
            _Layout.Controls.Add(_FileButtons, 1, 3)
            _Buttons.Controls.AddRange(New System.Windows.Forms.Control() {_CancelButton, _ImportButton})
            Controls.Add(_Layout)
            Controls.Add(_Buttons)
            CancelButton = _CancelButton
            AddHandler _LocationButton.Click, AddressOf LocationButton_Click
            AddHandler _AddButton.Click, AddressOf AddButton_Click
            AddHandler _RemoveButton.Click, AddressOf RemoveButton_Click
            AddHandler _ImportButton.Click, AddressOf ImportButton_Click
            AddHandler _TypeComboBox.SelectedIndexChanged, Sub(sender As Object, e As EventArgs) UpdateImportButton()
        End Sub

        Private Shared ReadOnly Property Provider As Global.GartaNia.Fundamentals.Model.Provider
            Get
                Return Global.GartaNia.Client.Common.MyApplication.Provider
            End Get
        End Property

        ''' <summary>The mail list type chosen (Nothing: none).</summary>
        Public ReadOnly Property MailListType As Global.GartaNia.Fundamentals.Model.MailList.MailListType
            Get
                If _MailListTypes Is Nothing OrElse _TypeComboBox.SelectedIndex < 0 Then Return Nothing
                Return _MailListTypes(_TypeComboBox.SelectedIndex)
            End Get
        End Property

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            If Provider Is Nothing Then Return
            _MailListTypes = Global.GartaNia.Fundamentals.Model.MailList.MailListType.LoadAll(Provider, Global.GartaNia.Fundamentals.Model.MailList.MailListType.CheckPermission.Read)
            For Each type As Global.GartaNia.Fundamentals.Model.MailList.MailListType In _MailListTypes
                _TypeComboBox.Items.Add(type.Name)
                If _PreselectedTypeId.HasValue AndAlso type.MailListTypeId = _PreselectedTypeId.Value Then _TypeComboBox.SelectedIndex = _TypeComboBox.Items.Count - 1
            Next
            If _TypeComboBox.SelectedIndex < 0 AndAlso _MailListTypes.Count = 1 Then _TypeComboBox.SelectedIndex = 0
        End Sub

        Private Sub UpdateImportButton()
            _ImportButton.Enabled = MailListType IsNot Nothing AndAlso _Location IsNot Nothing AndAlso _FilesListBox.Items.Count > 0
        End Sub

        Private Sub LocationButton_Click(sender As Object, e As EventArgs)
            Dim location As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = Global.GartaNia.Client.UserInterface.Dialogs.SelectGartaNiaItem.PromptForCreateDocumentLocation(_Location)
            If location Is Nothing Then Return
            _Location = location
            _LocationButton.Text = location.Name
            UpdateImportButton()
        End Sub

        Private Sub AddButton_Click(sender As Object, e As EventArgs)
            Using dialog As New System.Windows.Forms.OpenFileDialog() With {.Multiselect = True}
                If dialog.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Return
                For Each path As String In dialog.FileNames
                    If Not _FilesListBox.Items.Contains(path) Then _FilesListBox.Items.Add(path)
                Next
            End Using
            UpdateImportButton()
        End Sub

        Private Sub RemoveButton_Click(sender As Object, e As EventArgs)
            For Each path As String In _FilesListBox.SelectedItems.Cast(Of String)().ToList()
                _FilesListBox.Items.Remove(path)
            Next
            UpdateImportButton()
        End Sub

        ''' <summary>Imports the files one by one; a failure stops the import and keeps the files not yet imported.</summary>
        Private Sub ImportButton_Click(sender As Object, e As EventArgs)
            Dim type As Global.GartaNia.Fundamentals.Model.MailList.MailListType = MailListType
            If type Is Nothing OrElse _Location Is Nothing Then Return
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try
                For Each path As String In _FilesListBox.Items.Cast(Of String)().ToList()
                    ImportFile(path, type)
                    _FilesListBox.Items.Remove(path)
                Next
            Catch ex As Exception
                Global.GartaNia.Client.Common.MyApplication.MsgBox(ex, MsgBoxStyle.Exclamation, Nothing, Me)
                UpdateImportButton()
                Return
            Finally
                Cursor = System.Windows.Forms.Cursors.Default
            End Try
            DialogResult = System.Windows.Forms.DialogResult.OK
            Close()
        End Sub

        Private Sub ImportFile(path As String, type As Global.GartaNia.Fundamentals.Model.MailList.MailListType)
            Dim document As Global.GartaNia.Fundamentals.Model.Document = Global.GartaNia.Fundamentals.Model.Document.Create(Provider)
            document.Title = IO.Path.GetFileNameWithoutExtension(path)
            document.Extension = IO.Path.GetExtension(path)
            document.CreationPath = path
            document.ParentId = _Location.Id
            document.ParentType = _Location.NodeType
            document.Responsible = Provider.UserId
            document.DocumentMailList = Global.GartaNia.Fundamentals.Model.MailList.DocumentMailList.Create(Provider)
            document.DocumentMailList.MailListTypeId = type.MailListTypeId
            Dim feedBackMessages As String = String.Empty
            Global.GartaNia.Fundamentals.Model.Document.CreateDocumentFromUploadedFile(document, path, Provider,
                Global.GartaNia.Fundamentals.Enums.CreateDocumentPrerequisites.CreateSingleDocument, System.Globalization.CultureInfo.CurrentCulture.Name,
                Global.GartaNia.Fundamentals.Enums.CreateDocumentType.Publish, True, False, 0, 1, False, feedBackMessages,
                Global.GartaNia.Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile.NoCopy, Nothing, Nothing, False, True)
        End Sub
    End Class

End Namespace
