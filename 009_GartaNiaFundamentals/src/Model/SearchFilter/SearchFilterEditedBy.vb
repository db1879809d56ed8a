' Restricts a search to items by the users who edited them, building on the user-list handling of
' SearchFilterUser. ToFilter and ToUserFriendlyFilter pass the inherited user list to shared
' SearchFilterItem helpers with the field name fielddata_editedby. toXml and FromXml persist the
' position, the removable flag and the list as a userList child.
Imports System.Xml
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users
Imports System.Collections.Generic

Namespace Model.SearchFilter
Public Class SearchFilterEditedBy
	Inherits SearchFilterUser

  Friend Sub New(ByVal provider As Provider)
    MyBase.New(provider)
  End Sub


	#Region " Construction "

  Public Overloads Shared Function Create(ByVal provider As Provider) As SearchFilterEditedBy

    If provider Is Nothing Then
      Throw New ArgumentNullException("provider")
    End If

    Dim searchFilter As New SearchFilterEditedBy(provider)
    Return searchFilter

  End Function

  #End Region

  Default Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
    Get
      ' Both index arguments are ignored, so the query text depends only on Provider and UserList.
      Return SearchFilterItem.ConvertUserListToFilter(Provider, "fielddata_editedby", UserList)
    End Get
  End Property

	Public Overrides ReadOnly Property ToUserFriendlyFilter() As List(Of FilterItem)
    Get
      Return SearchFilterItem.ConvertUserListToUserFriendlyFilter(Provider, "fielddata_editedby", UserList)
    End Get
	End Property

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
    ' Nothing is written for a null list, yet FromXml still calls GartaNiaObjectList.FromXml for
    ' userList in every case.
    If (_UserList IsNot Nothing) Then _UserList.ToXml(currentElement, "userList")

    Return currentElement

  End Function

  Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As SearchFilterEditedBy

    If provider Is Nothing Then
      Throw New argumentNullException("provider")
    End If

    Dim item As New SearchFilterEditedBy(provider)

    If currentElement.Attributes("filterPosition") IsNot Nothing Then item.FilterPosition = getInteger(currentElement, "filterPosition")
    If currentElement.Attributes("removable") IsNot Nothing Then item.Removable = getBoolean(currentElement, "removable")
    ' The list is assigned in every case and resolved against provider.User. The two attributes
    ' above are set only when they are present.
    item._UserList = GartaNiaObjectList(Of User).FromXml(provider.User, currentElement, "userList")

    Return item

  End Function

  Public Overrides Sub Clear()
    ' Empties the existing list in place rather than replacing it, so any holder of the same list
    ' reference sees it cleared.
    If _UserList IsNot Nothing Then _UserList.Clear()
  End Sub

End Class
End Namespace
