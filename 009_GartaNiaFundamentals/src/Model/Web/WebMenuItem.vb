' Models one entry of a web menu tree and moves it to and from XML. Each item holds its own
' attributes plus a SubItems list of children, and FromXml rebuilds the tree recursively, giving
' each child a ParentMenuItem link and a Level one deeper than its parent. ToXmlCorrect and
' FromXmlString form a round trip through a string. LinkedWebSite and AllowedForCurrentUser look
' up data through the item's Provider when they are read. The display flags such as IsFirstItem,
' ActiveItem and HoverItem, and the WebMenuDesign reference, are not written to XML.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Web
  Public Class WebMenuItem
    Inherits GartaNiaObject

    ''' <summary>
    ''' Outside the assembly, items are made through Create, which rejects a null provider; FromXml
    ''' calls this constructor directly.
    ''' </summary>
    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As WebMenuItem
      If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
      Return New WebMenuItem(provider)
    End Function

    Public Property WebMenuItemId As Integer
    Public Property Name As String
    Public Property WebMenuItemType As WebMenuItemType = WebMenuItemType.None
    Public Property Url As String
    Public Property WebSiteId As Integer
    Public Property WebProjectSpaceTemplateId As Integer
    Private _LinkedWebSite As WebSite

    ''' <summary>
    ''' Loaded on first read and cached, so later changes to WebMenuItemType, WebSiteId or
    ''' WebProjectSpaceTemplateId do not refresh a value that has already loaded; the setter
    ''' replaces the cached value directly.
    ''' </summary>
    Public Property LinkedWebSite As WebSite
      Get
        If _LinkedWebSite Is Nothing Then
          ' A space-template page links to its template's page template rather than to WebSiteId;
          ' if the template does not load, Nothing is returned and nothing is cached, so the next
          ' read tries again.
          If WebMenuItemType = WebMenuItemType.SpaceTemplatePage Then
            Dim spaceTemplate = WebProjectSpaceTemplate.LoadById(Provider, WebProjectSpaceTemplateId)
            If spaceTemplate Is Nothing Then
              Return Nothing
            End If
            _LinkedWebSite = WebSite.LoadById(Provider, spaceTemplate.PageTemplateId)
          Else
            _LinkedWebSite = WebSite.LoadById(Provider, WebSiteId)
          End If
        End If
        Return _LinkedWebSite
      End Get
      Set
        _LinkedWebSite = Value
      End Set
    End Property

    Public Property DocumentNumber As String
    Public Property DocumentId As Integer
    Public Property DocumentTitle As String
    Public Property Disabled As Boolean
    Public Property UserAndGroupIdsString As String

    ''' <summary>
    ''' A null or empty string means no restriction. Otherwise the string is split on ';' into a
    ''' user segment followed by a group segment, each of the form 'label:ids', and only the text
    ''' after the single ':' is used. For example, 'u:3,7;g:2' with current user 7 returns True on
    ''' the user match before groups are checked; with user 5, membership in group '2' decides.
    ''' </summary>
    Public ReadOnly Property AllowedForCurrentUser As Boolean
      Get
        If String.IsNullOrEmpty(UserAndGroupIdsString) Then
          Return True
        Else
          Dim usersAndGroupsStrings = UserAndGroupIdsString.Split(";")
          Dim allowedUserIds As New GartaNiaObjectList(Of Integer)
          Dim allowedGroupIds As New GartaNiaObjectList(Of Integer)
          Try
            ' A segment with no ':', more than one ':', or nothing after the ':' is skipped rather
            ' than rejected.
            If usersAndGroupsStrings(0) IsNot Nothing AndAlso usersAndGroupsStrings(0).Split(":").Count = 2 AndAlso Not String.IsNullOrEmpty(usersAndGroupsStrings(0).Split(":")(1)) Then
              For Each itm In usersAndGroupsStrings(0).Split(":")(1).Split(",")
                If Not String.IsNullOrEmpty(itm) Then
                  ' CInt throws on a non-numeric id; that failure, like any other here, reaches
                  ' the catch, which denies access.
                  If CInt(itm) = Provider.UserId Then
                    Return True
                  End If
                End If
              Next
            End If
            If usersAndGroupsStrings(1) IsNot Nothing AndAlso usersAndGroupsStrings(1).Split(":").Count = 2 AndAlso Not String.IsNullOrEmpty(usersAndGroupsStrings(1).Split(":")(1)) Then
              Dim groupIdsString = usersAndGroupsStrings(1).Split(":")(1)
              ' The comma-separated group id text is passed on unchanged; the membership test
              ' itself is done by Group.CheckUserIsGroupsMember.
              If Group.CheckUserIsGroupsMember(Provider, Provider.UserId, groupIdsString) Then
                Return True
              End If
            End If
          Catch ex As Exception
            Return False
          End Try
          Return False
        End If
      End Get
    End Property

    Private _SubItems As List(Of WebMenuItem)

    ''' <summary>
    ''' The getter replaces a missing list with a new empty one, even after Nothing has been
    ''' assigned, so ToXml and callers can iterate and Add without null checks.
    ''' </summary>
    Public Property SubItems As List(Of WebMenuItem)
      Get
        If _SubItems Is Nothing Then
          _SubItems = New List(Of WebMenuItem)
        End If
        Return _SubItems
      End Get
      Set
        _SubItems = Value
      End Set
    End Property

    ''' <summary>
    ''' Defaults to 1 for items built in code, but FromXml and FromXmlString give the root 0 and
    ''' each nested level one more.
    ''' </summary>
    Public Property Level As Integer = 1
    Public Property WebMenuDesign As WebMenuDesign
    Public Property OpenInNewWindow As Boolean

    Public Property IsFirstItem As Boolean = False
    Public Property IsLastItem As Boolean = False
    Public Property ActiveItem As Boolean = False
    Public Property HoverItem As Boolean = False

    ''' <summary>
    ''' Set only by FromXml when it attaches children; ToXml does not write it, so the back link
    ''' exists only on trees read from XML or linked by callers.
    ''' </summary>
    Public Property ParentMenuItem As WebMenuItem

    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Writes this item's attributes onto the element returned by the base ToXml, then serializes
    ''' each subitem with that element as its parent, so the XML nests the same way as the SubItems
    ''' tree. Level and ParentMenuItem are not written; FromXml rebuilds both from the nesting.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim element = MyBase.ToXml(parentElement)
      SetAttribute(element, "webMenuItemId", WebMenuItemId)
      SetAttribute(element, "name", Name)
      SetAttribute(element, "webMenuItemType", WebMenuItemType)
      SetAttribute(element, "url", Url)
      SetAttribute(element, "webSiteId", WebSiteId)
      SetAttribute(element, "webProjectSpaceTemplateId", WebProjectSpaceTemplateId)
      SetAttribute(element, "documentNumber", DocumentNumber)
      SetAttribute(element, "documentId", DocumentId)
      SetAttribute(element, "documentTitle", DocumentTitle)
      SetAttribute(element, "disabled", Disabled)
      SetAttribute(element, "openInNewWindow", OpenInNewWindow)
      SetAttribute(element, "userAndGroupIdsString", UserAndGroupIdsString)
      For Each subItem In SubItems
        subItem.ToXml(element)
      Next
      Return element
    End Function

    ''' <summary>
    ''' Serializes under a temporary 'object' wrapper element and returns the wrapper's InnerXml.
    ''' The string therefore holds this item's markup without the wrapper, with the item as its
    ''' first node, which is the form FromXmlString reads.
    ''' </summary>
    Public Function ToXmlCorrect() As String
      Dim xmlDoc = New XmlDocument()
      Dim objectElement = xmlDoc.CreateElement("object")
      xmlDoc.AppendChild(objectElement)
      Me.ToXml(objectElement)
      Return xmlDoc.FirstChild.InnerXml
    End Function

    ''' <summary>
    ''' The element name must equal the class name, and webMenuItemType must name a WebMenuItemType
    ''' member (matched ignoring case), or Enum.Parse throws. Empty optional numeric attributes fall
    ''' back to 0 and empty flags to False. A missing userAndGroupIdsString becomes an empty string,
    ''' which AllowedForCurrentUser treats as unrestricted.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement, level As Integer) As WebMenuItem

      If currentElement.Name <> GetType(WebMenuItem).Name Then
        Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(WebMenuItem).Name}. Was {currentElement.Name}.")
      End If

      Dim parent = New WebMenuItem(provider)
      With parent
        .WebMenuItemId = GetInteger(currentElement, "webMenuItemId")
        .Name = GetString(currentElement, "name")
        .WebMenuItemType = [Enum].Parse(GetType(WebMenuItemType), GetString(currentElement, "webMenuItemType"), True)
        .Url = GetString(currentElement, "url")
        .WebSiteId = If(String.IsNullOrEmpty(GetString(currentElement, "webSiteId")), 0, GetInteger(currentElement, "webSiteId"))
        .WebProjectSpaceTemplateId = If(String.IsNullOrEmpty(GetString(currentElement, "webProjectSpaceTemplateId")), 0, GetInteger(currentElement, "webProjectSpaceTemplateId"))
        .DocumentNumber = GetString(currentElement, "documentNumber")
        .DocumentId = If(String.IsNullOrEmpty(GetString(currentElement, "documentId")), 0, GetInteger(currentElement, "documentId"))
        .DocumentTitle = GetString(currentElement, "documentTitle")
        .Disabled = Not String.IsNullOrEmpty(GetString(currentElement, "disabled")) AndAlso GetBoolean(currentElement, "disabled")
        .OpenInNewWindow = Not String.IsNullOrEmpty(GetString(currentElement, "openInNewWindow")) AndAlso GetBoolean(currentElement, "openInNewWindow")
        .UserAndGroupIdsString = If(String.IsNullOrEmpty(GetString(currentElement, "userAndGroupIdsString")), "", GetString(currentElement, "userAndGroupIdsString"))
        .Level = level

        ' Each child node is cast to XmlElement, so only element children are expected. Each one
        ' is parsed a level deeper and linked back to this item before it is added.
        For Each element As XmlElement In currentElement.ChildNodes
          Dim child = WebMenuItem.Create(provider)
          child = FromXml(provider, element, level + 1)
          child.ParentMenuItem = parent
          .SubItems.Add(child)
        Next
      End With
      Return parent
    End Function

    ''' <summary>
    ''' Reads the first child of parentElement as a root item at level 0. Returns Nothing when there
    ''' are no children or the first child is not an element, such as a text node.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, parentElement As XmlElement, name As String) As WebMenuItem
      If parentElement.HasChildNodes Then
        Dim firstElement = TryCast(parentElement.FirstChild, XmlElement)
        If firstElement IsNot Nothing Then
          Return FromXml(provider, firstElement, 0)
        End If
      End If
      Return Nothing
    End Function

    ''' <summary>
    ''' A null or empty string yields a fresh item with default values and no subitems, not an
    ''' error. Otherwise the document's first node must be the WebMenuItem element, as ToXmlCorrect
    ''' produces it, and it is read at level 0.
    ''' </summary>
    Public Shared Function FromXmlString(provider As Provider, xml As String) As WebMenuItem
      If String.IsNullOrEmpty(xml) Then
        Return Create(provider)
      Else
        Dim xmlDoc = New XmlDocument()
        xmlDoc.LoadXml(xml)
        Return FromXml(provider, TryCast(xmlDoc.FirstChild, XmlElement), 0)
      End If
    End Function

  End Class
End Namespace
