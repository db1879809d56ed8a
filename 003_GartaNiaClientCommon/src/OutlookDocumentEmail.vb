' Imports one Outlook email into the document store and routes its attachments and composed PDFs
' to the places the user chose. ImportEmail drives the run. It creates a unique folder under the
' user's home directory and saves the message there as EML or MSG, then turns it into a document
' or, for a Tab node, a shortcut. Next it saves each attachment through GetAttachmentList,
' ImportEmailAttachment and the Save* helpers, and each composed PDF through
' ImportComposedPdfItem. Every step appends an ImportResultItem to a shared list, and the list's
' mix of successes and failures gives the overall result. Shared fields carry PDF password
' decisions and saved passwords from one attachment, and one email, to the next.
Imports GartaNia.Client
Imports GartaNia.Client.Common.ImportOutlookMessages
Imports GartaNia.Client.Common.ComposePdf
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Fundamentals

''' <summary>
''' Wraps one Mail, stored as the base class's Data, together with its attachment child items, the
''' lazily created message Document and an optional composed-PDF set. The instance owns that
''' composed-PDF set and releases it on Dispose.
''' </summary>
Public Class OutlookDocumentEmail
    Inherits OutlookDocument
    Implements IDisposable

#Region "Public fields"

    ''' <summary>
    ''' Recomputed on every Track call rather than cached.
    ''' </summary>
    Private Shared TrackPath As String = ""
    ''' <summary>
    ''' Shared by every instance for the life of the process. Once set, whether here or because the
    ''' user ticks the dialog option, each later PDF in any email is marked password protected and
    ''' never decrypted. Nothing in this class sets it back to False.
    ''' </summary>
    Public Shared ImportAllPDFAsPwdProtected As Boolean = False
    ''' <summary>
    ''' Filled by ImportEmail with a singular or plural label when protected PDFs are found, then
    ''' handed to the decrypt dialog. When no protected PDF is found it is not cleared, so it keeps
    ''' the text from an earlier import.
    ''' </summary>
    Public Shared CheckBoxText As String = ""
    ''' <summary>
    ''' Passwords remembered per sender address. DecryptPdfAttachmentBeforeImport copies them into
    ''' DecryptDocumentForm's own store before the dialog opens and copies them back afterwards.
    ''' </summary>
    Public Shared SavedPassowrdForPDFDecryption As New Gartania.AsposeFunctions.DecryptedPDFSavedPasswordManager

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised with localized status text before each phase of ImportEmail: saving as MSG, saving as
    ''' a document, and saving attachments.
    ''' </summary>
    Public Event ImportStateChanged(ByVal sender As OutlookDocumentEmail, ByVal newState As String)

#End Region

#Region "Private properties"

    ''' <summary>
    ''' Related document.
    ''' </summary>
    Private _Document As Fundamentals.Model.Document

    ''' <summary>
    ''' Defaults to True. GetAttachmentList reads it when the message itself is saved, and
    ''' ImportEmail reads it before importing composed PDFs.
    ''' </summary>
    Private _IsNeedImportAttachments As Boolean = True

    ''' <summary>
    ''' Only set and read through its property; Clone deep-copies it.
    ''' </summary>
    Private _CurrentImportLocation As Fundamentals.Model.Nodes.NodeBase

    ''' <summary>
    ''' NotDefined marks "not loaded yet". The first read of UniqueDocumentTitlesSetting replaces it
    ''' with the admin value, and later reads reuse that value for this instance.
    ''' </summary>
    Private _UniqueDocumentTitlesSetting As GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew = GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.NotDefined
    ''' <summary>
    ''' Owned by this instance; ClearMemory disposes it and sets the field to Nothing.
    ''' </summary>
    Private _ComposePdfObject As ComposePdfOutlookObject

    ''' <summary>
    ''' Guards Dispose so ClearMemory runs at most once.
    ''' </summary>
    Private disposedValue As Boolean = False

#End Region

