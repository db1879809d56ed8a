' Database-backed subclass of the shared role-for-item search entry that passes its provider to
' the base and exposes it cast to this namespace's Provider type.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes


Namespace Model.Providers.Database


    Public Class RoleForItemSearchEntry
        Inherits Model.Providers.RoleForItemSearchEntry

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return CType(Me.Provider, Provider)
            End Get
        End Property
    End Class
End Namespace
