' Handles the main explorer form's ribbon and navigation-pane events for PDF compression, signing
' requests, sending forms, portal link sharing, printing and the sizing of the organisation action
' bar. Most click handlers follow one path: check the licence or the selection, fill an ActionBase
' subclass with a Job, an id and the tree taken from the form's OUItem and OUTree or from the
' active explorer, then wrap it in an Action and call Execute. The signing handler picks a
' single-document or a multiple-documents job from the selection count of whichever view is
' active, and can hand over to the create-and-send-form handler. Resize handlers chain from the
' navigation pane to the ribbon panel to the action bar: they pin minimum and maximum sizes, then
' recompute item spacing or turn overflow back on.
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.Rendering
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar.SuperGrid.Style
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.Common
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Interfaces
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.CommonControls
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Feature
Imports GartaNia.Fundamentals.Model.License
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.SigningEnums
Imports GartaNia.SigningHelperFunctions

Namespace UserInterface.Forms

    Partial Public Class GartaNiaExplorer
        Inherits FormBase

        Implements IMessageFilter
        Implements IHiddableForm
        Implements IHotKeysDefinable

#Region "Compress PDF"

        ''' <summary>
        ''' Runs PDF optimisation through a DocumentAction only after three gates pass: the PDF
        ''' tools licence module, the Adobe API optimisation setting, and a non-null
        ''' CurrentExplorer. Each failing gate returns early, and the first two show a message box.
        ''' Any exception is logged through LogException.LogFromClient and is not rethrown.
        ''' </summary>
        Private Sub CompressPdfButtonItem_Click(sender As Object, e As EventArgs) Handles CompressPdfButtonItem.Click

            Try

                If Not My.Application.License.HasModule(LicenseType.PdfToolsModule) Then

                    MsgBox(Label.GetLabel("@License_FeatureNotEnabled"))
                    Return
                End If

                If Not GartaNia.Fundamentals.Model.Setting.Values.IsAdobeAPISettConfiguredToOptimizePDF() Then

                    MsgBox(Label.GetLabel("@PDFTool_CompressionNotConfigured"), MsgBoxStyle.Exclamation)
                    Return
                End If

                If CurrentExplorer Is Nothing Then Return

                ' Starts as True, so the action still runs when the explorer is neither an
                ' OUTreeExplorer nor an active most-recently-used list, or when no grid rows are
                ' selected.
                Dim continue_task As Boolean = True

                If TypeOf CurrentExplorer Is OUTreeExplorer Then

                    Dim OUTreeExp As OUTreeExplorer = TryCast(CurrentExplorer, OUTreeExplorer)

                    If OUTreeExp IsNot Nothing Then

                        Dim selectedItem As OUItem
                        ' Each selected row is mapped by its index into OUItemListBindingSource,
                        ' so grid rows and binding-source positions must stay in the same order. A
                        ' row whose bound object is not an OUItem cancels and stops the loop. Once
                        ' CheckOUItemToOptimizePdf returns False, later rows are skipped but the
                        ' result stays False.
                        For Each row As DataGridViewRow In OUTreeExp.OUTreeExplorerDataGridView.SelectedRows
                            selectedItem = TryCast(OUTreeExp.OUItemListBindingSource.Item(row.Index), OUItem)

                            If selectedItem Is Nothing Then
                                continue_task = False
                                Exit For
                            End If

                            If continue_task Then
                                continue_task = CheckOUItemToOptimizePdf(selectedItem)
                            End If

                        Next
                    End If

                ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive Then

                    Dim mruItem As OUItem = StartUpPage.MostRecentlyUsedDocument.GetSelectedOUItem
                    continue_task = CheckOUItemToOptimizePdf(mruItem)

                End If

                If Not continue_task Then Return

                ' The document and id come from the form's OUItem property; the rows checked above
                ' only decide whether to go on.
                Dim pdfAction As New DocumentAction(Me)
                pdfAction.Job = Job.OptimizePDF
                pdfAction.OpenerType = Action.OpenerType.Dashboard
                pdfAction.Explorer = CurrentExplorer
                pdfAction.Document = OUItem.GetDocument()
                pdfAction.Id = OUItem.Id
                pdfAction.Type = NodeType.Document

                Dim act As Action = New Action(pdfAction)
                act.Execute()

            Catch ex As Exception

                LogException.LogFromClient(MyApplication.Provider, ex, True)
            End Try
        End Sub