#Region "Constructors"

    ''' <summary>
    ''' The parent item goes to the base class and the mail is stored through the Email property,
    ''' which writes the base Data field.
    ''' </summary>
    Public Sub New(ByVal parentItem As OutlookItem, ByVal email As ImportOutlookMessages.Mail)
        MyBase.New(parentItem)
        Me.Email = email
    End Sub

    ''' <summary>
    ''' Used by Clone, which assigns the fields one by one afterwards.
    ''' </summary>
    Public Sub New()
    End Sub

#End Region

#Region "Public properties"


    ''' <summary>
    ''' Indicates whether document is created.
    ''' </summary>
    Public ReadOnly Property IsDocumentCreated() As Boolean
        Get
            ' Tests the backing field directly, so callers can ask without triggering the lazy
            ' creation in the Document getter.
            Return Not _Document Is Nothing
        End Get
    End Property

    ''' <summary>
    ''' Lazily built from Email on first read. fillCustomData only matters on that first call: a
    ''' later call with a different argument returns the cached document unchanged. ImportEmail
    ''' reads it with True.
    ''' </summary>
    Public Overrides Property [Document](Optional ByVal fillCustomData As Boolean = False) As Fundamentals.Model.Document
        Get
            If _Document Is Nothing Then
                _Document = CreateDocument(Email, fillCustomData)
            End If

            Return _Document
        End Get
        Set
            _Document = Value
        End Set
    End Property

    Public Property IsNeedImportAttachments() As Boolean
        Get
            Return _IsNeedImportAttachments
        End Get
        Set(ByVal value As Boolean)
            _IsNeedImportAttachments = value
        End Set
    End Property

    Public Property Email() As ImportOutlookMessages.Mail
        Get
            Return Me.Data
        End Get
        Set(ByVal value As ImportOutlookMessages.Mail)
            Me.Data = value
        End Set
    End Property

    ''' <summary>
    ''' Reading this creates the document if it does not exist yet. The txt_attachment image is
    ''' swapped for the generic documents image before the bitmap is looked up at 16-pixel
    ''' resolution.
    ''' </summary>
    Public ReadOnly Property EmailType() As Drawing.Bitmap
        Get
            'avoiding converting txt attachment to document
            Return Images.GetBitmap(If(CInt(Document.Image) = GartaNia.Fundamentals.Enums.Images.txt_attachment, Enums.Images.documents, Document.Image), Document.Extension, Enums.ImageResolution.ImageResolution16)
        End Get
    End Property
    ''' <summary>
    ''' Reading FileName from the Outlook COM attachment can throw. In that case the fixed fallback
    ''' text is returned, so callers building numbered file names always receive a string.
    ''' </summary>
    Public ReadOnly Property AttachmentName(ByVal outlookAtatchment As Microsoft.Office.Interop.Outlook.Attachment) As String
        Get
            Dim retVal As String = String.Empty
            Try
                retVal = outlookAtatchment.FileName
            Catch ex As Exception
                retVal = "Unsupported attachment name"
            End Try

            Return retVal
        End Get
    End Property


    Public Property CurrentImportLocation() As Fundamentals.Model.Nodes.NodeBase
        Get
            Return _CurrentImportLocation
        End Get
        Set(ByVal value As Fundamentals.Model.Nodes.NodeBase)
            _CurrentImportLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Loaded from the admin value of the UniqueDocumentTitles setting on first read and cached in
    ''' the backing field. SaveDocument, SaveComposedPdfDocument and
    ''' SaveComposedPdfItemAsAttachmentDoc consult it before creating documents.
    ''' </summary>
    Private ReadOnly Property UniqueDocumentTitlesSetting() As Fundamentals.Model.Setting.SettingDropDownItemNew
        Get
            If _UniqueDocumentTitlesSetting = Fundamentals.Model.Setting.SettingDropDownItemNew.NotDefined Then
                Dim setting = Fundamentals.Model.Settings.AllSettings(Fundamentals.Model.Setting.SettingEnum.UniqueDocumentTitles).Value
                _UniqueDocumentTitlesSetting = DirectCast(setting, Model.Setting.DropDownValueNew).Value(Fundamentals.Model.Setting.TypeSetting.AdminSetting)
            End If

            Return _UniqueDocumentTitlesSetting
        End Get
    End Property


#Region "Compose PDF properties"
    Public Property ComposePdfObject() As ComposePdfOutlookObject
        Get
            Return Me._ComposePdfObject
        End Get
        Set(ByVal value As ComposePdfOutlookObject)
            Me._ComposePdfObject = value
        End Set
    End Property

    ''' <summary>
    ''' True as soon as one output item is flagged for import, and False when there is no
    ''' composed-PDF object. Unlike the check in ImportEmail, it does not skip empty items.
    ''' </summary>
    Public ReadOnly Property NeedImportComposedPdf() As Boolean
        Get
            Dim result As Boolean = False

            If Not Me.ComposePdfObject Is Nothing Then
                For Each pdfItem As ComposePdfOutputItem In Me.ComposePdfObject.OutputItems
                    If pdfItem.IsNeedImport Then
                        result = True
                        Exit For
                    End If
                Next
            End If

            Return result
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Read from settings on every call, not cached. True only when the admin value of
    ''' PDF_Password_Check_At_Import is Yes.
    ''' </summary>
    Private Shared ReadOnly Property NeedToCheckPDFPassword() As Boolean
        Get
            Return DirectCast(Fundamentals.Model.Settings.AllSettings(Fundamentals.Model.Setting.SettingEnum.PDF_Password_Check_At_Import).Value, Fundamentals.Model.Setting.DropDownValueNew).Value(Fundamentals.Model.Setting.TypeSetting.AdminSetting) = Fundamentals.Model.Setting.SettingDropDownItemNew.Yes
        End Get
    End Property


#End Region

#Region "Methods"

    ''' <summary>
    ''' Get attachment list.
    ''' </summary>
    Friend Function GetAttachmentList(ByVal needImportAttachs As Boolean, ByVal tempPath As String) As Dictionary(Of OutlookDocumentAttachmentClass, Fundamentals.Model.Document)
        ' Returns Nothing when nothing needs importing or the location rules below do not allow
        ' attachments. Otherwise it maps each attachment flagged for import to its document and
        ' writes each non-archive attachment into tempPath under a name that does not collide.
        If needImportAttachs Then
            ' Attachments go through in two cases: the message is being saved and this email wants
            ' its attachments, or the message is not saved but the location saves all attachments.
            If (Me.Location.IsSaveMessage AndAlso Me.IsNeedImportAttachments) OrElse (Not Me.Location.IsSaveMessage AndAlso Me.Location.IsSaveAllAttachments) Then
                Dim attachments As New Dictionary(Of OutlookDocumentAttachmentClass, Fundamentals.Model.Document)

                For Each [item] As OutlookDocumentAttachmentClass In Me.ChildItems
                    If [item].Attachment.IsNeedImport Then
                        ' An attachment whose Document is Nothing is left out of the map entirely,
                        ' so no result item is ever produced for it.
                        Dim attDoc As Fundamentals.Model.Document = [item].Document()
                        If Not attDoc Is Nothing Then
                            ' Archive members are not written here. The save helpers later resolve
                            ' their path from the extracted zip.
                            If Not [item].Attachment.IsPartOfArchive Then
                                Dim fileName As String = [item].Attachment.GetFullFileName

                                If Not String.IsNullOrWhiteSpace(fileName) Then
                                    ' Drops the trailing ".msg" from a doubled extension, after
                                    ' trimming. For example " report.eml.msg" becomes
                                    ' "report.eml", and the match ignores case.
                                    Dim altExtension2 As String = ".eml.msg"
                                    If fileName.Trim.EndsWith(altExtension2, StringComparison.OrdinalIgnoreCase) Then
                                        fileName = fileName.Trim()
                                        fileName = fileName.Substring(0, fileName.Length - ".msg".Length)
                                    End If
                                End If

                                [item].Attachment.FileLocation = IO.Path.Combine(tempPath, fileName)

                                ' Numbering starts at 2 and the name is rebuilt from Outlook's
                                ' FileName on each pass. If "a.pdf" exists the loop tries
                                ' "a(2).pdf", then "a(3).pdf", until it finds a free name. For
                                ' FileName "x.eml.msg" the numbered form is "x.eml(2).msg".
                                Dim i As Integer = 1
                                While Functions.File.FileExists([item].Attachment.FileLocation)
                                    i += 1
                                    [item].Attachment.FileLocation = IO.Path.Combine(tempPath, $"{System.IO.Path.GetFileNameWithoutExtension(AttachmentName([item].Attachment.OutlookAttachment))}({i.ToString()}){System.IO.Path.GetExtension(AttachmentName([item].Attachment.OutlookAttachment))}")

                                End While

                                ' A failed save is swallowed and FileLocation keeps the unused
                                ' path. The save helpers check that the file exists and, when it
                                ' does not, save again under a GUID name.
                                Try

                                    If Not Functions.File.FileExists([item].Attachment.FileLocation) Then
                                        [item].Attachment.OutlookAttachment.SaveAsFile([item].Attachment.FileLocation)
                                    End If

                                Catch ex As Exception
                                    ex.ToString()
                                End Try


                            End If

                            ' Added even for archive members and failed saves, so every flagged
                            ' attachment with a document reaches ImportEmailAttachment.
                            attachments.Add([item], attDoc)
                        End If
                    End If
                Next

                Return attachments
            End If
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' Wraps the file-based SaveDocument overload for the message itself, which reads
    ''' Email.MsgFileLocation (ImportEmail sets it first). The ByRef documentMessage is replaced by
    ''' the saved document. It becomes Nothing on an exception, or when the inner call fails and
    ''' reports its text through retVal.
    ''' </summary>
    Private Function SaveDocument(ByRef documentMessage As Fundamentals.Model.Document, ByVal resizeImage As Boolean, ByVal resultAskAboutCopyParts As Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile) As String
        Dim retVal As String = String.Empty


        If Not documentMessage Is Nothing Then
            Try

                Track("SaveDocument - SaveDocument")
                ' retVal is passed ByRef as the inner errorMessage, so inner failures come back
                ' here without an exception.
                documentMessage = SaveDocument(Email, documentMessage, Email.MsgFileLocation, resizeImage, retVal, resultAskAboutCopyParts)

            Catch ex As Exception
                Track("SaveDocument. Error: " & ex.ToString())
                retVal = Label.GetLabel("@Outlook_ErrorOccuredWhileSavingEmail") & ex.ToString()
                ' Clearing the reference lets ImportEmail tell a failed save from a successful
                ' one.
                documentMessage = Nothing
            End Try

        Else
            ' Label text is returned when there is no document at all.
            retVal = Label.GetLabel("@Outlook_NothingToImport")
        End If

        Return retVal
    End Function
    ''' <summary>
    ''' Used when the target is a Tab node and the message was archived earlier. It adds a shortcut
    ''' to ArchivedDocumentId under selectedNode and only clears documentMessage on failure.
    ''' </summary>
    Private Function SaveDocumentShortcut(ByRef documentMessage As Fundamentals.Model.Document, ByVal selectedNode As Fundamentals.Model.Nodes.NodeBase) As String
        Dim retVal As String = String.Empty

        If Not documentMessage Is Nothing Then
            Try
                ' The shortcut object is built by CreateDocumentShortCut and stored by its own
                ' Save.
                CreateDocumentShortCut(Me.ArchivedDocumentId, selectedNode).Save()
            Catch ex As Exception
                retVal = Label.GetLabel("@Outlook_ErrorOccuredWhileSavingEmail") & ex.ToString()
                documentMessage = Nothing
            End Try

        Else
            retVal = Label.GetLabel("@Outlook_NothingToImport")
        End If

        Return retVal
    End Function
    ''' <summary>
    ''' Runs SaveAttachmentAsAttachment for every child item of this email, whatever that item's own
    ''' import flag.
    ''' </summary>
    Private Function SaveAttachmentsAsAttachment(ByVal documentMessage As Fundamentals.Model.Document, ByVal documentFileLocation As String, ByVal tempPath As String, ByVal isStartWFOnDocumentCreatedFromOutlook As Boolean, ByVal resizeImage As Boolean, ByVal resultAskAboutCopyParts As Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile) As String
        Dim retVal As String = String.Empty

        If Not String.IsNullOrEmpty(retVal) Then
            Return retVal
        Else
            'work with each attachment
            For Each attachment As OutlookDocumentAttachmentClass In Me.ChildItems
                retVal = Me.SaveAttachmentAsAttachment(documentMessage, attachment, documentFileLocation, tempPath, isStartWFOnDocumentCreatedFromOutlook, resizeImage, resultAskAboutCopyParts)
            Next

            Return retVal
        End If

    End Function
    ''' <summary>
    ''' Stores one attachment as a child of the message document. It skips attachments that are not
    ''' flagged, rejects extensions that daily mail does not support, and prefixes any save error
    ''' with the attachment name.
    ''' </summary>
    Private Function SaveAttachmentAsAttachment(ByVal documentMessage As Fundamentals.Model.Document, ByVal attachment As OutlookDocumentAttachmentClass, ByVal documentFileLocation As String, ByVal tempPath As String, ByVal isStartWFOnDocumentCreatedFromOutlook As Boolean, ByVal resizeImage As Boolean, ByVal resultAskAboutCopyParts As Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile) As String
        Dim retVal As String = String.Empty

        If Not String.IsNullOrEmpty(retVal) Then
            Return retVal
        Else
            If attachment.Attachment.IsNeedImport Then

                ' Counts as daily mail only when ParentId is the DailyMailRoot virtual node and
                ' ParentType is EMailFolder; the extension check applies only then.
                If documentMessage.ParentId = Fundamentals.Enums.VirtualNodeType.DailyMailRoot AndAlso documentMessage.ParentType = Fundamentals.Enums.NodeType.EMailFolder AndAlso Not Fundamentals.Model.Document.IsExtensionSupportedForDailyMail(attachment.Extension) Then
                    If Not String.IsNullOrEmpty(retVal) Then
                        retVal &= vbNewLine
                    End If

                    retVal &= Label.GetLabel("@SKI_ExtensionNotSupported", attachment.Extension)
                    ' Returns before anything is saved, so the attachment is not stored under the
                    ' message.
                    Return retVal
                End If

                ' The trimmed name is the one quoted in any error label below.
                attachment.Attachment.Name = attachment.Attachment.Name.Trim()

                Dim errorMessage As String = String.Empty  'error while save attachment as attachment in a document
                errorMessage = Me.SaveAttachmentAsAttachmentDoc(documentMessage, attachment, tempPath, isStartWFOnDocumentCreatedFromOutlook, resizeImage, resultAskAboutCopyParts)
                If Not String.IsNullOrEmpty(errorMessage) Then
                    If Not String.IsNullOrEmpty(retVal) Then
                        retVal &= vbNewLine
                    End If

                    retVal &= Label.GetLabel("@Outlook_UnableArchiveAttachmentX", attachment.Attachment.Name) & errorMessage

                End If

            End If

            Return retVal
        End If
    End Function


    ''' <summary>
    ''' Flow: make sure the file is on disk, resolve a zip member, decrypt a PDF, apply the
    ''' daily-mail rule, then create a standalone document from the file. documentId returns the new
    ''' Id, or 0 on any failure.
    ''' </summary>
    Private Function SaveAttachmentAsSeparateDocument(ByVal document As Fundamentals.Model.Document, ByVal attachment As OutlookDocumentAttachmentClass, ByVal resizeImage As Boolean, ByRef documentId As Integer, ByVal resultAskAboutCopyParts As Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile, ByVal location As Fundamentals.Model.Nodes.NodeBase, DirectoryPath As String) As String
        ' documentId is the ByRef variable ImportEmail received. After attachments are processed
        ' it holds the value set by the last save that ran, not the message's Id.
        documentId = 0
        ' Covers two cases: the earlier save failed, or the attachment never went through
        ' GetAttachmentList. The file is written as "<guid>." plus the attachment's Extension in
        ' DirectoryPath.
        If String.IsNullOrEmpty(attachment.Attachment.FileLocation) OrElse Not Functions.File.FileExists(attachment.Attachment.FileLocation) Then
            attachment.Attachment.FileLocation = IO.Path.Combine(DirectoryPath, Guid.NewGuid.ToString() & "." & attachment.Attachment.Extension)
            Try
                attachment.Attachment.OutlookAttachment.SaveAsFile(attachment.Attachment.FileLocation)
            Catch ex As Exception
                Return Label.GetLabel("@Outlook_UnableSaveAttachment") & ex.ToString()
            End Try
        End If

        ' For a zip member, the expected path is the zip's folder combined with
        ' ArchiveFileLocation. The zip is unpacked only if that file is missing, so several
        ' members of one archive trigger a single extraction.
        If attachment.Attachment.IsPartOfArchive AndAlso Not String.IsNullOrEmpty(attachment.Attachment.FileLocation) AndAlso attachment.Attachment.FileLocation.ToLower.EndsWith(".zip") Then
            Dim p As String = IO.Path.Combine(IO.Path.GetDirectoryName(attachment.Attachment.FileLocation), attachment.Attachment.ArchiveFileLocation)

            If Not Functions.File.FileExists(p) Then
                'unpack the archive
                Functions.ZipForge.UnzipData(attachment.Attachment.FileLocation, Nothing)
            End If

            attachment.Attachment.FileLocation = p
        End If

        ' Can switch FileLocation to a decrypted copy, or set DecryptionError. An error stops the
        ' import of this attachment before anything is saved.
        DecryptPdfAttachmentBeforeImport(attachment)
        If Not String.IsNullOrEmpty(attachment.DecryptionError) Then
            Return attachment.DecryptionError
        End If
        ' IsPDFProtected is only written when the admin setting asks for password checks;
        ' otherwise the document keeps its value.
        If attachment.IsPdf AndAlso NeedToCheckPDFPassword Then
            document.IsPDFProtected = attachment.IsPasswordProtected
        End If
        Dim errorMessage As String = String.Empty
        If document.ParentId = Fundamentals.Enums.VirtualNodeType.DailyMailRoot AndAlso document.ParentType = Fundamentals.Enums.NodeType.EMailFolder AndAlso Not Fundamentals.Model.Document.IsExtensionSupportedForDailyMail(attachment.Extension) Then
            If Not String.IsNullOrEmpty(errorMessage) Then
                errorMessage &= vbNewLine
            End If

            errorMessage &= Label.GetLabel("@SKI_ExtensionNotSupported", attachment.Extension)
            Return errorMessage
        End If

        Dim saveDocumentError As String = String.Empty
        attachment.Attachment.Name = attachment.Attachment.Name.Trim()
        ' The same default is applied in every save path before a document is created.
        If String.IsNullOrEmpty(document.CustomData) Then
            document.CustomData = "<customdata><row/></customdata>" 'custom data must always be filled
        End If
        Try
            ' documentId changes only when a document comes back. On failure it stays 0.
            Dim d As Fundamentals.Model.Document = SaveDocument(Email, document, attachment.Attachment.FileLocation, resizeImage, saveDocumentError, resultAskAboutCopyParts)

            ' The save error and a thrown exception both produce the same "unable to archive X"
            ' prefix.
            If Not String.IsNullOrEmpty(saveDocumentError) Then
                If Not String.IsNullOrEmpty(errorMessage) Then
                    errorMessage &= vbNewLine
                End If

                errorMessage &= Label.GetLabel("@Outlook_UnableArchiveAttachmentX", attachment.Attachment.Name) & saveDocumentError

            End If

            If Not d Is Nothing Then
                documentId = d.Id
            End If

        Catch ex As Exception
            If Not String.IsNullOrEmpty(errorMessage) Then
                errorMessage &= vbNewLine
            End If

            errorMessage &= Label.GetLabel("@Outlook_UnableArchiveAttachmentX", attachment.Attachment.Name) & ex.ToString()

        End Try

        Return errorMessage

    End Function
    ''' <summary>
    ''' Adds the attachment file as a new major version of the attachment's chosen parent document.
    ''' The document passed in is replaced by the result of ParentDocument.CloneDocument with the
    ''' attachment's DocumentTypeId. documentId receives that document's Id, or stays 0 on failure.
    ''' </summary>
    Private Function SaveAttachmentAsNewDocumentVersion(ByVal document As Fundamentals.Model.Document, ByVal attachment As OutlookDocumentAttachmentClass, ByVal resizeImage As Boolean, ByRef documentId As Integer, DirectoryPath As String) As String
        documentId = 0
        If String.IsNullOrEmpty(attachment.Attachment.FileLocation) OrElse Not Functions.File.FileExists(attachment.Attachment.FileLocation) Then
            attachment.Attachment.FileLocation = IO.Path.Combine(DirectoryPath, Guid.NewGuid.ToString() & "." & attachment.Attachment.Extension)
            Try
                attachment.Attachment.OutlookAttachment.SaveAsFile(attachment.Attachment.FileLocation)
            Catch ex As Exception
                Return Label.GetLabel("@Outlook_UnableSaveAttachment") & ex.ToString()
            End Try
        End If

        If attachment.Attachment.IsPartOfArchive AndAlso Not String.IsNullOrEmpty(attachment.Attachment.FileLocation) AndAlso attachment.Attachment.FileLocation.ToLower.EndsWith(".zip") Then
            Dim p As String = IO.Path.Combine(IO.Path.GetDirectoryName(attachment.Attachment.FileLocation), attachment.Attachment.ArchiveFileLocation)
            If Not Functions.File.FileExists(p) Then
                'unpack the archive
                Functions.ZipForge.UnzipData(attachment.Attachment.FileLocation, Nothing)
            End If

            attachment.Attachment.FileLocation = p
        End If

        DecryptPdfAttachmentBeforeImport(attachment)
        If Not String.IsNullOrEmpty(attachment.DecryptionError) Then
            Return attachment.DecryptionError
        End If

        Dim errorMessage As String = String.Empty
        ' Both a set parent node and a loaded ParentDocument are required; either missing gives
        ' the same label.
        If attachment.ParentNodeIsSet Then
            If Not attachment.ParentDocument Is Nothing Then
                document = attachment.ParentDocument.CloneDocument()
                document.DocumentTypeId = attachment.DocumentTypeId
            Else
                errorMessage = Label.GetLabel("@General_ParentDocumentNotSet")
            End If
        Else
            errorMessage = Label.GetLabel("@General_ParentDocumentNotSet")
        End If

        If Not String.IsNullOrEmpty(errorMessage) Then
            Return errorMessage
        End If

        Dim saveDocumentError As String = String.Empty
        attachment.Attachment.Name = attachment.Attachment.Name.Trim()
        If String.IsNullOrEmpty(document.CustomData) Then
            document.CustomData = "<customdata><row/></customdata>" 'custom data must always be filled
        End If
        Try
            With document
                'build new document version
                Dim newVersionContent As String = attachment.Attachment.FileLocation
                ' The extension comes from the new content file, for example ".pdf" for
                ' "C:\t\a.pdf", so the new version can change the document's format.
                document.Extension = IO.Path.GetExtension(newVersionContent)
                ' Internal documents are saved without versioning; all other types with it.
                Dim needVersioning As Boolean = (.Type <> Fundamentals.Enums.DocumentType.Internal)
                Dim action As Fundamentals.Enums.ActionType = Fundamentals.Enums.ActionType.NewMajorVersion
                ' Save runs before CheckIn; CheckIn then uploads newVersionContent as a new major
                ' version, with resizeImage passed through.
                .Save(False, False, False, False, False, False, needVersioning, False, False, False, Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile.NoCopy, False, Integer.MinValue, Fundamentals.Enums.CallerSource.UserInterface)
                .CheckIn("", action, False, newVersionContent, Fundamentals.Enums.DocumentVersionLogAction.NewVersion, Globalization.CultureInfo.CurrentCulture.Name, True, True, resizeImage, False)
                documentId = .Id
                ' action is fixed to NewMajorVersion above, so republishing runs after every
                ' successful check-in, and its failures are ignored.
                If action = Fundamentals.Enums.ActionType.NewMajorVersion OrElse action = Fundamentals.Enums.ActionType.NewMinorVersion Then
                    Try
                        GartaNia.Client.UserInterface.Forms.ExternalPublish.ExternalPublishHelper.RepublishOnNewVersion(document, Fundamentals.Enums.TableId.tblDocuments, False)
                    Catch
                    End Try
                End If
            End With
        Catch ex As Exception
            If Not String.IsNullOrEmpty(errorMessage) Then
                errorMessage &= vbNewLine
            End If

            errorMessage &= Label.GetLabel("@Outlook_UnableArchiveAttachmentX", attachment.Attachment.Name) & ex.ToString()

        End Try

        Return errorMessage

    End Function

    Public Shared Sub Track(ByVal message As String)
        Try
            TrackPath = IO.Path.Combine(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase.Replace("file:///", "").Replace("\", "/")), "addin_track.txt")
            If Functions.File.FileExists(TrackPath) Then
                IO.File.AppendAllText(TrackPath, DateTime.Now.ToShortDateString() & " " & DateTime.Now.ToLongTimeString() & " : " & message & vbNewLine)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Import email.
    ''' </summary>
    Friend Function ImportEmail(ByVal resizeImage As Boolean, ByRef documentId As Integer, ByVal resultAskAboutCopyParts As Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile,
                                ByVal selectedNode As Fundamentals.Model.Nodes.NodeBase, ByRef importEmailResult As List(Of ImportResultItem)) As ImportResult
        ' Order matters. Home directory checks come first, then a per-import temp folder, the
        ' allow check and the message save, then attachments and composed PDFs. Each early failure
        ' appends one failed ImportResultItem and returns Failure. Otherwise each item adds its
        ' own result and the return value is derived from the whole list.
        Track("ImportEmail. Start.")
        Dim retVal As ImportResult = ImportResult.Success
        Dim errorMessage As String = String.Empty

        Try
            Dim homeDirectory As String = MyApplication.CurrentUserHomeDirectory

            ' No home directory means nowhere to put temp files, so nothing is attempted.
            If String.IsNullOrEmpty(homeDirectory) Then
                errorMessage = Label.GetLabel("@user_missinghomedirectory")
                Dim missingHomeResult As New ImportResultItem(Me, selectedNode)
                missingHomeResult.SetErrorMessage(errorMessage)
                importEmailResult.Add(missingHomeResult)
                Return ImportResult.Failure
            End If

            ' Creates the folder when missing; a False answer aborts with the path in the message.
            If Not Functions.File.CheckExistsOrCreateFolder(homeDirectory) Then
                errorMessage = Label.GetLabel("@general_homedirectoryiscorrupted", homeDirectory)
                Dim corruptedHomeResult As New ImportResultItem(Me, selectedNode)
                corruptedHomeResult.SetErrorMessage(errorMessage)
                importEmailResult.Add(corruptedHomeResult)
                Return ImportResult.Failure
            End If

            ' The GUID isolates each import. For example the folder is "<home>\GartaNia\Read
            ' Only\<guid>", and all saved files for this email go under it.
            Dim folderName As String = Guid.NewGuid.ToString()
            Dim tempPath As String = IO.Path.Combine(homeDirectory & "\GartaNia\Read Only", folderName)
            IO.Directory.CreateDirectory(tempPath)

            ' Built with custom data filled. The same object flows through the message save and
            ' the attachment checks, and becomes the parent of attached files.
            Dim documentMessage As Fundamentals.Model.Document = Me.Document(True)
            If Not Me.CheckAllowImportMessages(documentMessage) Then
                errorMessage = Label.GetLabel("@General_AnItemWithThatNameAlreadyExist")
                Dim notAllowedResult As New ImportResultItem(Me, selectedNode)
                notAllowedResult.SetErrorMessage(errorMessage)
                importEmailResult.Add(notAllowedResult)
                Return ImportResult.Failure
            End If

            ' The message file reuses the GUID as its name. A GUID string has no dot, so the
            ' extension is always empty here and the else branch sets the configured one:
            ' "<tempPath>\<guid>" becomes "<tempPath>\<guid>.eml" when the setting is ".eml".
            Dim mainMessageExtension As String = Fundamentals.Model.Setting.Values.GetOutlookExtensionMainMessageString()
            Dim documentFileLocation As String = IO.Path.Combine(tempPath, folderName)
            Dim currentExtension As String = IO.Path.GetExtension(documentFileLocation)
            If Not String.IsNullOrWhiteSpace(currentExtension) Then
                If Not Gartania.StringHelperFunctions.ExtensionHelper.IsExactExtension(currentExtension, mainMessageExtension) Then
                    documentFileLocation = IO.Path.ChangeExtension(documentFileLocation, mainMessageExtension)
                End If
            Else
                documentFileLocation = IO.Path.ChangeExtension(documentFileLocation, mainMessageExtension)
            End If

            ' The message document exists only for locations that save the message. Otherwise only
            ' attachments and composed PDFs are imported.
            If Me.Location.IsSaveMessage Then
                Email.MsgFileLocation = documentFileLocation
                RaiseEvent ImportStateChanged(Me, Label.GetLabel("@Outlook_SavingAsMSG"))

                Try
                    ' MSG is written directly. For another extension an EML conversion is tried;
                    ' if it returns False, the path is switched to ".msg" and MsgFileLocation
                    ' updated, so SaveDocument reads whichever file was actually written.
                    If Gartania.StringHelperFunctions.ExtensionHelper.IsExactExtension(".msg", mainMessageExtension) Then
                        Email.SaveToMsgFileLocation()
                    Else
                        Dim mailItem As Microsoft.Office.Interop.Outlook.MailItem = Nothing
                        Dim savedAsEml As Boolean = False

                        If Email.Email IsNot Nothing Then
                            mailItem = TryCast(Email.Email, Microsoft.Office.Interop.Outlook.MailItem)
                        End If

                        If mailItem IsNot Nothing Then
                            savedAsEml = SaveMailItemAsEmlViaAspose(mailItem, documentFileLocation)
                        End If

                        If Not savedAsEml Then
                            documentFileLocation = IO.Path.ChangeExtension(documentFileLocation, ".msg")
                            Email.MsgFileLocation = documentFileLocation
                            Email.SaveToMsgFileLocation()
                        End If
                    End If
                Catch ex As Exception
                    errorMessage = ex.ToString()
                    Dim saveMessageResult As New ImportResultItem(Me, selectedNode)
                    saveMessageResult.SetErrorMessage(errorMessage)
                    importEmailResult.Add(saveMessageResult)
                    Return ImportResult.Failure
                End Try

                ' A Tab node never receives a new document. If the message was archived before, it
                ' gets a shortcut to that document; if not, nothing is stored and a success item
                ' is still recorded below.
                If selectedNode.NodeKind <> Fundamentals.Enums.NodeKind.Tab Then
                    RaiseEvent ImportStateChanged(Me, Label.GetLabel("@Outlook_SavingAsGartaNiaDocument"))

                    Track("ImportEmail. SaveDocument - BEFORE START")
                    ' documentMessage is passed ByRef and comes back as the saved document, or
                    ' Nothing.
                    errorMessage = Me.SaveDocument(documentMessage, resizeImage, resultAskAboutCopyParts)
                    If Not String.IsNullOrEmpty(errorMessage) Then
                        Dim saveDocumentResult As New ImportResultItem(Me, selectedNode)
                        saveDocumentResult.SetErrorMessage(errorMessage)
                        importEmailResult.Add(saveDocumentResult)
                        Return ImportResult.Failure
                    End If

                    If documentMessage Is Nothing Then
                        errorMessage = Label.GetLabel("@Outlook_UnableCreateDocumentInGartaNia")
                        Dim noDocumentResult As New ImportResultItem(Me, selectedNode)
                        noDocumentResult.SetErrorMessage(errorMessage)
                        importEmailResult.Add(noDocumentResult)
                        Return ImportResult.Failure
                    End If

                    documentId = documentMessage.Id
                    ' Only the first import records the archived Id. Later imports into Tab nodes
                    ' create shortcuts to that same document.
                    If Me.ArchivedDocumentId = 0 Then
                        Me.ArchivedDocumentId = documentMessage.Id
                    End If
                ElseIf Me.ArchivedDocumentId > 0 Then
                    RaiseEvent ImportStateChanged(Me, Label.GetLabel("@Outlook_SavingAsGartaNiaDocument"))

                    errorMessage = Me.SaveDocumentShortcut(documentMessage, selectedNode)
                    If Not String.IsNullOrEmpty(errorMessage) Then
                        Dim saveShortcutResult As New ImportResultItem(Me, selectedNode)
                        saveShortcutResult.SetErrorMessage(errorMessage)
                        importEmailResult.Add(saveShortcutResult)
                        Return ImportResult.Failure
                    End If
                End If

                Dim messageResult As New ImportResultItem(Me, selectedNode)
                messageResult.ImportResult = ImportResult.Success
                importEmailResult.Add(messageResult)
            End If

            ' Empty output items do not count, so an email with only empty composed PDFs does not
            ' force the attachment phase.
            Dim hasComposedPdfToImport As Boolean = False
            If Not Me.ComposePdfObject Is Nothing Then
                hasComposedPdfToImport = Me.ComposePdfObject.OutputItems.Where(Function(o) Not o.IsEmpty AndAlso o.IsNeedImport).Count() > 0
            End If

            Dim needImportAttachs As Boolean = Email.CountNeedImport > 0 OrElse hasComposedPdfToImport
            ' Returns Nothing unless the location rules allow attachments, which skips the whole
            ' block below.
            Dim attachments As Dictionary(Of OutlookDocumentAttachmentClass, Fundamentals.Model.Document) = Me.GetAttachmentList(needImportAttachs, tempPath)

            If needImportAttachs AndAlso Not attachments Is Nothing Then
                Dim stateText As String = String.Empty
                If Me.Location.IsSaveMessage Then
                    stateText = Label.GetLabel("@OutlookDocumentEmail_SaveAsAttachToDoc")
                Else
                    stateText = Label.GetLabel("@Outlook_SavingAttachmentsAsSeparateDocuments")
                End If

                RaiseEvent ImportStateChanged(Me, stateText)

                ' Reachable when document creation produced nothing. The message result may
                ' already be in the list when the import aborts here.
                If documentMessage Is Nothing Then
                    errorMessage = Label.GetLabel("@Outlook_UnableGetParentItem")
                    Dim noParentResult As New ImportResultItem(Me, selectedNode)
                    noParentResult.SetErrorMessage(errorMessage)
                    importEmailResult.Add(noParentResult)
                    Return ImportResult.Failure
                End If

                ' Pre-scan so the dialog's checkbox label can say "one" or "several". Every
                ' attachment file is passed to the check, and a True answer counts as protected.
                Dim protectedPdfCount As Integer = 0
                Gartania.AsposeFunctions.Pdf.ClearBuffer()
                For Each attachmentItem As OutlookDocumentAttachmentClass In attachments.Keys
                    Dim attachmentFileLocation As String = attachmentItem.Attachment.FileLocation
                    Dim pdfPassword As String = ""
                    If Gartania.AsposeFunctions.Pdf.CheckIfPdfIsPasswordProtected(attachmentFileLocation, pdfPassword, True) Then
                        protectedPdfCount += 1
                    End If
                Next

                If protectedPdfCount > 0 Then
                    If protectedPdfCount = 1 Then
                        CheckBoxText = Label.GetLabel("@General_ImportPasswordProtected")
                    Else
                        CheckBoxText = Label.GetLabel("@General_ImportMultiplePasswordProtected")
                    End If
                End If

                ' Results are appended per attachment; one failure does not stop the others.
                For Each attachmentItem As OutlookDocumentAttachmentClass In attachments.Keys
                    Dim attachmentDocument As Fundamentals.Model.Document = attachments(attachmentItem)
                    Me.ImportEmailAttachment(documentMessage, attachmentItem, attachmentDocument, selectedNode, importEmailResult, tempPath, resizeImage, resultAskAboutCopyParts, documentFileLocation, documentId)
                Next
            End If

            ' Only non-empty composed PDFs are imported, and only when this email wants
            ' attachments. Each call adds its own result item.
            If Me.IsNeedImportAttachments AndAlso Not Me.ComposePdfObject Is Nothing Then
                For Each pdfItem As ComposePdfOutputItem In Me.ComposePdfObject.OutputItems
                    If Not pdfItem.IsEmpty Then
                        Me.ImportComposedPdfItem(documentMessage, documentId, pdfItem, selectedNode, resultAskAboutCopyParts, importEmailResult)
                    End If
                Next
            End If

            ' Example: message success plus two failed attachments gives Warning; only failures
            ' gives Failure; no failures leaves Success, including the earlier failures added by
            ' the caller's list.
            Dim successCount As Integer = importEmailResult.Where(Function(o) o.ImportResult = ImportResult.Success).Count()
            If importEmailResult.Where(Function(o) o.ImportResult = ImportResult.Failure).Count() > 0 Then
                If successCount > 0 Then
                    retVal = ImportResult.Warning
                Else
                    retVal = ImportResult.Failure
                End If
            End If

        Catch ex As Exception
            ' Any unexpected exception ends the import with one failed item holding the exception
            ' text.
            Track("ImportEmail. Error: " & ex.ToString())
            errorMessage = ex.ToString()
            Dim errorResult As New ImportResultItem(Me, selectedNode)
            errorResult.SetErrorMessage(errorMessage)
            importEmailResult.Add(errorResult)
            Return ImportResult.Failure
        End Try

        Return retVal
    End Function


    Private Sub ImportEmailAttachment(ByVal documentMessage As Fundamentals.Model.Document, ByVal attachment As OutlookDocumentAttachmentClass, ByVal attachmentDocument As Fundamentals.Model.Document, ByVal selectedNode As Fundamentals.Model.Nodes.NodeBase,
                                      ByRef importEmailResult As List(Of ImportResultItem), ByVal tempPath As String, ByVal resizeImage As Boolean,
                                      ByVal resultAskAboutCopyParts As Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile, ByVal documentFileLocation As String, ByRef documentId As Integer)
        ' Dispatches on ActionType and on whether the target is a Tab node. Tab targets only get
        ' shortcuts to earlier archived documents; other targets get real saves. The result starts
        ' as Success and turns to Failure when any branch or the check leaves an error message.
        Dim errorMessage As String = String.Empty
        Dim attachmentResult As New ImportResultItem(attachment, selectedNode)

        attachmentResult.ImportResult = ImportResult.Success

        ' When the check fails no action runs, and the result records the check's message as a
        ' failure.
        If Me.CheckAttachment(documentMessage, attachment, selectedNode, errorMessage) Then
            ' Ignore stores the file under the message document when the message is saved. For a
            ' Tab target, or when the message is not saved, no result item is added.
            If attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.Ignore Then
                If selectedNode.NodeKind = Fundamentals.Enums.NodeKind.Tab Then
                    'nothing to do here
                    Return
                Else

                    If Me.Location.IsSaveMessage Then
                        attachmentResult.ImportLocation = Fundamentals.Model.Nodes.Document.Create(documentMessage)
                        errorMessage = Me.SaveAttachmentAsAttachment(documentMessage, attachment, documentFileLocation, tempPath, False, resizeImage, resultAskAboutCopyParts)
                    Else
                        attachmentResult = Nothing
                    End If
                End If
            ElseIf attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.SameLocationAsEmail Then
                If selectedNode.NodeKind = Fundamentals.Enums.NodeKind.Tab Then
                    ' ArchivedDocumentId above 0 means an earlier import into a real node stored
                    ' this attachment.
                    If attachment.ArchivedDocumentId > 0 Then
                        Try
                            CreateDocumentShortCut(attachment.ArchivedDocumentId, selectedNode).Save()
                        Catch ex As Exception
                            errorMessage = Label.GetLabel("@Outlook_UnableArchiveAttachmentX", attachment.Attachment.Name) & ex.ToString()
                        End Try
                    Else
                        errorMessage = Label.GetLabel("@Outlook_UnableArchiveAttachmentX", attachment.Attachment.Name)
                    End If
                Else
                    errorMessage = Me.SaveAttachmentAsSeparateDocument(attachmentDocument, attachment, resizeImage, documentId, resultAskAboutCopyParts, selectedNode, tempPath)
                End If
            ElseIf attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
                If selectedNode.NodeKind = Fundamentals.Enums.NodeKind.Tab Then
                    If attachment.ArchivedDocumentId > 0 Then
                        Try
                            CreateDocumentShortCut(attachment.ArchivedDocumentId, attachment.ParentNode).Save()
                        Catch ex As Exception
                            errorMessage = Label.GetLabel("@Outlook_UnableArchiveAttachmentX", attachment.Attachment.Name) & ex.ToString()
                        End Try
                    End If
                Else
                    attachmentResult.ImportLocation = attachment.ParentNode
                    Dim d As Fundamentals.Model.Document = attachmentDocument
                    d.ParentId = attachment.ParentNode.Id
                    d.ParentType = attachment.ParentNode.NodeType
                    errorMessage = Me.SaveAttachmentAsNewDocumentVersion(d, attachment, resizeImage, documentId, tempPath)
                End If
            ElseIf attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.OtherLocation Then
                If selectedNode.NodeKind = Fundamentals.Enums.NodeKind.Tab Then
                    If attachment.ArchivedDocumentId > 0 Then
                        Try
                            CreateDocumentShortCut(attachment.ArchivedDocumentId, attachment.ParentNode).Save()
                        Catch ex As Exception
                            errorMessage = Label.GetLabel("@Outlook_UnableArchiveAttachmentX", attachment.Attachment.Name) & ex.ToString()
                        End Try
                    End If
                Else
                    attachmentResult.ImportLocation = attachment.ParentNode
                    Dim d As Fundamentals.Model.Document = attachmentDocument
                    d.ParentId = attachment.ParentNode.Id
                    d.ParentType = attachment.ParentNode.NodeType
                    errorMessage = Me.SaveAttachmentAsSeparateDocument(d, attachment, resizeImage, documentId, resultAskAboutCopyParts, attachment.ParentNode, tempPath)
                End If
            End If

            ' Keeps the first Id only. For Ignore, documentId is not touched by the save, so the
            ' attachment receives whatever documentId already holds, such as the message's Id.
            If selectedNode.NodeKind <> Fundamentals.Enums.NodeKind.Tab Then
                If attachment.ArchivedDocumentId = 0 Then
                    attachment.ArchivedDocumentId = documentId
                End If
            End If
        End If


        If Not attachmentResult Is Nothing Then
            If Not String.IsNullOrEmpty(errorMessage) Then
                attachmentResult.ImportResult = ImportResult.Failure
                attachmentResult.ImportResultMessage = errorMessage
            End If

            importEmailResult.Add(attachmentResult)
        End If

    End Sub

