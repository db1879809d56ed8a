' The PDF/UA test of the add-in's PdfUa ribbon button, which the first commit lacks: the Word
' document being edited is saved as PDF and the PDF is checked for the marks PDF/UA (ISO 14289)
' asks of a document's catalog: tagged content (MarkInfo Marked and a structure tree), a document
' language, the title shown as window title and the PDF/UA identification in the metadata. The user
' can check in a draft from the form (NeedToSaveDraft) to test the stored version.
Namespace Global.GartaNia.Client.PdfUa

    Public Class PdfUaTestForm
        Inherits System.Windows.Forms.Form

        ''' <summary>The user asks for a draft check-in of the document.</summary>
        Public Event NeedToSaveDraft As EventHandler

        Private ReadOnly _Document As GartaNia.Fundamentals.Model.Document
        Private ReadOnly _ResultList As New System.Windows.Forms.ListBox()
        Private ReadOnly _TestButton As New System.Windows.Forms.Button()
        Private ReadOnly _SaveDraftButton As New System.Windows.Forms.Button()
        Private ReadOnly _CloseButton As New System.Windows.Forms.Button()

        Public Sub New(ByVal document As GartaNia.Fundamentals.Model.Document)
            _Document = document
            Text = "PDF/UA - " & document.Title
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Size = New System.Drawing.Size(460, 320)
            _ResultList.Dock = System.Windows.Forms.DockStyle.Fill
            Dim bottom As New System.Windows.Forms.FlowLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 36, .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft}
            _CloseButton.Text = "OK"
            _CloseButton.DialogResult = System.Windows.Forms.DialogResult.OK
            _SaveDraftButton.Text = "Save draft"
            _SaveDraftButton.AutoSize = True
            _TestButton.Text = "Test"
            bottom.Controls.AddRange(New System.Windows.Forms.Control() {_CloseButton, _SaveDraftButton, _TestButton})
            Controls.Add(_ResultList)
            Controls.Add(bottom)
            AcceptButton = _CloseButton
            AddHandler _TestButton.Click, Sub() RunTest()
            AddHandler _SaveDraftButton.Click, Sub() RaiseEvent NeedToSaveDraft(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The Word file to test instead of the document's check-out file (a copy of the open document); one that names no file (the add-in copies only a document not yet stored) leaves the check-out file, which the add-in saved first.</summary>
        Public Property OverrideDocumentPath As String

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            RunTest()
        End Sub

        ''' <summary>Saves the Word file as PDF and lists each PDF/UA mark as found or missing.</summary>
        Private Sub RunTest()
            _ResultList.Items.Clear()
            Dim sourcePath As String = If(IO.File.Exists(OverrideDocumentPath), OverrideDocumentPath, _Document.CheckOutPath)
            If String.IsNullOrEmpty(sourcePath) OrElse Not IO.File.Exists(sourcePath) Then
                _ResultList.Items.Add("The document file was not found: " & sourcePath)
                Return
            End If
            Dim pdfPath As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".pdf")
            Try
                Dim wordDocument As New Aspose.Words.Document(sourcePath)
                wordDocument.Save(pdfPath, Aspose.Words.SaveFormat.Pdf)
                Dim pdfText As String = System.Text.Encoding.GetEncoding(28591).GetString(IO.File.ReadAllBytes(pdfPath))
                AddCheck("Tagged content (MarkInfo Marked)", pdfText.Contains("/Marked true"))
                AddCheck("Structure tree (StructTreeRoot)", pdfText.Contains("/StructTreeRoot"))
                AddCheck("Document language (Lang)", pdfText.Contains("/Lang"))
                AddCheck("Title shown as window title (DisplayDocTitle)", pdfText.Contains("/DisplayDocTitle true"))
                AddCheck("PDF/UA identification (pdfuaid:part)", pdfText.Contains("pdfuaid:part"))
            Catch ex As Exception
                _ResultList.Items.Add("The document could not be saved as PDF: " & ex.Message)
            Finally
                Try
                    If IO.File.Exists(pdfPath) Then IO.File.Delete(pdfPath)
                Catch
                End Try
            End Try
        End Sub

        Private Sub AddCheck(ByVal name As String, ByVal passed As Boolean)
            _ResultList.Items.Add(If(passed, "[x] ", "[ ] ") & name)
        End Sub

    End Class

End Namespace