#End Region

#Region "FFFOrganizationMainActionsBar"

        ''' <summary>
        ''' Gives both create bars the same minimum and maximum size, the pane width minus 3, so
        ''' layout cannot stretch or shrink them. Nothing changes while the pane is collapsed. The
        ''' ribbon panel handler is then called directly, with Nothing arguments it ignores, so the
        ''' main actions bar is refitted in the same pass.
        ''' </summary>
        Private Sub MainNavigationPane_SizeChanged(sender As Object, e As EventArgs) Handles MainNavigationPane.SizeChanged
            If MainNavigationPane.Expanded Then
                Dim navigationPaneSize As New Size(MainNavigationPane.Width - 3, OrganizationCreateBar.Size.Height)
                OrganizationCreateBar.MinimumSize = navigationPaneSize
                OrganizationCreateBar.MaximumSize = navigationPaneSize

                Media_CreateRibbonBar.MinimumSize = navigationPaneSize
                Media_CreateRibbonBar.MaximumSize = navigationPaneSize

                OrganizationRibbonPanel_SizeChanged(Nothing, Nothing)
            End If
        End Sub

        ''' <summary>
        ''' The width runs from the bar's left edge to the panel's right edge plus one pixel: a
        ''' 900-pixel panel with the bar at X 200 gives 701. Setting minimum and maximum to the same
        ''' value fixes the width, and SuspendLayout/ResumeLayout batch both changes into one layout
        ''' pass.
        ''' </summary>
        Private Sub OrganizationRibbonPanel_SizeChanged(sender As Object, e As EventArgs) Handles OrganizationRibbonPanel.Resize
            If OrganisationTab.Checked Then
                OrganizationMainActionsBar.SuspendLayout()

                Dim componentWidth As Integer = Me.OrganizationRibbonPanel.Size.Width - Me.OrganizationMainActionsBar.Location.X + 1
                Dim controlSize As New Size(componentWidth, OrganizationMainActionsBar.Size.Height)

                OrganizationMainActionsBar.MinimumSize = controlSize
                OrganizationMainActionsBar.MaximumSize = controlSize

                OrganizationMainActionsBar.ResumeLayout()
            End If
        End Sub

        ''' <summary>
        ''' Spreads the visible items of the main actions bar across its width, or turns overflow on
        ''' when they do not fit. Overflow is switched off and layout recalculated first, so the
        ''' item widths read below are measured with overflow off.
        ''' </summary>
        Private Sub OrganizationBarItemsSpacing()

            OrganizationMainActionsBar.RecalcLayout()
            OrganizationMainActionsBar.AutoOverflowEnabled = False
            OrganizationMainActionsBar.RecalcLayout()

            Dim visibleItemsCount As Integer = 0
            Dim sumWidthsVisibleItems As Integer = 0

            ' Only visible items are counted and their widths summed; hidden items take no space,
            ' and the walking direction does not change the totals.
            For index As Integer = OrganizationMainActionsBar.Items.Count - 1 To 0 Step -1
                Dim currentItem As DevComponents.DotNetBar.BaseItem = OrganizationMainActionsBar.Items.Item(index)
                If currentItem.Visible Then
                    visibleItemsCount += 1
                    sumWidthsVisibleItems += currentItem.Size.Width
                End If
            Next

            ' The required width assumes a 6-pixel gap between neighbours plus 2 pixels: five
            ' visible items 80 pixels wide need 4*6+400+2 = 426. The items are only spread out
            ' when the available width is more than 3 pixels above that.
            Dim space As Integer = 6
            Dim maxSpacing As Integer = 40
            Dim requiredTotalWidth As Integer = (visibleItemsCount - 1) * space + sumWidthsVisibleItems + 2
            Dim availableWidth As Integer = Me.OrganizationMainActionsBar.Size.Width

            If availableWidth > requiredTotalWidth + 3 Then
                ' The leftover width is shared among the gaps. With 500 available, items summing
                ' to 400 and 4 gaps the gap is 25; capped at 40 and ceiled it stays 25, then 2 is
                ' taken off twice, so ItemSpacing becomes 21. With 600 available the gap would be
                ' 50, over the cap, so spacing is set to 40 and recalculated only when it differs.
                ' A single visible item divides by zero; Double division gives infinity, which
                ' takes the 40 branch.
                Dim calculatedSpacingValue As Double = (availableWidth - sumWidthsVisibleItems) / (visibleItemsCount - 1)
                Dim spacingValue As Integer = Math.Ceiling(Math.Min(calculatedSpacingValue, maxSpacing)) - 2

                If calculatedSpacingValue <= maxSpacing Then
                    OrganizationMainActionsBar.ItemSpacing = spacingValue - 2
                    OrganizationMainActionsBar.RecalcLayout()
                ElseIf OrganizationMainActionsBar.ItemSpacing <> maxSpacing Then
                    OrganizationMainActionsBar.ItemSpacing = maxSpacing
                    OrganizationMainActionsBar.RecalcLayout()
                End If
            Else
                ' The items do not fit at minimum spacing, so overflow is enabled again and the
                ' bar recalculated to handle the items that do not fit.
                OrganizationMainActionsBar.AutoOverflowEnabled = True
                OrganizationMainActionsBar.RecalcLayout()
            End If

        End Sub

        ''' <summary>
        ''' Re-spaces only while the organisation tab is checked; resizes while another tab is shown
        ''' leave the spacing as it was until the next resize.
        ''' </summary>
        Private Sub OrganizationMainActionsBar_SizeChanged(sender As Object, e As EventArgs) Handles OrganizationMainActionsBar.Resize
            If OrganisationTab.Checked Then
                OrganizationBarItemsSpacing()
            End If
        End Sub

#End Region

#Region "PrintButtons"

        ''' <summary>
        ''' Both the media share button and the ribbon print item print through SaveDocument with
        ''' Job.Print and an empty second argument.
        ''' </summary>
        Private Sub PrinterButton_Click(sender As Object, e As EventArgs) Handles Media_ShareToPrinterButton.Click, PrintButtonItem.Click

            SaveDocument(Job.Print, "")

        End Sub

#End Region

#Region "Shortcuts"

        ''' <summary>
        ''' The Del shortcut is taken off the delete button while the quick-search box has focus, so
        ''' Del pressed there is not bound to the delete button. On leave the list is cleared before
        ''' Del is re-added, so repeated enter and leave never stack duplicate shortcuts.
        ''' </summary>
        Private Sub ParentFileControl_QuickSearchTextBox_Enter() Handles ParentFileControl.QuickSearchTextBox_Enter

            DeleteButtonItem.Shortcuts.Clear()

        End Sub

        Private Sub ParentFileControl_QuickSearchTextBox_Leave() Handles ParentFileControl.QuickSearchTextBox_Leave

            DeleteButtonItem.Shortcuts.Clear()
            DeleteButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)

        End Sub

