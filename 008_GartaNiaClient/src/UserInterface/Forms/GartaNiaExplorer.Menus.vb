' Menu, search-panel, window-activation and selection handlers for the main explorer form. The
' search panel is taken from ParentFileControl and hosted in SearchPanelEx, and the OU tree
' explorer grid is built lazily on the first search. The daily mail view is hidden when a search
' completes and shown again when results are cleared. Tool forms open one per type name,
' administration and menu-builder pages open as named tabs, and documents open in modal hosts. The
' Shown handler runs the start-up sequence and sets ExplorerWasShown, which the Activated handler
' reads, while several one-shot flags are cleared once used.
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface.Designer
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model

Imports System.Runtime.InteropServices
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.ServerPluginItems
Imports GartaNia.Client.UserInterface.BaseClasses
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports Microsoft.WindowsAPICodePack.Shell
Imports GartaNia.Client.UserInterface.Forms.FileProperties
Imports GartaNia.Fundamentals.Model.Flex
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Client.UserInterface.Dialogs
Imports GartaNia.Fundamentals.Model.Extensions
Imports GartaNia.Client.UserInterface.SharingSettings
Imports GartaNia.Client.UserInterface.Forms.ExternalPublish
Imports GartaNia.Fundamentals.Interfaces

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IMessageFilter
    Implements IHiddableForm
    Implements IHotKeysDefinable

#Region "Shared Functions"

    Public Sub PlaceSearchControls()
        ' Connects the file control to the explorer's crumb bar, view bar, back/forward control
        ' and OU tree before its search panel is borrowed, so searches can drive those controls.
        With ParentFileControl
            .CrumbBarInstance = ExplorerTreeViewPathSelector
            .ExplorerViewBarInstance = ViewBar
            .BackForwardNavigationInstance = BackForwardNavigationControl
            .OUTreeInstance = OUTree
        End With

        SearchPanelEx.Visible = True
        ' The panel belongs to ParentFileControl but is re-parented into SearchPanelEx. A repeated
        ' call finds it already there and only makes it visible again.
        TransferedParentFileControlSearchPanel = ParentFileControl.GetSearchPanel

        If SearchPanelEx.Contains(TransferedParentFileControlSearchPanel) Then
            TransferedParentFileControlSearchPanel.Visible = True
        Else
            SearchPanelEx.Controls.Add(TransferedParentFileControlSearchPanel)
            ' The margin is set only on the first placement. Later calls leave it as it is.
            SearchPanelEx.Margin = New Padding(3, 5, 1, 1)
        End If

        TransferedParentFileControlSearchPanel.Visible = True
        TransferedParentFileControlSearchPanel.Location = New Point(0, 0)
        ' Docking right pins the borrowed panel to the right edge whatever its earlier location,
        ' and Update repaints it at once.
        TransferedParentFileControlSearchPanel.Dock = DockStyle.Right
        TransferedParentFileControlSearchPanel.Update()

        ' Loading runs with True here; the first search runs it again with False once the grid
        ' exists.
        ParentFileControl.LoadCalls(True)
    End Sub

    Private Sub ParentFileControl_SearchCalled() Handles ParentFileControl.SearchCalledEvent
        ' The grid explorer is created only on the first search. Later searches skip this block
        ' and only reattach the panel-shown event.
        If OUTreeExplorer Is Nothing Then

            If OUTree IsNot Nothing AndAlso OUTree.Nodes.Count > 0 Then
                ' The grid is rooted at the first top-level OU node. With an empty tree no grid is
                ' created, yet LoadCalls(False) still runs, and the next search tries again.
                CreateOuTreeExplorer(OUTree.Nodes(0), Nothing)
            End If

            ParentFileControl.LoadCalls(False)

        End If

        ParentFileControl.AssignePanelShownEvent()

    End Sub


    Private Sub ParentFileControl_ShowAllDocumentsChanged() Handles ParentFileControl.ShowAllDocumentsChanged
        ' This requires OUTreeExplorer to exist, which a search with a non-empty OU tree ensures.
        If OUTreeExplorer Is Nothing Then
            Return
        End If
        ' The flag is copied before the refresh so the grid reloads with the new show-all setting
        ' and an unfiltered favourites list.
        OUTreeExplorer.ShowAllDocumentsInCase = ParentFileControl.ShowAllDocuments
        OUTreeExplorer.RefreshGrid(True, True, FavouritesListFilter.All, False)
    End Sub

    Public Function IsDailyMailNodeSelected() As Boolean
        ' True only when the selected node's tag is a VirtualNode of the DailyMail type. No
        ' selection, no tag or any other tag type gives False.
        If OUTree.SelectedNode IsNot Nothing AndAlso OUTree.SelectedNode.Tag IsNot Nothing AndAlso
               TypeOf (OUTree.SelectedNode.Tag) Is VirtualNode AndAlso
               DirectCast(OUTree.SelectedNode.Tag, VirtualNode).VirtualNodeType = VirtualNodeType.DailyMail Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub ParentFileControl_CleanSearchResultsAction() Handles ParentFileControl.CleanSearchResultsEvent
        ' Pairs with SearchCompleteAction: clearing the results brings back the daily mail view
        ' that a finished search hid, and reselects its node so the tree matches the view.
        If IsDailyMailNodeSelected() Then
            If DailyMailExplorer IsNot Nothing Then
                DailyMailExplorer.Visible = True
                DailyMailExplorer.Show()
                OUTree.SelectDailyMailNode()
                DailyMailExplorer.Update()
                DailyMailExplorer.UpdateExplorerView()
            End If
        End If
    End Sub

    Private Sub SearchCompleteAction(showVB As Boolean) Handles ParentFileControl.SearchCompleteEvent
        ' When the daily mail node is selected, the daily mail view is hidden so the search
        ' results can be seen. The handler does nothing for any other node.
        If IsDailyMailNodeSelected() Then
            If DailyMailExplorer.Visible Then
                DailyMailExplorer.Visible = False
            End If
        End If
    End Sub

    Public Sub AddExternalPublishControl()

        ' The filter view is built and added to the navigation pane once. Any later call finds it
        ' already set and returns without change.
        If ExternalPublishFilter Is Nothing Then

            ExternalPublishFilter = New FilterView
            ExternalPublishFilter.Dock = System.Windows.Forms.DockStyle.Fill
            ExternalPublishFilter.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            ExternalPublishFilter.Location = New System.Drawing.Point(0, 0)
            ExternalPublishFilter.Margin = New System.Windows.Forms.Padding(0)
            ExternalPublishFilter.Name = "ExternalPublishFilter"
            ExternalPublishFilter.Size = New System.Drawing.Size(300, 522)
            ExternalPublishFilter.TabIndex = 0


            EPNavigationPanePanel.Controls.Add(ExternalPublishFilter)
        End If

    End Sub

