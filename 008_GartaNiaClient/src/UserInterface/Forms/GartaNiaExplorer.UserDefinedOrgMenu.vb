' Enables or disables ribbon items of the explorer form and rebuilds the user-defined menu buttons
' shown in the organization ribbon. SetEnabledControlsWithChildren walks a panel's ribbon bars and
' their sub-item trees, applying an enabled state filtered by a per-item license check, with extra
' visibility rules for share and send-to entries. The RefreshUserDefinedMenuOrgRibbonBar overloads
' turn a selected node or organization item into a node kind and type id, then the core overload
' rebuilds the global menu button and loads, permission-filters and shows a type-specific menu.
' The global-menu rebuild logic appears both in CheckGlobalMenu and at the top of the core
' overload.
Option Explicit On

Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.AdvTree
Imports System.ComponentModel
Imports App = GartaNia.GartaNiaContext.Application
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Menu
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Common
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Functions
Imports GartaNia.Client.BindingManagers
Imports GartaNia.Client.BindingManagers.OrganizationStructure.OrganizationOnline
Imports GartaNia.Functions.UserSessionFunctions
Imports GartaNia.Functions.ExplanationHelperFunctions
Imports GartaNia.Functions.Permission
Imports GartaNia.Functions.LicenceEdition
Imports GartaNia.Functions.SigningFunctions
Imports GartaNia.Functions.MediaViewFunctions
Imports GartaNia.Functions.ContactFunctions
Imports GartaNia.Functions.CacheHelper
Imports GartaNia.Functions.ImageConversionFunctions
Imports GartaNia.Functions.FileFunctions
Imports GartaNia.Functions.EmailFunctions
Imports GartaNia.Functions.NodeSendTo
Imports GartaNia.Functions.StructureFunctions
Imports GartaNia.Functions.ReportFunctions
Imports GartaNia.Functions.OpenXmlIntegration
Imports GartaNia.Functions.BarcodeHelper
Imports GartaNia.Functions.SerialisationHelper
Imports GartaNia.Client.Common
Imports GartaNia.Client.BindingManagers.OrganizationStructure
Imports GartaNia.StringHelper
Imports GartaNia.OrganizationStructureEnums
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Controls
Imports GartaNia.Client.UserInterface.General
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.Grid
Imports GartaNia.Client.UserInterface.Organization
Imports Icon_Enum = GartaNia.Fundamentals.Enums.Images
Imports Function_Enum = GartaNia.Fundamentals.Enums.[Function]

Namespace UserInterface.Forms

    Partial Public Class GartaNiaExplorer
        Inherits FormBase
        Implements IMessageFilter
        Implements IHiddableForm
        Implements IHotKeysDefinable

#Region "Declarations"

#End Region

