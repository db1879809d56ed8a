' Filters files by one or more statuses. ToFilter joins one fielddata_status clause per status
' with "or", and a status with id 0 expands into all statuses returned by LoadAllShownInFilters.
' ToUserFriendlyFilter joins the status names under a localized label. toXml and FromXml persist
' the list as a fileStatusList child with the position and the removable flag, and Clear empties
' the list in place.
Imports System.Xml
Imports GartaNia.Fundamentals.Model
Imports System.Collections.Generic
Imports System.Linq

Namespace Model.SearchFilter
Public Class SearchFilterFileStatus
  Inherits SearchFilterItem

#Region " Private members "

  ''' <summary>
  ''' Stays Nothing until the getter or FromXml assigns it. ToFilter, ToUserFriendlyFilter, toXml
  ''' and Clear read the field directly and treat Nothing as no selection.
  ''' </summary>
  Private _FileStatusList As GartaNiaObjectList(Of FileStatus)

#End Region

  Friend Sub New(ByVal provider As Provider)
    MyBase.New(provider)
  End Sub

  #Region " Construction "

  Public Overloads Shared Function Create(ByVal provider As Provider) As SearchFilterFileStatus

    If provider Is Nothing Then
      Throw New ArgumentNullException("provider")
    End If

    Dim searchFilter As New SearchFilterFileStatus(provider)
    Return searchFilter

  End Function

  #End Region

  #Region " Public properties "
  Public Property FileStatusList() As GartaNiaObjectList(Of FileStatus)
    Get

      ' Creating the list on first read lets callers add statuses without a null check.
      If _FileStatusList Is Nothing Then _FileStatusList = New GartaNiaObjectList(Of FileStatus)
      Return _FileStatusList

    End Get

    Set(ByVal Value As GartaNiaObjectList(Of FileStatus))
      _FileStatusList = Value
    End Set
  End Property

  Default Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
    Get

      Dim filterString As String = String.Empty
      Dim statusString As String = String.Empty
      Dim fullString As String = String.Empty

      If _FileStatusList IsNot Nothing Then

        If _FileStatusList.Count = 0 Then
          Return String.Empty
        Else
          For Each fileStatus As FileStatus In _FileStatusList
						' An id of 0 discards the clauses built from earlier entries, replaces
						' them with one clause per status from LoadAllShownInFilters, and leaves
						' the loop, so later entries are ignored. If that call returns Nothing,
						' the result is empty.
						If fileStatus.FileStatusId = 0 Then
							fullString = String.Empty
							statusString = String.Empty
							Dim archivedFiles As GartaNiaObjectList(Of FileStatus) = fileStatus.LoadAllShownInFilters(Me.Provider)
							If archivedFiles Is Nothing Then Exit For
							For Each archivedFile As FileStatus In archivedFiles
								fullString = "(fielddata_status contains (" & archivedFile.FileStatusId & "~~" & archivedFile.FileStatusId & "))"
								statusString = statusString & fullString & " or "
							Next
							Exit For
						Else
							fullString = "(fielddata_status contains (" & fileStatus.FileStatusId & "~~" & fileStatus.FileStatusId & "))"
							statusString = statusString & fullString & " or "
						End If
          Next
        End If

        ' Trim strips any run of space, o and r characters from both ends, which drops the final "
        ' or " because each clause ends with ")". Ids 3 and 5 give "((fielddata_status contains
        ' (3~~3)) or (fielddata_status contains (5~~5)))".
        statusString = statusString.Trim(" or ".ToCharArray())
        ' Parentheses are added only when something remains, so a loop that produced no clauses
        ' returns an empty string.
        If statusString.Length > 0 Then statusString = "(" & statusString & ")"

      End If

      Return statusString

    End Get
  End Property

  Public Overrides ReadOnly Property ToUserFriendlyFilter() As System.Collections.Generic.List(Of FilterItem)
    Get

      Dim value As String = String.Empty

      If _FileStatusList IsNot Nothing Then

        If _FileStatusList.Count = 0 Then
          ' An empty list gives Nothing, while a null field falls through and returns a labelled
          ' item with an empty value.
          Return Nothing
        Else
          For Each fileStatus As FileStatus In _FileStatusList
            ' Statuses are joined with "; " and keep a trailing separator.
            value &= fileStatus.Status & "; "
          Next
        End If

      End If

      Return FilterItem.CreateArrayFromItem(Label.GetLabel("@General_FileStatus"), value, String.Empty)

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
    If _FileStatusList IsNot Nothing Then
      _FileStatusList.ToXml(currentElement, "fileStatusList")
    End If
    Return currentElement

  End Function

  Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As SearchFilterFileStatus

    If provider Is Nothing Then
      Throw New argumentNullException("provider")
    End If

    Dim item As New SearchFilterFileStatus(provider)

    If currentElement.Attributes("filterPosition") IsNot Nothing Then item.FilterPosition = getInteger(currentElement, "filterPosition")
    If currentElement.Attributes("removable") IsNot Nothing Then item.Removable = getBoolean(currentElement, "removable")

    item._FileStatusList = GartaNiaObjectList(Of FileStatus).FromXml(provider.FileStatus, currentElement, "fileStatusList")
    Return item

  End Function
  #End Region

  Public Overrides Sub Clear()
    If _FileStatusList IsNot Nothing Then _FileStatusList.Clear()
  End Sub

End Class
End Namespace
