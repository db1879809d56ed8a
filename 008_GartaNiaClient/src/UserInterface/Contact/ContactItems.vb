' The rows of the address book explorer and the arguments of its events, written from their callers
' in this part. ContactItem and UserAndGroupItem are both rows of the explorer (ContactGroupExplorerItem).
Namespace UserInterface.Contact

    ''' <summary>
    ''' A contact (company or person) row of the address book explorer.
    ''' </summary>
    Public Class ContactItem
        Inherits ContactGroupExplorerItem

        Public Sub New(contact As Fundamentals.Model.AddressBook.Contact)
            Me.Contact = contact
            Id = contact.ContactId
            Name = contact.DisplayName
            TableId = contact.TableId
            Disabled = contact.Disabled
        End Sub

        ''' <summary>The model contact of the row.</summary>
        Public ReadOnly Property Contact As Fundamentals.Model.AddressBook.Contact

        Public ReadOnly Property ContactId As Integer
            Get
                Return Contact.ContactId
            End Get
        End Property

        Public ReadOnly Property ContactTypeId As Integer
            Get
                Return Contact.ContactTypeId
            End Get
        End Property

        Public ReadOnly Property Type As Fundamentals.Enums.NodeType
            Get
                Return Contact.Type
            End Get
        End Property

        Public ReadOnly Property DisplayName As String
            Get
                Return Contact.DisplayName
            End Get
        End Property

        Public ReadOnly Property CreatedBy As Integer
            Get
                Return Contact.CreatedBy
            End Get
        End Property

        Public ReadOnly Property ParentId As Integer
            Get
                Return Contact.ParentId
            End Get
        End Property

        Public ReadOnly Property IsPrimary As Boolean
            Get
                Return Contact.IsPrimary
            End Get
        End Property

        Public ReadOnly Property IsShortcut As Boolean
            Get
                Return Contact.IsShortcut
            End Get
        End Property

        Public ReadOnly Property ShortcutParentContactId As Integer
            Get
                Return Contact.ShortcutParentContactId
            End Get
        End Property

        Public ReadOnly Property ShortcutParentTableId As Integer
            Get
                Return Contact.ShortcutParentTableId
            End Get
        End Property

        Public ReadOnly Property SynchronizeIdentifier As String
            Get
                Return Contact.SynchronizeIdentifier
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The selected contacts of the address book explorer, with what the selection allows.
    ''' </summary>
    Public Class ContactItemList
        Inherits List(Of ContactItem)

        Public Sub New()
        End Sub

        Public Sub New(items As IEnumerable(Of ContactItem))
            MyBase.New(items)
        End Sub

        ''' <summary>The name of the first contact (the one a single selection shows).</summary>
        Public ReadOnly Property DisplayName As String
            Get
                Return If(Count = 0, String.Empty, Me(0).DisplayName)
            End Get
        End Property

        Public ReadOnly Property HasNoShortcuts As Boolean
            Get
                Return Not Me.Any(Function(item) item.IsShortcut)
            End Get
        End Property

        Public ReadOnly Property AreAllCreatedByCurrentUser As Boolean
            Get
                Dim userId As Integer = Common.MyApplication.Provider.UserId
                Return Me.All(Function(item) item.CreatedBy = userId)
            End Get
        End Property

        ''' <summary>Contacts may be deleted when at least one is selected.</summary>
        Public ReadOnly Property AllowDelete As Boolean
            Get
                Return Count > 0
            End Get
        End Property

        ''' <summary>Contacts may be moved when all are of one kind (companies or persons) and none is a shortcut.</summary>
        Public ReadOnly Property AllowMove As Boolean
            Get
                Return Count > 0 AndAlso HasNoShortcuts AndAlso Me.All(Function(item) item.TableId = Me(0).TableId)
            End Get
        End Property

        ''' <summary>Persons may be detached when every selected contact is a person attached to a company.</summary>
        Public ReadOnly Property AllowDetachContacts As Boolean
            Get
                Return Count > 0 AndAlso Me.All(Function(item) item.ParentId > 0 AndAlso Not item.IsShortcut)
            End Get
        End Property

        ''' <summary>A person may be created under a company when exactly one company is selected.</summary>
        Public ReadOnly Property AllowCreatePersonToCompany As Boolean
            Get
                Return Count = 1 AndAlso Me(0).TableId = Fundamentals.Enums.TableId.Company
            End Get
        End Property

        ''' <summary>Whether the selection holds only enabled, only disabled or mixed contacts.</summary>
        Public ReadOnly Property SelectedContactsType As Fundamentals.Enums.SelectedContactsType
            Get
                If Count = 0 Then Return Fundamentals.Enums.SelectedContactsType.NotDefined
                If Me.All(Function(item) item.Disabled) Then Return Fundamentals.Enums.SelectedContactsType.OnlyContactsDisabled
                If Me.All(Function(item) Not item.Disabled) Then Return Fundamentals.Enums.SelectedContactsType.OnlyContactsEnabled
                Return Fundamentals.Enums.SelectedContactsType.Mixed
            End Get
        End Property
    End Class

    ''' <summary>
    ''' What a locate request (a link or command line) asks for: a contact by id or by account number.
    ''' </summary>
    Public Class ContactLocateEventArgs
        Inherits EventArgs

        Public Sub New(itemNumber As String, actionType As String, objectType As String, contactId As Integer)
            Me.ItemNumber = itemNumber
            Me.ActionType = actionType
            Me.ObjectType = objectType
            Me.ContactId = contactId
        End Sub

        Public ReadOnly Property ItemNumber As String
        Public ReadOnly Property ActionType As String
        Public ReadOnly Property ObjectType As String
        Public Property ContactId As Integer
    End Class

    ''' <summary>
    ''' A row of the address book explorer that shows a user or a group.
    ''' </summary>
    Public Class ContactGroupExplorerItem
        Public Property Id As Integer
        Public Property Name As String
        Public Property TableId As Fundamentals.Enums.TableId
        Public Property Disabled As Boolean
        Public Property Hidden As Boolean
        Public Property UserType As Fundamentals.Enums.UserType

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' A user or group row of the address book explorer, made from the model user or group.
    ''' </summary>
    Public Class UserAndGroupItem
        Inherits ContactGroupExplorerItem

        Private ReadOnly _Group As Fundamentals.Model.Users.Group

        Public Sub New(user As Fundamentals.Model.Users.User)
            Id = user.UserId
            Name = user.DisplayName
            TableId = Fundamentals.Enums.TableId.User
            Disabled = user.Disabled
            Hidden = user.Hidden
            UserType = user.UserType
            IsExternaUser = user.UserType <> Fundamentals.Enums.UserType.Local
        End Sub

        Public Sub New(group As Fundamentals.Model.Users.Group)
            _Group = group
            Id = group.GroupId
            Name = group.Name
            TableId = Fundamentals.Enums.TableId.Group
            Disabled = group.Disabled
        End Sub

        Public Property IsExternaUser As Boolean

        ''' <summary>The group as a tree node; Nothing for a user.</summary>
        Public Function ConvertToGroupNode() As Fundamentals.Model.Nodes.NodeBase
            If _Group Is Nothing Then Return Nothing
            Return Fundamentals.Model.Nodes.GroupNode.Create(Common.MyApplication.Provider, _Group)
        End Function
    End Class

    ''' <summary>
    ''' A row of a letter mailing list (one addressee of the list).
    ''' </summary>
    Public Class LetterMailinigListEntryItem
        Public Sub New(entry As Fundamentals.Model.LetterMailing.LetterMailingListEntry)
            LetterMailinigListEntry = entry
        End Sub

        Public ReadOnly Property LetterMailinigListEntry As Fundamentals.Model.LetterMailing.LetterMailingListEntry

        Public ReadOnly Property Id As Integer
            Get
                Return LetterMailinigListEntry.LetterMailingListEntryId
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Tells whether the settings allow showing the related projects and documents of a contact.
    ''' </summary>
    Public Class AllowShowRelatedProjectsChangedArgs
        Inherits EventArgs

        Public Sub New(settingAllowRelatedProjects As Boolean, allowShowProjects As Boolean, settingAllowRelatedDocuments As Boolean, allowShowDocuments As Boolean)
            Me.SettingAllowRelatedProjects = settingAllowRelatedProjects
            Me.AllowShowProjects = allowShowProjects
            Me.SettingAllowRelatedDocuments = settingAllowRelatedDocuments
            Me.AllowShowDocuments = allowShowDocuments
        End Sub

        ''' <summary>The setting allows related projects.</summary>
        Public ReadOnly Property SettingAllowRelatedProjects As Boolean
        ''' <summary>The selected contact may show related projects (permission).</summary>
        Public ReadOnly Property AllowShowProjects As Boolean
        Public ReadOnly Property SettingAllowRelatedDocuments As Boolean
        Public ReadOnly Property AllowShowDocuments As Boolean
    End Class

    ''' <summary>
    ''' The user's new choice to show (or hide) the related projects or documents of a contact.
    ''' </summary>
    Public Class RequestShowRelatedProjectsChangedArgs
        Inherits EventArgs

        Public Sub New(requestShowRelatedProject As Boolean)
            Me.RequestShowRelatedProject = requestShowRelatedProject
        End Sub

        Public ReadOnly Property RequestShowRelatedProject As Boolean
    End Class

End Namespace
