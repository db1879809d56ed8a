' Runs the e-mail import wizard form, handling its events, using the shared state DocList (emails
' and the shared document), AllAttachmentList and the compose-PDF objects. Startup builds this
' state from the Email collection. The direction combo then writes its value into every item. The
' edit buttons merge shared properties back into the items and revalidate mandatory fields. The
' remaining handlers cover cancel, Escape, error details and the hosted document dialogs. Most
' handlers check for Nothing before touching DocList or the attachment list, so events raised
' before startup finishes only touch the controls.
Imports GartaNia.Client.Label
Imports GartaNia.Fundamentals.Model
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.Common.ImportOutlookMessages
Imports GartaNia.Fundamentals.Model.HierachyItems.Taxonomy
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports Gartania.AsposeFunctions
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Designer
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Client.ClientServices
Imports GartaNia.Fundamentals.Model.FormState
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Client.ComposePdf
Imports System.Runtime.InteropServices.Marshal
Imports System.ComponentModel
Imports DocumentDirectionEnum = GartaNia.Fundamentals.Enums.DocumentDirection
Imports WebServiceProvider = GartaNia.Fundamentals.Model.Providers.WebService.Provider
Imports ModelProvider = GartaNia.Fundamentals.Model.Provider

Partial Public Class ImportEMail
    Inherits GartaNia.Client.UserInterface.BaseClasses.SimpleFormBase

