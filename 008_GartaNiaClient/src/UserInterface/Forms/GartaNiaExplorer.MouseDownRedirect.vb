' Partial form code for the main explorer window that routes keyboard and mouse input and holds
' small selection helpers. The hotkey handler turns the selected file items into document-open
' actions for either certified or revision versions and reports, per item id, whether that action
' returned OK. Mouse-down redirection hooks MouseDown on descendant controls (apart from a lazily
' built stop list of panels) and re-raises each press on the form in form coordinates, so
' GartaNiaExplorer_MouseDown can pass the extra mouse buttons to back/forward navigation. Document
' preview controls created later are hooked through their DocumentPreviewControlAdded events. The
' remaining members check the ribbon tab and editor focus, open the front page, dispatch
' copy/cut/paste and collapse tree folders.
Imports GartaNia.Client.GartaNiaRibbonButton

Imports GartaNia.Client.UserInterface.StartUp
Imports GartaNia.Client.UserInterface.Favourite
Imports GartaNia.Client.UserInterface.Administration.ImportXML
Imports ApplicationContext
Imports GartaNia.Client.UserInterface.ActionPanes
Imports GartaNia.Client.UserInterface.BaseClasses
Imports DevComponents.AdvTree
Imports GartaNia.Client.UserInterface.TimeRegistration
Imports GartaNia.Client.UserInterface.Administration
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.Objects
Imports GartaNia.Fundamentals.Model.HotKeys
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Client.UserInterface.DocumentPreview
Imports GartaNia.Client.UI.GartaniaTreeView
Imports DevComponents.DotNetBar
Imports GartaNia.Client.ActionModel
Imports GartaNia.Fundamentals.Enums.CommonEnums
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface.Actions
Imports GartaNia.Client.UserInterface.Calendar
Imports GartaNia.Client.UserInterface.Tasks
Imports GartaNia.Client.UserInterface.OU
Imports CommonEnums
Imports SigningEnums
Imports GartaNia.Client.UserInterface.OneDrive

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase

    ''' <summary>
    ''' Returns a map from file item id to whether its version action returned DialogResult.OK. The
    ''' map is empty when the action is not a version hotkey, the tab is wrong, the tree has focus
    ''' with a node selected, or no File items are selected.
    ''' </summary>
    Private Function HotKeyDown_Document_Model_ShowSpecificVersion(sender As Object, e As KeyEventArgs, hotKeyAction As HotKey.HotKeyAction) As Dictionary(Of Integer, Boolean)
        Dim returnValue As New Dictionary(Of Integer, Boolean)
        Try
            Select Case hotKeyAction
                Case HotKey.HotKeyAction.ShowDocumentCertifiedVersions, HotKey.HotKeyAction.ShowDocumentRevisionVersions


                    ' Only tab value 0 or MediaTabItem lets the hotkey act. Any other tab returns
                    ' the empty map.
                    Dim selectedTab As RibbonTabEnumItem = Me.GetRibbonTabEnumItemByMainRibbonSelectedTab()
                    If selectedTab <> 0 AndAlso selectedTab <> RibbonTabEnumItem.MediaTabItem Then
                        Return returnValue
                    End If
                    ' When the focused tree has a selected node, the tree selection takes
                    ' precedence, so this handler does nothing.
                    If OUTree IsNot Nothing AndAlso OUTree.Visible AndAlso OUTree.Focused Then
                        If OUTree.SelectedNode IsNot Nothing Then
                            Return returnValue
                        End If
                    End If

                    ' Two passes follow: first keep only items whose TableId is File, then filter
                    ' those by node type, ids and versions.
                    Dim oUItems As List(Of OU.OUItem) = GetSelectedOUItems()
                    If oUItems IsNot Nothing AndAlso oUItems.Count > 0 Then
                        Dim fileItems As List(Of OU.OUItem) = Nothing

                        For Each selectedItem In oUItems
                            If selectedItem IsNot Nothing Then
                                If selectedItem.TableId = GartaNia.Fundamentals.Enums.TableId.File Then
                                    If fileItems Is Nothing Then
                                        fileItems = New List(Of OU.OUItem)
                                    End If
                                    fileItems.Add(selectedItem)
                                End If
                            End If
                        Next
                        If fileItems Is Nothing OrElse fileItems.Count = 0 Then Return returnValue
                        For Each fileItem In fileItems

                            If fileItem IsNot Nothing Then
                                If fileItem.Type = GartaNia.Fundamentals.Enums.NodeType.File Or fileItem.Type = GartaNia.Fundamentals.Enums.NodeType.Template Then
                                    If fileItem.FileId > 0 Then
                                        If fileItem.Id > 0 Then
                                            ' Every item that passes the type and id checks is
                                            ' entered as False before the version and permission
                                            ' checks. Skipped items therefore still appear in the
                                            ' result. Example: two files under
                                            ' ShowDocumentCertifiedVersions, one with MajorVersion
                                            ' 0, give {firstId: False, secondId: True} if the
                                            ' second action returns OK.
                                            If Not returnValue.ContainsKey(fileItem.Id) Then
                                                returnValue.Add(fileItem.Id, False)
                                            End If


                                            ' Continue For here moves on to the next file item,
                                            ' leaving its entry False. Certified needs
                                            ' MajorVersion above 0 and revisions need MinorVersion
                                            ' above 0.
                                            Select Case hotKeyAction
                                                Case HotKey.HotKeyAction.ShowDocumentCertifiedVersions
                                                    If fileItem.MajorVersion <= 0 Then Continue For
                                                Case HotKey.HotKeyAction.ShowDocumentRevisionVersions
                                                    If fileItem.MinorVersion <= 0 Then Continue For
                                            End Select
                                            If hotKeyAction = HotKey.HotKeyAction.ShowDocumentRevisionVersions Then
                                                If fileItem.MajorVersion = 0 AndAlso fileItem.MinorVersion = 0 Then
                                                    Continue For
                                                End If
                                                ' Revisions also need Display_DocRevisions or
                                                ' ViewDocumentHistory permission on the file. A
                                                ' shortcut item passes without either permission
                                                ' when IgnorePermissionsForShortcuts is set.
                                                If fileItem.MinorVersion > 0 AndAlso Not (PermissionCashe.HasPermission(fileItem.Id, GartaNia.Fundamentals.Enums.TableId.File, GartaNia.Fundamentals.Enums.Function.Display_DocRevisions) OrElse PermissionCashe.HasPermission(fileItem.Id, GartaNia.Fundamentals.Enums.TableId.File, GartaNia.Fundamentals.Enums.Function.ViewDocumentHistory) OrElse (fileItem.IsShortCut AndAlso IgnorePermissionsForShortcuts)) Then
                                                    Continue For
                                                End If
                                            End If

                                            ' A new action is built for each file, so several
                                            ' selected files open one after another, each through
                                            ' its own Action.Execute call.
                                            Dim documentAction As ActionBase = New DocumentAction(Nothing)
                                            documentAction.Job = Global.GartaNia.Fundamentals.Enums.Job.Open
                                            ' The version kind travels to DocumentAction only as a
                                            ' string tag: "2" for certified and "1" for revision.
                                            Select Case hotKeyAction
                                                Case HotKey.HotKeyAction.ShowDocumentCertifiedVersions
                                                    documentAction.UserDefinedTag = (2).ToString()
                                                Case HotKey.HotKeyAction.ShowDocumentRevisionVersions
                                                    documentAction.UserDefinedTag = (1).ToString()
                                            End Select
                                            documentAction.Id = fileItem.Id
                                            documentAction.Type = fileItem.Type
                                            documentAction.Name = fileItem.Title
                                            documentAction.Title = fileItem.Title
                                            documentAction.ParentId = fileItem.ParentId
                                            documentAction.ParentType = fileItem.ParentType
                                            documentAction.HasShortcut = fileItem.HasShortcut
                                            documentAction.IsShortcut = fileItem.IsShortCut
                                            documentAction.CertifiedBySigning = New Nullable(Of SigningEnums.SigningType)(fileItem.CertifiedBySigning)
                                            ' Only an OK dialog result turns the entry True.
                                            ' Cancel or any other result leaves it False.
                                            If New Action(documentAction).Execute() = System.Windows.Forms.DialogResult.OK Then
                                                If returnValue.ContainsKey(fileItem.Id) Then
                                                    returnValue(fileItem.Id) = True
                                                End If
                                            End If

                                        End If

                                    End If


                                End If
                            End If

                        Next
                    End If

            End Select

            Return returnValue
        Catch ex As Exception
            ' On an exception the map is returned as filled so far, so earlier files keep their
            ' True/False values and later files are missing.
            Return returnValue
        End Try

    End Function




    ''' <summary>
    ''' Reacts only to XButton1 and XButton2. These presses arrive here directly or, from hooked
    ''' child controls, through RedirectMouseMove.
    ''' </summary>
    Private Sub GartaNiaExplorer_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        If e IsNot Nothing AndAlso ((CBool(e.Button = MouseButtons.XButton1) = True) Or (CBool(e.Button = MouseButtons.XButton2) = True)) Then
            ' Forwards only when IsSelectedAnyOrganisationTab holds (organisation, media or
            ' recycle bin tab) and the navigation control is visible and enabled. Presses on other
            ' tabs are dropped.
            If Me.IsSelectedAnyOrganisationTab = True AndAlso Me.BackForwardNavigationControl IsNot Nothing AndAlso Me.BackForwardNavigationControl.Visible AndAlso Me.BackForwardNavigationControl.Enabled AndAlso (((CBool(e.Button = MouseButtons.XButton1) = True) Or (CBool(e.Button = MouseButtons.XButton2) = True))) Then
                Me.BackForwardNavigationControl.OnMainFormMouseDown(sender, e)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Built once on first access from the panel fields as they are at that moment. Contains
    ''' compares control references, so a listed panel and its whole subtree are never hooked,
    ''' because the recursion stops at it.
    ''' </summary>
    Private ReadOnly Property MouseDownRedirectStopList As List(Of Control)
        Get
            If _MouseDownRedirectStopList Is Nothing Then
                _MouseDownRedirectStopList = New List(Of Control)
                _MouseDownRedirectStopList.Add(Me.SearchLayoutPanel)
                _MouseDownRedirectStopList.Add(Me.JournalPanel)
                _MouseDownRedirectStopList.Add(Me.TaskPanel)
                _MouseDownRedirectStopList.Add(Me.MailListPanel)
                _MouseDownRedirectStopList.Add(Me.AddressBookPanel)
                _MouseDownRedirectStopList.Add(Me.AgendaPanel)
                _MouseDownRedirectStopList.Add(Me.SigningPanel)
                _MouseDownRedirectStopList.Add(Me.OneDrivePanel)
                _MouseDownRedirectStopList.Add(Me.DigitalPostPanel)
                _MouseDownRedirectStopList.Add(Me.EPNavigationPanePanel)
                _MouseDownRedirectStopList.Add(Me.AddressRibbonPanel)
                _MouseDownRedirectStopList.Add(Me.TaxonomiRibbonPanel)
                _MouseDownRedirectStopList.Add(Me.SearchRibbonPanel)
                _MouseDownRedirectStopList.Add(Me.TaskRibbonPanel)
                _MouseDownRedirectStopList.Add(Me.AgendaRibbonPanel)
                _MouseDownRedirectStopList.Add(Me.SigningRibbonPanel)
                _MouseDownRedirectStopList.Add(Me.MailListRibbonPanel)
                _MouseDownRedirectStopList.Add(Me.EPRibbonPanel)
                _MouseDownRedirectStopList.Add(Me.OneDriveRibbonPanel)
                _MouseDownRedirectStopList.Add(Me.DigitalPostRibbonPanel)

            End If
            Return _MouseDownRedirectStopList
        End Get
    End Property
    ''' <summary>
    ''' Hooks MouseDown on the control and every descendant, so a click anywhere inside is raised
    ''' again on the form and reaches GartaNiaExplorer_MouseDown. Exceptions are swallowed, which
    ''' can leave a subtree partly subscribed.
    ''' </summary>
    Private Sub SubscribeAllControlsToRedirectMouseDown(parentControl As Control)


        Try
            ' The stop list is checked for the root as well, so passing a listed panel hooks
            ' nothing at all.
            If parentControl Is Nothing Then Return
            If MouseDownRedirectStopList IsNot Nothing AndAlso MouseDownRedirectStopList.Count > 0 Then
                If MouseDownRedirectStopList.Contains(parentControl) Then
                    Return
                End If
            End If




            ' sB only receives text while the debug file exists. Otherwise it stays empty and
            ' nothing is logged.
            Dim sB As New System.Text.StringBuilder()
            ' The form is not hooked because RedirectMouseMove calls the form's OnMouseDown, which
            ' raises the form's MouseDown. Hooking the form itself would re-enter that handler
            ' from its own event.
            If TypeOf parentControl Is GartaNiaExplorer = False Then 'We do not need to subscribe the form itself
                AddHandler parentControl.MouseDown, AddressOf RedirectMouseMove
            End If

            ' Recursion starts at level 0 for the root's direct children. The level only sets the
            ' log indentation.
            SubscribeAllControlsToRedirectMouseDown(parentControl, 0, sB)

            ' sB is non-empty only if the recursion logged at least one child, which means the
            ' debug file existed.
            If sB IsNot Nothing AndAlso String.IsNullOrEmpty(sB.ToString()) = False Then
                Dim parentCaption As String = String.Empty
                If String.IsNullOrEmpty(parentControl.Name) = False Then
                    parentCaption = String.Format("Name: {0}; - Type: {1} ", parentControl.Name, parentControl.GetType().FullName)
                Else
                    parentCaption = String.Format("Without name; - Type: {0} ", parentControl.GetType().FullName)
                End If
                ' The log entry is the root caption followed by the indented child tree collected
                ' in sB.
                General.Debug_CheckExistsDebugFileAndTrackToIt(vbCrLf & parentCaption & vbCrLf & sB.ToString(), "DEBUG_114463.txt")


            End If


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Holds the deepest recursion level reached while debug logging is on. It is only updated
    ''' inside that debug branch.
    ''' </summary>
    Private bt As Integer
    ''' <summary>
    ''' sB is shared by every level of the recursion. Each logged child is indented by level * 4
    ''' spaces, so a grandchild of the root (level 1) is indented 4 spaces.
    ''' </summary>
    Private Sub SubscribeAllControlsToRedirectMouseDown(parentControl As Control, level As Integer, ByRef sB As System.Text.StringBuilder)
        Try
            ' Leaf controls end the recursion here.
            If parentControl Is Nothing OrElse parentControl.Controls Is Nothing OrElse parentControl.Controls.Count = 0 Then
                Return
            End If

            For Each childControl As Control In parentControl.Controls
                If childControl IsNot Nothing Then
                    If MouseDownRedirectStopList IsNot Nothing AndAlso MouseDownRedirectStopList.Count > 0 Then
                        If MouseDownRedirectStopList.Contains(childControl) Then
                            Continue For
                        End If
                    End If

                    ' AddHandler does not check for an existing subscription. A control hooked
                    ' twice raises the form's MouseDown once per subscription.
                    AddHandler childControl.MouseDown, AddressOf RedirectMouseMove

                    ' The debug file check runs for every child, so logging switches on or off
                    ' without any code change.
                    If General.Debug_CheckExistsDebugFile("DEBUG_114463.txt") Then
                        If level > bt Then
                            bt = level
                        End If

                        Dim caption As String = String.Empty
                        If String.IsNullOrEmpty(childControl.Name) = False Then
                            caption = String.Format("Name: {0}; - Type: {1} ", childControl.Name, childControl.GetType().FullName)
                        Else
                            caption = String.Format("Without name; - Type: {0} ", childControl.GetType().FullName)
                        End If
                        sB.AppendLine(New String(" "c, level * 4) & caption)

                    End If


                    ' A child whose subtree contains no stop-listed panels is hooked together with
                    ' all its descendants.
                    If childControl.Controls IsNot Nothing AndAlso childControl.Controls.Count > 0 Then
                        SubscribeAllControlsToRedirectMouseDown(childControl, level + 1, sB)
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Converts the press from sender-relative coordinates to screen coordinates, then to form
    ''' client coordinates. For example, a click at (10,5) in a child whose client area starts at
    ''' form point (100,50) becomes (110,55). Button, clicks and delta are kept unchanged.
    ''' </summary>
    Private Sub RedirectMouseMove(sender As Object, e As MouseEventArgs)
        Dim p As New Point(e.X, e.Y)
        p = DirectCast(sender, Control).PointToScreen(p)
        Dim c_P As Point = Me.PointToClient(p)
        Dim newE As New System.Windows.Forms.MouseEventArgs(e.Button, e.Clicks, c_P.X, c_P.Y, e.Delta)
        ' Calling MyBase.OnMouseDown raises the form's MouseDown event, which
        ' GartaNiaExplorer_MouseDown handles.
        MyBase.OnMouseDown(newE)
    End Sub
    ''' <summary>
    ''' Preview controls are created after the initial subscription, so they are hooked when
    ''' StartUpPage or OUTreeExplorer reports adding one.
    ''' </summary>
    Private Sub OUTreeExplorer_DocumentPreviewControlAdded(documentPreviewControl As DocumentPreview.DocumentPreview) Handles StartUpPage.DocumentPreviewControlAdded, OUTreeExplorer.DocumentPreviewControlAdded
        If documentPreviewControl IsNot Nothing Then
            SubscribeAllControlsToRedirectMouseDown(documentPreviewControl)
        End If


    End Sub

    Private Sub SelectClipboardNode()
        ' Only the children of the first root node are searched, and OUTree must have at least one
        ' root node. If several clipboard nodes match, the last one stays selected.
        For Each oUNode As DevComponents.AdvTree.Node In OUTree.Nodes(0).Nodes
            If oUNode.Tag IsNot Nothing AndAlso TypeOf oUNode.Tag Is GartaNia.Fundamentals.Model.Nodes.VirtualNode AndAlso DirectCast(oUNode.Tag, GartaNia.Fundamentals.Model.Nodes.VirtualNode).VirtualNodeType = VirtualNodeType.Clipboard Then
                OUTree.SelectedNode = oUNode
            End If
        Next
    End Sub

    Private Function IsSelectedOrganisationOrMediaTab() As Boolean
        ' Tab value 0 is the organisation tab, as IsSelectedOrganisationTab shows. This variant
        ' also accepts the media tab.
        If Me.SelectedMainRibbonTab = 0 OrElse Me.SelectedMainRibbonTab = RibbonTabEnumItem.MediaTabItem Then
            Return True
        End If
        Return False
    End Function
    Private Function IsSelectedAnyOrganisationTab() As Boolean
        ' Widest of the three tab checks: organisation, media or recycle bin. Back/forward mouse
        ' navigation uses this one.
        If Me.SelectedMainRibbonTab = 0 OrElse Me.SelectedMainRibbonTab = RibbonTabEnumItem.MediaTabItem OrElse Me.SelectedMainRibbonTab = RibbonTabEnumItem.RecycleBinRibbonTabItem Then
            Return True
        End If
        Return False
    End Function
    Private Function IsSelectedOrganisationTab() As Boolean
        If Me.SelectedMainRibbonTab = 0 Then
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' The function name starts as False, so it returns False unless a branch below returns True.
    ''' Only the first visible view is checked, in this order: OUTreeExplorer, start-up page, media
    ''' explorer.
    ''' </summary>
    Private Function IsNameEditorShown() As Boolean
        IsNameEditorShown = False
        If CurrentOUTreeExplorer IsNot Nothing AndAlso CurrentOUTreeExplorer.Visible Then
            If CurrentOUTreeExplorer.NameCellEditor IsNot Nothing Then
                If CurrentOUTreeExplorer.NameCellEditor.Focused AndAlso CurrentOUTreeExplorer.NameCellEditor.Focused Then
                    Return True
                End If
            End If
        ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.Visible Then
            ' On the start-up page both most-recently-used lists are checked, file list first.
            If StartUpPage.MostRecentlyUsedFile.NameCellEditor IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedFile.NameCellEditor.Focused Then
                Return True
            ElseIf StartUpPage.MostRecentlyUsedDocument.NameCellEditor IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.NameCellEditor.Focused Then
                Return True
            End If
        ElseIf IsMediaExplorerSelected() Then
            If MediaExplorer.SelectedControl.NameCellEditor IsNot Nothing Then
                If MediaExplorer.SelectedControl.NameCellEditor.Focused Then
                    Return True
                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' Switches to the organisation tab if needed, then raises the organisation button click. After
    ''' that it selects the tree's root node and the favourites MRU page.
    ''' </summary>
    Private Sub ShowFrontPage()

        If Me.OrganisationTab.Checked = False Then
            Me.MainRibbon.SelectedRibbonTabItem = Me.OrganisationTab
            Me.OrganisationTab.Checked = True
            Me.MainRibbon.Refresh()
        End If
        Me.OrganizationButtonItem.RaiseClick()

        ' The root node is not selected while a modal form is open, and the tree must have at
        ' least one node.
        If Me.OUTree IsNot Nothing AndAlso Me.OUTree.Nodes IsNot Nothing AndAlso Me.OUTree.Nodes.Count > 0 AndAlso My.MyApplication.ExistsOpenModalForm() = False Then
            Me.OUTree.SelectedNode = Me.OUTree.Nodes(0)
        End If
        If Me.FavouriteTabsHolder IsNot Nothing AndAlso Me.FavouriteTabsHolder.Visible = True Then
            Me.FavouriteTabsHolder.SelectMruPage()
        End If


    End Sub
    ''' <summary>
    ''' Fills the copy/cut/paste action from the first matching source, in this order: media
    ''' explorer with selected items, daily mail, list explorer while the tree is unfocused, tree
    ''' node, project hierarchy, search results. If no source matches, the action still runs with
    ''' only Job and the tag set.
    ''' </summary>
    Private Sub PerformCCPaction(ByVal job As Job)
        ' While a tree cell is being edited, the shortcut does nothing here.
        If OUTree.IsCellEditing Then Exit Sub
        Dim ccpAction As ActionBase = New CopyCutPasteAction()
        ccpAction.Job = job
        If MediaExplorer IsNot Nothing AndAlso MediaExplorer.Visible AndAlso MediaExplorer.SelectedItemsCount > 0 Then
            ccpAction.Type = MediaExplorer.SelectedControl.OUItem.Type
            ccpAction.Explorer = MediaExplorer
        ElseIf IsDailyMailExplorerSelected() Then
            ccpAction.Type = OUItem.Type
            ccpAction.Explorer = DailyMailExplorer
        ElseIf OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.Visible AndAlso OUTree IsNot Nothing AndAlso OUTree.Focused = False AndAlso OUTreeExplorer.SelectedItems.Count > 0 Then
            ccpAction.Type = OUTreeExplorer.SelectedItem.Type
            ccpAction.Explorer = OUTreeExplorer
        ElseIf OUTree IsNot Nothing AndAlso OUTree.Visible AndAlso OUTree.SelectedNode IsNot Nothing Then
            ' The tree node's Tag must be a NodeBase. A folder node's Tag is further read as
            ' FileFolder to pick the explorer.
            ccpAction.Type = CType(OUTree.SelectedNode.Tag, GartaNia.Fundamentals.Model.Nodes.NodeBase).NodeType
            ccpAction.Id = CType(OUTree.SelectedNode.Tag, GartaNia.Fundamentals.Model.Nodes.NodeBase).Id
            ccpAction.Tree = OUTree
            ' A folder node of media type routes the action to MediaExplorer. Every other node
            ' uses OUTreeExplorer.
            If ccpAction.Type = GartaNia.Fundamentals.Enums.NodeType.Folder AndAlso (CType(OUTree.SelectedNode.Tag, GartaNia.Fundamentals.Model.Nodes.FileFolder).FolderType = GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Media) Then
                ccpAction.Explorer = MediaExplorer
            Else
                ccpAction.Explorer = OUTreeExplorer
            End If
        ElseIf IsHierarchyItemExplorerSelected AndAlso CurrentHierarchyItemExplorer.SelectedHierarchyItem IsNot Nothing AndAlso CurrentHierarchyItemExplorer.TypeLocateEn = HierarchyItemExplorer.TypeLocate.Project Then
            GetActionBaseFromABRelateProjectsExplorer(ccpAction)
        ElseIf _ListSearchResults IsNot Nothing AndAlso _ListSearchResults.Visible AndAlso _ListSearchResults.SelectedItem IsNot Nothing Then
            ' Search results take part only when their grid has focus; otherwise no action is run
            ' at all.
            If _ListSearchResults.GridIsFocused = False Then Exit Sub
            ccpAction.Type = _ListSearchResults.SelectedItem.Type

            ccpAction.Explorer = _ListSearchResults
        End If

        ' Every action built here carries the same tag string, whatever source supplied it.
        ccpAction.UserDefinedTag = "IsCCPUsingShortcuts"
        Dim actionRunner As Action = New Action(ccpAction)
        actionRunner.Execute()
    End Sub
    ''' <summary>
    ''' Needs a selected tree node. Everything is collapsed, then the selected node and only its
    ''' first child whose Tag is an OU are expanded again.
    ''' </summary>
    Private Sub CollapseFolders()
        Me.OUTree.CollapseAll()
        Me.OUTree.SelectedNode.Expand()
        For Each asd As DevComponents.AdvTree.Node In Me.OUTree.SelectedNode.Nodes
            If TypeOf asd.Tag Is GartaNia.Fundamentals.Model.Nodes.OU Then
                asd.Expand()
                Exit For
            End If
        Next

    End Sub



End Class
End Namespace
