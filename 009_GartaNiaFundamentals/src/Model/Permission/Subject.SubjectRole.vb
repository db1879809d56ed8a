' A Role subtype that reports RoleType.SubjectRole and has a LoadAll that returns every such role
' from the provider. Unlike most of its sibling roles, it is not NotInheritable.
#Region "Option Statements"

Option Explicit On
Option Strict On

#End Region

#Region "Used Namespaces"

Imports GartaNia.Fundamentals.Enums

#End Region

Namespace Model.Permission

    Public Class SubjectRole
        Inherits Role

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Shared Shadows Function Create(provider As Provider) As SubjectRole
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return New SubjectRole(provider)
        End Function

        Public Overrides ReadOnly Property RoleType() As RoleType
            Get
                Return RoleType.SubjectRole
            End Get
        End Property

        ''' <summary>
        ''' provider is not checked here, so passing Nothing ends in a NullReferenceException.
        ''' </summary>
        Public Shared Overloads Function LoadAll(provider As Provider) As GartaNiaObjectList(Of SubjectRole)
            Return provider.Role.LoadAllSubjectRoles()
        End Function

    End Class


End Namespace
