' Lists the workflows that belong to the table chosen in a panel, and runs the studio's commands
' on the workflow selected in a grid. A change in the panel reloads every workflow of that table
' into WorkflowToDisplay, which is bound to the grid's BindingSource. A change in the grid
' re-raises SelectionChanged and turns double-click-to-edit on or off. Each public command opens
' its dialog for SelectedWorkflow, then updates the shared list through AddWorkflow or
' DeleteWorkflow and moves the grid to the result through the private SelectedWorkflow setter. A
' workflow flagged IsNewWorkflow opens in DesignerWindow, which gets its field list from
' GetGartaNiaFields; any other workflow opens in DesignWorkflowForm.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Workflow.Common
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.Forms
Imports GartaNia.Client.Forms.Permission
Imports GartaNia.SharedControls
Imports GartaNia.SharedControls.Workflow
Imports GartaNia.Functions
Imports GartaNia.Workflow.WPFDesigner
Imports GartaNia.Client.UserInterface

Public Class StudioAreaManager

    ''' <summary>
    ''' Has no arguments, so listeners read SelectedWorkflow themselves. It is raised after the
    ''' panel reloads the list, after the grid selection changes and after the properties dialog
    ''' closes.
    ''' </summary>
    Public Event SelectionChanged()

    ''' <summary>
    ''' Supplies the current TableId, and its SelectionChanged triggers Component_SelectionChanged,
    ''' which reloads the whole list.
    ''' </summary>
    Friend WithEvents GartaNiaObjectItemPanel As GartaNiaObjectItemPanel
    ''' <summary>
    ''' Its BindingSource is bound to WorkflowToDisplay, and the BindingSource's current item
    ''' decides SelectedWorkflow.
    ''' </summary>
    Friend WithEvents StudioDataGridViewX As StudioDataGridViewX

    Public Property ParentForm As Form
        Get
            Return _ParentForm
        End Get
        Set(ByVal value As Form)
            _ParentForm = value
        End Set
    End Property

    Private _WorkflowToDisplay As GartaNiaObjectList(Of WorkflowSearchResultItem)
    ''' <summary>
    ''' Created on first read, so Clear, Add and Sort elsewhere never meet Nothing. Assigning
    ''' Nothing makes the next read start a new empty list.
    ''' </summary>
    Public Property WorkflowToDisplay As GartaNiaObjectList(Of WorkflowSearchResultItem)
        Get
            If _WorkflowToDisplay Is Nothing Then
                _WorkflowToDisplay = New GartaNiaObjectList(Of WorkflowSearchResultItem)
            End If
            Return _WorkflowToDisplay
        End Get
        Set(ByVal value As GartaNiaObjectList(Of WorkflowSearchResultItem))
            _WorkflowToDisplay = value
        End Set
    End Property


    Public Property SelectedWorkflow As Fundamentals.Model.Workflow.Workflow
        Get
            ' All three checks must pass: the grid has a selected row, a BindingSource exists and
            ' it has a current item. For example, a filled grid with no selected row returns
            ' Nothing even though Current is set. The cast holds because the grid is fed only from
            ' WorkflowToDisplay.
            If StudioDataGridViewX.CustomDataGridViewX.SelectedRows.Count > 0 AndAlso StudioDataGridViewX.BindingSource IsNot Nothing AndAlso StudioDataGridViewX.BindingSource.Current IsNot Nothing Then
                Return DirectCast(StudioDataGridViewX.BindingSource.Current, WorkflowSearchResultItem).Workflow
            Else
                Return Nothing
            End If
        End Get
        Private Set(ByVal value As Fundamentals.Model.Workflow.Workflow)

            InternalOperationIsBeingPerformed = True
            ' The panel's table is compared first, so an unchanged TableId is not assigned again.
            ' Assigning it lets a workflow from another table, such as an imported one, bring the
            ' panel to that table.
            If GartaNiaObjectItemPanel.TableId <> value.TableId Then
                GartaNiaObjectItemPanel.TableId = value.TableId
            End If

            ' A linear search by WorkflowId over the bound items, in which the first match becomes
            ' the current position. With ids 4, 7 and 9 and a value of 7, Position becomes 1. If
            ' no item matches, the position does not change.
            For i As Integer = 0 To StudioDataGridViewX.BindingSource.Count - 1
                If DirectCast(StudioDataGridViewX.BindingSource.Item(i), WorkflowSearchResultItem).WorkflowId = value.WorkflowId Then
                    StudioDataGridViewX.BindingSource.Position = i
                    Exit For
                End If
            Next
            InternalOperationIsBeingPerformed = False
        End Set
    End Property

    Private ReadOnly Property CurrentTableId As TableId
        Get
            Return GartaNiaObjectItemPanel.TableId
        End Get
    End Property

    Private _ParentForm As Form
    ''' <summary>
    ''' True only while the SelectedWorkflow setter is moving the panel and the grid.
    ''' </summary>
    Private InternalOperationIsBeingPerformed As Boolean = False

    ''' <summary>
    ''' Both controls are created here, docked Fill and exposed as Friend fields for the host form
    ''' to place. The grid's SelectionChanged is wired to WorkflowDataGridViewX_SelectionChanged,
    ''' and the panel's to Component_SelectionChanged.
    ''' </summary>
    Sub New(ByVal parentForm As Form)
        Me.ParentForm = parentForm
        Me.StudioDataGridViewX = New Studio.StudioDataGridViewX
        Me.StudioDataGridViewX.Dock = DockStyle.Fill
        AddHandler StudioDataGridViewX.SelectionChanged, AddressOf WorkflowDataGridViewX_SelectionChanged


        Me.GartaNiaObjectItemPanel = New GartaNiaObjectItemPanel
        Me.GartaNiaObjectItemPanel.Dock = DockStyle.Fill
        AddHandler Me.GartaNiaObjectItemPanel.SelectionChanged, AddressOf Component_SelectionChanged
    End Sub

#Region "Grids and toolbarbutton management"


    ''' <summary>
    ''' Rebuilds the list from scratch: it clears it, loads every workflow of the panel's table,
    ''' wraps each one and binds the list again. It then clears the grid selection and raises
    ''' SelectionChanged for the new table.
    ''' </summary>
    Private Sub Component_SelectionChanged()


        WorkflowToDisplay.Clear()
        Dim allWorkflows As GartaNiaObjectList(Of Fundamentals.Model.Workflow.Workflow) = Fundamentals.Model.Workflow.Workflow.LoadByTableId(My.MyApplication.Provider, GartaNiaObjectItemPanel.TableId, True)

        For Each workflow As Fundamentals.Model.Workflow.Workflow In allWorkflows
            ' AddWorkflow sorts after each insert and is called here without a grid refresh. For
            ' example, 20 workflows mean 20 sorts but only one rebinding below.
            AddWorkflow(workflow)
        Next

        StudioDataGridViewX.BindingSource.DataSource = WorkflowToDisplay
        ' The same list again: it raises no change events, so the grid takes its new rows from here.
        StudioDataGridViewX.BindingSource.ResetBindings(False)
        StudioDataGridViewX.ClearSelection()

        RaiseEvent SelectionChanged()
    End Sub

    ''' <summary>
    ''' The event is re-raised first. The double-click handler is then removed and added back only
    ''' when a workflow is selected. Removing a handler that is not attached does nothing in VB, so
    ''' at most one subscription exists however often the selection changes, and a double-click with
    ''' nothing selected does nothing.
    ''' </summary>
    Private Sub WorkflowDataGridViewX_SelectionChanged()
        RaiseEvent SelectionChanged()

        RemoveHandler StudioDataGridViewX.CustomDataGridViewX.MouseDoubleClick, AddressOf WorkflowDataGridViewX_MouseDoubleClick
        If SelectedWorkflow IsNot Nothing Then
            AddHandler StudioDataGridViewX.CustomDataGridViewX.MouseDoubleClick, AddressOf WorkflowDataGridViewX_MouseDoubleClick
        End If
    End Sub

    ''' <summary>
    ''' Attached only while SelectedWorkflow is not Nothing, so EditSelectedWorkflow always has a
    ''' workflow here.
    ''' </summary>
    Private Sub WorkflowDataGridViewX_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        EditSelectedWorkflow()
    End Sub

