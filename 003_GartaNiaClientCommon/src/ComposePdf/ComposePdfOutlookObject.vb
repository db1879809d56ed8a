' Supplies the Outlook-specific pieces of the PDF composer: a compose object, an attachment item
' and an output item. The compose object overrides the output-item factory and cloning so that it
' works with the Outlook output item defined here. The attachment item writes a mail attachment,
' or the mail message itself, into a new temporary folder on a background thread, extracting it
' from an archive when needed. It then records either the resulting path or an error and always
' raises the saved notification. The output item carries an attachment action type, and changing
' that type blanks the tooltip and refreshes document data so that GetTooltip can build text for
' the new type.
Imports GartaNia.Client.ComposePdf
Imports System.IO
Imports GartaNia.Functions
Imports GartaNia.Fundamentals
Imports GartaNia.Client.Common.ImportOutlookMessages

Namespace ComposePdf

    Public Class ComposePdfOutlookObject
        Inherits ComposePdfObject
        Sub New()
            MyBase.New()
        End Sub


        ''' <summary>
        ''' New here resolves to the ComposePdfOutputItem subclass declared further down in this
        ''' namespace, so every output item this object creates is Outlook-aware.
        ''' </summary>
        Public Overrides Function CreateOutputItem(title As String, composePdfObjectId As String, isGlobalObject As Boolean, parent As Windows.Forms.Control) As GartaNia.Client.ComposePdf.ComposePdfOutputItem
            Return New ComposePdfOutputItem(title, composePdfObjectId, isGlobalObject, parent)
        End Function
        ''' <summary>
        ''' Only copies the attachment and output items
        ''' Pages inside Items are not copied
        ''' </summary>
        Public Overrides Function Clone() As ComposePdfObject
            ' The Id and IsGlobalObject flag are copied as they are. Output items are cloned one
            ' by one, while their pages stay shared, as the summary notes.
            Dim copyComposePdfObject As New ComposePdfOutlookObject()
            copyComposePdfObject.Id = Me.Id
            ' Assigned directly rather than cloned item by item like the output items below.
            copyComposePdfObject.AttachmentItems = Me.AttachmentItems
            For Each outputItem As ComposePdfOutputItem In Me.OutputItems
                copyComposePdfObject.OutputItems.Add(outputItem.Clone())
            Next
            copyComposePdfObject.IsGlobalObject = Me.IsGlobalObject
            Return copyComposePdfObject
        End Function

    End Class
    Public Class ComposePdfOutlookAttachmentItem
        Inherits ComposePdfAttachmentItem

