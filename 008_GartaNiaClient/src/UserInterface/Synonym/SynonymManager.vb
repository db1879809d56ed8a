' Lists synonyms in a viewer and shows an editor for the selected one, docked in a panel, with
' ribbon buttons and hotkeys for add, delete, refresh, help and exit. The constructor applies
' labels, style and tint, and registers the form in the application's open-forms list; FormClosed
' takes it out again. Selecting a synonym disposes the previous editor and docks a new one. When
' that editor saves, the viewer is refreshed and reselected with selection events suppressed, so
' the editor is not rebuilt. Key handling first sends Delete, Backspace and the new-synonym key to
' the editor's related-synonyms grid when focus is there, and otherwise falls back to the
' form-level add and delete actions.
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.HotKeys
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Forms
Imports DevComponents.DotNetBar.SuperGrid


Namespace UserInterface.Synonym
Public Class SynonymManager
    Inherits GartaNiaOffice2007RibbonForm
    Implements IHotKeysDefinable

#Region " Constructors "


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Icon = Common.MyApplication.GetGartaNiaIcon

        ControlLabelRender()

        ' The user's saved style is used only when StyleCommandExist is true; otherwise
        ' OfficeMobile2014 is the fallback. The colour tint is applied only when the preference
        ' holds a colour.
        If Common.MyApplication.StyleCommandExist Then
            StyleManager.ChangeStyle(CommonFunctions.ConvertStyleToDevComponentsStyle(Common.MyApplication.ApplicationUserPreferences.Style), System.Drawing.Color.Empty)
        Else
            StyleManager.ChangeStyle(eStyle.OfficeMobile2014, System.Drawing.Color.Empty)
        End If

        If Not Common.MyApplication.ApplicationUserPreferences.IsColorEmpty Then
            StyleManager.ColorTint = Common.MyApplication.ApplicationUserPreferences.StyleColor
        End If

        Invalidate()
        ' The open-forms registration is paired with the removal in SynonymManager_FormClosed,
        ' which checks Contains first.
        Common.MyApplication.GartaNiaOpenForms.Add(Me)
    End Sub


#End Region

#Region " Form load and unload Handlers "

    Private Sub SynonymManager_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Common.MyApplication.GartaNiaOpenForms.Contains(Me) Then
            Common.MyApplication.GartaNiaOpenForms.Remove(Me)
        End If
    End Sub

    Private Sub SynonymManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Hotkey tooltips and shortcuts are set only at run time, not in the designer.
        If DesignMode = False Then
            SetHotKeys()
        End If
    End Sub

#End Region

#Region " Delete handler "

    Private Sub DeleteButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteButtonItem.Click
        Dim synonym As Model.Synonym = SynonymsViewer.SelectedSynonym
        If synonym Is Nothing Then Exit Sub

        ' DeleteSynonym returns False when the user declines or the delete throws, and the list is
        ' then left untouched.
        If DeleteSynonym(synonym) Then
            ' With search text present, the refresh is followed by re-running the search so that
            ' the selection follows the filtered list.
            If Not String.IsNullOrEmpty(SynonymsViewer.SearchText) Then
                Me.Refresh()
                SynonymsViewer.SearchAndSelectSynonum()
            Else
                ' The row index is read before the refresh, while the deleted row is still in the
                ' grid, and one is subtracted to target the row above it. For example, deleting
                ' the row at index 5 selects row 4 after the reload. Because the test is index >
                ' 0, deleting the row at index 1 gives 0 and leaves nothing selected.
                Dim index As Integer = SynonymsViewer.FindRowIndexBySynonymId(synonym.SynonymId) - 1

                Me.Refresh()

                If index > 0 Then
                    SynonymsViewer.SelectRow(index)
                End If
            End If
        End If
    End Sub

#End Region

#Region " New handler "

    Private Sub NewButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewButtonItem.Click
        Dim newSynonym As Model.Synonym = Model.Synonym.Create(My.MyApplication.Provider)
        Dim editor = New SynonymEditField(newSynonym)

        ' The new synonym is opened as an explorer document owned by this form. The list reloads
        ' only when that document returns OK.
        If My.Application.GartaNiaExplorer.OpenGartaniaObjectDocument("Synonym", editor, Label.GetLabel("@General_Synonym"), Me) = Windows.Forms.DialogResult.OK Then
            Me.Refresh()
        End If
    End Sub

#End Region

#Region " Refresh handler "

    Private Sub RefreshButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshButtonItem.Click
        Me.Refresh()
    End Sub

#End Region

#Region " Exit handler "

    Private Sub ExitButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitButtonItem.Click
        Me.Close()
    End Sub

