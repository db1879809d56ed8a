' Members the client's (008) main window uses on the model, written from its callers there
' (GartaNiaExplorer.Properties/.BaseClassEvents/.SaveAndSendDocument/.DocumentActions/.ExternalPublishWorkflow/.FavouritesView.vb, GartaNiaExplorer_Ribbon_AddressBook.vb).
Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes
    Partial Public Class GroupNode
        ''' <summary>The kinds of group the address book tells apart, by the group's GroupType.</summary>
        Public Enum GroupTypes
            UserGroup = Users.Group.GroupTypes.AD
            LocalGroup = Users.Group.GroupTypes.Local
            All = Users.Group.GroupTypes.EVERYBODY
        End Enum
    End Class

    Partial Public Class NodeBase
        ''' <summary>The id of the parent node (Parent).</summary>
        Public ReadOnly Property ParentId As Integer
            Get
                Return Parent
            End Get
        End Property
    End Class
End Namespace

Namespace Model.Setting
    Partial Public Class DropDownValueNew
        ''' <summary>The number of most recently used items on a page that the chosen item of level typeSetting stands for.</summary>
        Public Function GetMRUOnPage(typeSetting As TypeSetting) As Integer
            Return Values.GetMRUOnPage(Me.Value(typeSetting))
        End Function
    End Class

    Partial Public MustInherit Class Value
        ''' <summary>Loads every stored setting value anew, with no user level from preferences.</summary>
        Public Shared Sub LoadNew(ByVal provider As Provider)
            LoadNew(provider, Nothing)
        End Sub
    End Class
End Namespace

Namespace Model.HotKeys
    Partial Public Structure HotKeyEditedItemKey
        ''' <summary>Set on a key made for an input (a pressed key) rather than for one action; False unless set.</summary>
        Public Property IsInput As Boolean
    End Structure
End Namespace

Namespace Model
    Partial Public Class File
        ''' <summary>Whether the file path exists on disk.</summary>
        Public Shared Function Exists(path As String) As Boolean
            Return System.IO.File.Exists(path)
        End Function
    End Class

    Partial Public Class Document
        ''' <summary>A document in GartaNia's own format (the same rule as DocumentVersion.IsNative).</summary>
        Public ReadOnly Property IsNative As Boolean
            Get
                Return Extension = ".gartania"
            End Get
        End Property

        ''' <summary>
        ''' The current user's document functions on one document (loaded once, when made), as the
        ''' ribbons of the client read them.
        ''' </summary>
        Public Class CheckPermission
            Private ReadOnly _Permissions As Permission.PermissionHashTable

            Public Sub New(document As Document)
                Me.Document = document
                If document IsNot Nothing AndAlso document.Provider IsNot Nothing Then
                    _Permissions = Permission.Permission.LoadPermission(document.Provider, TableId.Document, document.Id)
                End If
            End Sub

            Public ReadOnly Property Document As Document

            Private Function Has(func As Enums.Function) As Boolean
                Return _Permissions IsNot Nothing AndAlso _Permissions.HasPermission(func)
            End Function

            Public ReadOnly Property HasPermission_Document_CheckOut As Boolean
                Get
                    Return Has(Enums.Function.Document_CheckOut)
                End Get
            End Property

            Public ReadOnly Property HasPermission_VersionUnpublish As Boolean
                Get
                    Return Has(Enums.Function.Document_VersionUnpublish)
                End Get
            End Property

            Public ReadOnly Property HasPermission_VersionDraft As Boolean
                Get
                    Return Has(Enums.Function.Document_VersionDraft)
                End Get
            End Property

            Public ReadOnly Property HasPermission_VersionPublish As Boolean
                Get
                    Return Has(Enums.Function.Document_VersionPublish)
                End Get
            End Property

            Public ReadOnly Property HasPermission_ViewDraftDocument As Boolean
                Get
                    Return Has(Enums.Function.Document_ViewDraftDocuments)
                End Get
            End Property
        End Class
    End Class
End Namespace

Namespace Model.Setting
    ''' <summary>
    ''' The lists the setting Filterable_Lists can name (the client's address book ribbon compares
    ''' it with AddressbookAdvanced). The model lists no drop-down items for this setting, so the
    ''' number is the client's; an unset setting (0) matches none.
    ''' </summary>
    Public Enum Lists
        AddressbookAdvanced = 1
    End Enum
End Namespace
