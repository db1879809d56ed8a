' Handles ribbon-state events for the explorer form. It keeps the keyboard shortcuts of
' user-defined menu sub-buttons in step with the menu model and limits ribbon-bar shortcuts to the
' bars of the enabled panel. It also sets up the show-version button from the selected item's
' versions and permissions, and builds the window title from a setting template. Tree selection
' flows through OnOUTreeNodeChanged into the LastSelected properties, whose setters rebuild the
' header only on change. The show-version setup calls HasViewPermissions, which reads the lazily
' cached shortcut setting once per form instance.
Imports DevComponents.DotNetBar
Imports GartaNia.CommonClassesFW
Imports GartaNia.Database
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.DocumentVersion
Imports GartaNia.Fundamentals.Model.HotKeys
Imports GartaNia.Fundamentals.Model.Menu
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Templates
Imports GartaNia.My.Resources
Imports GartaNia.Client.GartaNia_ApplicationContext
Imports GartaNia.Fundamentals.Classes
Imports System.Text
Imports Gartania.StringHelperFunctions

Namespace UserInterface.Forms

    Partial Public Class GartaNiaExplorer
        Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase
        Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

#Region " Methods "

#Region "Ribbon Buttons"

        ''' <summary>
        ''' Compares the menu model with the button's sub-items and copies each matched item's
        ''' KeyData into the sub-button's Shortcuts. Problems are gathered in s and reported through
        ''' one debug exception after all sub-buttons are processed, so matched sub-buttons already
        ''' have their shortcuts by then. Each later assignment to s replaces the earlier one; only
        ''' the count-mismatch case appends an item listing.
        ''' </summary>
        Private Sub UserDefinedOrgButtonItem_AddOrRemoveShortcutsToSubItems(menu As GartaNia.Fundamentals.Model.Menu.UserDefinedMenu, ByVal buttonWithUDM As GartaNiaRibbonButton, ByVal isVisibleButtonOrItsParent As Boolean)
            If buttonWithUDM Is Nothing Then Exit Sub

            ' s stays empty while menu and button agree. Any non-empty value at the end triggers
            ' the debug report.
            Dim s As String = String.Empty
            If isVisibleButtonOrItsParent Then

                ' First consistency case: the menu is absent or empty while the visible button
                ' still carries sub-items.
                If menu Is Nothing OrElse menu.ListItems.Count = 0 Then
                    If buttonWithUDM.SubItems IsNot Nothing AndAlso buttonWithUDM.SubItems.Count > 0 Then
                        s = "There is empty menu and not empty visible buttonWithUDM"
                    End If
                ElseIf menu IsNot Nothing AndAlso menu.ListItems.Count > 0 Then
                    If buttonWithUDM.SubItems Is Nothing OrElse buttonWithUDM.SubItems.Count = 0 Then
                        s = "There is not empty menu and empty visible buttonWithUDM"
                    ElseIf buttonWithUDM.SubItems IsNot Nothing AndAlso menu.ListItems.Count <> buttonWithUDM.SubItems.Count Then
                        s = "There are different count of subitems in menu and visible buttonWithUDM"
                        Dim sDebug As New StringBuilder
                        ' Building the listing is wrapped so that a failure is reported as its own
                        ' debug exception and does not stop the shortcut sync below.
                        Try
                            If menu.ListItems IsNot Nothing AndAlso menu.ListItems.Count > 0 Then
                                sDebug.AppendLine("In menu there are next items:")
                                For Each menuItem As UserDefinedMenuItem In menu.ListItems
                                    If menuItem Is Nothing OrElse String.IsNullOrEmpty(menuItem.Title) Then
                                        sDebug.AppendLine(vbTab & "Empty item")
                                    Else
                                        sDebug.AppendLine(vbTab & $"{menuItem.Title} (MenuId: {menuItem.MenuId}, ReportId: {menuItem.ReportId})")
                                    End If
                                Next
                            End If
                            If buttonWithUDM.SubItems IsNot Nothing AndAlso buttonWithUDM.SubItems.Count > 0 Then
                                sDebug.AppendLine("In buttonWithUDM there are next items:")
                                For Each subButtonItem As ButtonItem In buttonWithUDM.SubItems
                                    If subButtonItem Is Nothing OrElse String.IsNullOrEmpty(subButtonItem.Text) Then
                                        sDebug.AppendLine(vbTab & "Empty item")
                                    Else
                                        sDebug.AppendLine(vbTab & $"{subButtonItem.Text}")
                                    End If
                                Next
                            End If
                        Catch ex As Exception
                            CommonFunctions.ThrowDebugException(ex, True, True)
                        End Try
                        If Not String.IsNullOrEmpty(sDebug.ToString) Then
                            s &= vbNewLine & sDebug.ToString
                        End If
                    End If
                End If
                ' Each sub-button is tied to its menu item only through the MenuItemId of the
                ' UserDefinedMenuItem stored in its Tag. Sub-buttons without such a Tag are
                ' flagged and skipped.
                For Each subButtonItem As ButtonItem In buttonWithUDM.SubItems
                    If subButtonItem.Tag Is Nothing OrElse Not (TypeOf subButtonItem.Tag Is UserDefinedMenuItem) Then
                        s = String.Format("There are subButton {0} with empty Tag", subButtonItem.Text)
                        Continue For
                    End If
                    ' -1 marks a Tag that yielded no menu item id. Such sub-buttons are flagged
                    ' and get no shortcut changes.
                    Dim id As Integer = -1
                    Dim tagMenuItem As UserDefinedMenuItem = TryCast(subButtonItem.Tag, UserDefinedMenuItem)
                    If tagMenuItem IsNot Nothing Then
                        id = tagMenuItem.MenuItemId
                    End If
                    If id = -1 Then
                        s = String.Format("There are subButton {0} with wrong Tag", subButtonItem.Text)
                        Continue For
                    End If
                    Dim finded As Boolean = False
                    If menu IsNot Nothing Then
                        ' The loop does not stop at the first match. If two list items share an
                        ' id, each match clears and re-adds, so the last one's KeyData wins.
                        For Each listItem As UserDefinedMenuItem In menu.ListItems
                            If listItem.MenuItemId = id Then
                                finded = True
                                subButtonItem.Shortcuts.Clear()
                                ' A KeyData of zero or less means no shortcut, so the sub-button
                                ' is left with an empty Shortcuts collection after the clear.
                                If listItem.KeyData > 0 Then
                                    subButtonItem.Shortcuts.Add(listItem.KeyData)
                                End If
                            End If
                        Next
                    End If

                    If Not finded Then
                        s = String.Format("Not finded item menu for subButton {0}", subButtonItem.Text)
                    End If
                Next
                ' Reporting happens only after every sub-button has been processed. Exit Sub only
                ' skips the remaining empty tail of the method.
                If Not String.IsNullOrEmpty(s) Then
                    CommonFunctions.ThrowDebugException("Debug exception: RDX Say: " & s)
                    Exit Sub 'И кинем ошибку на наших серверах.
                End If

            Else
                ' When neither the button nor its parent is visible, every sub-item loses its key
                ' bindings regardless of the menu contents.
                For Each subButtonItem As ButtonItem In buttonWithUDM.SubItems
                    subButtonItem.Shortcuts.Clear()
                Next
            End If
        End Sub

        ''' <summary>
        ''' Keeps the organization button's enabled state identical to its container's, so disabling
        ''' the container also disables the button.
        ''' </summary>
        Private Sub UserMenuOrgItemContainer_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserMenuOrgItemContainer.EnabledChanged

            Me.UserDefinedOrgButtonItem.Enabled = UserMenuOrgItemContainer.Enabled

        End Sub

        ''' <summary>
        ''' Diagnostic tracing only. It writes only when the debug file exists and
        ''' Debug_CheckRibbonButtons_NeedTrack is set. For a ribbon button it logs the name, a
        ''' status of "+"/"-" for Enabled then Visible (enabled but hidden gives "CurrButton -
        ''' evs+-"), ribbon info and a trimmed stack trace.
        ''' </summary>
        Private Sub AnyControl_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs)

            ' The Catch is empty, so any error raised while tracing is swallowed and never
            ' propagates out of the enabled-change event.
            Try
                If General.Debug_CheckExistsDebugFile("DEBUG_103636.txt") AndAlso Me.Debug_CheckRibbonButtons_NeedTrack Then
                    Dim currButton As GartaNiaRibbonButton = TryCast(sender, GartaNiaRibbonButton)
                    If currButton IsNot Nothing Then
                        Dim statusString As String = String.Format("CurrButton - evs{0}{1}", CStr(IIf(currButton.Enabled, "+", "-")), CStr(IIf(currButton.Visible, "+", "-")))
                        Dim sStackTrack As String = System.Environment.StackTrace
                        If Not String.IsNullOrEmpty(sStackTrack) Then
                            ' The header marks whether the change came through a call chain
                            ' containing "Focus". The trace is then cut to 2200 characters.
                            If sStackTrack.Contains("Focus") Then
                                sStackTrack = "~~~~~~ Focus ~~~~~~" & sStackTrack & vbNewLine
                            Else
                                sStackTrack = "====== Not Focus ======" & sStackTrack & vbNewLine
                            End If
                            Dim s As New StringBuilder
                            s.AppendLine(String.Format("++++++++++++++ CurrButton.Name: {0} ++++++++++++++", currButton.Name))
                            If Not String.IsNullOrEmpty(statusString) Then
                                s.Append(String.Format("Status: {0}", statusString) & vbNewLine)
                            End If
                            CommonFunctions.Debug_GetRibbonInfo(currButton, 1, s, CommonFunctions.Debug_GetMainRibbonInfoContents.RibbonButtons, Nothing)
                            Dim myCurrButtonStatus = currButton.Enabled
                            sStackTrack = sStackTrack.CutLongText(2200, "...")
                            s.AppendLine(sStackTrack)
                            If Not String.IsNullOrEmpty(s.ToString) Then
                                General.Debug_CheckExistsDebugFileAndTrackToIt(s.ToString, "DEBUG_103636.txt")
                            End If
                        End If
                    End If
                    ' A ribbon bar sender gets its own entry, with ribbon-bar info and a stack
                    ' trace cut to 2500 characters.
                    If sender IsNot Nothing AndAlso TypeOf sender Is RibbonBar Then
                        Dim senderRibbonBar As RibbonBar = TryCast(sender, RibbonBar)
                        If senderRibbonBar IsNot Nothing Then
                            Dim s As New StringBuilder
                            Dim sStackTrack As String = System.Environment.StackTrace
                            If Not String.IsNullOrEmpty(sStackTrack) Then
                                Dim sIsFocused As Boolean = sStackTrack.Contains("Focus")
                            End If
                            sStackTrack = sStackTrack.CutLongText(2500, "...")
                            s.AppendLine(String.Format("++++++++++++++ SenderRibbonBar.Name: {0} ++++++++++++++", senderRibbonBar.Name))

                            CommonFunctions.Debug_GetRibbonInfo(senderRibbonBar, 1, s, CommonFunctions.Debug_GetMainRibbonInfoContents.RibbonBars, Nothing)
                            Dim sRibbonBarSR As String = String.Format("Bar - evs{0}{1}{2}", CStr(IIf(senderRibbonBar.Enabled, "+", "-")), CStr(IIf(senderRibbonBar.Visible, "+", "-")), CStr(IIf(senderRibbonBar.ShortcutsEnabled, "+", "-")))
                            s.AppendLine(sStackTrack)
                            If Not String.IsNullOrEmpty(s.ToString) Then
                                General.Debug_CheckExistsDebugFileAndTrackToIt(s.ToString, "DEBUG_103636.txt")
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Before enabling a button, turns off at most one other enabled editing button, checked in
        ''' the order Journal, Properties, AB Properties, Task, because of the ElseIf chain.
        ''' Example: enabling PropertiesButtonItem while Journal and Task are enabled disables only
        ''' Journal. Passing False changes only the given button.
        ''' </summary>
        Private Sub SetPropertiesButtonEnabled(ByVal button As GartaNiaRibbonButton, ByVal enabled As Boolean)

            If button IsNot Me.JournalEditButtonItem AndAlso Me.JournalEditButtonItem.Enabled AndAlso enabled Then
                Me.JournalEditButtonItem.Enabled = False
            ElseIf button IsNot Me.PropertiesButtonItem AndAlso Me.PropertiesButtonItem.Enabled AndAlso enabled Then
                Me.PropertiesButtonItem.Enabled = False
            ElseIf button IsNot Me.ABPropertiesButtonItem AndAlso Me.ABPropertiesButtonItem.Enabled AndAlso enabled Then
                Me.ABPropertiesButtonItem.Enabled = False
            ElseIf button IsNot Me.TaskEditButtonItem AndAlso Me.TaskEditButtonItem.Enabled Then
                If enabled Then
                    Me.TaskEditButtonItem.Enabled = False
                End If
            End If

            ' Applied in every case, after any other button has been switched off.
            button.Enabled = enabled

        End Sub

        ''' <summary>
        ''' When a panel becomes enabled, only that panel's ribbon bars keep shortcuts active. The
        ''' signing panel additionally re-enables its buttons.
        ''' </summary>
        Private Sub RibbonPanel_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles EPRibbonPanel.EnabledChanged, SigningRibbonPanel.EnabledChanged, OrganizationRibbonPanel.EnabledChanged,
        TaskRibbonPanel.EnabledChanged, TaxonomiRibbonPanel.EnabledChanged, MailListRibbonPanel.EnabledChanged,
        RecycleBinRibbonPanel.EnabledChanged, OneDriveRibbonPanel.EnabledChanged, AgendaRibbonPanel.EnabledChanged, AddressRibbonPanel.EnabledChanged,
        MediaRibbonPanel.EnabledChanged, SearchRibbonPanel.EnabledChanged

            If sender IsNot Nothing AndAlso TypeOf sender Is RibbonPanel Then
                Dim currentPanel As RibbonPanel = DirectCast(sender, RibbonPanel)
                If currentPanel.Enabled Then
                    RibbonPanel_SetAllChildRibbonBarsShortcutsEnabled(currentPanel)
                    If currentPanel Is Me.SigningRibbonPanel Then
                        Me.SigningEnableRibbonButtons()
                    End If
                End If
                ' Runs on both enabling and disabling of the mail list panel, so the media tab is
                ' hidden either way.
                If sender Is Me.MailListRibbonPanel Then Me.MediaTabItem.Visible = False
            End If
        End Sub

        ''' <summary>
        ''' Walks every ribbon panel of MainRibbon and sets ShortcutsEnabled True on bars of
        ''' currentPanel and False on all other bars. As a result, key presses resolve only on the
        ''' active panel. Children that are not ribbon bars are left untouched.
        ''' </summary>
        Private Sub RibbonPanel_SetAllChildRibbonBarsShortcutsEnabled(ByVal currentPanel As RibbonPanel)
            If currentPanel IsNot Nothing Then
                For Each panelControl As Control In Me.MainRibbon.Controls
                    If panelControl IsNot Nothing AndAlso TypeOf panelControl Is RibbonPanel Then
                        Dim rp As RibbonPanel = DirectCast(panelControl, RibbonPanel)
                        If rp.Controls IsNot Nothing Then
                            For Each barControl As Control In rp.Controls
                                If TypeOf barControl Is RibbonBar Then
                                    DirectCast(barControl, RibbonBar).ShortcutsEnabled = (rp Is currentPanel)
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        End Sub

