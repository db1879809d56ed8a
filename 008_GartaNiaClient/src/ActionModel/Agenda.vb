' The agenda jobs of the main window (a new committee, a new meeting of a committee, a new agenda
' item of a meeting with the documents attached to it) and their forms, written from their callers
' in this part (GartaNiaExplorer.Agenda.vb: the agenda ribbon's buttons); committees, meetings, items and
' attachments are saved through the agenda model of 009.
Namespace ActionModel

    Partial Public Class AgendaAction

        ''' <summary>
        ''' AgendaAddCommittee makes a committee under the node Id/Type (the agenda root or a
        ''' folder); CMD_CREATE_MEETING a meeting of the committee selected in the agenda tree; the
        ''' AgendaAddFolder a folder there; the properties jobs open the committee, folder or meeting
        ''' Id in its form, the delete jobs delete it (and a folder);
        ''' the lock, unlock, start and end buttons move the meeting Id on to their stage. OK when
        ''' the form saved or the job was done; ActionId then holds the id and the tree and the
        ''' explorer show it.
        ''' </summary>
        Protected Overrides Function ExecuteJob() As DialogResult
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            Dim field As BaseClasses.GartaNiaObjectDocumentBase
            Dim title As String
            Select Case Job
                Case Fundamentals.Enums.Job.AgendaAddCommittee
                    Dim committee As Fundamentals.Model.Agenda.Committee = Fundamentals.Model.Agenda.Committee.Create(provider)
                    committee.ParentId = Id
                    committee.ParentType = Type
                    field = New UserInterface.Agenda.CommitteeEditField(committee)
                    title = Client.Label.GetLabel("@Agenda_NewCommittee")
                Case Fundamentals.Enums.Job.CMD_CREATE_MEETING
                    ' The ribbon offers the new meeting with a meeting of the committee selected (GartaNiaExplorer.AgendaButtonStates.vb): its committee is the meeting's parent (ParentId).
                    Dim committeeNode As Fundamentals.Model.Nodes.NodeBase = TryCast(Tree, UI.GartaniaTreeView.AgendaTree)?.SelectedNodeBase
                    If committeeNode Is Nothing OrElse (committeeNode.NodeType <> Fundamentals.Enums.NodeType.AgendaCommittee AndAlso committeeNode.NodeType <> Fundamentals.Enums.NodeType.AgendaMeeting) Then Return DialogResult.Cancel
                    Dim meeting As Fundamentals.Model.Agenda.AgendaMeeting = Fundamentals.Model.Agenda.AgendaMeeting.Create(provider)
                    meeting.AgendaCommitteeId = If(committeeNode.NodeType = Fundamentals.Enums.NodeType.AgendaMeeting, committeeNode.Parent, committeeNode.Id)
                    meeting.Status = Fundamentals.Model.Agenda.AgendaMeetingStatus.MeetingCreated
                    field = New UserInterface.Agenda.AgendaMeetingEditField(meeting)
                    title = Client.Label.GetLabel("@Agenda_NewMeeting")
                Case Fundamentals.Enums.Job.AgendaAddFolder
                    Dim folder As Fundamentals.Model.Agenda.Folder = Fundamentals.Model.Agenda.Folder.Create(provider)
                    folder.ParentId = Id
                    folder.ParentType = Type
                    field = New UserInterface.Agenda.AgendaFolderEditField(folder)
                    title = Client.Label.GetLabel("@General_NewFolder")
                Case Fundamentals.Enums.Job.Agenda_FolderDelete
                    Fundamentals.Model.Agenda.Folder.Delete(provider, Id)
                    ReloadParentLevel(Me)
                    Return DialogResult.OK
                Case Fundamentals.Enums.Job.Agenda_CommitteeEdit, Fundamentals.Enums.Job.Agenda_FolderEdit
                    Dim edit As UserInterface.Agenda.NamedAgendaEditField
                    If Job = Fundamentals.Enums.Job.Agenda_FolderEdit Then
                        Dim folder As Fundamentals.Model.Agenda.Folder = Fundamentals.Model.Agenda.Folder.LoadById(provider, Id)
                        edit = If(folder Is Nothing, Nothing, New UserInterface.Agenda.AgendaFolderEditField(folder))
                    Else
                        Dim committee As Fundamentals.Model.Agenda.Committee = Fundamentals.Model.Agenda.Committee.LoadById(provider, Id)
                        edit = If(committee Is Nothing, Nothing, New UserInterface.Agenda.CommitteeEditField(committee))
                    End If
                    If edit Is Nothing Then Return DialogResult.Cancel
                    Using edit
                        Dim result As DialogResult = CommonFunctions.OpenGartaniaObjectDocument(edit.Key, edit, Client.Label.GetLabel("@General_Properties"))
                        If result = DialogResult.OK Then
                            ActionId = Id
                            ReloadParentLevel(Me)
                        End If
                        Return result
                    End Using
                Case Fundamentals.Enums.Job.Agenda_CommitteeDelete
                    Fundamentals.Model.Agenda.Committee.Delete(provider, Id)
                    ReloadParentLevel(Me)
                    Return DialogResult.OK
                Case Fundamentals.Enums.Job.Agenda_MeetingOpenProperties, Fundamentals.Enums.Job.CMD_MEETING_SHOW_DETAILS
                    Dim meeting As Fundamentals.Model.Agenda.AgendaMeeting = Fundamentals.Model.Agenda.AgendaMeeting.LoadById(provider, Id, False)
                    If meeting Is Nothing Then Return DialogResult.Cancel
                    field = New UserInterface.Agenda.AgendaMeetingEditField(meeting)
                    title = Client.Label.GetLabel("@General_Properties")
                Case Fundamentals.Enums.Job.Agenda_MeetingDelete
                    Fundamentals.Model.Agenda.AgendaMeeting.Delete(provider, Id)
                    Return Refresh(Me, reloadTree:=True)
                Case Fundamentals.Enums.Job.CMD_MEETING_LOCK_AGENDA, Fundamentals.Enums.Job.CMD_MEETING_UNLOCK_APPENDIX
                    Return SaveStatus(Me, Fundamentals.Model.Agenda.AgendaMeetingStatus.AgendaLocked)
                Case Fundamentals.Enums.Job.CMD_MEETING_UNLOCK_AGENDA
                    Return SaveStatus(Me, Fundamentals.Model.Agenda.AgendaMeetingStatus.MeetingCreated)
                Case Fundamentals.Enums.Job.CMD_MEETING_LOCK_APPENDIX
                    Return SaveStatus(Me, Fundamentals.Model.Agenda.AgendaMeetingStatus.AppendixLocked)
                Case Fundamentals.Enums.Job.CMD_MEETING_START_MEETING
                    Return SaveStatus(Me, Fundamentals.Model.Agenda.AgendaMeetingStatus.MeetingStarted)
                Case Fundamentals.Enums.Job.CMD_MEETING_END_MEETING, Fundamentals.Enums.Job.CMD_MEETING_UNLOCK_MINUTES
                    Return SaveStatus(Me, Fundamentals.Model.Agenda.AgendaMeetingStatus.MeetingEnded)
                Case Fundamentals.Enums.Job.CMD_MEETING_LOCK_MINUTES
                    Return SaveStatus(Me, Fundamentals.Model.Agenda.AgendaMeetingStatus.MinutesLocked)
                Case Else
                    Return DialogResult.Cancel
            End Select
            Return ShowAndRefresh(Me, field, title)
        End Function

        ''' <summary>The meeting action.Id moves on to the stage status (its lock, start and end buttons).</summary>
        Private Shared Function SaveStatus(action As ActionBase, status As Fundamentals.Model.Agenda.AgendaMeetingStatus) As DialogResult
            If action.Id <= 0 Then Return DialogResult.Cancel
            Fundamentals.Model.Agenda.AgendaMeeting.SaveStatus(Common.MyApplication.Provider, action.Id, status)
            action.ActionId = action.Id
            Return Refresh(action, reloadTree:=False)
        End Function

        ''' <summary>The explorer (and, with reloadTree, the selected tree node's children) show the agenda anew; OK.</summary>
        Private Shared Function Refresh(action As ActionBase, reloadTree As Boolean) As DialogResult
            Dim tree As UI.GartaniaTreeView.GartaniaTreeView = TryCast(action.Tree, UI.GartaniaTreeView.GartaniaTreeView)
            If reloadTree AndAlso tree IsNot Nothing AndAlso tree.SelectedNode IsNot Nothing Then tree.LoadChildNodes(tree.SelectedNode)
            Dim agendaExplorer As UserInterface.AgendaExplorer = TryCast(action.Explorer, UserInterface.AgendaExplorer)
            If agendaExplorer IsNot Nothing Then agendaExplorer.RefreshItem(action.ActionId, Fundamentals.Enums.NodeType.AgendaMeeting, action.ActionId > 0)
            Return DialogResult.OK
        End Function

        ''' <summary>The tree shows the level of the selected node (a committee renamed or deleted) anew, its parent selected.</summary>
        Private Shared Sub ReloadParentLevel(action As ActionBase)
            Dim tree As UI.GartaniaTreeView.GartaniaTreeView = TryCast(action.Tree, UI.GartaniaTreeView.GartaniaTreeView)
            If tree Is Nothing OrElse tree.SelectedNode Is Nothing OrElse tree.SelectedNode.Parent Is Nothing Then Return
            Dim parent As DevComponents.AdvTree.Node = tree.SelectedNode.Parent
            tree.SelectedNode = parent
            tree.LoadChildNodes(parent)
            parent.Expand()
        End Sub

        ''' <summary>
        ''' A new agenda item of the meeting action.Id (the agenda item job of the agenda ribbon,
        ''' started as a document job): its form, and the documents attached to it.
        ''' </summary>
        Public Shared Function NewAgendaItem(action As ActionBase) As DialogResult
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If action.Type <> Fundamentals.Enums.NodeType.AgendaMeeting Then Return DialogResult.Cancel
            Dim meeting As Fundamentals.Model.Agenda.AgendaMeeting = Fundamentals.Model.Agenda.AgendaMeeting.LoadById(provider, action.Id, False)
            If meeting Is Nothing Then Return DialogResult.Cancel
            Dim item As Fundamentals.Model.Agenda.AgendaItem = Fundamentals.Model.Agenda.AgendaItem.Create(provider)
            item.MeetingId = meeting.AgendaMeetingId
            item.CommitteeId = meeting.AgendaCommitteeId
            item.AgendaItemType = Fundamentals.Enums.AgendaItemType.MainAgenda
            Return ShowAndRefresh(action, New UserInterface.Agenda.AgendaItemEditField(item), Client.Label.GetLabel("@Agenda_NewItem"))
        End Function

        ''' <summary>Opens the form; after a save the selected tree node's children (a meeting's: its committee's) and the explorer are loaded again.</summary>
        Private Shared Function ShowAndRefresh(action As ActionBase, field As BaseClasses.GartaNiaObjectDocumentBase, title As String) As DialogResult
            Using field
                Dim result As DialogResult = CommonFunctions.OpenGartaniaObjectDocument(field.Key, field, title)
                If result <> DialogResult.OK Then Return result
                action.ActionId = CType(field, UserInterface.Agenda.IAgendaEditField).SavedId
                Dim tree As UI.GartaniaTreeView.GartaniaTreeView = TryCast(action.Tree, UI.GartaniaTreeView.GartaniaTreeView)
                If tree IsNot Nothing AndAlso tree.SelectedNode IsNot Nothing Then
                    ' A meeting saved with a meeting selected shows among its committee's meetings.
                    If TypeOf field Is UserInterface.Agenda.AgendaMeetingEditField AndAlso TypeOf tree.SelectedNode.Tag Is Fundamentals.Model.Nodes.NodeBase AndAlso
                            CType(tree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase).NodeType = Fundamentals.Enums.NodeType.AgendaMeeting Then
                        ReloadParentLevel(action)
                    Else
                        tree.LoadChildNodes(tree.SelectedNode)
                        tree.SelectedNode.Expand()
                    End If
                End If
                If TypeOf action.Explorer Is UserInterface.AgendaExplorer Then DirectCast(action.Explorer, UserInterface.AgendaExplorer).RefreshList()
                Return result
            End Using
        End Function
    End Class

End Namespace

Namespace UserInterface.Agenda

    ''' <summary>An agenda form that saves one object; the id it was saved under.</summary>
    Public Interface IAgendaEditField
        ReadOnly Property SavedId As Integer
    End Interface

    ''' <summary>
    ''' An agenda form whose name is mandatory (without it the form says so); SaveObject saves the
    ''' object under the name and gives its id.
    ''' </summary>
    Public MustInherit Class NamedAgendaEditField
        Inherits BaseClasses.GartaNiaObjectDocumentBase
        Implements IAgendaEditField

        Protected ReadOnly _NameBox As New TextBox() With {.Dock = DockStyle.Top}

        Public ReadOnly Property SavedId As Integer Implements IAgendaEditField.SavedId

        Protected MustOverride Function SaveObject(name As String) As Integer

        Public Overrides Function ValidateAndSave() As Boolean
            Dim missing As Boolean = String.IsNullOrWhiteSpace(_NameBox.Text)
            DocumentBaseErrorProvider.SetError(_NameBox, If(missing, Client.Label.GetLabel("@General_FieldIsMandatory"), String.Empty))
            IsValidated = Not missing
            If missing Then Return False
            _SavedId = SaveObject(_NameBox.Text.Trim())
            AfterSaveSuccess()
            Return True
        End Function
    End Class

    ''' <summary>The form of a committee: its name, purpose and location.</summary>
    Public Class CommitteeEditField
        Inherits NamedAgendaEditField

        Private ReadOnly _Committee As Fundamentals.Model.Agenda.Committee
        Private ReadOnly _LocationBox As New TextBox() With {.Dock = DockStyle.Top}
        Private ReadOnly _PurposeBox As New TextBox() With {.Dock = DockStyle.Fill, .Multiline = True}

        Public Sub New(committee As Fundamentals.Model.Agenda.Committee)
            _Committee = committee
            ObjectData = committee
            Key = "Committee_" & If(committee.Id > 0, committee.Id.ToString(), Guid.NewGuid().ToString())
            AddFields(Me, {"@General_Name", _NameBox, "@Agenda_Location", _LocationBox, "@General_Description", _PurposeBox})
            _NameBox.Text = committee.Name
            _LocationBox.Text = committee.Location
            _PurposeBox.Text = committee.Purpose
        End Sub

        Protected Overrides Function SaveObject(name As String) As Integer
            _Committee.Name = name
            _Committee.Location = _LocationBox.Text.Trim()
            _Committee.Purpose = _PurposeBox.Text
            _Committee.Id = Fundamentals.Model.Agenda.Committee.Save(Provider, _Committee)
            Return _Committee.Id
        End Function

        ''' <summary>
        ''' Lays the labelled fields out from the top (label key, control, ...), with a save button
        ''' at the bottom that saves and closes the form.
        ''' </summary>
        Friend Shared Sub AddFields(form As BaseClasses.GartaNiaObjectDocumentBase, fields As Object())
            form.Size = New Size(480, 360)
            Dim saveButton As New Button() With {.Dock = DockStyle.Bottom, .Text = Client.Label.GetLabel("@General_Save")}
            For index As Integer = fields.Length - 2 To 0 Step -2
                form.Controls.Add(CType(fields(index + 1), Control))
                form.Controls.Add(New System.Windows.Forms.Label() With {.Dock = DockStyle.Top, .Text = Client.Label.GetLabel(CStr(fields(index)))})
            Next
            form.Controls.Add(saveButton)
            ' The base's title panel docks first, at the top: a Fill field then takes the room below it, not under it.
            form.Controls("DocumentBaseTopPanel").SendToBack()
            AddHandler saveButton.Click, Sub(sender As Object, e As EventArgs) form.SaveAndClose()
        End Sub
    End Class

    ''' <summary>The form of an agenda folder: its name.</summary>
    Public Class AgendaFolderEditField
        Inherits NamedAgendaEditField

        Private ReadOnly _Folder As Fundamentals.Model.Agenda.Folder

        Public Sub New(folder As Fundamentals.Model.Agenda.Folder)
            _Folder = folder
            ObjectData = folder
            Key = "AgendaFolder_" & If(folder.Id > 0, folder.Id.ToString(), Guid.NewGuid().ToString())
            CommitteeEditField.AddFields(Me, {"@General_Name", _NameBox})
            _NameBox.Text = folder.Name
        End Sub

        Protected Overrides Function SaveObject(name As String) As Integer
            _Folder.Name = name
            _Folder.Id = Fundamentals.Model.Agenda.Folder.Save(Provider, _Folder)
            Return _Folder.Id
        End Function
    End Class

    ''' <summary>
    ''' The form of a meeting: its title, location and start (a meeting is held at a time: without
    ''' a date the form says the field is mandatory).
    ''' </summary>
    Public Class AgendaMeetingEditField
        Inherits BaseClasses.GartaNiaObjectDocumentBase
        Implements IAgendaEditField

        Private ReadOnly _Meeting As Fundamentals.Model.Agenda.AgendaMeeting
        Private ReadOnly _TitleBox As New TextBox() With {.Dock = DockStyle.Top, .MaxLength = Fundamentals.Model.Agenda.AgendaMeeting.MEETING_TITLE_MAX_LENGTH}
        Private ReadOnly _LocationBox As New TextBox() With {.Dock = DockStyle.Top}
        Private ReadOnly _StartPicker As New DateTimePicker() With {.Dock = DockStyle.Top, .Format = DateTimePickerFormat.Custom, .CustomFormat = "g", .ShowCheckBox = True, .Checked = False}
        Private ReadOnly _InfoBox As New TextBox() With {.Dock = DockStyle.Fill, .Multiline = True}

        Public Sub New(meeting As Fundamentals.Model.Agenda.AgendaMeeting)
            _Meeting = meeting
            ObjectData = meeting
            Key = "AgendaMeeting_" & If(meeting.AgendaMeetingId > 0, meeting.AgendaMeetingId.ToString(), Guid.NewGuid().ToString())
            CommitteeEditField.AddFields(Me, {"@General_Title", _TitleBox, "@Agenda_Location", _LocationBox, "@General_Date", _StartPicker, "@General_Description", _InfoBox})
            _TitleBox.Text = meeting.Title
            _LocationBox.Text = meeting.Location
            _InfoBox.Text = meeting.Info
            If meeting.IsStartDateFilled Then
                _StartPicker.Value = meeting.StartLocalTime
                _StartPicker.Checked = True
            End If
        End Sub

        Public ReadOnly Property SavedId As Integer Implements IAgendaEditField.SavedId
            Get
                Return _Meeting.AgendaMeetingId
            End Get
        End Property

        Public Overrides Function ValidateAndSave() As Boolean
            If String.IsNullOrWhiteSpace(_TitleBox.Text) OrElse Not _StartPicker.Checked Then
                DocumentBaseErrorProvider.SetError(_TitleBox, If(String.IsNullOrWhiteSpace(_TitleBox.Text), Client.Label.GetLabel("@General_FieldIsMandatory"), String.Empty))
                DocumentBaseErrorProvider.SetError(_StartPicker, If(_StartPicker.Checked, String.Empty, Client.Label.GetLabel("@General_FieldIsMandatory")))
                IsValidated = False
                Return False
            End If
            _Meeting.Title = _TitleBox.Text.Trim()
            _Meeting.Location = _LocationBox.Text.Trim()
            _Meeting.Info = _InfoBox.Text
            _Meeting.StartLocalTime = _StartPicker.Value
            _Meeting.EndLocalTime = _StartPicker.Value.AddHours(2)
            _Meeting.AgendaMeetingId = _Meeting.Save()
            IsValidated = True
            AfterSaveSuccess()
            Return True
        End Function
    End Class

    ''' <summary>
    ''' The form of an agenda item: its title and description and the documents attached to it
    ''' (Attach picks a document of the tree). Saving writes the item, then its new attachments.
    ''' </summary>
    Public Class AgendaItemEditField
        Inherits BaseClasses.GartaNiaObjectDocumentBase
        Implements IAgendaEditField

        Private ReadOnly _Item As Fundamentals.Model.Agenda.AgendaItem
        Private ReadOnly _TitleBox As New TextBox() With {.Dock = DockStyle.Top}
        Private ReadOnly _DescriptionBox As New TextBox() With {.Dock = DockStyle.Top, .Multiline = True, .Height = 60}
        Private ReadOnly _AttachmentsList As New ListBox() With {.Dock = DockStyle.Fill, .DisplayMember = "DocumentTitle"}
        Private ReadOnly _AttachButton As New Button() With {.Dock = DockStyle.Bottom, .Text = Client.Label.GetLabel("@Agenda_ItemAttachments")}

        Public Sub New(item As Fundamentals.Model.Agenda.AgendaItem)
            _Item = item
            ObjectData = item
            Key = "AgendaItem_" & If(item.AgendaItemId > 0, item.AgendaItemId.ToString(), Guid.NewGuid().ToString())
            CommitteeEditField.AddFields(Me, {"@General_Title", _TitleBox, "@General_Description", _DescriptionBox, "@Agenda_ItemAttachments", _AttachmentsList})
            Controls.Add(_AttachButton)
            _TitleBox.Text = item.Title
            _DescriptionBox.Text = item.Description
            If item.AgendaItemId > 0 Then
                For Each attachment As Fundamentals.Model.Agenda.AgendaAttachment In If(Fundamentals.Model.Agenda.AgendaAttachment.LoadByAgendaItemId(Provider, item.AgendaItemId), New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Agenda.AgendaAttachment))
                    _AttachmentsList.Items.Add(attachment)
                Next
            End If
            AddHandler _AttachButton.Click, Sub(sender As Object, e As EventArgs) AttachDocument()
        End Sub

        Public ReadOnly Property SavedId As Integer Implements IAgendaEditField.SavedId
            Get
                Return _Item.AgendaItemId
            End Get
        End Property

        ''' <summary>Adds the document chosen in the tree to the item's attachments (saved with the item).</summary>
        Private Sub AttachDocument()
            Dim chosen As Fundamentals.Model.Nodes.NodeBase = Dialogs.SelectGartaNiaItem.PromptForDocument()
            If chosen Is Nothing Then Return
            Dim attachment As Fundamentals.Model.Agenda.AgendaAttachment = Fundamentals.Model.Agenda.AgendaAttachment.Create(Provider)
            attachment.DocumentId = chosen.Id
            attachment.OriginalDocumentId = chosen.Id
            attachment.DocumentTitle = chosen.Name
            attachment.Sorting = _AttachmentsList.Items.Count + 1
            _AttachmentsList.Items.Add(attachment)
        End Sub

        Public Overrides Function ValidateAndSave() As Boolean
            If String.IsNullOrWhiteSpace(_TitleBox.Text) Then
                DocumentBaseErrorProvider.SetError(_TitleBox, Client.Label.GetLabel("@General_FieldIsMandatory"))
                IsValidated = False
                Return False
            End If
            _Item.Title = _TitleBox.Text.Trim()
            _Item.Description = _DescriptionBox.Text
            _Item.Save(True)
            For Each attachment As Fundamentals.Model.Agenda.AgendaAttachment In _AttachmentsList.Items
                If attachment.AgendaAttachmentId > 0 Then Continue For
                attachment.AgendaItemId = _Item.AgendaItemId
                attachment.Save()
            Next
            IsValidated = True
            AfterSaveSuccess()
            Return True
        End Function
    End Class

End Namespace
