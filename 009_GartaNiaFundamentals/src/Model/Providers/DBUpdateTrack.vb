' Abstract provider that inserts script descriptions and checks whether a description exists; it
' adds no XML parsing override.
Imports GartaNia.Fundamentals.Model


Namespace Model.Providers
    Public MustInherit Class DBUpdateTrack
        Inherits ProviderBase(Of Model.DBUpdateTrack)

        Public MustOverride Sub Insert(ByVal scriptDescription As String)
        Public MustOverride Function Exist(ByVal scriptDescription As String) As Boolean

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

    End Class
End Namespace
