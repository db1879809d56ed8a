' Builds and updates the explorer form's document area and fills in the media ribbon's captions.
' The document area is a table layout panel with three rows. Row 0 holds a small layout control (a
' picture box plus back/forward navigation) beside the top panel. Rows 1 and 2 hold the view bar
' and the parent file control, each spanning both columns. ShowParentFileControl decides whether
' the parent file control shows the file stored through SetCurrentFile or only some of its parts,
' using the node predicates below. Those predicates read the Tag of the tree's selected node as a
' NodeBase. SetLabels_Media assigns every media button's Text and Tooltip from label keys.
Imports GartaNia.Client.UI
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase


#Region "Private methods"

#Region "Functionality Documentation"
    ''' <summary>
    ''' Places the path selector and view bar in the document area table layout panel.
    ''' </summary>
    ''' <remarks>
    ''' Code path:
    '''  - Suspends the layout of the document area table layout panel.
    '''  - Checks if the LayoutControlForViewBarAndCrumbBar is not already added as a control and if any organization tab is selected.
    '''       - Adds LayoutControlForViewBarAndCrumbBar to the document area table layout panel and makes it visible.
    '''  - Checks if the ShowHideViewBarPictureBox is not already added as a control and if any organization tab is selected.
    '''       - Adds ShowHideViewBarPictureBox to LayoutControlForViewBarAndCrumbBar and makes it visible.
    '''  - Checks if the BackForwardNavigationControl is not already added as a control and if any organization tab is selected.
    '''       - Adds BackForwardNavigationControl to LayoutControlForViewBarAndCrumbBar and makes it visible.
    '''  - None of organization tabs selected:
    '''       - Hides ShowHideViewBarPictureBox and BackForwardNavigationControl.
    '''       - Sets the width of LayoutControlForViewBarAndCrumbBar to 0 and refreshes it.
    '''  - At least one organization tab selected:
    '''       - Makes LayoutControlForViewBarAndCrumbBar visible.
    '''       - Sets the visibility of ShowHideViewBarPictureBox depending on whether DailyMail node is selected.
    '''       - Makes BackForwardNavigationControl visible.
    '''       - Sets the width of LayoutControlForViewBarAndCrumbBar to 80 and refreshes it.
    '''  - Checks if the TopTableLayoutPanel is not already added as a control.
    '''       - Adds TopTableLayoutPanel to the document area table layout panel and makes it visible.
    '''  - Checks if the BackForwardNavigationControl is not visible and any organization tab is selected.
    '''       - Makes BackForwardNavigationControl visible.
    '''  - Checks if the ViewBar is not already added as a control.
    '''       - Adds ViewBar to the document area table layout panel and sets its column span.
    '''  - Checks if the ParentFileControl is not already added as a control.
    '''       - Adds ParentFileControl to the document area table layout panel and sets its column span.
    '''  - Resumes the layout of the document area table layout panel.
    ''' </remarks>
