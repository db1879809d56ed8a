' Dialog that edits the PathItem assigned to it before it is shown. Load fills the labels, the
' item-type combo and the file-type combo from the current PathItem. The OK click writes the
' control values back into PathItem, then ValidatePath marks each missing field through
' ErrorProvider. DialogResult is set to OK only when validation passes.
#Region " Imports "

Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums

#End Region

Public Class PathItemForm

    ''' <summary>
    ''' Replaced on Load by a provider bound to this form, so any value assigned earlier is
    ''' discarded.
    ''' </summary>
    Public Property ErrorProvider() As ErrorProvider
    Public Property PathItem() As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PathItem

#Region " Form "

    ''' <summary>
    ''' PathItem is read without a null check, so it must be set before the form loads.
    ''' </summary>
    Private Sub PathItemForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        GenerateLabels()
        NameTextBoxX.Text = PathItem.Name

        ' The order of these two adds fixes the index mapping used elsewhere: 0 means project type
        ' and 1 means file type.
        typeComboBoxEx.Items.Add(EnumValueToLabel.EnumValueToString(My.Application.Provider, Convert.NodeTypeToTableId(NodeType.ProjectType, True)))

        typeComboBoxEx.Items.Add(EnumValueToLabel.EnumValueToString(My.Application.Provider, Convert.NodeTypeToTableId(NodeType.FileType, True)))

        ' An ItemType other than these two leaves the index at -1, which the OK click turns into
        ' NodeType.None and validation then rejects.
        If (PathItem.ItemType = NodeType.ProjectType) Then
            typeComboBoxEx.SelectedIndex = 0
        End If

        If (PathItem.ItemType = NodeType.FileType) Then
            typeComboBoxEx.SelectedIndex = 1
        End If

        NameTextBoxX.Text = PathItem.Name

        Dim list As New GartaNiaObjectList(Of Fundamentals.Model.FileType)
        list.AddRange(Fundamentals.Model.FileType.LoadAll(GartaNia.Client.Common.MyApplication.Provider))

        ProjectTypeComboBoxEx.DataSource = list
        ' Clears the file-type choice first; only file-type items get their stored ProjectTypeId
        ' restored.
        ProjectTypeComboBoxEx.SelectedValue = NodeType.None

        If (PathItem.ItemType = NodeType.FileType) Then
            ProjectTypeComboBoxEx.SelectedValue = PathItem.ProjectTypeId
        End If

        ErrorProvider = New ErrorProvider(Me)

    End Sub

    Private Sub GenerateLabels()

        Me.Text = Label.GetLabel("@General_RelativePathDetails")
        ItemNameLabelX.Text = Label.GetLabel("@Log_ItemName")
        ItemTypeLabelX.Text = Label.GetLabel("@General_ItemType")
        ProjectTypeLabelX.Text = Label.GetLabel("@FileType_FileType")

    End Sub

#End Region

#Region " Controls "

    Private Sub typeComboBoxEx_SelectedIndexChanged(sender As Object, e As EventArgs) Handles typeComboBoxEx.SelectedIndexChanged

        ' The file-type choice only applies to index 1; for any other index it is cleared so no
        ' stale value is kept.
        ProjectTypeComboBoxEx.Enabled = (typeComboBoxEx.SelectedIndex = 1)
        If Not ProjectTypeComboBoxEx.Enabled Then
            ProjectTypeComboBoxEx.SelectedValue = NodeType.None
        End If

    End Sub

    Private Sub OKButtonX_Click(sender As Object, e As EventArgs) Handles OKButtonX.Click

        PathItem.Name = NameTextBoxX.Text

        If (typeComboBoxEx.SelectedIndex = 0) Then
            PathItem.ItemType = NodeType.ProjectType
            ' Project-type items never carry a ProjectTypeId, so it is reset to 0.
            PathItem.ProjectTypeId = 0
        ElseIf (typeComboBoxEx.SelectedIndex = 1) Then
            PathItem.ItemType = NodeType.FileType
            ' With no selection, SelectedValue is Nothing and Convert.ToInt32 yields 0;
            ' ValidatePath catches that case by checking SelectedItem.
            PathItem.ProjectTypeId = System.Convert.ToInt32(ProjectTypeComboBoxEx.SelectedValue)
        Else
            ' Index -1 leaves ProjectTypeId untouched.
            PathItem.ItemType = NodeType.None
        End If

        ' PathItem is already changed at this point, so the caller's object holds the edits even
        ' if validation fails and the dialog stays open.
        If (ValidatePath()) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub

    Private Function ValidatePath() As Boolean

        Dim isValid As Boolean = True

        ' Clears earlier error icons. All three checks then run rather than stopping at the first
        ' failure, so every invalid control gets its own message.
        ErrorProvider.Clear()

        If (String.IsNullOrEmpty(PathItem.Name)) Then
            isValid = False
            ErrorProvider.SetError(NameTextBoxX, Label.GetLabel("@General_ItiemNameMustBeFilledIn"))
        End If

        If (PathItem.ItemType = NodeType.None) Then
            isValid = False
            ErrorProvider.SetError(typeComboBoxEx, Label.GetLabel("@General_ItemTypeMustBeSelected"))
        End If

        If (PathItem.ItemType = NodeType.FileType) AndAlso (ProjectTypeComboBoxEx.SelectedItem Is Nothing) Then
            isValid = False
            ErrorProvider.SetError(ProjectTypeComboBoxEx, Label.GetLabel("@General_FileTypeMustBeSelected"))
        End If

        Return isValid

    End Function

#End Region

#Region " Private Methods "

    Private Sub PathItemForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

    End Sub

#End Region

#Region "Constructor"
    Public Sub New()

        Me.InitializeComponent()

    End Sub
#End Region
End Class
