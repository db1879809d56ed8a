' Wraps the client form-field list editor for a chosen table: Initialize stores the table id,
' installs a MenuLoader built from the workflow version properties, and adds workflow system
' property entries to the right grid's context menu.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow

Public Class SetMetaFormFieldListEditor
    Inherits GartaNia.Client.SetMetaFormFieldListEditor.SetMetaFormFieldListEditorBase

    Public Sub Initialize(selectedTableId As TableId, workflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty), WF20Menu As Boolean)
        MyBase.TableId = selectedTableId
        Me.MenuLoader = New MenuLoader(Me, MyBase.TableId, workflowVersionProperties)
        ' The flag is set before AddWorkflowSystemPropertiesMenu runs below, so that call sees the
        ' chosen menu mode.
        CType(Me.MenuLoader, MenuLoader).UseWf20Menu = WF20Menu
        Dim loader As MenuLoader = CType(Me.MenuLoader, MenuLoader)
        loader.AddWorkflowSystemPropertiesMenu(RightGridColumnContextMenu)
    End Sub

    Public Overrides ReadOnly Property EmptyValueAvailable As Boolean
        Get
            Return True
        End Get
    End Property

End Class
