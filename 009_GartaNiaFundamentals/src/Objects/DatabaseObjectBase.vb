' Wraps a value of type T and writes it to XML by handing the work to the value's own
' ObjectBase.ToXml whenever T is an ObjectBase type.
Imports System.Xml

Namespace Objects
  Public MustInherit Class DatabaseObjectBase(Of T)
    Implements IToXml
    Private _ObjectData As T

    Public Sub New()
    End Sub

#Region "Properties"
    Public Property ObjectData As T
      Get
        Return _ObjectData
      End Get
      Set(value As T)
        _ObjectData = value
      End Set
    End Property
#End Region

    Public Function ToXml(ByVal parentElement As XmlElement) As XmlElement Implements IToXml.ToXml
      Dim currentElement As XmlElement

      ' The type test runs first, so CObj and TryCast only run when T can be an ObjectBase. If it
      ' cannot, or ObjectData is Nothing, no element is appended and Nothing is returned.
      If GetType(ObjectBase).IsAssignableFrom(GetType(T)) Then
        Dim objectBase As ObjectBase = TryCast(CObj(_ObjectData), ObjectBase)
        If objectBase IsNot Nothing Then
          currentElement = objectBase.ToXml(parentElement)
        End If
      End If

      Return currentElement
    End Function

    Public Function ToUserFriendlyXml(ByVal parentElement As XmlElement, ByVal version As String) As XmlElement Implements IToXml.ToUserFriendlyXml
      Throw New NotImplementedException("ToUserFriendlyXml")
    End Function
  End Class
End Namespace
