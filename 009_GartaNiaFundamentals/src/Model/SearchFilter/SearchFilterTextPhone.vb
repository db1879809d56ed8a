' Search filter that matches free-typed text inside the phone field. Create and FromXml are the
' public ways to obtain one, and both refuse a null provider. ToFilter builds a contains clause
' from the trimmed text, and ToUserFriendlyFilter shows the raw text under a localized phone
' label. ToXml and FromXml persist the text and the filter position but not removable, so
' Removable keeps its constructor value after reload.
Imports System.Xml
Imports GartaNia.Fundamentals.Model

Namespace Model.SearchFilter

  Public Class SearchFilterTextPhone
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
    Public Shared Function Create(ByVal provider As Fundamentals.Model.Provider) As SearchFilterTextPhone
      ' A null provider fails fast here with an ArgumentNullException, before the constructor
      ' runs.
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New SearchFilterTextPhone(provider)
    End Function

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Get the string filter representation for the filter 
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
      Get
        ' Only IsEmpty decides here. Unlike the email filter, there is no trimmed length test, so
        ' a text of spaces reaches the Else branch whenever IsEmpty is false. Text must not be
        ' Nothing in that branch.
        If Me.IsEmpty Then
          Return String.Empty
        Else
          ' For example, Text " 0123 " gives "(phone contains 0123)". The text is inserted
          ' unquoted.
          Return "(phone contains " & Text.Trim & ")"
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
        ' The untrimmed Text is shown, and no emptiness check is made here.
        Return FilterItem.CreateArrayFromItem(Label.GetLabel("@scan_phone"), Text, String.Empty)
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
      ' The text is written untrimmed. Trimming happens only when the query string is built.
      SetAttribute(element, "text", Text)
      SetAttribute(element, "filterPosition", FilterPosition)
      Return element
    End Function

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Deserialize the serialized xml string
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function FromXml(ByVal provider As Fundamentals.Model.Provider, ByVal currentElement As System.Xml.XmlElement) As SearchFilterTextPhone
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Dim searchFilter As New SearchFilterTextPhone(provider)

      ' filterPosition is optional on read, and a missing attribute keeps the constructor's value.
      If Not currentElement.Attributes("filterPosition") Is Nothing Then
        searchFilter.FilterPosition = GetInteger(currentElement, "filterPosition")
      End If
      ' Text is read without a presence check, so a missing attribute yields whatever GetString
      ' returns.
      searchFilter.Text = GetString(currentElement, "text")
      Return searchFilter
    End Function

  End Class

End Namespace
