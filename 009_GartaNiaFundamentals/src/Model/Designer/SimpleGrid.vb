' Models a simple grid control in the designer that has no settings of its own beyond those
' handled by XamlControl. ToXml and FromXml only delegate to the base serialization helpers, and
' FromXml first rejects any element not named SimpleGrid. The XML therefore holds just the common
' attributes.
Namespace Model.Designer
  Public Class SimpleGrid
    Inherits XamlControl


    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub


#Region "Serialize"

    Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      BaseToXml(currentElement)

      Return currentElement
    End Function

    Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As SimpleGrid
      If (currentElement.Name <> GetType(SimpleGrid).Name) Then
        Dim message As String = String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(SimpleGrid).Name, currentElement.Name)
        Throw New ArgumentException(message)
      End If

      Dim createdObject As New SimpleGrid(provider)
      BaseFromXml(provider, currentElement, createdObject)
      Return createdObject
    End Function

#End Region


    ''' <summary>
    ''' This class caches nothing, so Reload does nothing.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

#Region "Properties"

    Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
      Get
        Return Enums.Designer.BaseFieldType.SimpleGrid
      End Get
    End Property


    Public Overrides ReadOnly Property FieldTypeLabel As String
      Get
        ' Unlike the sibling controls, this label lookup passes the Provider along with the key.
        Return GartaNia.Fundamentals.Label.GetLabel("@Grid_Grid", Me.Provider)
      End Get
    End Property
    Public Overrides ReadOnly Property TagName As String
      Get
        Return "SimpleGrid"
      End Get
    End Property

#End Region

  End Class
End Namespace