#End Region

#Region "SendedFormButtonItems"

        ''' <summary>
        ''' Job is set before GetActionBaseFromOUItem so that call receives it, and its return value
        ''' replaces formAction. The explorer is DailyMailExplorer when the daily mail node is
        ''' selected, otherwise CurrentOUTreeExplorer. The OUItem fields copied afterwards take
        ''' precedence over any values the helper set; when OUItem is Nothing the helper's values
        ''' stand.
        ''' </summary>
        Private Sub CreateAndSendFormButtonItem_Click(sender As Object, e As EventArgs) Handles CreateAndSendFormButtonItem.Click

            Dim formAction As ActionBase = New DocumentAction(Nothing)
            formAction.Job = Job.CreateAndSendForm

            formAction = GetActionBaseFromOUItem(formAction)

            formAction.Tree = CType(OUTree, GartaniaTreeView)

            If OUTree IsNot Nothing AndAlso OUTree.IsDailyMailNodeSelected Then
                formAction.Explorer = DailyMailExplorer
            Else
                formAction.Explorer = CurrentOUTreeExplorer
            End If

            formAction.OpenerType = Action.OpenerType.Dashboard

            If OUItem IsNot Nothing Then
                formAction.Id = OUItem.Id
                formAction.Type = OUItem.Type
                formAction.Name = OUItem.Title
                formAction.Title = OUItem.Title
                formAction.ParentId = OUItem.ParentId
                formAction.ParentType = OUItem.ParentType
                formAction.HasShortcut = OUItem.HasShortcut
                formAction.IsShortcut = OUItem.IsShortCut
            End If

            If formAction IsNot Nothing Then
                Dim act As Action = New Action(formAction)
                act.Execute()
            End If

        End Sub

#Region "Signature"

        ''' <summary>
        ''' One handler serves the split button and four of its sub-items. The outer test lets a
        ''' click through unless it came from RequestSigningButtonItem while at least one sub-item
        ''' is visible; then this handler does nothing. This matches the PopupOpen handler, which
        ''' cancels the popup when every sub-item is hidden.
        ''' </summary>
        Private Sub RequestSigningButtonItemButtonItem_Click(sender As Object, e As EventArgs) Handles RequestSigningButtonItem.Click, SignelectronicallyButtonItem.Click, SignwithNemIDButtonItem.Click, SignwithBankIDButtonItem.Click, SendFormButtonItem.Click

            If Not DirectCast(sender, DevComponents.DotNetBar.ButtonItem).Name.Equals(RequestSigningButtonItem.Name) OrElse (Not SignwithNemIDButtonItem.Visible AndAlso Not SignwithBankIDButtonItem.Visible AndAlso Not SignelectronicallyButtonItem.Visible AndAlso Not CreateAndSendFormButtonItem.Visible AndAlso Not SendFormButtonItem.Visible) Then

                Dim suitableJob As Job
                Dim suitableJobforMultiSelection As Job

                ' With exactly one allowed signing type, and a sender whose Tag is not
                ' CreateAndSendForm, the click is treated as if that type's sub-item had been
                ' clicked and the popup is closed, so no choice is needed. CInt of a Nothing Tag
                ' gives 0, which also passes this test.
                Dim allowedTypes As GartaNiaObjectList(Of SigningType) = GartaNia.SigningHelperFunctions.SignigFunctions.GetAllowedSigningTypes()
                If allowedTypes.Count = 1 AndAlso CInt(DirectCast(sender, DevComponents.DotNetBar.ButtonItem).Tag) <> Job.CreateAndSendForm Then
                    Select Case allowedTypes.First
                        Case SigningType.NemId
                            sender = SignwithNemIDButtonItem
                        Case SigningType.BankId
                            sender = SignwithBankIDButtonItem
                        Case SigningType.Electronic
                            sender = SignelectronicallyButtonItem
                    End Select
                    RequestSigningButtonItem.Expanded = False
                    RequestSigningButtonItem.ClosePopup()
                End If

                ' The job pair follows the name of the sender, which may have been redirected
                ' above. Any button other than the NemID or BankID item, including the split
                ' button itself and SendFormButtonItem, gets the electronic signing jobs.
                Select Case DirectCast(sender, DevComponents.DotNetBar.ButtonItem).Name
                    Case SignwithNemIDButtonItem.Name
                        suitableJob = Job.RequestNemIDSigningOfDocument
                        suitableJobforMultiSelection = Job.RequestNemIDSigningOfMultipleDocuments
                    Case SignwithBankIDButtonItem.Name
                        suitableJob = Job.RequestBankIDSigningOfDocument
                        suitableJobforMultiSelection = Job.RequestBankIDSigningOfMultipleDocuments
                    Case Else
                        suitableJob = Job.RequestElectronicSigningOfDocument
                        suitableJobforMultiSelection = Job.RequestElectronicSigningOfMultipleDocuments
                End Select

                ' A split button tagged with CreateAndSendForm hands the click to the
                ' create-and-send-form handler instead of requesting signatures, and the jobs
                ' chosen above go unused.
                If DirectCast(sender, DevComponents.DotNetBar.ButtonItem).Name = RequestSigningButtonItem.Name AndAlso RequestSigningButtonItem.Tag IsNot Nothing AndAlso CInt(RequestSigningButtonItem.Tag) = Job.CreateAndSendForm Then
                    CreateAndSendFormButtonItem_Click(sender, e)

                Else

                    Dim signingAction As ActionBase

                    ' Each branch picks the multiple-documents job when the active view reports
                    ' more than one selected item. In the OU explorer, documents and shortcuts
                    ' count together: 2 documents and 1 shortcut make 3, so the multiple job is
                    ' used; with nothing selected the handler returns. Daily mail and the
                    ' most-recently-used list always get the single job. The OU and daily mail
                    ' branches set Job before the helper call, the others after it, overriding
                    ' anything the helper set.
                    If IsOUExplorerSelected() Then

                        Dim selectedDocumentCount As Integer = CurrentOUTreeExplorer.SelectedDocumentsCountNew(False)
                        Dim selectedDocumentShortCutCount As Integer = CurrentOUTreeExplorer.SelectedDocumentShortCutsCountNew(False)

                        If selectedDocumentCount = 0 And selectedDocumentShortCutCount = 0 Then Return

                        signingAction = New DocumentAction(Nothing)
                        signingAction.Job = If((selectedDocumentShortCutCount + selectedDocumentCount) > 1, suitableJobforMultiSelection, suitableJob)

                        signingAction = GetActionBaseFromOUItem(signingAction)
                    ElseIf IsDailyMailExplorerSelected() Then

                        signingAction = New DocumentAction(Nothing)
                        signingAction.Job = suitableJob

                        signingAction = GetActionBaseFromOUItem(signingAction)

                    ElseIf IsMediaExplorerSelected() Then

                        signingAction = New DocumentAction(Nothing)
                        signingAction = GetActionBaseFromMediaItem(signingAction)
                        signingAction.Job = If(MediaExplorer.SelectedDocumentsCount > 1, suitableJobforMultiSelection, suitableJob)

                    ElseIf IsListSearchResultSelected() Then
                        signingAction = New DocumentAction(Nothing)
                        signingAction = GetActionBaseFromOUItem(signingAction)
                        signingAction.Job = If(_ListSearchResults.SelectedItems.Count > 1, suitableJobforMultiSelection, suitableJob)

                    ElseIf (IsHierarchyItemExplorerSelected() And OUItem IsNot Nothing) Then

                        signingAction = New DocumentAction(Nothing)
                        signingAction = GetActionBaseFromJournalItem(signingAction)
                        signingAction.Job = If(CurrentHierarchyItemExplorer.SelectedRowsCount > 1, suitableJobforMultiSelection, suitableJob)


                    ElseIf (StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive AndAlso StartUpPage.MostRecentlyUsedDocument.SelectedRowsCount > 0) Then

                        signingAction = New DocumentAction(Nothing)
                        signingAction = GetActionBaseFromMruDocument(signingAction)
                        signingAction.Job = suitableJob

                    End If

                    ' signingAction stays Nothing when no branch matched, and then nothing is
                    ' executed.
                    If signingAction IsNot Nothing Then
                        Dim act As Action = New Action(signingAction)
                        act.Execute()
                    End If

                End If

            End If

        End Sub

        ''' <summary>
        ''' Cancels the popup when every sub-item is hidden; the click handler then treats a click
        ''' on the split button as a direct signing request.
        ''' </summary>
        Private Sub RequestSigningButtonItem_PopupOpen(sender As Object, e As DevComponents.DotNetBar.PopupOpenEventArgs) Handles RequestSigningButtonItem.PopupOpen

            If Not SignwithNemIDButtonItem.Visible AndAlso Not SignwithBankIDButtonItem.Visible AndAlso Not SignelectronicallyButtonItem.Visible AndAlso Not CreateAndSendFormButtonItem.Visible AndAlso Not SendFormButtonItem.Visible Then

                e.Cancel = True

            End If

        End Sub

#End Region

#End Region

#Region "Colors "

        ''' <summary>
        ''' Text is white while the popup is expanded and black once it closes; senders that are not
        ''' a ButtonItem are ignored.
        ''' </summary>
        Private Sub ButtonItem_ExpandChange(sender As Object, e As EventArgs) Handles RequestSigningButtonItem.ExpandChange, ExternalPublishButtonItem.ExpandChange, ExternalPublishDocumentButtonItem.ExpandChange, SharePdfButtonItem.ExpandChange

            If TypeOf sender Is DevComponents.DotNetBar.ButtonItem Then

                Dim but As DevComponents.DotNetBar.ButtonItem = CType(sender, DevComponents.DotNetBar.ButtonItem)

                If but.Expanded Then
                    but.ForeColor = Color.White
                Else
                    but.ForeColor = Color.Black
                End If

            End If

        End Sub

        ''' <summary>
        ''' Resets the text to black on mouse leave. RequestSigningButtonItem is not in this list,
        ''' so its colour changes only when it expands or collapses.
        ''' </summary>
        Private Sub ButtonItem_MouseLeave(sender As Object, e As EventArgs) Handles ExternalPublishDocumentButtonItem.MouseLeave, ExternalPublishButtonItem.MouseLeave, SharePdfButtonItem.MouseLeave

            If TypeOf sender Is DevComponents.DotNetBar.ButtonItem Then

                Dim but As DevComponents.DotNetBar.ButtonItem = CType(sender, DevComponents.DotNetBar.ButtonItem)

                but.ForeColor = Color.Black

            End If

        End Sub

#End Region

#Region "Portal"

        ''' <summary>
        ''' Only the id and tree are passed, and nothing is loaded here; forPDF chooses between the
        ''' PDF and the plain document-link job.
        ''' </summary>
        Public Sub PortalLinkToClipboard(Optional ByVal forPDF As Boolean = False)

            Dim linkAction As DocumentAction = New DocumentAction(Nothing) With {
                    .Job = If(forPDF, Job.CopyDocumentLinkForPDF, Job.CopyDocumentLink),
                    .Id = OUItem.Id,
                    .Tree = CType(OUTree, GartaniaTreeView)
                }

            Dim act As Action = New Action(linkAction)
            act.Execute()

        End Sub

        ''' <summary>
        ''' Unlike the clipboard variant, this loads the document by OUItem.Id first, with every
        ''' load flag False, and does nothing at all when the load returns Nothing.
        ''' </summary>
        Public Sub PortalLinkToContact(Optional ByVal forPDF As Boolean = False)

            Dim linkAction As DocumentAction = New DocumentAction(Nothing)
            Dim loadedDocument As Document = Fundamentals.Model.Document.LoadById(MyApplication.Provider, OUItem.Id, False, False, False, False, False, False, False)

            If loadedDocument IsNot Nothing Then

                With linkAction
                    .Job = If(forPDF, Job.LinkToDocumentToContactForPDF, Job.LinkToDocumentToContact)
                    .Id = OUItem.Id
                    .Tree = CType(OUTree, GartaniaTreeView)
                    .Document = loadedDocument
                End With
                Dim act As Action = New Action(linkAction)
                act.Execute()

            End If
        End Sub

        ''' <summary>
        ''' Media and ribbon buttons share this handler, which uses the default forPDF False.
        ''' </summary>
        Private Sub PortalLinkToCBButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Media_SharePortalLinkToClipboardButton.Click, PortalLinkToCBButton.Click
            PortalLinkToClipboard()
        End Sub

