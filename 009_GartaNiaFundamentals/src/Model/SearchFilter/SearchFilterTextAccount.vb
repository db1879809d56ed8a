Imports System.Xml

Namespace Model.SearchFilter

  ''' <summary>
  ''' Search filter on the account field. It holds one free-typed text, and the filter is empty when
  ''' IsEmpty says so or the text holds only spaces.
  ''' </summary>
  Public Class SearchFilterTextAccount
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
    Public Shared Function Create(ByVal provider As Fundamentals.Model.Provider) As SearchFilterTextAccount
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New SearchFilterTextAccount(provider)
    End Function

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Get the string filter representation for the filter 
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
      Get
        If Me.IsEmpty OrElse Text.Trim.Length = 0 Then
          Return String.Empty
        Else
          ' Text is trimmed and inserted as typed, so " acme " gives "(account contains acme)".
          ' skipXFilter and noiseWords are not used here.
          Return "(account contains " & Text.Trim & ")"
        End If
      End Get
    End Property

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Get as user friendly representation of this filter
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides ReadOnly Property ToUserFriendlyFilter() As System.Collections.Generic.List(Of FilterItem)
      Get
        ' The summary shows Text untrimmed under the account label, and it is built even when the
        ' filter is empty.
        Return FilterItem.CreateArrayFromItem(Label.GetLabel("@General_Account"), Text, String.Empty)
      End Get
    End Property

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Serialize this object to xml
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element As XmlElement
      ' Only text and position are written. The removable flag is not saved for this filter.
      element = MyBase.ToXml(parentElement)
      SetAttribute(element, "text", Text)
      SetAttribute(element, "filterPosition", FilterPosition)
      Return element
    End Function

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Deserialize the serialized xml string
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function FromXml(ByVal provider As Fundamentals.Model.Provider, ByVal currentElement As System.Xml.XmlElement) As SearchFilterTextAccount
      ' Only provider is checked. A Nothing element throws at the first Attributes access below.
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Dim searchFilter As New SearchFilterTextAccount(provider)

      ' A missing filterPosition attribute keeps the position the constructor set, so XML without
      ' it still loads.
      If Not currentElement.Attributes("filterPosition") Is Nothing Then
        searchFilter.FilterPosition = GetInteger(currentElement, "filterPosition")
      End If
      ' Text is read whether or not the attribute exists.
      searchFilter.Text = GetString(currentElement, "text")
      Return searchFilter
    End Function

  End Class

End Namespace
