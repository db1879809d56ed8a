' Diagnostics provider for the database back end; DatabaseProvider casts the base Provider with
' CType, which throws InvalidCastException if it is not the database Provider.
Namespace Model.Providers.Database

  Public Class Diagnostics
    Inherits Providers.Diagnostics

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Private ReadOnly Property DatabaseProvider As GartaNia.Fundamentals.Model.Providers.Database.Provider
      Get
        Return CType(Me.Provider, Database.Provider)
      End Get
    End Property

    Public Overrides Function Load() As GartaNia.Fundamentals.Model.Diagnostics.Diagnostics
      Dim Result As GartaNia.Fundamentals.Model.Diagnostics.Diagnostics
      Return Result
    End Function

  End Class

End Namespace
