' Partial form code that frees the designer's component container when the form is disposed,
' declares three ribbon buttons whose events can be handled, and keeps private state for the
' current meta form item, node, tree type and default template design.
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.MetaField
Imports GartaNia.Client.UserInterface.MetaForm
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.UserControls

Namespace UserInterface.Forms
Partial Public Class MetaFormsExplorerForm
    Inherits GartaNiaOffice2007RibbonForm
    Implements IHotKeysDefinable

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is only released on an explicit dispose, and is skipped when the designer
        ' never created one.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form is disposed last, after this form's own components.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods bind to these buttons' events with Handles clauses.
    ''' </summary>
    Friend WithEvents ExitButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents AddExternalLookupButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SuperGridButtonItem As DevComponents.DotNetBar.ButtonItem

    Private MetaFormItem As MetaFormItem
    Private CurrentNodeBase As NodeBase
    Private CurrentTreeType As TreeType
    Private DefaultTemplateDesign As Integer

    Private Const UNKNOWN_NUM As Integer = -1
End Class
End Namespace