#End Region
    Public Sub PlacePathSelectorAndViewBar()

        ' Suspending layout batches the many Add, Visible and Width changes into one layout pass
        ' at the end. Each early Return below calls ResumeLayout(False) first, so the panel is
        ' never left suspended when the method exits.
        DocumentAreaTableLayoutPanel.SuspendLayout()

        ' The Contains test means the control is added only on the first qualifying call. Later
        ' calls skip the Add and only adjust visibility and width further down. Adding also
        ' requires an organisation tab to be selected, so row 0 column 0 stays empty until one is.
        If Not DocumentAreaTableLayoutPanel.Controls.Contains(LayoutControlForViewBarAndCrumbBar) AndAlso IsSelectedAnyOrganisationTab() Then
            DocumentAreaTableLayoutPanel.Controls.Add(LayoutControlForViewBarAndCrumbBar, 0, 0)
            ' Disposal is checked after the Add. If the control is already disposed, the method
            ' stops without a layout pass, and nothing further down touches it or the other
            ' controls.
            If Not LayoutControlForViewBarAndCrumbBar.IsDisposed Then
                LayoutControlForViewBarAndCrumbBar.Visible = True
            Else
                DocumentAreaTableLayoutPanel.ResumeLayout(False)
                Return
            End If
        End If

        ' Inside the layout control, the picture box takes cell (0,0) and the navigation control
        ' takes cell (1,0). They therefore sit side by side within the 80-pixel width set further
        ' down.
        If Not LayoutControlForViewBarAndCrumbBar.Controls.Contains(ShowHideViewBarPictureBox) AndAlso IsSelectedAnyOrganisationTab() Then
            LayoutControlForViewBarAndCrumbBar.Controls.Add(ShowHideViewBarPictureBox, 0, 0)
            If Not ShowHideViewBarPictureBox.IsDisposed Then
                ShowHideViewBarPictureBox.Visible = True
            Else
                DocumentAreaTableLayoutPanel.ResumeLayout(False)
                Return
            End If
        End If

        If Not LayoutControlForViewBarAndCrumbBar.Controls.Contains(BackForwardNavigationControl) AndAlso IsSelectedAnyOrganisationTab() Then
            LayoutControlForViewBarAndCrumbBar.Controls.Add(BackForwardNavigationControl, 1, 0)
            If Not BackForwardNavigationControl.IsDisposed Then
                BackForwardNavigationControl.Visible = True
            Else
                DocumentAreaTableLayoutPanel.ResumeLayout(False)
                Return
            End If
        End If

        'Set visiblity based on whether org tab is selected and whether dailymail node is selected 
        If Not IsSelectedAnyOrganisationTab() Then
            ' With no organisation tab selected, both inner controls are hidden even if they were
            ' placed earlier. This makes repeated calls after a tab switch reverse the earlier
            ' visibility.
            ShowHideViewBarPictureBox.Visible = False
            BackForwardNavigationControl.Visible = False
            'Solves blank area or 'click here' button disturbance.
            LayoutControlForViewBarAndCrumbBar.Width = 0
            LayoutControlForViewBarAndCrumbBar.Refresh()
        Else
            LayoutControlForViewBarAndCrumbBar.Visible = True
            ' The picture box depends only on the daily mail selection, while the navigation
            ' control shows whenever an organisation tab is selected. For example, if the daily
            ' mail node is selected, the picture box is hidden and the navigation control stays
            ' visible.
            ShowHideViewBarPictureBox.Visible = (Not OUTree.IsDailyMailNodeSelected) '// as we remove dailymail
            BackForwardNavigationControl.Visible = True '// Remove condition that checks if dailymail is selected
            'Ensures resizeability
            LayoutControlForViewBarAndCrumbBar.Width = 80
            LayoutControlForViewBarAndCrumbBar.Refresh()
        End If

        ' Unlike the row 0 column 0 control, the top panel is added whether or not an organisation
        ' tab is selected. It goes to column 1 of row 0, next to the layout control, whose width
        ' is 0 or 80.
        If Not DocumentAreaTableLayoutPanel.Controls.Contains(TopTableLayoutPanel) Then
            DocumentAreaTableLayoutPanel.Controls.Add(TopTableLayoutPanel, 1, 0)
            If Not TopTableLayoutPanel.IsDisposed Then
                TopTableLayoutPanel.Visible = True
            Else
                DocumentAreaTableLayoutPanel.ResumeLayout(False)
                Return
            End If
        End If

        ' When an organisation tab is selected, the else branch above has already set this control
        ' visible. So this only re-asserts that state after the top panel has been placed.
        If BackForwardNavigationControl.Visible = False AndAlso IsSelectedAnyOrganisationTab() Then
            BackForwardNavigationControl.Visible = True '// Remove condition that checks if dailymail is selected
        End If

        ' Any exception from adding the view bar or setting its span is caught here. Either way,
        ' placement continues with the parent file control and the final ResumeLayout still runs.
        If Not DocumentAreaTableLayoutPanel.Controls.Contains(ViewBar) Then
            Try
                DocumentAreaTableLayoutPanel.Controls.Add(ViewBar, 0, 1)
                DocumentAreaTableLayoutPanel.SetColumnSpan(ViewBar, 2)
            Catch ex As Exception
                ex.ToString()
            End Try
        End If
        If Not DocumentAreaTableLayoutPanel.Controls.Contains(ParentFileControl) Then
            Try
                DocumentAreaTableLayoutPanel.Controls.Add(ParentFileControl, 0, 2)
                DocumentAreaTableLayoutPanel.SetColumnSpan(ParentFileControl, 2)
            Catch ex As Exception

            End Try


        End If

        ' Passing True forces the pending layout to run now, applying the widths and visibilities
        ' set above in a single pass.
        DocumentAreaTableLayoutPanel.ResumeLayout(True)
    End Sub

    Private Sub BackForwardNavigationControl_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BackForwardNavigationControl.VisibleChanged
    End Sub

    Private Sub DocumentAreaTableLayoutPanelGetDebugInfo(ByVal nameOfMethod As String)
    End Sub

