
Namespace Objects
  ''' <summary>
  ''' Bindable list of items that saves to XML as one element named after the runtime
  ''' list type, with one child element per item, and reads such an element back (each child into a
  ''' new item through the item's FromXml). Only ObjectBase items take part in the XML. Written
  ''' from the list classes that derive from it.
  ''' </summary>
  Partial Public MustInherit Class BindingListBase(Of T)
    Inherits System.ComponentModel.BindingList(Of T)

    Public Sub New()
      MyBase.New()
    End Sub

    Public Overridable Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(Me.GetType.Name)
      parentElement.AppendChild(currentElement)
      For Each item As T In Me
        Dim objectItem As ObjectBase = TryCast(CObj(item), ObjectBase)
        If objectItem IsNot Nothing Then objectItem.ToXml(currentElement)
      Next
      Return currentElement
    End Function

    ''' <summary>
    ''' Adds one item per child element of currentElement. The element must carry the list's type
    ''' name, as ObjectBase.FromXml demands for single objects.
    ''' </summary>
    Public Overridable Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
      If currentElement Is Nothing Then
        Throw New ArgumentNullException("currentElement", String.Format("Class {0}", Me.GetType.ToString))
      End If
      If currentElement.Name <> Me.GetType.Name Then
        Throw New Exception(String.Format("The object {0} was called with a xml element that was not valid", Me.GetType.Name))
      End If
      For Each child As System.Xml.XmlNode In currentElement.ChildNodes
        Dim childElement As System.Xml.XmlElement = TryCast(child, System.Xml.XmlElement)
        If childElement IsNot Nothing Then
          Dim item As T = CType(Activator.CreateInstance(GetType(T)), T)
          Dim objectItem As ObjectBase = TryCast(CObj(item), ObjectBase)
          If objectItem IsNot Nothing Then objectItem.FromXml(childElement)
          Me.Add(item)
        End If
      Next
    End Sub

  End Class
End Namespace
