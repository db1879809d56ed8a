' A sealed Role subtype that reports RoleType.WorkflowRole and loads all roles of that kind
' through the provider's Role member.
#Region "Option Statements"

Option Explicit On
Option Strict On

#End Region

#Region "Used Namespaces"

Imports GartaNia.Fundamentals.Enums

#End Region

Namespace Model.Permission

    Public NotInheritable Class WorkflowRole
        Inherits Role

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Shared Shadows Function Create(provider As Provider) As WorkflowRole
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return New WorkflowRole(provider)
        End Function

        Public Overrides ReadOnly Property RoleType() As RoleType
            Get
                Return RoleType.WorkflowRole
            End Get
        End Property

        ''' <summary>
        ''' Unlike Create, this has no Nothing check, so a missing provider fails when provider.Role
        ''' is read.
        ''' </summary>
        Public Shared Overloads Function LoadAll(provider As Provider) As GartaNiaObjectList(Of WorkflowRole)
            Return provider.Role.LoadAllWorkflowRoles()
        End Function

    End Class

End Namespace