#Region "Compose PDF"

    ''' <summary>
    ''' Mirrors ImportEmailAttachment for one composed PDF, plus a check that the PDF could be
    ''' generated. Ignore stores it under the parent document only when the message is saved and a
    ''' parent exists. A Tab target with no earlier archive does nothing, even for
    ''' SameLocationAsEmail. The return is the item's result, or Failure when no item is recorded.
    ''' </summary>
    Public Function ImportComposedPdfItem(ByVal parentDocument As Fundamentals.Model.Document, ByRef documentId As Integer, ByVal pdfItem As ComposePdfOutputItem,
                                          ByVal selectedNode As Fundamentals.Model.Nodes.NodeBase, ByVal resultAskAboutCopyParts As Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile,
                                          ByRef importEmailResult As List(Of ImportResultItem)) As ImportResult
        Dim errorMessage As String = String.Empty
        Dim pdfItemResult As New ImportResultItem(pdfItem, selectedNode)
        pdfItemResult.ImportResult = ImportResult.Success

        If Me.CheckComposePdfOutputItem(pdfItem, selectedNode, errorMessage) Then
            ' Must run before the branches; it fills PathToGeneratedPdfInHomeDirectory or
            ' GeneratePdfError.
            pdfItem.CheckCreatePathToGeneratedPdfInHomeDirectory()

            If Not String.IsNullOrEmpty(pdfItem.GeneratePdfError) Then
                errorMessage = Label.GetLabel("@Outlook_UnabledGeneratePDFFileX", pdfItem.GeneratePdfError)
            Else
                If pdfItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.Ignore Then
                    If selectedNode.NodeKind = Fundamentals.Enums.NodeKind.Tab Then
                        'nothing to do here
                    Else
                        If Me.Location.IsSaveMessage AndAlso Not parentDocument Is Nothing Then
                            pdfItemResult.ImportLocation = Fundamentals.Model.Nodes.Document.Create(parentDocument)
                            errorMessage = Me.SaveComposedPdfItemAsAttachment(parentDocument, pdfItem, resultAskAboutCopyParts)
                        Else
                            pdfItemResult = Nothing
                        End If
                    End If
                ElseIf pdfItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.SameLocationAsEmail Then
                    If selectedNode.NodeKind = Fundamentals.Enums.NodeKind.Tab Then
                        If pdfItem.ArchivedDocumentId > 0 Then
                            Try
                                CreateDocumentShortCut(pdfItem.ArchivedDocumentId, selectedNode).Save()
                            Catch ex As Exception
                                errorMessage = Label.GetLabel("@Outlook_UnabledArchiveComposedPDFX", pdfItem.Title) & ex.ToString()
                            End Try
                        End If
                    Else
                        errorMessage = Me.SaveComposedPdfItemAsSeparateDocument(pdfItem.Document, documentId, pdfItem, selectedNode, resultAskAboutCopyParts)
                    End If
                ElseIf pdfItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
                    If selectedNode.NodeKind = Fundamentals.Enums.NodeKind.Tab Then
                        If pdfItem.ArchivedDocumentId > 0 Then
                            Try
                                CreateDocumentShortCut(pdfItem.ArchivedDocumentId, pdfItem.ParentNode).Save()
                            Catch ex As Exception
                                errorMessage = Label.GetLabel("@Outlook_UnabledArchiveComposedPDFX", pdfItem.Title) & ex.ToString()
                            End Try
                        End If
                    Else
                        pdfItemResult.ImportLocation = pdfItem.ParentNode
                        errorMessage = Me.SaveComposedPdfDocumentAsNewDocumentVersion(pdfItem, documentId)
                    End If
                ElseIf pdfItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.OtherLocation Then
                    If selectedNode.NodeKind = Fundamentals.Enums.NodeKind.Tab Then
                        If pdfItem.ArchivedDocumentId > 0 Then
                            Try
                                CreateDocumentShortCut(pdfItem.ArchivedDocumentId, pdfItem.ParentNode).Save()
                            Catch ex As Exception
                                errorMessage = Label.GetLabel("@Outlook_UnabledArchiveComposedPDFX", pdfItem.Title) & ex.ToString()
                            End Try
                        End If
                    Else
                        pdfItemResult.ImportLocation = pdfItem.ParentNode
                        errorMessage = Me.SaveComposedPdfItemAsSeparateDocument(pdfItem.Document, documentId, pdfItem, pdfItem.ParentNode, resultAskAboutCopyParts)
                    End If
                End If

                ' Same first-Id rule as for attachments, kept on the PDF item for later Tab
                ' imports.
                If selectedNode.NodeKind <> Fundamentals.Enums.NodeKind.Tab Then
                    If pdfItem.ArchivedDocumentId = 0 Then
                        pdfItem.ArchivedDocumentId = documentId
                    End If
                End If
            End If
        End If

        ' Failure is returned when Ignore recorded no item; ImportEmail does not use this return
        ' value.
        Dim retVal As ImportResult = ImportResult.Failure
        If Not pdfItemResult Is Nothing Then
            If Not String.IsNullOrEmpty(errorMessage) Then
                pdfItemResult.ImportResult = ImportResult.Failure
                pdfItemResult.ImportResultMessage = errorMessage
            End If

            importEmailResult.Add(pdfItemResult)

            retVal = pdfItemResult.ImportResult
        End If

        Return retVal

    End Function

    ''' <summary>
    ''' Skips items not flagged for import and prefixes any error with the PDF title.
    ''' </summary>
    Private Function SaveComposedPdfItemAsAttachment(ByVal parentDocument As Fundamentals.Model.Document, ByVal pdfItem As ComposePdfOutputItem, ByVal resultAskAboutCopyParts As Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile) As String
        Dim retVal As String = String.Empty

        If String.IsNullOrEmpty(retVal) Then
            If pdfItem.IsNeedImport Then
                Dim pdfItemErrorMessage As String = String.Empty
                pdfItemErrorMessage = Me.SaveComposedPdfItemAsAttachmentDoc(parentDocument, pdfItem, resultAskAboutCopyParts)

                If Not String.IsNullOrEmpty(pdfItemErrorMessage) Then
                    If Not String.IsNullOrEmpty(retVal) Then
                        retVal &= vbNewLine
                    End If

                    retVal &= Label.GetLabel("@Outlook_UnabledArchiveComposedPDFX", pdfItem.Title) & pdfItemErrorMessage
                End If

            End If
        End If

        Return retVal

    End Function
    ''' <summary>
    ''' Builds a child of parentDocument from the item's document. Id 0 makes it new; it takes the
    ''' parent's timestamps, file Id and file status, and gets type General, no checkout and the
    ''' PDF's extension. It returns the error text, or empty on success.
    ''' </summary>
    Private Function SaveComposedPdfItemAsAttachmentDoc(ByVal parentDocument As Fundamentals.Model.Document, ByVal pdfItem As ComposePdfOutputItem, ByVal resultAskAboutCopyParts As Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile) As String
        Dim d As Fundamentals.Model.Document = pdfItem.Document
        If String.IsNullOrEmpty(d.CustomData) Then
            d.CustomData = "<customdata><row /></customdata>" 'custom data must always be filled
        End If

        d.CreatedBy = MyApplication.Provider.UserId
        d.LastEditedBy = MyApplication.Provider.UserId
        d.PublishedBy = MyApplication.Provider.UserId
        d.Created_LocalTime = parentDocument.Created_LocalTime
        d.LastEdited_LocalTime = parentDocument.LastEdited_LocalTime
        d.Published_LocalTime = parentDocument.Published_LocalTime
        d.Id = 0
        d.ParentId = parentDocument.Id
        d.ParentType = Fundamentals.Enums.NodeType.Document
        d.FileId = parentDocument.FileId
        d.FileStatus = parentDocument.FileStatus
        d.Extension = IO.Path.GetExtension(pdfItem.PathToGeneratedPdfInHomeDirectory)
        d.CheckOutToId = 0
        d.Type = Fundamentals.Enums.DocumentType.General

        If Functions.File.FileExists(pdfItem.PathToGeneratedPdfInHomeDirectory) Then
            Try
                ' Title uniqueness is enforced only outside the daily-mail root and only when the
                ' setting does not allow equal titles.
                If parentDocument.ParentId <> Fundamentals.Enums.VirtualNodeType.DailyMailRoot OrElse parentDocument.ParentType <> Fundamentals.Enums.NodeType.EMailFolder Then
                    If Not Me.UniqueDocumentTitlesSetting = GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.UniqueDocumentTitles_CanBeEqual Then
                        'the document rename on the server in case the uniqueness is broken.
                        CommonDocumentAction.CheckAndChangeNameIfNeeded(d, Me.UniqueDocumentTitlesSetting)
                    End If
                End If

                ' Kept in a local because d is replaced by the created document below. Each note
                ' is then pointed at the new Id and saved only when that Id is positive.
                Dim notes As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Note) = d.Notes

                ' Workflow start and image resize are both passed as False for composed PDFs
                ' stored under the message.
                d = Fundamentals.Model.Document.CreateDocumentFromUploadedInOutlookFile(MyApplication.Provider, d, pdfItem.PathToGeneratedPdfInHomeDirectory, String.Empty, Globalization.CultureInfo.CurrentCulture.Name, False, False, resultAskAboutCopyParts)

                If Not notes Is Nothing AndAlso notes.Count > 0 Then
                    For Each note As Fundamentals.Model.Note In notes
                        note.RecordId = d.Id
                        If note.RecordId > 0 Then
                            note.Save()
                        End If
                    Next
                End If
            Catch ex As Exceptions.RequestMaxLengthExceedException
                If Not d Is Nothing Then
                    Return ex.GetNiceExcptionMessage(d.Title)
                Else
                    Return ex.GetNiceExcptionMessage()
                End If
            Catch ex As Exceptions.SourceFileNoFoundException
                Return ex.GetNiceExceptionMessage
            Catch ex As Exception
                Return ex.ToString()
            End Try

            If d Is Nothing Then
                Return Label.GetLabel("@Outlook_UnabledToSavePDFAsDocument")
            Else
                ' An Id of -2 is reported with the "neither document version can be created"
                ' label.
                If d.Id = -2 Then
                    Return Label.GetLabel("@General_NeitherDocumentVersionCanBeCreated")
                End If
            End If
        Else
            ' The generated PDF is missing on disk, so nothing is uploaded.
            Return Label.GetLabel("@Outlook_FileCannotBeMoved")
        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' Places the PDF's document under location, resets documentId to 0, and sets it from the
    ''' created document. Returns error text prefixed with the PDF title, or empty.
    ''' </summary>
    Private Function SaveComposedPdfItemAsSeparateDocument(ByVal document As Fundamentals.Model.Document, ByRef documentId As Integer, ByVal pdfItem As ComposePdfOutputItem, ByVal location As Fundamentals.Model.Nodes.NodeBase, ByVal resultAskAboutCopyParts As Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile) As String
        Dim retVal As String = String.Empty

        Dim createDocumentError As String = String.Empty
        If String.IsNullOrEmpty(document.CustomData) Then
            document.CustomData = "<customdata><row/></customdata>" 'custom data must always be filled
        End If
        Try
            document.ParentId = location.Id
            document.ParentType = location.NodeType
            documentId = 0

            Dim d As Fundamentals.Model.Document = Me.SaveComposedPdfDocument(pdfItem, document, createDocumentError, resultAskAboutCopyParts)

            If Not String.IsNullOrEmpty(createDocumentError) Then
                If Not String.IsNullOrEmpty(retVal) Then
                    retVal &= vbNewLine
                End If

                retVal &= Label.GetLabel("@Outlook_UnabledArchiveComposedPDFX", pdfItem.Title) & createDocumentError

            End If

            If Not d Is Nothing Then
                documentId = d.Id
            End If

        Catch ex As Exception
            If Not String.IsNullOrEmpty(retVal) Then
                retVal &= vbNewLine
            End If

            retVal &= Label.GetLabel("@Outlook_UnabledArchiveComposedPDFX", pdfItem.Title) & ex.ToString()

        End Try

        Return retVal

    End Function
    ''' <summary>
    ''' Same steps as the file-based SaveDocument, applied to the generated PDF. It sets the users
    ''' and the mail-derived timestamps, enforces title uniqueness, creates the document with
    ''' workflow start on and resize off, then moves the notes across. It returns the document, or
    ''' Nothing with errorMessage set.
    ''' </summary>
    Private Function SaveComposedPdfDocument(ByVal pdfItem As ComposePdfOutputItem, ByVal document As Fundamentals.Model.Document, ByRef errorMessage As String, ByVal resultAskAboutCopyParts As Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile) As Fundamentals.Model.Document
        errorMessage = String.Empty
        Track("SaveComposePdfDocument - START")

        If Functions.File.FileExists(pdfItem.PathToGeneratedPdfInHomeDirectory) Then
            document.CreatedBy = MyApplication.Provider.UserId
            document.LastEditedBy = MyApplication.Provider.UserId
            document.PublishedBy = MyApplication.Provider.UserId

            ' Timestamps come from the location's per-mail settings, not from a parent document.
            document.Created_LocalTime = Me.Location(Email, Fundamentals.Model.Setting.SettingEnum.CreatedLocalTime)
            document.LastEdited_LocalTime = Me.Location(Email, Fundamentals.Model.Setting.SettingEnum.LastEditedLocalTime)
            document.Published_LocalTime = Me.Location(Email, Fundamentals.Model.Setting.SettingEnum.PublishedLocalTime)


            Track("SaveComposePdfDocument. CheckAndChangeNameIfNeeded")
            If Not Me.UniqueDocumentTitlesSetting = GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.UniqueDocumentTitles_CanBeEqual Then
                'the document rename on the server in case the uniqueness is broken.
                CommonDocumentAction.CheckAndChangeNameIfNeeded(document, Me.UniqueDocumentTitlesSetting)
            End If

            Dim notes As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Note) = document.Notes

            Try
                Track("SaveComposePdfDocument. CreateDocumentFromUploadedInOutlookFile")
                document = Fundamentals.Model.Document.CreateDocumentFromUploadedInOutlookFile(MyApplication.Provider, document, pdfItem.PathToGeneratedPdfInHomeDirectory, String.Empty, Globalization.CultureInfo.CurrentCulture.Name, True, False, resultAskAboutCopyParts)

                ' Checked before notes are moved, so a -2 result saves no notes.
                If document.Id = -2 Then
                    errorMessage = Label.GetLabel("@General_NeitherDocumentVersionCanBeCreated")
                    Return Nothing
                End If

                If Not notes Is Nothing AndAlso notes.Count > 0 Then
                    For Each note As Fundamentals.Model.Note In notes
                        note.RecordId = document.Id
                        If note.RecordId > 0 Then
                            note.Save()
                        End If
                    Next
                End If

            Catch ex As Exceptions.RequestMaxLengthExceedException
                Track("SaveDocument2. RequestMaxLengthExceedException: " & ex.ToString())
                Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString(), False)

                If Not document Is Nothing Then
                    errorMessage = ex.GetNiceExcptionMessage(document.Title)
                Else
                    errorMessage = ex.GetNiceExcptionMessage()
                End If

                Return Nothing
            Catch ex As Exceptions.SourceFileNoFoundException
                Track("SaveComposePdfDocument. SourceFileNoFoundException: " & ex.ToString())
                Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString(), False)
                errorMessage = ex.GetNiceExceptionMessage
                Return Nothing
            Catch ex As Fundamentals.WebService.ServerException
                Track("SaveComposePdfDocument. ServerException: " & ex.ToString())
                Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString(), False)

                ' A missing parent gets a readable message built from the server's text; other
                ' server errors return the full exception text.
                If ex.cpn.ExceptionType = "ParentIsMissingException" Then
                    errorMessage = Label.GetLabel("@General_UnableCreateDocument") & vbNewLine & ex.cpn.Message
                Else
                    errorMessage = ex.ToString()
                End If

                Return Nothing
            Catch ex As Exception
                Track("SaveComposePdfDocument. Exception: " & ex.ToString())
                Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString(), False)
                errorMessage = ex.ToString()
                Return Nothing
            End Try

            If document Is Nothing Then
                errorMessage = Label.GetLabel("@Outlook_UnableCreateDocumentInGartaNia")
            End If

            Return document
        Else
            errorMessage = Label.GetLabel("@Outlook_UnabledGeneratePDFFile")
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Same steps as SaveAttachmentAsNewDocumentVersion, but the content is the generated PDF and
    ''' images are never resized. documentId is 0 unless the check-in completes.
    ''' </summary>
    Private Function SaveComposedPdfDocumentAsNewDocumentVersion(ByVal pdfItem As ComposePdfOutputItem, ByRef documentId As Integer) As String
        documentId = 0

        Dim errorMessage As String = String.Empty
        Dim parentDocument As Fundamentals.Model.Document = Nothing
        If pdfItem.ParentNodeIsSet Then
            If Not pdfItem.ParentDocument Is Nothing Then
                parentDocument = pdfItem.ParentDocument.CloneDocument()
                parentDocument.DocumentTypeId = pdfItem.DocumentTypeId
            Else
                errorMessage = Label.GetLabel("@General_ParentDocumentNotSet")
            End If
        Else
            errorMessage = Label.GetLabel("@General_ParentDocumentNotSet")
        End If

        If Not String.IsNullOrEmpty(errorMessage) Then
            Return errorMessage
        End If

        Dim saveDocumentError As String = String.Empty

        If String.IsNullOrEmpty(parentDocument.CustomData) Then
            parentDocument.CustomData = "<customdata><row/></customdata>" 'custom data must always be filled
        End If
        Try
            'build new document version
            Dim newVersionContent As String = pdfItem.PathToGeneratedPdfInHomeDirectory

            parentDocument.Extension = IO.Path.GetExtension(newVersionContent)

            Dim needVersioning As Boolean = (parentDocument.Type <> Fundamentals.Enums.DocumentType.Internal)
            Dim action As Fundamentals.Enums.ActionType = Fundamentals.Enums.ActionType.NewMajorVersion
            parentDocument.Save(False, False, False, False, False, False, needVersioning, False, False, False, Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile.NoCopy, False, Integer.MinValue, Fundamentals.Enums.CallerSource.UserInterface)
            parentDocument.CheckIn("", action, False, newVersionContent, Fundamentals.Enums.DocumentVersionLogAction.NewVersion, Globalization.CultureInfo.CurrentCulture.Name, True, True, False, False)
            documentId = parentDocument.Id

            If action = Fundamentals.Enums.ActionType.NewMajorVersion OrElse action = Fundamentals.Enums.ActionType.NewMinorVersion Then
                Try
                    GartaNia.Client.UserInterface.Forms.ExternalPublish.ExternalPublishHelper.RepublishOnNewVersion(parentDocument, Fundamentals.Enums.TableId.tblDocuments, False)
                Catch
                End Try
            End If

        Catch ex As Exception
            If Not String.IsNullOrEmpty(errorMessage) Then
                errorMessage &= vbNewLine
            End If

            errorMessage &= Label.GetLabel("@OutlookDocEmail_UnableToArchiveComposedPDF", pdfItem.Title) & ex.ToString()

        End Try

        Return errorMessage

    End Function
