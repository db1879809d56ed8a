' Abstract session base whose Friend constructor limits subclasses to this assembly.
Namespace Model.Session

    Public MustInherit Class Session

        Friend Sub New()

        End Sub

    End Class

End Namespace