#Region "Functions"

        ''' <summary>
        ''' Applies the enabled state to a BaseItem or RibbonBar and, if setRecursive, to its whole
        ''' sub-item tree; the Finally block then applies visibility to the share and task send-to
        ''' sub-items when sender is one of those buttons.
        ''' </summary>
        Private Sub SetEnabledControlsWithChildren(ByVal sender As Object, ByVal enabled As Boolean, ByVal setRecursive As Boolean, Optional ByVal enabledCustomSendTo As Boolean = True, Optional ByVal enableCopyURLToClipboard As Boolean = True)
            ' A null sender returns before the marker below changes, so the Finally block never
            ' runs for it.
            If sender Is Nothing Then
                Exit Sub
            End If

            ' SmEnabledChanged moves Unknown to FirstLevel on the outermost call and FirstLevel to
            ' HightLevel on a nested one, with deeper calls leaving HightLevel as is; the Finally
            ' block steps it back by one state on each exit.
            Try
                If SmEnabledChanged = SemaforeEnabledChanged.Unknown Then
                    SmEnabledChanged = SemaforeEnabledChanged.FirstLevel
                ElseIf SmEnabledChanged = SemaforeEnabledChanged.FirstLevel Then
                    SmEnabledChanged = SemaforeEnabledChanged.HightLevel
                End If

                ' Only BaseItem and RibbonBar senders are handled; any other object passes through
                ' with just the marker and Finally logic.
                If TypeOf sender Is BaseItem Then
                    Dim item As BaseItem
                    item = CType(sender, BaseItem)

                    ' Containers keep their own enabled state, but their sub-items are still
                    ' processed below.
                    If Not TypeOf sender Is ItemContainer Then
                        If SetEnabledControlsWithChildrenCheckExistsLicense(sender) Then
                            item.Enabled = enabled
                        Else
                            item.Enabled = False
                        End If
                    End If

                    If item.ShowSubItems AndAlso Not item.SubItems Is Nothing AndAlso item.SubItems.Count > 0 Then

                        ' Runs from the last index down to zero; nothing in this loop adds or
                        ' removes items.
                        For i As Integer = item.SubItems.Count - 1 To 0 Step -1
                            Dim baseItem As BaseItem = item.SubItems(i)

                            If Not baseItem Is Nothing Then

                                'Vynechám kontejnery
                                If Not TypeOf baseItem Is ItemContainer Then
                                    If SetEnabledControlsWithChildrenCheckExistsLicense(baseItem) Then
                                        ' The PDF compress button is enabled only when the
                                        ' requested state is True and the Adobe optimize setting
                                        ' is configured.
                                        If Not baseItem Is CompressPdfButtonItem Then
                                            baseItem.Enabled = enabled
                                        Else
                                            baseItem.Enabled = enabled AndAlso Setting.Values.IsAdobeAPISettConfiguredToOptimizePDF
                                        End If
                                    Else
                                        'Vypínám, když nemá odpovídací license (zatím řeším jen u Upload)
                                        baseItem.Enabled = False
                                    End If

                                End If

                                ' The save-to-URL item is shown or hidden with the enabled flag,
                                ' even if it is a container; when sender is ShareButtonItem, the
                                ' Finally block can override this.
                                If baseItem Is SaveToURLButtonItem Then
                                    baseItem.Visible = enabled
                                End If

                                ' These nested calls pass only the first three arguments, so
                                ' deeper levels run with both visibility flags at their default of
                                ' True.
                                If setRecursive Then
                                    SetEnabledControlsWithChildren(baseItem, enabled, setRecursive)
                                End If
                            End If
                        Next
                    End If
                ElseIf TypeOf sender Is RibbonBar Then
                    ' Ribbon bar items are set directly without the license check, but the
                    ' recursive call re-applies the licensed state to each non-container item.
                    With CType(sender, RibbonBar)
                        If Not .Items Is Nothing AndAlso .Items.Count > 0 Then
                            ' An exception while walking the bar is logged and swallowed, so the
                            ' remaining work in the Finally block still runs.
                            Try
                                For i As Integer = .Items.Count - 1 To 0 Step -1
                                    Dim ribbonBarItem As BaseItem = .Items(i)

                                    If Not ribbonBarItem Is Nothing Then
                                        If Not TypeOf ribbonBarItem Is ItemContainer Then
                                            ribbonBarItem.Enabled = enabled
                                        End If
                                        If setRecursive Then
                                            ' Unlike the BaseItem branch, this recursion forwards
                                            ' both visibility flags.
                                            SetEnabledControlsWithChildren(ribbonBarItem, enabled, setRecursive, enabledCustomSendTo, enableCopyURLToClipboard)
                                        End If
                                    End If
                                Next
                            Catch ex As Exception
                                Fundamentals.Model.Log.LogException.LogFromClient(MyApplication.Provider, ex.ToString, True)
                            End Try
                        End If
                    End With
                End If


            Finally
                ' Runs even on an exception, so the marker is stepped back after every call that
                ' changed it.
                If SmEnabledChanged = SemaforeEnabledChanged.HightLevel Then
                    SmEnabledChanged = SemaforeEnabledChanged.FirstLevel
                ElseIf SmEnabledChanged = SemaforeEnabledChanged.FirstLevel Then
                    SmEnabledChanged = SemaforeEnabledChanged.Unknown
                End If

                ' Unnamed sub-items of the share button follow enabledCustomSendTo, and the one
                ' whose Name matches SaveToURLButtonItem follows enableCopyURLToClipboard; other
                ' named items are left unchanged.
                If sender Is ShareButtonItem Then
                    For Each baseItem As ButtonItem In CType(ShareButtonItem, ButtonItem).SubItems
                        If baseItem.Name = "" Then
                            If enabledCustomSendTo Then
                                baseItem.Visible = True
                            Else
                                baseItem.Visible = False
                            End If

                        ElseIf baseItem.Name = SaveToURLButtonItem.Name Then
                            If enableCopyURLToClipboard Then
                                baseItem.Visible = True
                            Else
                                baseItem.Visible = False
                            End If
                        End If

                    Next
                End If

                ' Within the task send-to button, only the sub-item named like
                ' TaskSendToURLButtonItem is touched, and it follows enableCopyURLToClipboard.
                If sender Is TaskSendToButtonItem Then
                    For Each baseItem As ButtonItem In CType(TaskSendToButtonItem, ButtonItem).SubItems
                        If baseItem.Name = TaskSendToURLButtonItem.Name Then
                            If enableCopyURLToClipboard Then
                                baseItem.Visible = True
                            Else
                                baseItem.Visible = False
                            End If
                        End If
                    Next
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Panel-level entry point that hands each non-excluded RibbonBar in the panel to the
        ''' Object overload, because a Control argument widens to Object.
        ''' </summary>
        Private Sub SetEnabledControlsWithChildren(ByVal sender As RibbonPanel, ByVal enabled As Boolean, ByVal setRecursive As Boolean, Optional ByVal enabledCustomSendTo As Boolean = True)
            ' A null panel or an empty control collection means nothing to do.
            If sender Is Nothing OrElse sender.Controls Is Nothing OrElse sender.Controls.Count = 0 Then
                Exit Sub
            End If

            For Each control As Control In sender.Controls

                'Exclusion
                If TypeOf control Is RibbonBar AndAlso Not SetEnabledControlsExcludeControls.Contains(CType(control, RibbonBar).Name.ToLower) Then
                    ' The bar name is lower-cased before the lookup, so
                    ' SetEnabledControlsExcludeControls is matched against lower-case names;
                    ' controls other than RibbonBar are ignored.
                    SetEnabledControlsWithChildren(control, enabled, setRecursive, enabledCustomSendTo)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Test, zda je evidována license pro dané tlačítko
        ''' </summary>
        Private Function SetEnabledControlsWithChildrenCheckExistsLicense(ByVal sender As Object) As Boolean
            ' Returns False for a null sender or when the check throws; every other sender reaches
            ' Return True.
            Try
                If sender Is Nothing Then
                    Return False
                End If
                ' Select Case True runs the first Case whose expression is True, here an identity
                ' test against the upload email button.
                Select Case True

                    Case sender Is Me.UploadEmailButton


                End Select

                'pokud bude evidowana license, ale nastavení button.Enabed se bude řídit zvenčí
                Return True
            Catch ex As Exception
                Try
                    ' The logging call is wrapped in its own Try, so a failure while building or
                    ' sending the debug message cannot escape and the function still returns
                    ' False.
                    ThrowDebugException("SetEnabledControlsWithChildrenCheckExistsLicense: " & vbCrLf & String.Format("sender: {0}", sender.ToString) & vbCrLf & ex.ToString, True, True)
                Catch
                End Try
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Nastaví položky v user organizace dle zadaného node. Aktualizuje viditelnost
        ''' </summary>
        Private Sub RefreshUserDefinedMenuOrgRibbonBar(nodeBase As NodeBase)
            ' Defaults of 0 and -1 represent a node that is neither a document type nor a
            ' document; the core overload then rebuilds only the global menu and leaves the
            ' type-specific button untouched.
            Dim nodeType As NodeType = 0
            Dim typeId As Integer = -1

            If nodeBase IsNot Nothing Then
                ' Deregistration templates are treated as document types; the type id is read only
                ' when the node is a File, otherwise it stays -1.
                If nodeBase.NodeType = NodeType.DocumentType OrElse nodeBase.NodeType = NodeType.DeregistrationTemplate Then
                    nodeType = NodeType.DocumentType

                    If TypeOf nodeBase Is Fundamentals.Model.Nodes.File Then
                        Dim file As Fundamentals.Model.Nodes.File
                        file = TryCast(nodeBase, Fundamentals.Model.Nodes.File)
                        If file IsNot Nothing Then
                            typeId = file.FileTypeId
                        End If
                    End If
                ElseIf nodeBase.NodeType = NodeType.Document OrElse nodeBase.NodeType = NodeType.Form Then
                    ' Forms are treated as documents; for a Document node with DocumentTypeId 12,
                    ' the call below receives (Document, 12).
                    nodeType = NodeType.Document

                    If TypeOf nodeBase Is Fundamentals.Model.Nodes.Document Then
                        Dim document As Fundamentals.Model.Nodes.Document
                        document = TryCast(nodeBase, Fundamentals.Model.Nodes.Document)
                        If document IsNot Nothing Then
                            typeId = document.DocumentTypeId
                        End If
                    End If
                End If

            End If

            ' This overload does not refresh the layout afterward, unlike the OUItem overload.
            RefreshUserDefinedMenuOrgRibbonBar(nodeType, typeId)

        End Sub

        ''' <summary>
        ''' Nastaví položky v user organizace dle zadaného node. Aktualizuje viditelnost
        ''' </summary>
        Private Sub RefreshUserDefinedMenuOrgRibbonBar(ouItem As OUItem)
            ' Same mapping as the NodeBase overload, but it works from the organization item's
            ' Type and TypeId.
            Dim nodeType As NodeType = 0
            Dim typeId As Integer = -1

            If ouItem IsNot Nothing Then
                ' Other item types leave nodeType at 0, so the core overload skips the
                ' type-specific menu.
                Select Case ouItem.Type
                    Case NodeType.DocumentType, NodeType.DeregistrationTemplate
                        nodeType = NodeType.DocumentType
                    Case NodeType.Document, NodeType.Form
                        nodeType = NodeType.Document
                End Select
                ' TypeId is taken for any non-null item, even when its type matched no case above.
                typeId = ouItem.TypeId
            End If

            RefreshUserDefinedMenuOrgRibbonBar(nodeType, typeId)

            ' Refreshes are needed so the ribbon repaints the rebuilt global and user-defined
            ' buttons.
            GlobalMenuButtonItem.Refresh()

            ' Hides the user-defined button whenever it has no sub-items, whatever visibility the
            ' core overload left it with.
            If UserDefinedOrgButtonItem.SubItems.Count <= 0 Then UserDefinedOrgButtonItem.Visible = False

            ' Spacing is recalculated only while the organisation tab is the active one.
            If OrganisationTab.Checked Then
                OrganizationBarItemsSpacing()
            End If
            UserDefinedOrgButtonItem.Refresh()
            UserMenuOrgItemContainer.Refresh()

            ' Recalculates the bar layout so hidden or resized buttons no longer take up space.
            OrganizationMainActionsBar.RecalcLayout()

        End Sub

        ''' <summary>
        ''' Nastaví položku global menu
        ''' </summary>
        Private Sub CheckGlobalMenu()
            'Bez documentType
            If GlobalMenu IsNot Nothing AndAlso GlobalMenu.ListItems.Count > 0 Then
                ' The global menu button and its container are shown only when GlobalMenu exists
                ' and has at least one item.
                GlobalMenuButtonItem.Visible = True
                GlobalMenuButtonItem.Text = GlobalMenu.DisplayTitle
                ' Sub-items are cleared with the same click handler that the new items receive
                ' before the list is rebuilt from GlobalMenu.
                GartaNiaRibbonButton_ClearSubItems(GlobalMenuButtonItem, AddressOf GlobalMenuButtonItem_Click)
                For Each userDefinedMenuItem As UserDefinedMenuItem In GlobalMenu.ListItems

                    Dim newButtonItem As New ButtonItem
                    newButtonItem.Text = userDefinedMenuItem.DisplayTitle
                    newButtonItem.ButtonStyle = eButtonStyle.TextOnlyAlways

                    ' A KeyData of zero or less means the item has no keyboard shortcut.
                    If userDefinedMenuItem.KeyData > 0 Then
                        newButtonItem.Shortcuts.Add(userDefinedMenuItem.KeyData)
                    End If

                    ' The Tag holds the menu item itself, so the click handler can tell which
                    ' entry was chosen.
                    newButtonItem.Tag = userDefinedMenuItem
                    AddHandler newButtonItem.Click, AddressOf GlobalMenuButtonItem_Click

                    GlobalMenuButtonItem.SubItems.Add(newButtonItem)
                Next
            Else
                ' When there is no global menu, the button is hidden and the shortcuts of its
                ' remaining sub-items are cleared, so hidden entries no longer hold those key
                ' combinations.
                GlobalMenuButtonItem.Visible = False
                If GlobalMenuButtonItem.SubItems IsNot Nothing Then
                    ' The cast to ButtonItem is needed to reach SubItems on this field.
                    For Each baseItem As BaseItem In CType(GlobalMenuButtonItem, ButtonItem).SubItems
                        baseItem.Shortcuts.Clear()
                    Next
                End If
            End If

            ' The container is shown only while the global menu has items; the core overload
            ' decides this from both menus instead.
            If GlobalMenu IsNot Nothing AndAlso GlobalMenu.ListItems.Count > 0 Then
                UserMenuOrgItemContainer.Visible = True
            Else
                UserMenuOrgItemContainer.Visible = False
            End If


        End Sub

        ''' <summary>
        ''' Nactení user menu v organizaci
        ''' </summary>
        ''' <param name="nodeType">5=document nebo 3=documenttype</param>
        Private Sub RefreshUserDefinedMenuOrgRibbonBar(ByVal nodeType As NodeType, ByVal typeId As Integer)
            'Bez documentType
            If GlobalMenu IsNot Nothing AndAlso GlobalMenu.ListItems.Count > 0 Then
                GlobalMenuButtonItem.Visible = True
                GlobalMenuButtonItem.Text = GlobalMenu.DisplayTitle
                GartaNiaRibbonButton_ClearSubItems(GlobalMenuButtonItem, AddressOf GlobalMenuButtonItem_Click)
                For Each userDefinedMenuItem As UserDefinedMenuItem In GlobalMenu.ListItems

                    Dim newButtonItem As New ButtonItem
                    newButtonItem.Text = userDefinedMenuItem.DisplayTitle
                    newButtonItem.ButtonStyle = eButtonStyle.TextOnlyAlways

                    If userDefinedMenuItem.KeyData > 0 Then
                        newButtonItem.Shortcuts.Add(userDefinedMenuItem.KeyData)
                    End If

                    newButtonItem.Tag = userDefinedMenuItem
                    AddHandler newButtonItem.Click, AddressOf GlobalMenuButtonItem_Click

                    GlobalMenuButtonItem.SubItems.Add(newButtonItem)
                Next
            Else
                GlobalMenuButtonItem.Visible = False
                If GlobalMenuButtonItem.SubItems IsNot Nothing Then
                    For Each baseItem As BaseItem In CType(GlobalMenuButtonItem, ButtonItem).SubItems
                        baseItem.Shortcuts.Clear()
                    Next
                End If
            End If


            ' The visibility before the rebuild is kept to detect a change, which decides below
            ' whether shortcuts need toggling.
            Dim oldVisibledState As Boolean = UserDefinedOrgButtonItem.Visible
            Dim isAddedShortcutSubItem As Boolean = False

            ' Only document types and documents have a type-specific menu; for any other nodeType,
            ' only the global menu part above runs.
            If nodeType = NodeType.DocumentType OrElse nodeType = NodeType.Document Then

                Dim userDefinedMenu As Fundamentals.Model.Menu.UserDefinedMenu

                ' The cache lookup is tried with the shared provider first, then once more with a
                ' cloned provider that the Using block disposes; if both fail, userDefinedMenu
                ' stays Nothing and the menu is treated as empty.
                Try
                    userDefinedMenu = UserDefinedMenuCache.GetUserDefinedContextMenu(My.MyApplication.Provider, typeId, nodeType, UserDefinedMenuStyle.ButtonItem, typeId)
                Catch
                    Try
                        Using provider As Fundamentals.Model.Providers.WebService.Provider = My.MyApplication.Provider.Clone
                            userDefinedMenu = UserDefinedMenuCache.GetUserDefinedContextMenu(provider, typeId, nodeType, UserDefinedMenuStyle.ButtonItem, typeId)
                        End Using
                    Catch
                    End Try
                End Try

                If userDefinedMenu IsNot Nothing AndAlso userDefinedMenu.ListItems.Count > 0 Then
                    'Kontrola permission
                    For i As Integer = userDefinedMenu.ListItems.Count - 1 To 0 Step -1
                        Dim MenuItem As UserDefinedMenuItem
                        MenuItem = userDefinedMenu.ListItems.Item(i)

                        ' Items bound to a report need ReportRun permission; items without one are
                        ' removed from the end backward, so RemoveAt does not shift indexes still
                        ' to be visited.
                        If MenuItem.ReportId > 0 AndAlso Not ReportPermissionCache.HasPermission(MyApplication.Provider, MenuItem.ReportId, Function_Enum.ReportRun) Then
                            userDefinedMenu.ListItems.RemoveAt(i)
                        End If
                    Next

                End If

                ' The button is rebuilt only when the check helper reports that its sub-items
                ' differ from the loaded menu.
                If UserDefinedMenuButton_CheckNeedRefeelSubItemsByMenu(UserMenuOrgItemContainer, userDefinedMenu, "UserDefinedOrgButtonItem") Then
                    If userDefinedMenu IsNot Nothing AndAlso userDefinedMenu.ListItems.Count > 0 Then
                        ' The Tag keeps the menu id, and the document icon is used for every
                        ' type-specific menu.
                        UserDefinedOrgButtonItem.Tag = userDefinedMenu.MenuId
                        UserDefinedOrgButtonItem.Visible = True
                        UserDefinedOrgButtonItem.Text = userDefinedMenu.DisplayTitle
                        'User menu v případě dokumentu
                        UserDefinedOrgButtonItem.Image = Images.GetBitmap(Icon_Enum.Icon_420_File_Document16, ImageResolution.IconResolution16)
                        GartaNiaRibbonButton_ClearSubItems(UserDefinedOrgButtonItem, AddressOf UserDefinedButtonItem_Click)

                        ' Marks that shortcuts were just attached to the new sub-items, so the
                        ' separate shortcut toggle below is skipped.
                        isAddedShortcutSubItem = True

                        For Each userDefinedMenuItem As UserDefinedMenuItem In userDefinedMenu.ListItems

                            Dim newButtonItem As New ButtonItem
                            newButtonItem.Text = userDefinedMenuItem.DisplayTitle
                            newButtonItem.ButtonStyle = eButtonStyle.TextOnlyAlways

                            If userDefinedMenuItem.KeyData > 0 Then
                                newButtonItem.Shortcuts.Add(userDefinedMenuItem.KeyData)
                            End If

                            newButtonItem.Tag = userDefinedMenuItem
                            AddHandler newButtonItem.Click, AddressOf UserDefinedButtonItem_Click

                            UserDefinedOrgButtonItem.SubItems.Add(newButtonItem)
                        Next
                    End If

                End If

                ' Visibility always follows the filtered menu, whether or not the button was
                ' rebuilt; a menu with every item removed by the permission filter hides the
                ' button.
                UserDefinedOrgButtonItem.Visible = Not userDefinedMenu Is Nothing AndAlso userDefinedMenu.ListItems.Count > 0
                UserDefinedOrgButtonItem.Refresh()

                ' If visibility changed without a rebuild, shortcuts on the existing sub-items are
                ' added or removed to match, e.g. a button that goes from visible to hidden has
                ' its shortcuts removed.
                If Not oldVisibledState = UserDefinedOrgButtonItem.Visible And Not isAddedShortcutSubItem Then
                    UserDefinedOrgButtonItem_AddOrRemoveShortcutsToSubItems(userDefinedMenu, UserDefinedOrgButtonItem, UserDefinedOrgButtonItem.Visible)
                End If

                ' The shared container stays visible while either the global menu or the
                ' type-specific menu has items.
                If (GlobalMenu IsNot Nothing AndAlso GlobalMenu.ListItems.Count > 0) OrElse (userDefinedMenu IsNot Nothing AndAlso userDefinedMenu.ListItems.Count > 0) Then
                    UserMenuOrgItemContainer.Visible = True
                Else
                    UserMenuOrgItemContainer.Visible = False
                End If

                ' When the button is hidden, the container is refreshed and the bar relaid out so
                ' the freed space is reclaimed.
                If UserDefinedOrgButtonItem.Visible = False Then
                    UserMenuOrgItemContainer.Refresh()
                    OrganizationMainActionsBar.RecalcLayout()
                End If

            End If
        End Sub

#End Region

    End Class

End Namespace