#Region "To be tested"

    Private Sub GartaNiaExplorer_Move(sender As Object, e As EventArgs) Handles Me.Move
        ' Closes any feature ad balloon each time the form moves. Those balloons are placed over
        ' controls by the Shown handler.
        MyApplication.CloseFeatureAd()
    End Sub

    Private Sub ConfigurBackStage()
        ' The back-stage tab is shown or hidden according to the value the administration panel
        ' returns from its own configuration.
        SuperTabItem3.Visible = AdministrationPanel.ConfigurBackStage()
    End Sub

    Private Sub AppCommandGoToUrl_Executed(sender As System.Object, e As System.EventArgs) Handles AppCommandGoToUrl.Executed
        ' The start menu is collapsed before the command runs. The command parameter must be a
        ' string, which is handed to the shell to open; any other type only shows the message.
        StartButton.Expanded = False
        Dim source As DevComponents.DotNetBar.ICommandSource = TryCast(sender, DevComponents.DotNetBar.ICommandSource)
        If TypeOf source.CommandParameter Is String Then
            System.Diagnostics.Process.Start(CStr(source.CommandParameter))
        Else
            MessageBoxEx.Show("This command must have CommandParameter set to the URL you want to navigate to.")
        End If
    End Sub


#End Region

#Region "Class Handling"

    Public Sub Reload()
        ' Runs the form's load handler again with Nothing for both sender and event args, so that
        ' handler must not depend on either.
        GartaNiaExplorer_Load(Nothing, Nothing)
    End Sub

#End Region

