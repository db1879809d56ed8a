' Sealed Role subtype for the mail-list notification-at-arrival role, adding no state beyond its
' RoleType. Create validates the provider before using the Friend constructor, and LoadAll returns
' every such role by delegating to provider.Role.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission

  ''' <summary>
  ''' NotInheritable, so no further subclass can override the RoleType this class reports.
  ''' </summary>
  Public NotInheritable Class MailListNotificationAtArrivalRole
    Inherits Role

#Region " Constructors (Private)"

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region " Constructors (Public)"

    Public Shared Function Create(ByVal provider As Provider) As MailListNotificationAtArrivalRole
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New MailListNotificationAtArrivalRole(provider)
    End Function

#End Region

#Region " Properties & Methods (Overriding)"

    Public Overrides ReadOnly Property RoleType As RoleType
      Get
        Return Enums.RoleType.MailListNotificationAtArrivalRole
      End Get
    End Property

#End Region

#Region " Class Methods "

    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of MailListNotificationAtArrivalRole)
      Return provider.Role.LoadAllMailListNotificationAtArrivalRoles()
    End Function

#End Region

  End Class

End Namespace
