' Models a user-defined menu with an id, a type, a title and a list of items. Static wrappers
' check the provider and delegate saving, loading, deleting and queries to
' provider.UserDefinedMenu. The items load lazily through UserDefinedMenuItem.LoadByParent when
' the menu has a positive MenuId. IsListNothing and ListItemsWithoutLoad inspect the backing field
' without triggering that load. Both ToXml forms write items only if they are already present, so
' serializing never loads from the provider. The two FromXml forms assign the backing field
' directly.
Imports System.Drawing
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Menu

  Public Class UserDefinedMenu
    Inherits GartaNiaObject

    ''' <summary>
    ''' DisplayTitle passes this length to GetLabelIfIsLabelCutted.
    ''' </summary>
    Friend Const USERDEFINED_MENU_MAX_LENGTH As Integer = 18 'The max length to display a User Defined Menu

    Private _MenuId As Integer
    Public Property MenuId() As Integer
      Get
        Return _MenuId
      End Get
      Set(ByVal value As Integer)
        _MenuId = value
      End Set
    End Property

    Private _Type As UserDefinedMenuType
    Public Property Type() As UserDefinedMenuType
      Get
        Return _Type
      End Get
      Set(ByVal value As UserDefinedMenuType)
        _Type = value
      End Set
    End Property


    ''' <summary>
    ''' This limit is exposed for callers. The Title setter itself stores a string of any length.
    ''' </summary>
    Public Const Title_MaxLength As Integer = 255
    Private _Title As String
    Public Property Title() As String
      Get
        Return _Title
      End Get
      Set(ByVal value As String)
        _Title = value
      End Set
    End Property

    ''' <summary>
    ''' A Nothing title becomes an empty string. Each &amp; is doubled so that the UI shows it
    ''' literally instead of as a mnemonic prefix, for example "Save &amp; Close" becomes "Save
    ''' &amp;&amp; Close". The current user goes to the label helper when the provider has one,
    ''' otherwise Nothing is passed.
    ''' </summary>
    Public ReadOnly Property DisplayTitle() As String
      Get
        Dim authenticatedUser As GartaNia.Fundamentals.Model.Users.User = Nothing
        If Me.Provider IsNot Nothing AndAlso Me.Provider.CurrentUser IsNot Nothing Then
          authenticatedUser = Me.Provider.CurrentUser
        End If
        Return GartaNia.Fundamentals.Label.GetLabelIfIsLabelCutted(If(_Title, String.Empty).Replace("&", "&&"), UserDefinedMenu.USERDEFINED_MENU_MAX_LENGTH, authenticatedUser)
      End Get
    End Property

    Private _ListItems As GartaNiaObjectList(Of UserDefinedMenuItem)

    ''' <summary>
    ''' This check does not trigger the lazy load in ListItems. It returns True until the items are
    ''' loaded, deserialized or assigned.
    ''' </summary>
    Public Function IsListNothing() As Boolean
      If _ListItems Is Nothing Then
        Return True
      End If
      Return False
    End Function

    ''' <summary>
    ''' A positive MenuId loads the items from the provider once and caches them. A MenuId of 0 gets
    ''' an empty list. A negative MenuId leaves the field Nothing, so the getter returns Nothing. If
    ''' the provider returns Nothing for a positive id, the getter also returns Nothing.
    ''' </summary>
    Public Property ListItems() As GartaNiaObjectList(Of UserDefinedMenuItem)
      Get
        If (_ListItems Is Nothing) AndAlso (MenuId > 0) Then
          _ListItems = UserDefinedMenuItem.LoadByParent(Provider, MenuId)
        End If
        If (_ListItems Is Nothing) AndAlso (MenuId = 0) Then
          _ListItems = New GartaNiaObjectList(Of UserDefinedMenuItem)
        End If
        Return _ListItems
      End Get
      Set(ByVal value As GartaNiaObjectList(Of UserDefinedMenuItem))
        _ListItems = value
      End Set
    End Property

    ''' <summary>
    ''' Returns the field as it stands, without a provider round trip. ToXml relies on the same
    ''' field check.
    ''' </summary>
    Public ReadOnly Property ListItemsWithoutLoad() As GartaNiaObjectList(Of UserDefinedMenuItem)
      Get
        Return _ListItems
      End Get
    End Property

    Public Overrides Sub Reload()
      'Do nothing
    End Sub

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As UserDefinedMenu
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If

      Return New UserDefinedMenu(provider)
    End Function

#Region "SERIALIZATION"
    ''' <summary>
    ''' The element's tag must be "UserDefinedMenu". The items go straight into the backing field,
    ''' so a non-Nothing result is not replaced later by a provider load in the ListItems getter.
    ''' </summary>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As UserDefinedMenu
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If

      If (currentElement.Name <> GetType(UserDefinedMenu).Name) Then
        Throw (New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(UserDefinedMenu).Name, currentElement.Name)))
      End If

      Dim userDefinedMenu As New UserDefinedMenu(provider)

      userDefinedMenu.MenuId = GetInteger(currentElement, "menuid")
      userDefinedMenu.Type = CType(GetInteger(currentElement, "type"), UserDefinedMenuType)
      userDefinedMenu.Title = GetString(currentElement, "title")

      userDefinedMenu._ListItems = GartaNiaObjectList(Of UserDefinedMenuItem).FromXml(provider.UserDefinedMenuItem, currentElement, "listitems")

      Return userDefinedMenu
    End Function


    ''' <summary>
    ''' Scans the direct children of parentElement and returns the first element whose name matches,
    ''' or Nothing when there is none. Unlike the other overload, it does not check the tag against
    ''' the class name. It reads the same attributes as ToXml(parentElement, name) writes.
    ''' </summary>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As XmlElement, ByVal name As String) As UserDefinedMenu
      Dim userDefinedMenu As UserDefinedMenu
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If

      If (parentElement.HasChildNodes = False) Then
        userDefinedMenu = Nothing
        Return userDefinedMenu
      End If
      For Each currentNode As System.Xml.XmlNode In parentElement.ChildNodes
        If (currentNode.Name = name) Then

          ' A node can carry the name without being an element. TryCast skips such nodes and the
          ' scan continues.
          Dim currentElement As XmlElement = TryCast(currentNode, XmlElement)
          If currentElement IsNot Nothing Then
            userDefinedMenu = New UserDefinedMenu(provider)

            userDefinedMenu.MenuId = GetInteger(currentElement, "menuid")
            userDefinedMenu.Type = CType(GetInteger(currentElement, "type"), UserDefinedMenuType)
            userDefinedMenu.Title = GetString(currentElement, "title")

            userDefinedMenu._ListItems = GartaNiaObjectList(Of UserDefinedMenuItem).FromXml(provider.UserDefinedMenuItem, currentElement, "listitems")

            Return userDefinedMenu
          End If
        End If
      Next
      userDefinedMenu = Nothing
      Return userDefinedMenu
    End Function

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "menuid", MenuId)
      SetAttribute(currentElement, "type", Type)
      SetAttribute(currentElement, "title", Title)

      ' The check is on the field, so the getter never loads items here. It also means that a menu
      ' with a negative id, whose list is Nothing, writes no "listitems" element.
      If _ListItems IsNot Nothing Then
        ListItems.ToXml(currentElement, "listitems")
      End If

      Return currentElement
    End Function

    ''' <summary>
    ''' Creates and names its own element instead of calling the base ToXml, so it writes only these
    ''' three attributes and the items. It appends the element to parentElement after filling it.
    ''' </summary>
    Public Overloads Sub ToXml(ByVal parentElement As XmlElement, ByVal name As String)

      Dim currentElement As XmlElement = parentElement.OwnerDocument.CreateElement(name)

      SetAttribute(currentElement, "menuid", MenuId)
      SetAttribute(currentElement, "type", Type)
      SetAttribute(currentElement, "title", Title)

      If _ListItems IsNot Nothing Then
        ListItems.ToXml(currentElement, "listitems")
      End If

      parentElement.AppendChild(currentElement)
    End Sub

