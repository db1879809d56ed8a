' Offline hot-key provider that adds nothing to its base class except a private cast of the owning
' provider to the offline Provider type.
Namespace Model.Providers.Offline
    Public Class HotKey
        Inherits GartaNia.Fundamentals.Model.Providers.HotKey

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property OfflineProvider As Provider
            Get
                Return DirectCast(Me.Provider, Provider)
            End Get
        End Property

    End Class
End Namespace
