' Search filter that matches free-typed text inside the email field. Create and FromXml are the
' public ways to get one, and both refuse a null provider. ToFilter turns the trimmed text into a
' contains clause for the query string, and ToUserFriendlyFilter shows the raw text under a
' localized email label. ToXml and FromXml store and restore the text and the filter position. No
' removable attribute is written or read, so Removable keeps its constructor value after a round
' trip through xml.
Imports System.Xml
Imports GartaNia.Fundamentals.Model

Namespace Model.SearchFilter

  Public Class SearchFilterTextEmail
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
    Public Shared Function Create(ByVal provider As Fundamentals.Model.Provider) As SearchFilterTextEmail
      ' A null provider fails here with an ArgumentNullException, not later inside the base
      ' constructor.
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New SearchFilterTextEmail(provider)
    End Function

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Get the string filter representation for the filter 
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
      Get
        ' The filter counts as empty when IsEmpty is true or when the text is only spaces, and in
        ' either case no clause is produced. OrElse skips the Trim call when IsEmpty is true. When
        ' IsEmpty is false, Text must not be Nothing, because Trim is called on it.
        If Me.IsEmpty OrElse Text.Trim.Length = 0 Then
          Return String.Empty
        Else
          ' The trimmed text is inserted unquoted, for example Text "  sales " gives "(email
          ' contains sales)".
          Return "(email contains " & Text.Trim & ")"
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
        ' The untrimmed Text is passed on, and this property makes no emptiness check of its own.
        Return FilterItem.CreateArrayFromItem(Label.GetLabel("@AddressBook_Email"), Text, String.Empty)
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
      ' Text is stored untrimmed. Trimming happens only when the query string is built.
      SetAttribute(element, "text", Text)
      SetAttribute(element, "filterPosition", FilterPosition)
      Return element
    End Function

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Deserialize the serialized xml string
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function FromXml(ByVal provider As Fundamentals.Model.Provider, ByVal currentElement As System.Xml.XmlElement) As SearchFilterTextEmail
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Dim searchFilter As New SearchFilterTextEmail(provider)

      ' filterPosition is optional on read. If it is absent, the constructor's value stays.
      If Not currentElement.Attributes("filterPosition") Is Nothing Then
        searchFilter.FilterPosition = GetInteger(currentElement, "filterPosition")
      End If
      ' Text is read unconditionally. Its value for a missing attribute is whatever GetString
      ' returns.
      searchFilter.Text = GetString(currentElement, "text")
      Return searchFilter
    End Function

  End Class

End Namespace