#Region " ShowVersion "
        ''' <summary> Description: Allow to show buttons for (NOT)IgnorePermissionsForShortcuts, Shortcuts,
        ''' This setting determine allowing to ignore permissions and show all versions for ShortCuts:
        ''' 10018 - Never (default)
        ''' 10017 - According to user permissions
        ''' </summary>
        Private ReadOnly Property IgnorePermissionsForShortcuts As Boolean
            Get
                ' The setting is read once and cached in the nullable field, so later changes to
                ' the setting are not seen by this form instance. The result is True only for the
                ' AccordingToUserPermissions value; every other value gives False.
                If _IgnorePermissionsForShortcuts Is Nothing Then
                    Dim sv = GartaNia.Fundamentals.Model.Settings.AllSettings(SettingEnum.ShowCrossreferenceFromShortcuts)
                    Dim setting As SettingDropDownItemNew = DirectCast(sv.Value, DropDownValueNew).Value(TypeSetting.BaseSetting)
                    _IgnorePermissionsForShortcuts = (setting = SettingDropDownItemNew.ShowCrossreferencesFromShortcuts_AccordingToUserPermissions)
                End If
                Return _IgnorePermissionsForShortcuts.Value
            End Get
        End Property

        Private Sub ShowVersionButtonItem_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowVersionButtonItem.EnabledChanged
            ' Reacts only to the show-version button's own enabled changes.
            If sender IsNot Me.ShowVersionButtonItem Then Exit Sub
            Dim showVersionButtonItemForButton As GartaNiaRibbonButton = CType(sender, GartaNiaRibbonButton)
            If showVersionButtonItemForButton.Enabled Then
            End If
        End Sub

        Private Sub ShowVersionButtonItemSetParameters(ByVal selectedOuItem As OU.OUItem, ByVal permission As ClientObjects.Permission)
            ' With no selection, or for an admin, the button becomes a single button. Passing -1
            ' as majorVersion makes needShowLatestPublishedVersion False, so it gets the
            ' latest-draft shortcut and description.
            If selectedOuItem Is Nothing OrElse Common.MyApplication.Provider.IsAdmin Then
                ShowVersionButtonItemSetSingleOrComplex(False, -1, -1)
                Exit Sub
            End If

            Dim canViewPublishVersion As Boolean = False
            Dim canViewDraftVersion As Boolean = False
            Dim hasPermissions As Boolean = False

            ' The permission flags start False because HasViewPermissions only ever sets them to
            ' True.
            hasPermissions = HasViewPermissions(selectedOuItem, permission, canViewPublishVersion, canViewDraftVersion)

            ' In this path the button is always forced into single, non-expanding mode, whatever
            ' the permissions allow.
            Me.ShowVersionButtonItem.AutoExpand = False
            Me.ShowVersionButtonItem.ShowSubItems = False
            Me.ShowVersionButtonItem.AutoExpandOnClick = False

            Me.ShowVersionButtonItem.Enabled = hasPermissions

            'BUG 43800 Показывать последнюю публикацию для документа у которого нет permission на существующие версии под полностью опубликованными документами.
            'Отрефакторили, чтобы при 2008 не была сложная кнопка и при включенном ShowCrossreferenceFromShortcuts позколяла просмотреть при отсутствии полного доступа последнюю версию.
            Dim canViewSingleButtonS = Not canViewPublishVersion AndAlso canViewDraftVersion

            ' When the selected tab maps to 0, the button's pseudo hot keys are rewritten with
            ' action None and no tab-specific handling follows.
            Dim rtei As RibbonTabEnumItem = GetRibbonTabEnumItemByMainRibbonSelectedTab()
            If rtei = 0 Then
                HotKeysManager.RewritePseudoHotKeysForGartaNiaRibbonButton(Me.ShowVersionButtonItem, HotKey.HotKeyAction.None)
                Exit Sub
            End If
            ' On the media tab the media show button gets the same None rewrite.
            If rtei = RibbonTabEnumItem.MediaTabItem Then
                HotKeysManager.RewritePseudoHotKeysForGartaNiaRibbonButton(Me.Media_ShowButton, HotKey.HotKeyAction.None)
            End If
        End Sub

        ''' <summary>
        ''' Decides whether the item has a viewable version and reports which kinds through the
        ''' ByRef flags. Those flags are only ever set True, never reset, so callers must start them
        ''' as False. Linked documents are always fully viewable.
        ''' </summary>
        Public Function HasViewPermissions(ByVal selectedOuItem As OU.OUItem, ByVal permission As ClientObjects.Permission, ByRef canViewPublishVersion As Boolean, ByRef CanViewDraftVersion As Boolean) As Boolean

            Dim result As Boolean = False

            If selectedOuItem.IsLinkedDocument Then
                result = True
                canViewPublishVersion = True
                CanViewDraftVersion = True
            Else
                ' Viewing requires that the item is not a template reference and has at least one
                ' non-zero version. It also needs either a shortcut with the ignore-permissions
                ' setting, or a non-journalized daily mail document, or ApplicationView
                ' permission. Example: a shortcut at 2.0 with the setting on gives True, publish
                ' True, draft False.
                result = Not selectedOuItem.IsTemplateReference AndAlso (
                (IgnorePermissionsForShortcuts AndAlso selectedOuItem.IsShortCut) OrElse (selectedOuItem.IsNotJournalizedDailyMailDocument OrElse permission.HasPermission([Function].Function_ApplicationView))) AndAlso (selectedOuItem.MajorVersion <> 0 Or selectedOuItem.MinorVersion <> 0)

                If (result And selectedOuItem.MajorVersion <> 0) Then
                    canViewPublishVersion = True
                End If

                ' Draft-only items (major 0, minor greater than 0) also need EditUnpublished or
                ' ShowActiveVersion. Because AndAlso binds tighter than OrElse, a shortcut with
                ' the ignore setting yields True here regardless of the earlier result.
                If selectedOuItem.MajorVersion = 0 AndAlso selectedOuItem.MinorVersion > 0 Then
                    result = result AndAlso (permission.HasPermission([Function].Function_DocumentEditUnpublished) OrElse permission.HasPermission([Function].Function_ShowActiveVersion)) OrElse
                             (selectedOuItem.IsShortCut AndAlso IgnorePermissionsForShortcuts)
                End If

                ' The draft flag follows the final result, so a draft-only item that failed the
                ' extra permission check reports no draft access.
                If (result And selectedOuItem.MinorVersion > 0) Then
                    CanViewDraftVersion = True
                End If
            End If

            Return result
        End Function

        ''' <summary>
        ''' In complex mode the button drops down a version list, and its shortcuts are cleared
        ''' while its tooltip is rewritten. In single mode a positive majorVersion binds the
        ''' latest-published shortcut and description. Zero or -1 binds the latest-draft ones.
        ''' </summary>
        Private Sub ShowVersionButtonItemSetSingleOrComplex(needSetAsComplex As Boolean, majorVersion As Integer, minorVersion As Integer)
            If needSetAsComplex Then
                'Дает возможность выбрать версию
                Me.ShowVersionButtonItem.AutoExpand = True
                Me.ShowVersionButtonItem.ShowSubItems = True
                Me.ShowVersionButtonItem.AutoExpandOnClick = True
                Dim ttDescr As String = Label.GetLabel("@Document_ShowDocument")
                Me.ShowVersionButtonItem.ButtonDescription = ttDescr
                HotKeysManager.ClearShortCutsAndRewriteToolTip(Me.ShowVersionButtonItem, ttDescr)
            Else
                Dim needShowLatestPublishedVersion As Boolean = majorVersion > 0
                Me.ShowVersionButtonItem.AutoExpand = False
                Me.ShowVersionButtonItem.ShowSubItems = False
                Me.ShowVersionButtonItem.AutoExpandOnClick = False
                If needShowLatestPublishedVersion Then
                    HotKeysManager.SetShortCut(Me.ShowVersionButtonItem, HotKey.HotKeyAction.ShowLatestPublishedVersion)
                    Me.ShowVersionButtonItem.ButtonDescription = Label.GetLabel("@General_ShowLatestPublishedVersion")
                Else
                    HotKeysManager.SetShortCut(Me.ShowVersionButtonItem, HotKey.HotKeyAction.ShowLatestDraftVersion)
                    Me.ShowVersionButtonItem.ButtonDescription = Label.GetLabel("@General_ShowLatestDraftVersion")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Recalculates the ribbon only when the OU tree's focus state differs between the two
        ''' snapshots taken with ShowVersionButtonItemViewGetCurrent. It is skipped when checks are
        ''' suppressed or either snapshot is missing.
        ''' </summary>
        Public Sub OrganizationEditRibbonBarRecalcLayout(ByVal showVersionButtonItemViewStart As ShowVersionButtonItemView, ByVal showVersionButtonItemViewEnd As ShowVersionButtonItemView)
            If Me.IgnoreCheckRibbonButtons Then Exit Sub
            If showVersionButtonItemViewStart Is Nothing OrElse showVersionButtonItemViewEnd Is Nothing Then
                Exit Sub
            ElseIf showVersionButtonItemViewStart.OuTreeFocused = showVersionButtonItemViewEnd.OuTreeFocused Then
                Exit Sub
            End If
            Me.RecalcRibbon(True, False)

        End Sub

        Public Function ShowVersionButtonItemViewGetCurrent() As ShowVersionButtonItemView
            Dim currentView As New ShowVersionButtonItemView

            ' Focused is read only on the UI thread. From another thread, OuTreeFocused keeps the
            ' value the new object was constructed with.
            If currentView IsNot Nothing AndAlso Not Me.OUTree.InvokeRequired Then
                If Me.OUTree.Focused Then
                    currentView.OuTreeFocused = True
                Else
                    currentView.OuTreeFocused = False
                End If
            End If

            Return currentView
        End Function

        ''' <summary>
        ''' Serves both the show-version and media show buttons. It needs a validated document store
        ''' and hands multi-selection to ShowSelectedDocuments. Otherwise it shows the single
        ''' selected OU item.
        ''' </summary>
        Private Sub ShowVersionButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ShowVersionButtonItem.Click, Media_ShowButton.Click

            If sender Is Nothing Then
                CommonFunctions.ThrowDebugException("RDX say: 42389 ShowVersionButtonItem_Click sender is nothing")
                Exit Sub
            End If

            ' In complex mode a click on the show-version button only opens its version list, so
            ' nothing is shown yet.
            If sender Is Me.ShowVersionButtonItem And Me.ShowVersionButtonItem.ShowSubItems Then
                'Просто раскрыли список
                Exit Sub
            End If
            ' Validation runs only when the directory is not already marked as validated.
            Dim pathExists As Boolean = My.Application.IsDirectoryValidated OrElse My.Application.ValidateDocumentStore()
            If pathExists Then
                If ExporerMultipleSelectionExist Then
                    ShowSelectedDocuments()
                    Exit Sub
                End If

                Dim oItem As Object = GartaNia.Client.Common.MyApplication.ExplorerManager.GetSelectedItem(Nothing)
                If oItem IsNot Nothing AndAlso TypeOf (oItem) Is OU.OUItem Then
                    Dim oItem1 As OU.OUItem = TryCast(oItem, OU.OUItem)
                    If oItem1 Is Nothing Then
                        CommonFunctions.ThrowDebugException("RDX says: Wrong type of OUItem in ShowVersionButtonItem_Click")
                        Exit Sub
                    End If
                    If sender Is Me.ShowVersionButtonItem Then

                        Dim document As Fundamentals.Model.DocumentVersion = Fundamentals.Model.DocumentVersion.LoadLatest(Common.MyApplication.Provider, oItem1.Id)
                        Dim showVersionType As ShowDocumentTypeVersion
                        ' When the latest version is a draft and the permissions read for
                        ' Me.OUItem's id include neither EditUnpublished nor ShowActiveVersion,
                        ' the item is handled specially. A never-published item opens its active
                        ' version directly; otherwise only the non-shortcut view is offered.
                        If document.MinorVersion > 0 Then
                            Dim docPerm = CommonFunctions.DocumentPermission(Me.OUItem.Id)
                            'BUG 45251
                            If Not docPerm.HasPermission([Function].Function_DocumentEditUnpublished) AndAlso Not docPerm.HasPermission([Function].Function_ShowActiveVersion) Then
                                If oItem1.MajorVersion = 0 Then
                                    Me.Document_ShowActiveVersion(oItem1)
                                    Exit Sub
                                Else
                                    showVersionType = ShowDocumentTypeVersion.NotForShortcutOnly
                                End If
                            Else
                                ' With either draft permission, the version choice follows the
                                ' user's permissions.
                                showVersionType = ShowDocumentTypeVersion.AllByPermission
                            End If
                        Else
                            showVersionType = ShowDocumentTypeVersion.NotForShortcutOnly
                        End If
                        Me.Document_ShowSpecVersion(oItem1, showVersionType, Me.CurrentExplorer)
                    End If
                    ' The media button always opens the active version, without the version-type
                    ' decision.
                    If sender Is Media_ShowButton Then
                        Me.Document_ShowActiveVersion(oItem1)
                    End If
                End If
            End If

        End Sub

#End Region

#End Region

#Region " FileNumber and OuItemTitle for explorer Header "

        '''<remarks>Bug 51587</remarks>
        Private Property LastSelectedOUItemTitle As String
            Get
                Return _LastSelectedOUItemTitle
            End Get
            Set(ByVal value As String)
                ' The header is rebuilt only on a real change. VB string comparison treats Nothing
                ' and an empty string as equal, so setting "" over Nothing does not rebuild it.
                Dim changed As Boolean = _LastSelectedOUItemTitle <> value
                _LastSelectedOUItemTitle = value
                If changed Then SetHeaderOfGartaNiaExplorer()
            End Set
        End Property

        '''<remarks>Bug 51587</remarks>
        Public Property LastSelectedFileNumber As String
            Get
                Return _LastSelectedFileNumber
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = _LastSelectedFileNumber <> value
                _LastSelectedFileNumber = value
                If changed Then SetHeaderOfGartaNiaExplorer()
            End Set
        End Property

        ''' <summary>If some OuItem has been seletced, then we need to get value and file number of currently selected item.
        ''' </summary>
        ''' <remarks>Bug 51587</remarks>
        Private Sub OnOUTreeNodeChanged(nodeBase As GartaNia.Fundamentals.Model.Nodes.NodeBase)
            ' Selection changes are ignored while the lost-focus debug handler is executing.
            If nodeBase Is Nothing OrElse GartaNiaRibbonButton.DebugGotLostFocusHandlerExecuting Then Exit Sub
            Dim ouItemTitle As String = String.Empty
            Dim fileNumber As String = String.Empty
            ' Files and closed files supply a title and, when the node is a File, its number. The
            ' document lists supply only a title, and file folders supply a title and the folder's
            ' file number. Any other node type supplies neither.
            Select Case nodeBase.NodeType
                Case NodeType.File, NodeType.ClosedFile
                    ouItemTitle = nodeBase.Name
                    If TypeOf nodeBase Is Fundamentals.Model.Nodes.File Then
                        Dim fileNode = TryCast(nodeBase, Fundamentals.Model.Nodes.File)
                        If fileNode IsNot Nothing Then fileNumber = fileNode.Number
                    End If
                Case NodeType.AllDocuments, NodeType.AllInJournalDocuments
                    ouItemTitle = nodeBase.Name
                Case NodeType.FileFolder
                    ouItemTitle = nodeBase.Name
                    Dim folderNode = TryCast(nodeBase, GartaNia.Fundamentals.Model.Nodes.FileFolder)
                    If folderNode IsNot Nothing Then fileNumber = folderNode.FileNumber
            End Select
            ' An empty title leaves the previous title in place, while the file number is always
            ' replaced. Example: selecting All Documents after a file takes its name as title and
            ' clears the number.
            If Not String.IsNullOrEmpty(ouItemTitle) Then Me.LastSelectedOUItemTitle = ouItemTitle
            If Not String.IsNullOrEmpty(fileNumber) Then
                Me.LastSelectedFileNumber = fileNumber
            Else
                Me.LastSelectedFileNumber = String.Empty
            End If
        End Sub


        ''' <summary>
        ''' Builds the window title from the general SettingsField9 template by substituting
        ''' OBJECT_TITLE and PROJECT_NUMBER. OBJECT_TITLE is replaced only when a title exists;
        ''' otherwise the token stays literal. PROJECT_NUMBER is always replaced, so with an empty
        ''' number "OBJECT_TITLE - PROJECT_NUMBER" and title "Budget" yields "Budget - ".
        ''' </summary>
        Private Sub SetHeaderOfGartaNiaExplorer()
            Dim sv As GartaNia.Fundamentals.Model.Setting.Setting = GartaNia.Fundamentals.Model.Settings.AllSettings(SettingEnum.SettingsField9)
            Dim generalProjectSetting As StringValue = TryCast(sv.Value, StringValue)
            Dim projectSettingsValue As String = String.Empty
            If generalProjectSetting IsNot Nothing Then
                projectSettingsValue = generalProjectSetting.Value(TypeSetting.GeneralSetting)
            End If

            Try
                If Not String.IsNullOrEmpty(projectSettingsValue) AndAlso Not String.IsNullOrEmpty(Me.LastSelectedOUItemTitle) AndAlso projectSettingsValue.Contains("OBJECT_TITLE") Then
                    projectSettingsValue = projectSettingsValue.Replace("OBJECT_TITLE", Me.LastSelectedOUItemTitle)
                End If

                If Not String.IsNullOrEmpty(projectSettingsValue) AndAlso projectSettingsValue.Contains("PROJECT_NUMBER") Then
                    projectSettingsValue = projectSettingsValue.Replace("PROJECT_NUMBER", Me.LastSelectedFileNumber)
                End If

            Catch ex As Exception
                ' A failed substitution is reported, and the empty value sends the title to the
                ' default application name below.
                CommonFunctions.ThrowDebugException("Debug error in SetHeaderOfGartaNiaExplorer" & vbNewLine & ex.ToString, True, True)
                projectSettingsValue = String.Empty
            End Try

            If Not String.IsNullOrEmpty(projectSettingsValue) Then
                ' Templates longer than 255 characters are cut by CutLongText with an ellipsis.
                If projectSettingsValue.Length > 255 Then projectSettingsValue = projectSettingsValue.CutLongText(255, "...")
                Me.Text = projectSettingsValue
            Else
                ' The fallback uses the application name with the customer name, minus its first
                ' three characters.
                Me.Text = ApplicationNames.GetFormTitleApplicationNameWithCustomerName(My.MyApplication.Provider).Substring(3)
            End If

        End Sub

#End Region

#End Region

    End Class

End Namespace
