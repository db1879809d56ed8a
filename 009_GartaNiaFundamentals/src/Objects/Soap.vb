' Nests a header class of plain public instance, flag and credential fields.
Namespace Objects
  Public Class Soap

    Public Class GartaNiaSoapHeader
      Public InstanceGUID As String
      Public InstanceTouch As Boolean
      Public Username As String
      Public Password As String
      Public SID As String
    End Class

  End Class
End Namespace
