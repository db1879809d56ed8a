' Filters by group membership through a list of Group objects. ToFilter and ToUserFriendlyFilter
' pass the list with the template "{0}_group" to shared SearchFilterItem helpers. toXml and
' FromXml persist the list as a groupList child together with the position and the removable flag.
Imports System.Xml
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users
Imports System.Collections.Generic

Namespace Model.SearchFilter
Public Class SearchFilterGroup
  Inherits SearchFilterItem

#Region " Private members "

  ''' <summary>
  ''' Protected so that derived filters can read and replace the list. It is created in the
  ''' constructor and recreated by the getter if it has been set to Nothing.
  ''' </summary>
  Protected _GroupList As GartaNiaObjectList(Of Group)

#End Region

  Friend Sub New(ByVal provider As Provider)
    MyBase.New(provider)
    _GroupList = New GartaNiaObjectList(Of Group)()
  End Sub

  Public Property GroupList() As GartaNiaObjectList(Of Group)
    Get
      If _GroupList Is Nothing Then _GroupList = New GartaNiaObjectList(Of Group)
      Return _GroupList
    End Get
    Set(ByVal Value As GartaNiaObjectList(Of Group))
      _GroupList = Value
    End Set
  End Property

#Region " Construction "

  Public Overloads Shared Function Create(ByVal provider As Provider) As SearchFilterGroup
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Dim searchFilter As New SearchFilterGroup(provider)
    Return searchFilter
  End Function

#End Region

  Default Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
    Get
      ' The field name is passed as a pattern with a {0} placeholder, which
      ' ConvertGroupListToFilter fills. Going through GroupList ensures the helper never receives
      ' Nothing.
      Return SearchFilterItem.ConvertGroupListToFilter(Provider, "{0}_group", Me.GroupList)
    End Get
  End Property

  Public Overrides ReadOnly Property ToUserFriendlyFilter() As System.Collections.Generic.List(Of FilterItem)
    Get
      Return SearchFilterItem.ConvertGroupListToUserFriendlyFilter(Provider, "{0}_group", Me.GroupList)
    End Get
  End Property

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
    If _GroupList IsNot Nothing Then
      _GroupList.ToXml(currentElement, "groupList")
    End If
    Return currentElement

  End Function

  Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As SearchFilterGroup
    If provider Is Nothing Then
      Throw New argumentNullException("provider")
    End If

    Dim item As New SearchFilterGroup(provider)

    If currentElement.Attributes("filterPosition") IsNot Nothing Then item.FilterPosition = getInteger(currentElement, "filterPosition")
    If currentElement.Attributes("removable") IsNot Nothing Then item.Removable = getBoolean(currentElement, "removable")

    ' The list is always replaced from the groupList child and resolved through provider.Group.
    ' Position and removable are set only when their attributes exist.
    item._GroupList = GartaNiaObjectList(Of Group).FromXml(provider.Group, currentElement, "groupList")
    Return item
  End Function
	#End Region

  Public Overrides Sub Clear()
    ' Clears the list in place, keeping the same instance for any holder of GroupList.
    If _GroupList IsNot Nothing Then _GroupList.Clear()
  End Sub

End Class
End Namespace
