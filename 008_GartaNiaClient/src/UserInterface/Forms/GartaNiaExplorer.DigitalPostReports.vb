' Handles the digital post part of the explorer form, plus some shared ribbon and keyboard
' behaviour. Digital post explorer events for retrying a failed shipment, showing receipt data and
' opening the completed, error or printed report each become an ActionModel.Action that is then
' executed. Report ids are read again from the provider before they are used. A filter view is
' built the first time it is read and passes its search query to the digital post explorer. The
' template and registration submenus are rebuilt from the file selected in the OU tree, and each
' menu item carries its template or document type in Tag for the click handlers that create new
' items.
Imports GartaNia.Client.ActionModel.Action
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.BaseClasses.ExplorerBase
Imports GartaNia.Client.UserInterface.DigitalPost
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.HotKeys
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase

    ''' <summary>
    ''' Works only when the explorer has a shipment selected. The action receives the shipment id,
    ''' the form as Owner and the digital post explorer as Explorer. The receipt and report handlers
    ''' in this file do not set Owner or Explorer.
    ''' </summary>
    Private Sub DigitalPostRetryErroredButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalPostExplorer.RetryFailed
        Dim currentShipment As Fundamentals.Model.DigitalPost.Shipment = Me.DigitalPostExplorer.SelectedShipment

        If currentShipment IsNot Nothing Then
            Dim actionObject As ActionModel.ActionBase = New ActionModel.DigitalPostAction()
            actionObject.Job = Fundamentals.Enums.Job.RetryFailedShipment
            actionObject.OpenerType = OpenerType.ContextMenu
            actionObject.Id = currentShipment.Id
            actionObject.Owner = Me
            actionObject.Explorer = Me.DigitalPostExplorer
            Dim ActionModel = New ActionModel.Action(actionObject)
            ActionModel.Execute()
        End If


    End Sub

    Private Sub ShowReceiptDataButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalPostExplorer.ShowReceiptData

        Dim messages = Me.DigitalPostExplorer.SelectedMessages
        ' The receipt action starts only when exactly one message is selected. With zero or
        ' several messages selected the handler does nothing and shows no message.
        If messages.Count = 1 Then
            Dim actionObject As ActionModel.ActionBase = New ActionModel.DigitalPostAction()
            actionObject.Job = Fundamentals.Enums.Job.RetrieveReceipt
            actionObject.OpenerType = OpenerType.ContextMenu
            actionObject.Id = messages(0).Id
            Dim ActionModel = New ActionModel.Action(actionObject)
            ActionModel.Execute()
        End If
    End Sub

    ''' <summary>
    ''' Opens the completed report for the selected shipment. The shipment is loaded again by id
    ''' instead of using the selected object. A CommonReportId above zero is used at once. Otherwise
    ''' the shipment is read once more, and if the id is still not positive the user sees the
    ''' not-ready message and the handler stops. Unlike the error and printed handlers, there is no
    ''' -1 case here.
    ''' </summary>
    Private Sub ShowReportCompletedButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalPostExplorer.ShowReportCompleted
        If Not Me.DigitalPostExplorer.SelectedShipment Is Nothing Then
            Dim currentShipment = Fundamentals.Model.DigitalPost.Shipment.LoadById(Common.MyApplication.Provider, Me.DigitalPostExplorer.SelectedShipment.Id)
            If Not currentShipment Is Nothing Then
                ' Zero means no usable report id has been found yet. Only a positive id reaches
                ' the action at the end.
                Dim errorReportIdToLoad As Integer = 0
                If currentShipment.CommonReportId > 0 Then
                    errorReportIdToLoad = currentShipment.CommonReportId
                Else
                    'ommonReportId brez vrednosti. Zaradi ASYNC posodabljanja polja ni nujno da je prebrani objekt posodobljen. Zato je potrebno se dodatno preveriti.
                    Dim freshShipmentObj = Fundamentals.Model.DigitalPost.Shipment.LoadById(Common.MyApplication.Provider, currentShipment.Id)
                    ' If the second load returns nothing, the cannot-find message is shown and the
                    ' id stays 0. Control then falls through to the final check, which also shows
                    ' the cannot-load message.
                    If Not freshShipmentObj Is Nothing Then
                        If freshShipmentObj.CommonReportId > 0 Then
                            errorReportIdToLoad = freshShipmentObj.CommonReportId
                        Else
                            Me.MsgBox(Label.GetLabel("@General_ReportIsNotReady"))
                            Exit Sub
                        End If
                    Else
                        Me.MsgBox(Label.GetLabel("@General_CannotFindShipment", currentShipment.Id.ToString()))
                    End If
                End If

                If errorReportIdToLoad > 0 Then
                    Dim actionObject As ActionModel.ActionBase
                    ' The report opens as a document action with job OpenCommonReport. Here Id
                    ' holds the report id, not the shipment id. The three report handlers differ
                    ' at this point only in which report id they use and which report type name
                    ' goes into UserDefinedTag.
                    actionObject = New ActionModel.DocumentAction(Nothing)
                    actionObject.Job = Fundamentals.Enums.Job.OpenCommonReport
                    actionObject.OpenerType = OpenerType.ContextMenu
                    actionObject.Id = errorReportIdToLoad
                    actionObject.Type = NodeType.Shipment
                    actionObject.UserDefinedTag = DigitalPostReportTypeEnumeration.ReportAllCompleted.ToString() 'Pod tem tag-om se posreduje podatek kateri report se zeli prikaziti.

                    Dim ActionModel = New ActionModel.Action(actionObject)
                    ActionModel.Execute()
                Else
                    Me.MsgBox(Label.GetLabel("@NGDP_CannotLoadReportForSelectedShipment"))
                End If


            End If
        End If
    End Sub

    ''' <summary>
    ''' ErrorReportId has three cases. A value above zero is the report to open. -1 ends the handler
    ''' with the no-errors message. Any other value causes one reload of the shipment. Example: a
    ''' stored 0 that reloads as 57 opens report 57, while a reload that still gives 0 shows the
    ''' not-ready message and exits.
    ''' </summary>
    Private Sub ShowReportErrorsButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalPostExplorer.ShowReportErrors
        If Not Me.DigitalPostExplorer.SelectedShipment Is Nothing Then
            Dim currentShipment = Fundamentals.Model.DigitalPost.Shipment.LoadById(Common.MyApplication.Provider, Me.DigitalPostExplorer.SelectedShipment.Id)
            If Not currentShipment Is Nothing Then
                Dim errorReportIdToLoad As Integer = 0
                If currentShipment.ErrorReportId > 0 Then
                    errorReportIdToLoad = currentShipment.ErrorReportId
                Else
                    'errorReportId brez vrednosti. Zaradi ASYNC posodabljanja polja ni nujno da je prebrani objekt posodobljen. Zato je potrebno se dodatno preveriti.
                    If currentShipment.ErrorReportId = -1 Then
                        ' -1 is checked before the reload, so a shipment already marked this way
                        ' never causes a second load.
                        Me.MsgBox(Label.GetLabel("@General_NgdpNoErrorsReport"))
                        Exit Sub
                    End If

                    Dim freshShipmentObj = Fundamentals.Model.DigitalPost.Shipment.LoadById(Common.MyApplication.Provider, currentShipment.Id)
                    If Not freshShipmentObj Is Nothing Then
                        If freshShipmentObj.ErrorReportId > 0 Then
                            errorReportIdToLoad = freshShipmentObj.ErrorReportId
                        ElseIf freshShipmentObj.ErrorReportId = -1 Then
                            Me.MsgBox(Label.GetLabel("@General_NgdpNoErrorsReport"))
                            Exit Sub
                        Else
                            Me.MsgBox(Label.GetLabel("@General_ReportIsNotReady"))
                            Exit Sub
                        End If
                    Else
                        Me.MsgBox(Label.GetLabel("@General_CannotFindShipment", currentShipment.Id.ToString()))
                    End If
                End If

                ' This check sees 0 only when the reload found no shipment. The -1 and not-ready
                ' paths have already exited by this point.
                If errorReportIdToLoad > 0 Then
                    Dim actionObject As ActionModel.ActionBase
                    actionObject = New ActionModel.DocumentAction(Nothing)
                    actionObject.Job = Fundamentals.Enums.Job.OpenCommonReport
                    actionObject.OpenerType = OpenerType.ContextMenu
                    actionObject.Id = errorReportIdToLoad
                    actionObject.Type = NodeType.Shipment
                    actionObject.UserDefinedTag = DigitalPostReportTypeEnumeration.ReportErrors.ToString() 'Pod tem tag-om se posreduje podatek kateri report se zeli prikaziti.

                    Dim ActionModel = New ActionModel.Action(actionObject)
                    ActionModel.Execute()
                Else
                    Me.MsgBox(Label.GetLabel("@NGDP_CannotLoadReportForSelectedShipment"))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the same flow as the error report, but with PrintedReportId. A positive id opens the
    ''' report. -1 shows the no-printed-report message and stops. Any other value causes one reload,
    ''' after which a value that is still not positive shows the not-ready message.
    ''' </summary>
    Private Sub ShowReportPrintedButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DigitalPostExplorer.ShowReportPrinted
        If Not Me.DigitalPostExplorer.SelectedShipment Is Nothing Then
            Dim currentShipment = Fundamentals.Model.DigitalPost.Shipment.LoadById(Common.MyApplication.Provider, Me.DigitalPostExplorer.SelectedShipment.Id)
            If Not currentShipment Is Nothing Then
                Dim reportPrintedIdToLoad As Integer = 0
                If currentShipment.PrintedReportId > 0 Then
                    reportPrintedIdToLoad = currentShipment.PrintedReportId
                Else
                    ' The -1 case ends the handler without a reload, so only 0 or other
                    ' non-positive values lead to the second load.
                    If currentShipment.PrintedReportId = -1 Then
                        Me.MsgBox(Label.GetLabel("@General_NGDPNoPrintedReport"))
                        Exit Sub
                    End If

                    'printedReportId brez vrednosti. Zaradi ASYNC posodabljanja polja ni nujno da je prebrani objekt posodobljen. Zato je potrebno se dodatno preveriti.
                    Dim freshShipmentObj = Fundamentals.Model.DigitalPost.Shipment.LoadById(Common.MyApplication.Provider, currentShipment.Id)
                    If Not freshShipmentObj Is Nothing Then
                        If freshShipmentObj.PrintedReportId > 0 Then
                            reportPrintedIdToLoad = freshShipmentObj.PrintedReportId
                        ElseIf freshShipmentObj.PrintedReportId = -1 Then
                            Me.MsgBox(Label.GetLabel("@General_NGDPNoPrintedReport"))
                            Exit Sub
                        Else
                            Me.MsgBox(Label.GetLabel("@General_ReportIsNotReady"))
                            Exit Sub
                        End If
                    Else
                        Me.MsgBox(Label.GetLabel("@General_CannotFindShipment", currentShipment.Id.ToString()))
                    End If
                End If

                ' Reached with 0 only when the reload returned no shipment. In that case the
                ' cannot-find message has already been shown.
                If reportPrintedIdToLoad > 0 Then
                    Dim actionObject As ActionModel.ActionBase
                    actionObject = New ActionModel.DocumentAction(Nothing)
                    actionObject.Job = Fundamentals.Enums.Job.OpenCommonReport
                    actionObject.OpenerType = OpenerType.ContextMenu
                    actionObject.Id = reportPrintedIdToLoad
                    actionObject.Type = NodeType.Shipment
                    actionObject.UserDefinedTag = DigitalPostReportTypeEnumeration.ReportPrinted.ToString() 'Pod tem tag-om se posreduje podatek kateri report se zeli prikaziti.

                    Dim ActionModel = New ActionModel.Action(actionObject)
                    ActionModel.Execute()
                Else
                    Me.MsgBox(Label.GetLabel("@NGDP_CannotLoadReportForSelectedShipment"))
                End If


            End If
        End If
    End Sub

    ''' <summary>
    ''' Raises the tab's Click with eEventSource.Code, so the tab's click handling runs as if the
    ''' tab had been chosen. On a tab that is already checked the call does nothing, so calling it
    ''' repeatedly is harmless.
    ''' </summary>
    Public Sub CheckDigitalPostTabItem()
        If Not Me.DigitalPostRibbonTabItem.Checked Then
            Me.DigitalPostRibbonTabItem.RaiseClick(DevComponents.DotNetBar.eEventSource.Code)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when the digital post explorer has not been created. Otherwise the shipment is
    ''' looked up and selected by the explorer itself.
    ''' </summary>
    Public Sub SelectShipment(ByVal id As Integer)
        If Not Me.DigitalPostExplorer Is Nothing Then
            Me.DigitalPostExplorer.SelectShipment(id)
        End If
    End Sub

    ''' <summary>
    ''' Created on first read. The getter configures the filter view, docks it to fill
    ''' DigitalPostPanel and adds it to the panel, so reading the property is what places the view
    ''' on the form. The setter only stores the value and never adds it to the panel. Setting
    ''' Nothing makes the next read build and add a new view.
    ''' </summary>
    Public Property DigitalPostFilterView() As DigitalPost.FilterView
        Get
            If _DigitalPostFilterView Is Nothing Then
                _DigitalPostFilterView = New FilterView
                _DigitalPostFilterView.AutoScroll = True
                _DigitalPostFilterView.AutoScrollMargin = New System.Drawing.Size(10, 10)
                _DigitalPostFilterView.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
                _DigitalPostFilterView.BackColor = System.Drawing.Color.Transparent
                _DigitalPostFilterView.Dock = System.Windows.Forms.DockStyle.Fill
                _DigitalPostFilterView.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                _DigitalPostFilterView.Location = New System.Drawing.Point(3, 3)
                _DigitalPostFilterView.Name = "DigitalPostFilterView"
                _DigitalPostFilterView.Size = New System.Drawing.Size(304, 398)
                _DigitalPostFilterView.TabIndex = 2

                ' Removing any existing copy before Add keeps the control in the panel's
                ' collection only once.
                If Me.DigitalPostPanel.Controls.Contains(_DigitalPostFilterView) Then
                    Me.DigitalPostPanel.Controls.Remove(_DigitalPostFilterView)
                End If

                Me.DigitalPostPanel.Controls.Add(_DigitalPostFilterView)
            End If

            Return _DigitalPostFilterView
        End Get
        Set(ByVal value As DigitalPost.FilterView)
            _DigitalPostFilterView = value
        End Set
    End Property

    ''' <summary>
    ''' The Handles clause is on the backing field, which the language requires to be WithEvents. So
    ''' any FilterView assigned to that field, whether built by the getter or set directly, sends
    ''' its SearchClicked here. A query of Nothing is ignored, and so is a search made before the
    ''' digital post explorer exists.
    ''' </summary>
    Private Sub DigitalPostFilterView_SearchClicked(ByVal sender As Object, ByVal e As DigitalPost.DigitalPostExplorerRefreshArgs) Handles _DigitalPostFilterView.SearchClicked
        If Not e.SearchQuery Is Nothing AndAlso Not Me.DigitalPostExplorer Is Nothing Then
            Me.DigitalPostExplorer.UpdateDigitalPostTreeExplorer(e)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the template and registration submenus for the file selected in the OU tree. When
    ''' the file type limits templates or registration types, the menu gets one button per allowed
    ''' entry and its shortcuts are cleared. Otherwise the menu stays empty and the button gets the
    ''' hotkey that shows the full list. Exceptions are logged and not rethrown, so a failure part
    ''' way leaves the menus partly filled.
    ''' </summary>
    Private Sub BuildGallery()
        Try
            ' The menus are cleared first so entries from the previous selection never survive, even
            ' when the method exits early below.
            Me.DocumentFromTemplateButton.SubItems.Clear()
            Me.DocumentRegistrationButtonItem.SubItems.Clear()

            ' Stays Nothing when the template button is disabled. In that case the registration
            ' menu below also stays empty.
            Dim selectedFileObject As Fundamentals.Model.File = Nothing

            If Me.DocumentFromTemplateButton.Enabled Then

                ' Assigning Nothing to an Integer gives 0. With no selected node the id stays 0,
                ' no file is loaded and the method exits after the clears.
                Dim fileId As Integer = Nothing
                If Not Me.OUTree.SelectedNode Is Nothing Then

                    ' A File node supplies its own Id and a FileFolder node supplies its FileID.
                    ' Any other tag ends the method with both menus empty.
                    If TypeOf Me.OUTree.SelectedNode.Tag Is Fundamentals.Model.Nodes.File Then
                        Dim selectedFile = CType(Me.OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.File)
                        fileId = selectedFile.Id
                    ElseIf TypeOf Me.OUTree.SelectedNode.Tag Is Fundamentals.Model.Nodes.FileFolder Then
                        Dim selectedFolder = CType(Me.OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.FileFolder)
                        fileId = selectedFolder.FileID
                    Else
                        Exit Sub
                    End If

                End If

                If fileId > 0 Then
                    selectedFileObject = Fundamentals.Model.File.LoadById(Common.MyApplication.Provider, fileId)
                End If

                If selectedFileObject Is Nothing Then Exit Sub

                ' For file types that do not limit templates, no submenu is built. The button gets
                ' the hotkey for showing document templates through SetShortCut.
                If Not selectedFileObject.FileType.IsTemplatesLimited Then

                    SetShortCut(Me.DocumentFromTemplateButton, HotKey.HotKeyAction.ShowDocumentTemplates)
                Else

                    ' Shortcuts are removed here because the allowed templates are listed as
                    ' submenu items below.
                    Me.DocumentFromTemplateButton.Shortcuts.Clear()

                    ' Each related template becomes a button whose Tag holds the Document, and
                    ' CreateDocumentFromTemplateButton_Click reads it back from there. The old
                    ' buttons were cleared above, so each rebuild attaches handlers only to new
                    ' buttons.
                    For Each Document As Fundamentals.Model.Document In selectedFileObject.FileType.RelatedTemplates(True)

                        Dim newButtonItem As New DevComponents.DotNetBar.ButtonItem
                        newButtonItem.Image = Client.Images.GetBitmap(Document.Image, Document.Extension)
                        newButtonItem.Name = "buttonItem18"
                        newButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
                        newButtonItem.Text = Document.Title
                        newButtonItem.Tooltip = "Apex"
                        newButtonItem.Tag = Document
                        AddHandler newButtonItem.Click, AddressOf CreateDocumentFromTemplateButton_Click
                        Me.DocumentFromTemplateButton.SubItems.Add(newButtonItem)

                    Next

                End If

            End If

            Me.DocumentRegistrationButtonItem.SubItems.Clear()

            ' The registration menu is filled only when its button is enabled and the template
            ' part loaded a file. An early exit above skips it entirely.
            If Me.DocumentRegistrationButtonItem.Enabled AndAlso Not selectedFileObject Is Nothing Then
                If Not selectedFileObject.FileType.IsDocumentRegistrationTypeLimited Then

                    SetShortCut(Me.DocumentRegistrationButtonItem, HotKey.HotKeyAction.ShowDocumentRegistrationTypes)
                Else

                    Me.DocumentRegistrationButtonItem.Shortcuts.Clear()

                    ' Mirrors the template loop. Each DocumentType goes into Tag for
                    ' CreateRegistrationWithDefinedDocTypeButton_Click, and every button uses the
                    ' same document image.
                    For Each DocumentType As Fundamentals.Model.DocumentType In selectedFileObject.FileType.RelatedDocumentRegistrationTypes(True)

                        Dim newButtonItem As New DevComponents.DotNetBar.ButtonItem
                        newButtonItem.Image = My.Resources.Resources.Document_32x32
                        newButtonItem.Name = "docTypeButtonItem"
                        newButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
                        newButtonItem.Text = DocumentType.Name
                        newButtonItem.Tooltip = "Apex"
                        newButtonItem.Tag = DocumentType
                        AddHandler newButtonItem.Click, AddressOf CreateRegistrationWithDefinedDocTypeButton_Click
                        Me.DocumentRegistrationButtonItem.SubItems.Add(newButtonItem)

                    Next

                End If
            End If

        Catch ex As Exception
            ' The error is only logged. Whatever was added to the menus before the failure
            ' remains.
            LogException.LogFromClient(Common.MyApplication.Provider, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Creates a document from the template stored in the clicked button's Tag and passes the
    ''' template id as the item id. The parent is whatever node the OU tree has selected at click
    ''' time, not necessarily the node the menu was built for. A Tag that is not a Document gives
    ''' Nothing, and the click is ignored.
    ''' </summary>
    Private Sub CreateDocumentFromTemplateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim selectedTemplateDocument As Fundamentals.Model.Document = TryCast(TryCast(sender, DevComponents.DotNetBar.ButtonItem).Tag, Fundamentals.Model.Document)

        If Not selectedTemplateDocument Is Nothing Then
            CreateNewOrganizationItem(CType(Me.OUTree.SelectedNode.Tag, Nodes.NodeBase), Fundamentals.Enums.Job.CreateNewTemplateDocument, CurrentExplorer, selectedTemplateDocument.Id, OpenerType.Ribbon)
        End If


    End Sub

    ''' <summary>
    ''' Works like the template click, but passes the DocumentTypeId with the job for registering a
    ''' document to the file from the gallery.
    ''' </summary>
    Private Sub CreateRegistrationWithDefinedDocTypeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim selectedDocumentType As Fundamentals.Model.DocumentType = TryCast(TryCast(sender, DevComponents.DotNetBar.ButtonItem).Tag, Fundamentals.Model.DocumentType)
        If Not selectedDocumentType Is Nothing Then
            CreateNewOrganizationItem(CType(Me.OUTree.SelectedNode.Tag, Nodes.NodeBase), Fundamentals.Enums.Job.RegisterDocumentToFileFromGallery, CurrentExplorer, selectedDocumentType.DocumentTypeId, OpenerType.Ribbon)
        End If


    End Sub

    ''' <summary>
    ''' Navigation keys reach the media explorer only when three things hold: it is the explorer
    ''' shown in the document area, it is the active control, and no name editor is open. There it
    ''' moves to the next control from the one currently selected.
    ''' </summary>
    Private Sub GartaNiaExplorer_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right _
        OrElse e.KeyCode = Keys.PageUp OrElse e.KeyCode = Keys.PageDown OrElse e.KeyCode = Keys.Home OrElse e.KeyCode = Keys.End Then
            Dim activeExplorer As System.Windows.Forms.Control = Me.GetExplorerFromDocumentArea()
            If activeExplorer IsNot Nothing AndAlso TypeOf activeExplorer Is MediaExplorer AndAlso Me.ActiveControl Is Me.MediaExplorer AndAlso Not Me.IsNameEditorShown() Then
                Me.MediaExplorer.SelectNextControl(Me.MediaExplorer.SelectedControl, e)
            End If
        End If

        ' F1 opens help only when a control is selected and its HelpPath is not empty. Otherwise
        ' the key is ignored.
        If (e.KeyCode = Keys.F1) Then
            If Not GartaNiaExplorer.SelectedControl Is Nothing Then
                If Not String.IsNullOrEmpty(GartaNiaExplorer.SelectedControl.HelpPath) Then
                    Me.ShowHelp()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads one item by id and type and appends it to the list of whichever explorer is active.
    ''' The agenda branch and the OU tree branch differ only in which explorer supplies the view id,
    ''' the resolution and the target list.
    ''' </summary>
    Public Sub AddItemToOUList(ByVal documentId As Integer, Optional ByVal itemType As Fundamentals.Enums.NodeType = NodeType.Document)
        If IsAgendaExplorerActive Then
            ' When the agenda explorer is active but has no items explorer, the item is added
            ' nowhere.
            If Not Me.AgendaExplorer.AgendaItemsExplorer Is Nothing Then
                Dim customColumns As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
                ' With a view id of 0 or less, or when no descriptors are found, customColumns
                ' stays Nothing and the item gets no custom columns.
                If Me.AgendaExplorer.AgendaItemsExplorer.ExplorerViewId > 0 Then
                    customColumns = Fundamentals.Model.Explorers.ExplorerColumnDescriptor.LoadByExplorerViewId(Common.MyApplication.Provider, Me.AgendaExplorer.AgendaItemsExplorer.ExplorerViewId)
                    If Not customColumns Is Nothing Then
                        customColumns.Insert(0, ExplorerColumnDescriptor.CreateNodeTypeSortingColumn(Common.MyApplication.Provider, SortMode.DESC)) 'vsak element na OU je lahko mapa (vrstica 4), kar pomeni da ne bi bilo urejeno. Prisili da ostanejo mape na zacetku ne glede na ostale vrstice.
                    End If
                End If

                ' The daylight and standard time offsets and the UI culture's short date pattern,
                ' long time pattern and name are passed with the view id when the item is loaded.
                ' The result is then cast to OrganizationItem to attach the columns.
                Dim OrgItem As HierarchyItem = OrganizationItem.LoadById(My.MyApplication.Provider, documentId, itemType, GartaNiaDate.GetLocalOffsetHoursSummer(), GartaNiaDate.GetLocalOffsetHoursWinter(), Me.AgendaExplorer.AgendaItemsExplorer.ExplorerViewId, My.Application.Culture.DateTimeFormat.ShortDatePattern, My.Application.Culture.DateTimeFormat.LongTimePattern, My.Application.Culture.Name, False)
                CType(OrgItem, OrganizationItem).CustomColumns = customColumns
                Me.AgendaExplorer.AgendaItemsExplorer.OUItemList.Add(UserInterface.OU.OUItem.ConvertItemToOUItem(OrgItem, Me.AgendaExplorer.AgendaItemsExplorer.Resolution, ExplorerTypeEnum.OUTreeExplorer, Nothing))
            End If
        Else
            ' Used whenever the agenda explorer is not active. Nothing is added if the OU tree
            ' explorer does not exist.
            If Not Me.OUTreeExplorer Is Nothing Then
                Dim customColumns As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
                If Me.OUTreeExplorer.ExplorerViewId > 0 Then
                    customColumns = Fundamentals.Model.Explorers.ExplorerColumnDescriptor.LoadByExplorerViewId(Common.MyApplication.Provider, Me.OUTreeExplorer.ExplorerViewId)
                    If Not customColumns Is Nothing Then
                        customColumns.Insert(0, ExplorerColumnDescriptor.CreateNodeTypeSortingColumn(Common.MyApplication.Provider, SortMode.DESC)) 'vsak element na OU je lahko mapa (vrstica 4), kar pomeni da ne bi bilo urejeno. Prisili da ostanejo mape na zacetku ne glede na ostale vrstice.
                    End If
                End If

                Dim OrgItem As HierarchyItem = OrganizationItem.LoadById(My.MyApplication.Provider, documentId, itemType, GartaNiaDate.GetLocalOffsetHoursSummer(), GartaNiaDate.GetLocalOffsetHoursWinter(), Me.OUTreeExplorer.ExplorerViewId, My.Application.Culture.DateTimeFormat.ShortDatePattern, My.Application.Culture.DateTimeFormat.LongTimePattern, My.Application.Culture.Name, False)
                CType(OrgItem, OrganizationItem).CustomColumns = customColumns
                ' Converted with this explorer's Resolution and ExplorerTypeEnum.OUTreeExplorer,
                ' the same type the agenda branch passes, before being appended.
                Me.OUTreeExplorer.OUItemList.Add(UserInterface.OU.OUItem.ConvertItemToOUItem(OrgItem, Me.OUTreeExplorer.Resolution, ExplorerTypeEnum.OUTreeExplorer, Nothing))
            End If
        End If
    End Sub

End Class
End Namespace
