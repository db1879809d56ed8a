' A WinForms user control for keeping a list of publisher entries in a DotNetBar grid, where
' entries are added, edited and removed through a modal PublisherSelectorForm. Assigning
' PublisherList stores the result of Clone on the given list, gives each entry a display name from
' GetDisplayName and binds it through PublisherListBindingSource, which Load also wires to the
' grid. A successful add, an accepted edit and a confirmed removal each raise DataChanged.
' Selection changes enable or disable Edit and Remove, and grid focus turns the button hot keys on
' and off.
Imports GartaNia.Client.Common
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Fundamentals.Model.HotKeys
Imports GartaNia.SharedControls.UserInterface.Controls

Public Class PublisherListEditor
    Implements IHotKeysDefinable
    ''' <summary>
    ''' Set by the PublisherColumnName setter so LoadLabels keeps a header chosen by the caller
    ''' instead of overwriting it with the default label.
    ''' </summary>
    Private _PublisherTextBoxColumnHEaderIsSet As Boolean = False
    ''' <summary>
    ''' Carries no arguments, so listeners must read PublisherList to see the new state.
    ''' </summary>
    Public Event DataChanged()
#Region "Properties"

    ''' <summary>
    ''' The working list that the grid shows and that add and remove change.
    ''' </summary>
    Private _PublisherList As PublisherInformationList
    ''' <summary>
    ''' Holds the instance last passed to the setter, while the edits go to its clone in
    ''' _PublisherList.
    ''' </summary>
    Private _PublisherListInitial As PublisherInformationList

    <XmlIgnore(), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property PublisherList() As PublisherInformationList
        Get
            ' Created on first read, so the getter never returns Nothing and Load can bind before
            ' any list is assigned.
            If _PublisherList Is Nothing Then
                _PublisherList = New PublisherInformationList
            End If
            Return _PublisherList
        End Get
        Set(ByVal value As PublisherInformationList)

            If Not value Is Nothing Then
                _PublisherListInitial = value
                _PublisherList = _PublisherListInitial.Clone
                ' Every entry needs a display name before binding, so an entry whose type
                ' GetDisplayName rejects throws here and the binding source is left unchanged.
                For Each publisher In _PublisherList
                    publisher.SetDisplayName(GetDisplayName(publisher))
                Next
                ' The binding source may still be Nothing here; in that case Load binds the list
                ' later.
                If Not PublisherListBindingSource Is Nothing Then
                    PublisherListBindingSource.DataSource = _PublisherList
                End If

            Else
                ' Nothing empties the current list in place instead of replacing it, so the
                ' binding source keeps the same data source and only needs ResetBindings.
                PublisherList.Clear()
                If Not PublisherListBindingSource Is Nothing Then
                    PublisherListBindingSource.ResetBindings(False)
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Passed to the selector form on both add and edit, and defaults to MailRecipients.
    ''' </summary>
    Private _PublisherSelectorMode As PublisherSelectorMode = PublisherSelectorMode.MailRecipients
    <BrowsableAttribute(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), XmlIgnore()> Public Property PublisherSelectorMode() As PublisherSelectorMode
        Get
            Return _PublisherSelectorMode
        End Get
        Set(ByVal value As PublisherSelectorMode)
            _PublisherSelectorMode = value
        End Set
    End Property

#End Region

   
    Private Sub AddButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddButtonItem.Click
        AddItem()
    End Sub

    Private Sub PublisherListEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only the columns defined on the grid are shown, not one per property of the entries.
        PublisherListDataGridViewX.AutoGenerateColumns = False
        ' Reads through the property so a list exists even when none was assigned.
        PublisherListBindingSource.DataSource = PublisherList
        PublisherListDataGridViewX.DataSource = PublisherListBindingSource
        LoadLabels()
        ' Runs at load so Edit and Remove start disabled when no row is selected.
        CheckButtons()
    End Sub

    Private Sub RemoveButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveButtonItem.Click

        RemoveSelectedItem()
    End Sub

    Private Sub EditButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditButtonItem.Click
        EditSelectedItem()
    End Sub
    Private Sub AddItem()
        Dim addDoc As New PublisherSelectorForm(Nothing)
        addDoc.FormText = AddEditDialogHeader
        addDoc.PublisherName = PublisherName
        addDoc.PublisherSelectorMode = PublisherSelectorMode
        If addDoc.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' An entry that Contains already finds is dropped silently, and no DataChanged is
            ' raised for it.
            If Not PublisherList.Contains(addDoc.DocumentPublisherInformation) Then
                addDoc.DocumentPublisherInformation.SetDisplayName(GetDisplayName(addDoc.DocumentPublisherInformation))
                PublisherList.Add(addDoc.DocumentPublisherInformation)
                ' The item was added to the list directly, not through the binding source, so the
                ' grid must be told to reread it.
                PublisherListBindingSource.ResetBindings(False)
                RaiseEvent DataChanged()
            End If
        End If
        ' Disposed whatever the dialog result was, because ShowDialog leaves the form alive.
        addDoc.Dispose()
    End Sub
    Private Sub RemoveSelectedItem()

        ' Only the first selected row is acted on, even if several are selected.
        If Me.PublisherListDataGridViewX.SelectedRows.Count > 0 Then
            Dim result As MsgBoxResult = MyApplication.MsgBox(Fundamentals.Label.GetLabel("@General_ConfirmItemDelete"), MsgBoxStyle.YesNo, AddEditDialogHeader, Nothing, "")
            If Not result = MsgBoxResult.Yes Then Exit Sub
            ' The grid row index is used as the binding source index, since the grid is bound to
            ' that source.
            PublisherListBindingSource.RemoveAt(PublisherListDataGridViewX.SelectedRows(0).Index)
            RaiseEvent DataChanged()
        End If
    End Sub
    Private Sub EditSelectedItem()
        If Me.PublisherListDataGridViewX.SelectedRows.Count > 0 Then
            Dim index As Integer = PublisherListDataGridViewX.SelectedRows(0).Index
            ' The selected list object is handed to the form. The list entry is never replaced
            ' afterwards, and Refresh only repaints, so the grid shows whatever state the object
            ' at index holds.
            Dim item As PublisherInformation = CType(PublisherListBindingSource(index), PublisherInformation)
            Dim addDoc As New PublisherSelectorForm(item)
            addDoc.FormText = AddEditDialogHeader
            addDoc.PublisherName = PublisherName
            addDoc.PublisherSelectorMode = PublisherSelectorMode
            If addDoc.ShowDialog = Windows.Forms.DialogResult.OK Then
                addDoc.DocumentPublisherInformation.SetDisplayName(GetDisplayName(addDoc.DocumentPublisherInformation))
                PublisherListDataGridViewX.Refresh()
                RaiseEvent DataChanged()
            End If
            addDoc.Dispose()
        End If
    End Sub
    Private Sub LoadLabels()
        ' The default header is used only when PublisherColumnName has not been set.
        If _PublisherTextBoxColumnHEaderIsSet = False Then
            PublisherTextBoxColumn.HeaderText = Fundamentals.Label.GetLabel("@General_DocumentPublisherEditor")
        End If
        AddButtonItem.Text = Fundamentals.Label.GetLabel("@General_Add")
        AddButtonItem.Tooltip = Fundamentals.Label.GetLabel("@General_Add")
        RemoveButtonItem.Text = Fundamentals.Label.GetLabel("@General_Remove")
        RemoveButtonItem.Tooltip = Fundamentals.Label.GetLabel("@General_Remove")
        EditButtonItem.Text = Fundamentals.Label.GetLabel("@General_Edit")
        EditButtonItem.Tooltip = Fundamentals.Label.GetLabel("@General_Edit")
    End Sub

#Region "public Properties"

    <BrowsableAttribute(False), XmlIgnore()> Public Property PublisherColumnName() As String
        Get
            Return PublisherTextBoxColumn.HeaderText
        End Get
        Set(ByVal Value As String)
            _PublisherTextBoxColumnHEaderIsSet = True
            PublisherTextBoxColumn.HeaderText = Value
        End Set
    End Property
    Private _AddEditDialogHeader As String
    ''' <summary>
    ''' Used as the title of the selector dialog and of the delete confirmation box.
    ''' </summary>
    Public Property AddEditDialogHeader() As String
        Get
            Return _AddEditDialogHeader
        End Get
        Set(ByVal Value As String)
            _AddEditDialogHeader = Value
        End Set
    End Property

    <BrowsableAttribute(False), XmlIgnore()> Public Property PublisherName() As String
        Get
            Return _Publishername
        End Get
        Set(ByVal Value As String)
            _Publishername = Value
        End Set
    End Property
    Private _Publishername As String
