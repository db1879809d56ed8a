' An abstract Permission base for templates that only forwards its two constructors, one taking a
' role object and one taking a role id, to Permission. Because both constructors are Friend,
' subclasses must be in the same assembly.
#Region "Option Statements"

Option Explicit On
Option Strict On

#End Region

#Region "Used Namespaces"

Imports GartaNia.Fundamentals.Model.Template
Imports GartaNia.Fundamentals.Enums

#End Region

Namespace Model.Permission

    Public MustInherit Class TemplatePermission
        Inherits Permission

        Friend Sub New(provider As Provider, role As Role)
            MyBase.New(provider, role)
        End Sub

        Friend Sub New(provider As Provider, roleId As Integer)
            MyBase.New(provider, roleId)
        End Sub

    End Class

End Namespace