#End Region

    ''' <summary>
    ''' Builds an unsaved shortcut from archivedDocumentId to parentNode; every caller calls Save on
    ''' it. Node types are mapped: EMailInbox to File, EMailInboxSaveMessage to Document. A
    ''' daily-mail node is replaced by the DailyMailRoot virtual node with type EMailFolder,
    ''' overriding both earlier mappings.
    ''' </summary>
    Private Function CreateDocumentShortCut(ByVal archivedDocumentId As Integer, ByVal parentNode As Fundamentals.Model.Nodes.NodeBase) As Fundamentals.Model.DocumentShortCut
        Dim retVal As Fundamentals.Model.DocumentShortCut = Fundamentals.Model.DocumentShortCut.Create(MyApplication.Provider)

        retVal.RecordID = archivedDocumentId
        retVal.NodeId = parentNode.Id
        Dim parentNodeType As Fundamentals.Enums.NodeType = parentNode.NodeType
        If parentNodeType = Fundamentals.Enums.NodeType.EMailInbox Then parentNodeType = Fundamentals.Enums.NodeType.File
        If parentNodeType = Fundamentals.Enums.NodeType.EMailInboxSaveMessage Then parentNodeType = Fundamentals.Enums.NodeType.Document

        If parentNode.IsDailyMailNode Then
            retVal.NodeId = Fundamentals.Enums.VirtualNodeType.DailyMailRoot
            parentNodeType = Fundamentals.Enums.NodeType.EMailFolder
        End If
        retVal.NodeType = parentNodeType

        Return retVal
    End Function
    ''' <summary>
    ''' Converts the Outlook item to EML. Outlook first saves a ".msg" beside the target, then
    ''' Aspose loads that file and writes the EML. It returns False for a missing item, a blank path
    ''' or a non-".eml" target, and for any exception inside the try. The caller then falls back to
    ''' the same ".msg" path.
    ''' </summary>
    Private Shared Function SaveMailItemAsEmlViaAspose(ByVal mail As Microsoft.Office.Interop.Outlook.MailItem, ByVal emlPath As String) As Boolean
        If mail Is Nothing OrElse String.IsNullOrWhiteSpace(emlPath) Then Return False

        Dim ext = IO.Path.GetExtension(emlPath)
        If Not Gartania.StringHelperFunctions.ExtensionHelper.IsExactExtension(ext, ".eml") Then Return False

        ' Set outside the try, so a licensing exception propagates to ImportEmail's save block and
        ' fails the import instead of triggering the MSG fallback.
        Dim licenseAspose As Aspose.Email.License = New Aspose.Email.License()
        licenseAspose.SetLicense("Aspose.Total.lic")

        Try
            Dim msgPath As String = IO.Path.ChangeExtension(emlPath, ".msg")
            mail.SaveAs(msgPath)
            ' Called with 5000 after each save, so Aspose only opens the MSG, and the caller only
            ' uses the EML, once the file is accessible.
            Gartania.FileHelperFunctions.File.WaitFileAccessibility(msgPath, 5000)

            Dim aspoMail = Aspose.Email.MailMessage.Load(msgPath)
            aspoMail.Save(emlPath, Aspose.Email.SaveOptions.DefaultEml)
            Gartania.FileHelperFunctions.File.WaitFileAccessibility(emlPath, 5000)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#Region "Check Methods"
    ''' <summary>
    ''' Stops at the first child that fails; errorMessage then holds that child's reason.
    ''' </summary>
    Private Function CheckAttachments(ByVal documentMessage As Fundamentals.Model.Document, ByVal location As Fundamentals.Model.Nodes.NodeBase, ByRef errorMessage As String) As Boolean
        errorMessage = String.Empty
        Dim retVal As Boolean = True

        For Each [item] As OutlookDocumentAttachmentClass In Me.ChildItems
            If Not Me.CheckAttachment(documentMessage, [item], location, errorMessage) Then
                Return False
            End If
        Next

        Return retVal
    End Function
    ''' <summary>
    ''' Attachments that are not flagged, and Ignore actions, always pass. Otherwise the target
    ''' parent is chosen by action: a Document node for new versions, a File or FileFolder for other
    ''' locations, and the message document's parent otherwise. The name and folder-type rules below
    ''' apply only when that parent Id is positive and the action is not a new version.
    ''' </summary>
    Private Function CheckAttachment(ByVal documentMessage As Fundamentals.Model.Document, ByVal attachment As OutlookDocumentAttachmentClass, ByVal location As Fundamentals.Model.Nodes.NodeBase, ByRef errorMessage As String) As Boolean
        errorMessage = String.Empty

        If Not attachment.IsNeedImport Then
            Return True
        End If

        If attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.Ignore Then
            Return True
        End If

        Dim retVal As Boolean = True

        ' documentMessage is a ByVal parameter, so the fallback only affects this check.
        If documentMessage Is Nothing Then
            documentMessage = attachment.Document
        End If

        Dim parentId As Integer = 0
        Dim parentType As Fundamentals.Enums.NodeType = 0
        Dim folderType As Fundamentals.Model.FileFolder.FolderTypes = 0

        If attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
            If attachment.ParentNode Is Nothing OrElse Not TypeOf attachment.ParentNode Is Fundamentals.Model.Nodes.Document Then
                errorMessage = Label.GetLabel("@General_ParentDocumentNotSet")
                Return False
            Else
                parentId = attachment.ParentNode.Id
                parentType = attachment.ParentNode.NodeType
            End If
        ElseIf attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.OtherLocation Then
            If attachment.ParentNode Is Nothing OrElse Not (TypeOf attachment.ParentNode Is Fundamentals.Model.Nodes.File OrElse TypeOf attachment.ParentNode Is Fundamentals.Model.Nodes.FileFolder) Then
                errorMessage = Label.GetLabel("@General_ParentLocationNotSet")
                Return False
            Else
                parentId = attachment.ParentNode.Id
                parentType = attachment.ParentNode.NodeType

                ' Only Media is recorded for chosen folders, so the Email-folder rule below can
                ' only fire through GetFolderType on the SameLocationAsEmail path.
                If TypeOf attachment.ParentNode Is Fundamentals.Model.Nodes.FileFolder Then
                    If CType(attachment.ParentNode, Fundamentals.Model.Nodes.FileFolder).FolderType = Fundamentals.Model.FileFolder.FolderTypes.Media Then
                        folderType = Fundamentals.Model.FileFolder.FolderTypes.Media
                    End If
                End If
            End If
        ElseIf Not documentMessage Is Nothing Then
            parentId = documentMessage.ParentId
            parentType = documentMessage.ParentType

            If Not location Is Nothing Then
                folderType = GetFolderType(location)
            End If
        End If

        ' Receives CheckName's ByRef output, which this method does not use.
        Dim documentId As String
        If parentId > 0 AndAlso attachment.ActionType <> OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
            If attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.OtherLocation Then


                Dim newTtitle As String = attachment.Title.Trim
                Dim newExtension As String = attachment.Extension.Trim

                ' A True result is treated as a name clash in the target parent, for example an
                ' existing "invoice" with the same extension.
                If Fundamentals.Model.OrganizationalUnit.CheckName(MyApplication.Provider, 0, parentId, Fundamentals.Enums.NodeType.Document, parentType, newTtitle, newExtension, Label.GetLabel("@General_CopyParamOf"), documentId, "") Then
                    errorMessage = Label.GetLabel("@General_AnItemWithThatNameAlreadyExist")
                    Return False
                End If
            End If

            ' Media folders accept only media attachments.
            If Not attachment.Attachment.IsMediaAttachment Then
                If folderType = Fundamentals.Model.FileFolder.FolderTypes.Media Then
                    errorMessage = Label.GetLabel("@Gnereal_MediaFolderContentWarning")
                    Return False
                End If
            End If

            ' Email folders accept only email attachments.
            If Not attachment.Attachment.IsEmailAttachment Then
                If folderType = Fundamentals.Model.FileFolder.FolderTypes.Email Then
                    errorMessage = Label.GetLabel("@General_EmailsOnly")
                    Return False
                End If
            End If
        End If

        Return retVal

    End Function
    ''' <summary>
    ''' Same rules as CheckAttachment, applied to a composed PDF using its own Document for the
    ''' default parent. The OtherLocation branch records both Media and Email folder types, but only
    ''' the Media folder rule rejects the PDF.
    ''' </summary>
    Private Function CheckComposePdfOutputItem(ByVal pdfOutputItem As ComposePdfOutputItem, ByVal location As Fundamentals.Model.Nodes.NodeBase, ByRef errorMessage As String) As Boolean
        errorMessage = String.Empty

        If Not pdfOutputItem.IsNeedImport Then
            Return True
        End If
        If pdfOutputItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.Ignore Then
            Return True
        End If

        Dim retVal As Boolean = True

        Dim parentId As Integer = 0
        Dim parentType As Fundamentals.Enums.NodeType = 0
        Dim folderType As Fundamentals.Model.FileFolder.FolderTypes = 0

        If pdfOutputItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
            If pdfOutputItem.ParentNode Is Nothing OrElse Not TypeOf pdfOutputItem.ParentNode Is Fundamentals.Model.Nodes.Document Then
                errorMessage = Label.GetLabel("@General_ParentDocumentNotSet")
                Return False
            Else
                parentId = pdfOutputItem.ParentNode.Id
                parentType = pdfOutputItem.ParentNode.NodeType
            End If
        ElseIf pdfOutputItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.OtherLocation Then
            If pdfOutputItem.ParentNode Is Nothing OrElse Not (TypeOf pdfOutputItem.ParentNode Is Fundamentals.Model.Nodes.File OrElse TypeOf pdfOutputItem.ParentNode Is Fundamentals.Model.Nodes.FileFolder) Then
                errorMessage = Label.GetLabel("@General_ParentLocationNotSet")
                Return False
            Else
                parentId = pdfOutputItem.ParentNode.Id
                parentType = pdfOutputItem.ParentNode.NodeType

                If TypeOf pdfOutputItem.ParentNode Is Fundamentals.Model.Nodes.FileFolder AndAlso CType(pdfOutputItem.ParentNode, Fundamentals.Model.Nodes.FileFolder).FolderType = Fundamentals.Model.FileFolder.FolderTypes.Media Then
                    folderType = Fundamentals.Model.FileFolder.FolderTypes.Media
                ElseIf TypeOf pdfOutputItem.ParentNode Is Fundamentals.Model.Nodes.FileFolder AndAlso CType(pdfOutputItem.ParentNode, Fundamentals.Model.Nodes.FileFolder).FolderType = Fundamentals.Model.FileFolder.FolderTypes.Email Then
                    folderType = Fundamentals.Model.FileFolder.FolderTypes.Email
                End If
            End If
        ElseIf Not pdfOutputItem.Document Is Nothing Then
            parentId = pdfOutputItem.Document.ParentId
            parentType = pdfOutputItem.Document.ParentType

            If Not location Is Nothing Then
                folderType = GetFolderType(location)
            End If
        End If

        Dim documentId As String
        If parentId > 0 AndAlso pdfOutputItem.ActionType <> OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
            If pdfOutputItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.OtherLocation Then
                Dim newTtitle As String = pdfOutputItem.Title.Trim
                Dim newExtension As String = pdfOutputItem.Extension.Trim

                If Fundamentals.Model.OrganizationalUnit.CheckName(MyApplication.Provider, 0, parentId, Fundamentals.Enums.NodeType.Document, parentType, newTtitle, newExtension, Label.GetLabel("@General_CopyParamOf"), documentId, "") Then
                    errorMessage = Label.GetLabel("@General_AnItemWithThatNameAlreadyExist")
                    Return False
                End If
            End If

            If folderType = Fundamentals.Model.FileFolder.FolderTypes.Media Then
                errorMessage = Label.GetLabel("@Gnereal_MediaFolderContentWarning")
                Return False
            End If
        End If

        Return retVal
    End Function
    ''' <summary>
    ''' Consulted only when the message is saved and a document exists; in every other case it
    ''' passes.
    ''' </summary>
    Private Function CheckAllowImportMessages(ByVal documentMessage As Fundamentals.Model.Document) As Boolean
        Dim retVal As Boolean = True

        If Me.Location.IsSaveMessage AndAlso Not documentMessage Is Nothing Then
            retVal = retVal AndAlso Me.CheckAllowImportMessage(documentMessage, documentMessage.Title)
        End If

        Return retVal
    End Function
    Private Function CheckAllowImportMessage(ByVal document As Fundamentals.Model.Document, ByVal control As Object) As Boolean
        Dim retVal As Boolean = True

        Return retVal
    End Function
