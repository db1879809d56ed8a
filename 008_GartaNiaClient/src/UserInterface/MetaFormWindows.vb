' The skin manager and the rules list that the meta forms explorer opens from its ribbon, written
' from their callers in this part (MetaFormsExplorerForm.DesignerTools.vb): the skins and the runtime rules
' of the meta forms, as the model loads and saves them.

Namespace UserInterface.MetaFormSkinManager

    ''' <summary>
    ''' Lists the skins of the meta forms (the default one marked); a skin can be made the default,
    ''' and a skin that is neither predefined nor used by a form can be deleted.
    ''' </summary>
    Public Class MetaFormSkinManagerForm
        Inherits System.Windows.Forms.Form

        Private ReadOnly _Grid As New System.Windows.Forms.DataGridView() With {.Dock = System.Windows.Forms.DockStyle.Fill, .ReadOnly = True,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .MultiSelect = False,
            .SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect,
            .AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill}
        Private ReadOnly _Buttons As New System.Windows.Forms.FlowLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 34, .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft}
        Private ReadOnly _CloseButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Close"), .AutoSize = True, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        Private ReadOnly _DeleteButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Delete"), .AutoSize = True}
        Private ReadOnly _DefaultButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_SetAsDefault"), .AutoSize = True}
        Private _Skins As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.MetaFormSkin)

        Public Sub New()
            Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_SkinManager")
            Size = New Size(460, 360)
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            ShowInTaskbar = False
            _Grid.Columns.Add("NameColumn", Global.GartaNia.Fundamentals.Label.GetLabel("@General_Name"))
            _Grid.Columns.Add("DefaultColumn", Global.GartaNia.Fundamentals.Label.GetLabel("@General_Default"))
            _Buttons.Controls.AddRange(New System.Windows.Forms.Control() {_CloseButton, _DeleteButton, _DefaultButton})
            Controls.Add(_Grid)
            Controls.Add(_Buttons)
            CancelButton = _CloseButton
            AddHandler _DefaultButton.Click, AddressOf DefaultButton_Click
            AddHandler _DeleteButton.Click, AddressOf DeleteButton_Click
            AddHandler _Grid.SelectionChanged, Sub(sender As Object, e As EventArgs) UpdateButtons()
        End Sub

        Private Shared ReadOnly Property Provider As Global.GartaNia.Fundamentals.Model.Provider
            Get
                Return Global.GartaNia.Client.Common.MyApplication.Provider
            End Get
        End Property

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            LoadSkins()
        End Sub

        Private Sub LoadSkins()
            _Grid.Rows.Clear()
            If Provider Is Nothing Then Return
            _Skins = Provider.MetaForms_Skin.LoadAll()
            Dim defaultId As Integer = Global.GartaNia.Fundamentals.Model.MetaFormSkin.LoadDefault(Provider)
            If _Skins IsNot Nothing Then
                For Each skin As Global.GartaNia.Fundamentals.Model.MetaFormSkin In _Skins
                    Dim index As Integer = _Grid.Rows.Add(skin.Name, If(skin.Id = defaultId, Global.GartaNia.Fundamentals.Label.GetLabel("@General_Yes"), String.Empty))
                    _Grid.Rows(index).Tag = skin
                Next
            End If
            UpdateButtons()
        End Sub

        Private ReadOnly Property SelectedSkin As Global.GartaNia.Fundamentals.Model.MetaFormSkin
            Get
                If _Grid.SelectedRows.Count = 0 Then Return Nothing
                Return TryCast(_Grid.SelectedRows(0).Tag, Global.GartaNia.Fundamentals.Model.MetaFormSkin)
            End Get
        End Property

        Private Sub UpdateButtons()
            Dim skin As Global.GartaNia.Fundamentals.Model.MetaFormSkin = SelectedSkin
            _DefaultButton.Enabled = skin IsNot Nothing
            _DeleteButton.Enabled = skin IsNot Nothing AndAlso Not skin.IsPredefined
        End Sub

        Private Sub DefaultButton_Click(sender As Object, e As EventArgs)
            Dim skin As Global.GartaNia.Fundamentals.Model.MetaFormSkin = SelectedSkin
            If skin Is Nothing Then Return
            Global.GartaNia.Fundamentals.Model.MetaFormSkin.SetAsDefault(Provider, skin.Id)
            LoadSkins()
        End Sub

        Private Sub DeleteButton_Click(sender As Object, e As EventArgs)
            Dim skin As Global.GartaNia.Fundamentals.Model.MetaFormSkin = SelectedSkin
            If skin Is Nothing OrElse skin.IsPredefined Then Return
            If Global.GartaNia.Fundamentals.Model.MetaFormSkin.IsUsed(Provider, skin.Id) Then
                Global.GartaNia.Client.Common.MyApplication.MsgBox(Global.GartaNia.Fundamentals.Label.GetLabel("@General_SkinIsUsed"), MsgBoxStyle.Information, Nothing, Me)
                Return
            End If
            Provider.MetaForms_Skin.Delete(skin.Id)
            LoadSkins()
        End Sub
    End Class

