' The check-in windows, the picture explorer and the external publish report that the main
' window uses (GartaNiaExplorer.CheckInCheckOut/.OUTreeAndJournal/.ExternalPublishWorkflow.vb), written from those callers.
Imports System.Windows.Forms

Namespace Global.GartaNia.Client.Forms
    ''' <summary>
    ''' Checks a checked-out document in (Job.DocumentCheckIn: a new minor or major version with a
    ''' comment, or undo the edit instead) or undoes the check-out (any other job). After OK, Document is the document as
    ''' checked in and FeedBackMessage holds what the server said about it.
    ''' </summary>
    Public Class CheckInUndoCheckOut
        Inherits System.Windows.Forms.Form

        Private ReadOnly _Job As Global.GartaNia.Fundamentals.Enums.Job
        Private ReadOnly _CommentBox As New TextBox() With {.Dock = DockStyle.Fill, .Multiline = True}
        Private ReadOnly _MajorVersionBox As New CheckBox() With {.Dock = DockStyle.Bottom}
        Private ReadOnly _KeepCheckedOutBox As New CheckBox() With {.Dock = DockStyle.Bottom}
        Private ReadOnly _OkButton As New Button() With {.AutoSize = True}
        Private ReadOnly _CancelButton As New Button() With {.AutoSize = True, .DialogResult = DialogResult.Cancel}
        ' The check-in's choice to undo the edit (DocumentCheckInOption.UndoEdit): the dialog ends with Abort and the caller undoes the check-out.
        Private ReadOnly _UndoCheckOutButton As New Button() With {.AutoSize = True, .DialogResult = DialogResult.Abort}

        Public Sub New(document As Global.GartaNia.Fundamentals.Model.Document, job As Global.GartaNia.Fundamentals.Enums.Job, provider As Global.GartaNia.Fundamentals.Model.Provider,
                       isAgendaExplorerActive As Boolean, isSilent As Boolean)
            Me.Document = document
            _Job = job
            Me.IsAgendaExplorerActive = isAgendaExplorerActive
            Me.IsSilent = isSilent
            Text = Global.GartaNia.Client.Label.GetLabel(If(job = Global.GartaNia.Fundamentals.Enums.Job.DocumentCheckIn, "@General_CheckIn", "@General_UndoCheckOut")) &
                If(document Is Nothing, String.Empty, " - " & document.Title)
            Size = New Size(460, 260)
            StartPosition = FormStartPosition.CenterParent
            ShowInTaskbar = False
            _MajorVersionBox.Text = Global.GartaNia.Client.Label.GetLabel("@General_MajorVersion")
            _KeepCheckedOutBox.Text = Global.GartaNia.Client.Label.GetLabel("@General_KeepCheckedOut")
            _OkButton.Text = Global.GartaNia.Client.Label.GetLabel("@general_ok")
            _CancelButton.Text = Global.GartaNia.Client.Label.GetLabel("@general_cancel")
            Dim buttons As New FlowLayoutPanel() With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            buttons.Controls.Add(_CancelButton)
            buttons.Controls.Add(_OkButton)
            If job = Global.GartaNia.Fundamentals.Enums.Job.DocumentCheckIn Then
                _UndoCheckOutButton.Text = Global.GartaNia.Client.Label.GetLabel("@General_UndoCheckOut")
                buttons.Controls.Add(_UndoCheckOutButton)
                Controls.Add(_CommentBox)
                Controls.Add(_MajorVersionBox)
                Controls.Add(_KeepCheckedOutBox)
            End If
            Controls.Add(buttons)
            CancelButton = _CancelButton
            AddHandler _OkButton.Click, AddressOf OkButton_Click
        End Sub

        Public ReadOnly Property Document As Global.GartaNia.Fundamentals.Model.Document
        Public ReadOnly Property IsAgendaExplorerActive As Boolean
        Public ReadOnly Property IsSilent As Boolean
        Public ReadOnly Property FeedBackMessage As String

        Private Sub OkButton_Click(sender As Object, e As EventArgs)
            If Document Is Nothing Then Return
            Try
                If _Job = Global.GartaNia.Fundamentals.Enums.Job.DocumentCheckIn Then
                    Dim feedBack As String = String.Empty
                    Document.CheckIn(_CommentBox.Text, If(_MajorVersionBox.Checked, Global.GartaNia.Fundamentals.Enums.ActionType.NewMajorVersion, Global.GartaNia.Fundamentals.Enums.ActionType.NewMinorVersion),
                                     _KeepCheckedOutBox.Checked, Global.GartaNia.Fundamentals.Enums.DocumentVersionLogAction.CheckedInAfterEditing,
                                     System.Globalization.CultureInfo.CurrentUICulture.Name, Document.Provider.UserId, 0, feedBack, IsSilent)
                    _FeedBackMessage = feedBack
                Else
                    Document.UndoCheckOut(IsSilent)
                End If
            Catch ex As Exception
                _FeedBackMessage = ex.Message
                Return
            End Try
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace

Namespace UserInterface.Forms
    ''' <summary>
    ''' The check-in of a document whose type has a check-in design form: the form's fields are
    ''' filled in and the document is saved. One form per document at a time (the keys of the
    ''' documents whose form is open are kept).
    ''' </summary>
    Public Class DocumentCheckInFormDesign
        Inherits Designer.DocumentFormDesign

        Private Shared ReadOnly _OpenedDocuments As New HashSet(Of String)
        Private Shared ReadOnly _SyncRoot As New Object

        Public Sub New(document As Fundamentals.Model.Document, metaForm As Fundamentals.Model.MetaForms.Form, typeOpenForm As Designer.NewModelFormDesignBase.OpenFormMode, isReadOnly As Boolean, isNew As Boolean)
            MyBase.New(document, metaForm, True, isReadOnly)
            Me.TypeOpenForm = typeOpenForm
            Me.IsNew = isNew
        End Sub

        Public ReadOnly Property IsNew As Boolean
        Public Property NeedSaveDocument As Boolean
        Public Property DiscardAnotherUserChanges As Boolean
        Public Property IsOpenedFromAgendaTab As Boolean
        Public Property IsAgendaExplorerActive As Boolean

        Public Shared Function IsDocumentOpened(documentKey As String) As Boolean
            SyncLock _SyncRoot
                Return _OpenedDocuments.Contains(documentKey)
            End SyncLock
        End Function

        Public Shared Sub AddDocument(documentKey As String)
            SyncLock _SyncRoot
                _OpenedDocuments.Add(documentKey)
            End SyncLock
        End Sub

        Public Shared Sub RemoveDocument(documentKey As String)
            SyncLock _SyncRoot
                _OpenedDocuments.Remove(documentKey)
            End SyncLock
        End Sub

        ''' <summary>Saves the form's values into the document (when NeedSaveDocument) and checks it in.</summary>
        Public Overrides Function ValidateAndSave() As Boolean
            If Not NeedSaveDocument Then Return False
            If Not MyBase.ValidateAndSave() Then Return False
            Dim feedBack As String = String.Empty
            Document.CheckIn(String.Empty, Fundamentals.Enums.ActionType.NewMinorVersion, False, Fundamentals.Enums.DocumentVersionLogAction.CheckedInAfterEditing,
                             System.Globalization.CultureInfo.CurrentUICulture.Name, Document.Provider.UserId, 0, feedBack, False)
            Return True
        End Function
    End Class
End Namespace

Namespace UserInterface
    ''' <summary>The media explorer showing pictures (filmstrip and preview of the selected picture).</summary>
    Public Class PictureExplorer
        Inherits MediaExplorer
    End Class
End Namespace

Namespace UserInterface.Forms.ExternalPublish
    ''' <summary>
    ''' The list of the elements published on an external site, written as a report (an HTML page)
    ''' into a folder; unless silent, the report is opened with the program the system uses for it.
    ''' </summary>
    Public Class ExternalPublishReport
        Private ReadOnly _Elements As IEnumerable(Of Fundamentals.Model.ExternalPublish.ExternalPublishedElement)
        Private ReadOnly _SiteName As String

        Public Sub New(elements As IEnumerable(Of Fundamentals.Model.ExternalPublish.ExternalPublishedElement), siteName As String)
            _Elements = If(elements, Enumerable.Empty(Of Fundamentals.Model.ExternalPublish.ExternalPublishedElement)())
            _SiteName = If(siteName, String.Empty)
        End Sub

        ''' <summary>Writes the report into folder (as fileName, else "ExternalPublishReport.html") and returns its path.</summary>
        Public Function Generate(folder As String, fileName As String, silent As Boolean) As String
            Dim path As String = IO.Path.Combine(folder, If(String.IsNullOrEmpty(fileName), "ExternalPublishReport.html", fileName))
            Dim html As New System.Text.StringBuilder()
            Dim enc As Func(Of Object, String) = Function(value) System.Net.WebUtility.HtmlEncode(If(value Is Nothing, String.Empty, value.ToString()))
            html.AppendLine("<html><head><meta charset=""utf-8""><title>" & enc(_SiteName) & "</title></head><body>")
            html.AppendLine("<h1>" & enc(_SiteName) & "</h1><table border=""1"" cellspacing=""0"" cellpadding=""3"">")
            html.AppendLine("<tr><th>" & enc(Client.Label.GetLabel("@General_Title")) & "</th><th>" & enc(Client.Label.GetLabel("@General_PublishName")) & "</th><th>" &
                            enc(Client.Label.GetLabel("@General_Location")) & "</th><th>" & enc(Client.Label.GetLabel("@General_PublishedBy")) & "</th><th>" &
                            enc(Client.Label.GetLabel("@General_PublishDate")) & "</th><th>" & enc(Client.Label.GetLabel("@General_Version")) & "</th></tr>")
            For Each element As Fundamentals.Model.ExternalPublish.ExternalPublishedElement In _Elements
                html.AppendLine("<tr><td>" & enc(element.Title) & "</td><td>" & enc(element.PublishName) & "</td><td>" & enc(element.Location) & "</td><td>" &
                                enc(element.PublishedByName) & "</td><td>" & enc(element.PublishDate_LocalTime) & "</td><td>" & enc(element.MajorVersion) & "</td></tr>")
            Next
            html.AppendLine("</table></body></html>")
            IO.File.WriteAllText(path, html.ToString(), System.Text.Encoding.UTF8)
            If Not silent Then
                Try
                    System.Diagnostics.Process.Start(path)
                Catch ex As Exception When TypeOf ex Is System.ComponentModel.Win32Exception OrElse TypeOf ex Is InvalidOperationException
                    Common.MyApplication.MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                End Try
            End If
            Return path
        End Function
    End Class
End Namespace

Namespace UserInterface.Designer
    ''' <summary>
    ''' A designer window of the meta forms. With SilentClose set (e.g. when the licence expired),
    ''' it closes without asking about unsaved changes.
    ''' </summary>
    Public Class NewDesignerForm
        Inherits BaseClasses.GartaNiaBaseForm

        Public Property SilentClose As Boolean
    End Class
End Namespace