#End Region

    ''' <summary>
    ''' Reading Document creates it first if needed, then the base class refreshes it from the mail.
    ''' </summary>
    Public Sub UpdateDocumentData()
        UpdateDocument([Document], Email, False)
    End Sub

    ''' <summary>
    ''' FileFolder nodes, matched by NodeType or by runtime type, give their folder type, and File
    ''' nodes give Undefined. Any other node reaches the end without a Return, so VB returns the
    ''' enum's default value.
    ''' </summary>
    Private Overloads Function GetFolderType(ByVal node As GartaNia.Fundamentals.Model.Nodes.NodeBase) As Fundamentals.Model.FileFolder.FolderTypes
        If node.NodeType = Fundamentals.Enums.NodeType.FileFolder Then
            Return CType(node, Fundamentals.Model.Nodes.FileFolder).FolderType
        ElseIf TypeOf node Is Fundamentals.Model.Nodes.FileFolder Then
            Return CType(node, Fundamentals.Model.Nodes.FileFolder).FolderType
        ElseIf TypeOf node Is Fundamentals.Model.Nodes.File Then
            Return Fundamentals.Model.FileFolder.FolderTypes.Undefined
        End If
    End Function
    ''' <summary>
    ''' Stores one attachment file as a child document of the message. It re-saves the file under a
    ''' GUID name if missing, resolves a zip member, and decrypts a PDF. It then builds the child
    ''' from the attachment's document with the message's timestamps, file Id and status. Returns
    ''' error text, or empty on success.
    ''' </summary>
    Private Function SaveAttachmentAsAttachmentDoc(ByVal documentMessage As Fundamentals.Model.Document, ByVal emailAttachment As OutlookDocumentAttachmentClass, ByVal DirectoryPath As String, ByVal isStartWFOnDocumentCreatedFromOutlook As Boolean, ByVal resizeImage As Boolean, ByVal resultAskAboutCopyParts As Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile) As String
        If String.IsNullOrEmpty(emailAttachment.Attachment.FileLocation) OrElse Not Functions.File.FileExists(emailAttachment.Attachment.FileLocation) Then
            emailAttachment.Attachment.FileLocation = IO.Path.Combine(DirectoryPath, Guid.NewGuid.ToString() & "." & emailAttachment.Attachment.Extension)
            Try
                emailAttachment.Attachment.OutlookAttachment.SaveAsFile(emailAttachment.Attachment.FileLocation)
            Catch ex As Exception
                Return Label.GetLabel("@Outlook_UnableSaveAttachment") & ex.ToString()
            End Try
        End If

        If emailAttachment.Attachment.IsPartOfArchive AndAlso Not String.IsNullOrEmpty(emailAttachment.Attachment.FileLocation) AndAlso emailAttachment.Attachment.FileLocation.ToLower.EndsWith(".zip") Then
            Dim p As String = IO.Path.Combine(IO.Path.GetDirectoryName(emailAttachment.Attachment.FileLocation), emailAttachment.Attachment.ArchiveFileLocation)

            If Not Functions.File.FileExists(p) Then
                'unpack the archive
                Functions.ZipForge.UnzipData(emailAttachment.Attachment.FileLocation, Nothing)
            End If

            emailAttachment.Attachment.FileLocation = p
        End If

        DecryptPdfAttachmentBeforeImport(emailAttachment)
        If Not String.IsNullOrEmpty(emailAttachment.DecryptionError) Then
            Return emailAttachment.DecryptionError
        Else
            Dim document As Fundamentals.Model.Document = emailAttachment.Document

            If String.IsNullOrEmpty(document.CustomData) Then
                document.CustomData = "<customdata><row /></customdata>" 'custom data must always be filled
            End If

            document.CreatedBy = MyApplication.Provider.UserId
            document.LastEditedBy = MyApplication.Provider.UserId
            document.PublishedBy = MyApplication.Provider.UserId
            document.Created_LocalTime = documentMessage.Created_LocalTime
            document.LastEdited_LocalTime = documentMessage.LastEdited_LocalTime
            document.Published_LocalTime = documentMessage.Published_LocalTime
            document.Id = 0
            document.ParentId = documentMessage.Id
            document.ParentType = Fundamentals.Enums.NodeType.Document
            document.FileId = documentMessage.FileId
            document.FileStatus = documentMessage.FileStatus
            document.Extension = IO.Path.GetExtension(emailAttachment.Attachment.FileLocation)
            document.CheckOutToId = 0
            document.Type = Fundamentals.Enums.DocumentType.General

            If Functions.File.FileExists(emailAttachment.Attachment.FileLocation) Then
                Try

                    ' Notes are taken into a new list before the document variable is replaced,
                    ' then re-pointed at the created Id.
                    Dim notes = New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Note)(document.Notes)
                    document = Fundamentals.Model.Document.CreateDocumentFromUploadedInOutlookFile(MyApplication.Provider, document, emailAttachment.Attachment.FileLocation, String.Empty, Globalization.CultureInfo.CurrentCulture.Name, isStartWFOnDocumentCreatedFromOutlook, resizeImage, resultAskAboutCopyParts)

                    If Not notes Is Nothing AndAlso notes.Count > 0 Then
                        For Each note As Fundamentals.Model.Note In notes
                            note.RecordId = document.Id
                            If note.RecordId > 0 Then
                                note.Save()
                            End If
                        Next
                    End If
                Catch ex As Exceptions.RequestMaxLengthExceedException
                    If Not document Is Nothing Then
                        Return ex.GetNiceExcptionMessage(document.Title)
                    Else
                        Return ex.GetNiceExcptionMessage()
                    End If
                Catch ex As Exceptions.SourceFileNoFoundException
                    Return ex.GetNiceExceptionMessage
                Catch ex As Exception
                    Return ex.ToString()
                End Try

                If document Is Nothing Then
                    Return Label.GetLabel("@Outlook_UnableSaveAttachmentAsDocument")
                End If

                If document.Id = -2 Then
                    Return Label.GetLabel("@General_NeitherDocumentVersionCanBeCreated")
                End If
            Else
                Return Label.GetLabel("@Outlook_FileCannotBeMoved")
            End If
        End If

        Return String.Empty

    End Function
    ''' <summary>
    ''' Creates a document from the file at documentFileLocation, with workflow start on. It returns
    ''' Nothing and sets errorMessage when the file is missing, the creation throws, or the Id is
    ''' -2. Every exception path also writes a trace line and an Outlook log entry.
    ''' </summary>
    Private Function SaveDocument(ByVal mail As GartaNia.Client.Common.ImportOutlookMessages.Mail, ByVal document As Fundamentals.Model.Document, ByVal documentFileLocation As String, ByVal resizeImage As Boolean, ByRef errorMessage As String, ByVal resultAskAboutCopyParts As Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile) As Fundamentals.Model.Document
        errorMessage = String.Empty
        Track("SaveDocument2 - START")

        ' The file must already exist; for the message, ImportEmail wrote it just before.
        If Functions.File.FileExists(documentFileLocation) Then
            document.CreatedBy = MyApplication.Provider.UserId
            document.LastEditedBy = MyApplication.Provider.UserId
            document.PublishedBy = MyApplication.Provider.UserId

            document.Created_LocalTime = Me.Location(mail, Fundamentals.Model.Setting.SettingEnum.CreatedLocalTime)
            document.LastEdited_LocalTime = Me.Location(mail, Fundamentals.Model.Setting.SettingEnum.LastEditedLocalTime)
            document.Published_LocalTime = Me.Location(mail, Fundamentals.Model.Setting.SettingEnum.PublishedLocalTime)


            Track("SaveDocument2. CheckAndChangeNameIfNeeded")
            ' Skipped when titles may be equal; otherwise the title may be changed to keep it
            ' unique.
            If Not Me.UniqueDocumentTitlesSetting = GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.UniqueDocumentTitles_CanBeEqual Then
                'the document rename on the server in case the uniqueness is broken.
                CommonDocumentAction.CheckAndChangeNameIfNeeded(document, Me.UniqueDocumentTitlesSetting)
            End If

            Try
                Track("SaveDocument2. CreateDocumentFromUploadedInOutlookFile")
                Dim notes As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Note) = New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Note)(document.Notes)

                document = Fundamentals.Model.Document.CreateDocumentFromUploadedInOutlookFile(MyApplication.Provider, document, documentFileLocation, String.Empty, Globalization.CultureInfo.CurrentCulture.Name, True, resizeImage, resultAskAboutCopyParts)

                If document.Id = -2 Then
                    errorMessage = Label.GetLabel("@General_NeitherDocumentVersionCanBeCreated")
                    Return Nothing
                End If

                If Not notes Is Nothing AndAlso notes.Count > 0 Then
                    For Each note As Fundamentals.Model.Note In notes
                        note.RecordId = document.Id
                        If note.RecordId > 0 Then
                            note.Save()
                        End If
                    Next
                End If
            Catch ex As Exceptions.RequestMaxLengthExceedException
                Track("SaveDocument2. RequestMaxLengthExceedException: " & ex.ToString())
                Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString(), False)

                If Not document Is Nothing Then
                    errorMessage = ex.GetNiceExcptionMessage(document.Title)
                Else
                    errorMessage = ex.GetNiceExcptionMessage()
                End If

                Return Nothing
            Catch ex As Exceptions.SourceFileNoFoundException
                Track("SaveDocument2. SourceFileNoFoundException: " & ex.ToString())
                Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString(), False)
                errorMessage = ex.GetNiceExceptionMessage
                Return Nothing
            Catch ex As Fundamentals.WebService.ServerException
                Track("SaveDocument2. ServerException: " & ex.ToString())
                Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString(), False)

                If ex.cpn.ExceptionType = "ParentIsMissingException" Then
                    errorMessage = Label.GetLabel("@General_UnableCreateDocument") & vbNewLine & ex.cpn.Message
                Else
                    errorMessage = ex.ToString()
                End If

                Return Nothing
            Catch ex As Exception
                Track("SaveDocument2. Exception: " & ex.ToString())
                Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString(), False)
                errorMessage = ex.ToString()
                Return Nothing
            End Try

            ' Also reached when creation returned Nothing without throwing.
            If document Is Nothing Then
                errorMessage = Label.GetLabel("@Outlook_UnableCreateDocumentInGartaNia")
            End If

            Return document
        Else
            errorMessage = Label.GetLabel("@Outlook_FileCannotBeMoved")
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Only title, document, attachment flag, mail, import location and composed-PDF set are
    ''' assigned. Reading Me.Document creates it if needed, and the clone shares that same document
    ''' and mail. CurrentImportLocation must not be Nothing, because Clone is called on it.
    ''' </summary>
    Public Function Clone() As OutlookDocumentEmail
        Dim retVal As New OutlookDocumentEmail
        retVal.Title = Me.Title
        retVal.Document = Me.Document
        retVal.IsNeedImportAttachments = Me.IsNeedImportAttachments
        retVal.Email = Me.Email
        retVal.CurrentImportLocation = CType(Me.CurrentImportLocation.Clone(), Fundamentals.Model.Nodes.NodeBase)

        If Not Me.ComposePdfObject Is Nothing Then
            retVal.ComposePdfObject = CType(Me.ComposePdfObject.Clone(), ComposePdfOutlookObject)
        End If

        Return retVal
    End Function
    ''' <summary>
    ''' Runs only for PDFs not already marked to import as protected. If the check returns True, any
    ''' shared progress is paused, and then one of three things happens. A global "import all
    ''' protected" choice marks the attachment and returns. With no stored password, the dialog
    ''' decrypts or records an error. With a stored password, the file is decrypted directly.
    ''' Progress restarts in Finally.
    ''' </summary>
    Private Sub DecryptPdfAttachmentBeforeImport(ByRef emailAttachment As OutlookDocumentAttachmentClass)
        If emailAttachment.IsPdf AndAlso Not emailAttachment.ImportAsPasswordProtected Then
            ' A protected attachment that already carries a decryption error is not retried.
            If Not emailAttachment.IsPasswordProtected OrElse String.IsNullOrEmpty(emailAttachment.DecryptionError) Then
                Dim strDocument As String = emailAttachment.Attachment.FileLocation
                Dim strPassword As String = ""
                Dim noPassword As Boolean
                Dim sharedProcessNotPaused As Boolean
                noPassword = Gartania.AsposeFunctions.Pdf.CheckIfPdfIsPasswordProtected(strDocument, strPassword, True)
                If noPassword Then
                    sharedProcessNotPaused = App.RunningProcess.IsSharedProcessRunnging

                    Try
                        If sharedProcessNotPaused Then
                            App.RunningProcess.PauseProgress()
                        End If

                        ' After the user ticks "import all as protected" once, every later PDF
                        ' takes this branch without showing the dialog.
                        If ImportAllPDFAsPwdProtected AndAlso Not emailAttachment.ImportAsPasswordProtected Then
                            emailAttachment.ImportAsPasswordProtected = True
                            emailAttachment.IsPasswordProtected = True
                            Return
                        End If

                        If String.IsNullOrEmpty(emailAttachment.Password) Then
                            Dim decryptDocForm As New DecryptDocumentForm(emailAttachment.Title, emailAttachment.Attachment.FileLocation, True)
                            If (Not String.IsNullOrEmpty((CheckBoxText))) Then
                                decryptDocForm.CheckBoxText = CheckBoxText
                            End If

                            Dim senderEmail As String = Me.Email.EmailAddress
                            ' Falls back to the current user's account when the sender address is
                            ' blank, so passwords are still stored under a key.
                            If senderEmail.Trim = "" Then senderEmail = MyApplication.Provider.CurrentUser.Account
                            Dim savedPassword As String = SavedPassowrdForPDFDecryption.GetSavedPasswordForPdfDecryption(senderEmail)

                            ' The dialog reads the sender and saved password from
                            ' DecryptDocumentForm's shared members, so these must be set before
                            ' ConfirmByConditions.
                            DecryptDocumentForm.CurrentSenderEmailAddress = senderEmail
                            DecryptDocumentForm.SavedPassowrdForPDFDecryption.SetSavedPasswordForPdfDecryption(senderEmail, savedPassword)

                            If decryptDocForm.ConfirmByConditions(ImportAllPDFAsPwdProtected) = System.Windows.Forms.DialogResult.OK Then
                                ' Only a non-empty password from the dialog overwrites the one
                                ' stored for this sender.
                                If DecryptDocumentForm.SavedPassowrdForPDFDecryption.GetSavedPasswordForPdfDecryption(senderEmail) <> "" Then
                                    SavedPassowrdForPDFDecryption.SetSavedPasswordForPdfDecryption(senderEmail, DecryptDocumentForm.SavedPassowrdForPDFDecryption.GetSavedPasswordForPdfDecryption(senderEmail))
                                End If

                                If decryptDocForm.ImportAsPasswordProtected Then
                                    ImportAllPDFAsPwdProtected = True
                                    emailAttachment.ImportAsPasswordProtected = True
                                    emailAttachment.IsPasswordProtected = True
                                    Return
                                End If

                                ' A decrypted copy replaces FileLocation, and every save helper
                                ' then uploads that copy.
                                If Not String.IsNullOrEmpty(decryptDocForm.DecryptedPath) Then
                                    emailAttachment.Password = decryptDocForm.Password
                                    emailAttachment.Attachment.FileLocation = decryptDocForm.DecryptedPath
                                    Return
                                Else
                                    emailAttachment.DecryptionError = decryptDocForm.ErrorString
                                End If
                            Else
                                emailAttachment.DecryptionError = decryptDocForm.ErrorString
                            End If
                        Else
                            'make decryption of document and return path in Temp file
                            emailAttachment.Attachment.FileLocation = Gartania.AsposeFunctions.Pdf.DecryptDocument(emailAttachment.Attachment.FileLocation, emailAttachment.Password, emailAttachment.DecryptionError)
                        End If
                    Finally
                        If sharedProcessNotPaused Then
                            App.RunningProcess.RestartProgress()
                        End If
                    End Try
                End If
            End If
        End If
    End Sub

#End Region

#Region "Destructors"

    ''' <summary>
    ''' Calls ClearMemory once and ignores any exception. The disposing flag is not consulted.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            Try
                ClearMemory()
            Catch ex As Exception

            End Try
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Disposes the composed-PDF object and clears the field, so a second call does nothing.
    ''' </summary>
    Protected Overridable Sub ClearMemory()
        If Not Me._ComposePdfObject Is Nothing Then
            Me._ComposePdfObject.Dispose()
            Me._ComposePdfObject = Nothing
        End If
    End Sub

    ' Visual Basic .NET code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
