' A bindable list of Person objects, whose XML constructor fills it through the base list's
' FromXml.
Namespace Objects
  <Obsolete("PersonList class has been obsolete in scope of 3886 task")>
  Public Class PersonList
    Inherits BindingListBase(Of Person)

    Public Sub New()
      MyBase.new()
    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
      Me.New()
      Me.FromXml(xmlElement)
    End Sub

  End Class

End Namespace