#Region "Displayed_In_Page2Area1"

    ''' <summary>
    ''' Handles both the direction combo and the lock checkbox. Only a combo change reads the
    ''' selected item and recomputes the lock checkbox. When the checkbox raised the event,
    ''' DocReceipt stays Nothing, so every item's Locked simply follows the checkbox. When the combo
    ''' raised it with a NoLock suggestion, items stay unlocked even if the box is checked.
    ''' </summary>
    Private Sub OnDocumentDirectionChanged(sender As Object, e As EventArgs) Handles LockCheckBox.CheckedChanged, DocumentDirectionComboBoxEx.SelectedValueChanged
        If DocumentDirectionComboBoxEx.SelectedItem IsNot Nothing Then
            Dim DocReceipt As Fundamentals.Model.DocumentDirection
            If sender Is DocumentDirectionComboBoxEx Then
                DocReceipt = CType(DocumentDirectionComboBoxEx.SelectedItem, Fundamentals.Model.DocumentDirection)

                ' A None direction hides and unchecks the lock box, so the propagation below
                ' writes Locked = False everywhere.
                If DocReceipt.DocumentDirection = DocumentDirectionEnum.None Then
                    With LockCheckBox
                        .Visible = False
                        .Checked = False
                    End With
                Else
                    DefineLockCheckBoxState(DocReceipt.LockSuggestion)
                End If
            End If

            If DocList IsNot Nothing Then
                Dim emailItem As OutlookDocumentEmail
                ' The selected index is cast straight to the enum, so the combo's item order must
                ' match the enum's numeric values, e.g. index 2 becomes the member whose value is
                ' 2.
                DocList.SharedDocument.DocumentDirection = CType(DocumentDirectionComboBoxEx.SelectedIndex, DocumentDirectionEnum)
                If DocList.ChildItems IsNot Nothing AndAlso DocList.ChildItems.Count > 0 Then
                    For i As Integer = 0 To DocList.ChildItems.Count - 1
                        ' Children that are not OutlookDocumentEmail are skipped here.
                        If TypeOf (DocList.ChildItems(i)) Is OutlookDocumentEmail Then
                            emailItem = DocList.ChildItems(i)
                            emailItem.Document.DocumentDirection = CType(DocumentDirectionComboBoxEx.SelectedIndex, DocumentDirectionEnum)
                            ' Locked is cleared first, so that under a NoLock suggestion the
                            ' guarded assignment below is skipped and the item ends up unlocked.
                            emailItem.Document.Locked = False
                            If DocReceipt Is Nothing OrElse (DocReceipt IsNot Nothing AndAlso DocReceipt.LockSuggestion <> DocumentDirectionLockSuggestion.NoLock) Then
                                emailItem.Document.Locked = LockCheckBox.Checked
                            End If
                        End If
                    Next
                End If
            End If

            ' The compose-PDF outputs are updated only inside this block, so they receive the new
            ' direction only when at least one attachment exists.
            If AllAttachmentList IsNot Nothing AndAlso AllAttachmentList.Count > 0 Then
                For Each attachment As OutlookDocumentAttachmentClass In AllAttachmentList
                    attachment.Document.DocumentDirection = CType(DocumentDirectionComboBoxEx.SelectedIndex, DocumentDirectionEnum)
                    attachment.Document.Locked = False
                    If DocReceipt Is Nothing OrElse (DocReceipt IsNot Nothing AndAlso DocReceipt.LockSuggestion <> DocumentDirectionLockSuggestion.NoLock) Then
                        attachment.Document.Locked = LockCheckBox.Checked
                    End If
                Next
                If GlobalComposePdfObject IsNot Nothing Then
                    For Each composeItem As ComposePdf.ComposePdfOutputItem In GlobalComposePdfObject.OutputItems
                        composeItem.Document.DocumentDirection = CType(DocumentDirectionComboBoxEx.SelectedIndex, DocumentDirectionEnum)
                        composeItem.Document.Locked = False
                        If DocReceipt Is Nothing OrElse (DocReceipt IsNot Nothing AndAlso DocReceipt.LockSuggestion <> DocumentDirectionLockSuggestion.NoLock) Then
                            composeItem.Document.Locked = LockCheckBox.Checked
                        End If
                    Next
                End If
            End If

            ' Validation, attachment refresh and button state run only for combo changes; a
            ' checkbox toggle changes item state alone.
            If sender Is DocumentDirectionComboBoxEx Then
                CheckIfMandatoryFieldOk()
                RefreshAttachments(True)
                UpdateButtons()
            End If
        End If
    End Sub

    Private Sub DocumentEditButton_Click(sender As Object, e As EventArgs) Handles DocumentEditButton.Click
        ' Takes the item currently selected in the binding source; nothing is refreshed unless
        ' Edit reports that the user confirmed the edit.
        Dim doc As OutlookDocument = DocumentBindingSource.Current

        If doc.Edit() Then
            FillDocument()
            CheckIfMandatoryFieldOk()
            ' Brings the combos back in line with the edited document's direction and type, using
            ' the same index-equals-enum-value mapping as the direction handler.
            DocumentDirectionComboBoxEx.SelectedIndex = CType(doc.Document.DocumentDirection, Integer)
            DocumentTypeComboBox.SelectedValue = doc.Document.DocumentTypeId
            UpdatePublicAccessForAttachments()
        End If
    End Sub

    ''' <summary>
    ''' Parses the node's decoded text as an XML fragment. Text that is not well-formed once
    ''' wrapped in a root element is treated as plain content. A node holding a simplegrid counts as empty
    ''' when no row has a non-empty cell. Any other node counts as empty when its content is empty
    ''' or parses to integer zero, so "0" and "00" are empty and "5" is not.
    ''' </summary>
    Private Shared Function IsNodeEmpty(node As XmlElement) As Boolean
        Dim innerValue = 0
        Dim simpleGridDoc As New XmlDocument()
        Dim isSimpleGrid As Boolean = False
        Try
            ' Wrapping in a root element lets several sibling elements or bare text parse as one
            ' document; InnerText is used, so escaped markup stored as text is parsed as real XML
            ' here.
            simpleGridDoc.LoadXml("<root>" & node.InnerText & "</root>")
            isSimpleGrid = simpleGridDoc.SelectSingleNode("/root/simplegrid") IsNot Nothing
        Catch ex As XmlException
        End Try
        If isSimpleGrid Then
            ' Any cell with a non-empty text node makes the grid non-empty; a cell holding only a
            ' space counts as filled.
            Return simpleGridDoc.SelectSingleNode("/root/simplegrid/row/cell[text()!='']") Is Nothing
        Else
            ' TryParse with default styles accepts surrounding whitespace, so " 0 " is empty and "
            ' 5 " is not; text such as "abc" fails the parse and counts as non-empty.
            Return String.IsNullOrEmpty(node.InnerXml) OrElse (Int32.TryParse(node.InnerXml, innerValue) AndAlso innerValue = 0)
        End If
    End Function

    Public Shared Sub MergeCustomData(sourceObject As ICustomData, destinationObject As ICustomData, isSourceOverrides As Boolean)
        ' Merges the top-level child elements under the source root into the destination root,
        ' matching element names case-insensitively. An empty source string leaves the destination
        ' untouched. An empty destination receives the source string verbatim. Malformed XML in
        ' either string makes the InnerXml assignment throw out of this method.
        Dim sourceCustomData As String = sourceObject.CustomData
        Dim destinationCustomData As String = destinationObject.CustomData

        Dim sourceXmlCustomData As New XmlDocument()

        If (Not String.IsNullOrEmpty(sourceCustomData)) Then
            sourceXmlCustomData.InnerXml = sourceCustomData

            Dim destinationXmlCustomData As New XmlDocument()

            If (Not String.IsNullOrEmpty(destinationCustomData)) Then
                destinationXmlCustomData.InnerXml = destinationCustomData
            Else
                destinationObject.CustomData = sourceCustomData
                Return
            End If

            ' Only the first child of each document is treated as the root. Example with
            ' isSourceOverrides True: source <d><A>1</A><B>0</B></d> into <d><a>x</a><c>y</c></d>
            ' gives <d><c>y</c><A>1</A></d>, since a is replaced, B is skipped as empty and c is
            ' kept.
            If (sourceXmlCustomData.HasChildNodes) Then
                Dim sourceNodes As XmlElement = CType(sourceXmlCustomData.ChildNodes(0), XmlElement)

                If (destinationXmlCustomData.HasChildNodes) Then
                    Dim destinationNodes As XmlElement = CType(destinationXmlCustomData.ChildNodes(0), XmlElement)

                    For Each sourceNode As XmlElement In sourceNodes
                        Dim alreadyExists As Boolean = False
                        Dim nodeTemp As XmlElement
                        For Each destinationNode As XmlElement In destinationNodes
                            ' Names are compared lower-cased and only the first matching
                            ' destination element is taken.
                            If (destinationNode.Name.ToLower() = sourceNode.Name.ToLower()) Then
                                alreadyExists = True
                                nodeTemp = destinationNode
                                Exit For
                            End If
                        Next

                        ' Empty source values are never copied, so they cannot clear a destination
                        ' value, even when the source overrides.
                        If (Not IsNodeEmpty(sourceNode)) Then
                            If (alreadyExists) Then
                                If (isSourceOverrides) Then
                                    ' Removing and re-appending moves the replaced element to the
                                    ' end of the root instead of keeping its position.
                                    destinationNodes.RemoveChild(nodeTemp)
                                    Dim node As XmlNode = destinationXmlCustomData.ImportNode(sourceNode, True)
                                    destinationNodes.AppendChild(node)
                                End If
                            Else
                                Dim node As XmlNode = destinationXmlCustomData.ImportNode(sourceNode, True)
                                destinationNodes.AppendChild(node)
                            End If
                        End If
                    Next

                End If

            End If
            ' The destination is reserialized and written back even when no element changed.
            destinationObject.CustomData = destinationXmlCustomData.InnerXml
        End If
    End Sub

    Private Sub CopyDocumentProperties(sourceDocument As Fundamentals.Model.Document, destDocument As Fundamentals.Model.Document, Optional copyOutlookFields As Boolean = False, Optional overwriteEmptyFields As Boolean = True)
        ' With overwriteEmptyFields True, each field below is copied unconditionally. With False,
        ' a field is copied only when the source holds a value: non-empty journal items, a
        ' non-empty description, or a Status or Responsible above zero. For example, a source
        ' Status of 0 leaves a destination Status of 3 as it is. FirstInstance and Created are
        ' always copied, and custom data is always merged with the source taking precedence.
        With destDocument
            MergeCustomData(sourceDocument, destDocument, True)

            ' This condition reduces to "overwriteEmptyFields, or the source has journal items";
            ' the same shape repeats for the fields below.
            If (Not overwriteEmptyFields AndAlso (sourceDocument.JournalItems IsNot Nothing AndAlso sourceDocument.JournalItems.Count > 0)) OrElse (overwriteEmptyFields) Then
                .JournalItems(True) = sourceDocument.JournalItems
            End If
            .FirstInstance = sourceDocument.FirstInstance
            If (Not overwriteEmptyFields AndAlso (sourceDocument.Description() IsNot Nothing AndAlso sourceDocument.Description() <> String.Empty)) OrElse (overwriteEmptyFields) Then
                .Description = sourceDocument.Description
            End If
            If (Not overwriteEmptyFields AndAlso (sourceDocument.Status > 0)) OrElse (overwriteEmptyFields) Then
                .Status = sourceDocument.Status
            End If
            If (Not overwriteEmptyFields AndAlso sourceDocument.Responsible > 0) OrElse overwriteEmptyFields Then
                .Responsible = sourceDocument.Responsible
            End If
        End With

        Dim partCopy As GartaNiaObjectList(Of Fundamentals.Model.Part.Part) = sourceDocument.Parts
        Dim responsiblePartNew As GartaNiaObjectList(Of Fundamentals.Model.Part.Part)

        If (partCopy IsNot Nothing AndAlso partCopy.Count > 0) Then
            responsiblePartNew = New GartaNiaObjectList(Of Fundamentals.Model.Part.Part)
            For Each sourcePart As Fundamentals.Model.Part.Part In partCopy
                ' Each part is cloned and its RecordId and PartId are zeroed, so the destination's
                ' parts carry none of the source part ids.
                Dim partNew As Fundamentals.Model.Part.Part = sourcePart.Clone

                partNew.RecordId = 0
                partNew.PartId = 0
                ' A part named Responsible (compared lower-cased) sets the destination's
                ' Responsible from its PartRecordId even when not overwriting, replacing the value
                ' assigned in the With block above.
                If (partNew.FieldName.ToLower() = "Responsible".ToLower()) Then
                    destDocument.Responsible = partNew.PartRecordId
                End If
                ' When not overwriting, parts whose PartRecordId is 0 are dropped from the new
                ' list.
                If (Not overwriteEmptyFields AndAlso (partNew IsNot Nothing AndAlso partNew.PartRecordId > 0)) OrElse overwriteEmptyFields Then
                    responsiblePartNew.Add(partNew)
                End If
            Next
        End If
        ' When not overwriting, the destination keeps its existing parts unless at least one
        ' source part survived the filter above.
        If (Not overwriteEmptyFields AndAlso (responsiblePartNew IsNot Nothing AndAlso responsiblePartNew.Count > 0)) OrElse (overwriteEmptyFields) Then
            destDocument.Parts = responsiblePartNew
        End If

        destDocument.Created = sourceDocument.Created
        ' The mail list is replaced only when the source has one; otherwise the destination keeps
        ' its own.
        If sourceDocument.DocumentMailList IsNot Nothing Then
            destDocument.DocumentMailList = sourceDocument.DocumentMailList.Clone
        End If
    End Sub

    Private Sub DocumentEditAllButton_Click(sender As Object, e As EventArgs) Handles DocumentEditAllButton.Click
        ' After the user confirms the shared edit dialog, the shared document's properties are
        ' merged into each compose-PDF output, both the global one and each email's own. Outputs
        ' that add a new version to an existing document are skipped. Mandatory fields are
        ' rechecked whether or not the dialog was confirmed.
        If DocList.EditAll(False, 0, Me) Then

            For Each comboseObject As ComposePdf.ComposePdfOutputItem In GlobalComposePdfObject.OutputItems
                If comboseObject.ActionType <> OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
                    DocumentHelper.MergeDocumentProperties(DocList.SharedDocument, comboseObject.Document, DocList.CustomFields, False, False, True)
                End If
            Next

            If Not DocList.ChildItems Is Nothing AndAlso DocList.ChildItems.Count > 0 Then
                Dim currentOutlookDocumentEmail As OutlookDocumentEmail
                For i As Integer = 0 To DocList.ChildItems.Count - 1
                    ' Unlike the direction handler, this cast assumes every child item is an
                    ' OutlookDocumentEmail.
                    currentOutlookDocumentEmail = CType(DocList.ChildItems(i), OutlookDocumentEmail)
                    If currentOutlookDocumentEmail.ComposePdfObject IsNot Nothing Then
                        For Each comboseObject As ComposePdf.ComposePdfOutputItem In currentOutlookDocumentEmail.ComposePdfObject.OutputItems
                            If comboseObject.ActionType <> OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
                                DocumentHelper.MergeDocumentProperties(DocList.SharedDocument, comboseObject.Document, DocList.CustomFields, False, False, True)
                            End If
                        Next

                    End If
                Next
            End If
        End If
        CheckIfMandatoryFieldOk()
    End Sub

    Private Sub CheckIfMandatoryFieldOk(Optional needUpdateButtons As Boolean = True)
        ' Does nothing, leaving both flags as they were, while validation is disallowed or before
        ' DocList exists.
        If ValidationAllowed AndAlso DocList IsNot Nothing Then
            IsEmptyMandatoryFields = False
            IsEmptyMandatoryFields_MainDocument = False
            ' The main-document flag is reset and then OR-ed across emails, so a single email with
            ' missing mandatory fields sets it True; emails are checked only when message saving
            ' is enabled both on the checkbox and on DocList.
            If SaveMessageCheckBox.Checked Then
                For Each OutlookMailItem As OutlookDocumentEmail In DocList.ChildItems
                    If DocList.IsSaveMessage Then
                        ' Access to distributed messages is evaluated per email from its own mail
                        ' list and passed into the mandatory-field lookup.
                        Dim _canAccessDistributedMessages = CommonFunctions.MailListDistributePermission(OutlookMailItem.Document.MailListId)

                        If MandatoryFieldsHelper.CheckIfThereAreMandatoryFieldsAndFillLists(DocList.DocumentTypeId, False, False, _canAccessDistributedMessages) Then
                            IsEmptyMandatoryFields_MainDocument = (IsEmptyMandatoryFields_MainDocument OrElse (Not CheckMandatoryFields(OutlookMailItem.Document)))
                        End If
                    End If
                Next
            End If
            ' The attachment flag is not recomputed here; its current value is combined with the
            ' main-document result.
            IsEmptyMandatoryFields = (IsEmptyMandatoryFields_MainDocument OrElse IsEmptyMandatoryFields_Attachments)
            ' Callers can pass False to update the flags without refreshing the buttons.
            If needUpdateButtons Then
                UpdateButtons()
            End If
        End If
    End Sub

    Private Sub CancelStepSelected()
        ' The form is closed before its compose-PDF objects are released and the read-only add-in
        ' data is cleared.
        Me.Close()
        ReleaseComposePdfObject()
        ClearAppDataAddInReadOnly()
    End Sub