#End Region

    ''' <summary>
    ''' The full control is shown for the current file only when every nested test holds. A current
    ''' explorer must exist and must not have been opened from the favourite tab. The setting must
    ''' be on, the control must exist, the organisation or media tab must be checked, a file must be
    ''' stored, and the sender must be the organisation tab. The file's permission is looked up by
    ''' its Id and passed with the file. Example: if the sender is MediaTabItem and a file is
    ''' stored, the last test fails and control drops to the hide path below.
    ''' </summary>
    Public Sub ShowParentFileControl(ByVal sender As Object, ByVal sourceOfCall As SourceOfCallTheMethod)
        If (Not CurrentExplorer Is Nothing) AndAlso (Not CurrentExplorer.IsOpenedFromFavouriteTab) Then
            If GartaNia.Fundamentals.Model.Settings.GetInstance.ShowParentFileControlInExplorer Then
                If (Not ParentFileControl Is Nothing) Then
                    If Me.OrganisationTab.Checked OrElse Me.MediaTabItem.Checked Then
                        If Not _CurrentFile Is Nothing AndAlso sender Is Me.OrganisationTab Then
                            ParentFileControl.ShowControl(CommonFunctions.FilePermission(_CurrentFile.Id), _CurrentFile)
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If
        ' When the full display is not chosen, the control is hidden first. Then only calls sent
        ' by the organisation tab can bring parts back. Calls from any other sender end with all
        ' parts hidden.
        ParentFileControl.HideControl()
        If sender Is OrganisationTab Then
            ' While a discarding settings node or one of its children is selected, parts stay
            ' hidden. Otherwise parts and watermark text are shown.
            If IsDiscardingNodeSelected() Then
                ParentFileControl.HideParts()
            Else
                ParentFileControl.ShowParts()
                ParentFileControl.ShowWatermarkText()
                If Not ParentFileControl.CurrentFile Is Nothing AndAlso sourceOfCall <> SourceOfCallTheMethod.GartaNiaExplorerForm_GridVersions_SelectionChanged Then
                    'Leaving the text above the start of the if will cause the customcontrolmenu to be generated for each file of a generation when selecting another generation.
                    ParentFileControl.LoadUserDefinedMenu()
                End If

            End If
            ' File and folder format items are turned off while the recycle bin node, or a node
            ' whose parent type is the recycle bin, is selected in the tree.
            ParentFileControl.FileFolderFormatItemsVisible(Not IsRecycleBinNodeSelected(OUTree))
        Else
            ParentFileControl.HideParts()
        End If
    End Sub

    ''' <summary>
    ''' Shared, so callers pass the tree in rather than relying on this form's instance. It returns
    ''' False when there is no tree, no selected node, no Tag, or a Tag that is not a NodeBase. A
    ''' node counts when its own NodeType or its ParentNodeType is RecycleBinFolderNode.
    ''' </summary>
    Public Shared Function IsRecycleBinNodeSelected(ouTreeView As GartaniaTreeView.OU) As Boolean
        If ouTreeView Is Nothing Then
            Return False
        End If

        If ouTreeView.SelectedNode IsNot Nothing AndAlso ouTreeView.SelectedNode.Tag IsNot Nothing AndAlso TypeOf ouTreeView.SelectedNode.Tag Is NodeBase Then
            If CType(ouTreeView.SelectedNode.Tag, NodeBase).NodeType = NodeType.RecycleBinFolderNode OrElse CType(ouTreeView.SelectedNode.Tag, NodeBase).ParentNodeType = NodeType.RecycleBinFolderNode Then
                Return True
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Reads this form's OUTree directly, so that tree must be set before the call. It returns
    ''' False for no selection or a Tag that is not a NodeBase.
    ''' </summary>
    Public Function IsFavouritesNodeSelected() As Boolean
        If OUTree.SelectedNode IsNot Nothing AndAlso OUTree.SelectedNode.Tag IsNot Nothing AndAlso TypeOf OUTree.SelectedNode.Tag Is NodeBase Then
            Dim selectedNodeBase As NodeBase = TryCast(OUTree.SelectedNode.Tag, NodeBase)
            If selectedNodeBase IsNot Nothing Then
                ' Two shapes count as favourites: a VirtualNode whose VirtualNodeType is
                ' Favourites, or a FavouriteFolderNode whose NodeType is FavouriteFolderNode. A
                ' VirtualNode of any other type returns False without reaching the ElseIf.
                If TypeOf selectedNodeBase Is VirtualNode Then
                    Dim selectedVirtualNode As VirtualNode
                    selectedVirtualNode = TryCast(selectedNodeBase, VirtualNode)
                    If selectedVirtualNode IsNot Nothing AndAlso selectedVirtualNode.VirtualNodeType = VirtualNodeType.Favourites Then
                        Return True
                    End If
                ElseIf TypeOf selectedNodeBase Is FavouriteFolderNode AndAlso selectedNodeBase.NodeType = NodeType.FavouriteFolderNode Then
                    Return True
                End If
            End If

        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns True for the discarding settings node itself, and for any node whose ParentNodeType
    ''' is either the discarding settings node or the discarding settings folder.
    ''' ShowParentFileControl uses this to keep the parent file control's parts hidden.
    ''' </summary>
    Public Function IsDiscardingNodeSelected() As Boolean
        If OUTree.SelectedNode IsNot Nothing AndAlso OUTree.SelectedNode.Tag IsNot Nothing AndAlso TypeOf OUTree.SelectedNode.Tag Is NodeBase Then
            If (CType(OUTree.SelectedNode.Tag, NodeBase).NodeType = NodeType.DiscardingSettingsNode) OrElse
                (CType(OUTree.SelectedNode.Tag, NodeBase).ParentNodeType = NodeType.DiscardingSettingsNode) OrElse
                (CType(OUTree.SelectedNode.Tag, NodeBase).ParentNodeType = NodeType.DiscardingSettingsFolder) Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Both branches store the argument as given, so passing Nothing clears the current file. After
    ''' that, ShowParentFileControl cannot take its full display path and falls through to the hide
    ''' path.
    ''' </summary>
    Public Sub SetCurrentFile(ByVal newFile As GartaNia.Fundamentals.Model.File)
        If Not newFile Is Nothing Then
            _CurrentFile = newFile
        Else
            _CurrentFile = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Each caption is fetched through Label.GetLabel by key. The Tooltip usually uses the same key
    ''' as the Text. The exceptions are the show and printer buttons, whose tooltips use different
    ''' keys, and the portal link buttons, whose tooltips copy the Text just set.
    ''' </summary>
    Private Sub SetLabels_Media()
        MediaTabItem.Text = Label.GetLabel("@General_Media")

        Media_CreateRibbonBar.Text = Label.GetLabel("@general_create")
        Media_CreateFolderButton.Text = Label.GetLabel("@General_NewMediaFolder")
        Media_CreateFolderButton.Tooltip = Label.GetLabel("@General_NewMediaFolder")
        Media_ImportButton.Text = Label.GetLabel("@General_Importmedia")
        Media_ImportButton.Tooltip = Label.GetLabel("@General_Importmedia")

        Media_EditRibbonBar.Text = Label.GetLabel("@General_Media")
        Media_CheckOutButton.Text = Label.GetLabel("@Document_CheckOut")
        Media_CheckOutButton.Tooltip = Label.GetLabel("@Document_CheckOut")
        Media_ShowButton.Text = Label.GetLabel("@general_show")
        ' The tooltip comes from a document-specific key, so it can differ from the shorter
        ' general caption above.
        Media_ShowButton.Tooltip = Label.GetLabel("@Document_ShowDocument")

        Media_VersionsButton.Text = Label.GetLabel("@Document_Versions")
        Media_VersionsButton.Tooltip = Label.GetLabel("@Document_Versions")

        Media_PropertiesButton.Text = Label.GetLabel("@General_Properties")
        Media_PropertiesButton.Tooltip = Label.GetLabel("@General_Properties")

        Media_DeleteButton.Text = Label.GetLabel("@General_Delete")
        Media_DeleteButton.Tooltip = Label.GetLabel("@General_Delete")

        Media_ShareButton.Text = Label.GetLabel("@general_share")
        Media_ShareButton.Tooltip = Label.GetLabel("@general_share")

        Media_ShareShortcutToPcButton.Text = Label.GetLabel("@DNExplorer_ShortcutToPC")
        Media_ShareShortcutToPcButton.Tooltip = Label.GetLabel("@DNExplorer_ShortcutToPC")

        Media_ShareShortcutToEmailButton.Text = Label.GetLabel("@DNExplorer_ShortcutToEmail")
        Media_ShareShortcutToEmailButton.Tooltip = Label.GetLabel("@DNExplorer_ShortcutToEmail")

        Media_ShareShortcutToClipboardButton.Text = Label.GetLabel("@DNExplorer_ShortcutToWindowsClipboard")
        Media_ShareShortcutToClipboardButton.Tooltip = Label.GetLabel("@DNExplorer_ShortcutToWindowsClipboard")
        Media_ShareUrlToClipboardButton.Text = Label.GetLabel("@GartaNiaExplorer_ShortcutToClipboard")
        Media_ShareUrlToClipboardButton.Tooltip = Label.GetLabel("@GartaNiaExplorer_ShortcutToClipboard")
        Medi_SharePortlaLinkButton.Text = Label.GetLabel("@General_PortalLink")
        Medi_SharePortlaLinkButton.Tooltip = Label.GetLabel("@General_PortalLink")
        Media_SharePortalLinkToClipboardButton.Text = Label.GetLabel("@General_CopyDownloadLink")
        ' The Text is assigned on the line before the Tooltip copies it. Reversing the two lines
        ' would give the tooltip the previous caption instead.
        Media_SharePortalLinkToClipboardButton.Tooltip = Media_SharePortalLinkToClipboardButton.Text
        Media_SharePortalLinkToContactButton.Text = Label.GetLabel("@general_emaildownloadlink")
        Media_SharePortalLinkToContactButton.Tooltip = Media_SharePortalLinkToContactButton.Text
        Media_SharePortalLocateLinkToContactButton.Text = Label.GetLabel("@general_emaillocatelink")
        Media_SharePortalLocateLinkToContactButton.Tooltip = Media_SharePortalLocateLinkToContactButton.Text
        Media_SharePortalLocateLinkToClipboardButton.Text = Label.GetLabel("@genera_copyurlforlocatingonwebtoclipboard")
        Media_SharePortalLocateLinkToClipboardButton.Tooltip = Label.GetLabel("@genera_copyurlforlocatingonwebtoclipboard")


        Media_ShareNumberToClipboardButton.Text = Label.GetLabel("@GartaNiaExplorer_NumberToClipboard")
        Media_ShareNumberToClipboardButton.Tooltip = Label.GetLabel("@GartaNiaExplorer_NumberToClipboard")

        Media_ShareToPcButton.Text = Label.GetLabel("@DNExplorer_DocumentToPC")
        Media_ShareToPcButton.Tooltip = Label.GetLabel("@DNExplorer_DocumentToPC")


        Media_ShareToEmailButton.Text = Label.GetLabel("@DNExplorer_DocumentToEmail")
        Media_ShareToEmailButton.Tooltip = Label.GetLabel("@DNExplorer_DocumentToEmail")
        Media_ShareToEmailTemplateButton.Text = Label.GetLabel("@DNExplorer_DocToEmailTemplate")
        Media_ShareToEmailTemplateButton.Tooltip = Label.GetLabel("@DNExplorer_DocToEmailTemplate")

        Media_ShareToWindowsClipboardButton.Text = Label.GetLabel("@DNExplorer_DocToWindowsClipboard")
        Media_ShareToWindowsClipboardButton.Tooltip = Label.GetLabel("@DNExplorer_DocToWindowsClipboard")

        Media_ShareToContactButton.Text = Label.GetLabel("@DNExplorer_DocToContact")
        Media_ShareToContactButton.Tooltip = Label.GetLabel("@DNExplorer_DocToContact")

        Media_ShareToPrinterButton.Text = Label.GetLabel("@GartaNiaExplorer_DocToDefaultPrinter")
        ' Text and tooltip use two different keys here, so the caption and the hover text are
        ' independent.
        Media_ShareToPrinterButton.Tooltip = Label.GetLabel("@general_sendtoprinter")

        Media_ExternalPublishButton.Text = Label.GetLabel("@ExternalPublish_ExternalPublish")
        Media_ExternalPublishButton.Tooltip = Label.GetLabel("@ExternalPublish_ExternalPublish")
        Media_ExternalPublishToButton.Text = Label.GetLabel("@ExternalPublish_PublishDocumentTo")
        Media_ExternalPublishToButton.Tooltip = Label.GetLabel("@ExternalPublish_PublishDocumentTo")
        Media_ExternalRepublishButton.Text = Label.GetLabel("@ExternalPublish_RepublishDocumentTo")
        Media_ExternalRepublishButton.Tooltip = Label.GetLabel("@ExternalPublish_RepublishDocumentTo")
        Media_ExternalUnpublishButton.Text = Label.GetLabel("@ExternalPublish_UnpublishDocumentFrom")
        Media_ExternalUnpublishButton.Tooltip = Label.GetLabel("@ExternalPublish_UnpublishDocumentFrom")


        Media_SendToOneDriveButton.Text = Label.GetLabel("@General_SendToOneDrive")
        Media_SendToOneDriveButton.Tooltip = Label.GetLabel("@General_SendToOneDrive")

        Media_ActionRibbonBar.Text = Label.GetLabel("@general_action")

        Media_ViewButton.Text = Label.GetLabel("@general_view")
        Media_ViewButton.Tooltip = Label.GetLabel("@general_view")
        ' The three view choices set only Text and no Tooltip.
        Media_View_MediumIconsButton.Text = Label.GetLabel("@General_MediiumIcons")
        Media_View_LargeIconsButton.Text = Label.GetLabel("@General_LargeIcons")
        Media_View_FilmstripButton.Text = Label.GetLabel("@General_Filmstrip")

        Media_SortButton.Text = Label.GetLabel("@General_SortItems")
        Media_SortButton.Tooltip = Label.GetLabel("@General_SortItems")
        Media_SortByNameButton.Text = Label.GetLabel("@General_Name")
        Media_SortByNameButton.Tooltip = Label.GetLabel("@General_Name")
        Media_SortByDateTakenButton.Text = Label.GetLabel("@General_DateTaken")
        Media_SortByDateTakenButton.Tooltip = Label.GetLabel("@General_DateTaken")
        Media_SortByCreatedButton.Text = Label.GetLabel("@General_Created")
        Media_SortByCreatedButton.Tooltip = Label.GetLabel("@General_Created")
        Media_SortByLastEditedButton.Text = Label.GetLabel("@General_LastEdited")
        Media_SortByLastEditedButton.Tooltip = Label.GetLabel("@General_LastEdited")
        Media_SortAscendingButton.Text = Label.GetLabel("@EnumValueToLabel_Ascending")
        Media_SortAscendingButton.Tooltip = Label.GetLabel("@EnumValueToLabel_Ascending")
        Media_SortDescendingButton.Text = Label.GetLabel("@EnumValueToLabel_Descending")
        Media_SortDescendingButton.Tooltip = Label.GetLabel("@EnumValueToLabel_Descending")

        Media_StartSlideShowButton.Text = Label.GetLabel("@General_StartSlideShow")
        ' This button's hover text goes through a super tooltip helper with a filmstrip-specific
        ' key, instead of the Tooltip property the other buttons use.
        ShowSuperTooltipForMediaStartSlideShowButton(GartaNia.Client.Label.GetLabel("@General_StartFilmstripSlideShow"))
        Media_FullScreenSlideShowButton.Text = Label.GetLabel("@general_fullscreenslideshow")
        Media_FullScreenSlideShowButton.Tooltip = Label.GetLabel("@general_fullscreenslideshow")
        Media_SlideShowPropertiesButton.Text = Label.GetLabel("@General_SlideshowProperties")
        Media_SlideShowPropertiesButton.Tooltip = Label.GetLabel("@General_SlideshowProperties")

        ' The refresh button is the last caption assigned. Like most buttons, its Text and Tooltip
        ' share one key.
        Media_RefreshButton.Text = Label.GetLabel("@General_Refresh")
        Media_RefreshButton.Tooltip = Label.GetLabel("@General_Refresh")
    End Sub

End Class
End Namespace
