' The letter mailing list jobs of the main window's address book (GartaNiaExplorer.26/.30.vb: a new
' list, a list's properties, deleting a list or entries of it) and the form of a list, written from
' their callers; lists and entries are saved and deleted through the letter mailing model of 009.
Namespace ActionModel

    Partial Public Class LetterMailingListAction

        ''' <summary>
        ''' CreateLetterMailingList makes a list of the current user, EditLetterMailingList opens the
        ''' list Id in its form, DeleteLetterMailingList deletes it. OK when it was saved or deleted
        ''' (ActionId then holds the list's id); the tree lists the mailing lists again.
        ''' </summary>
        Protected Overrides Function ExecuteJob() As DialogResult
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            Dim list As Fundamentals.Model.LetterMailing.LetterMailingList
            Select Case Job
                Case Fundamentals.Enums.Job.CreateLetterMailingList
                    list = Fundamentals.Model.LetterMailing.LetterMailingList.Create(provider)
                    list.CreatedBy = provider.UserId
                Case Fundamentals.Enums.Job.EditLetterMailingList
                    list = Fundamentals.Model.LetterMailing.LetterMailingList.LoadById(provider, Id)
                Case Fundamentals.Enums.Job.DeleteLetterMailingList
                    Fundamentals.Model.LetterMailing.LetterMailingList.Delete(provider, Id)
                    ActionId = Id
                    ReloadLists(Me)
                    Return DialogResult.OK
                Case Else
                    Return DialogResult.Cancel
            End Select
            If list Is Nothing Then Return DialogResult.Cancel
            Using field As New UserInterface.Contact.LetterMailingListEditField(list)
                Dim result As DialogResult = CommonFunctions.OpenGartaniaObjectDocument(field.Key, field, Client.Label.GetLabel("@General_LetterMailingListProperties"))
                If result = DialogResult.OK Then
                    ActionId = list.LetterMailingListId
                    ReloadLists(Me)
                End If
                Return result
            End Using
        End Function

        ''' <summary>The address book tree lists the mailing lists again; the explorer lists the selected list's entries.</summary>
        Friend Shared Sub ReloadLists(action As ActionBase)
            Dim tree As UI.GartaniaTreeView.ContactTypeTreeView = TryCast(action.Tree, UI.GartaniaTreeView.ContactTypeTreeView)
            If tree IsNot Nothing AndAlso tree.GetLetterMailingListRootNode() IsNot Nothing Then
                tree.LoadChildNodes(tree.GetLetterMailingListRootNode())
                tree.GetLetterMailingListRootNode().Expand()
            End If
            If TypeOf action.Explorer Is UserInterface.Contact.ContactGroupExplorer Then DirectCast(action.Explorer, UserInterface.Contact.ContactGroupExplorer).RefreshLetterMailingEntriesGrid()
        End Sub
    End Class

    Partial Public Class LetterMailingListEntryAction

        ''' <summary>
        ''' DeleteLetterMailingListEntry deletes the entry Id, DeleteLetterMailingListEntries the
        ''' entries selected in the explorer; the explorer then lists the list's entries again.
        ''' </summary>
        Protected Overrides Function ExecuteJob() As DialogResult
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            Dim ids As New List(Of Integer) From {Id}
            Select Case Job
                Case Fundamentals.Enums.Job.DeleteLetterMailingListEntry
                Case Fundamentals.Enums.Job.DeleteLetterMailingListEntries
                    Dim entries As UserInterface.Contact.ContactGroupExplorer = TryCast(Explorer, UserInterface.Contact.ContactGroupExplorer)
                    If entries IsNot Nothing Then ids = entries.GetSelectedMailingListEntries().Select(Function(entry) entry.Id).ToList()
                Case Else
                    Return DialogResult.Cancel
            End Select
            For Each entryId As Integer In ids
                Fundamentals.Model.LetterMailing.LetterMailingListEntry.Delete(provider, entryId)
            Next
            ActionId = Id
            If TypeOf Explorer Is UserInterface.Contact.ContactGroupExplorer Then DirectCast(Explorer, UserInterface.Contact.ContactGroupExplorer).RefreshLetterMailingEntriesGrid()
            Return DialogResult.OK
        End Function
    End Class

End Namespace

Namespace UserInterface.Contact

    ''' <summary>
    ''' The form of a letter mailing list: its name (mandatory, and not the name of another list)
    ''' and whether it is shared with the other users.
    ''' </summary>
    Public Class LetterMailingListEditField
        Inherits BaseClasses.NamedItemEditField

        Private ReadOnly _List As Fundamentals.Model.LetterMailing.LetterMailingList
        Private ReadOnly _NameBox As New TextBox() With {.Dock = DockStyle.Top, .MaxLength = Fundamentals.Model.LetterMailing.LetterMailingList.NameMaxLength}
        Private ReadOnly _SharedBox As New CheckBox() With {.Dock = DockStyle.Top}

        Public Sub New(list As Fundamentals.Model.LetterMailing.LetterMailingList)
            _List = list
            ObjectData = list
            Key = "LetterMailingList_" & If(list.LetterMailingListId > 0, list.LetterMailingListId.ToString(), Guid.NewGuid().ToString())
            Agenda.CommitteeEditField.AddFields(Me, {"@General_Name", _NameBox, "@General_ShareLetterMailingLists", _SharedBox})
            _NameBox.Text = list.Name
            _SharedBox.Checked = list.IsShared
        End Sub

        Public Overrides Function ValidateAndSave() As Boolean
            Dim name As String = FreeName(_NameBox, Function(n) Fundamentals.Model.LetterMailing.LetterMailingList.CheckName(Provider, _List.LetterMailingListId, n))
            If name Is Nothing Then Return False
            _List.Name = name
            _List.IsShared = _SharedBox.Checked
            _List.Save()
            AfterSaveSuccess()
            Return True
        End Function
    End Class

End Namespace

Namespace UserInterface.BaseClasses

    ''' <summary>The form of an item whose name must be filled in and must not be another item's.</summary>
    Public MustInherit Class NamedItemEditField
        Inherits GartaNiaObjectDocumentBase

        ''' <summary>
        ''' The trimmed name in the box when it is filled in and isFree accepts it; else Nothing, and the
        ''' box says why (the field is mandatory, or another item has the name).
        ''' </summary>
        Protected Function FreeName(nameBox As TextBox, isFree As Func(Of String, Boolean)) As String
            Dim name As String = nameBox.Text.Trim()
            Dim fault As String = String.Empty
            If name = String.Empty Then
                fault = Client.Label.GetLabel("@General_FieldIsMandatory")
            ElseIf Not isFree(name) Then
                fault = Client.Label.GetLabel("@General_AnItemWithThatNameAlreadyExist")
            End If
            DocumentBaseErrorProvider.SetError(nameBox, fault)
            IsValidated = fault = String.Empty
            Return If(IsValidated, name, Nothing)
        End Function
    End Class

End Namespace
