' Defines the access-based role, which reports RoleType.AccessBased (7). Outside the assembly it
' can only be built through Create, which rejects a null provider.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Permission
    Public NotInheritable Class ABRole
        Inherits Role

#Region "Property"
        Public Overrides ReadOnly Property RoleType As RoleType
            Get
                Return fundamentals.Enums.RoleType.AccessBased
            End Get
        End Property
#End Region

#Region "Constructors"
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub
#End Region

#Region "Static Methods And Functions"
        Public Shared Function Create(ByVal provider As Provider) As ABRole
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New ABRole(provider)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of ABRole)
            ' Loading goes through the shared Role.LoadAllABRoles instead of a provider member,
            ' unlike AccountRole.LoadAll, and no null check on the provider happens here.
            Return Role.LoadAllABRoles(provider)
        End Function

#End Region

    End Class

End Namespace
