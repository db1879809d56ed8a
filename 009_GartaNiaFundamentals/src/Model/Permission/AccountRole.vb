' Defines the account role, which reports RoleType.Account (19, the same value as the AccountRole
' alias). It offers a Create factory that checks for a null provider and a LoadAll that hides the
' base member of that name.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
    Public Class AccountRole
        Inherits Role
#Region "Constructors"
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Static Public Methods and Functions"
        Public Shared Function Create(ByVal provider As Provider) As AccountRole
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New AccountRole(provider)
        End Function
#End Region

#Region "Permission types"
        Public Overrides ReadOnly Property RoleType As RoleType
            Get
                Return fundamentals.Enums.RoleType.Account
            End Get
        End Property

        ''' <summary>
        ''' Loads all account roles
        ''' </summary>
        Public Shared Shadows Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of AccountRole)
            ' Loading goes through the provider's Role member, so a null provider throws
            ' NullReferenceException here rather than the ArgumentNullException that Create
            ' raises.
            Return provider.Role.LoadAllAccountRoles
        End Function

#End Region
    End Class
End Namespace
