' Locates items in the explorer, prepares the explorer form when it loads, and repairs the saved
' layout of the navigation pane. LocateItem reads the root-to-item path through
' NodeBase.GetTreePath, checks the user's rights on it, opens that path in OUTree, and then
' selects the item in the grid (OUTreeExplorer) or the media view (MediaExplorer).
' LocateMultipleItems follows the same path for a list of ids and keeps ribbon button checks
' suspended while it changes the selection. The Load handler builds the form only when no security
' login is pending. It passes the stored layout through CorrectLayoutDefinition before giving it
' to the navigation bar, and it sets IsLoaded before it runs any load actions that were deferred
' for hidden mode.
Option Strict Off
Imports GartaNia.Client.Common
Imports GartaNia.Client.UI.Helper
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Functions
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.AdvTree
Imports GartaNia.Client.UI.GartaniaTreeView
Imports DevComponents.DotNetBar.Rendering
Imports GartaNia.Fundamentals.Enums.NodeType
Imports DevComponents.DotNetBar.TabStrip


Namespace UserInterface.Forms

    Partial Public Class GartaNiaExplorer
        Inherits BaseClasses.FormBase
        Implements System.Windows.Forms.IMessageFilter, IHiddableForm, IHotKeysDefinable

#Region "Declared Variables"
#End Region


#Region "Public methods"

