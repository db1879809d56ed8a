' Filters files by one or more file types. ToFilter joins one fielddata_filetype clause per
' selected type with "or" and wraps the result in parentheses. ToUserFriendlyFilter joins the type
' names under a localized label. toXml and FromXml persist the list as a fileTypeList child
' together with the position and the removable flag.
Imports System.Xml
Imports GartaNia.Fundamentals.Model
Imports System.Collections.Generic
Imports System.Linq

Namespace Model.SearchFilter
Public Class SearchFilterFileType
  Inherits SearchFilterItem

#Region " Private members "

  Private _FileTypeList As GartaNiaObjectList(Of FileType)

#End Region

  Friend Sub New(ByVal provider As Provider)
    MyBase.New(provider)
    ' The list is created here, so a fresh filter serializes and clears an empty list instead of
    ' skipping it. FromXml replaces it with whatever GartaNiaObjectList.FromXml returns.
    _FileTypeList = New GartaNiaObjectList(Of FileType)
  End Sub

  #Region " Construction "

  Public Overloads Shared Function Create(ByVal provider As Provider) As SearchFilterFileType

    If provider Is Nothing Then
      Throw New ArgumentNullException("provider")
    End If

    Dim searchFilter As New SearchFilterFileType(provider)
    Return searchFilter

  End Function

  #End Region

  #Region " Public properties "
  Public Property FileTypeList() As GartaNiaObjectList(Of FileType)
    Get

      ' Still needed because the setter accepts Nothing.
      If _FileTypeList Is Nothing Then _FileTypeList = New GartaNiaObjectList(Of FileType)
      Return _FileTypeList

    End Get

    Set(ByVal Value As GartaNiaObjectList(Of FileType))
      _FileTypeList = Value
    End Set
  End Property

  Default Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
    Get

      Dim filterString As String = String.Empty
      Dim statusString As String = String.Empty
      Dim fullString As String = String.Empty

      If _FileTypeList IsNot Nothing Then

        ' An empty list returns String.Empty before any parentheses are added.
        If _FileTypeList.Count = 0 Then
          Return String.Empty
        Else
          For Each fileType As FileType In _FileTypeList
            ' Each type id fills both sides of the ~~ pair. Types 2 and 7 give
            ' "((fielddata_filetype contains (2~~2)) or (fielddata_filetype contains (7~~7)))".
            fullString = "(fielddata_filetype contains (" & fileType.FileTypeId & "~~" & fileType.FileTypeId & "))"
            statusString = statusString & fullString & " or "
          Next
        End If

        ' Trimming space, o and r characters from both ends removes the final " or ". Each clause
        ' starts with "(" and ends with ")", so no clause text is cut.
        statusString = statusString.Trim(" or ".ToCharArray())
        statusString = "(" & statusString & ")"

      End If

      Return statusString

    End Get
  End Property

  Public Overrides ReadOnly Property ToUserFriendlyFilter() As System.Collections.Generic.List(Of FilterItem)
    Get

      Dim value As String = String.Empty

      If _FileTypeList IsNot Nothing Then

        ' Returns Nothing for an empty list, but returns a labelled item with an empty value when
        ' the list field is Nothing.
        If _FileTypeList.Count = 0 Then
          Return Nothing
        Else
          For Each fileType As FileType In _FileTypeList
            ' Each name is followed by "; ", including the last one, so types Contract and Invoice
            ' give "Contract; Invoice; ".
            value &= fileType.Name & "; "
          Next
        End If

      End If

      Return FilterItem.CreateArrayFromItem(Label.GetLabel("@FileType_FileType"), value, String.Empty)

    End Get
  End Property
  #End Region

  #Region " XML persistence "
  ''' <summary>
  ''' Writes the node of this object to the parent element.
  ''' </summary>
  ''' <param name="parentElement">The parent xml element</param>
  ''' <returns>The node as XML-element</returns>
  ''' <remarks></remarks>
  Public Overrides Function toXml(ByVal parentElement As XmlElement) As XmlElement

    Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

    setAttribute(currentElement, "filterPosition", FilterPosition)
    setAttribute(currentElement, "removable", Removable)
    If _FileTypeList IsNot Nothing Then
      _FileTypeList.ToXml(currentElement, "fileTypeList")
    End If
    Return currentElement

  End Function

  Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As SearchFilterFileType

    If provider Is Nothing Then
      Throw New argumentNullException("provider")
    End If

    Dim item As New SearchFilterFileType(provider)

    If currentElement.Attributes("filterPosition") IsNot Nothing Then item.FilterPosition = getInteger(currentElement, "filterPosition")
    If currentElement.Attributes("removable") IsNot Nothing Then item.Removable = getBoolean(currentElement, "removable")

    item._FileTypeList = GartaNiaObjectList(Of FileType).FromXml(provider.FileType, currentElement, "fileTypeList")
    Return item

  End Function
  #End Region

  Public Overrides Sub Clear()
    ' Empties the list in place and keeps the same instance, so ToFilter then returns an empty
    ' string.
    If _FileTypeList IsNot Nothing Then _FileTypeList.Clear()
  End Sub

End Class
End Namespace