#Region "Locator Portal Link"


        ''' <summary>
        ''' The action class and job follow OUItem.Type: documents and document shortcuts get a
        ''' DocumentAction, file folders a FileFolderAction, files and file shortcuts a FileAction.
        ''' Any other type leaves locatorAction as Nothing, so nothing runs.
        ''' </summary>
        Public Sub PortalLocatorLinkToClipboard()

            Dim locatorAction As ActionBase

            Select Case OUItem.Type

                Case NodeType.Document, NodeType.DocumentShortCut
                    locatorAction = New DocumentAction(Nothing)
                    locatorAction.Job = Job.CopyPortalLocatorLink
                    locatorAction.Id = OUItem.Id
                    locatorAction.Tree = CType(OUTree, GartaniaTreeView)

                Case NodeType.FileFolder
                    locatorAction = New FileFolderAction
                    locatorAction.Job = Job.CopyPortalLocatorLinkFileFolder
                    locatorAction.Id = OUItem.Id
                    locatorAction.Tree = CType(OUTree, GartaniaTreeView)

                Case NodeType.File, NodeType.FileShortCut
                    locatorAction = New FileAction
                    locatorAction.Job = Job.CopyPortalLocatorLinkFile
                    locatorAction.Id = OUItem.Id
                    locatorAction.Tree = CType(OUTree, GartaniaTreeView)

            End Select


            If locatorAction IsNot Nothing Then
                Dim act As Action = New Action(locatorAction)
                act.Execute()
            End If
        End Sub

        ''' <summary>
        ''' Uses the same type mapping as the clipboard variant, but also loads the matching model
        ''' object by id and attaches it to the action as Document, CurrentFileFolder or
        ''' CurrentFile.
        ''' </summary>
        Public Sub PortalLocatorLinkToContact()
            Dim locatorAction As ActionBase

            Select Case OUItem.Type
                Case NodeType.Document, NodeType.DocumentShortCut
                    locatorAction = New DocumentAction(Nothing)
                    Dim doc As Document = Fundamentals.Model.Document.LoadById(MyApplication.Provider, OUItem.Id, False, False, False, False, False, False, False)

                    locatorAction.Job = Job.Document_LinkToContact_CopyPortalLocatorLink
                    locatorAction.Id = OUItem.Id
                    locatorAction.Tree = CType(OUTree, GartaniaTreeView)
                    CType(locatorAction, DocumentAction).Document = doc

                Case NodeType.FileFolder
                    locatorAction = New FileFolderAction
                    Dim folder As GartaNia.Fundamentals.Model.FileFolder = Fundamentals.Model.FileFolder.LoadById(MyApplication.Provider, OUItem.Id, False)

                    locatorAction.Job = Job.FileFolder_LinkToFolder_CopyPortalLocatorLink
                    locatorAction.Id = OUItem.Id
                    locatorAction.Tree = CType(OUTree, GartaniaTreeView)
                    CType(locatorAction, FileFolderAction).CurrentFileFolder = folder

                Case NodeType.File, NodeType.FileShortCut
                    locatorAction = New FileAction
                    Dim proj As File = Fundamentals.Model.File.LoadById(MyApplication.Provider, OUItem.Id, False, False, True, True, False, False)

                    locatorAction.Job = Job.File_LinkToFile_CopyPortalLocatorLink
                    locatorAction.Id = OUItem.Id
                    locatorAction.Tree = CType(OUTree, GartaniaTreeView)
                    CType(locatorAction, FileAction).CurrentFile = proj

            End Select
            If locatorAction IsNot Nothing Then
                Dim act As Action = New Action(locatorAction)
                act.Execute()
            End If
        End Sub

        Private Sub PortalLocatorToWCButtonItem_Click(sender As Object, e As EventArgs) Handles Media_SharePortalLocateLinkToClipboardButton.Click, PortalLocatorToWCButtonItem.Click
            PortalLocatorLinkToClipboard()
        End Sub

        Private Sub PortalLocatorToContactButtonItem_Click(sender As Object, e As EventArgs) Handles Media_SharePortalLocateLinkToContactButton.Click, PortalLocatorToContactButtonItem.Click
            PortalLocatorLinkToContact()
        End Sub