#End Region

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles WizardPage1.CancelButtonClick, WizardPage2.CancelButtonClick
        ' Cancel on either wizard page goes through the same teardown.
        CancelStepSelected()
    End Sub

    Private Sub ProcessMailMessage(mailItem As Microsoft.Office.Interop.Outlook.MailItem)
        Dim fDefFldr As Microsoft.Office.Interop.Outlook.MAPIFolder
        ' Moves the Outlook item into the Deleted Items folder of the session it belongs to.
        fDefFldr = mailItem.Application.Session.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderDeletedItems)
        mailItem.Move(fDefFldr)
    End Sub

    Private Sub ErrorLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ErrorLinkLabel.LinkClicked
        Dim msErrorDetails As String = String.Empty
        Dim msErrorLdapException As String = String.Empty

        ' The directory-query label is prefixed whenever LdapException is set. The full exception
        ' text takes precedence over ErrorMessage. When neither is present, the box shows only the
        ' prefix or nothing.
        If LdapException Then
            msErrorLdapException = GetLabel("@OutlookWizard_ADQueryError") & vbNewLine
        End If

        If [Error] IsNot Nothing Then
            msErrorDetails = msErrorLdapException & [Error].ToString
        ElseIf Not String.IsNullOrEmpty(ErrorMessage) Then
            msErrorDetails = msErrorLdapException & ErrorMessage.ToString
        End If
        MsgBox(msErrorDetails, MsgBoxStyle.Critical, GetLabel("@general_gartania"))
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        Dim args As New System.Windows.Forms.KeyEventArgs(keyData)

        ' Escape closes the form, but the key is still passed on to the base class rather than
        ' reported as handled.
        If (args.KeyCode = Keys.Escape) Then
            Me.Close()
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function

    Private Sub ImportEMail_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Every resize closes the feature ad.
        MyApplication.CloseFeatureAd()
    End Sub

    Private Sub AssignPermissions()
        Try
            Dim oCurrentUser As Fundamentals.Model.Users.User = DirectCast(MyApplication.Provider, ModelProvider).CurrentUser
            ' Acts only when the user's home directory is missing. It then creates the directory
            ' and the read-only path and grants the user, as "domain\account", full control
            ' inherited by subfolders and files. An existing directory is left as is, so its
            ' permissions are not re-applied. Any exception is swallowed so that startup
            ' continues.
            If Not System.IO.Directory.Exists(oCurrentUser.RealHomeDirectory) Then
                System.IO.Directory.CreateDirectory(oCurrentUser.RealHomeDirectory)
                System.IO.Directory.CreateDirectory(Global.GartaNia.Fundamentals.Functions.IO.Path.GartaNiaReadOnly(oCurrentUser))
                Dim objFsar As New Security.AccessControl.FileSystemAccessRule(DirectCast(MyApplication.Provider, ModelProvider).CurrentUser.Domain & "\" & DirectCast(MyApplication.Provider, ModelProvider).CurrentUser.Account,
                                                                           Security.AccessControl.FileSystemRights.FullControl,
                                                                           Security.AccessControl.InheritanceFlags.ContainerInherit Or Security.AccessControl.InheritanceFlags.ObjectInherit,
                                                                           Security.AccessControl.PropagationFlags.None,
                                                                           Security.AccessControl.AccessControlType.Allow)

                Dim dInfo As New System.IO.DirectoryInfo(oCurrentUser.RealHomeDirectory)
                Dim dSecurity As Security.AccessControl.DirectorySecurity = dInfo.GetAccessControl()
                dSecurity.AddAccessRule(objFsar)
                dInfo.SetAccessControl(dSecurity)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ImportEMail_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Runs startup in order: permissions, default providers (set only when none is assigned),
        ' height clamp, progress display, attachment loading and form reset. It then builds
        ' DocList and the attachment objects and starts tree loading.
        AssignPermissions()

        Track("ImportEMail_Shown ENTER")
        If WebServiceProvider.DebugMessageProvider Is Nothing Then
            WebServiceProvider.DebugMessageProvider = New MsmqDebugMessageProvider()
        End If

        If FormState.ScreenBoundsProvider Is Nothing Then
            FormState.ScreenBoundsProvider = New WinFormsScreenBoundsProvider()
        End If

        Dim currentScreen As FormState.ScreenBounds = FormState.GetCurrentScreenBounds()
        ' Keeps the form 50 pixels shorter than the current screen, e.g. a 1100-pixel form on a
        ' 1080-pixel screen becomes 1030 pixels tall.
        If Me.Height > currentScreen.Height - 50 Then
            Me.Height = currentScreen.Height - 50
        End If

        RunningProcess.StartProgress(GetLabel("@General_WizardIsLoading"))

        ' Each mail's attachment collection is loaded before the form is reset and before the
        ' attachment objects below are built from it.
        For Each currentMail As ImportOutlookMessages.Mail In Email
            currentMail.LoadAttachmentsCollection()
        Next

        Track("ResetForm")
        ResetForm()
        Track("OutlookDocument.ClearSharedCachedData()")
        OutlookDocument.ClearSharedCachedData()

        Try
            If TypeOf MyApplication.Provider Is WebServiceProvider Then
                WebServiceProvider.DebugMode = True
            End If

            LabelRender()

            Track("LabelRender")
            SetMinSizeForAttachmentColumns()
            Track("SetMinSizeForAttachmentColumns")
            SetAllAttachmentsIsNeedTrue()
            Track("SetAllAttachmentsIsNeedTrue")

            ' DocList is recreated on each Shown, and AllAttachmentList is cleared before
            ' refilling, so attachments are not duplicated.
            DocList = New OutlookLocation(Nothing)
            Track("DocList = New OutlookLocation(Nothing)")

            AllAttachmentList.Clear()

            For Each currentMail As ImportOutlookMessages.Mail In _Email
                Dim outlook As New OutlookDocumentEmail(DocList, currentMail)
                ' Only the Unchecked setting turns off attachment import for an email; any other
                ' value keeps the object's default.
                Select Case ForceEMailAttachmentsToBeArchivedSeparately
                    Case SettingDropDownItemNew.Unchecked
                        outlook.IsNeedImportAttachments = False
                End Select

                For Each attachmentMail As MailAttachment In currentMail.Attachments
                    ' Each attachment object is created with its parent email object and also
                    ' gathered into the flat AllAttachmentList used by the direction handler.
                    Dim attachment As New OutlookDocumentAttachmentClass(outlook, attachmentMail)
                    AllAttachmentList.Add(attachment)
                Next
            Next
            Track("Attachments list")

            Dim mailAll As New OutlookDocumentEmail(Nothing, Nothing)
            mailAll.IsNeedImportAttachments = True
            mailAll.Title = ""
            mailAll.ChildItems.Clear()
            For Each attachment As OutlookDocumentAttachmentClass In AllAttachmentList
                mailAll.ChildItems.Add(attachment)
            Next
            Track("Filled Attachment list")

            ' With a node from the email tag, that node is selected directly. Otherwise the tree
            ' loads in the background, and TreeIsLoaded is set right after the worker starts,
            ' before it completes.
            If ParentNodeFromEmailTag IsNot Nothing Then
                CheckedNodes.Add(ParentNodeFromEmailTag)
                UpdateAfterTreeNodeSelectionChanged()

                Track("Parent node from email tag is loaded")
            Else
                LoadTreeBackGroundWorker.RunWorkerAsync(RunningProcess)
                TreeIsLoaded = True

                Track("Tree is loaded")
            End If
        Finally
            ' IsLoaded is set in Finally, so it becomes True even when the block above throws.
            IsLoaded = True
        End Try

        Attachments_SetDefaultDocumentType()
        Track("Attachments_SetDefaultDocumentType")

        If Not String.IsNullOrEmpty(ErrorMessage) Then
            ErrorLinkLabel.Visible = True
            ErrorLinkLabel.Text = GetLabel("@OutlookWizard_ErrorRetrieving")
        End If

        UpdateButtons()

        BringToFront()

        If DocumentTypes.Count = 0 Then
            ' When no document types are available, progress is stopped unless the tree worker is
            ' still busy, then the user is warned.
            If Not LoadTreeBackGroundWorker.IsBusy Then RunningProcess.EndIfProgressRunning()
            MsgBox(GetLabel("@General_NoDocumentTypesAvailable"), MsgBoxStyle.Exclamation, GetLabel("@general_gartania"))
        End If

        ' A preselected node with the first page's Next button in Auto state skips straight to the
        ' second page.
        If ParentNodeFromEmailTag IsNot Nothing AndAlso WizardPage1.NextButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.Auto Then
            MainWizard.SelectedPage = WizardPage2
            RunningProcess.EndIfProgressRunning()
            Page2InfoPanel.Visible = True
        End If

        Track("ImportEMail_Shown EXIT")
    End Sub