#End Region
    Private Sub PublisherListDataGridViewX_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PublisherListDataGridViewX.SelectionChanged
        CheckButtons()
    End Sub
    Private Sub CheckButtons()
        ' Both buttons need a target row, so they follow whether any row is selected.
        RemoveButtonItem.Enabled = PublisherListDataGridViewX.SelectedRows.Count > 0
        EditButtonItem.Enabled = PublisherListDataGridViewX.SelectedRows.Count > 0
    End Sub

    Public Function GetDisplayName(ByVal publisherInformation As PublisherInformation) As String
        Dim displayName As String
        Select Case publisherInformation.PublisherType
            Case Fundamentals.Enums.Workflow.PublisherType.LoggedUserSession, Fundamentals.Enums.Workflow.PublisherType.MyIm, Fundamentals.Enums.Workflow.PublisherType.All, Fundamentals.Enums.Workflow.PublisherType.MyManager, Fundamentals.Enums.Workflow.PublisherType.CurrentUserSession
                displayName = Nothing
            Case Fundamentals.Enums.Workflow.PublisherType.UserManager, Fundamentals.Enums.Workflow.PublisherType.IsUserManager
                displayName = Fundamentals.Label.GetLabel("@Workflow_ManagerOf", publisherInformation.PublisherDisplayName)
            Case Fundamentals.Enums.Workflow.PublisherType.User, Fundamentals.Enums.Workflow.PublisherType.Group, Fundamentals.Enums.Workflow.PublisherType.Document, Fundamentals.Enums.Workflow.PublisherType.DocumentProperty
                displayName = Common.EnumValueToLabel.EnumValueToString(publisherInformation.PublisherType)
            Case Fundamentals.Enums.Workflow.PublisherType.UsersOfUserGroup
                displayName = Fundamentals.Label.GetLabel("@Workflow_UsersUnderXUserGroup", publisherInformation.PublisherDisplayName)
            Case Fundamentals.Enums.Workflow.PublisherType.UserGroup
                displayName = Fundamentals.Label.GetLabel("@Group_UserGroup", publisherInformation.PublisherDisplayName)
            Case Else
                ' Any type not listed above throws, both from the PublisherList setter and after
                ' the add and edit dialogs.
                Throw New NotImplementedException("{0} enum value is not supported yet")

        End Select
        Return displayName
    End Function

    ''' <summary>
    ''' A double click on any cell edits the selected row, the same as the Edit button.
    ''' </summary>
    Private Sub PublisherListDataGridViewX_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles PublisherListDataGridViewX.CellMouseDoubleClick
        EditSelectedItem()
    End Sub

#Region "IHotKeysDefinable"
    ''' <summary>
    ''' The shortcuts are bound only while the grid has focus and are cleared again in LostFocus.
    ''' </summary>
    Private Sub PublisherListDataGridViewX_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles PublisherListDataGridViewX.GotFocus
        SetHotKeys()
    End Sub
    Private Sub PublisherListDataGridViewX_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles PublisherListDataGridViewX.LostFocus
        AddButtonItem.Shortcuts.Clear()
        EditButtonItem.Shortcuts.Clear()
        RemoveButtonItem.Shortcuts.Clear()
    End Sub

    ''' <summary>
    ''' Assigns the hot keys for add, edit and delete to the three toolbar buttons through
    ''' HotKeysManager.
    ''' </summary>
    Public Sub SetHotKeys() Implements IHotKeysDefinable.SetHotKeys
        HotKeysManager.SetShortCut(AddButtonItem, HotKey.HotKeyAction.AddNewItem)
        HotKeysManager.SetShortCut(EditButtonItem, HotKey.HotKeyAction.EditSelectedItem)
        HotKeysManager.SetShortCut(RemoveButtonItem, HotKey.HotKeyAction.Delete)
    End Sub
#End Region

End Class
