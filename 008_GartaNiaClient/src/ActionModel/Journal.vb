' The journal jobs of the main window (GartaNiaExplorer.OUTreeAndJournal/.JournalAndSendShortcut.vb: a new journal item under the
' selected one or at the top, an item's properties, deleting an item) and the form of a journal item,
' written from their callers; items are saved through the taxonomy item model of 009.
Namespace ActionModel

    Partial Public Class TaxonomyAction

        ''' <summary>
        ''' JournalCreate makes a journal item under the item Id (at the top when Type is the
        ''' journal root), JournalItemEdit opens the item Id in its form, JournalItemDelete deletes
        ''' it. OK when it was saved or deleted; the journal tree shows the level again.
        ''' </summary>
        Protected Overrides Function ExecuteJob() As DialogResult
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            Dim item As Fundamentals.Model.HierachyItems.Taxonomy.Item
            Select Case Job
                Case Fundamentals.Enums.Job.JournalCreate
                    item = Fundamentals.Model.HierachyItems.Taxonomy.Topic.Create(provider)
                    item.ParentId = If(Type = Fundamentals.Enums.NodeType.JournalRoot, 0, Id)
                Case Fundamentals.Enums.Job.JournalItemEdit
                    item = Fundamentals.Model.HierachyItems.Taxonomy.Item.LoadById(provider, Id)
                Case Fundamentals.Enums.Job.JournalItemDelete
                    Fundamentals.Model.HierachyItems.Taxonomy.Item.Delete(provider, Id)
                    ReloadLevel(Me, ParentId)
                    Return DialogResult.OK
                Case Else
                    Return DialogResult.Cancel
            End Select
            If item Is Nothing Then Return DialogResult.Cancel
            Using field As New UserInterface.Journal.JournalItemEditField(item)
                Dim result As DialogResult = CommonFunctions.OpenGartaniaObjectDocument(field.Key, field, Client.Label.GetLabel("@Journal_Item"))
                If result = DialogResult.OK Then ReloadLevel(Me, item.ParentId)
                Return result
            End Using
        End Function

        ''' <summary>The journal tree lists the items under parentId (the top level when 0) again.</summary>
        Private Shared Sub ReloadLevel(action As ActionBase, parentId As Integer)
            Dim tree As UI.GartaniaTreeView.JournalTree = TryCast(action.Tree, UI.GartaniaTreeView.JournalTree)
            If tree Is Nothing Then Return
            If parentId = 0 Then
                tree.LoadRootNodes()
                Return
            End If
            Dim parent As DevComponents.AdvTree.Node = tree.FindNode(tree.Nodes, Function(m) m.Id = parentId AndAlso m.NodeType = Fundamentals.Enums.NodeType.JournalItem)
            If parent Is Nothing Then Return
            tree.LoadChildNodes(parent)
            parent.Expand()
        End Sub
    End Class

End Namespace

Namespace UserInterface.Journal

    ''' <summary>
    ''' The form of a journal item: its alias (its number), name and description. A name or alias
    ''' that another item under the same parent has is refused.
    ''' </summary>
    Public Class JournalItemEditField
        Inherits BaseClasses.GartaNiaObjectDocumentBase

        Private ReadOnly _Item As Fundamentals.Model.HierachyItems.Taxonomy.Item
        Private ReadOnly _AliasBox As New TextBox() With {.Dock = DockStyle.Top, .MaxLength = Fundamentals.Model.HierachyItems.Taxonomy.Item.AliasMaxlength}
        Private ReadOnly _NameBox As New TextBox() With {.Dock = DockStyle.Top}
        Private ReadOnly _DescriptionBox As New TextBox() With {.Dock = DockStyle.Fill, .Multiline = True}

        Public Sub New(item As Fundamentals.Model.HierachyItems.Taxonomy.Item)
            _Item = item
            ObjectData = item
            Key = "JournalItem_" & If(item.Id > 0, item.Id.ToString(), Guid.NewGuid().ToString())
            Agenda.CommitteeEditField.AddFields(Me, {"@General_Alias", _AliasBox, "@General_Name", _NameBox, "@General_Description", _DescriptionBox})
            _AliasBox.Text = item.Alias
            _NameBox.Text = item.DisplayName
            _DescriptionBox.Text = item.Description
        End Sub

        Public Overrides Function ValidateAndSave() As Boolean
            Dim name As String = _NameBox.Text.Trim()
            Dim fault As String = String.Empty
            If name = String.Empty Then
                fault = Client.Label.GetLabel("@General_FieldIsMandatory")
            ElseIf Not Fundamentals.Model.HierachyItems.Taxonomy.Item.CheckName(Provider, _Item.Id, name, _AliasBox.Text.Trim(), _Item.ParentId) Then
                fault = Client.Label.GetLabel("@General_AnItemWithThatNameAlreadyExist")
            End If
            DocumentBaseErrorProvider.SetError(_NameBox, fault)
            IsValidated = fault = String.Empty
            If Not IsValidated Then Return False
            _Item.DisplayName = name
            _Item.Alias = _AliasBox.Text.Trim()
            _Item.Description = _DescriptionBox.Text
            _Item.Save()
            AfterSaveSuccess()
            Return True
        End Function
    End Class

End Namespace