#Region "Init"
        Private _Attachment As ImportOutlookMessages.MailAttachment
        ''' <summary>
        ''' The setter also derives Title and a lower-cased Extension from the attachment, so an
        ''' extension of "PDF" is stored as "pdf". Assigning Nothing leaves the existing Title and
        ''' Extension unchanged.
        ''' </summary>
        Private Property Attachment As MailAttachment
            Get
                Return _Attachment
            End Get
            Set(ByVal value As MailAttachment)
                _Attachment = value
                If _Attachment IsNot Nothing Then
                    Title = _Attachment.Name
                    Extension = _Attachment.Extension.ToLower()
                End If
            End Set
        End Property
        Sub New(attachment As MailAttachment)
            MyBase.New()
            Me.Attachment = attachment
        End Sub

        ''' <summary>
        ''' Routes the stop request to the base StopWorker for this item's save thread.
        ''' </summary>
        Protected Overloads Overrides Sub StopSaveAttachmentWorker()
            MyBase.StopWorker(SaveAttachmentWorker)
        End Sub
        ''' <summary>
        ''' Creates a new thread so that UI elements can still be used while working in the background
        ''' </summary>
        Protected Overrides Sub SaveAttachmentToHDUsingWorker()
            ' Any running save is stopped first, so that no two save threads are left running for
            ' the same item.
            StopSaveAttachmentWorker()
            Try
                SaveAttachmentWorker = New System.Threading.Thread(AddressOf SaveAttachmentToHD)
                ' A background thread does not keep the process alive if the application exits
                ' mid-save. If creating or starting the thread throws, the exception is swallowed
                ' and no saved notification follows.
                SaveAttachmentWorker.IsBackground = True
                SaveAttachmentWorker.Start()
            Catch
            End Try
        End Sub
#End Region

        Protected Overrides Sub SaveAttachmentToHD()
            Try
                ' Each call makes a new GUID-named subfolder under the instance's read-only add-in
                ' data folder. Repeated saves therefore never write into the same folder, even
                ' though the folder stays unused when an existing file is reused.
                Dim attachmentDirectory As String = GartaNia.Fundamentals.Functions.IO.Path.GetAppDataAddInReadOnlyFolder(MyApplication.GartaNiaInstanceName)
                attachmentDirectory = Path.Combine(attachmentDirectory, Guid.NewGuid().ToString())
                GartaNia.Functions.File.CheckExistsOrCreateFolder(attachmentDirectory)
                ' The attachment is written again only when it has no location yet or its file has
                ' disappeared. Otherwise the existing file on disk is reused.
                If String.IsNullOrEmpty(Attachment.FileLocation) OrElse Not System.IO.File.Exists(Attachment.FileLocation) Then
                    'Compose location outside of method because otherwise if attachment already exists, the file will not be found anymore (attachment.filelocation points to other location)
                    Attachment.FileLocation = Path.Combine(attachmentDirectory, Guid.NewGuid().ToString() & "." & Attachment.Extension)
                    'Save the attachment to the new location
                    'we create a temporary location in the appdataReadonly folder, because when a document is imported with a lock, no changes can bee applied and the document is not readonly
                    Try
                        ' The main message of a compose is saved as a whole mail item, and any
                        ' other attachment is saved through its Outlook attachment object. A
                        ' failure here only sets ErrorString, so the code continues and still
                        ' publishes the intended path.
                        If Attachment.IsMainMessageForComposer Then
                            Attachment.Email.SaveAs(Attachment.FileLocation)
                        Else
                            Attachment.OutlookAttachment.SaveAsFile(Attachment.FileLocation)
                        End If
                    Catch ex As Exception
                        ErrorString = GetLabel("@Outlook_UnableSaveAttachment") & ex.ToString()
                    End Try
                End If
                ' For an archive member, the inner file is located relative to the archive's
                ' folder. For example, an archive in folder g1 with ArchiveFileLocation
                ' "docs\a.pdf" gives g1\docs\a.pdf. Unzipping happens only when that file is not
                ' already present.
                If Attachment.IsPartOfArchive Then
                    'Its part of an archive, so .filelocation contains the location of the archive and not the attachment
                    'Onlt unzip attachment
                    Dim nfileLocation As String = Path.Combine(Path.GetDirectoryName(Attachment.FileLocation), Attachment.ArchiveFileLocation)
                    If Not GartaNia.Functions.File.FileExists(nfileLocation) Then
                        ZipForge.UnzipData(Attachment.FileLocation)
                    End If
                    ' From here on FileLocation points at the extracted file instead of the
                    ' archive.
                    Attachment.FileLocation = nfileLocation
                End If
                ' An exception anywhere above skips this assignment, so PathToAttachmentInHD keeps
                ' its earlier value and ErrorString carries the cause.
                PathToAttachmentInHD = Attachment.FileLocation
            Catch ex As Exception
                ErrorString = GetLabel("@Outlook_UnableSaveAttachment") & ex.ToString()
            End Try
            ' This sits outside the Try, so the notification fires on success and failure alike,
            ' and listeners must check ErrorString. It runs on the worker thread whenever the
            ' method is started by SaveAttachmentToHDUsingWorker.
            RaiseAttachmentIsSavedToHD()
        End Sub

        Public Overrides Function Clone() As ComposePdfAttachmentItem
            ' MemberwiseClone makes a shallow copy, so the clone shares the same MailAttachment
            ' object and a FileLocation change made through one is visible through the other.
            Return Me.MemberwiseClone()
        End Function

    End Class
    Public Class ComposePdfOutputItem
        Inherits GartaNia.Client.ComposePdf.ComposePdfOutputItem

#Region "Init"
        ''' <summary>
        ''' Used by the two clone methods, which fill in the fields themselves.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
        End Sub
        Public Sub New(title As String, composePdfObjectId As String, isGlobalObject As Boolean, parent As Windows.Forms.Control)
            MyBase.New(title, composePdfObjectId, isGlobalObject, parent)
        End Sub

        ''' <summary>
        ''' New items start as AttachToEmail, which GetTooltip maps to an empty tooltip.
        ''' </summary>
        Private _ActionType As OutlookDocumentAttachmentClass.AttachmentActionType = OutlookDocumentAttachmentClass.AttachmentActionType.AttachToEmail
        Public Property ActionType() As OutlookDocumentAttachmentClass.AttachmentActionType
            Get
                Return _ActionType
            End Get
            Set(ByVal value As OutlookDocumentAttachmentClass.AttachmentActionType)
                _ActionType = value
                ' The tooltip is blanked before UpdateDocumentData, so any cached text for the
                ' previous action type is not shown for the new one.
                ToolTip = ""
                UpdateDocumentData()
            End Set
        End Property
        ''' <summary>
        ''' The tooltip text depends on the action type. Only NewVersionToDocument and OtherLocation
        ''' produce text, and each caches it in _ToolTip and computes it only while that field is
        ''' empty. An empty result is recomputed on the next call. For a new version, a latest major
        ''' version of 3 gives 3 + 1 = 4, because + binds tighter than &amp;, so nextVersion is
        ''' "4.0".
        ''' </summary>
        Protected Overrides Function GetTooltip() As String
            If ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.CreateNewDocumentInAppDataRO Then
                Return String.Empty
            ElseIf ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.SameLocationAsEmail Then
                Return String.Empty
            ElseIf ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
                If String.IsNullOrEmpty(_ToolTip) Then
                    If ParentNodeIsSet AndAlso ParentDocument IsNot Nothing AndAlso ParentDocument.LatestVersion IsNot Nothing Then
                        Dim nextVersion As String = ParentDocument.LatestVersion.MajorVersion + 1 & ".0"
                        _ToolTip = ParentDocument.Title & " " & ParentDocument.Number & " " & GetLabel("@General_NewVersionX", nextVersion)
                    Else
                        _ToolTip = ""
                    End If
                End If
                Return _ToolTip
            ElseIf ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.OtherLocation Then
                'Check if the tooltip is set. If yes --> Use that one as tootip
                If String.IsNullOrEmpty(_ToolTip) Then
                    If ParentNodeIsSet Then
                        'Get location
                        Dim location As String = Fundamentals.Model.PathElement.GetPathString(MyApplication.Provider, ParentNode.Id, ParentNode.NodeType, False, False)
                        If Not String.IsNullOrEmpty(location) Then
                            _ToolTip = GetLabel("@General_ParentLocationX", location)
                        Else
                            _ToolTip = ""

                        End If
                    Else
                        _ToolTip = ""
                    End If
                End If
                Return _ToolTip
            Else
                Return String.Empty
            End If
        End Function
        Public Overrides Function IsGeneratedFromOutlook() As Boolean
            Return True
        End Function
#End Region

        ''' <summary>
        ''' Copies identity, flags, parent control, document, import state and the generated-PDF
        ''' path. Pages are added by reference, so both items share the same page objects. Because
        ''' ActionType is set through its property, the clone's tooltip is blanked and
        ''' UpdateDocumentData runs after _Document has already been assigned.
        ''' </summary>
        Public Overrides Function Clone() As GartaNia.Client.ComposePdf.ComposePdfOutputItem
            Dim newItem As New ComposePdfOutputItem()
            newItem.Title = Me.Title
            newItem.Id = Me.Id
            newItem.ComposePdfObjectId = Me.ComposePdfObjectId
            newItem.IsAddedToGlobalPdfObject = Me.IsAddedToGlobalPdfObject
            newItem.IsGlobalObject = Me.IsGlobalObject
            newItem.Parent = Me.Parent
            For Each outputPage As ComposePdfOutputPage In Me.Pages
                newItem.Pages.Add(outputPage)
            Next
            ' The backing field is copied directly rather than through the Document property.
            newItem._Document = _Document
            newItem.IsNeedImport = Me.IsNeedImport
            newItem.ActionType = Me.ActionType
            newItem.ParentNode = Me.ParentNode
            newItem.ObjectIsModified = Me.ObjectIsModified
            newItem.GeneratePdfError = Me.GeneratePdfError
            newItem.PathToGeneratedPdfInAppDataReadOnly = Me.PathToGeneratedPdfInAppDataReadOnly
            Return newItem
        End Function

        ''' <summary>
        ''' A lighter copy that carries no pages, document, parent node, modified flag, error or
        ''' generated path. Unlike Clone, it does copy CurrentImportLocation, and it leaves out
        ''' IsGlobalObject.
        ''' </summary>
        Public Overrides Function CloneBasicProperties() As GartaNia.Client.ComposePdf.ComposePdfOutputItem
            Dim newItem As New ComposePdfOutputItem
            newItem.Title = Me.Title
            newItem.Id = Me.Id
            newItem.ComposePdfObjectId = Me.ComposePdfObjectId
            newItem.IsAddedToGlobalPdfObject = Me.IsAddedToGlobalPdfObject
            newItem.IsNeedImport = Me.IsNeedImport
            newItem.ActionType = Me.ActionType
            newItem.CurrentImportLocation = Me.CurrentImportLocation
            newItem.Parent = Me.Parent
            Return newItem
        End Function
    End Class
End Namespace