#End Region

#Region " HelpButtonItem_Click handler "

    Private Sub HelpButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpButtonItem.Click
        CommonFunctions.ShowHelp("Synonyms")
    End Sub

#End Region

#Region " Synonym viewer handlers "

    ''' <summary>
    ''' When False, SelectedObjectChanged is ignored. EditedObjectSaved clears it around its refresh
    ''' and reselect so that the open editor is not replaced.
    ''' </summary>
    Private Property EventsEnabled As Boolean = True
    Private Sub SynonymsViewer_SelectedObjectChanged(ByVal selectedObject As Model.Synonym) Handles SynonymsViewer.SelectedObjectChanged
        If EventsEnabled = False Then Exit Sub

        ' Old editors are removed before the null check, so clearing the selection leaves the
        ' panel empty.
        RemoveOldEditors()

        If selectedObject Is Nothing Then Exit Sub

        ' The editor is given the result of Clone, not the viewer's own instance. Its ObjectSaved
        ' event drives EditedObjectSaved.
        Dim editor As New SynonymEditField(selectedObject.Clone)
        editor.FocusOnLoad = False
        editor.ReloadOnCancel = True
        AddHandler editor.ObjectSaved, AddressOf EditedObjectSaved
        editor.Dock = DockStyle.Fill
        MainPanel.Controls.Add(editor)
        editor.BringToFront()
    End Sub

    Private Sub EditedObjectSaved(ByVal synonym As Model.Synonym)
        EventsEnabled = False
        SynonymsViewer.Refresh()
        SynonymsViewer.SelectSynonym(synonym)
        EventsEnabled = True
    End Sub

#End Region

#Region " ProcessCmdKey overridden "

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        Dim e As New KeyEventArgs(keyData)
        ' Escape closes the form, but the key is still passed to the base implementation.
        If e.KeyCode = Keys.Escape Then
            Close()
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

#End Region

#Region " Control Label Render "

    Private Sub ControlLabelRender()
        Text = Label.GetLabel("@General_SynonymsManager")
        MainNavigationPane.TitlePanel.Text = Label.GetLabel("@General_Synonyms")
        SynonymsButtonItem.Text = Label.GetLabel("@General_Synonyms")
        SynonymRibbonTabItem.Text = Label.GetLabel("@General_Synonyms")
        SynonymRibbonTabItem.Tooltip = Label.GetLabel("@General_Synonyms")

        ExitButtonItem.Text = Label.GetLabel("@General_Exit")
        ExitButtonItem.Tooltip = Label.GetLabel("@General_Exit")

        EditRibbonBar.Text = Label.GetLabel("@General_Edit")
        NewButtonItem.Text = Label.GetLabel("@general_add")
        NewButtonItem.Tooltip = Label.GetLabel("@general_add")
        DeleteButtonItem.Text = Label.GetLabel("@General_Delete")
        DeleteButtonItem.Tooltip = Label.GetLabel("@General_Delete")
        RefreshButtonItem.Text = Label.GetLabel("@General_Refresh")
        RefreshButtonItem.Tooltip = Label.GetLabel("@General_Refresh")

        HelpButtonItem.Text = Label.GetLabel("@general_help")
        HelpButtonItem.Tooltip = Label.GetLabel("@general_help")
        HelpRibbonBar.Text = Label.GetLabel("@general_help")

    End Sub

#End Region

