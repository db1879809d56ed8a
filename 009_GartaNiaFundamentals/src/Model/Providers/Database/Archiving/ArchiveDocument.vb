' Database flavour of the archiving document provider: it only binds to a Provider and exposes it
' as DatabaseProvider, defining no stored-procedure calls of its own.
Imports GartaNia.Fundamentals.Model.Archiving
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces

Namespace Model.Providers.Database.Archiving
    Public Class ArchiveDocument
        Inherits Model.Providers.Archiving.ArchiveDocument

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

    End Class

End Namespace
