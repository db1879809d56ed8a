' Search filter that selects items by the users who published them, using the user list from
' SearchFilterUser. ToFilter and ToUserFriendlyFilter each hand "fielddata_publishedby" and the
' current UserList to shared helpers, which decide the clause and display format. ToXml writes
' filterPosition, removable and the users as a "userList" child, and FromXml reads them back with
' users resolved through provider.User. Create and FromXml are the public ways to obtain a filter,
' and both reject a null provider.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.SearchFilter

  Public Class SearchFilterUserPublished
    Inherits SearchFilterUser

#Region " Constructors "
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Constructor for internal use (use Create instead)
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Friend Sub New(ByVal provider As Fundamentals.Model.Provider)
      MyBase.New(provider)
    End Sub

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Standard constructur for search filter object
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function Create(ByVal provider As Fundamentals.Model.Provider) As SearchFilterUserPublished
      ' A null provider is rejected here, before the Friend constructor runs.
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New SearchFilterUserPublished(provider)
    End Function

#End Region
#Region " ToFilter and ToUser Filter "
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Create string filter for advanced search
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
      Get
        ' Reading UserList instead of _UserList means the helper always receives a list, which may
        ' be empty.
        Return ConvertUserListToFilter(Provider, "fielddata_publishedby", UserList)
      End Get
    End Property

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Create the user friendly filter
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides ReadOnly Property ToUserFriendlyFilter() As System.Collections.Generic.List(Of FilterItem)
      Get
        ' The field name is identical to the one in ToFilter, so the query and its description
        ' stay in step.
        Return ConvertUserListToUserFriendlyFilter(Provider, "fielddata_publishedby", UserList)
      End Get
    End Property
#End Region

#Region " Serialization "

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Serialize this object to xml
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element As XmlElement
      element = MyBase.ToXml(parentElement)
      SetAttribute(element, "filterPosition", FilterPosition)
      SetAttribute(element, "removable", Removable)
      ' When the list is Nothing, the userList child is skipped.
      If Not _UserList Is Nothing Then _UserList.ToXml(element, "userList")
      Return element
    End Function

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Deserialize the serialized xml string
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function FromXml(ByVal provider As Fundamentals.Model.Provider, ByVal currentElement As System.Xml.XmlElement) As SearchFilterUserPublished
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Dim searchFilter As New SearchFilterUserPublished(provider)

      ' Optional attributes are applied only when present, and otherwise the constructor's values
      ' remain.
      If Not currentElement.Attributes("filterPosition") Is Nothing Then
        searchFilter.FilterPosition = GetInteger(currentElement, "filterPosition")
      End If
      If Not currentElement.Attributes("removable") Is Nothing Then
        searchFilter.Removable = GetBoolean(currentElement, "removable")
      End If
      ' Direct assignment to the field can store Nothing. The UserList getter turns that into an
      ' empty list on the next read.
      searchFilter._UserList = GartaNiaObjectList(Of User).FromXml(provider.User, currentElement, "userList")

      Return searchFilter
    End Function
#End Region

    Public Overrides Sub Clear()
      ' The list is cleared in place. Other filter settings are not reset.
      If Not _UserList Is Nothing Then _UserList.Clear()
    End Sub
  End Class

End Namespace
