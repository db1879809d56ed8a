' Before an email is archived, this part of the import form fills in each document's target
' location and defaults, and prepares the form's location tree, labels, access and direction
' settings. The node the user picked in the tree is mapped onto the email document first. That
' mapping then flows to attachment and compose PDF documents according to each item's action. The
' parent location offered in the tree is chosen in order from the email's own tag, then the email
' information file matched by subject, then the selected file setting. Public access is copied
' from the first email's parent file onto every email, attachment and compose PDF output document.
Imports DevComponents.DotNetBar
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Client.Common.ComposePdf
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Functions
Imports GartaNia.Fundamentals.Model.Providers.Offline
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.ImageHelperFunctions
Imports File = GartaNia.Fundamentals.Model.File
Imports GartaNia.Client.Common.ImportOutlookMessages
Imports GartaNia.Functions.SharedInformation
Imports Document = GartaNia.Fundamentals.Model.Document

Partial Public Class ImportEMail
    Inherits SimpleFormBase

#Region "Declaration"

#End Region

#Region "private Methods"

    ''' <summary>
    ''' Works on the email item and its children. Email properties and custom data are read once per
    ''' item, guarded by ObjectIsModified.
    ''' </summary>
    Private Sub UpdateDocumentBeforeArchive(ByRef documentEmail As OutlookDocumentEmail, ByVal selectedNode As NodeBase)

        If Not documentEmail Is Nothing Then
            If Not documentEmail.Document Is Nothing Then
                documentEmail.CurrentImportLocation = selectedNode
                ' Reads the user level of the document tagging setting once. The email and all of
                ' its attachments then use the same flag.
                Dim taggingEnabled As Boolean = (CType(CType(GartaNia.Fundamentals.Model.Settings.AllSettings(Fundamentals.Model.Setting.SettingEnum.EnableDocumentTagging).Value, DropDownValueNew).Value(TypeSetting.UserSetting), Integer) = SettingDropDownItemNew.Yes)
                ' The email document is mapped before its children. Attachments and compose PDF
                ' items with action None build their parent node from this document, so its parent
                ' fields are already set when that happens.
                UpdateDocumentBeforeArchive(documentEmail.Document, documentEmail.Location, selectedNode)
                ' Later calls skip this block once the flag is set. The next archive pass
                ' therefore does not reload the email properties, custom data or date taken over
                ' the values already held.
                If Not documentEmail.ObjectIsModified Then
                    documentEmail.Email.FillEmailProperties(String.Empty)
                    documentEmail.GetCustomDataAndDateTaken(documentEmail.Email, taggingEnabled, documentEmail.Document.CustomData, documentEmail.Document.DateTaken)
                    ' An email whose attachments are all embedded is not flagged as having
                    ' attachments, even when AttachmentsCount is above 0.
                    documentEmail.Document.HasAttachment = documentEmail.Email.AttachmentsCount > 0 AndAlso Not documentEmail.Email.AttachmentsEmbedded
                    documentEmail.ObjectIsModified = True
                End If
                ' When the attachments box is unchecked, child and compose PDF documents keep
                ' whatever parent fields they already had.
                If ImportAttachmentsCheckBox.Checked Then
                    If Not documentEmail.ChildItems Is Nothing AndAlso documentEmail.ChildItems.Count > 0 Then
                        For Each item As OutlookItem In documentEmail.ChildItems
                            Dim attachment As OutlookDocumentAttachmentClass = CType(item, OutlookDocumentAttachmentClass)
                            ' Action None places the attachment under the email document itself.
                            ' SameLocationAsEmail reuses the tree node. OtherLocation uses the
                            ' attachment's own chosen node. NewVersionToDocument targets an
                            ' existing document.
                            If attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.None Then
                                UpdateDocumentBeforeArchive(attachment.Document, documentEmail.Location, GartaNia.Fundamentals.Model.Nodes.Document.Create(documentEmail.Document))
                            ElseIf attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.SameLocationAsEmail Then
                                UpdateDocumentBeforeArchive(attachment.Document, documentEmail.Location, selectedNode)
                            ElseIf attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.OtherLocation Then
                                UpdateDocumentBeforeArchive(attachment.Document, documentEmail.Location, attachment.ParentNode)
                            ElseIf attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument AndAlso Not attachment.ParentDocument Is Nothing Then
                                UpdateDocumentBeforeArchive(attachment.Document, documentEmail.Location, GartaNia.Fundamentals.Model.Nodes.Document.Create(attachment.ParentDocument))
                            End If
                            ' The attachment's properties are read from its own embedded email
                            ' object, each once, mirroring the email guard above.
                            If Not attachment.ObjectIsModified Then
                                attachment.Attachment.Email.FillEmailProperties(String.Empty)
                                attachment.GetCustomDataAndDateTaken(attachment.Attachment.Email, taggingEnabled, attachment.Document.CustomData, attachment.Document.DateTaken)
                                attachment.ObjectIsModified = True
                            End If
                        Next
                    End If
                    If Not documentEmail.ComposePdfObject Is Nothing Then
                        For Each item As ComposePdfOutputItem In documentEmail.ComposePdfObject.OutputItems
                            If item.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.None Then
                                UpdateDocumentBeforeArchive(item.Document, documentEmail.Location, GartaNia.Fundamentals.Model.Nodes.Document.Create(documentEmail.Document))
                            ElseIf item.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.SameLocationAsEmail Then
                                UpdateDocumentBeforeArchive(item.Document, documentEmail.Location, selectedNode)
                            ElseIf item.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.OtherLocation Then
                                UpdateDocumentBeforeArchive(item.Document, documentEmail.Location, item.ParentNode)
                            ElseIf item.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
                                UpdateDocumentBeforeArchive(item.Document, documentEmail.Location, GartaNia.Fundamentals.Model.Nodes.Document.Create(item.ParentDocument))
                            End If
                            ' Unlike attachments, compose PDF items are marked modified on every
                            ' call. Each item also records the tree node the user picked.
                            item.ObjectIsModified = True
                            item.CurrentImportLocation = selectedNode
                        Next
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps the chosen tree node onto the document's parent fields. A SpecialFolder is stored as
    ''' GartaNiaLibrary and a MyGartaNiaLibrary as Folder. With no node, parent type, parent id and
    ''' file id are reset to None, 0 and 0.
    ''' </summary>
    Private Sub UpdateDocumentBeforeArchive(ByRef targetDocument As Document, ByVal location As OutlookLocation, ByVal selectedNode As NodeBase)
        ' A Nothing document is ignored. Otherwise every path sets ParentType and ParentId, while
        ' FileId is left as it was for node types that match no branch.
        If Not targetDocument Is Nothing Then
            If Not selectedNode Is Nothing Then
                Dim parentNodeType As NodeType = selectedNode.NodeType
                If parentNodeType = NodeType.SpecialFolder Then
                    parentNodeType = NodeType.GartaNiaLibrary
                End If
                If parentNodeType = NodeType.MyGartaNiaLibrary Then
                    parentNodeType = NodeType.Folder
                End If
                targetDocument.ParentType = parentNodeType
                targetDocument.ParentId = selectedNode.Id
                ' The daily mail case overrides the type and id assigned just above. The document
                ' goes to the virtual daily mail root with FileId -1, whatever node was picked.
                If selectedNode.IsDailyMailNode Then
                    targetDocument.FileId = -1
                    targetDocument.ParentId = Fundamentals.Enums.VirtualNodeType.DailyMailRoot
                    targetDocument.ParentType = NodeType.DailyMailFolder
                Else
                    ' FileId comes from the node itself for a file node, and from the node's
                    ' FileID for a file folder or document node.
                    If TypeOf selectedNode Is GartaNia.Fundamentals.Model.Nodes.File Then
                        targetDocument.FileId = selectedNode.Id
                    ElseIf TypeOf selectedNode Is GartaNia.Fundamentals.Model.Nodes.FileFolder Then
                        targetDocument.FileId = CType(selectedNode, GartaNia.Fundamentals.Model.Nodes.FileFolder).FileID
                    ElseIf TypeOf selectedNode Is GartaNia.Fundamentals.Model.Nodes.Document Then
                        targetDocument.FileId = CType(selectedNode, GartaNia.Fundamentals.Model.Nodes.Document).FileID
                    End If
                End If
            Else
                targetDocument.ParentType = NodeType.None
                targetDocument.ParentId = 0
                targetDocument.FileId = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the inputs for the location tree and fills it on the UI thread. Any failure is logged
    ''' instead of raised.
    ''' </summary>
    Private Sub FillOutlookAddinTree()
        Try
            Dim fullEmailAddress As String = ""
            ' Sent mails contribute EmailAddress and other mails FullEmailAddress. Every entry is
            ' prefixed with ";", so two mails A and B give ";A;B", with a leading separator.
            For Each m As Mail In Email
                If m.Sent Then
                    fullEmailAddress = fullEmailAddress & ";" & m.EmailAddress
                Else
                    fullEmailAddress = fullEmailAddress & ";" & m.FullEmailAddress
                End If
            Next
            Dim parentId As Integer = 0
            Dim parentType As NodeType = NodeType.None
            ' A tag on the email wins. The email information file is checked only when there is no
            ' tag, and only if that file exists.
            If Not String.IsNullOrEmpty(ParentTagFromEmail) Then
                parentId = ParentIdFromEmailTag
                parentType = ParentTypeFromEmailTag
            ElseIf Functions.File.FileExists(OfflineStorage.EmailInformationPath) Then
                Dim subject As String = String.Empty
                If Not Email Is Nothing AndAlso Email.Count > 0 Then
                    ' Null characters are stripped so the subject can be matched against the
                    ' stored subject in CheckSharedInformation.
                    subject = Email(0).Subject.Replace(vbNullChar, "")
                End If
                CheckSharedInformation(parentId, parentType, subject)
            End If
            ' Still 0 after both checks means no location was found. The selected file from the
            ' shared information file is then used, but only when the setting allows it and the id
            ' is positive.
            If parentId = 0 Then
                If Fundamentals.Model.Setting.Values.GetSettingUseSelectedFileAsLocationForArchiving Then
                    Dim sharedInfo As SharedGartaniaInformation = SharedGartaniaInformation.ReadFromFile(OfflineStorage.GartaniaSharedInformationPath)
                    If sharedInfo.SelectedFileId > 0 Then
                        parentId = sharedInfo.SelectedFileId
                        parentType = NodeType.GartaNiaLibrary
                    End If
                End If
            End If
            ' Media folders can be picked in the tree only when IsAnyMediaAttached reports a media
            ' attachment.
            TreeControl.CanSelectMediaFolder = IsAnyMediaAttached()
            ' When called off the UI thread, the tree is filled through Invoke with the same four
            ' arguments, so the control is only touched on its own thread.
            If TreeControl.InvokeRequired Then
                Dim updateDelegate As New FillOutlookAddInTreeDelegate(AddressOf TreeControl.FillOutlookAddinTree)
                TreeControl.Invoke(updateDelegate, fullEmailAddress, parentId, parentType, DailyMailAllowed)
            Else
                TreeControl.FillOutlookAddinTree(fullEmailAddress, parentId, parentType, DailyMailAllowed)
            End If
            TreeControl.ShowSelectionsTreePanel = False
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString(), True)
            ' Exceptions whose text contains "severe" in any letter case also show the server busy
            ' message. All others are only logged.
            If ex.ToString().ToLower().Contains("severe") Then
                MsgBox(Label.GetLabel("@General_ServerBusy"), MsgBoxStyle.Information, Label.GetLabel("@general_gartania"))
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites parentId and parentType only when the stored record matches. On a read failure
    ''' the caller's values stay as passed.
    ''' </summary>
    Private Sub CheckSharedInformation(ByRef parentId As Integer, ByRef parentType As NodeType, ByVal emailSubject As String)
        Try

            Dim emailInfo As EmailInformation = EmailInformation.ReadFromFile(OfflineStorage.EmailInformationPath)
            ' The match is case-insensitive and by containment. An email subject "Re: Offer 12"
            ' matches a stored subject "offer 12".
            If Not emailInfo Is Nothing AndAlso emailSubject.ToLower.Contains(emailInfo.Subject.ToLower) Then
                parentId = emailInfo.ObjectId
                parentType = emailInfo.ObjectType
            End If
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString(), True)
        End Try
    End Sub

    ''' <summary>
    ''' Loads every visible caption from the label table. AddShortcuts runs last because it edits
    ''' the wizard button texts set here.
    ''' </summary>
    Private Sub LabelRender()
        AttachmentGroupBox.Text = Label.GetLabel("@outlookwizard_attachments")
        OutlookAttachmentColumn.HeaderText = Label.GetLabel("@Outlook_OutlookAttachment")
        DocumentNameColumn.HeaderText = Label.GetLabel("@document_documenttitle")
        Extension.HeaderText = Label.GetLabel("@general_fileextension")
        SaveAttachmentColumn.HeaderText = Label.GetLabel("@general_save")

        ImportAttachmentsCheckBox.Text = Label.GetLabel("@General_ArchiveItemAttachmentsToGartania")
        EmailGroupBox.Text = Label.GetLabel("@addressbook_email")
        DisplayNameColumn.HeaderText = Label.GetLabel("@document_documenttitle")
        DocumentEditAllButton.Text = Label.GetLabel("@General_AllProperties")
        DocumentEditAllButton.Tooltip = Label.GetLabel("@Outlook_EditAllProperties")

        DocumentEditButton.Text = Label.GetLabel("@General_Properties")
        DocumentEditButton.Tooltip = Label.GetLabel("@General_EditItemProperties")

        AttachmentEditAllButton.Text = Label.GetLabel("@General_AllProperties")
        AttachmentEditAllButton.Tooltip = Label.GetLabel("@Outlook_EditAllProperties")

        AttachmentEditButton.Text = Label.GetLabel("@General_Properties")
        AttachmentEditButton.Tooltip = Label.GetLabel("@Outlook_EditAttachmentProperties")

        ComposePdfButton.Text = Label.GetLabel("@Outlook_ComposePDF")
        ComposePdfButton.Tooltip = Label.GetLabel("@Outlook_ComposePDF")

        SaveMessageCheckBox.Text = Label.GetLabel("@General_SaveItem")
        DocumentTypeLabelX.Text = Label.GetLabel("@document_documenttype")

        MainWizard.NextButtonText = Label.GetLabel("@general_next")
        MainWizard.FinishButtonText = Label.GetLabel("@outlookwizard_archiveemail")
        MainWizard.BackButtonText = Label.GetLabel("@general_back")
        MainWizard.CancelButtonText = Label.GetLabel("@general_cancel")
        ErrorLinkLabel.Text = Label.GetLabel("@Outlook_ErrorWhileExtractingEmail")

        Me.Text = Label.GetLabel("@General_ArchiveOutlookItemToGartania")

        AttachDocTypeIdColumn.HeaderText = Label.GetLabel("@Document_DocumentType")

        ' The resize caption takes the current user's resize resolution name as a label argument.
        ResizeImageCheckBox.Text = Label.GetLabel("@General_ResizePictures", {Image.GetResizeImageResolutionName(MyApplication.Provider.CurrentUser)})
        SaveAttachmentActionColumn.HeaderText = Label.GetLabel("@General_Action")
        SaveAttachmentLocationColumn.HeaderText = Label.GetLabel("@General_Location")
        ShowDocumentBarButton.Text = Label.GetLabel("@document_showdocument")
        ShowDocumentBarButton.Tooltip = Label.GetLabel("@document_showdocument")
        DocumentDirectionLabelX.Text = Label.GetLabel("@General_DocumentDirection")
        Dim textSize As Size
        Using g As Graphics = Me.CreateGraphics()
            ' The two extra characters give the save column header some padding beyond its
            ' measured text width.
            textSize = TextRenderer.MeasureText(g, Me.SaveAttachmentColumn.HeaderText & "uu", Font)
        End Using
        ' Widened first: Mono's MinimumWidth does not widen a narrower column, and a later
        ' width below the minimum then throws.
        If SaveAttachmentColumn.Width < textSize.Width Then SaveAttachmentColumn.Width = textSize.Width
        SaveAttachmentColumn.MinimumWidth = textSize.Width

        LockCheckBox.Text = Label.GetLabel("@ImportEmail_LockDocument")

        Page2InfoLabel.Text = Label.GetLabel("@General_DocumentArchivingLocation")
        AddShortcuts()
    End Sub

    ''' <summary>
    ''' Puts "&amp;" before the nth occurrence of letter, ignoring case, to make it the mnemonic.
    ''' Text that already contains "&amp;letter", or lacks the letter, is returned as is. For
    ''' example, "Cancel" with "C" gives "&amp;Cancel". Repeated calls never add a second ampersand.
    ''' </summary>
    Private Function InsertAmp(s As String, letter As String, Optional n As Integer = 1) As String

        If Not s.ToLower.Contains("&" & letter.ToLower) AndAlso s.ToLower.Contains(letter.ToLower) Then
            Return s.Insert(NthIndexOf(s.ToLower, letter.ToLower, n), "&")
        End If
        Return s
    End Function
    ''' <summary>
    ''' Each search starts one past the last hit. For example, "banana" with "a" and n = 2 finds 1
    ''' and then 3, returning 3. If fewer than n hits exist, or n is below 1, the result is -1.
    ''' </summary>
    Public Function NthIndexOf(s As String, t As String, n As Integer) As Integer
        Dim i As Integer = -1
        For k As Integer = 1 To n
            i = s.IndexOf(t, i + 1)
            If i = -1 Then
                Return i
            End If
        Next
        Return i
    End Function

    Private Sub AddShortcuts()
        ' The mnemonic letters depend on the language id and on the wizard page. The next and
        ' finish buttons only get a letter on page 1 or page 2.
        If MyApplication.Provider.CurrentUser.Language = 1 Then
            MainWizard.BackButtonText = InsertAmp(MainWizard.BackButtonText, "T")
            If MainWizard.SelectedPage Is WizardPage1 Then
                MainWizard.NextButtonText = InsertAmp(MainWizard.NextButtonText, "N")
            ElseIf MainWizard.SelectedPage Is WizardPage2 Then
                MainWizard.NextButtonText = InsertAmp(MainWizard.NextButtonText, "S")
                MainWizard.FinishButtonText = InsertAmp(MainWizard.FinishButtonText, "G")
            End If
            MainWizard.CancelButtonText = InsertAmp(MainWizard.CancelButtonText, "F")
        ElseIf MyApplication.Provider.CurrentUser.Language = 2 Then
            MainWizard.BackButtonText = InsertAmp(MainWizard.BackButtonText, "B")
            If MainWizard.SelectedPage Is WizardPage1 Then
                MainWizard.NextButtonText = InsertAmp(MainWizard.NextButtonText, "N")
            ElseIf MainWizard.SelectedPage Is WizardPage2 Then
                ' For language id 2 on page 2, the second "d" of the next text gets the mnemonic,
                ' not the first.
                MainWizard.NextButtonText = InsertAmp(MainWizard.NextButtonText, "D", 2)
                MainWizard.FinishButtonText = InsertAmp(MainWizard.FinishButtonText, "S")
            End If
            MainWizard.CancelButtonText = InsertAmp(MainWizard.CancelButtonText, "C")
        ElseIf MyApplication.Provider.CurrentUser.Language = 4 Then
            MainWizard.BackButtonText = InsertAmp(MainWizard.BackButtonText, "T")
            If MainWizard.SelectedPage Is WizardPage1 Then
                MainWizard.NextButtonText = InsertAmp(MainWizard.NextButtonText, "N")
            ElseIf MainWizard.SelectedPage Is WizardPage2 Then
                MainWizard.NextButtonText = InsertAmp(MainWizard.NextButtonText, "B")
                MainWizard.FinishButtonText = InsertAmp(MainWizard.FinishButtonText, "S")
            End If
            MainWizard.CancelButtonText = InsertAmp(MainWizard.CancelButtonText, "A")
        End If
    End Sub

    ''' <summary>
    ''' Clears the loaded flag and the import wizard cache.
    ''' </summary>
    Private Sub ResetForm()
        IsLoaded = False
        ImportWizardCache.ClearCache()
    End Sub

    ''' <summary>
    ''' The parent file's public access is looked up only for the child at index 0. If that child is
    ''' not an email, nothing is copied to any item.
    ''' </summary>
    Private Sub SetPublicAccess()
        If Not DocList.ChildItems Is Nothing AndAlso DocList.ChildItems.Count > 0 Then
            Dim publicAccessDocument As File
            For publicInfoCounter As Integer = 0 To DocList.ChildItems.Count - 1
                If TypeOf DocList.ChildItems(publicInfoCounter) Is OutlookDocumentEmail Then
                    If publicInfoCounter = 0 Then
                        publicAccessDocument = Document.GetParentFileAndFillDocumentForCreation(MyApplication.Provider, CType(DocList.ChildItems(publicInfoCounter), OutlookDocumentEmail).Document, Nothing, Nothing)
                    End If
                    ' Every email after the first reuses the file found for the first one, so all
                    ' email documents share one public access value.
                    If Not publicAccessDocument Is Nothing Then
                        CType(DocList.ChildItems(publicInfoCounter), OutlookDocumentEmail).Document.PublicAccess = publicAccessDocument.PublicAccess
                    End If
                End If
            Next
            ' Compose PDF items are updated only inside this check. With an empty attachment list,
            ' they keep their own public access.
            If Not publicAccessDocument Is Nothing AndAlso Not AllAttachmentList Is Nothing AndAlso AllAttachmentList.Count > 0 Then
                For Each attachment As OutlookDocumentAttachmentClass In AllAttachmentList
                    attachment.Document.PublicAccess = publicAccessDocument.PublicAccess
                Next
                If Not GlobalComposePdfObject Is Nothing Then
                    For Each item As ComposePdfOutputItem In GlobalComposePdfObject.OutputItems
                        item.Document.PublicAccess = publicAccessDocument.PublicAccess
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the public access of the first child's document, which must be an
    ''' OutlookDocumentEmail, to every attachment. Compose PDF items are copied too, but only when
    ''' there are attachments.
    ''' </summary>
    Private Sub UpdatePublicAccessForAttachments()
        If Not AllAttachmentList Is Nothing AndAlso AllAttachmentList.Count > 0 Then
            For Each attachment As OutlookDocumentAttachmentClass In AllAttachmentList
                attachment.Document.PublicAccess = CType(DocList.ChildItems(0), OutlookDocumentEmail).Document.PublicAccess
            Next
            If Not GlobalComposePdfObject Is Nothing Then
                For Each item As ComposePdfOutputItem In GlobalComposePdfObject.OutputItems
                    item.Document.PublicAccess = CType(DocList.ChildItems(0), OutlookDocumentEmail).Document.PublicAccess
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' When document directions are disabled at user level, the first entry is selected and the
    ''' addresses are not examined.
    ''' </summary>
    Private Sub SetDocumentDirection()
        Dim documentDirection As DropDownValueNew = CType(GartaNia.Fundamentals.Model.Settings.AllSettings(Fundamentals.Model.Setting.SettingEnum.EnableDocumentDirections).Value, DropDownValueNew)
        If CType(documentDirection.Value(TypeSetting.UserSetting), Integer) = SettingDropDownItemNew.No Then
            DocumentDirectionComboBoxEx.SelectedIndex = 0
            Return
        End If
        Dim emailAddresses As String = GartaNia.Fundamentals.Model.Settings.AllSettings(Fundamentals.Model.Setting.SettingEnum.AllEmailAddressesOfCurrentUser).Value.ValueString(TypeSetting.UserSetting, False)
        Dim toAddress As Boolean = False
        Dim fromAddress As Boolean = False
        ' Spaces, commas and semicolons all act as separators. Separators next to each other yield
        ' empty entries, which the checks below skip.
        Dim addresses As String() = emailAddresses.Replace(" ", ",").Replace(";", ",").Split(","c)
        For Each currentAddress As String In addresses
            ' Only the first email is examined. The match is a substring test against its To and
            ' From texts.
            If Not String.IsNullOrEmpty(currentAddress) AndAlso Email(0).To.Contains(currentAddress) Then
                toAddress = True
            End If
            If Not String.IsNullOrEmpty(currentAddress) AndAlso Email(0).From.Contains(currentAddress) Then
                fromAddress = True
            End If
        Next
        ' Address found in both To and From selects index 3. From only selects index 2 and marks
        ' the item as outgoing. Neither match selects 2 for items already outgoing, else 1.
        If toAddress And fromAddress Then
            DocumentDirectionComboBoxEx.SelectedIndex = 3
        ElseIf fromAddress Then
            DocumentDirectionComboBoxEx.SelectedIndex = 2
            Email(0).SetItemKind(OutlookItemKind.Out)
        Else
            If Email(0).ItemKind = OutlookItemKind.Out Then
                DocumentDirectionComboBoxEx.SelectedIndex = 2
            Else
                DocumentDirectionComboBoxEx.SelectedIndex = 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each suggestion sets all three of visibility, checked state and enabled state. A value not
    ''' listed leaves the box unchanged.
    ''' </summary>
    Private Sub DefineLockCheckBoxState(ByVal lockSuggestion As DocumentDirectionLockSuggestion)
        With LockCheckBox
            Select Case lockSuggestion
                Case DocumentDirectionLockSuggestion.NoLock
                    .Visible = False
                    .Checked = False
                    .Enabled = False
                Case DocumentDirectionLockSuggestion.NotRecommendedLock
                    .Visible = True
                    .Checked = False
                    .Enabled = True
                Case DocumentDirectionLockSuggestion.RecommendedLock
                    .Visible = True
                    .Checked = True
                    .Enabled = True
                ' A forced lock is shown checked but disabled, so the user cannot clear it.
                Case DocumentDirectionLockSuggestion.ForcedLock
                    .Visible = True
                    .Checked = True
                    .Enabled = False
            End Select
        End With
    End Sub

#End Region

End Class
