' The start page of the main window (the recently used cases and documents with a preview of the
' selected document), the document preview, the picture tile of the media explorer and the
' arguments of a settings change, written from their callers in this part, only the members they
' use.

Namespace UserInterface

    ''' <summary>
    ''' The settings a settings dialog changed: setting -> its value before the change.
    ''' </summary>
    Public Class ChangedSettingsDictionary
        Inherits Dictionary(Of Global.GartaNia.Fundamentals.Model.Setting.SettingEnum, Object)

        ''' <summary>True when the setting is among the changed ones.</summary>
        Public Function IsSettingValueChanged(setting As Global.GartaNia.Fundamentals.Model.Setting.SettingEnum) As Boolean
            Return ContainsKey(setting)
        End Function
    End Class

    ''' <summary>
    ''' What a settings dialog changed and what the user chose to do about it (e.g. restart).
    ''' </summary>
    Public Class SettingsChangedArgs
        Inherits EventArgs

        Public Sub New(changedSettingsDict As ChangedSettingsDictionary, resultConfirm As Global.GartaNia.UserInterface.Forms.MsgBoxForm.Jobs)
            Me.ChangedSettingsDict = changedSettingsDict
            Me.ResultConfirm = resultConfirm
        End Sub

        Public ReadOnly Property ChangedSettingsDict As ChangedSettingsDictionary
        Public ReadOnly Property ResultConfirm As Global.GartaNia.UserInterface.Forms.MsgBoxForm.Jobs
    End Class

End Namespace

Namespace UserInterface.DocumentPreview

    ''' <summary>
    ''' Shows a document read-only (its title, number, dates and description); text selected in it
    ''' can be copied.
    ''' </summary>
    Public Class DocumentPreview
        Inherits System.Windows.Forms.UserControl

        Private ReadOnly _TextBox As New System.Windows.Forms.RichTextBox() With {.Dock = System.Windows.Forms.DockStyle.Fill, .ReadOnly = True, .BorderStyle = System.Windows.Forms.BorderStyle.None, .BackColor = Color.White}

        Public Sub New()
            Controls.Add(_TextBox)
        End Sub

        ''' <summary>The document shown (Nothing: none).</summary>
        Public Property Document As Global.GartaNia.Fundamentals.Model.Document
            Get
                Return _Document
            End Get
            Set(value As Global.GartaNia.Fundamentals.Model.Document)
                _Document = value
                If value Is Nothing Then
                    _TextBox.Clear()
                    Return
                End If
                Dim text As New System.Text.StringBuilder()
                text.AppendLine(value.Title)
                text.AppendLine()
                text.AppendLine(value.Created.ToString())
                If Not String.IsNullOrEmpty(value.Description) Then
                    text.AppendLine()
                    text.AppendLine(value.Description)
                End If
                If Not String.IsNullOrEmpty(value.Summary) Then
                    text.AppendLine()
                    text.AppendLine(value.Summary)
                End If
                _TextBox.Text = text.ToString()
            End Set
        End Property
        Private _Document As Global.GartaNia.Fundamentals.Model.Document

        Public ReadOnly Property SelectedText As String
            Get
                Return _TextBox.SelectedText
            End Get
        End Property

        Public Sub CopySelectedText()
            If Not String.IsNullOrEmpty(_TextBox.SelectedText) Then System.Windows.Forms.Clipboard.SetText(_TextBox.SelectedText)
        End Sub
    End Class

End Namespace

