' Reference subclass that carries a loaded person part. Its constructor fixes TableId to Person,
' so NotificationReference.ToXml nests the person.
Namespace Model.Notification
  Public Class PersonReference
    Inherits NotificationReference

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
      TableId = Enums.TableId.Person
    End Sub

    Private _Person As Part.PersonPart
    Public Property Person() As Part.PersonPart
      Get
        Return _Person
      End Get
      Set(ByVal value As Part.PersonPart)
        _Person = value
      End Set
    End Property

  End Class
End Namespace