#Region "DialogsPage4"

    Friend Overloads Function OpenGartaniaObjectDocument(ByRef controlName As String, ByVal innerControl As GartaNiaObjectDocumentBase, ByRef controlLabel As String, Optional ByVal form As Form = Nothing) As System.Windows.Forms.DialogResult
        Try
            ' Hosts innerControl in a modal DocumentBaseHost owned by form, or by this form when
            ' none is given. Exceptions are logged through the Outlook log.
            Using frm As New DocumentBaseHost()

            If form Is Nothing Then form = Me
            If (innerControl IsNot Nothing) AndAlso TypeOf (innerControl) Is FileFormDesign Then
                ' In document-form mode, the host shows an icon and a taskbar entry, and this form
                ' is shown again and brought to the foreground before the dialog opens.
                If CType(innerControl, FileFormDesign).TypeOpenForm = NewModelFormDesignBase.OpenFormMode.DocumentForm Then
                    frm.ShowIcon = True
                    frm.ShowInTaskbar = True
                    ' Minimized and normal states both restore normally; only a maximized form
                    ' stays maximized.
                    Select Case MyBase.WindowState
                        Case System.Windows.Forms.FormWindowState.Maximized
                            SimpleFormBase.ShowWindow(Me.Handle.ToInt32(), 3) 'SW_SHOWMAXIMIZED = &H3
                        Case System.Windows.Forms.FormWindowState.Minimized
                            SimpleFormBase.ShowWindow(Me.Handle.ToInt32(), 1) 'SW_SHOWNORMAL = &H1
                        Case System.Windows.Forms.FormWindowState.Normal
                            SimpleFormBase.ShowWindow(Me.Handle.ToInt32(), 1) 'SW_SHOWNORMAL = &H1
                    End Select

                    SimpleFormBase.SetForegroundWindow(Me.Handle.ToInt32())
                End If
            End If

            frm.GUID = controlName
            ' The title is the caller's label followed by the application name, and controlName
            ' becomes the host's GUID.
            frm.Text = controlLabel & ApplicationNames.GetFormTitleApplicationName()
            frm.InnerControl = innerControl
            Return frm.ShowDialog(form)
            End Using
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
        End Try
    End Function

    Public Function MsgBox(Prompt As Object, Optional Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional Title As Object = Nothing) As MsgBoxResult
        ' Shadows the VB MsgBox inside this class: any running progress display is ended first,
        ' then the call is delegated with this form as owner.
        If Not _RunningProcess Is Nothing Then
            _RunningProcess.EndIfProgressRunning()
        End If
        Return MyApplication.MsgBox(Prompt, Buttons, Title, Me, "")
    End Function

#End Region

End Class