#Region "Menu"

    Private Sub NotHiddableTasksForOnLoad()
        CheckCommandLine()
    End Sub

    Private Sub DisableButtonItemsOnLoad()
        JournalDeleteButtonItem.Enabled = False
    End Sub

    Private Sub CustomSendToClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The button's Tag must hold a CustomSendTo. Mailto items export as mail and Folder items
        ' export to a folder, each passing the item serialized as XML. Any other item type does
        ' nothing.
        Dim customSendObject As CustomSendTo = DirectCast(CType(sender, ButtonItem).Tag, CustomSendTo)
        If customSendObject.Type = CustomSendTo.ItemType.Mailto Then
            SaveDocument(Job.ExportDocumentMail, DirectCast(CType(sender, ButtonItem).Tag, CustomSendTo).ToXmlString)
        ElseIf customSendObject.Type = CustomSendTo.ItemType.Folder Then
            SaveDocument(Job.ExportDocumentFolder, DirectCast(CType(sender, ButtonItem).Tag, CustomSendTo).ToXmlString)
        End If
    End Sub

    Private Sub TemplatesButtonItem_Click() Handles AdministrationPanel.TemplatesButtonItemClick
        Dim explorerForm As TemplateExplorerForm = New TemplateExplorerForm
        OpenForm(explorerForm)
    End Sub

    Private Sub SetUpButtonItem_Click() Handles AdministrationPanel.SetUpButtonItemClick
        Dim administrationForm As AdministrationExplorer = New AdministrationExplorer
        OpenForm(administrationForm)

    End Sub

    ''' <summary>
    ''' Unlike the other tool forms, this manager opens modally, skips the one-per-type check and
    ''' the open-forms list, and is disposed when its dialog closes.
    ''' </summary>
    Private Sub HDManagerButtonItem_Click() Handles AdministrationPanel.HDManagerButtonItemClick
        HidePreviewForm()
        Using managerForm As HDManagerForm = New HDManagerForm
            managerForm.ShowDialog()
        End Using
    End Sub

    Private Sub OpenForm(FormToOpen As Form)

        ' Example: clicking Set Up while an AdministrationExplorer is open restores the open
        ' window. The new instance passed in from the click handler is dropped.
        HidePreviewForm()
        For Each openedForm As Form In My.Application.OpenForms
            ' Forms are matched by short type name, not by full name or instance. Only one form
            ' per type name is opened. If one is already open, it is restored and FormToOpen is
            ' never shown or added to GartaNiaOpenForms.
            If openedForm.GetType.Name = FormToOpen.GetType.Name Then
                ' The existing form is activated, brought to front and taken out of minimized or
                ' maximized state to normal size.
                openedForm.Activate()
                openedForm.BringToFront()
                openedForm.WindowState = FormWindowState.Normal
                Return
            End If
        Next
        ' The closed handler only reactivates the explorer. Removal from GartaNiaOpenForms is left
        ' to FormClosedHandler, which is not attached here.
        AddHandler FormToOpen.FormClosed, AddressOf FormToOpen_Closed
        MyApplication.GartaNiaOpenForms.Add(FormToOpen)
        FormToOpen.Show()

    End Sub

    Public Sub FormToOpen_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Returns focus to the explorer once a tool form opened by OpenForm closes.
        Activate()
        BringToFront()
    End Sub

    ''' <summary>
    ''' Removes the closed form from the application's open-forms list if it is there. A form not in
    ''' the list is ignored.
    ''' </summary>
    Friend Sub FormClosedHandler(sender As Object, e As FormClosedEventArgs)
        If MyApplication.GartaNiaOpenForms.Contains(CType(sender, Form)) Then
            MyApplication.GartaNiaOpenForms.Remove(CType(sender, Form))
        End If
    End Sub

    Public Shared Function GetForm(ByVal name As String) As Form
        ' The type name comparison ignores case, and the first match wins. If no open form
        ' matches, the function returns Nothing.
        For Each f As Form In My.Application.OpenForms
            If f.GetType.Name.ToLower = name.ToLower Then
                Return f
            End If
        Next
    End Function

    Private Sub FormDesignerButtonItem_Click() Handles AdministrationPanel.FormDesignerButtonItemClick

        Dim formsExplorerform As New MetaFormsExplorerForm
        OpenForm(formsExplorerform)

    End Sub

    Friend Function FindDocumentAdministration(controlName As String) As Control
        ' Searches every open AdministrationExplorer for a tab with this exact name and returns
        ' the first control hosted in it. A tab whose page holds no controls is skipped, and
        ' Nothing is returned when nothing matches.
        For Each openedForm As Form In My.Application.OpenForms
            If TypeOf openedForm Is AdministrationExplorer Then
                For Each ti As TabItem In DirectCast(openedForm, AdministrationExplorer).AdministrationTabControl.Tabs
                    If ti.Name = controlName AndAlso ti.AttachedControl.Controls.Count > 0 Then
                        Return ti.AttachedControl.Controls(0)
                    End If
                Next
            End If
        Next
        Return Nothing
    End Function

    Friend Sub OpenDocumentAdministration(ByRef controlName As String, ByVal innerControl As Control, ByRef controlLabel As String)
        ' Only the first open AdministrationExplorer is used, because of the Exit For below. With
        ' no administration window open, innerControl is never placed anywhere.
        For Each openedForm As Form In My.Application.OpenForms
            If TypeOf openedForm Is AdministrationExplorer Then
                Dim addItem As Boolean = False
                For Each ti As TabItem In DirectCast(openedForm, AdministrationExplorer).AdministrationTabControl.Tabs
                    If ti.Name = controlName Then
                        addItem = True
                        DirectCast(openedForm, AdministrationExplorer).AdministrationTabControl.SelectedTab = ti
                        ' An existing tab with the same name is only selected. The new
                        ' innerControl is not added, so each name keeps a single tab.
                        Exit Sub
                    End If
                Next
                ' The tab loop leaves the sub on a match, so reaching this point means no tab
                ' carried controlName.
                If Not addItem Then
                    With DirectCast(openedForm, AdministrationExplorer).AdministrationTabControl
                        Dim controlTitle As String = controlLabel
                        Dim newTab As TabItem = .CreateTab(controlTitle)
                        ' The tab is selected and focused before it is named and filled. The name
                        ' set below is what the duplicate check above and
                        ' FindDocumentAdministration match on later.
                        .Refresh()
                        .SelectedTab = newTab
                        .Focus()
                        newTab.Name = controlName
                        newTab.Text = controlTitle
                        innerControl.Dock = System.Windows.Forms.DockStyle.Fill
                        newTab.AttachedControl.Controls.Add(innerControl)
                        ' Object documents get focus on their first field and then raise their
                        ' load-complete event, after the control is docked in the tab. Any other
                        ' control just receives focus.
                        If TypeOf innerControl Is GartaNiaObjectDocumentBase Then
                            Dim objectDoc As GartaNiaObjectDocumentBase = CType(innerControl, GartaNiaObjectDocumentBase)
                            objectDoc.SetFocusOnFirstControl()
                            objectDoc.RaiseFormLoadComplete()
                        Else
                            innerControl.Focus()
                        End If
                    End With
                End If
                Exit For
            End If
        Next
    End Sub

    Friend Sub OpenDocumentMenuBuilder(ByRef controlName As String, ByVal innerControl As Control, ByRef controlLabel As String)
        ' Same tab logic as the administration variant, but without an Exit For, so the loop
        ' continues through every open MenuBuilder. A matching tab in any of them still ends the
        ' sub.
        For Each openedForm As Form In My.Application.OpenForms
            If TypeOf openedForm Is MenuBuilder Then
                Dim addItem As Boolean = False
                For Each ti As TabItem In DirectCast(openedForm, MenuBuilder).MenuBuilderTabControl.Tabs
                    If ti.Name = controlName Then
                        addItem = True
                        DirectCast(openedForm, MenuBuilder).MenuBuilderTabControl.SelectedTab = ti
                        Exit Sub
                    End If
                Next
                If Not addItem Then
                    With DirectCast(openedForm, MenuBuilder).MenuBuilderTabControl
                        Dim controlTitle As String = controlLabel
                        Dim newTab As TabItem = .CreateTab(controlTitle)
                        .Refresh()
                        .SelectedTab = newTab
                        .Focus()
                        newTab.Name = controlName
                        newTab.Text = controlTitle
                        innerControl.Dock = System.Windows.Forms.DockStyle.Fill
                        newTab.AttachedControl.Controls.Add(innerControl)
                        innerControl.Focus()
                    End With
                End If
            End If
        Next
    End Sub

    Friend Function OpenDocument(ByRef controlName As String, ByVal innerControl As DocumentBase, ByRef controlLabel As String, Optional ownerForm As Form = Nothing) As DialogResult

        ' Hides the preview before showing the modal host. The owner defaults to this explorer,
        ' the title is the label followed by the application name, and the host is disposed once
        ' the dialog closes. The dialog's result is returned.
        CommonFunctions.HidePreviewForm()
        Dim documentHost As New DocumentBaseHost
        If ownerForm Is Nothing Then
            ownerForm = Me
        End If

        documentHost.GUID = controlName
        documentHost.Text = controlLabel & ApplicationNames.GetFormTitleApplicationName
        documentHost.InnerControl = innerControl
        Dim result As DialogResult = documentHost.ShowDialog(ownerForm)
        documentHost.Dispose()
        Return result

    End Function

    Friend Function OpenGartaniaObjectDocument(ByRef controlName As String, ByVal innerControl As GartaNiaObjectDocumentBase, ByRef controlLabel As String, Optional ownerForm As Form = Nothing) As DialogResult

        Try
            CommonFunctions.HidePreviewForm()
            Dim documentHost As New DocumentBaseHost
            If ownerForm Is Nothing Then
                ownerForm = Me
            End If
            ' Only a form designer opened in Design mode gets a taskbar entry and an icon. The
            ' explorer's window is then restored and pushed to the foreground without being
            ' activated.
            If innerControl IsNot Nothing AndAlso TypeOf innerControl Is FileFormDesign AndAlso DirectCast(innerControl, FileFormDesign).TypeOpenForm = NewModelFormDesignBase.OpenFormMode.Design Then
                documentHost.ShowIcon = True
                documentHost.ShowInTaskbar = True
                Me.UpdateGartaNiaWindowState(False, True)
            End If
            documentHost.GUID = controlName
            documentHost.Text = controlLabel & ApplicationNames.GetFormTitleApplicationName
            documentHost.InnerControl = innerControl
            Dim result As DialogResult = documentHost.ShowDialog(ownerForm)
            documentHost.Dispose()
            Return result

        Catch ex As Exception
            ' Any exception ends the function without reaching a Return, so the caller receives
            ' the default DialogResult, which is None.
            ex.ToString()
        End Try

    End Function

    Private Sub UpdateGartaNiaWindowState(Optional activateGartaNiaForm As Boolean = False, Optional updateForegroundWindow As Boolean = False)

        ' Bringing to front and activating happen both before and after the window command, and
        ' only when activateGartaNiaForm is True.
        If activateGartaNiaForm Then
            Me.BringToFront()
            Me.Activate()
        End If

        ' Maximized passes 3 and the other two states both pass 1, so a minimized explorer gets
        ' the same command as a normal one.
        Select Case Me.WindowState
            Case FormWindowState.Maximized
                FormBase.ShowWindow(Me.Handle.ToInt32(), 3)
            Case FormWindowState.Minimized
                FormBase.ShowWindow(Me.Handle.ToInt32(), 1)
            Case FormWindowState.Normal
                FormBase.ShowWindow(Me.Handle.ToInt32(), 1)
        End Select

        If updateForegroundWindow Then
            ' Requests the foreground for this window even when it is not activated, which
            ' OpenGartaniaObjectDocument relies on.
            FormBase.SetForegroundWindow(Me.Handle.ToInt32())
        End If

        If activateGartaNiaForm Then
            Me.BringToFront()
            Me.Activate()
        End If

    End Sub

    Public Sub SuspendSearchPanelLayout()
        ' Hides the file control and the search filter's container, and calls Update so the change
        ' is painted at once. ResumeSearchPanelLayout undoes both, so calls must be paired.
        If ParentFileControl IsNot Nothing Then
            ParentFileControl.Visible = False
            ParentFileControl.Update()
        End If

        If SearchFilterFlowControl IsNot Nothing AndAlso SearchFilterFlowControl.Parent IsNot Nothing Then
            SearchFilterFlowControl.Parent.Visible = False
            SearchFilterFlowControl.Parent.Update()
        End If
    End Sub

    Public Sub ResumeSearchPanelLayout()
        If ParentFileControl IsNot Nothing Then
            ParentFileControl.Visible = True
            ParentFileControl.Update()
        End If

        If SearchFilterFlowControl IsNot Nothing AndAlso SearchFilterFlowControl.Parent IsNot Nothing Then
            SearchFilterFlowControl.Parent.Visible = True
            SearchFilterFlowControl.Parent.Update()
        End If
    End Sub