#Region " Remove Old Editors "

    ''' <summary>
    ''' Removes and Disposes current editors
    ''' </summary>
    Private Sub RemoveOldEditors()
        If MainPanel.Controls.Count > 0 Then
            For Each ctl As Control In MainPanel.Controls
                ctl.Hide()
                ctl.Dispose()
            Next
        End If
    End Sub

#End Region

#Region " Delete synonym "

    ''' <summary>
    ''' Returns True only after the user answers Yes and Model.Synonym.Delete completes. A No answer
    ''' falls through to the default False, and an exception shows its message and returns False.
    ''' </summary>
    Private Function DeleteSynonym(ByVal synonym As Model.Synonym) As Boolean

        If MsgBox(Label.GetLabel("@Synonym_ConfirmSynonymDelete", synonym.Word), CType(MsgBoxStyle.YesNo + MsgBoxStyle.Question, MsgBoxStyle), Label.GetLabel("@General_ConfirmSynonymDelete"), Nothing) = MsgBoxResult.Yes Then
            Try
                Model.Synonym.Delete(My.MyApplication.Provider, synonym.SynonymId)
                Return True
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, Label.GetLabel("@General_ThereWasAnErrorWhileDeleting"), Nothing)
                Return False
            End Try
        End If

    End Function

#End Region

#Region " RefreshControl "
    ''' <summary>
    ''' Hides the inherited Refresh for calls made through this type, so Me.Refresh reloads the
    ''' synonym list through the viewer.
    ''' </summary>
    Public Overloads Sub Refresh()
        SynonymsViewer.Refresh()
    End Sub
#End Region

#Region "SetHotKeys"

    Public Sub SetHotKeys() Implements UserInterface.Forms.IHotKeysDefinable.SetHotKeys
        ' New and Delete only get their tooltips rewritten without a shortcut, because
        ' SynonymManager_KeyDown dispatches those actions itself. Help and Refresh get real
        ' shortcuts.
        HotKeysManager.RewriteToolTipByActionWithoutSetShortcut(NewButtonItem, HotKey.HotKeyAction.NewSynonymNew)
        HotKeysManager.RewriteToolTipByActionWithoutSetShortcut(DeleteButtonItem, HotKey.HotKeyAction.SynonymDeleteSynonym)
        HotKeysManager.SetShortCutAndRewriteToolTip(HelpButtonItem, HotKey.HotKeyAction.GeneralHelp)

        HotKeysManager.SetShortCutForRefreshButton(RefreshButtonItem)

    End Sub

#End Region

#Region "SynonymManager_KeyDown"

    Private Sub SynonymManager_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' Only the first action mapped to the key data is used. A missing list, an empty list or
        ' NotSet means the key is ignored.
        Dim actionList As List(Of HotKey.HotKeyAction) = HotKey.GetListActionsByKeyEventArgs(CInt(e.KeyData))
        If actionList Is Nothing OrElse actionList.Count = 0 OrElse actionList(0) = HotKey.HotKeyAction.NotSet Then Exit Sub
        Dim action As HotKey.HotKeyAction = actionList(0)

        'Manage KeyDown event for Delete button. 
        If e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Back Then

            ' Delete and Backspace are left alone while the search box or the word box has focus,
            ' so they keep editing text.
            If SynonymsViewer.SearchTextBox.Focused Then
                Exit Sub
            End If

            If MainPanel.Controls IsNot Nothing AndAlso MainPanel.Controls.Count > 0 AndAlso TypeOf MainPanel.Controls(0) Is SynonymEditField Then
                Dim EditBox As SynonymEditField = CType(MainPanel.Controls(0), SynonymEditField)
                If EditBox.WordTextBox.Focused Then
                    Exit Sub
                ElseIf action = HotKey.HotKeyAction.SynonymDeleteSynonym Then
                    Dim grid As DataGridViewX = EditBox.RelatedSynonymsEditor.RelatedSynonymsGrid
                    ' A cell in edit mode keeps the key. A focused grid with selected rows deletes
                    ' the related synonyms instead of the whole synonym, and marks the key handled
                    ' so the form-level delete below does not run.
                    If grid.EditingControl IsNot Nothing Then
                        Exit Sub
                    ElseIf grid.Focused AndAlso grid.SelectedRows IsNot Nothing AndAlso grid.SelectedRows.Count > 0 Then
                        EditBox.RelatedSynonymsEditor.DeleteButton_Click(sender, e)
                        e.Handled = True
                        Exit Sub
                    End If
                End If
            End If

        End If

        ' The new-synonym key adds a related synonym instead of a new synonym when focus is in the
        ' related grid, its cell editor or the word box.
        If action = HotKey.HotKeyAction.NewSynonymNew AndAlso MainPanel.Controls IsNot Nothing AndAlso MainPanel.Controls.Count > 0 AndAlso TypeOf MainPanel.Controls(0) Is SynonymEditField Then
            Dim EditBox As SynonymEditField = CType(MainPanel.Controls(0), SynonymEditField)
            If EditBox.RelatedSynonymsEditor.RelatedSynonymsGrid.Focused OrElse EditBox.RelatedSynonymsEditor.RelatedSynonymsGrid.EditingControl IsNot Nothing OrElse EditBox.WordTextBox.Focused Then
                EditBox.RelatedSynonymsEditor.AddButton_Click(sender, e)
                e.Handled = True
                Exit Sub
            End If
        End If

        ' Reached only when no editor-specific case above handled the key. Both actions mark the
        ' key as handled.
        Select Case action
            Case HotKey.HotKeyAction.NewSynonymNew
                NewButtonItem_Click(sender, e)
                e.Handled = True
            Case HotKey.HotKeyAction.SynonymDeleteSynonym
                DeleteButtonItem_Click(sender, e)
                e.Handled = True
        End Select

    End Sub

#End Region

End Class
End Namespace
