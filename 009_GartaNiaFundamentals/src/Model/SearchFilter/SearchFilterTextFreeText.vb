' Search filter holding a free text that is kept with a saved search but left out of both the
' query string and the user friendly list. Instances come from Create or FromXml, and both reject
' a null provider. Of all the members, only ToXml and FromXml carry data: they write and read
' text, filterPosition and removable on the element from the base class. Any attribute added to
' one of them has to be added to the other, or it will be lost on reload.
Imports System.Xml
Imports GartaNia.Fundamentals.Model

Namespace Model.SearchFilter

  Public Class SearchFilterTextFreeText
    Inherits SearchFilterText

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Constructor for internal use (use Create instead)
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Friend Sub New(ByVal provider As Fundamentals.Model.Provider)
      MyBase.New(provider)
    End Sub

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Standard constructur for search filter object
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function Create(ByVal provider As Fundamentals.Model.Provider) As SearchFilterTextFreeText
      ' The guard runs before the Friend constructor, so a null provider never reaches the base
      ' class.
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New SearchFilterTextFreeText(provider)
    End Function

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Get the string filter representation for the filter 
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
      Get
        ' The text does not take part in the query string: an empty string comes back for every
        ' input, and both parameters are ignored.
        Return String.Empty
      End Get
    End Property

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Get as user friendly representation of this filter
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides ReadOnly Property ToUserFriendlyFilter() As System.Collections.Generic.List(Of FilterItem)
      'Freetext is suppressed when exporting
      Get
        ' Callers receive Nothing, not an empty list, and must handle that case.
        Return Nothing
      End Get
    End Property

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Serialize this object to xml
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element As XmlElement
      element = MyBase.ToXml(parentElement)
      ' The free text is written as typed, including any surrounding spaces.
      SetAttribute(element, "text", Text)
      SetAttribute(element, "filterPosition", FilterPosition)
      ' Removable is stored so that FromXml can restore it. The email and phone filters do not
      ' store this value.
      SetAttribute(element, "removable", Removable)
      Return element
    End Function

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Deserialize the serialized xml string
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function FromXml(ByVal provider As Fundamentals.Model.Provider, ByVal currentElement As System.Xml.XmlElement) As SearchFilterTextFreeText
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Dim searchFilter As New SearchFilterTextFreeText(provider)

      ' Each optional attribute is applied only when present. Otherwise the value from the
      ' constructor is kept.
      If Not currentElement.Attributes("filterPosition") Is Nothing Then
        searchFilter.FilterPosition = GetInteger(currentElement, "filterPosition")
      End If
      If Not currentElement.Attributes("removable") Is Nothing Then
        searchFilter.Removable = GetBoolean(currentElement, "removable")
      End If

      ' Text is read last and without a presence check. Its value for a missing attribute depends
      ' on GetString.
      searchFilter.Text = GetString(currentElement, "text")
      Return searchFilter
    End Function

  End Class

End Namespace