#Region "Locate Functions"

    ''' <summary>
    ''' Locate method to locate an item in the Explorer TreeView passed with IDS
    ''' </summary>
    ''' <param name="nodeType">Type of the nodeobject you wish to locate</param>
    ''' <param name="id">ID of the object to locate</param>
    ''' <returns>Boolean value. True if item exists, false if item is not found</returns>
    Public Function LocateItem(ByVal nodeType As NodeType, ByVal id As Integer, Optional ByVal dependWithType As Boolean = True,
                               Optional ByVal needSetFirstDisplayedScrollingRowIndex As Integer = -1, Optional ByVal locateObjectnWirtualNodeIfPathNotExist As Boolean = False,
                               Optional ByVal fileShortcutParentId As Integer = 0, Optional ByVal fileShortcutParentType As NodeType = Nothing) As Boolean
        ' An expanded start menu is collapsed before the explorer selection changes.
        If StartButton.Expanded Then
            StartButton.Expanded = False
        End If

        Dim doc As Fundamentals.Model.Document = Nothing

        ' Documents are loaded first because two kinds are not shown through the tree path:
        ' daily-mail documents that are not journalized yet, and agenda-item documents with no
        ' file. Both are sent to their own views, and the method returns False even when they are
        ' shown there.
        If nodeType = NodeType.Document OrElse nodeType = NodeType.DailyMailDocument Then
            doc = Fundamentals.Model.Document.LoadById(Common.MyApplication.Provider, id, False, False, False, False, False, False, False)

            If doc Is Nothing Then Return False

            If doc.IsNotJournalizedDailyMailDocument Then
                LocateDocumentAsDailyMail(Nothing, doc)
                Return False
            ElseIf doc.AgendaItemId > 0 AndAlso doc.FileId <= 0 Then
                ' For an agenda document with no file, opening the agenda item is still allowed
                ' when there is no reason to forbid it or when the only reason is a missing right
                ' on the file folder. Any other reason shows a message.
                Dim reason As ActionModel.DocumentAction.ReasonForbiddenShow = ActionModel.DocumentAction.CanViewDocument(doc)

                If reason = ActionModel.DocumentAction.ReasonForbiddenShow.Nothing OrElse reason = ActionModel.DocumentAction.ReasonForbiddenShow.DontHaveRightForFileFolder Then
                    LocateAgendaItem(doc)
                Else
                    ShowMessageForNotAllowedDocument(doc, reason)
                End If
                Return False
            End If

        End If


        Dim nodes As New GartaNiaObjectList(Of NodeBase)
        ' The list runs from the root down to the item, so its last element is the located node
        ' itself; the shortcut check below relies on this.
        nodes = NodeBase.GetTreePath(My.MyApplication.Provider, id, nodeType, nodeType)

        ' A shortcut's own path is replaced when the caller names the parent it was reached from.
        ' The new path is that parent's path with the shortcut node added at the end. For example,
        ' a parent path [root, A, P] becomes [root, A, P, shortcut], so the tree opens the
        ' shortcut under P.
        If nodeType = NodeType.FileShortcut AndAlso nodes IsNot Nothing AndAlso nodes.Count > 0 AndAlso nodes(nodes.Count - 1).NodeType = NodeType.FileShortcut AndAlso fileShortcutParentId > 0 Then

            Dim fileShortcutNode As NodeBase = nodes(nodes.Count - 1)
            nodes = NodeBase.GetTreePath(My.MyApplication.Provider, fileShortcutParentId, fileShortcutParentType, fileShortcutParentType)
            nodes.Add(fileShortcutNode)

        End If

        ' An empty or missing path means the item was not found, and no view is changed.
        If nodes Is Nothing OrElse nodes.Count = 0 Then
            Return False
        ElseIf CommonFunctions.CheckPermissionsToViewNodeList(nodes) = False Then
            ' When the user may not view the path and the caller allows it, the item is placed
            ' under a separate root for objects without a parent instead of being rejected, and
            ' True is returned.
            If locateObjectnWirtualNodeIfPathNotExist AndAlso OUTree IsNot Nothing Then

                Select Case nodeType
                    Case NodeType.Document, NodeType.DailyMailDocument
                        ' Documents are added as rows of that root's grid, and the grid is created
                        ' first if needed. Other types become tree nodes under the root.
                        OUTree.SelectedNode = OUTree.CheckCreateDnoObjectWithoutParentRootNode

                        If OUTreeExplorer Is Nothing Then
                            CreateOuTreeExplorer(OUTree.GetDnoObjectWithoutParentRootNode, Nothing)
                        End If

                        If OUTreeExplorer IsNot Nothing Then
                            OUTreeExplorer.AddDnoObjectWithoutParentRoot(doc)
                            OUTreeExplorer.RefreshGrid(False, False, FavouritesListFilter.All, False)
                            LocateGridItem(doc.Id, NodeType.Document, nodes, False, -1)
                            FocusOUTreeExplorer = True
                        End If

                    Case Else
                        OUTree.SelectedNode = OUTree.AddNodeUnderDnoObjectWithoutParentRootNode(nodes.Last)
                End Select

                Return True
            Else
                ' Without the fallback, the permission conflict is reported to the user and False
                ' is returned.
                MsgBox(Label.GetLabel("@GartaNiaExplorer_NoPermissionViewFileOrDepartment"), MsgBoxStyle.Information, Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions"), Nothing)
                Return False
            End If
        Else
            If OUTree IsNot Nothing Then
                'Reset: mantis #3028:  Weird back and forth behavior when selecting previous or next file in hierarchy members while a file is already selected

                If OUTree.NodeIsSearchResult Then
                    ' A tree that currently shows a search result is taken back out of that state
                    ' before the new path is opened.
                    ParentFileControl.RemoveNecassaryControlsAndGoBack(False, True, True, True)
                End If

                If Not nodeType = NodeType.Document Then 'in all other cases  
                    'set the treenode to nothing, to reset previous selected but to avoid another findfile task to be started
                    'handle this only when locating other than documents.
                    Common.MyApplication.ExplorerManager.RespondToSelect = False
                    ' The selection is cleared only when it already has the same id and type as
                    ' the target. This way LocateNode below sets a changed selection rather than
                    ' the same one again.
                    Dim nb As NodeBase = OUTree.SelectedNodeBase
                    If nb IsNot Nothing AndAlso nb.Id = id AndAlso nb.NodeType = nodeType Then
                        OUTree.SelectedNode = Nothing
                    End If
                    ' Selection handling is switched back on before LocateNode, so the new
                    ' selection is handled normally.
                    Common.MyApplication.ExplorerManager.RespondToSelect = True

                End If
                Dim shortcutParentId As Integer = 0

                If nodeType = NodeType.FileShortcut Then
                    ' For shortcuts, the parent id of the currently selected item is passed to
                    ' LocateNode as excludeFirstParentId. When nothing is selected, 0 is
                    ' passed.
                    Dim shortcutNode As NodeBase = SelectedItemToNode()
                    If shortcutNode IsNot Nothing Then
                        shortcutParentId = shortcutNode.Parent
                    End If
                End If
                ' Opens the tree along the path and selects the item. The selected node is then
                ' scrolled into view and the tree takes focus.
                OUTree.LocateNode(nodes, nodeType, id, True, shortcutParentId)
                OUTree.SelectedNode.EnsureVisible()
                OUTree.Focus()

                ' After the tree has the item, the grid or media view is chosen. A visible media
                ' view wins, and only documents are selected in it. Otherwise document types, or
                ' any type when dependWithType is False, are selected in the grid. In every other
                ' case the tree keeps focus.
                If MediaExplorer IsNot Nothing AndAlso MediaExplorer.Visible Then
                    If OUTreeExplorer IsNot Nothing Then
                        OUTreeExplorer.ClearSelection()
                        OUTreeExplorer.OUTreeExplorerDataGridView.SelectNextControl(MediaExplorer, True, False, False, False)
                    End If

                    If nodeType = NodeType.Document Then
                        LocateMediaItem(id, NodeType.Document, False)
                    End If
                ElseIf (nodeType = NodeType.Document OrElse nodeType = NodeType.DailyMailDocument OrElse Not dependWithType) AndAlso OUTreeExplorer IsNot Nothing Then
                    OUTreeExplorer.Focus()

                    Select Case nodeType
                        Case NodeType.Document, NodeType.DailyMailDocument
                            ' The scroll-row argument is passed on unchanged; its default of -1 is
                            ' passed when the caller does not set it.
                            LocateGridItem(id, nodeType, nodes, False, needSetFirstDisplayedScrollingRowIndex)
                        Case Else
                            If dependWithType Then
                                'nothing
                            Else
                                LocateGridItem(id, nodeType, nodes, False, needSetFirstDisplayedScrollingRowIndex)
                            End If
                    End Select
                Else
                    OUTree.Focus()
                End If
            End If

            ' True is returned whenever the permission check passed, even when OUTree is Nothing
            ' and nothing was selected.
            Return True
        End If
    End Function


    ''' <summary>
    ''' Locates multiple or singular items in the Explorer
    ''' </summary>
    Public Sub LocateMultipleItems(ByVal nodeType As NodeType, ByVal IDs As System.Collections.ArrayList)
        ' A Nothing or empty list does nothing at all, and this includes skipping the ribbon
        ' refresh at the end.
        If IDs IsNot Nothing AndAlso IDs.Count > 0 Then
            Dim selectedControl As Object = Nothing

            ' Ribbon button checks are suspended while the selection changes. The Finally block
            ' resumes them even on an error, and a single check then runs for the control that
            ' ended up selected.
            SuspendRibbonButtonChecks()
            Try
                Dim nodes As New GartaNiaObjectList(Of NodeBase)
                ' The path is read through a clone of the application provider, which is disposed
                ' as soon as the path is loaded. Only the first id decides which tree path is
                ' opened.
                Dim clonedProvider As Provider = My.MyApplication.Provider.Clone
                nodes = NodeBase.GetTreePath(clonedProvider, CType(IDs(0), Integer), nodeType, nodeType)

                If clonedProvider IsNot Nothing Then
                    clonedProvider.Dispose()
                End If
                clonedProvider = Nothing

                If OUTree IsNot Nothing Then
                    OUTree.LocateNode(nodes, nodeType, CType(IDs(0), Integer))

                    ' When both are visible the grid is preferred over the media view, and
                    ' selectedControl records which one was used for the ribbon check.
                    If OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.Visible Then
                        OUTreeExplorer.Focus()

                        If nodeType = NodeType.Document Then
                            Dim first As Boolean = False

                            For Each id As Integer In IDs
                                LocateGridItem(id, nodeType, nodes, first, -1)
                                first = True
                                Exit For
                            Next
                        End If

                        selectedControl = OUTreeExplorer
                    ElseIf MediaExplorer IsNot Nothing AndAlso MediaExplorer.Visible Then
                        If nodeType = NodeType.Document Then
                            MediaExplorer.ClearSelection()
                            Dim first As Boolean = False

                            For Each id As Integer In IDs
                                LocateMediaItem(id, NodeType.Document, first)
                                first = True
                                Exit For
                            Next
                        End If

                        selectedControl = MediaExplorer
                    End If
                End If

            Finally
                ResumeRibbonButtonChecks()
            End Try

            ' selectedControl stays Nothing when there is no tree or when neither view is visible.
            CheckRibbonButtons(selectedControl, Nothing, Nothing, False)
        End If
    End Sub

    ''' <summary>
    ''' Escapes plain text for markup display. A Nothing or empty value becomes a single space
    ''' rather than an empty string. Line breaks and NUL characters become &amp;nbsp;, so "Tom &amp;
    ''' Jerry" becomes "Tom &amp;amp; Jerry".
    ''' </summary>
    Private Function FormatTextForMarkup(ByVal value As String) As String
        If String.IsNullOrEmpty(value) Then
            Return " "
        Else
            ' The ampersand must be replaced first, otherwise the "&lt;" and "&gt;" added below
            ' would turn into "&amp;lt;" and "&amp;gt;".
            value = value.Replace("&", "&amp;")
            value = value.Replace("<", "&lt;")
            value = value.Replace(">", "&gt;")
            ' vbCrLf is replaced before vbLf and vbCr, so a CRLF pair becomes one &nbsp; and not
            ' two. For example, "a<b" & vbCrLf & "c" becomes "a&lt;b&nbsp;c".
            value = value.Replace(vbCrLf, "&nbsp;")
            value = value.Replace(vbLf, "&nbsp;")
            value = value.Replace(Chr(0), "&nbsp;")
            ' This catches only carriage returns that were not part of a CRLF pair, since those
            ' pairs were replaced above.
            value = value.Replace(vbCr, "&nbsp;")
            Return value
        End If
    End Function

    ''' <summary>
    ''' Returning False lets every message go on to its normal handling, so the filter removes
    ''' nothing. DebuggerStepThrough keeps the debugger from stepping into this method, which runs
    ''' for every message.
    ''' </summary>
    <DebuggerStepThrough()>
    Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
        Return False
    End Function

    ''' <summary>
    ''' The preview form is hidden first. Each call then opens a new, non-modal debug window.
    ''' </summary>
    Private Sub ShowDebugForm()
        CommonFunctions.HidePreviewForm()

        Dim showDebug As New DebugForm
        showDebug.Show()
    End Sub

    ''' <summary>
    ''' Returns the model node behind a tree item only when the item's tag is a File or FileFolder
    ''' and that node's type is Type, Profile or FileShortcut. Any other case gives Nothing.
    ''' </summary>
    Private Function GetOUTreeNodeForDropFiles(ByVal treeNode As Node) As NodeBase
        If treeNode Is Nothing Then Return Nothing

        Dim dropNode As NodeBase
        If treeNode IsNot Nothing Then
            If TypeOf (treeNode.Tag) Is Fundamentals.Model.Nodes.File Then
                dropNode = DirectCast(treeNode.Tag, Fundamentals.Model.Nodes.File)
            ElseIf TypeOf (treeNode.Tag) Is GartaNia.Fundamentals.Model.Nodes.FileFolder Then
                dropNode = DirectCast(treeNode.Tag, GartaNia.Fundamentals.Model.Nodes.FileFolder)
            End If

            If dropNode Is Nothing Then
                Return Nothing
            End If

            Dim CanDrop As Boolean
            If dropNode.NodeType = NodeType.Type Then
                CanDrop = True
            ElseIf dropNode.NodeType = NodeType.Profile Then
                CanDrop = True
            ElseIf dropNode.NodeType = NodeType.FileShortcut Then
                CanDrop = True
            End If

            If CanDrop Then
                Return dropNode
            Else
                Return Nothing
            End If
        End If
    End Function

#End Region
#Region "Miscelaneous Functions"


    ''' <summary>
    ''' Normalizes a saved navigation-pane layout so the Organization item is always the checked
    ''' one. If the XML cannot be parsed, has no children or lacks a navigationbar element, the
    ''' built-in default layout is returned unchanged with all seven items. For example, a saved
    ''' layout with JournalButtonItem checked comes back with OrganizationButtonItem checked true
    ''' and Journal false.
    ''' </summary>
    Private Function CorrectLayoutDefinition(ByVal layoutDefinition As String) As String
        Dim backToDefault As Boolean = False
        ' An empty value is replaced with the default layout and marked, so the hiding and
        ' renumbering step below runs only for the default layout.
        If String.IsNullOrEmpty(layoutDefinition) Then
            backToDefault = True
            layoutDefinition = "<navbarlayout><navigationbar height=""277""><item index=""0"" name=""OrganizationButtonItem"" visible=""true"" checked=""true"" /><item index=""1"" name=""AddressBookButtonItem"" visible=""true"" checked=""false"" /><item index=""2"" name=""JournalButtonItem"" visible=""true"" checked=""false"" /><item index=""3"" name=""SearchButtonItem"" visible=""true"" checked=""false"" /><item index=""4"" name=""TaskButtonItem"" visible=""true"" checked=""false"" /><item index=""5"" name=""MailListButtonItem"" visible=""true"" checked=""false"" /><item index=""6"" name=""EPButtonItem"" visible=""true"" checked=""false"" /></navigationbar></navbarlayout>"
        End If
        Dim layoutDocument As New Xml.XmlDocument
        Try
            layoutDocument.LoadXml(layoutDefinition)
        Catch ex As Exception
            Return "<navbarlayout><navigationbar height=""277""><item index=""0"" name=""OrganizationButtonItem"" visible=""true"" checked=""true"" /><item index=""1"" name=""AddressBookButtonItem"" visible=""true"" checked=""false"" /><item index=""2"" name=""JournalButtonItem"" visible=""true"" checked=""false"" /><item index=""3"" name=""SearchButtonItem"" visible=""true"" checked=""false"" /><item index=""4"" name=""TaskButtonItem"" visible=""true"" checked=""false"" /><item index=""5"" name=""MailListButtonItem"" visible=""true"" checked=""false"" /><item index=""6"" name=""EPButtonItem"" visible=""true"" checked=""false"" /></navigationbar></navbarlayout>"
        End Try

        If layoutDocument Is Nothing OrElse Not layoutDocument.HasChildNodes Then
            Return "<navbarlayout><navigationbar height=""277""><item index=""0"" name=""OrganizationButtonItem"" visible=""true"" checked=""true"" /><item index=""1"" name=""AddressBookButtonItem"" visible=""true"" checked=""false"" /><item index=""2"" name=""JournalButtonItem"" visible=""true"" checked=""false"" /><item index=""3"" name=""SearchButtonItem"" visible=""true"" checked=""false"" /><item index=""4"" name=""TaskButtonItem"" visible=""true"" checked=""false"" /><item index=""5"" name=""MailListButtonItem"" visible=""true"" checked=""false"" /><item index=""6"" name=""EPButtonItem"" visible=""true"" checked=""false"" /></navigationbar></navbarlayout>"
        End If


        Dim navigationBarElement As Xml.XmlElement = TryCast(layoutDocument.SelectSingleNode("/navbarlayout/navigationbar"), Xml.XmlElement)

        If navigationBarElement Is Nothing OrElse Not navigationBarElement.HasChildNodes Then
            Return "<navbarlayout><navigationbar height=""277""><item index=""0"" name=""OrganizationButtonItem"" visible=""true"" checked=""true"" /><item index=""1"" name=""AddressBookButtonItem"" visible=""true"" checked=""false"" /><item index=""2"" name=""JournalButtonItem"" visible=""true"" checked=""false"" /><item index=""3"" name=""SearchButtonItem"" visible=""true"" checked=""false"" /><item index=""4"" name=""TaskButtonItem"" visible=""true"" checked=""false"" /><item index=""5"" name=""MailListButtonItem"" visible=""true"" checked=""false"" /><item index=""6"" name=""EPButtonItem"" visible=""true"" checked=""false"" /></navigationbar></navbarlayout>"
        End If

        For Each itemNode As Xml.XmlNode In navigationBarElement.ChildNodes
            ' Items that lack a name or checked attribute are left as they are.
            If itemNode.Attributes("name") IsNot Nothing AndAlso itemNode.Attributes("checked") IsNot Nothing Then
                Dim itemName As String = itemNode.Attributes("name").Value

                If itemName = "OrganizationButtonItem" Then
                    itemNode.Attributes("checked").Value = "true"
                Else
                    itemNode.Attributes("checked").Value = "false"
                End If
            End If
        Next

        If backToDefault Then
            Try
                ' The loop runs backward because RemoveChild shrinks ChildNodes, and going
                ' downward keeps the indexes still to be visited valid. Items whose button is not
                ' visible are removed from the default layout.
                For i As Integer = navigationBarElement.ChildNodes.Count - 1 To 0 Step -1
                    Dim itemNode As Xml.XmlNode = navigationBarElement.ChildNodes(i)

                    If itemNode.Attributes("name") IsNot Nothing Then
                        Dim itemName As String = itemNode.Attributes("name").Value

                        Select Case itemName
                            Case "OrganizationButtonItem"
                                If Not OrganizationButtonItem.Visible Then
                                    navigationBarElement.RemoveChild(itemNode)
                                End If
                            Case "AddressBookButtonItem"
                                If Not AddressBookButtonItem.Visible Then
                                    navigationBarElement.RemoveChild(itemNode)
                                End If

                            Case "JournalButtonItem"
                                If Not JournalButtonItem.Visible Then
                                    navigationBarElement.RemoveChild(itemNode)
                                End If

                            Case "SearchButtonItem"
                                If Not SearchButtonItem.Visible Then
                                    navigationBarElement.RemoveChild(itemNode)
                                End If

                            Case "TaskButtonItem"
                                If Not TaskButtonItem.Visible Then
                                    navigationBarElement.RemoveChild(itemNode)
                                End If

                            Case "MailListButtonItem"
                                If Not MailListButtonItem.Visible Then
                                    navigationBarElement.RemoveChild(itemNode)
                                End If

                            Case "EPButtonItem"
                                If Not EPButtonItem.Visible Then
                                    navigationBarElement.RemoveChild(itemNode)
                                End If

                        End Select

                    End If
                Next

                ' Renumbers the remaining items 0 to n-1 in document order. For example, if
                ' Journal and Task are hidden, five items remain: Organization 0, AddressBook 1,
                ' Search 2, MailList 3, EP 4.
                For i As Integer = navigationBarElement.ChildNodes.Count - 1 To 0 Step -1
                    navigationBarElement.ChildNodes(i).Attributes("index").Value = i.ToString
                Next
            Catch ex As Exception
                ' Any failure while hiding or renumbering falls back to the full default layout.
                Return "<navbarlayout><navigationbar height=""277""><item index=""0"" name=""OrganizationButtonItem"" visible=""true"" checked=""true"" /><item index=""1"" name=""AddressBookButtonItem"" visible=""true"" checked=""false"" /><item index=""2"" name=""JournalButtonItem"" visible=""true"" checked=""false"" /><item index=""3"" name=""SearchButtonItem"" visible=""true"" checked=""false"" /><item index=""4"" name=""TaskButtonItem"" visible=""true"" checked=""false"" /><item index=""5"" name=""MailListButtonItem"" visible=""true"" checked=""false"" /><item index=""6"" name=""EPButtonItem"" visible=""true"" checked=""false"" /></navigationbar></navbarlayout>"
            End Try
        End If

        ' The returned XML keeps all other attributes as they were loaded, such as the height and
        ' visible values.
        Return layoutDocument.OuterXml
    End Function
#Region "Initialize"

    ''' <summary>
    ''' Makes sure everything that has to happen once is handled in here.
    ''' All methods in here must check first if handling should be executed
    ''' </summary>
    ''' <param name="sender">GartaNiaExplorer form</param>
    ''' <param name="e">Event arguments</param>
    Private Sub GartaNiaExplorer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The tree is joined to its path selector before any other setup. The selector is only
        ' shown near the end of loading.
        OUTree.CrumbBar = ExplorerTreeViewPathSelector

        ' The OneDrive buttons run the explorer manager's handlers of their names (it is read at the click).
        AddHandler SendToOneDriveButtonItem.Click, Sub(item As Object, args As EventArgs) MyApplication.ExplorerManager.SendToOneDriveButtonItem_Click(item, args)
        AddHandler Media_SendToOneDriveButton.Click, Sub(item As Object, args As EventArgs) MyApplication.ExplorerManager.SendToOneDriveButtonItem_Click(item, args)
        AddHandler OneDriveDocumentOpenLinkInOneDriveButton.Click, Sub(item As Object, args As EventArgs) MyApplication.ExplorerManager.OneDriveDocumentOpenLinkInOneDriveButton_Click(item, args)
        AddHandler OneDriveDocumentCopyLinkToClipboardButton.Click, Sub(item As Object, args As EventArgs) MyApplication.ExplorerManager.OneDriveDocumentCopyLinkToClipboardButton_Click(item, args)
        AddHandler OneDriveDocumentSendLinkByEmailButton.Click, Sub(item As Object, args As EventArgs) MyApplication.ExplorerManager.OneDriveDocumentSendLinkByEmailButton_Click(item, args)
        AddHandler OneDriveDocumentUpdateOneDriveButton.Click, Sub(item As Object, args As EventArgs) MyApplication.ExplorerManager.OneDriveDocumentUpdateOneDriveButton_Click(item, args)
        AddHandler OneDriveDocumentUpdateGartaNiaButton.Click, Sub(item As Object, args As EventArgs) MyApplication.ExplorerManager.OneDriveDocumentUpdateGartaNiaButton_Click(item, args)
        AddHandler OneDriveDocumentUnpublishButton.Click, Sub(item As Object, args As EventArgs) MyApplication.ExplorerManager.OneDriveDocumentUnpublishButton_Click(item, args)

        ' While a security login is still needed, all setup below is skipped, but the click
        ' handlers above stay attached.
        If Not My.Application.SecurityLoginNeeded Then

            ShowOnScreen()
            AddFavouritesViewMenuItems()
            CreateEPTdataTable()
            SetupExplorerViewControls()
            CheckCustomExplorerViewButton_ViewBarRefresh()
            SetKeyTips()
            RefreshTaskTypeButtons()
            RefreshViews()

            OrganizationPanel.Controls.Add(OUTree) 'add organization treeview

            If Not MainNavigationPane.Expanded Then
                MainNavigationPane.Expanded = True
                MainNavigationPane.Expanded = False
            End If
            ' The Organization item is checked here, which matches the only checked item that
            ' CorrectLayoutDefinition leaves in the layout.
            OrganizationButtonItem.Checked = True
            OUTree.AllowDrop = True

            AdministrationPanel.CheckAdminPermissions(CommonFunctions.GeneralPermission)

            GlobalSynchronozationButtonItem.Visible = False

            ActivateOrgTab()
            MainRibbon.Refresh()

            ' A failure to read the stored layout falls back to the default. The outer Try absorbs
            ' failures while applying it, so loading continues with the pane's current layout.
            Try
                Dim layoutDefinition As String = String.Empty

                Try
                    layoutDefinition = Common.MyApplication.ApplicationUserPreferences.MainNavigationPaneLayoutDefinition

                Catch ex As Exception
                    'do nothing -> go with default layout
                End Try

                layoutDefinition = CorrectLayoutDefinition(layoutDefinition)

                CType(OrganizationButtonItem.ContainerControl, NavigationBar).LayoutDefinition = layoutDefinition

            Catch ex As Exception
            End Try

            AssignHandlersForRibbonControls(MainRibbon, True)
            AssignHandlersForRibbonControls(OrganizationMainActionsBar, False)

            SplashScreen.DoHideSplashScreen()

            ' Each send-to target of the live project workplace type becomes a button under Share.
            ' The target is kept in the Tag for CustomSendToClick.
            Dim CustomSendToList As GartaNiaObjectList(Of CustomSendTo) = CustomSendToCache.GetCustomSendToListByType(CustomSendTo.ItemType.LiveProjectWorkplace)
            For Each toobject As CustomSendTo In CustomSendToList

                Dim newitem As New DevComponents.DotNetBar.ButtonItem
                newitem.Text = toobject.Name
                newitem.Image = My.Resources.FolderClosed_32x32
                newitem.Tag = toobject

                AddHandler newitem.Click, AddressOf CustomSendToClick
                ShareButtonItem.SubItems.Add(newitem)
            Next

            ' Open a document by it's id or dno-path if requested by command line
            My.Application.DocumentByDNO_LoadByCommandLine(CommandLines)

            ' The favourites holder is created only once, and only when no DNO is to be located at
            ' startup. It starts hidden, and its start page is stored.
            If Not GartaNiaExplorerShouldLocateDno AndAlso FavouriteTabsHolder Is Nothing Then
                FavouriteTabsHolder = New Favourite.FavouriteTabsHolder(AddressOf SearchListGridSelectionChanged)
                StartUpPage = FavouriteTabsHolder.StartUpPage
                FavouriteTabsHolder.Visible = False
            End If

            DisableButtonItemsOnLoad() 'disable participation details button on load.

            ConfigurBackStage()
            ' In hidden mode the not-hiddable tasks are deferred through
            ' NeedPerformHiddenOnLoadActions. They are then run through
            ' GartaNiaExplorer_VisibleChanged, which is called directly after IsLoaded is set.
            If Not My.Application.IsHiddenMode Then
                NotHiddableTasksForOnLoad()
            Else
                NeedPerformHiddenOnLoadActions = True
            End If

            IsLoaded = True


            ' In hidden mode this runs the deferred actions at once, after IsLoaded is already
            ' True.
            If NeedPerformHiddenOnLoadActions Then
                GartaNiaExplorer_VisibleChanged(Me, New EventArgs)
            End If

            OpenDNOInSameClient = My.Application.OpenDnoInSameClient()
            SetShowHideViewBarPictureBoxPicture()

            ' When the style key is on the command line, the user's saved style is applied and the
            ' style button is shown. Otherwise the fixed Office2010Black style is used. The shared
            ' application flag is set to match in both cases.
            If My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.Style, CommandLines) Then
                StyleCommandExist = True
                buttonChangeStyle.Visible = True
                Common.MyApplication.StyleCommandExist = True
                Dim s As DevComponents.DotNetBar.eStyle = CommonFunctions.ConvertStyleToDevComponentsStyle(Common.MyApplication.ApplicationUserPreferences.Style)
                ChangeStyle(s, Drawing.Color.Empty)
            Else
                StyleCommandExist = False
                Common.MyApplication.StyleCommandExist = False
                ChangeStyle(DevComponents.DotNetBar.eStyle.Office2010Black, Drawing.Color.Empty)
            End If


            ' The saved window state is applied only when one was stored; _nothing keeps the
            ' form's current state.
            If Not Common.MyApplication.ApplicationUserPreferences.GartaNiaWindowState = Fundamentals.Enums.FormWindowState._nothing Then
                WindowState = Common.MyApplication.ApplicationUserPreferences.GartaNiaWindowState.ToFormsState()

            End If

            SubscribeAllControlsToRedirectMouseDown(Me)

            PlaceSearchControls()
            ExplorerTreeViewPathSelector.Visible = True
            ExplorerTreeViewPathSelector.Refresh()

            ' The media ribbon buttons are updated last, after the controls and the style above
            ' are in place.
            UpdateRibbonButtons_Media()
        End If
    End Sub

#End Region

#End Region

#End Region

#Region "Properties"
#End Region


    End Class

End Namespace
