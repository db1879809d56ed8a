' Ties the PropertySelection model provider to the database Provider through a cast property; it
' overrides no members of its base.
Imports GartaNia.Fundamentals.Model.Providers.Database

Namespace Model.Providers.Database.MetaForms
Public Class PropertySelection
    Inherits Model.Providers.MetaForms.PropertySelection

    Private ReadOnly Property DatabaseProvider As Provider
        Get
            Return CType(Me.Provider, Provider)
        End Get
    End Property

    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub


End Class
End Namespace
