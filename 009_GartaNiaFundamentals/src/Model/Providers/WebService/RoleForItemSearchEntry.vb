' Binds the role-for-item search entry base class to the web service provider and exposes that
' provider through a typed cast.
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService
Public Class RoleForItemSearchEntry
    Inherits Providers.RoleForItemSearchEntry

    Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return CType(Me.Provider, Provider)
        End Get
    End Property

End Class
End Namespace
