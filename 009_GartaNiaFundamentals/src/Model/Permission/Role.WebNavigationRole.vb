' A Role subtype whose only own behavior is reporting RoleType.WebNavigationRole; unlike its
' sealed siblings it can be inherited, and it has no LoadAll of its own.
#Region "Option Statements"

Option Explicit On
Option Strict On

#End Region

#Region "Used Namespaces"

Imports GartaNia.Fundamentals.Enums

#End Region

Namespace Model.Permission

    Public Class WebNavigationRole
        Inherits Role

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' This is the only public way to get an instance, since the constructor is Friend; a
        ''' Nothing provider throws.
        ''' </summary>
        Public Shared Shadows Function Create(provider As Provider) As WebNavigationRole
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return New WebNavigationRole(provider)
        End Function

        Public Overrides ReadOnly Property RoleType() As RoleType
            Get
                Return RoleType.WebNavigationRole
            End Get
        End Property


    End Class

End Namespace