#End Region

        Private Sub PortalLinkToContactButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PortalLinkToContactButton.Click, Media_SharePortalLinkToContactButton.Click
            PortalLinkToContact(False)
        End Sub

        ''' <summary>
        ''' The PDF buttons pass True, which selects the ForPDF jobs; unlike the plain link buttons,
        ''' they have no media-pane counterparts.
        ''' </summary>
        Private Sub PortalPDFLinkToCBButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PortalPDFLinkToCBButton.Click
            PortalLinkToClipboard(True)
        End Sub

        Private Sub PortalPDFLinkToContactButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PortalPDFLinkToContactButton.Click
            PortalLinkToContact(True)
        End Sub

#End Region

#Region "Public methods"
        ''' <summary>
        ''' Climbs the Parent chain and returns the nearest Form, which is the control itself when
        ''' it is a Form. Returns Nothing for a Nothing argument or when no ancestor is a Form. It
        ''' is Shared and uses no form state.
        ''' </summary>
        Public Shared Function GetRootForm(control As Control) As Form
            If control Is Nothing Then Return Nothing
            Dim current = control
            Do While current IsNot Nothing AndAlso TypeOf current IsNot Form
                current = current.Parent
            Loop
            Return TryCast(current, Form)
        End Function
#End Region

#Region "OUTreeExplorertGridSelectionChanged"

        ''' <summary>
        ''' Shows the PDF/UA feature ad on PdfButtonItem only when exactly one document is selected,
        ''' the form's OUItem is a Document, and IsPdfUAAvailableForDocument accepts its extension.
        ''' It reads the OUItem property, not the item parameter; sender and node are unused.
        ''' </summary>
        Private Sub OUTreeExplorertGridSelectionChanged(sender As Object, item As OUItem, node As Node)
            If OUTreeExplorer.SelectedDocumentsCount(True) = 1 AndAlso OUItem IsNot Nothing AndAlso OUItem.Type = NodeType.Document AndAlso GartaNia.Functions.Document.IsPdfUAAvailableForDocument(OUItem.Extension) Then
                MyApplication.ShowFeatureAd(FeatureEnum.PDFUAPartialAndFullValidation, PdfButtonItem, Me)
            End If
        End Sub

#End Region

#Region "FFFOrganizationMainActionsBar"
#End Region

    End Class

End Namespace
