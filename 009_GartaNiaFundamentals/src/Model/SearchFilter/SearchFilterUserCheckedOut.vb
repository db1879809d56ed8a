' Search filter that selects items by the users they are checked out to, using the user list
' inherited from SearchFilterUser. ToFilter and ToUserFriendlyFilter pass the provider, the field
' name "fielddata_checkedoutto" and UserList to shared helpers from the base hierarchy, so the
' clause format is defined there. ToXml writes filterPosition, removable and the users under
' "userList", and FromXml reads them back, resolving users through provider.User. Create and
' FromXml are the public ways to obtain an instance, and both reject a null provider.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.SearchFilter

  Public Class SearchFilterUserCheckedOut
    Inherits SearchFilterUser


#Region " Constructors "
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
    Public Shared Function Create(ByVal provider As Fundamentals.Model.Provider) As SearchFilterUserCheckedOut
      ' The guard throws before the Friend constructor runs, so no instance is created with a null
      ' provider.
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New SearchFilterUserCheckedOut(provider)
    End Function
#End Region

#Region " ToFilter and ToUser Filter "

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Get the string filter representation for the filter
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
      Get
        ' UserList is used instead of the field, so the helper receives an empty list, never
        ' Nothing. The field name string must match the one used in ToUserFriendlyFilter.
        Return ConvertUserListToFilter(Provider, "fielddata_checkedoutto", UserList)
      End Get
    End Property

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Get as user friendly representation of this filter
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides ReadOnly Property ToUserFriendlyFilter() As System.Collections.Generic.List(Of FilterItem)
      Get
        ' The same field name is passed as in ToFilter, so the query and the display are built
        ' from one key.
        Return ConvertUserListToUserFriendlyFilter(Provider, "fielddata_checkedoutto", UserList)
      End Get
    End Property
#End Region

#Region " Serialization "

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Serialize this object to xml
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element As XmlElement
      element = MyBase.ToXml(parentElement)
      SetAttribute(element, "filterPosition", FilterPosition)
      SetAttribute(element, "removable", Removable)
      ' A Nothing list writes no userList child. FromXml then gets whatever
      ' GartaNiaObjectList.FromXml returns for a missing child.
      If Not _UserList Is Nothing Then _UserList.ToXml(element, "userList")
      Return element
    End Function

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Deserialize the serialized xml string
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function FromXml(ByVal provider As Fundamentals.Model.Provider, ByVal currentElement As System.Xml.XmlElement) As SearchFilterUserCheckedOut
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Dim searchFilter As New SearchFilterUserCheckedOut(provider)

      ' Optional attributes are applied only when present, and otherwise the constructor's values
      ' remain.
      If Not currentElement.Attributes("filterPosition") Is Nothing Then
        searchFilter.FilterPosition = GetInteger(currentElement, "filterPosition")
      End If
      If Not currentElement.Attributes("removable") Is Nothing Then
        searchFilter.Removable = GetBoolean(currentElement, "removable")
      End If
      ' The field is assigned directly, so a Nothing result is stored as is. The UserList getter
      ' will replace it with an empty list on the next read.
      searchFilter._UserList = GartaNiaObjectList(Of User).FromXml(provider.User, currentElement, "userList")

      Return searchFilter
    End Function
#End Region

    Public Overrides Sub Clear()
      ' The list is emptied in place. Position and removable keep their values.
      If Not _UserList Is Nothing Then _UserList.Clear()
    End Sub

  End Class

End Namespace
