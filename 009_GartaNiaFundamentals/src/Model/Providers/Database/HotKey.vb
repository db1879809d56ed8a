' Database hot key provider that only hands its provider to the base class and exposes it as
' DatabaseProvider, with no queries of its own.
Imports Microsoft.Data.SqlClient
Imports System.Data.SqlDbType
Imports GartaNia.Fundamentals.Model.HotKeys

Namespace Model.Providers.Database

Public Class HotKey
    Inherits Model.Providers.HotKey

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Private ReadOnly Property DatabaseProvider() As Provider
        Get
            Return provider
        End Get
    End Property

End Class
End Namespace