Namespace UserInterface

    ''' <summary>
    ''' A tile of the media explorer: the thumbnail picture of an item with its title below.
    ''' </summary>
    Public Class ImageControl
        Inherits System.Windows.Forms.UserControl

        Private ReadOnly _PictureBox As New System.Windows.Forms.PictureBox() With {.Dock = System.Windows.Forms.DockStyle.Fill, .SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom}
        Private ReadOnly _TitleLabel As New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 18, .TextAlign = ContentAlignment.MiddleCenter, .AutoEllipsis = True}

        Public Sub New()
            Size = New Size(120, 120)
            Controls.Add(_PictureBox)
            Controls.Add(_TitleLabel)
        End Sub

        Public Sub New(item As OU.OUItem, image As Image)
            Me.New()
            OUItem = item
            Me.Image = image
        End Sub

        ''' <summary>The item the tile shows.</summary>
        Public Property OUItem As OU.OUItem
            Get
                Return _OUItem
            End Get
            Set(value As OU.OUItem)
                _OUItem = value
                _TitleLabel.Text = If(value Is Nothing, String.Empty, value.Title)
            End Set
        End Property
        Private _OUItem As OU.OUItem

        Public Property Image As Image
            Get
                Return _PictureBox.Image
            End Get
            Set(value As Image)
                _PictureBox.Image = value
            End Set
        End Property

        Public Property HelpPath As String = String.Empty
        ''' <summary>The editor of the title while it is renamed (none).</summary>
        Public Property NameCellEditor As System.Windows.Forms.Control
    End Class

End Namespace

Namespace UserInterface

    ''' <summary>
    ''' Base of the start page's lists of recently used items: a grid with one row per item
    ''' (name, type, last used). GridSelectionChanged follows the selection.
    ''' </summary>
    Public MustInherit Class MostRecentlyUsed
        Inherits BaseClasses.ExplorerBase

        Public Event GridSelectionChanged(sender As Object, item As OU.OUItem, node As DevComponents.AdvTree.Node)

        Public ReadOnly Grid As New System.Windows.Forms.DataGridView() With {.Dock = System.Windows.Forms.DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect,
            .AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill, .BackgroundColor = Color.White, .BorderStyle = System.Windows.Forms.BorderStyle.None}
        Protected ReadOnly Items As New List(Of Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem)

        Protected Sub New()
            Grid.Columns.Add("NameColumn", Global.GartaNia.Fundamentals.Label.GetLabel("@General_Name"))
            Grid.Columns.Add("TypeColumn", Global.GartaNia.Fundamentals.Label.GetLabel("@General_Type"))
            Grid.Columns.Add("LastUsedColumn", Global.GartaNia.Fundamentals.Label.GetLabel("@General_LastUsed"))
            Controls.Add(Grid)
            AddHandler Grid.SelectionChanged, AddressOf Grid_SelectionChanged
        End Sub

        ''' <summary>Which usage list the control shows.</summary>
        Public MustOverride ReadOnly Property MostRecentlyUsedId As Global.GartaNia.Fundamentals.Enums.MostRecentlyUsedId

        ''' <summary>Tells the selection again (GridSelectionChanged), e.g. after the list was shown again.</summary>
        Public Sub CheckSelection()
            If SelectedRowIndex >= 0 Then Grid_SelectionChanged(Grid, EventArgs.Empty)
        End Sub

        ''' <summary>How many items the list shows.</summary>
        Public Property NumberOfItems As Integer = 10

        ''' <summary>Loads the items of the list from the server.</summary>
        Protected MustOverride Function LoadItems(provider As Global.GartaNia.Fundamentals.Model.Provider) As IEnumerable(Of Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem)

        ''' <summary>The tree node that stands for an item.</summary>
        Protected MustOverride Function ToNode(item As Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem) As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase

        ''' <summary>Loads the list again, keeping the selected item where it still is listed.</summary>
        Public Sub RefreshList()
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            If provider Is Nothing Then Return
            Dim selected As Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem = SelectedItem
            Items.Clear()
            Dim loaded As IEnumerable(Of Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem) = LoadItems(provider)
            If loaded IsNot Nothing Then Items.AddRange(loaded.Take(Math.Max(0, NumberOfItems)))
            Grid.Rows.Clear()
            For Each item As Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem In Items
                Grid.Rows.Add(item.DisplayName, item.TypeName, item.LastUsed_LocalTime)
            Next
            Grid.ClearSelection()
            If selected IsNot Nothing Then SelectItem(selected.RecordId, selected.ParentType, True)
        End Sub

        Protected ReadOnly Property SelectedItem As Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem
            Get
                Return GetItemByRowIndex(SelectedRowIndex)
            End Get
        End Property

        Protected Function GetItemByRowIndex(rowIndex As Integer) As Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem
            If rowIndex < 0 OrElse rowIndex >= Items.Count Then Return Nothing
            Return Items(rowIndex)
        End Function

        ''' <summary>True while the list holds the focus.</summary>
        Public ReadOnly Property IsActive As Boolean
            Get
                Return Grid.ContainsFocus
            End Get
        End Property

        Public ReadOnly Property GridVisible As Boolean
            Get
                Return Visible AndAlso Grid.Visible
            End Get
        End Property

        Public ReadOnly Property RowsCount As Integer
            Get
                Return Grid.Rows.Count
            End Get
        End Property

        Public ReadOnly Property SelectedRowsCount As Integer
            Get
                Return Grid.SelectedRows.Count
            End Get
        End Property

        ''' <summary>The first selected row (-1: none).</summary>
        Public ReadOnly Property SelectedRowIndex As Integer
            Get
                If Grid.SelectedRows.Count = 0 Then Return -1
                Return GetSortedRowIndexList(Grid.SelectedRows)(0)
            End Get
        End Property

        ''' <summary>The editor of a cell while the name is edited (none).</summary>
        Public ReadOnly Property NameCellEditor As System.Windows.Forms.Control
            Get
                Return Grid.EditingControl
            End Get
        End Property

        ''' <summary>The row of the selected item (Nothing: none selected).</summary>
        Public Function GetSelectedOUItem() As OU.OUItem
            Dim item As Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem = SelectedItem
            If item Is Nothing Then Return Nothing
            Return OU.OUItem.ConvertNodeToOUItem(ToNode(item))
        End Function

        Public ReadOnly Property SelectedOuItem As OU.OUItem
            Get
                Return GetSelectedOUItem()
            End Get
        End Property

        Public Overrides ReadOnly Property SelectedObject As Object
            Get
                Return SelectedItem
            End Get
        End Property

        ''' <summary>Selects the row of the item (recordId of the given type).</summary>
        Public Sub SelectItem(recordId As Integer, nodeType As Global.GartaNia.Fundamentals.Enums.NodeType)
            SelectItem(recordId, nodeType, False)
        End Sub

        Private Sub SelectItem(recordId As Integer, nodeType As Global.GartaNia.Fundamentals.Enums.NodeType, ignoreType As Boolean)
            For index As Integer = 0 To Items.Count - 1
                If Items(index).RecordId = recordId Then
                    Grid.ClearSelection()
                    Grid.Rows(index).Selected = True
                    Grid.CurrentCell = Grid.Rows(index).Cells(0)
                    Return
                End If
            Next
        End Sub

        ''' <summary>The context menu of the selected row (open in the tree; remove from the list).</summary>
        Public Sub BuildAndShowContextMenuForSelectedRow()
            Dim index As Integer = SelectedRowIndex
            If index < 0 Then Return
            Dim menu As New System.Windows.Forms.ContextMenuStrip()
            Dim removeItem As System.Windows.Forms.ToolStripItem = menu.Items.Add(Global.GartaNia.Fundamentals.Label.GetLabel("@General_RemoveFromList"))
            AddHandler removeItem.Click,
                Sub(sender As Object, e As EventArgs)
                    Items.RemoveAt(index)
                    Grid.Rows.RemoveAt(index)
                End Sub
            Dim rowBounds As Rectangle = Grid.GetRowDisplayRectangle(index, False)
            menu.Show(Grid, New Point(rowBounds.Left + 20, rowBounds.Bottom))
        End Sub

        Private Sub Grid_SelectionChanged(sender As Object, e As EventArgs)
            Dim item As Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem = SelectedItem
            If item Is Nothing Then Return
            Dim node As New DevComponents.AdvTree.Node(item.DisplayName) With {.Tag = ToNode(item)}
            RaiseEvent GridSelectionChanged(Me, GetSelectedOUItem(), node)
        End Sub
    End Class

End Namespace

Namespace UserInterface.StartUp

    ''' <summary>
    ''' The cases used last. Files dropped on a row go to that case.
    ''' </summary>
    Public Class MostRecentlyUsedFile
        Inherits MostRecentlyUsed

        Public Overrides ReadOnly Property MostRecentlyUsedId As Global.GartaNia.Fundamentals.Enums.MostRecentlyUsedId
            Get
                Return Global.GartaNia.Fundamentals.Enums.MostRecentlyUsedId.File
            End Get
        End Property

        Public Sub New()
            AllowDrop = True
            Grid.AllowDrop = True
        End Sub

        ''' <summary>The cases listed.</summary>
        Public ReadOnly Property Files As List(Of Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedFile)
            Get
                Return Items.OfType(Of Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedFile)().ToList()
            End Get
        End Property

        Public ReadOnly Property SelectedFile As Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedFile
            Get
                Return TryCast(SelectedItem, Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedFile)
            End Get
        End Property

        Public Function GetFileByRowIndex(rowIndex As Integer) As Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedFile
            Return TryCast(GetItemByRowIndex(rowIndex), Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedFile)
        End Function

        ''' <summary>The case under the screen point (x, y); Nothing over no row.</summary>
        Public Function GetNodeByCoords(x As Integer, y As Integer) As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase
            Dim client As Point = Grid.PointToClient(New Point(x, y))
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = Grid.HitTest(client.X, client.Y)
            Dim file As Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedFile = GetFileByRowIndex(hit.RowIndex)
            If file Is Nothing Then Return Nothing
            Return file.ConvertToNode()
        End Function

        Protected Overrides Function LoadItems(provider As Global.GartaNia.Fundamentals.Model.Provider) As IEnumerable(Of Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem)
            Dim loaded = Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem.LoadMostRecentlyUsedDocumentsAndFiles(provider, 0, NumberOfItems)
            If loaded Is Nothing Then Return Nothing
            Return loaded.OfType(Of Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedFile)().Cast(Of Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem)()
        End Function

        Protected Overrides Function ToNode(item As Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem) As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase
            Return CType(item, Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedFile).ConvertToNode()
        End Function
    End Class

    ''' <summary>
    ''' The documents used last, optionally only those of one document format.
    ''' </summary>
    Public Class MostRecentlyUsedDocument
        Inherits MostRecentlyUsed

        Public Overrides ReadOnly Property MostRecentlyUsedId As Global.GartaNia.Fundamentals.Enums.MostRecentlyUsedId
            Get
                Return Global.GartaNia.Fundamentals.Enums.MostRecentlyUsedId.Document
            End Get
        End Property

        ''' <summary>The document format the list is limited to (0: all).</summary>
        Public Property DocumentFormatId As Integer

        Public ReadOnly Property SelectedDocument As Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedDocument
            Get
                Return TryCast(SelectedItem, Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedDocument)
            End Get
        End Property

        Public Function GetDocumentByRowIndex(rowIndex As Integer) As Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedDocument
            Return TryCast(GetItemByRowIndex(rowIndex), Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedDocument)
        End Function

        Protected Overrides Function LoadItems(provider As Global.GartaNia.Fundamentals.Model.Provider) As IEnumerable(Of Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem)
            If DocumentFormatId > 0 Then
                Return Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem.LoadMostRecentlyUsedDocumentsByDocumentFormat(provider, NumberOfItems, DocumentFormatId)
            End If
            Return Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem.LoadMostRecentlyUsedDocuments(provider, NumberOfItems, False)
        End Function

        Protected Overrides Function ToNode(item As Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem) As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase
            Return CType(item, Global.GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedDocument).ConvertToNode()
        End Function
    End Class

    ''' <summary>
    ''' The start page: the recently used cases and documents (NumberOfMru each; the documents
    ''' filtered by a document format) and, beside them, a preview of the selected document.
    ''' </summary>
    Public Class StartUpPage
        Inherits BaseClasses.ExplorerBase

        Public Event GridSelectionChanged(sender As Object, item As OU.OUItem, node As DevComponents.AdvTree.Node)
        Public Event DocumentPreviewControlAdded(documentPreviewControl As Global.GartaNia.Client.UserInterface.DocumentPreview.DocumentPreview)
        Public Event MostRecentlyUsedFile_DragDrop_Event(sender As Object, e As System.Windows.Forms.DragEventArgs)
        Public Event MostRecentlyUsedFile_DragOver_Event(sender As Object, e As System.Windows.Forms.DragEventArgs)
        Public Event MostRecentlyUsedFile_DragLeave_Event(sender As Object, e As EventArgs)

        Public ReadOnly MostRecentlyUsedFile As New MostRecentlyUsedFile() With {.Dock = System.Windows.Forms.DockStyle.Top, .Height = 200}
        Public ReadOnly MostRecentlyUsedDocument As New MostRecentlyUsedDocument() With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Public ReadOnly PreviewPanelButtonItem As New DevComponents.DotNetBar.ButtonItem("PreviewPanelButtonItem", Global.GartaNia.Fundamentals.Label.GetLabel("@General_Preview"))
        Public ReadOnly ViewButton_Documents As New DevComponents.DotNetBar.ButtonItem("ViewButton_Documents", Global.GartaNia.Fundamentals.Label.GetLabel("@General_Documents"))

        Private ReadOnly _DocumentFormatComboBox As New System.Windows.Forms.ComboBox() With {.Dock = System.Windows.Forms.DockStyle.Top, .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList}
        Private ReadOnly _ListPanel As New System.Windows.Forms.Panel() With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Private _DocumentFormats As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.DocumentFormat)
        Private _DocumentPreview As Global.GartaNia.Client.UserInterface.DocumentPreview.DocumentPreview
        Private _NumberOfMru As Integer = 10

        Public Sub New()
            _ListPanel.Controls.Add(MostRecentlyUsedDocument)
            _ListPanel.Controls.Add(_DocumentFormatComboBox)
            _ListPanel.Controls.Add(MostRecentlyUsedFile)
            Controls.Add(_ListPanel)
            AddHandler MostRecentlyUsedFile.GridSelectionChanged, AddressOf List_GridSelectionChanged
            AddHandler MostRecentlyUsedDocument.GridSelectionChanged, AddressOf List_GridSelectionChanged
            AddHandler MostRecentlyUsedFile.Grid.DragDrop, Sub(sender As Object, e As System.Windows.Forms.DragEventArgs) RaiseEvent MostRecentlyUsedFile_DragDrop_Event(MostRecentlyUsedFile, e)
            AddHandler MostRecentlyUsedFile.Grid.DragOver, Sub(sender As Object, e As System.Windows.Forms.DragEventArgs) RaiseEvent MostRecentlyUsedFile_DragOver_Event(MostRecentlyUsedFile, e)
            AddHandler MostRecentlyUsedFile.Grid.DragLeave, Sub(sender As Object, e As EventArgs) RaiseEvent MostRecentlyUsedFile_DragLeave_Event(MostRecentlyUsedFile, e)
            AddHandler _DocumentFormatComboBox.SelectedIndexChanged, AddressOf DocumentFormatComboBox_SelectedIndexChanged
        End Sub

        ''' <summary>How many cases and documents the lists show.</summary>
        Public Property NumberOfMru As Integer
            Get
                Return _NumberOfMru
            End Get
            Set(value As Integer)
                If value = _NumberOfMru Then Return
                _NumberOfMru = value
                RefreshMRUFiles(True)
                RefreshMRUDocuments(True)
            End Set
        End Property

        ''' <summary>The preview of the selected document; made when a document is first selected.</summary>
        Public ReadOnly Property DocumentPreview As Global.GartaNia.Client.UserInterface.DocumentPreview.DocumentPreview
            Get
                Return _DocumentPreview
            End Get
        End Property

        Public ReadOnly Property FocusIsInDocumentPreview As Boolean
            Get
                Return _DocumentPreview IsNot Nothing AndAlso _DocumentPreview.Visible AndAlso _DocumentPreview.ContainsFocus
            End Get
        End Property

        ''' <summary>Loads the recently used cases again (only when the page is shown unless force).</summary>
        Public Sub RefreshMRUFiles(force As Boolean)
            If Not force AndAlso Not Visible Then Return
            MostRecentlyUsedFile.NumberOfItems = _NumberOfMru
            MostRecentlyUsedFile.RefreshList()
        End Sub

        ''' <summary>Loads the recently used documents again (only when the page is shown unless force).</summary>
        Public Sub RefreshMRUDocuments(force As Boolean)
            If Not force AndAlso Not Visible Then Return
            MostRecentlyUsedDocument.NumberOfItems = _NumberOfMru
            MostRecentlyUsedDocument.RefreshList()
        End Sub

        ''' <summary>Fills the document format filter again (after the formats changed).</summary>
        Public Sub ReFillDocumentFormat()
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            If provider Is Nothing Then Return
            Dim selectedId As Integer = MostRecentlyUsedDocument.DocumentFormatId
            _DocumentFormats = Global.GartaNia.Fundamentals.Model.DocumentFormat.LoadAll(provider)
            _DocumentFormatComboBox.Items.Clear()
            _DocumentFormatComboBox.Items.Add(Global.GartaNia.Fundamentals.Label.GetLabel("@General_All"))
            Dim selectIndex As Integer = 0
            For Each format As Global.GartaNia.Fundamentals.Model.DocumentFormat In _DocumentFormats
                _DocumentFormatComboBox.Items.Add(format.DisplayName)
                If format.DocumentFormatId = selectedId Then selectIndex = _DocumentFormatComboBox.Items.Count - 1
            Next
            _DocumentFormatComboBox.SelectedIndex = selectIndex
        End Sub

        ''' <summary>Stops the preview (it shows no document).</summary>
        Public Overrides Sub Preview_ClearSharedThread()
            If _DocumentPreview IsNot Nothing Then _DocumentPreview.Document = Nothing
        End Sub

        Private Sub DocumentFormatComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)
            Dim index As Integer = _DocumentFormatComboBox.SelectedIndex
            Dim formatId As Integer = 0
            If index > 0 AndAlso _DocumentFormats IsNot Nothing AndAlso index - 1 < _DocumentFormats.Count Then formatId = _DocumentFormats(index - 1).DocumentFormatId
            If formatId = MostRecentlyUsedDocument.DocumentFormatId Then Return
            MostRecentlyUsedDocument.DocumentFormatId = formatId
            RefreshMRUDocuments(True)
        End Sub

        Private Sub List_GridSelectionChanged(sender As Object, item As OU.OUItem, node As DevComponents.AdvTree.Node)
            If sender Is MostRecentlyUsedDocument AndAlso MostRecentlyUsedDocument.SelectedDocument IsNot Nothing Then
                If _DocumentPreview Is Nothing Then
                    _DocumentPreview = New Global.GartaNia.Client.UserInterface.DocumentPreview.DocumentPreview() With {.Dock = System.Windows.Forms.DockStyle.Right, .Width = 320}
                    Controls.Add(_DocumentPreview)
                    RaiseEvent DocumentPreviewControlAdded(_DocumentPreview)
                End If
                _DocumentPreview.Document = MostRecentlyUsedDocument.SelectedDocument.Document
            End If
            RaiseEvent GridSelectionChanged(sender, item, node)
        End Sub
    End Class

End Namespace
