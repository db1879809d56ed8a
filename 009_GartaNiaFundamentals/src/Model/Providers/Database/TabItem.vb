' Ties the designer tab item provider to the database provider; it adds only a private accessor
' that returns that provider.
Imports GartaNia.Fundamentals.Model.Providers.Database.Provider

Namespace Model.Providers.Database
  Public Class TabItem
    Inherits Providers.Designer.TabItem

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return Me.Provider
      End Get
    End Property

  End Class
End Namespace
