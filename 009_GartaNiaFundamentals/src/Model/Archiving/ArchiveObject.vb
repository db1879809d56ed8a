' Abstract base that passes the provider on and makes Reload do nothing.
Namespace Model.Archiving
  Public MustInherit Class ArchiveObject
    Inherits GartaNiaObject

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Sub Reload()
    End Sub

  End Class
End Namespace