#End Region

#Region "Manage Workflows"

    ''' <summary>
    ''' Needs a selected row. The rename dialog starts with the current name. A workflow without the
    ''' IsNewWorkflow flag first shows a warning, where Cancel stops the copy and the Ignore button
    ''' goes on. The server-side Copy returns the new workflow, which is added to the grid and
    ''' selected.
    ''' </summary>
    Public Sub CopySelectedWorkflow()

        Dim copyForm As New NewNameSelection
        copyForm.NewName = SelectedWorkflow.Name
        ' OrElse short-circuits, so a workflow flagged IsNewWorkflow skips the warning box
        ' entirely.
        If SelectedWorkflow.IsNewWorkflow OrElse (MyApplication.MsgBoxCustom(Fundamentals.Label.GetLabel("@Workflow_WarningOldCreateWorkflow"), "GartaNia", Fundamentals.Label.GetLabel("@general_Ignore"), "", Fundamentals.Label.GetLabel("@general_Cancel"), Nothing) <> DialogResult.Cancel) Then
            If copyForm.ShowDialog() = DialogResult.OK Then
                Dim newWorkflow As Fundamentals.Model.Workflow.Workflow = Fundamentals.Model.Workflow.Workflow.Copy(My.MyApplication.Provider, SelectedWorkflow.WorkflowId, copyForm.NewName)
                AddWorkflow(newWorkflow, True)
                SelectedWorkflow = newWorkflow
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the fields offered to DesignerWindow in four passes: typed custom fields, the table's
    ''' own system fields, the system fields of a related table, and the custom fields again under a
    ''' prefix. The two Boolean arguments of GartaNiaField differ by pass: (True, False) for custom
    ''' fields, (False, True) for the table's own system fields and (True, True) for the related
    ''' table's fields.
    ''' </summary>
    Private Function GetGartaNiaFields(ByVal tableId As TableId) As List(Of GartaNiaField)

        Dim myLst As New List(Of GartaNiaField)

        'Add custom fields
        Dim dv As GartaNiaObjectList(Of Model.MetaForms.Field)
        dv = Model.MetaForms.Field.LoadAll(My.MyApplication.Provider)

        ' Receives the full custom field list before the name and type filtering below.
        MenuLoaderForConditionGenerator.SetCustomFieldList(dv)


        For Each dr As Model.MetaForms.Field In dv
            ' Only names whose first character is a letter are kept. Empty names are skipped, and
            ' so is a name such as "2ndDate".
            If Not String.IsNullOrEmpty(dr.Name) AndAlso Char.IsLetter(dr.Name.Chars(0)) Then
                Select Case dr.Type
                    ' The types in this case add nothing, because the case has no body.
                    Case Enums.Designer.BaseFieldType.SINGLELINETEXT,
                         Enums.Designer.BaseFieldType.PASSWORD,
                         Enums.Designer.BaseFieldType.MULTILINETEXT,
                         Enums.Designer.BaseFieldType.RICHTEXT,
                         Enums.Designer.BaseFieldType.FILEPATH,
                         Enums.Designer.BaseFieldType.HYPERLINK,
                         Enums.Designer.BaseFieldType.IMAGE,
                         Enums.Designer.BaseFieldType.SIGNATURE,
                         Enums.Designer.BaseFieldType.TABLE,
                         Enums.Designer.BaseFieldType.ANALOGCLOCK,
                         Enums.Designer.BaseFieldType.DIGITALCLOCK,
                         Enums.Designer.BaseFieldType.LABEL,
                         Enums.Designer.BaseFieldType.FILENUMBER
                        'For the moment I don't handle this object as workflowCondition.
                        'In future they worth to be handled.

                    Case Enums.Designer.BaseFieldType.CHECKBOX
                        ' The type goes in as the name from Type.ToString, for example
                        ' "System.Boolean" here and "System.DateTime" for both date kinds.
                        myLst.Add(New GartaNiaField(dr.Name, GetType(Boolean).ToString, True, False))
                    Case Enums.Designer.BaseFieldType.DATETIME,
                         Enums.Designer.BaseFieldType.DATE
                        myLst.Add(New GartaNiaField(dr.Name, GetType(DateTime).ToString, True, False))
                    Case Enums.Designer.BaseFieldType.DECIMALNUMBER
                        myLst.Add(New GartaNiaField(dr.Name, GetType(Double).ToString, True, False))
                    Case Enums.Designer.BaseFieldType.DROPDOWN,
                         Enums.Designer.BaseFieldType.LIST
                        myLst.Add(New GartaNiaField(dr.Name, GetType(String).ToString, True, False))
                    Case Enums.Designer.BaseFieldType.INTEGER,
                         Enums.Designer.BaseFieldType.RADIOBUTTON
                        myLst.Add(New GartaNiaField(dr.Name, GetType(Integer).ToString, True, False))
                End Select
            End If
        Next

        ' The result may be Nothing or empty, and both are guarded. Each system field takes its
        ' name from ToString and its type from GetFieldSystemType.
        Dim myList As List(Of MicrosoftOfficeProperty.GartaniaBuiltInField) = Functions.Field.FillSystemFields(tableId, True, False)
        If myList IsNot Nothing AndAlso myList.Count > 0 Then
            For Each gartaNiaObjectField As MicrosoftOfficeProperty.GartaniaBuiltInField In myList
                Dim fieldValue As String = gartaNiaObjectField.ToString
                Dim fieldType As Type = Functions.Field.GetFieldSystemType(gartaNiaObjectField)
                myLst.Add(New GartaNiaField(fieldValue, fieldType.ToString, False, True))
            Next
        End If

        ' An empty prefix stands for no related table. For tables other than the three below,
        ' myList2 stays empty, so the next loop adds nothing and the prefixed custom pass is
        ' skipped.
        Dim prefix As String = ""
        Dim myList2 As New List(Of MicrosoftOfficeProperty.GartaniaBuiltInField)
        Select Case tableId
            Case Enums.TableId.DOCUMENT
                myList2 = Functions.Field.FillSystemFields(Enums.TableId.FILE, True, False) 'Add File fields system
                prefix = "file_"
            Case Enums.TableId.MASTERCONTACT
                myList2 = Functions.Field.FillSystemFields(Enums.TableId.CONTACT, True, False) 'Add Contact fields system
                prefix = "company_"
            Case Enums.TableId.DOCUMENT_REVISION
                myList2 = Functions.Field.FillSystemFields(Enums.TableId.FILE, True, False) 'Add File fields system
                prefix = "file_"
        End Select

        ' The related table's system fields go in under their own names; the prefix applies only
        ' to the custom fields below.
        For Each gartaNiaObjectField As MicrosoftOfficeProperty.GartaniaBuiltInField In myList2
            Dim fieldValue As String = gartaNiaObjectField.ToString
            Dim fieldType As Type = Functions.Field.GetFieldSystemType(gartaNiaObjectField)
            myLst.Add(New GartaNiaField(fieldValue, fieldType.ToString, True, True))
        Next

        'Add Custom Fields
        For Each dr As Model.MetaForms.Field In dv
            ' Custom fields are added a second time, with the related-table prefix, when the
            ' table has one. For example, a checkbox named Approved on the document table yields
            ' Approved and file_Approved, both Boolean. Dropdown and list fields are skipped in
            ' this pass, though the first pass maps them to String.
            If prefix <> "" AndAlso Not String.IsNullOrEmpty(dr.Name) AndAlso Char.IsLetter(dr.Name.Chars(0)) Then
                Select Case dr.Type
                    Case Enums.Designer.BaseFieldType.SINGLELINETEXT,
                         Enums.Designer.BaseFieldType.PASSWORD,
                         Enums.Designer.BaseFieldType.MULTILINETEXT,
                         Enums.Designer.BaseFieldType.RICHTEXT,
                         Enums.Designer.BaseFieldType.FILEPATH,
                         Enums.Designer.BaseFieldType.HYPERLINK,
                         Enums.Designer.BaseFieldType.DROPDOWN,
                         Enums.Designer.BaseFieldType.IMAGE,
                         Enums.Designer.BaseFieldType.SIGNATURE,
                         Enums.Designer.BaseFieldType.TABLE,
                         Enums.Designer.BaseFieldType.ANALOGCLOCK,
                         Enums.Designer.BaseFieldType.DIGITALCLOCK,
                         Enums.Designer.BaseFieldType.LIST,
                         Enums.Designer.BaseFieldType.LABEL,
                         Enums.Designer.BaseFieldType.FILENUMBER
                    'For the moment I don't handle this object as workflowCondition.
                    'In future they worth to be handled

                    Case Enums.Designer.BaseFieldType.CHECKBOX
                        myLst.Add(New GartaNiaField(prefix & dr.Name, GetType(Boolean).ToString, True, False))
                    Case Enums.Designer.BaseFieldType.INTEGER,
                         Enums.Designer.BaseFieldType.RADIOBUTTON
                        myLst.Add(New GartaNiaField(prefix & dr.Name, GetType(Integer).ToString, True, False))
                    Case Enums.Designer.BaseFieldType.DECIMALNUMBER
                        myLst.Add(New GartaNiaField(prefix & dr.Name, GetType(Double).ToString, True, False))
                    Case Enums.Designer.BaseFieldType.DATE,
                         Enums.Designer.BaseFieldType.DATETIME
                        myLst.Add(New GartaNiaField(prefix & dr.Name, GetType(DateTime).ToString, True, False))
                End Select
            End If
        Next


        ' The order is custom fields, own system fields, related system fields, then prefixed
        ' custom fields. Entries with the same name are not merged.
        Return myLst


    End Function

    ''' <summary>
    ''' The new workflow takes the panel's table before the name dialog opens. On OK, the
    ''' IsNewWorkflow flag, which the dialog may set, chooses between DesignerWindow and
    ''' DesignWorkflowForm. On cancel, the workflow the dialog holds is deleted by id when the
    ''' dialog reports DeleteIfCancel.
    ''' </summary>
    Public Sub CreateNewWorkflow()

        Dim newWorkflow As Fundamentals.Model.Workflow.Workflow = Fundamentals.Model.Workflow.Workflow.Create(My.MyApplication.Provider)

        newWorkflow.TableId = Me.GartaNiaObjectItemPanel.TableId

        Dim wfNameDlg As New WorkflowEditField(newWorkflow, False)
        If wfNameDlg.ShowDialog = DialogResult.OK Then
            If newWorkflow.IsNewWorkflow Then
                CreateNewWorkflowInDesignerWindow(newWorkflow)
            Else
                ' Opened with the dialog's workflow and its DeleteIfCancel setting, so the form
                ' can act on a cancel as well.
                Dim workFlowForm As New DesignWorkflowForm(wfNameDlg.Workflow, wfNameDlg.DeleteIfCancel)
                workFlowForm.ShowDialog()


                ' Only a workflow that was saved (WorkflowId > 0) and not deleted in the form
                ' reaches the list. It is reloaded before it is wrapped, so the grid shows its
                ' stored values.
                If workFlowForm.Workflow.WorkflowId > 0 AndAlso Not workFlowForm.IsDeleted Then
                    If Me.GartaNiaObjectItemPanel.TableId = Me.GartaNiaObjectItemPanel.TableId Then
                        workFlowForm.Workflow.Reload()
                        AddWorkflow(workFlowForm.Workflow, True)
                    End If

                    ' The setter switches the panel's table if needed and then moves the grid to
                    ' the new row.
                    SelectedWorkflow = workFlowForm.Workflow
                End If
            End If
        Else
            If wfNameDlg.DeleteIfCancel Then
                Fundamentals.Model.Workflow.Workflow.Delete(My.MyApplication.Provider, wfNameDlg.Workflow.WorkflowId)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The WPF DesignerWindow (013) on a new workflow flagged IsNewWorkflow, made and shown in a method
    ''' of its own: a method that names it does not load where WPF is missing (Mono), so CreateNewWorkflow
    ''' would not run at all.
    ''' </summary>
    Private Sub CreateNewWorkflowInDesignerWindow(ByVal newWorkflow As Fundamentals.Model.Workflow.Workflow)
        ' The field list is built for the workflow's table, so the designer's conditions offer
        ' that table's fields.
        Dim designer As New DesignerWindow(newWorkflow, My.MyApplication.Provider)
        designer.GartaniaFields = GetGartaNiaFields(newWorkflow.TableId)
        designer.ShowDialog()

        ' This follows the same rule as the other path: the list and selection change only for a
        ' saved workflow the designer did not delete.
        If designer.Workflow.WorkflowId > 0 AndAlso Not designer.IsDeleted Then
            If Me.GartaNiaObjectItemPanel.TableId = Me.GartaNiaObjectItemPanel.TableId Then
                designer.Workflow.Reload()
                AddWorkflow(designer.Workflow, True)
            End If

            SelectedWorkflow = designer.Workflow
        End If
    End Sub

    ''' <summary>
    ''' Needs a selected row. The workflow's flag chooses the editor, and DesignWorkflowForm opens
    ''' by id. Either way the workflow is reloaded and the grid refreshed afterwards, whatever the
    ''' editor returned.
    ''' </summary>
    Public Sub EditSelectedWorkflow()
        If SelectedWorkflow.IsNewWorkflow Then
            EditSelectedWorkflowInDesignerWindow()
        Else
            Dim workFlowForm As New DesignWorkflowForm(SelectedWorkflow.WorkflowId, False)
            workFlowForm.ShowDialog()

        End If
        ' Reloads the object held by the grid's current item, which brings in changes saved by an
        ' editor that worked on its own loaded copy.
        SelectedWorkflow.Reload()
        StudioDataGridViewX.RefreshGrid(True)


    End Sub

    ''' <summary>
    ''' The WPF DesignerWindow (013) on the selected workflow flagged IsNewWorkflow, in a method of its
    ''' own so that EditSelectedWorkflow loads where WPF is missing (Mono).
    ''' </summary>
    Private Sub EditSelectedWorkflowInDesignerWindow()
        ' The designer gets a copy loaded by id, not the grid's object. Its changes reach the grid
        ' only through the Reload in EditSelectedWorkflow.
        Dim wf As Fundamentals.Model.Workflow.Workflow = Fundamentals.Model.Workflow.Workflow.LoadById(My.MyApplication.Provider, SelectedWorkflow.WorkflowId, False)
        Dim designer As New DesignerWindow(wf, My.MyApplication.Provider)
        designer.GartaniaFields = GetGartaNiaFields(wf.TableId)
        designer.ShowDialog()
    End Sub

    ''' <summary>
    ''' Needs a selected row. The workflow is reloaded only on OK, but the grid refresh and
    ''' SelectionChanged happen whatever the dialog returned.
    ''' </summary>
    Public Sub EditSelectedWorkflowProperties()
        Dim wfProperty As New WorkflowEditField(SelectedWorkflow, True)
        If wfProperty.ShowDialog() = DialogResult.OK Then
            SelectedWorkflow.Reload()
        End If
        StudioDataGridViewX.RefreshGrid(False)

        RaiseEvent SelectionChanged()
    End Sub

    Public Sub ExportSelectedWorkflow()
        ' ParentForm is passed as the owner window for the export.
        Dim export As New ExportWorkflow(Me.ParentForm, SelectedWorkflow)
        export.StartExport()
    End Sub

    ''' <summary>
    ''' Only LastImportedWorkflow is handled afterwards. It is added to the list only when it
    ''' belongs to the panel's current table, yet it is selected in every case: the setter assigns
    ''' its table to the panel before it searches the grid.
    ''' </summary>
    Public Sub ImportWorkflows()
        Dim import As New ImportWorkflow(Me.ParentForm)
        import.StartImport()

        If import.LastImportedWorkflow IsNot Nothing Then

            If Me.GartaNiaObjectItemPanel.TableId = import.LastImportedWorkflow.TableId Then
                import.LastImportedWorkflow.Reload()
                AddWorkflow(import.LastImportedWorkflow, True)
            End If

            SelectedWorkflow = import.LastImportedWorkflow
        End If

    End Sub

    ''' <summary>
    ''' Unlike most commands here, it checks for a selection first. The workflow is reloaded and the
    ''' grid refreshed after the permissions dialog closes, whatever its result.
    ''' </summary>
    Public Sub EditSelectedWorkflowPermissions()

        If SelectedWorkflow IsNot Nothing Then
            Dim permManager As New PermissionList(SelectedWorkflow.WorkflowId, NodeType.Workflow, Fundamentals.Label.GetLabel(SelectedWorkflow.Name, SharedControls.My.Application.Provider), True, -1)
            permManager.ShowDialog()

            SelectedWorkflow.Reload()
            StudioDataGridViewX.RefreshGrid(True)
        End If
    End Sub


    ''' <summary>
    ''' Needs a selected row. Only Yes disables it. Disable runs before DeleteWorkflow, and both
    ''' read SelectedWorkflow while its row is still current; removing the row afterwards changes
    ''' the selection.
    ''' </summary>
    Public Sub DisableSelectedWorkflow()
        If (MyApplication.MsgBox(Fundamentals.Label.GetLabel("@General_ConfirmDeleteName", My.MyApplication.Provider, SelectedWorkflow.Name), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Fundamentals.Label.GetLabel("@Workflow_GartaniaWorkflowStudio", My.MyApplication.Provider), ParentForm, "") = MsgBoxResult.Yes) Then
            SelectedWorkflow.Disable()
            DeleteWorkflow(SelectedWorkflow, True)
        End If
    End Sub

    ''' <summary>
    ''' Loads the ids of the types now linked and offers every type of the matching kind, with the
    ''' linked ones preselected. Contact and master-contact share contact types, and forms are
    ''' limited to report forms sorted by id. WORKFLOW and any unlisted table show no dialog and
    ''' save nothing.
    ''' </summary>
    Public Sub ManageWorkflowRelatedTypes()
        If SelectedWorkflow IsNot Nothing Then
            Dim relatedTypes As Integer() = Fundamentals.Model.Workflow.Workflow.LoadRelatedObjectTypeIds(My.MyApplication.Provider, SelectedWorkflow.WorkflowId, SelectedWorkflow.TableId)
            Dim values As Integer() = Nothing

            Select Case SelectedWorkflow.TableId
                Case TableId.DOCUMENT
                    Dim allDocumentTypes As GartaNiaObjectList(Of Model.DocumentType) = Model.DocumentType.LoadAllGeneral(My.MyApplication.Provider)
                    ' The preselection keeps the document types whose id is in relatedTypes, and
                    ' "Name" is the displayed property.
                    Dim documentTypes As Model.DocumentType() = MultipleItemsSelectionDialog(Of Model.DocumentType).Prompt(allDocumentTypes, allDocumentTypes.Where(Function(o) relatedTypes.Contains(o.DocumentTypeId)).ToArray, "Name", Fundamentals.Label.GetLabel("@General_SelectItems", My.MyApplication.Provider))
                    If documentTypes IsNot Nothing Then
                        values = documentTypes.Select(Function(dt) dt.DocumentTypeId).ToArray()
                    End If


                Case TableId.File
                    Dim allFileTypes As GartaNiaObjectList(Of Model.FileType) = Model.FileType.LoadAll(My.MyApplication.Provider)
                    Dim fileTypes As Model.FileType() = MultipleItemsSelectionDialog(Of Model.FileType).Prompt(allFileTypes, allFileTypes.Where(Function(o) relatedTypes.Contains(o.FileTypeId)).ToArray, "Name", Fundamentals.Label.GetLabel("@General_SelectItems", My.MyApplication.Provider))
                    If fileTypes IsNot Nothing Then
                        values = fileTypes.Select(Function(ft) ft.FileTypeId).ToArray()
                    End If

                Case TableId.MASTERCONTACT, TableId.CONTACT
                    Dim allContactTypes As GartaNiaObjectList(Of ContactType) = ContactType.LoadAll(My.MyApplication.Provider)
                    ' Contact types are shown by "Description", unlike the other kinds, which use
                    ' "Name".
                    Dim contactTypes As ContactType() = MultipleItemsSelectionDialog(Of ContactType).Prompt(allContactTypes, allContactTypes.Where(Function(o) relatedTypes.Contains(o.ContactTypeId)).ToArray, "Description", Fundamentals.Label.GetLabel("@General_SelectItems", My.MyApplication.Provider))
                    If contactTypes IsNot Nothing Then
                        values = contactTypes.Select(Function(ct) ct.ContactTypeId).ToArray()
                    End If

                Case TableId.Task
                    Dim allTaskTypes As GartaNiaObjectList(Of TaskType) = TaskType.LoadAll(My.MyApplication.Provider)
                    Dim taskTypes As TaskType() = MultipleItemsSelectionDialog(Of TaskType).Prompt(allTaskTypes, allTaskTypes.Where(Function(o) relatedTypes.Contains(o.TaskTypeId)).ToArray, "Name", Fundamentals.Label.GetLabel("@General_SelectItems", My.MyApplication.Provider))
                    If taskTypes IsNot Nothing Then
                        values = taskTypes.Select(Function(tt) tt.TaskTypeId).ToArray()
                    End If

                Case TableId.Form
                    Dim allFormTypes As GartaNiaObjectList(Of Model.MetaForms.Form) = Model.MetaForms.Form.LoadByType(My.MyApplication.Provider, Enums.Designer.FormType.ReportForm, Model.MetaForms.Form.SortType.ById)
                    Dim formTypes As Model.MetaForms.Form() = MultipleItemsSelectionDialog(Of Model.MetaForms.Form).Prompt(allFormTypes, allFormTypes.Where(Function(o) relatedTypes.Contains(o.FormId)).ToArray, "Name", Fundamentals.Label.GetLabel("@General_SelectItems", My.MyApplication.Provider))
                    If formTypes IsNot Nothing Then
                        values = formTypes.Select(Function(f) f.FormId).ToArray()
                    End If

                Case TableId.WORKFLOW

            End Select

            ' values stays Nothing when no dialog ran or a dialog returned Nothing, and then
            ' nothing is saved. Any returned array, even an empty one, is saved.
            If values IsNot Nothing Then
                Fundamentals.Model.Workflow.Workflow.SaveRelatedObjectTypeIds(My.MyApplication.Provider, SelectedWorkflow.WorkflowId, SelectedWorkflow.TableId, values)
            End If
        End If
    End Sub

#End Region

#Region "Manage Toolbars"
    ''' <summary>
    ''' Wraps the workflow, appends it and sorts the whole list by Name in ascending order. There is
    ''' no duplicate check, so adding an id that is already listed shows it twice. The grid is
    ''' refreshed only when asked.
    ''' </summary>
    Private Sub AddWorkflow(ByVal workflow As Fundamentals.Model.Workflow.Workflow, Optional refreshGrid As Boolean = False)

        WorkflowToDisplay.Add(New WorkflowSearchResultItem(workflow))
        WorkflowToDisplay.Sort("Name", System.ComponentModel.ListSortDirection.Ascending)

        If refreshGrid Then StudioDataGridViewX.RefreshGrid(True)

    End Sub

    ''' <summary>
    ''' Removes the first entry whose WorkflowId matches, and does nothing when none matches.
    ''' </summary>
    Private Sub DeleteWorkflow(ByVal workflow As Fundamentals.Model.Workflow.Workflow, Optional refreshGrid As Boolean = False)

        'Try to remove
        For Each wsr As WorkflowSearchResultItem In WorkflowToDisplay
            If wsr.WorkflowId = workflow.WorkflowId Then
                WorkflowToDisplay.Remove(wsr)
                ' Leaving the loop straight after Remove stops the For Each from going on over a
                ' list that has just changed.
                Exit For
            End If
        Next

        If refreshGrid Then StudioDataGridViewX.RefreshGrid(True)

    End Sub


#End Region

    ''' <summary>
    ''' Needs a selected row. The new workflow copies the table and both start options from the
    ''' selected workflow and is flagged IsNewWorkflow. It gets its name from the migration dialog
    ''' and is passed to the designer only on OK.
    ''' </summary>
    Public Sub MigrateSelectedWorkflow()
        Dim newWorkflow As Fundamentals.Model.Workflow.Workflow = Fundamentals.Model.Workflow.Workflow.Create(My.MyApplication.Provider)
        newWorkflow.TableId = SelectedWorkflow.TableId
        newWorkflow.AllowToStartManually = SelectedWorkflow.AllowToStartManually
        newWorkflow.AllowToUseInEventManager = SelectedWorkflow.AllowToUseInEventManager
        newWorkflow.IsNewWorkflow = True

        Dim migrationForm As New WorkflowMigrationForm(SelectedWorkflow)
        If migrationForm.ShowDialog() = DialogResult.OK Then
            newWorkflow.Name = migrationForm.WorkflowName
            MigrateSelectedWorkflowInDesignerWindow(newWorkflow, migrationForm)
        End If
    End Sub

    ''' <summary>
    ''' The WPF DesignerWindow (013) on the migrated workflow, in a method of its own so that
    ''' MigrateSelectedWorkflow loads where WPF is missing (Mono).
    ''' </summary>
    Private Sub MigrateSelectedWorkflowInDesignerWindow(ByVal newWorkflow As Fundamentals.Model.Workflow.Workflow, ByVal migrationForm As WorkflowMigrationForm)
        ' The designer receives both the source workflow and the new one, and the field list is
        ' built for the source's table.
        Dim designer As New DesignerWindow(SelectedWorkflow, newWorkflow, My.MyApplication.Provider)
        designer.GartaniaFields = GetGartaNiaFields(SelectedWorkflow.TableId)
        designer.ShowDialog()

        If designer.Workflow.WorkflowId > 0 AndAlso Not designer.IsDeleted Then
            ' Permissions and types are copied from the source id to the new workflow's saved id
            ' only when at least one option was chosen. Each choice is passed through separately.
            If migrationForm.CopyPermissions OrElse migrationForm.CopyTypes Then
                Fundamentals.Model.Workflow.Workflow.CopyPermissionAndTypes(MyApplication.Provider, SelectedWorkflow.WorkflowId, designer.Workflow.WorkflowId, migrationForm.CopyPermissions, migrationForm.CopyTypes)
            End If

            If Me.GartaNiaObjectItemPanel.TableId = Me.GartaNiaObjectItemPanel.TableId Then
                designer.Workflow.Reload()
                AddWorkflow(designer.Workflow, True)
            End If

            ' The setter moves the grid to the migrated workflow, which is now a separate row
            ' beside its source.
            SelectedWorkflow = designer.Workflow
        End If
    End Sub

End Class
