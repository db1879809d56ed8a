' The compose-PDF model and dialog of the client: attachments whose pages are put together into one
' or more new PDF documents. No file of the sources holds them; written from their callers (the
' Outlook variants in ComposePdf/ComposePdfOutlookObject.vb, the e-mail import wizard and the
' archiving). The pages are put together with PDFsharp; attachments that are no PDF are converted
' by the project's own Document2PDFConvertor first.

Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO

Namespace Global.GartaNia.Client.ComposePdf

    ''' <summary>
    ''' The attachments to compose from and the composed output items. Id names the object so an
    ''' output item can tell which object it was made in (ComposePdfObjectId).
    ''' </summary>
    Public Class ComposePdfObject
        Implements IDisposable

        Public Sub New()
            Id = Guid.NewGuid().ToString()
        End Sub

        Public Property Id As String
        Public Property IsGlobalObject As Boolean
        Public Property AttachmentItems As New List(Of ComposePdfAttachmentItem)
        Public Property OutputItems As New List(Of ComposePdfOutputItem)

        ''' <summary>A new, empty output item of the kind this object composes.</summary>
        Public Overridable Function CreateOutputItem(title As String, composePdfObjectId As String, isGlobalObject As Boolean, parent As System.Windows.Forms.Control) As ComposePdfOutputItem
            Return New ComposePdfOutputItem(title, composePdfObjectId, isGlobalObject, parent)
        End Function

        Public Overridable Function Clone() As ComposePdfObject
            Dim copy As New ComposePdfObject() With {.Id = Id, .AttachmentItems = AttachmentItems, .IsGlobalObject = IsGlobalObject}
            For Each item As ComposePdfOutputItem In OutputItems
                copy.OutputItems.Add(item.Clone())
            Next
            Return copy
        End Function

        ''' <summary>Stops the attachments' save workers and drops the generated files' items.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            For Each item As ComposePdfAttachmentItem In AttachmentItems
                item.Dispose()
            Next
            For Each item As ComposePdfOutputItem In OutputItems
                item.Dispose()
            Next
        End Sub
    End Class

    ''' <summary>
    ''' One attachment to compose from. Its file is first saved to disk (PathToAttachmentInHD, on a
    ''' worker thread by SaveAttachmentToHDUsingWorker); AttachmentIsSavedToHD follows, with
    ''' ErrorString set when the save failed.
    ''' </summary>
    Public MustInherit Class ComposePdfAttachmentItem
        Implements IDisposable

        ''' <summary>The passwords the user gave to open protected PDFs, by sender address.</summary>
        Public Shared SavedPassowrdForPDFDecryption As New Global.Gartania.AsposeFunctions.DecryptedPDFSavedPasswordManager()

        Public Event AttachmentIsSavedToHD As EventHandler

        Private _PathToPdf As String

        Protected Sub New()
        End Sub

        Public Property Title As String = String.Empty
        Public Property Extension As String = String.Empty
        Public Property PathToAttachmentInHD As String
        Public Property ErrorString As String
        Protected Property SaveAttachmentWorker As System.Threading.Thread

        Public ReadOnly Property IsSavedToHD As Boolean
            Get
                Return Not String.IsNullOrEmpty(PathToAttachmentInHD) AndAlso System.IO.File.Exists(PathToAttachmentInHD)
            End Get
        End Property

        Protected MustOverride Sub SaveAttachmentToHD()

        Protected Overridable Sub SaveAttachmentToHDUsingWorker()
            StopSaveAttachmentWorker()
            SaveAttachmentWorker = New System.Threading.Thread(AddressOf SaveAttachmentToHD) With {.IsBackground = True}
            SaveAttachmentWorker.Start()
        End Sub

        Protected Overridable Sub StopSaveAttachmentWorker()
            StopWorker(SaveAttachmentWorker)
        End Sub

        ''' <summary>Waits a moment for worker to end and aborts it when it does not.</summary>
        Protected Sub StopWorker(worker As System.Threading.Thread)
            If worker IsNot Nothing AndAlso worker.IsAlive Then
                If Not worker.Join(2000) Then
                    Try
                        worker.Abort()
                    Catch ex As Exception
                        Trace.WriteLine("ComposePdfAttachmentItem.StopWorker: " & ex.Message)
                    End Try
                End If
            End If
        End Sub

        Protected Sub RaiseAttachmentIsSavedToHD()
            RaiseEvent AttachmentIsSavedToHD(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Saves the attachment to disk (on this thread) unless it is there already.</summary>
        Public Sub EnsureSavedToHD()
            If Not IsSavedToHD Then
                SaveAttachmentToHD()
            End If
        End Sub

        ''' <summary>
        ''' The attachment as a PDF file: the saved file itself for a PDF, else its conversion.
        ''' Nothing (with ErrorString set) when it cannot be had.
        ''' </summary>
        Public Function GetPdfPath() As String
            If Not String.IsNullOrEmpty(_PathToPdf) AndAlso System.IO.File.Exists(_PathToPdf) Then Return _PathToPdf
            EnsureSavedToHD()
            If Not IsSavedToHD Then Return Nothing
            Try
                If String.Equals(System.IO.Path.GetExtension(PathToAttachmentInHD), ".pdf", StringComparison.OrdinalIgnoreCase) Then
                    _PathToPdf = PathToAttachmentInHD
                Else
                    _PathToPdf = Global.Document2PDFConvertor.PdfConvertor.GetPdfDocument(PathToAttachmentInHD)
                End If
            Catch ex As Exception
                ErrorString = ex.Message
                _PathToPdf = Nothing
            End Try
            Return _PathToPdf
        End Function

        ''' <summary>The number of pages of the attachment as a PDF; 0 when it cannot be read.</summary>
        Public Function GetPageCount() As Integer
            Dim pdfPath As String = GetPdfPath()
            If String.IsNullOrEmpty(pdfPath) Then Return 0
            Try
                Using document As PdfDocument = PdfReader.Open(pdfPath, PdfDocumentOpenMode.InformationOnly)
                    Return document.PageCount
                End Using
            Catch ex As Exception
                ErrorString = ex.Message
                Return 0
            End Try
        End Function

        Public MustOverride Function Clone() As ComposePdfAttachmentItem

        Public Sub Dispose() Implements IDisposable.Dispose
            StopSaveAttachmentWorker()
        End Sub
    End Class

    ''' <summary>One page of a composed PDF: page PageIndex (0 based) of an attachment.</summary>
    Public Class ComposePdfOutputPage
        Public Sub New(attachmentItem As ComposePdfAttachmentItem, pageIndex As Integer)
            Me.AttachmentItem = attachmentItem
            Me.PageIndex = pageIndex
        End Sub

        Public ReadOnly Property AttachmentItem As ComposePdfAttachmentItem
        Public ReadOnly Property PageIndex As Integer
    End Class

    ''' <summary>
    ''' One composed PDF: its pages, its title, the GartaNia document it becomes (Document, of the
    ''' type DocumentTypeId) and where it goes (ParentNode). The PDF itself is written on demand into
    ''' the read-only AppData folder and copied to the user's home directory for the import.
    ''' </summary>
    Public Class ComposePdfOutputItem
        Implements IDisposable

        Protected _Document As Global.GartaNia.Fundamentals.Model.Document
        Protected _ToolTip As String = String.Empty
        Private _ParentNode As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase
        Private _ParentDocument As Global.GartaNia.Fundamentals.Model.Document

        Protected Sub New()
            Id = Guid.NewGuid().ToString()
        End Sub

        Public Sub New(title As String, composePdfObjectId As String, isGlobalObject As Boolean, parent As System.Windows.Forms.Control)
            Me.New()
            Me.Title = title
            Me.ComposePdfObjectId = composePdfObjectId
            Me.IsGlobalObject = isGlobalObject
            Me.Parent = parent
        End Sub

        Public Property Id As String
        Public Property Title As String = String.Empty
        Public Property ComposePdfObjectId As String
        Public Property IsGlobalObject As Boolean
        Public Property IsAddedToGlobalPdfObject As Boolean
        Public Property Parent As System.Windows.Forms.Control
        Public Property Pages As New List(Of ComposePdfOutputPage)
        Public Property IsNeedImport As Boolean = True
        Public Property ObjectIsModified As Boolean
        Public Property GeneratePdfError As String
        Public Property PathToGeneratedPdfInAppDataReadOnly As String
        Public Property PathToGeneratedPdfInHomeDirectory As String
        Public Property ArchivedDocumentId As Integer
        Public Property CurrentImportLocation As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase
        Public Property DocumentTypeId As Integer

        Public ReadOnly Property Extension As String
            Get
                Return "pdf"
            End Get
        End Property

        Public ReadOnly Property DisplayName As String
            Get
                Return Title & "." & Extension
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Pages Is Nothing OrElse Pages.Count = 0
            End Get
        End Property

        Public ReadOnly Property DocumentTypeImage As System.Drawing.Bitmap
            Get
                Return Global.GartaNia.Client.Images.GetBitmap(Global.GartaNia.Fundamentals.Enums.Images.DocumentPdf)
            End Get
        End Property

        ''' <summary>The document the composed PDF becomes; created (a PDF document of DocumentTypeId) on first use.</summary>
        Public Property Document(Optional fillCustomData As Boolean = False) As Global.GartaNia.Fundamentals.Model.Document
            Get
                If _Document Is Nothing AndAlso Global.GartaNia.Client.Common.MyApplication.Provider IsNot Nothing Then
                    _Document = Global.GartaNia.Fundamentals.Model.Document.Create(Global.GartaNia.Client.Common.MyApplication.Provider)
                    UpdateDocumentData()
                End If
                Return _Document
            End Get
            Set(value As Global.GartaNia.Fundamentals.Model.Document)
                _Document = value
            End Set
        End Property

        Public Property ParentNode As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase
            Get
                Return _ParentNode
            End Get
            Set(value As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
                _ParentNode = value
                _ParentDocument = Nothing
                ToolTip = ""
                UpdateDocumentData()
            End Set
        End Property

        ''' <summary>True when ParentNode is a document, a file or a file folder.</summary>
        Public Overridable ReadOnly Property ParentNodeIsSet As Boolean
            Get
                Return TypeOf _ParentNode Is Global.GartaNia.Fundamentals.Model.Nodes.Document OrElse
                       TypeOf _ParentNode Is Global.GartaNia.Fundamentals.Model.Nodes.File OrElse
                       TypeOf _ParentNode Is Global.GartaNia.Fundamentals.Model.Nodes.FileFolder
            End Get
        End Property

        ''' <summary>The document ParentNode names, when it names one (the target of a new version).</summary>
        Public Property ParentDocument As Global.GartaNia.Fundamentals.Model.Document
            Get
                If _ParentDocument Is Nothing AndAlso TypeOf _ParentNode Is Global.GartaNia.Fundamentals.Model.Nodes.Document Then
                    Try
                        _ParentDocument = Global.GartaNia.Client.Common.ImportWizardCache.GetTargetDocumentById(_ParentNode.Id)
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End If
                Return _ParentDocument
            End Get
            Set(value As Global.GartaNia.Fundamentals.Model.Document)
                _ParentDocument = value
            End Set
        End Property

        Public Property ToolTip As String
            Get
                Return GetTooltip()
            End Get
            Set(value As String)
                _ToolTip = value
            End Set
        End Property

        Protected Overridable Function GetTooltip() As String
            Return _ToolTip
        End Function

        Public Overridable Function IsGeneratedFromOutlook() As Boolean
            Return False
        End Function

        ''' <summary>Gives the document the item's title, the PDF extension and its document type.</summary>
        Public Sub UpdateDocumentData()
            If _Document Is Nothing Then Return
            _Document.Title = Title
            If DocumentTypeId > 0 Then _Document.DocumentTypeId = DocumentTypeId
        End Sub

        ''' <summary>
        ''' Writes the composed PDF (when not written yet) into the read-only AppData folder and
        ''' copies it to the user's home directory; a failure leaves its text in GeneratePdfError.
        ''' </summary>
        Public Sub CheckCreatePathToGeneratedPdfInHomeDirectory()
            GeneratePdfError = Nothing
            Try
                If String.IsNullOrEmpty(PathToGeneratedPdfInAppDataReadOnly) OrElse Not System.IO.File.Exists(PathToGeneratedPdfInAppDataReadOnly) Then
                    Dim folder As String = System.IO.Path.Combine(Global.GartaNia.Fundamentals.Functions.IO.Path.GetAppDataAddInReadOnlyFolder(Global.GartaNia.Client.Common.MyApplication.GartaNiaInstanceName), Guid.NewGuid().ToString())
                    System.IO.Directory.CreateDirectory(folder)
                    PathToGeneratedPdfInAppDataReadOnly = System.IO.Path.Combine(folder, SafeFileName(Title) & ".pdf")
                    GeneratePdf(PathToGeneratedPdfInAppDataReadOnly)
                End If
                If String.IsNullOrEmpty(PathToGeneratedPdfInHomeDirectory) OrElse Not System.IO.File.Exists(PathToGeneratedPdfInHomeDirectory) Then
                    Dim homeFolder As String = System.IO.Path.Combine(Global.GartaNia.Client.Common.MyApplication.CurrentUserHomeDirectory, Guid.NewGuid().ToString())
                    System.IO.Directory.CreateDirectory(homeFolder)
                    PathToGeneratedPdfInHomeDirectory = System.IO.Path.Combine(homeFolder, System.IO.Path.GetFileName(PathToGeneratedPdfInAppDataReadOnly))
                    System.IO.File.Copy(PathToGeneratedPdfInAppDataReadOnly, PathToGeneratedPdfInHomeDirectory, True)
                End If
            Catch ex As Exception
                GeneratePdfError = ex.Message
            End Try
        End Sub

        ''' <summary>Writes the pages, in order, into one PDF file at path.</summary>
        Public Sub GeneratePdf(path As String)
            If IsEmpty Then Throw New InvalidOperationException(Global.GartaNia.Client.Label.GetLabel("@ComposePdf_NoPages"))
            Dim sources As New Dictionary(Of ComposePdfAttachmentItem, PdfDocument)
            Try
                Using output As New PdfDocument()
                    output.Info.Title = Title
                    For Each page As ComposePdfOutputPage In Pages
                        Dim source As PdfDocument = Nothing
                        If Not sources.TryGetValue(page.AttachmentItem, source) Then
                            Dim pdfPath As String = page.AttachmentItem.GetPdfPath()
                            If String.IsNullOrEmpty(pdfPath) Then
                                Throw New System.IO.IOException(If(page.AttachmentItem.ErrorString, page.AttachmentItem.Title))
                            End If
                            source = PdfReader.Open(pdfPath, PdfDocumentOpenMode.Import)
                            sources(page.AttachmentItem) = source
                        End If
                        output.AddPage(source.Pages(page.PageIndex))
                    Next
                    output.Save(path)
                End Using
            Finally
                For Each source As PdfDocument In sources.Values
                    source.Dispose()
                Next
            End Try
        End Sub

        Private Shared Function SafeFileName(name As String) As String
            If String.IsNullOrWhiteSpace(name) Then Return "Composed"
            For Each c As Char In System.IO.Path.GetInvalidFileNameChars()
                name = name.Replace(c, "_"c)
            Next
            Return name
        End Function

        ''' <summary>Lets the user change the title; True when it was changed.</summary>
        Public Function Edit() As Boolean
            Dim newTitle As String = InputBox(Global.GartaNia.Client.Label.GetLabel("@General_Name"), Global.GartaNia.Client.Label.GetLabel("@General_GartaNia"), Title)
            If String.IsNullOrWhiteSpace(newTitle) OrElse newTitle = Title Then Return False
            Title = newTitle
            ObjectIsModified = True
            PathToGeneratedPdfInAppDataReadOnly = Nothing
            PathToGeneratedPdfInHomeDirectory = Nothing
            UpdateDocumentData()
            Return True
        End Function

        ''' <summary>Writes the PDF when needed and opens it with the program that shows PDFs.</summary>
        Public Sub ShowGeneratedDocument()
            CheckCreatePathToGeneratedPdfInHomeDirectory()
            If Not String.IsNullOrEmpty(GeneratePdfError) Then
                Global.GartaNia.Client.Common.MyApplication.MsgBox(GeneratePdfError, MsgBoxStyle.Exclamation)
                Return
            End If
            Process.Start(New ProcessStartInfo(PathToGeneratedPdfInAppDataReadOnly) With {.UseShellExecute = True})
        End Sub

        Public Overridable Function Clone() As ComposePdfOutputItem
            Dim copy As ComposePdfOutputItem = DirectCast(MemberwiseClone(), ComposePdfOutputItem)
            copy.Pages = New List(Of ComposePdfOutputPage)(Pages)
            Return copy
        End Function

        Public Overridable Function CloneBasicProperties() As ComposePdfOutputItem
            Return New ComposePdfOutputItem(Title, ComposePdfObjectId, IsGlobalObject, Parent) With {.Id = Id, .IsAddedToGlobalPdfObject = IsAddedToGlobalPdfObject, .IsNeedImport = IsNeedImport, .CurrentImportLocation = CurrentImportLocation}
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Pages.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' The compose dialog: the attachments (with their page counts) on the left; "Add" makes a new
    ''' PDF of all pages of the checked attachments; the composed PDFs are listed on the right and
    ''' can be removed. OK keeps them (GetOutputItems).
    ''' </summary>
    Public Class ComposePdfForm
        Inherits System.Windows.Forms.Form

        Private ReadOnly _AttachmentList As New System.Windows.Forms.CheckedListBox() With {.Dock = System.Windows.Forms.DockStyle.Fill, .CheckOnClick = True}
        Private ReadOnly _OutputList As New System.Windows.Forms.ListBox() With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Private ReadOnly _TitleTextBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Top}
        Private ReadOnly _OutputItems As New List(Of ComposePdfOutputItem)

        Public Sub New(composePdfObject As ComposePdfObject, pdfDecryptPasswordKey As String, emailAddress As String, owner As System.Windows.Forms.Control, parent As System.Windows.Forms.Control)
            Me.ComposePdfObject = composePdfObject
            Me.PdfDecryptPasswordKey = pdfDecryptPasswordKey
            Me.EmailAddress = emailAddress
            Text = Global.GartaNia.Client.Label.GetLabel("@ComposePdf_Title")
            Size = New System.Drawing.Size(640, 420)
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            ShowInTaskbar = False

            Dim split As New System.Windows.Forms.SplitContainer() With {.Dock = System.Windows.Forms.DockStyle.Fill}
            split.Panel1.Controls.Add(_AttachmentList)
            Dim addButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Client.Label.GetLabel("@General_Add"), .Dock = System.Windows.Forms.DockStyle.Bottom}
            split.Panel1.Controls.Add(addButton)
            split.Panel1.Controls.Add(_TitleTextBox)
            split.Panel2.Controls.Add(_OutputList)
            Dim removeButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Client.Label.GetLabel("@General_Remove"), .Dock = System.Windows.Forms.DockStyle.Bottom}
            split.Panel2.Controls.Add(removeButton)

            Dim buttons As New System.Windows.Forms.FlowLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft, .Height = 36}
            Dim cancelButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Client.Label.GetLabel("@General_Cancel"), .DialogResult = System.Windows.Forms.DialogResult.Cancel}
            Dim okButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Client.Label.GetLabel("@General_OK"), .DialogResult = System.Windows.Forms.DialogResult.OK}
            buttons.Controls.Add(cancelButton)
            buttons.Controls.Add(okButton)
            Controls.Add(split)
            Controls.Add(buttons)
            AcceptButton = okButton
            Me.CancelButton = cancelButton

            AddHandler addButton.Click, Sub(sender As Object, e As EventArgs) AddOutputItemFromCheckedAttachments(_TitleTextBox.Text)
            AddHandler removeButton.Click, Sub(sender As Object, e As EventArgs)
                                               Dim item As ComposePdfOutputItem = TryCast(_OutputList.SelectedItem, OutputListEntry)?.Item
                                               If item IsNot Nothing Then
                                                   _OutputItems.Remove(item)
                                                   RefreshOutputList()
                                               End If
                                           End Sub

            If composePdfObject IsNot Nothing Then
                For Each attachment As ComposePdfAttachmentItem In composePdfObject.AttachmentItems
                    _AttachmentList.Items.Add(New AttachmentListEntry(attachment))
                Next
                For Each item As ComposePdfOutputItem In composePdfObject.OutputItems
                    _OutputItems.Add(item.Clone())
                Next
            End If
            RefreshOutputList()
        End Sub

        Public ReadOnly Property ComposePdfObject As ComposePdfObject
        Public ReadOnly Property PdfDecryptPasswordKey As String
        Public ReadOnly Property EmailAddress As String
        Public Property IsRunningFromOutlook As Boolean

        ''' <summary>The composed PDFs, as the dialog leaves them.</summary>
        Public Function GetOutputItems() As List(Of ComposePdfOutputItem)
            Return New List(Of ComposePdfOutputItem)(_OutputItems)
        End Function

        ''' <summary>
        ''' Adds a composed PDF of all pages of the checked attachments, in list order; Nothing
        ''' when no checked attachment has a page.
        ''' </summary>
        Public Function AddOutputItemFromCheckedAttachments(title As String) As ComposePdfOutputItem
            Dim attachments As New List(Of ComposePdfAttachmentItem)
            For Each entry As AttachmentListEntry In _AttachmentList.CheckedItems
                attachments.Add(entry.Attachment)
            Next
            Return AddOutputItem(title, attachments)
        End Function

        ''' <summary>Adds a composed PDF of all pages of attachments, in the given order.</summary>
        Public Function AddOutputItem(title As String, attachments As IEnumerable(Of ComposePdfAttachmentItem)) As ComposePdfOutputItem
            If String.IsNullOrWhiteSpace(title) Then
                title = Global.GartaNia.Client.Label.GetLabel("@ComposePdf_DefaultTitle") & " " & (_OutputItems.Count + 1).ToString()
            End If
            Dim item As ComposePdfOutputItem = ComposePdfObject.CreateOutputItem(title, ComposePdfObject.Id, ComposePdfObject.IsGlobalObject, Me)
            For Each attachment As ComposePdfAttachmentItem In attachments
                For pageIndex As Integer = 0 To attachment.GetPageCount() - 1
                    item.Pages.Add(New ComposePdfOutputPage(attachment, pageIndex))
                Next
            Next
            If item.IsEmpty Then Return Nothing
            _OutputItems.Add(item)
            RefreshOutputList()
            Return item
        End Function

        Private Sub RefreshOutputList()
            _OutputList.Items.Clear()
            For Each item As ComposePdfOutputItem In _OutputItems
                _OutputList.Items.Add(New OutputListEntry(item))
            Next
        End Sub

        Private Class AttachmentListEntry
            Public Sub New(attachment As ComposePdfAttachmentItem)
                Me.Attachment = attachment
            End Sub
            Public ReadOnly Property Attachment As ComposePdfAttachmentItem
            Public Overrides Function ToString() As String
                Return Attachment.Title
            End Function
        End Class

        Private Class OutputListEntry
            Public Sub New(item As ComposePdfOutputItem)
                Me.Item = item
            End Sub
            Public ReadOnly Property Item As ComposePdfOutputItem
            Public Overrides Function ToString() As String
                Return String.Format("{0} ({1})", Item.DisplayName, Item.Pages.Count)
            End Function
        End Class
    End Class
End Namespace