#End Region

#End Region

#Region "Activated / Shown"

    Private Sub GartaNiaExplorer_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        'order is important

        If Not My.Application.SecurityLoginNeeded Then

            ' Registers this form as the application's current explorer. The Shown handler
            ' compares against this reference to decide whether to run its full start-up sequence.
            My.Application.GartaNiaExplorer = Me

            ' When openDNOinSameClient is set but the explorer has not been shown yet, neither
            ' branch runs, because the ElseIf needs OpenDNOinSameClient to be False. Setting
            ' My.Application.GartaNiaExplorer first lets the code that follows see this form as
            ' the current explorer.
            If openDNOinSameClient AndAlso ExplorerWasShown Then
                If activateTemplateExplorer Then
                    BringTemplateExplorerToFront()
                End If
            ElseIf (Me.OpenDNOinSameClient = False And My.Application.DocumentByDNO_IsTemplate = True) Then
                BringTemplateExplorerToFront()
            End If

        End If

    End Sub

    Private Sub GartaNiaExplorer_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Style_FixButtonStyles()

        ' A hidden main form, or an explorer that is not the registered one, only starts the
        ' background workers. ExplorerWasShown then stays False, so the Activated handler's first
        ' branch never runs for it.
        If My.Application.IsMainFormHidden OrElse Not Object.ReferenceEquals(Me, My.Application.GartaNiaExplorer) Then
            'enable desktop alerts
            AlertWorkerStart()
            DesktopAlertsWorkerStart()
            GartaniaDriveWorkerStart()
            Exit Sub
        End If

        Try
            If Not DoNotActivateExplorer Then
                ' The explorer is activated only when the template explorer is not going to be
                ' raised, so it does not cover that window. DoNotActivateExplorer skips this once
                ' and is then cleared.
                UpdateGartaNiaWindowState(Not activateTemplateExplorer, True)
            End If
            DoNotActivateExplorer = False
        Catch ex As Exception
        End Try

        Try
            If IsFirstInstance AndAlso Not IsDisposed Then
                ' fixes initial search panel issue (extension for searching)
                Refresh()
            End If

            ' Errors from the refresh and from clearing TopMost are swallowed so the rest of
            ' start-up still runs.
            TopMost = False
        Catch ex As Exception
        End Try

        ' bring the Templates Explorer to front, if necessary

        If activateTemplateExplorer Then
            BringTemplateExplorerToFront()
        End If

        FocusGridAfterOpeningDno()

        ' One-shot: if the shared-properties host is showing, the explorer goes behind it. The
        ' flag is cleared whether or not the host was visible.
        If activateSharedPropertyForm Then
            If MyApplication.DocumentMultipleBaseHostWithoutCreateNew IsNot Nothing AndAlso
                       MyApplication.DocumentMultipleBaseHostWithoutCreateNew.Visible = True Then
                SendToBack()
                MyApplication.DocumentMultipleBaseHostWithoutCreateNew.BringToFront()
            End If
            activateSharedPropertyForm = False
        End If

        ' The colour scheme is applied with a flag telling whether a Style key was given on the
        ' command line.
        ChangeColorScheme(ColorScheme, My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.Style, CommandLines))

        Invalidate()

        ' The survey check is skipped while a survey form is already open.
        If My.MyApplication.ExistsOpenedSurveyForm = False Then
            CheckSurvey()
        End If

        ShowServerAd()

        ' The start-page feature ads appear only when the favourites holder is visible at MRU
        ' position 0 and the start page exists. Each ad also needs its target control to be
        ' displayed.
        If FavouriteTabsHolder IsNot Nothing AndAlso FavouriteTabsHolder.Visible AndAlso FavouriteTabsHolder.MRUPosition = 0 AndAlso Me.StartUpPage IsNot Nothing Then
            If Me.StartUpPage.ViewButton_Documents.Displayed Then
                MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.Carousel_Viewbuttons_Documents, Me.StartUpPage.ViewButton_Documents, MyApplication.ExplorerManager.GetGartaniaExplorerForm)
            End If
            If Me.StartUpPage.PreviewPanelButtonItem.Displayed Then
                MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.Preview_Panel_item, Me.StartUpPage.PreviewPanelButtonItem, MyApplication.ExplorerManager.GetGartaniaExplorerForm)

                If Me.StartUpPage.PreviewPanelButtonItem.Displayed AndAlso Me.StartUpPage.MostRecentlyUsedFile.Files IsNot Nothing AndAlso Me.StartUpPage.MostRecentlyUsedFile.Files.Count > 0 Then

                    ' The ad is anchored to a 1x1 rectangle 20 pixels right and 40 down from the
                    ' recently-used list's top-left in screen coordinates. If the list's top-left
                    ' is at screen point (100, 200), the anchor is at (120, 240).
                    Dim fileNodePosition As Point = Me.StartUpPage.MostRecentlyUsedFile.PointToScreen(New Point(20, 40))
                    Dim fileRectangle As New Rectangle(fileNodePosition.X, fileNodePosition.Y, 1, 1)
                    MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.Last_used_elements, fileRectangle, MyApplication.ExplorerManager.GetGartaniaExplorerForm)
                End If
            End If

        End If

        If SigningRibbonTabItem IsNot Nothing AndAlso SigningRibbonTabItem.Visible Then
            MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.Signing_Ribbon_TabItem, Me.SigningRibbonTabItem, MyApplication.ExplorerManager.GetGartaniaExplorerForm)
        End If

        If OneDriveRibbonTabItem IsNot Nothing AndAlso OneDriveRibbonTabItem.Visible Then
            MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.OneDrive_Ribbon_TabItem, Me.OneDriveRibbonTabItem, MyApplication.ExplorerManager.GetGartaniaExplorerForm)
        End If

        MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.Settings_UserBalloon, ButtonUserBasicSettings, Me)
        MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.Sign_Out_UserBalloon, ButtonUserBasicSettings, Me)

        MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.Change_style, buttonChangeStyle, Me)

        MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.Lock_View_Bar, Me.ShowHideViewBarPictureBox, Me)

        MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.Show_Version, Me.VersionsButtonItem, Me)

        ' The workers start at the end of a full start-up, and ExplorerWasShown is set last so the
        ' Activated handler treats the explorer as shown only after everything above has run.
        AlertWorkerStart()
        DesktopAlertsWorkerStart()
        GartaniaDriveWorkerStart()
        ExplorerWasShown = True
    End Sub

    Private Sub FocusGridAfterOpeningDno()
        ' Only the first available target in this order receives focus: OU tree, grid explorer,
        ' media explorer, task list, contact groups, agenda. The two OU flags are one-shot and
        ' cleared once used.
        If Me.FocusOuTree AndAlso OUTree IsNot Nothing Then
            OUTree.Focus()
            FocusOuTree = False
        Else
            If FocusOUTreeExplorer AndAlso OUTreeExplorer IsNot Nothing Then
                OUTreeExplorer.Focus()
                FocusOUTreeExplorer = False
            Else
                If Me.MediaExplorer IsNot Nothing AndAlso Me.MediaExplorer.Visible Then
                    Me.MediaExplorer.FocusSelection()
                Else
                    If TaskList IsNot Nothing AndAlso TaskList.Visible Then
                        TaskList.Focus()
                        TaskList.TaskDataGridView.Focus()
                    Else
                        If ContactGroupExplorer IsNot Nothing AndAlso ContactGroupExplorer.Visible Then
                            ContactGroupExplorer.Focus()
                        Else
                            If Me.AgendaExplorer IsNot Nothing AndAlso Me.AgendaExplorer.Visible Then
                                Me.AgendaExplorer.Focus()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "Selected Rows"

    Private Sub FillCollection()

        ' The collection is rebuilt from scratch on each call. When no grid explorer exists it is
        ' left empty.
        ClearCollection()

        If OUTreeExplorer IsNot Nothing Then
            For Each gridRow As DataGridViewRow In OUTreeExplorer.OUTreeExplorerDataGridView.SelectedRows

                Dim row As New GartaNiaExplorer.SelectedRow
                ' Each grid row's index is used to look up the item in the binding source, so grid
                ' rows must line up with binding-source positions. The row index is also stored
                ' next to the item's id and type.
                row.Id = DirectCast(OUTreeExplorer.OUItemListBindingSource.Item(gridRow.Index), OUItem).Id
                row.Type = DirectCast(OUTreeExplorer.OUItemListBindingSource.Item(gridRow.Index), OUItem).Type
                row.Index = gridRow.Index
                SelectedRowsCollection.Add(row)
            Next

        End If

    End Sub

    Private Sub ClearCollection()

        SelectedRowsCollection.Clear()

    End Sub

#End Region

End Class
End Namespace