#End Region

    ''' <summary>
    ''' Returns whatever Integer provider.UserDefinedMenu.Save produces for the menu.
    ''' </summary>
    Public Shared Function Save(ByVal provider As Provider, ByVal userDefinedMenu As UserDefinedMenu) As Integer
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If
      Return provider.UserDefinedMenu.Save(userDefinedMenu)
    End Function

    ''' <summary>
    ''' An id of 0 returns False before the provider is checked, so a null provider is accepted in
    ''' that case. Negative ids raise ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function InUse(ByVal provider As Provider, ByVal userDefinedMenuId As Integer) As Boolean
      If userDefinedMenuId = 0 Then Return False
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If
      If userDefinedMenuId < 0 Then
        Throw New ArgumentOutOfRangeException("userDefinedMenuId", userDefinedMenuId, "The parameter has the value more 0 ")
      End If

      Return provider.UserDefinedMenu.InUse(userDefinedMenuId)
    End Function

    ''' <summary>
    ''' An id of 0 returns Nothing without touching the provider. Negative ids are passed through
    ''' unchanged.
    ''' </summary>
    Public Shared Function LoadById(ByVal provider As Provider, ByVal userDefinedMenuId As Integer) As UserDefinedMenu
      If userDefinedMenuId = 0 Then Return Nothing
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If

      Return provider.UserDefinedMenu.LoadById(userDefinedMenuId)
    End Function

    ''' <summary>
    ''' Forwards typeId, nodeType and menuStyle to provider.UserDefinedMenu.LoadByTypeIdAndType.
    ''' </summary>
    Public Shared Function LoadByInstanceAndType(ByVal provider As Provider, ByVal typeId As Integer, ByVal nodeType As NodeType, ByVal menuStyle As UserDefinedMenuStyle, Optional ByVal gartaniaObjectTypeId As Integer = 0) As UserDefinedMenu
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If

      Return provider.UserDefinedMenu.LoadByTypeIdAndType(typeId, nodeType, menuStyle)
    End Function

    Public Shared Function LoadByType(ByVal provider As Provider, ByVal type As UserDefinedMenuType) As GartaNiaObjectList(Of UserDefinedMenu)
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If

      Return provider.UserDefinedMenu.LoadByType(type)
    End Function

    Public Overloads Shared Sub Delete(ByVal provider As Provider, ByVal userDefinedMenuId As Integer)
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If
      provider.UserDefinedMenu.Delete(userDefinedMenuId)
    End Sub

    ''' <summary>
    ''' Deletes by this menu's MenuId through the instance's Provider. The object's own fields and
    ''' cached items stay as they were.
    ''' </summary>
    Public Overloads Sub Delete()
      Provider.UserDefinedMenu.Delete(MenuId)
    End Sub


    Public Shared Function CheckName(ByVal provider As Provider, ByVal id As Integer, ByVal name As String) As Boolean
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.UserDefinedMenu.CheckName(id, name)
    End Function

    ''' <summary>
    ''' Unlike the ListItems getter, this reloads without checking for a cached list or the value of
    ''' MenuId. It replaces any list that was set or deserialized before.
    ''' </summary>
    Public Sub InitListItems()
      _ListItems = UserDefinedMenuItem.LoadByParent(Provider, MenuId)
    End Sub

    Public Shared Function ReplaceTagsWithCustomDataValues(ByVal provider As Provider, ByVal stringWithTags As String, ByVal nodeType As NodeType, ByVal id As Integer) As String
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.UserDefinedMenu.ReplaceTagsWithCustomDataValues(stringWithTags, nodeType, id)
    End Function

    'Global/System UserDefined Menu
    Public Shared Function GlobalMenuExists(ByVal provider As Provider) As Boolean
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.UserDefinedMenu.GlobalMenuExists()
    End Function

    Public Shared Function LoadGlobalMenu(ByVal provider As Provider) As UserDefinedMenu
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.UserDefinedMenu.LoadGlobalMenu()
    End Function
    ''' <summary>
    ''' Returns the shortened, &amp;-escaped DisplayTitle, which is the text that list controls show
    ''' for this menu.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return DisplayTitle
    End Function
  End Class

End Namespace
