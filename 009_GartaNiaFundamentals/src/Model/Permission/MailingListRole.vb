' Role subtype for mailing lists that holds no data of its own; its identity is the
' MailingListRole value returned by RoleType. Create checks the provider before construction,
' while LoadAll passes straight through to provider.Role for the full list.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission

  Public Class MailingListRole
    Inherits Role

#Region " Constructors (Private)"

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region " Constructors (Public)"

    Public Shared Function Create(ByVal provider As Provider) As MailingListRole
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New MailingListRole(provider)
    End Function

#End Region

#Region " Properties & Methods (Overriding)"

    Public Overrides ReadOnly Property RoleType As RoleType
      Get
        Return Enums.RoleType.MailingListRole
      End Get
    End Property

#End Region

#Region " Class Methods "

    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of MailingListRole)
      Return provider.Role.LoadAllMailingListRoles()
    End Function

#End Region

  End Class

End Namespace
