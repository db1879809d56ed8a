' Shows the labels that carry customised text in a grid, and lets the user edit or delete them.
' The list is loaded on form load, with one grid row per label. Column 0 keeps the Label object
' itself, and the current-label properties read it back for the Edit and Delete actions. After a
' delete or an accepted edit, the list is reloaded and the previously selected alias is selected
' again. IsAnyLabelWasChanged is then raised so that code holding the form can tell, after it
' closes, that label data changed.
Imports GartaNia.UserInterface
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model

Namespace UserInterface.Localize
Public Class CustomLabelForm
    Inherits BaseClasses.GartaNiaBaseForm
    Implements Forms.IHotKeysDefinable

    ''' <summary>
    ''' Each value is a grid column index and must match the designer's column order. LabelObject
    ''' holds the Label instance rather than text, and both current-label properties and the cell
    ''' formatter depend on that.
    ''' </summary>
    Private Enum LabelDataGridColumns
        LabelObject = 0
        AliasColumn = 1
        CustomText = 2
        TypeLabel = 3
    End Enum

    ''' <summary>
    ''' Returns the Label object held in the first selected row, or Nothing when the grid is empty
    ''' or nothing is selected. It returns the grid's own instance, as it was when the list was
    ''' loaded.
    ''' </summary>
    Private ReadOnly Property GetCurrentLabel As Fundamentals.Model.Localization.Label
        Get
            If LabelItemDataGridView.Rows.Count = 0 Then
                Return Nothing
            End If
            Dim currRows As DataGridViewSelectedRowCollection = LabelItemDataGridView.SelectedRows
            If currRows Is Nothing OrElse currRows.Count = 0 Then
                Return Nothing
            End If
            Return CType(currRows(0).Cells(LabelDataGridColumns.LabelObject).Value,
                         Fundamentals.Model.Localization.Label)
        End Get
    End Property
    ''' <summary>
    ''' Same selection checks as GetCurrentLabel, but it reloads the label from the provider by its
    ''' alias. Delete therefore works on the stored state and not on the row's copy. It returns
    ''' Nothing if the row holds no Label.
    ''' </summary>
    Private ReadOnly Property GetCurrentFullLabel As Fundamentals.Model.Localization.Label
        Get
            If LabelItemDataGridView.Rows.Count = 0 Then
                Return Nothing
            End If
            Dim currRows As DataGridViewSelectedRowCollection = LabelItemDataGridView.SelectedRows
            If currRows Is Nothing OrElse currRows.Count = 0 Then
                Return Nothing
            End If
            Dim templLbl As Fundamentals.Model.Localization.Label
            templLbl = CType(currRows(0).Cells(LabelDataGridColumns.LabelObject).Value,
                             Fundamentals.Model.Localization.Label)
            If templLbl Is Nothing Then Return Nothing
            Return Fundamentals.Model.Localization.Label.LoadByAlias(My.MyApplication.Provider, templLbl.Alias)
        End Get
    End Property

    ''' <summary>
    ''' Set to True after a delete or an edit confirmed with OK, and never reset here, so it stays
    ''' True for the rest of the form's life once any change happens.
    ''' </summary>
    Friend Property IsAnyLabelWasChanged As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Icon = Common.MyApplication.GetGartaNiaIcon
    End Sub

    ''' <summary>
    ''' Order matters: captions and hotkeys are applied before the list is filled. ShowListLabels is
    ''' also the only place rows come from.
    ''' </summary>
    Private Sub LabelEditForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ControlLabelRender()
        SetHotKeys()
        ShowListLabels()
    End Sub
    Private Sub ControlLabelRender()
        Me.Text = Label.GetLabel("@Labeleditor_CustomLabels") & ApplicationNames.GetFormTitleApplicationName

        AliasLabel.HeaderText = Label.GetLabel("@General_Alias")
        CustomLabelItem.HeaderText = Label.GetLabel("@General_CustomText")
        TypeLabel.HeaderText = Label.GetLabel("@labels_InUse")

        EditButtonItem.Text = Label.GetLabel("@General_Edit")
        ClearButtonItem.Text = Label.GetLabel("@General_Close")
        DeleteButtonItem.Text = Label.GetLabel("@General_Delete")

        DeleteButtonItem.Tooltip = Label.GetLabel("@General_Delete")
        EditButtonItem.Tooltip = Label.GetLabel("@General_Edit")

        ' A zero size hides the button from view but leaves it in the form, so its Click handler
        ' can still close the form.
        CloseButton.Size = New Size(0, 0)

    End Sub
    ''' <summary>
    ''' Reloads the customised labels and rebuilds the grid inside a progress indicator. Any
    ''' exception is shown in an exception dialog rather than propagated.
    ''' </summary>
    Private Sub ShowListLabels()
        Dim Load_Process As New Client.App.RunningProcess(Label.GetLabel("@labels_fillLabelList"), Nothing, True)
        Dim currLabel As Fundamentals.Model.Localization.Label
        Dim currLabelAlias As String

        Load_Process.ActiveForm = Me
        Try

            Load_Process.StartProgress(False)

            Dim labelList As GartaNiaObjectList(Of Fundamentals.Model.Localization.Label) =
                Fundamentals.Model.Localization.Label.LoadCustomizedLabels(My.MyApplication.Provider)

            ' The selected alias must be read before the grid is cleared, because clearing removes
            ' the selection. It is passed on so the same label can be reselected after the reload.
            currLabel = GetCurrentLabel
            If currLabel IsNot Nothing Then
                currLabelAlias = currLabel.Alias
            End If

            ClearDataGrid()

            ' A Nothing or empty list leaves the grid cleared, with no rows and no button refresh.
            If labelList IsNot Nothing Then
                If labelList.Count <> 0 Then
                    FillDataGridViewFromLabelsList(labelList, currLabelAlias)
                End If
            End If

        Catch ex As Exception
            Dim exShow As New Client.Forms.ExceptionMessage(ex)
            exShow.ShowDialog()
        Finally
            ' Progress is only ended when a progress form was actually created, so a failure
            ' before StartProgress does not end a progress that never began.
            If Load_Process.ProgressForm IsNot Nothing Then Load_Process.EndProgress()
        End Try
    End Sub
    ''' <summary>
    ''' Creates all rows up front, then writes each label into its row by a running index. For
    ''' example, three labels give rows 0, 1 and 2, each with the object, its alias and display
    ''' text. It then restores the selection and updates the buttons.
    ''' </summary>
    Private Sub FillDataGridViewFromLabelsList(labelList As GartaNiaObjectList(Of Fundamentals.Model.Localization.Label),
                                               currLabelAlias As String)
        ClearDataGrid()
        If labelList IsNot Nothing AndAlso
            labelList.Count <> 0 Then
            Dim rowIndex As Integer
            Dim currRow As DataGridViewRow

            ' The display language is the current user's language, loaded from the user cache by
            ' the provider's user id and cast to the Languages enum.
            Dim currUserLang As Languages
            currUserLang = CType(CacheHelperFunctions.UserCache.UserCache_LoadById(My.MyApplication.Provider,
                                                                                   My.MyApplication.Provider.UserId).Language,
                                 Languages)
            LabelItemDataGridView.Rows.Add(labelList.Count)
            For Each currLabel In labelList
                currRow = LabelItemDataGridView.Rows(rowIndex)

                currRow.Cells(LabelDataGridColumns.LabelObject).Value = CType(currLabel, Fundamentals.Model.Localization.Label)
                currRow.Cells(LabelDataGridColumns.AliasColumn).Value = currLabel.Alias

                'showing just custom labels for labels
                'if there isnt custom label for the language, then showing the original
                Dim currLblItem As Fundamentals.Model.Localization.LabelItem

                ' Text falls back in three steps: the custom text for the user's language, then
                ' the original text in that language, then an empty string. A label customised
                ' only in another language therefore shows its original wording.
                currLblItem = currLabel.CustomLabels(currUserLang)
                If currLblItem IsNot Nothing Then
                    currRow.Cells(LabelDataGridColumns.CustomText).Value = currLblItem.Text
                Else
                    currLblItem = currLabel.OriginalLabels(currUserLang)
                    If currLblItem IsNot Nothing Then
                        currRow.Cells(LabelDataGridColumns.CustomText).Value = currLblItem.Text
                    Else
                        currRow.Cells(LabelDataGridColumns.CustomText).Value = String.Empty
                    End If
                End If

                currRow = Nothing

                rowIndex += 1
            Next
            ' Without a previous alias the grid keeps whatever default selection the rows
            ' received.
            If Not String.IsNullOrEmpty(currLabelAlias) Then
                SetCurrentLabel(currLabelAlias)
            End If
            SetEnabledButtons()
        End If
    End Sub
    Private Sub ClearDataGrid()
        LabelItemDataGridView.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Selects the row whose alias cell matches and scrolls it to the top. If no row matches, for
    ''' example because that label was just deleted, the first row is selected instead.
    ''' </summary>
    Private Sub SetCurrentLabel(currLabelAlias As String)
        If Not String.IsNullOrEmpty(currLabelAlias) AndAlso
            LabelItemDataGridView.Rows.Count <> 0 Then
            For Each currRow As DataGridViewRow In LabelItemDataGridView.Rows
                Dim templ As String = currRow.Cells(LabelDataGridColumns.AliasColumn).Value.ToString
                If currLabelAlias = templ Then
                    currRow.Selected = True
                    LabelItemDataGridView.FirstDisplayedScrollingRowIndex = currRow.Index
                    Exit Sub
                End If
            Next

            'We have not reached the break, hense this row doesn't exist and we must select the first row
            LabelItemDataGridView.Rows(0).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Edit and Delete are enabled only while at least one row is selected. Both actions read the
    ''' first selected row.
    ''' </summary>
    Private Sub SetEnabledButtons()
        Dim enab As Boolean = LabelItemDataGridView.SelectedRows.Count > 0
        DeleteButtonItem.Enabled = enab
        EditButtonItem.Enabled = enab
    End Sub

    ''' <summary>
    ''' Only the TypeLabel column is formatted. Its cell shows an OK icon when the row's label is a
    ''' CustomLabel, and a None icon for any other type. A row without a Label object keeps its
    ''' value unchanged.
    ''' </summary>
    Private Sub LabelItemDataGridView_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles LabelItemDataGridView.CellFormatting
        If e.ColumnIndex = 3 Then
            Dim currLabel As Fundamentals.Model.Localization.Label = Nothing
            Dim debugMSG As String = String.Empty
            Try
                Select Case e.ColumnIndex
                    Case LabelDataGridColumns.TypeLabel
                        Dim canOpen As Boolean = True
                        ' debugMSG records which check failed, so that if formatting throws, the
                        ' debug report says whether the value was missing or of another type.
                        If LabelItemDataGridView.Rows(e.RowIndex).Cells(LabelDataGridColumns.LabelObject).Value Is Nothing Then
                            debugMSG = "Value is null!"
                            canOpen = False
                        End If
                        If canOpen AndAlso
                            Not TypeOf (LabelItemDataGridView.Rows(e.RowIndex).Cells(LabelDataGridColumns.LabelObject).Value) Is
                            Fundamentals.Model.Localization.Label Then
                            debugMSG = "Wrong type of Value!"
                        End If

                        If canOpen Then
                            currLabel = TryCast(LabelItemDataGridView.Rows(e.RowIndex).Cells(LabelDataGridColumns.LabelObject).Value,
                                                Fundamentals.Model.Localization.Label)
                        End If

                        If currLabel IsNot Nothing Then
                            If currLabel.TypeLabel = Fundamentals.Model.Localization.Label.enTypeLabel.CustomLabel Then
                                e.Value = My.Resources.OK_16x16
                            Else
                                e.Value = My.Resources.None_16x16
                            End If
                        End If
                End Select
            Catch ex As Exception
                ' Failures are reported with the column and row indexes, and with any recorded
                ' debug message, through ThrowDebugException, with debugRaise passed as False.
                Dim debugRaise As Boolean = False
                Dim exDebugMSG As String = "Debug exception: LabelItemDataGridView_CellFormatting - 120742: " & vbNewLine
                exDebugMSG &= ex.ToString
                exDebugMSG &= vbNewLine & String.Format("e.ColumnIndex: {0}; e.RowIndex: {1}",
                                                        e.ColumnIndex.ToString, e.RowIndex.ToString)
                If Not String.IsNullOrEmpty(debugMSG) Then exDebugMSG &= vbNewLine & debugMSG
                CommonFunctions.ThrowDebugException(exDebugMSG, True, False, debugRaise)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Selection can change as the user moves between cells, so the buttons are refreshed here as
    ''' well as after a fill.
    ''' </summary>
    Private Sub LabelItemDataGridView_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles LabelItemDataGridView.CellLeave
        SetEnabledButtons()
    End Sub

    ''' <summary>
    ''' Builds a task dialog with delete choices that depend on the label's type. The option to
    ''' delete the whole label appears only for a CustomLabel that also has original items. Deleting
    ''' the custom values is offered in every case.
    ''' </summary>
    Private Sub DeleteLabel(sender As Object, e As EventArgs) Handles DeleteButtonItem.Click
        Dim currLbl As Fundamentals.Model.Localization.Label = GetCurrentFullLabel
        If currLbl Is Nothing Then Exit Sub

        Dim oDeleteAllButton, oDeleteCustomsButton As Forms.GartaNiaTaskDialog.DialogButton

        Dim oCancelButton As New Forms.GartaNiaTaskDialog.DialogButton With {
        .MainText = Label.GetLabel("@General_Cancel"),
        .Image = Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.None_16x16, GartaNia.Fundamentals.Enums.ImageResolution.Normal),
        .ExecutionTag = GartaNia.UserInterface.Forms.MsgBoxForm.Jobs.Cancel.ToString
        }

        ' Next, after we create the Dialog like we normally
        ' would, we create a List(Of GartaNiaTaskDialog.DialogButton)
        Dim oDialogButtons As New List(Of Forms.GartaNiaTaskDialog.DialogButton)

        Dim delAll As Boolean = False
        Dim delCustoms As Boolean = False

        ' Both branches set delCustoms, so at least one delete button plus Cancel are always
        ' shown.
        If currLbl.TypeLabel = Fundamentals.Model.Localization.Label.enTypeLabel.CustomLabel Then
            If currLbl.CountOriginalLabelItem > 0 Then
                delAll = True
                delCustoms = True
            Else
                delCustoms = True
            End If
        Else
            delCustoms = True
        End If
        If delAll Then
            oDeleteAllButton = New Forms.GartaNiaTaskDialog.DialogButton() With {
                  .MainText = Label.GetLabel("@Labels_DeleteWholeLabel"),
                  .SubText = Label.GetLabel("@General_DeleteWholeLabel"),
                 .Image = Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.Exclamation_Small, GartaNia.Fundamentals.Enums.ImageResolution.Normal),
                .ExecutionTag = GartaNia.UserInterface.Forms.MsgBoxForm.Jobs.DeleteLabel.ToString
                }

            oDialogButtons.Add(oDeleteAllButton)
        End If

        If delCustoms Then
            oDeleteCustomsButton = New Forms.GartaNiaTaskDialog.DialogButton() With {
                                  .MainText = Label.GetLabel("@Labels_DeleteLabel"),
                                  .SubText = Label.GetLabel("@General_DeleteCustomValues"),
                                 .Image = Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.Exclamation_Small, GartaNia.Fundamentals.Enums.ImageResolution.Normal),
                                .ExecutionTag = GartaNia.UserInterface.Forms.MsgBoxForm.Jobs.DeleteCustoms.ToString
                                }

            oDialogButtons.Add(oDeleteCustomsButton)
        End If

        Dim Caption As String = Label.GetLabel("@General_DeleteLabel")
        Dim confirmText As String
        confirmText = Label.GetLabel("@Labels_ConfirmDeleteLabel")
        Dim oTasksDialog = New Forms.GartaNiaTaskDialog
        Dim Result As GartaNia.UserInterface.Forms.MsgBoxForm.Jobs
        oTasksDialog = New Forms.GartaNiaTaskDialog

        With oTasksDialog
            .Title = Caption
            .Header = confirmText
            .Text = Caption
            .TaskDialogIcon = CType(6, DevComponents.DotNetBar.eTaskDialogIcon)
        End With

        ' Cancel is added last, so it always appears after the delete options.
        oDialogButtons.Add(oCancelButton)

        oTasksDialog.SetCommandButtons(oDialogButtons)
        Result = oTasksDialog.ShowTaskDialogAndReturnResult(Nothing)

        Dim reloadList As Boolean = False
        ' Each button's ExecutionTag is the name of a Jobs value, and the dialog result is matched
        ' against those values. Cancel, or any other result, changes nothing and skips the reload.
        Select Case Result
            Case GartaNia.UserInterface.Forms.MsgBoxForm.Jobs.DeleteLabel
                currLbl.Delete()
                reloadList = True
            Case GartaNia.UserInterface.Forms.MsgBoxForm.Jobs.DeleteCustoms
                currLbl.DeleteCustoms()
                reloadList = True
        End Select
        ' The reload keeps the same alias if it still exists, or falls back to the first row. Then
        ' the change flag is raised.
        If reloadList Then
            ShowListLabels()
            IsAnyLabelWasChanged = True
        End If

    End Sub
    Private Sub LabelItemDataGridView_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles LabelItemDataGridView.CellDoubleClick

    End Sub

    Private Sub EditButtonItem_Click(sender As Object, e As EventArgs) Handles EditButtonItem.Click
        Dim currLabel As Fundamentals.Model.Localization.Label = GetCurrentLabel
        If currLabel IsNot Nothing Then
            OpenLabelItemEditField(currLabel)
        End If
    End Sub
    ''' <summary>
    ''' The editor receives a clone of the grid's Label instead of the object itself. Only an OK
    ''' result from the explorer document reloads the list, raises IsAnyLabelWasChanged and marks
    ''' the change in LabelEditChangeTracker.
    ''' </summary>
    Private Sub OpenLabelItemEditField(currLabel As Fundamentals.Model.Localization.Label)
        Dim labelClone As Fundamentals.Model.Localization.Label =
            CType(currLabel.Clone(), Fundamentals.Model.Localization.Label)

        Dim origLabel As Fundamentals.Model.Localization.LabelItem =
            currLabel.OriginalLabels(Fundamentals.Enums.Languages.English)
        Dim cloneLabel As Fundamentals.Model.Localization.LabelItem =
            labelClone.OriginalLabels(Fundamentals.Enums.Languages.English)

        Dim plnfn As New LabelItemEditFieldNew(labelClone, False)

        If My.Application.GartaNiaExplorer.OpenGartaniaObjectDocument("LabelInfo", plnfn, "LabelInfo", Me) = Windows.Forms.DialogResult.OK Then
            ShowListLabels()
            IsAnyLabelWasChanged = True
            LabelEditChangeTracker.MarkChanged()
        End If

    End Sub

    ''' <summary>
    ''' This button's caption is the Close label, so it closes the form the same way CloseButton
    ''' does.
    ''' </summary>
    Private Sub ClearButtonItem_Click(sender As Object, e As EventArgs) Handles ClearButtonItem.Click
        Me.Close()
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Binds the Edit and Delete hotkey actions to the matching buttons, so the keys fire the same
    ''' Click handlers.
    ''' </summary>
    Public Sub SetHotKeys() Implements Forms.IHotKeysDefinable.SetHotKeys
        Forms.HotKeysManager.SetShortCut(EditButtonItem, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.Edit)
        Forms.HotKeysManager.SetShortCut(DeleteButtonItem, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.Delete)
    End Sub
End Class
End Namespace
