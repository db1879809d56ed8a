' Gathers explorer-form behaviour for the survey check, the server feature ad, the view bar
' toggle, the daily mail grid, the document preview style buttons and the PDF commands. Most PDF
' handlers follow one shape: they check view permission on the current OUItem, build an
' ActionModel.DocumentAction with a Job, wrap it in ActionModel.Action and call Execute. View bar
' state is held in three places: ViewTabIsPined, ViewBarIsShown and the ViewBar's own Visible
' flag. FavouriteTabsHolder's top margin and the toggle icon are kept in step with that state. The
' daily mail explorer is created once, then reused and refreshed against the tree node that is
' currently selected.
Imports System.ComponentModel
Imports System.IO

Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar.Rendering
Imports DevComponents.AdvTree
Imports GartaNia.Client.ExtensionMethods
Imports GartaNia.Client.UserInterface

Imports GartaNia.Client.CommonFunctions
Imports GartaNia.Client.Session
Imports GartaNia.Client.Common
Imports GartaNia.Client.ContentHelper
Imports GartaNia.Client.WebServiceCalls
Imports GartaNia.Client.DocumentEvents
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.ClientInterfaces
Imports GartaNia.Client.UserInterface.Document
Imports GartaNia.Fundamentals.Model.Objects
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.Security.Encryption
Imports GartaNia.Fundamentals.Model.LicenseManager
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports System.Windows.Forms

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits BaseClasses.FormBase


    ''' <summary>
    ''' Asks the license service for a survey, keyed by customer name, a SHA-1 hash of the license
    ''' database name and the user's language. The survey opens in a SurveyForm only when IsShown
    ''' returns False for its SurveyId. The form and the log call use the provider returned by
    ''' Clone, not MyApplication.Provider itself.
    ''' </summary>
    Private Sub CheckSurvey()
        Dim ClonedProvider = MyApplication.Provider.Clone()
        ' The outer Try catches anything thrown after the clone, so a survey or logging problem
        ' never reaches the caller.
        Try
            Dim surveyStr As String

            Dim sha1 = System.Security.Cryptography.SHA1.Create()
            ' Only the hash bytes are sent, never the database name itself; ASCII encoding turns
            ' any non-ASCII character into a question mark before hashing.
            Dim byteHash = sha1.ComputeHash(System.Text.Encoding.ASCII.GetBytes(My.Application.License.DataBaseName.ToCharArray()))

            Dim customerName = My.Application.License.CustomerName
            Dim languageId = My.MyApplication.Provider.CurrentUser.Language
            Try
                surveyStr = MyApplication.LicenseServiceClient.GetSurvey(customerName, byteHash, languageId)
                ' An empty or Nothing reply skips both parsing and showing.
                If Not String.IsNullOrEmpty(surveyStr) Then
                    Dim survey = Fundamentals.Model.LicenseManager.Survey.FromXmlString(MyApplication.Provider, surveyStr)
                    If Not Fundamentals.Model.LicenseManager.Survey.IsShown(ClonedProvider, survey.SurveyId) Then
                        ' Show is non-modal, so CheckSurvey returns while the form stays open.
                        Dim surveyForm As New SurveyForm(survey, ClonedProvider)
                        surveyForm.Show()
                    End If
                End If
            Catch ex As Exception
                ' The log text lists the customer, the service URL, the language, the database
                ' name and, when available, the product version. It ends with the full exception
                ' text. Any failure while building or sending this text is ignored.
                Try

                    Dim exceptionStr = "Exception in method CheckSurvey:" + vbNewLine
                    exceptionStr += String.Format("CustomerName: {0}", customerName) + vbNewLine
                    exceptionStr += String.Format("LicenseServerUrl: {0}", MyApplication.LicenseServiceUrl) + vbNewLine

                    exceptionStr += String.Format("LanguageId: {0}", languageId) + vbNewLine
                    exceptionStr += String.Format("DataBaseName: {0}", My.Application.License.DataBaseName) + vbNewLine

                    ' ProductVersion can be Nothing or empty when the assembly carries no version
                    ' resource, and then that line is left out.
                    Dim ClientVersionStr = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).ProductVersion
                    If Not String.IsNullOrEmpty(ClientVersionStr) Then
                        exceptionStr += String.Format("ClientVersionStr: {0}", ClientVersionStr) + vbNewLine
                    End If
                    exceptionStr += ex.ToString()

                    Model.Log.LogException.LogFromClient(ClonedProvider, exceptionStr, False)
                Catch exLogException As Exception
                End Try

            End Try
        Catch ex As Exception
        End Try

    End Sub

    Private Sub ShowServerAd()
        ' The ad path runs only when the first root node of OUTree is selected and the
        ' organization button is checked. CustomStart also needs the idshowserverfeaturesad
        ' permission, but CheckOperationSystem runs whatever the permission.
        If Me.OUTree.Nodes(0).IsSelected AndAlso Me.OrganizationButtonItem.Checked Then
            If CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.[Function].idshowserverfeaturesad) Then
                CustomStart()
            End If
            CheckOperationSystem()
        End If
    End Sub

    ''' <summary>
    ''' Takes the ad control out of the document area if it is there, hides it and sets the field to
    ''' Nothing. After that, a later call finds Nothing and does nothing.
    ''' </summary>
    Private Sub HideServerAd(feature As Integer)
        If ServerFeatureAdControl IsNot Nothing Then
            If Me.DocumentAreaTableLayoutPanel.Controls.Contains(ServerFeatureAdControl) Then
                Me.DocumentAreaTableLayoutPanel.Controls.Remove(ServerFeatureAdControl)

            End If
            ServerFeatureAdControl.Visible = False
            ServerFeatureAdControl = Nothing
        End If

    End Sub

    Private Sub buttonChangeStyle_Click(sender As Object, e As EventArgs) Handles buttonChangeStyle.Click
        ' Closing goes through MyApplication.CloseFeatureAd, the same call that HideViewBar makes.
        MyApplication.CloseFeatureAd()
    End Sub

    ''' <summary>
    ''' When the daily mail node is selected, the view bar toggle and all view buttons are hidden.
    ''' Otherwise the file and document view buttons show except on the general archive node or the
    ''' IsDnoObjectWithoutParentRootNodeSelected node, and they are enabled only while shown and
    ''' while favourites is not selected. The preview button stays hidden in both branches.
    ''' </summary>
    Private Sub CheckViewPanelButtons()
        If OUTree.IsDailyMailNodeSelected Then
            Me.ShowHideViewBarPictureBox.Visible = False
            Me.FileViewButtonItem.Visible = False
            Me.DocumentViewButtonItem.Visible = False
            Me.ManageTabsButtonItem.Visible = False
            CustomExplorerViewButton.Visible = False
            DocumentPreviewButtonItem.Visible = False

        Else
            Me.ShowHideViewBarPictureBox.Visible = True
            DocumentPreviewButtonItem.Visible = False


            Me.FileViewButtonItem.Visible = Not OUTree.IsGeneralArchiveNodeSelected AndAlso Not OUTree.IsDnoObjectWithoutParentRootNodeSelected
            Me.DocumentViewButtonItem.Visible = Not OUTree.IsGeneralArchiveNodeSelected AndAlso Not OUTree.IsDnoObjectWithoutParentRootNodeSelected
            Me.FileViewButtonItem.Enabled = Me.FileViewButtonItem.Visible AndAlso Not IsFavouritesNodeSelected()
            Me.DocumentViewButtonItem.Enabled = Me.DocumentViewButtonItem.Visible AndAlso Not IsFavouritesNodeSelected()
            Me.ManageTabsButtonItem.Visible = True

            ' In this branch the custom explorer view button is left to
            ' CheckCustomExplorerViewButton_ViewBarRefresh, while the daily mail branch hides it
            ' directly.
            CheckCustomExplorerViewButton_ViewBarRefresh()
        End If
    End Sub

    Public Sub RefreshDailyMailGrid()
        ' Does nothing while the form is closing, so the grid is not rebuilt during shutdown.
        If IsBeingClosed Then
            Exit Sub
        End If

        ' On first use the explorer is created, its splitter is seeded from user preferences, and
        ' drag-drop and mouse-down redirection are wired up. Later calls only retarget the
        ' existing explorer to the selected tree node.
        If DailyMailExplorer Is Nothing Then
            DailyMailExplorer = New OU.DailyMailExplorer(OUTree.SelectedNodeBase, OUTree.SelectedNode, OUTree)
            ' A negative stored position counts as unset and keeps the control's default: -1
            ' leaves it alone, while 250 applies 250.
            If MyApplication.ApplicationUserPreferences.DailyMailSplitterPosition >= 0 Then
                DailyMailExplorer.SplitterPosition = MyApplication.ApplicationUserPreferences.DailyMailSplitterPosition
            End If

            DailyMailExplorer.SplitterExpanded = MyApplication.ApplicationUserPreferences.DailyMailSplitterExpanded
            DailyMailExplorer.AllowDrop = True
            ' Handlers are added only when the explorer is created, so repeated refreshes never
            ' attach them twice.
            AddHandler DailyMailExplorer.DragDrop, AddressOf Controls_DragDrop
            AddHandler DailyMailExplorer.DragEnter, AddressOf Controls_DragEnter
            SubscribeAllControlsToRedirectMouseDown(DailyMailExplorer)

        Else
            DailyMailExplorer.OUTreeNode = OUTree.SelectedNode
            DailyMailExplorer.AllowDrop = True
            DailyMailExplorer.Node = OUTree.SelectedNodeBase
        End If

        ' The scroll position is read before any refresh so that it can be restored afterwards.
        Dim firstVisibleIndex As Integer = DailyMailExplorer.MainGrid.FirstDisplayedScrollingRowIndex
        DailyMailExplorer.Dock = DockStyle.Fill

        Dim dailyMailCondition As New IExplorerManager.IsOfExpectedType(Function(control As Control) TypeOf (control) Is OU.DailyMailExplorer)
        ' Looks for an already hosted DailyMailExplorer in the document area, matching by type and
        ' by type name.
        Dim oldDailyMailExplorer As Control = FindOnDocumentArea(dailyMailCondition, GetType(OU.DailyMailExplorer).Name)


        'Try to find explorer on document area
        If oldDailyMailExplorer IsNot Nothing Then
            ' A hosted explorer is refreshed in place. CanGenerateEvent is False during the node
            ' change, the refresh, the hide and the show, and is set back to True at the end.
            Dim ExplorerControl = CType(oldDailyMailExplorer, OU.DailyMailExplorer)
            ExplorerControl.CanGenerateEvent = False
            ExplorerControl.Node = OUTree.SelectedNodeBase
            ExplorerControl.RefreshGrid(True, True)
            HideExplorerInDocumentArea(oldDailyMailExplorer)
            ExplorerControl.Show()
            ExplorerControl.CanGenerateEvent = True

        Else
            ' A new explorer is first added to the document area and passed through
            ' HideExplorerInDocumentArea. It is then shown, refreshed with a first argument of
            ' False, and left with no selected row.
            AddExplorerToDocumentArea(DailyMailExplorer)
            HideExplorerInDocumentArea(DailyMailExplorer)
            DailyMailExplorer.CanGenerateEvent = False
            DailyMailExplorer.Show()
            DailyMailExplorer.RefreshGrid(False, True)
            DailyMailExplorer.MainGrid.ClearSelection()
            DailyMailExplorer.CanGenerateEvent = True
        End If

        ' The position is restored only when the saved index is above 0, still below the new row
        ' count, and that row is not on screen. For example, index 40 with 30 rows after the
        ' refresh is skipped, while index 12 with 30 rows and row 12 off-screen scrolls row 12
        ' back to the top.
        If firstVisibleIndex > 0 AndAlso firstVisibleIndex < DailyMailExplorer.MainGrid.RowCount AndAlso Not DailyMailExplorer.MainGrid.Rows(firstVisibleIndex).Displayed Then
            DailyMailExplorer.MainGrid.FirstDisplayedScrollingRowIndex = firstVisibleIndex
        End If

        ' The view bar follows the ViewBarIsShown flag, not its current Visible state.
        If ViewBarIsShown Then
            ViewBar.Visible = True
        Else
            ViewBar.Visible = False
        End If


    End Sub

    Private Sub CheckPreviewButtons()
        Select Case MyApplication.ApplicationUserPreferences.CurrentPreviewStyle
            Case ApplicationUserPreferences.PreviewStyle.NoPreview

            Case ApplicationUserPreferences.PreviewStyle.HorizontalPreview

            Case ApplicationUserPreferences.PreviewStyle.VerticalPreview

        End Select

        CheckDocumentPreviewButtons()

    End Sub

    ''' <summary>
    ''' Keeps the two preview toggle buttons mutually exclusive, based on the stored style. Document
    ''' checks the document button and Properties checks the properties button; any other value
    ''' leaves both as they were. Before that, the preview button is hidden and the view bar
    ''' repainted.
    ''' </summary>
    Private Sub CheckDocumentPreviewButtons()
        Me.DocumentPreviewButtonItem.Visible = False
        Me.ViewBar.Refresh()
        Select Case MyApplication.ApplicationUserPreferences.CurrentDocumentPreviewStyle
            Case ApplicationUserPreferences.DocumentPreviewStyle.Document
                Me.DocumentPreviewPropertiesButtonItem.Checked = False
                Me.DocumentPreviewDocumentButtonItem.Checked = True

            Case ApplicationUserPreferences.DocumentPreviewStyle.Properties
                Me.DocumentPreviewPropertiesButtonItem.Checked = True
                Me.DocumentPreviewDocumentButtonItem.Checked = False

        End Select
    End Sub

    Private Sub DocumentPreviewDocumentButtonItem_Click(sender As Object, e As EventArgs) Handles DocumentPreviewDocumentButtonItem.Click
        ' The choice is stored in preferences first. The selected item is then re-shown only when
        ' it is a Document or a Conversation, so the preview picks up the new style. Or evaluates
        ' both comparisons, which is harmless here because SelectedItem has already been checked
        ' for Nothing.
        MyApplication.ApplicationUserPreferences.CurrentDocumentPreviewStyle = ApplicationUserPreferences.DocumentPreviewStyle.Document
        If CurrentOUTreeExplorer IsNot Nothing AndAlso CurrentOUTreeExplorer.SelectedItem IsNot Nothing AndAlso (CurrentOUTreeExplorer.SelectedItem.Type = NodeType.Document Or CurrentOUTreeExplorer.SelectedItem.Type = NodeType.Conversation) Then
            CurrentOUTreeExplorer.ShowDocument()
        End If
        CheckDocumentPreviewButtons()
    End Sub

    Private Sub DocumentPreviewPropertiesButtonItem_Click(sender As Object, e As EventArgs) Handles DocumentPreviewPropertiesButtonItem.Click
        ' Same sequence as the document button, but with the Properties style.
        MyApplication.ApplicationUserPreferences.CurrentDocumentPreviewStyle = ApplicationUserPreferences.DocumentPreviewStyle.Properties
        If CurrentOUTreeExplorer IsNot Nothing AndAlso CurrentOUTreeExplorer.SelectedItem IsNot Nothing AndAlso (CurrentOUTreeExplorer.SelectedItem.Type = NodeType.Document Or CurrentOUTreeExplorer.SelectedItem.Type = NodeType.Conversation) Then
            CurrentOUTreeExplorer.ShowDocument()
        End If

        CheckDocumentPreviewButtons()
    End Sub

    Private Sub ClearAllPreviewThreads()

        ' Asks every explorer returned by ExplorerManager, plus the start-up page if it exists, to
        ' clear its shared preview thread. A Nothing or empty list goes straight to the start-up
        ' page.
        Dim allExplorers As List(Of ExplorerBase) = Common.MyApplication.ExplorerManager.GetAllExplorers()
        If allExplorers IsNot Nothing AndAlso allExplorers.Count > 0 Then
            For Each explorer As ExplorerBase In allExplorers
                explorer.Preview_ClearSharedThread()
            Next
        End If

        If StartUpPage IsNot Nothing Then
            StartUpPage.Preview_ClearSharedThread()

        End If

    End Sub

    ''' <summary>
    ''' These Friend wrappers forward to the cache holders in Functions, so code in the assembly can
    ''' clear the flow type lists through the form.
    ''' </summary>
    Friend Sub ClearCacheDocumentFlowTypeList()
        Functions.DocumentFlowTypeCache.ClearCacheDocumentFlowTypeList()
    End Sub

    Friend Sub ClearCacheDocumentFlowResponseTypeList()
        Functions.DocumentFlowResponseTypeCache.ClearCacheDocumentFlowResponseTypeList()
    End Sub

    Public Sub HideViewBar()

        ' A pinned view tab blocks hiding altogether. Otherwise the favourites strip's top margin
        ' drops to 0, the toggle shows the add icon, the bar and ViewBarIsShown both become False,
        ' and any feature ad is closed.
        If Not ViewTabIsPined Then
            If FavouriteTabsHolder IsNot Nothing Then
                FavouriteTabsHolder.Margin = New Padding(FavouriteTabsHolder.Margin.Left, 0, FavouriteTabsHolder.Margin.Right, FavouriteTabsHolder.Margin.Bottom)
            End If
            ShowHideViewBarPictureBox.Image = Global.GartaNia.Client.My.Resources.Resources.serviceAdd_16x16
            Me.ViewBar.Visible = False
            ViewBarIsShown = False

            MyApplication.CloseFeatureAd()
        End If

    End Sub

    ''' <summary>
    ''' Reverses HideViewBar: top margin 3, remove icon, bar and flag set to True. It ignores
    ''' ViewTabIsPined and does not reopen the ad.
    ''' </summary>
    Public Sub ShowViewBar()
        If FavouriteTabsHolder IsNot Nothing Then
            FavouriteTabsHolder.Margin = New Padding(FavouriteTabsHolder.Margin.Left, 3, FavouriteTabsHolder.Margin.Right, FavouriteTabsHolder.Margin.Bottom)
        End If
        ShowHideViewBarPictureBox.Image = Global.GartaNia.Client.My.Resources.Resources.serviceRemove_16x16
        Me.ViewBar.Visible = True
        ViewBarIsShown = True
    End Sub

    Private Sub ShowHideViewBarPictureBox_Click(sender As Object, e As EventArgs) Handles ShowHideViewBarPictureBox.Click
        ' The direction is chosen from ViewBar.Visible, not from ViewBarIsShown.
        If ViewBar.Visible Then
            HideViewBar()
        Else
            ShowViewBar()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the margin and icon from the bar's actual visibility without touching
    ''' ViewBarIsShown. Visible gives margin 3 with the remove icon, and hidden gives margin 0 with
    ''' the add icon, the same values that ShowViewBar and HideViewBar set.
    ''' </summary>
    Private Sub SetShowHideViewBarPictureBoxPicture()
        If ViewBar.Visible Then
            If FavouriteTabsHolder IsNot Nothing Then
                FavouriteTabsHolder.Margin = New Padding(FavouriteTabsHolder.Margin.Left, 3, FavouriteTabsHolder.Margin.Right, FavouriteTabsHolder.Margin.Bottom)
            End If
            ShowHideViewBarPictureBox.Image = Global.GartaNia.Client.My.Resources.Resources.serviceRemove_16x16
        Else
            If FavouriteTabsHolder IsNot Nothing Then
                FavouriteTabsHolder.Margin = New Padding(FavouriteTabsHolder.Margin.Left, 0, FavouriteTabsHolder.Margin.Right, FavouriteTabsHolder.Margin.Bottom)
            End If
            ShowHideViewBarPictureBox.Image = Global.GartaNia.Client.My.Resources.Resources.serviceAdd_16x16

        End If

    End Sub

    Private Sub ShowHideViewBarPictureBox_MouseHover(sender As Object, e As EventArgs) Handles ShowHideViewBarPictureBox.MouseHover
        ' A tooltip is built only while none exists, so repeated hover events do not stack
        ' instances. It is shown at once only when the label text is non-empty.
        If SuperToolTip Is Nothing Then
            SuperToolTip = New DevComponents.DotNetBar.SuperTooltip()
            SuperToolTip.TooltipDuration = 20
            SuperToolTip.DefaultFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            SuperToolTip.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo()
            SuperToolTip.DefaultTooltipSettings.BodyText = Label.GetLabel("@FilterOptionsTabsColumnViewsManagementHere")
            SuperToolTip.PositionBelowControl = False
            SuperToolTip.SetSuperTooltip(CType(sender, PictureBox), SuperToolTip.DefaultTooltipSettings)
            If SuperToolTip.DefaultTooltipSettings.BodyText.Length > 0 Then
                SuperToolTip.CheckTooltipPosition = False
                SuperToolTip.ShowTooltip(sender)
            End If

        End If
    End Sub

    Private Sub ShowHideViewBarPictureBox_MouseLeave(sender As Object, e As EventArgs) Handles ShowHideViewBarPictureBox.MouseLeave
        ' The tooltip is hidden and detached from the picture box before it is disposed. The font
        ' created in the hover handler is taken out first and disposed separately. Resetting the
        ' field lets the next hover build a fresh tooltip.
        If SuperToolTip IsNot Nothing Then
            SuperToolTip.HideTooltip()
            SuperToolTip.SetSuperTooltip(CType(sender, PictureBox), Nothing)
            Dim tooltipFont As System.Drawing.Font = SuperToolTip.DefaultFont
            SuperToolTip.Dispose()
            If tooltipFont IsNot Nothing Then
                tooltipFont.Dispose()
            End If
            SuperToolTip = Nothing
        End If
    End Sub


    Private Sub AlertNotificationsButtonItem_PopupContainerLoad(sender As Object, e As EventArgs) Handles AlertNotificationsButtonItem.PopupContainerLoad

        ' On every popup open, the shared AlertNotificationContainer is refreshed, placed in the
        ' popup on a white background at the client origin, and the popup is sized to fit it.
        ' Unload removes it again, and the next Load adds it back.
        Dim containerControl As PopupContainerControl = CType(Me.AlertNotificationsButtonItem, PopupItem).PopupContainerControl
        containerControl.BackColor = Color.White
        AlertNotificationContainer.RefreshNotifications()

        containerControl.Controls.Add(AlertNotificationContainer)
        AlertNotificationContainer.Location = containerControl.ClientRectangle.Location
        containerControl.ClientSize = AlertNotificationContainer.Size
        ReloadAndUpdateAlertsInfo()
    End Sub


    Private Sub AlertNotificationsButtonItem_PopupContainerUnload(sender As Object, e As EventArgs) Handles AlertNotificationsButtonItem.PopupContainerUnload
        ' Detaching the container here is what lets the next Load add it to the popup again.
        Dim containerControl As PopupContainerControl = CType(Me.AlertNotificationsButtonItem, PopupItem).PopupContainerControl
        containerControl.Controls.Remove(AlertNotificationContainer)
    End Sub

    Private Sub TreePanel_Repaint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles OrganizationPanel.Paint
        ' On a 200 by 500 panel the rectangle spans 0 to 202 by 0 to 500. Its right and bottom
        ' edges fall outside the 0 to 199 by 0 to 499 pixel area, so only the top and left white
        ' lines are drawn.
        Using pn As Pen = New Pen(Color.White)
            e.Graphics.DrawRectangle(pn, 0, 0, Me.OrganizationPanel.Width + 2, Me.OrganizationPanel.Height)
        End Using
    End Sub

    'PDF
    Private Sub ShowAsPdfButtonItem_Click(sender As Object, e As EventArgs) Handles ShowAsPdfButtonItem.Click
        ' Needs view permission on the form's OUItem, and the check uses OUItem even when several
        ' items are selected. With a multi-selection the job is ViewMultipleAsPdf and the items
        ' come from the explorer. Otherwise the handler goes on only when the explorer's selected
        ' item is an OUItem with the same Id, and then uses ViewAsPdf for that Id. Any mismatch,
        ' or a selection that is not an OUItem, returns silently.
        Dim hasRead As Boolean = False
        Dim hasEditRead As Boolean = False

        If Not HasViewPermissions(OUItem, CommonFunctions.DocumentPermission(OUItem.Id), hasRead, hasEditRead) Then
            Me.MsgBox(Label.GetLabel("@general_nopermissionsviewselecteddocument"))
            Exit Sub
        End If

        Dim docAction As New ActionModel.DocumentAction()
        If ExporerMultipleSelectionExist Then
            docAction.Job = Fundamentals.Enums.Job.ViewMultipleAsPdf
            docAction.Explorer = CurrentExplorer
            docAction.OpenerType = ActionModel.Action.OpenerType.Explorer

        Else

            Dim selectedItem = MyApplication.ExplorerManager.GetSelectedItem()
            If selectedItem IsNot Nothing AndAlso TypeOf selectedItem Is OU.OUItem Then
                Dim selectedId As Integer = CType(selectedItem, OU.OUItem).Id
                If selectedId = OUItem.Id Then
                    docAction.Job = Fundamentals.Enums.Job.ViewAsPdf
                    docAction.Id = OUItem.Id


                Else
                    Exit Sub
                End If

            Else
                Exit Sub

            End If

        End If

        Dim action As New ActionModel.Action(docAction)
        action.Execute()
    End Sub

    'Create PDF
    Private Sub CopyAsPdfButtonItem_Click(sender As Object, e As EventArgs) Handles CopyAsPdfButtonItem.Click
        ' Same gate and selection rules as the view handler. For a single item, CopyAsPdf also
        ' carries the explorer, name, parent id, parent type and type of OUItem.
        Dim hasRead As Boolean = False
        Dim hasEditRead As Boolean = False
        If Not HasViewPermissions(OUItem, CommonFunctions.DocumentPermission(OUItem.Id), hasRead, hasEditRead) Then
            Me.MsgBox(Label.GetLabel("@general_nopermissionsviewselecteddocument"))
            Exit Sub
        End If

        Dim docAction As New ActionModel.DocumentAction()
        If ExporerMultipleSelectionExist Then
            docAction.Job = Fundamentals.Enums.Job.CopyMultipleAsPdf
            docAction.Explorer = CurrentExplorer
            docAction.OpenerType = ActionModel.Action.OpenerType.Explorer
        Else
            Dim selectedItem = MyApplication.ExplorerManager.GetSelectedItem()
            If selectedItem IsNot Nothing AndAlso TypeOf selectedItem Is OU.OUItem Then
                Dim selectedId As Integer = CType(selectedItem, OU.OUItem).Id
                If selectedId = OUItem.Id Then
                    docAction.Job = Fundamentals.Enums.Job.CopyAsPdf
                    docAction.Explorer = CurrentExplorer
                    docAction.Id = Me.OUItem.Id
                    docAction.Name = Me.OUItem.ItemName
                    docAction.ParentId = Me.OUItem.ParentId
                    docAction.ParentType = Me.OUItem.ParentType
                    docAction.Type = Me.OUItem.Type

                Else

                    Exit Sub

                End If

            Else
                Exit Sub
            End If
        End If

        Dim action As New ActionModel.Action(docAction)
        action.Execute()
    End Sub

    'Create PDF /A
    Private Sub PublishAsPdfButtonItem_Click(sender As Object, e As EventArgs) Handles ConvertToPdfButtonItem.Click
        'convert it here as this call can be from multiple explorers
        Dim convertProgress As New App.RunningProcess(Label.GetLabel("@General_GartaNiaIsWorking"), Nothing, True)
        ' Unlike the other PDF handlers, this one has no view-permission check and ignores
        ' multi-selection, so it converts only OUItem. The explorer is captured before progress
        ' starts, so the refresh goes to the explorer that was current at the click. Finally ends
        ' the progress only if it is still running, which also covers the case where Execute
        ' throws.
        Try
            Dim explorer As BaseClasses.ExplorerBase = Me.CurrentExplorer
            convertProgress.StartProgress(False)

            Dim docAction As New ActionModel.DocumentAction()
            docAction.Job = Fundamentals.Enums.Job.ConvertToPdfa
            docAction.Id = Me.OUItem.Id

            Dim result = New ActionModel.Action(docAction).Execute()
            ' The item is refreshed as a Document only when Execute returns DialogResult.OK and an
            ' explorer was current; any other result leaves the list unchanged.
            If result = System.Windows.Forms.DialogResult.OK AndAlso explorer IsNot Nothing Then

                explorer.RefreshItem(Me.OUItem.Id, Fundamentals.Enums.NodeType.Document, False)
            End If
        Finally
            If convertProgress.IsProgressRunning Then
                convertProgress.EndProgress()
            End If

        End Try

    End Sub

    'Combine documents
    Private Sub CombinePdfButtonItem_Click(sender As Object, e As EventArgs) Handles CombinePdfButtonItem.Click

        ' Permission is checked on OUItem, but no Id is set on this action. It receives only this
        ' form, the Explorer opener type and the current explorer.
        Dim hasRead As Boolean = False
        Dim hasEditRead As Boolean = False

        If Not HasViewPermissions(OUItem, CommonFunctions.DocumentPermission(OUItem.Id), hasRead, hasEditRead) Then
            Me.MsgBox(Label.GetLabel("@general_nopermissionsviewselecteddocument"))
            Exit Sub
        End If

        Dim docAction As New ActionModel.DocumentAction(Me)
        docAction.Job = Fundamentals.Enums.Job.CombineDocuments

        docAction.OpenerType = ActionModel.Action.OpenerType.Explorer
        docAction.Explorer = CurrentExplorer

        Dim action As ActionModel.Action = New ActionModel.Action(docAction)
        action.Execute()

    End Sub

    Private Sub PdfUAButtonItem_Click(sender As Object, e As EventArgs) Handles PdfUAButtonItem.Click

        ' Same permission gate as CombineDocuments. The ToPdfUA action, however, also carries the
        ' document from OUItem.GetDocument, its Id and a fixed Document node type, whatever
        ' OUItem.Type is.
        Dim hasRead As Boolean = False
        Dim hasEditRead As Boolean = False

        If Not HasViewPermissions(OUItem, CommonFunctions.DocumentPermission(OUItem.Id), hasRead, hasEditRead) Then
            Me.MsgBox(Label.GetLabel("@general_nopermissionsviewselecteddocument"))
            Exit Sub
        End If


        Dim docAction As New ActionModel.DocumentAction(Me)
        docAction.Job = Fundamentals.Enums.Job.ToPdfUA

        docAction.OpenerType = ActionModel.Action.OpenerType.Explorer
        docAction.Explorer = CurrentExplorer

        docAction.Document = Me.OUItem.GetDocument()
        docAction.Id = Me.OUItem.Id
        docAction.Type = NodeType.Document

        Dim action As ActionModel.Action = New ActionModel.Action(docAction)
        action.Execute()

    End Sub

End Class
End Namespace
