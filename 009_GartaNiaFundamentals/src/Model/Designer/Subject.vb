' Models the built-in Subject field control, which carries minimum and maximum entry counts, and
' persists both counts to XML. Serialization follows the base pattern and then writes the two
' counts under literal lowercase attribute names instead of constants. The same strings must
' therefore stay identical in ToXml and FromXml.
Namespace Model.Designer
  Public Class Subject
    Inherits BuiltInControl

    Public Sub New(provider As Provider)
      MyBase.New(provider, Enums.Designer.BuiltInField.Subject)
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Both counts default to 0 and are stored exactly as given; this class applies no range check
    ''' between them.
    ''' </summary>
    Public Property MinimumNumberOfEntries As Integer = 0

    Public Property MaximumNumberOfEntries As Integer = 0

#End Region


#Region "Serialize"

    Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      BaseToXml(currentElement)
      SetAttribute(currentElement, "minimumNumberOfEntries", Me.MinimumNumberOfEntries)
      SetAttribute(currentElement, "maximumNumberOfEntries", Me.MaximumNumberOfEntries)
      Return currentElement
    End Function

    Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As Subject
      If (currentElement.Name <> GetType(Subject).Name) Then
        Dim message As String = String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Subject).Name, currentElement.Name)
        Throw New ArgumentException(message)
      End If

      Dim createdObject As New Subject(provider)
      BaseFromXml(provider, currentElement, createdObject)

      ' Each count is read only if its attribute exists; otherwise it stays at its default of 0.
      If currentElement.HasAttribute("minimumNumberOfEntries") Then createdObject.MinimumNumberOfEntries = SerializableObject.GetInteger(currentElement, "minimumNumberOfEntries")
      If currentElement.HasAttribute("maximumNumberOfEntries") Then createdObject.MaximumNumberOfEntries = SerializableObject.GetInteger(currentElement, "maximumNumberOfEntries")

      Return createdObject
    End Function
#End Region

  End Class
End Namespace
