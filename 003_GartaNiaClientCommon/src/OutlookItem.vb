' Models the tree of Outlook import items, where each node carries a Guid id, a parent link,
' lazily created children, an untyped Data payload and a document type id. From that id it lazily
' resolves a document type and a case-insensitive custom field dictionary. OutlookLocation is a
' node that holds one shared document. EditAll copies that document for editing, shows a form, and
' merges the confirmed values back into it and into every child email and attachment document.
' DocumentTypeId must be set before DocumentType or CustomFields is read, because both are derived
' from it and then cached.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Designer
Imports System.Windows.Forms
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Functions

Public MustInherit Class OutlookItem
    ''' <summary>
    ''' Built on first read of CustomFields and kept until ClearCustomFields; changing
    ''' DocumentTypeId does not reset it.
    ''' </summary>
    Private _CustomFields As Dictionary(Of String, Fundamentals.Model.MetaForms.Field)

    ''' <summary>
    ''' The chained New() assigns an id and clears the modified flag; the id assigned below replaces
    ''' that first Guid.
    ''' </summary>
    Public Sub New(ByVal parentItem As OutlookItem)
        Me.New

        Parent = parentItem
        ' Children register themselves with their parent here, so the tree is built through
        ' constructors; passing Nothing makes a root.
        If parentItem IsNot Nothing Then parentItem.ChildItems.Add(Me)
        _Id = Guid.NewGuid.ToString
    End Sub

    Public Sub New()
        _ObjectIsModified = False
        _Id = Guid.NewGuid.ToString
    End Sub

    Public ReadOnly Property CustomFields As Dictionary(Of String, Fundamentals.Model.MetaForms.Field)
        Get
            If _CustomFields Is Nothing Then ConfigureCustomData()
            Return _CustomFields
        End Get
    End Property

    ''' <summary>
    ''' The next read of CustomFields rebuilds the dictionary from the cache, which is how a changed
    ''' DocumentTypeId reaches the fields.
    ''' </summary>
    Public Sub ClearCustomFields()
        _CustomFields = Nothing
    End Sub

    Protected Sub ConfigureCustomData()
        ' The field set is looked up by the design of DocumentType, which in turn is loaded from
        ' DocumentTypeId.
        Dim fromCache = CustomFieldsCache.CustomFields(MyApplication.Provider, DocumentType.DesignId)

        ' A Conversation-type field is added to the dictionary the cache returned, and only when
        ' the key is missing, so a second build does not try to add it twice.
        If Not fromCache.ContainsKey("conversation") Then
            Dim fld As Fundamentals.Model.MetaForms.Field = Fundamentals.Model.MetaForms.Field.Create(MyApplication.Provider)
            fld.Type = Fundamentals.Enums.Designer.BaseFieldType.Conversation
            fld.Name = "conversation"
            fld.Label = "conversation"
            fromCache.Add("conversation", fld)
        End If

        ' Copying with a case-insensitive comparer makes "Conversation" and "conversation" the
        ' same key; if the source holds two keys that differ only by case, this constructor throws
        ' ArgumentException.
        _CustomFields = New Dictionary(Of String, Fundamentals.Model.MetaForms.Field)(fromCache, StringComparer.CurrentCultureIgnoreCase)
    End Sub

    Private _Parent As OutlookItem
    Public Property Parent() As OutlookItem
        Get
            Return _Parent
        End Get
        Set(ByVal value As OutlookItem)
            _Parent = value
        End Set
    End Property

    Private _ChildItems As GartaNiaObjectList(Of OutlookItem)
    Public ReadOnly Property ChildItems() As GartaNiaObjectList(Of OutlookItem)
        Get
            If _ChildItems Is Nothing Then _ChildItems = New GartaNiaObjectList(Of OutlookItem)
            Return _ChildItems
        End Get
    End Property

    ''' <summary>
    ''' The typed loop variable casts each child to T, so a child that is not a T raises
    ''' InvalidCastException instead of being skipped.
    ''' </summary>
    Public Function GetTypedChildItems(Of T As OutlookItem)() As GartaNiaObjectList(Of T)
        GetTypedChildItems = New GartaNiaObjectList(Of T)
        For Each val As T In ChildItems
            GetTypedChildItems.Add(val)
        Next
    End Function

    Private _Data As Object
    Public Property Data() As Object
        Get
            Return _Data
        End Get
        Set(ByVal value As Object)
            _Data = value
        End Set
    End Property

    ''' <summary>
    ''' Cached document type, loaded on first read and reset whenever DocumentTypeId is assigned.
    ''' </summary>
    Protected _DocumentType As Model.DocumentType
    Public ReadOnly Property DocumentType() As Model.DocumentType
        Get
            If _DocumentType Is Nothing Then
                _DocumentType = Fundamentals.Model.DocumentType.LoadById(MyApplication.Provider, DocumentTypeId)
            End If
            Return _DocumentType
        End Get
    End Property

    Private _DocumentTypeId As Integer
    Public Property DocumentTypeId() As Integer
        Get
            Return _DocumentTypeId
        End Get
        Set(ByVal value As Integer)
            _DocumentTypeId = value
            ' Dropping the cached type makes the next DocumentType read load the type for the new
            ' id.
            _DocumentType = Nothing
        End Set
    End Property

    Private _Id As String
    Public ReadOnly Property Id As String
        Get
            Return _Id
        End Get
    End Property

    ''' <summary>
    ''' EditAll sets this on every child whose document it changes, so callers can tell which items
    ''' need saving.
    ''' </summary>
    Private _ObjectIsModified As Boolean
    Public Property ObjectIsModified As Boolean
        Get
            Return _ObjectIsModified
        End Get
        Set(value As Boolean)
            _ObjectIsModified = value
        End Set
    End Property

End Class

Public Class OutlookLocation
    Inherits OutlookItem

    Public Sub New(ByVal parentItem As OutlookItem)
        MyBase.new(parentItem)
    End Sub

    Private _IsSaveMessage As Boolean
    Public Property IsSaveMessage() As Boolean
        Get
            Return _IsSaveMessage
        End Get
        Set(ByVal value As Boolean)
            _IsSaveMessage = value
        End Set
    End Property

    Private _IsSaveAllAttachments As Boolean
    Public Property IsSaveAllAttachments() As Boolean
        Get
            Return _IsSaveAllAttachments
        End Get
        Set(ByVal value As Boolean)
            _IsSaveAllAttachments = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the properties shared by all items under this location; it is created empty on first
    ''' read.
    ''' </summary>
    Private _SharedDocument As Model.Document
    Public ReadOnly Property SharedDocument As Model.Document
        Get
            If _SharedDocument Is Nothing Then
                _SharedDocument = Model.Document.Create(MyApplication.Provider)
            End If
            Return _SharedDocument
        End Get
    End Property

    Private _CreatedDateDocument As Date
    ''' <summary>
    ''' Default indexed property: the getter derives the date from the email's SentOn and Sent
    ''' values, the stored date and the setting, so it may differ from what was assigned; the setter
    ''' ignores both indexes.
    ''' </summary>
    Default Public Property CreatedDate(ByVal Email As ImportOutlookMessages.Mail, setting As SettingEnum) As Date
        Get
            Return Fundamentals.Model.Email.Email.GetOutlookImportDate(Email.SentOn, Email.Sent, _CreatedDateDocument, setting)
        End Get
        Set(ByVal value As Date)
            _CreatedDateDocument = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for a Nothing source; otherwise it returns a new document with the source's
    ''' properties and custom fields, a type id and cloned mail parts and conversations, so that
    ''' edits leave the source's lists untouched.
    ''' </summary>
    Public Function CopyDocumentToEdit(ByVal sourceDocument As Model.Document, Optional ByVal parentNode As NodeBase = Nothing) As Model.Document
        CopyDocumentToEdit = Nothing

        If sourceDocument Is Nothing Then Exit Function

        Dim newDoc = Model.Document.Create(MyApplication.Provider)
        Gartania.AsposeFunctions.DocumentHelper.MergeAllDocumentProperties(sourceDocument, newDoc, CustomFields)

        ' An Integer compared with Nothing tests for 0, so a document without a type takes the
        ' location's DocumentTypeId; the source document is filled in the same way.
        If newDoc.DocumentTypeId = Nothing Then newDoc.DocumentTypeId = DocumentTypeId
        If sourceDocument.DocumentTypeId = Nothing Then sourceDocument.DocumentTypeId = DocumentTypeId


        newDoc.OutlookItemKind = sourceDocument.OutlookItemKind


        newDoc.ArchivingAction = sourceDocument.ArchivingAction
        newDoc.Confidential = sourceDocument.Confidential


        Dim NewDailyMailListParts As New GartaNiaObjectList(Of Fundamentals.Model.MailList.DocumentMailListPart)
        ' Each daily mail part is cloned into a fresh list, so the copy and the source never share
        ' part objects.
        For Each DailyMailListPart In sourceDocument.DailyMailParts
            NewDailyMailListParts.Add(DailyMailListPart.Clone)
        Next
        newDoc.DailyMailParts = NewDailyMailListParts


        If sourceDocument.ConversationItems IsNot Nothing Then
            Dim newConversationItems As New GartaNiaObjectList(Of Fundamentals.Model.ConversationV2.Conversation)
            For Each conversation In sourceDocument.ConversationItems
                newConversationItems.Add(conversation.Clone)
            Next
            newDoc.ConversationItems = newConversationItems
        End If


        ' Both documents are traced, and the copy's entry names the source's debug guid so the two
        ' can be linked.
        ImportOfficeDocument.Debug_TrackInfoAboutDocument(sourceDocument, "CopyDocumentToEdit -  sourceDocument")
        Dim sourceDebugGuid = sourceDocument.DebugGuidAndTimeCreate
        ImportOfficeDocument.Debug_TrackInfoAboutDocument(newDoc, $"CopyDocumentToEdit (from {sourceDebugGuid})")
        Return newDoc
    End Function

    Public Function EditAll(copyOnlyAttachments As Boolean, documentTypeId As Integer, owner As Windows.Forms.Form) As Boolean
        ' The shared document takes the location's type before copying, so the copy starts with
        ' that type.
        SharedDocument.DocumentTypeId = Me.DocumentTypeId
        Dim ResultDoc As Model.Document = CopyDocumentToEdit(SharedDocument, Nothing)
        ' A positive documentTypeId overrides the type on the copy only; 0 or less keeps the
        ' location's type.
        If documentTypeId > 0 Then ResultDoc.DocumentTypeId = documentTypeId
        Dim result As DialogResult

        ' If the user declines, result still holds its default DialogResult.None (0), which is not
        ' OK (1), so the function returns False.
        If MyApplication.MsgBox(Label.GetLabel("@Outlook_ConfirmEditSharedProperties") & vbCrLf & Label.GetLabel("@Outlook_IndividualPropertiesWillBeLost"), MsgBoxStyle.YesNo,
                                             Label.GetLabel("@general_gartania"), owner, "") <> MsgBoxResult.Yes Then Return result = DialogResult.OK

        Dim docType As Fundamentals.Model.DocumentType
        If documentTypeId > 0 Then
            docType = Fundamentals.Model.DocumentType.LoadById(MyApplication.Provider, documentTypeId)
        Else
            docType = DocumentType
        End If

        If docType Is Nothing Then
            MyApplication.MsgBox(Label.GetLabel("@General_UnableLoadDocumentType"), MsgBoxStyle.Exclamation,
                                                 Label.GetLabel("@general_gartania"), Nothing, "")
            Return False
        End If


        ' Only new-design forms can be edited; for an old design, result is set to OK, so the
        ' merge below runs with the unedited copy.
        Dim form As Model.MetaForms.Form = MetaFormCache.MetaForm(MyApplication.Provider, docType.DesignId)
        If form.IsNewDesign Then
            Dim newDoc As Model.Document = SharedDocument
            Dim formDesign As Client.UserInterface.Designer.DocumentFormDesign
            Try
                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                ' These resets are applied to SharedDocument itself, while the form edits
                ' ResultDoc, the copy.
                newDoc.CheckOutToId = 0
                newDoc.Type = Fundamentals.Enums.DocumentType.Standard
                formDesign = New Client.UserInterface.Designer.DocumentFormDesign(ResultDoc, form, True, , True, True) With {
                    .UseSaveLabelForCreateButton = True
                }
            Finally
                ' The Finally block restores the cursor even when building the form throws.
                System.Windows.Forms.Cursor.Current = Cursors.Default
            End Try

            ' A new random key is used on every call, so each opening gets a key of its own.
            Dim Key As String = $"Document_{Guid.NewGuid.ToString}" ' generate random Key
            result = CommonFunctions.OpenGartaniaObjectDocument(Key, formDesign, Label.GetLabel("@Property_SharedPropertiesForDocuments"), Nothing)
            newDoc = Nothing
        Else
            MyApplication.MsgBox(Label.GetLabel("@General_OldDesignNotSupported", {form.Name}) & vbCrLf & Label.GetLabel("@General_ConvertBySystemAdministrator"),
                                                 MsgBoxStyle.Information, "GartaNia", Nothing, "")
            result = DialogResult.OK
        End If

        ' After confirmation, Outlook-specific fields are stripped from the edited copy before it
        ' is merged into SharedDocument, and SharedDocument is then merged into each child.
        If result = DialogResult.OK Then
            Gartania.AsposeFunctions.DocumentHelper.RemoveOutlookFieldsFromCustomData(ResultDoc)
            Gartania.AsposeFunctions.DocumentHelper.MergeAllDocumentProperties(ResultDoc, SharedDocument, CustomFields)

            ' Each child is cast to OutlookDocument, so a child of another type throws here.
            For Each email As OutlookDocument In ChildItems
                If TypeOf email Is OutlookDocumentEmail Then
                    If Not copyOnlyAttachments Then
                        ' The steps run in this order: refill the email, mark it modified, reset
                        ' its document, read custom data and the date taken from the email, set
                        ' HasAttachment, and only then merge the shared properties over it.
                        CType(email, OutlookDocumentEmail).Email.FillEmailProperties(String.Empty)
                        email.ObjectIsModified = True
                        email.Document = Nothing
                        Dim BoolUseConversation As Boolean = True
                        email.GetCustomDataAndDateTaken(CType(email, OutlookDocumentEmail).Email, BoolUseConversation, email.Document.CustomData, email.Document.DateTaken)
                        ' HasAttachment is True only when there are attachments and they are not
                        ' embedded; for example, two embedded attachments give False.
                        email.Document.HasAttachment = (CType(email, OutlookDocumentEmail).Email.AttachmentsCount > 0) AndAlso Not (CType(email, OutlookDocumentEmail).Email.AttachmentsEmbedded)
                        Gartania.AsposeFunctions.DocumentHelper.MergeDocumentProperties(SharedDocument, email.Document, CustomFields, False, False, True)
                    End If
                ElseIf TypeOf email Is OutlookDocumentAttachmentClass Then
                    ' Continue For skips the whole item, including its own children in the loop
                    ' below, when the attachment is a new version of an existing document.
                    If CType(email, OutlookDocumentAttachmentClass).ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then Continue For
                    CType(email, OutlookDocumentAttachmentClass).Attachment.Email.FillEmailProperties(String.Empty)
                    email.ObjectIsModified = True
                    email.Document = Nothing
                End If

                ' Each grandchild gets the shared properties, except attachments that are new
                ' versions of existing documents.
                For Each document As OutlookDocument In email.ChildItems
                    If Not TypeOf document Is OutlookDocumentAttachmentClass OrElse CType(document, OutlookDocumentAttachmentClass).ActionType <> OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
                        Gartania.AsposeFunctions.DocumentHelper.MergeDocumentProperties(SharedDocument, document.Document, CustomFields, False, False, True)
                        document.ObjectIsModified = True
                    End If
                Next
            Next
        End If

        Return result = DialogResult.OK
    End Function

    ''' <summary>
    ''' Only File and FileFolder nodes are checked against the import cache; any other node type
    ''' returns True unchecked.
    ''' </summary>
    Public Function IsLocationExistsInDN(ByVal location As NodeBase) As Boolean
        Select Case location.NodeType
            Case Fundamentals.Enums.NodeType.File
                Dim targFileFolder As Fundamentals.Model.File = ImportWizardCache.GetTargetFileById(location.Id)
                If targFileFolder Is Nothing Then
                    MyApplication.MsgBox(Label.GetLabel("@importemail_destinationfilewasnotfound"), MsgBoxStyle.Critical,
                                                         Label.GetLabel("@general_gartania"), Nothing, "")
                    Return False
                End If
            Case Fundamentals.Enums.NodeType.FileFolder
                Dim targFileFolder As Fundamentals.Model.FileFolder = ImportWizardCache.GetTargetFileFolderById(location.Id)
                If targFileFolder Is Nothing Then
                    ' A missing picture folder gets its own message, told apart by the folder type
                    ' on the node.
                    If CType(location, Fundamentals.Model.Nodes.FileFolder).FolderType = Fundamentals.Model.FileFolder.FolderTypes.Image Then
                        MyApplication.MsgBox(Label.GetLabel("@importemail_destinationpicturefolderwasnotfound"), MsgBoxStyle.Critical,
                                                             Label.GetLabel("@general_gartania"), Nothing, "")
                    Else
                        MyApplication.MsgBox(Label.GetLabel("@importemail_destinationfilefolderwasnotfound"), MsgBoxStyle.Critical,
                                                             Label.GetLabel("@general_gartania"), Nothing, "")
                    End If

                    Return False
                End If
        End Select

        Return True

    End Function

    ''' <summary>
    ''' True if any attachment of any email needs import, or if any email needs a composed PDF; no
    ''' children gives False. For example, with two emails whose attachments all skip import and
    ''' whose second email needs a composed PDF, the result is True.
    ''' </summary>
    Public ReadOnly Property IsCheckedAttachments() As Boolean
        Get
            IsCheckedAttachments = False
            ' Each child is cast to OutlookDocumentEmail and each grandchild to
            ' OutlookDocumentAttachmentClass, so a child of another type throws; OrElse skips
            ' re-reading flags once True, but the loops still visit every item.
            For Each email As OutlookDocumentEmail In ChildItems
                For Each attachment As OutlookDocumentAttachmentClass In email.ChildItems
                    IsCheckedAttachments = IsCheckedAttachments OrElse attachment.IsNeedImport
                Next

                IsCheckedAttachments = IsCheckedAttachments OrElse email.NeedImportComposedPdf
            Next
        End Get
    End Property

End Class