End Namespace

Namespace UserInterface.Forms

    ''' <summary>
    ''' Lists the runtime rules of the meta forms of documents and of cases; a rule is switched on
    ''' or off in its Enabled column and saved at once.
    ''' </summary>
    Public Class MetaFormRulesDesignerForm
        Inherits System.Windows.Forms.Form

        Private ReadOnly _TableComboBox As New System.Windows.Forms.ComboBox() With {.Dock = System.Windows.Forms.DockStyle.Top, .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList}
        Private ReadOnly _Grid As New System.Windows.Forms.DataGridView() With {.Dock = System.Windows.Forms.DockStyle.Fill, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill}
        Private ReadOnly _Tables As Global.GartaNia.Fundamentals.Enums.TableId() = {Global.GartaNia.Fundamentals.Enums.TableId.Document, Global.GartaNia.Fundamentals.Enums.TableId.File}
        Private _Loading As Boolean

        Public Sub New()
            Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_RulesDesigner")
            Size = New Size(640, 420)
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            ShowInTaskbar = False
            _TableComboBox.Items.Add(Global.GartaNia.Fundamentals.Label.GetLabel("@General_Documents"))
            _TableComboBox.Items.Add(Global.GartaNia.Fundamentals.Label.GetLabel("@General_Files"))
            _Grid.Columns.Add(New System.Windows.Forms.DataGridViewCheckBoxColumn() With {.Name = "EnabledColumn", .HeaderText = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Enabled"), .FillWeight = 20})
            _Grid.Columns.Add(New System.Windows.Forms.DataGridViewTextBoxColumn() With {.Name = "NameColumn", .HeaderText = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Name"), .ReadOnly = True})
            _Grid.Columns.Add(New System.Windows.Forms.DataGridViewTextBoxColumn() With {.Name = "InUseColumn", .HeaderText = Global.GartaNia.Fundamentals.Label.GetLabel("@General_InUse"), .ReadOnly = True, .FillWeight = 20})
            Controls.Add(_Grid)
            Controls.Add(_TableComboBox)
            AddHandler _TableComboBox.SelectedIndexChanged, Sub(sender As Object, e As EventArgs) LoadRules()
            AddHandler _Grid.CurrentCellDirtyStateChanged,
                Sub(sender As Object, e As EventArgs)
                    If _Grid.IsCurrentCellDirty Then _Grid.CommitEdit(System.Windows.Forms.DataGridViewDataErrorContexts.Commit)
                End Sub
            AddHandler _Grid.CellValueChanged, AddressOf Grid_CellValueChanged
        End Sub

        Private Shared ReadOnly Property Provider As Global.GartaNia.Fundamentals.Model.Provider
            Get
                Return Global.GartaNia.Client.Common.MyApplication.Provider
            End Get
        End Property

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            _TableComboBox.SelectedIndex = 0
        End Sub

        Private Sub LoadRules()
            _Loading = True
            Try
                _Grid.Rows.Clear()
                If Provider Is Nothing OrElse _TableComboBox.SelectedIndex < 0 Then Return
                Dim rules = Global.GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule.LoadAll(Provider, _Tables(_TableComboBox.SelectedIndex))
                If rules Is Nothing Then Return
                For Each rule As Global.GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule In rules
                    Dim index As Integer = _Grid.Rows.Add(rule.Enabled, rule.Name, If(rule.InUse, Global.GartaNia.Fundamentals.Label.GetLabel("@General_Yes"), String.Empty))
                    _Grid.Rows(index).Tag = rule
                Next
            Finally
                _Loading = False
            End Try
        End Sub

        Private Sub Grid_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs)
            If _Loading OrElse e.RowIndex < 0 OrElse e.ColumnIndex <> 0 Then Return
            Dim rule As Global.GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule = TryCast(_Grid.Rows(e.RowIndex).Tag, Global.GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule)
            If rule Is Nothing Then Return
            rule.Enabled = CBool(_Grid.Rows(e.RowIndex).Cells(0).Value)
            Global.GartaNia.Fundamentals.Model.RuntimeMFRule.RuntimeMFRule.Save(Provider, rule)
        End Sub
    End Class

End Namespace
