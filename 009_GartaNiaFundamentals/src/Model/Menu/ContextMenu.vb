' Models one context-menu entry and its child entries, and provides the static entry points that
' build, load and serialize such entries. Instances come from the Create overloads,
' CreateAsDelimiter or FromXml, because the constructor is Friend. Every Create overload with
' extra arguments starts from the single-argument Create, which rejects a null provider, and then
' assigns fields on the new object. LoadContextMenu and GetToolStrip check the provider and hand
' the work to provider.ContextMenu. ToXml writes each property as an attribute and nests the
' children under "children". FromXml reads them back and treats several attributes as optional, so
' a missing attribute leaves the constructor default in place.
Imports System.IO
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Menu

  ''' <summary>
  ''' The debugger shows only Label and Job, which is usually enough to tell entries apart while
  ''' stepping through a menu tree.
  ''' </summary>
  <System.Diagnostics.DebuggerDisplay("Label = {Label}, Job = {Job}")>
  Public Class ContextMenu
    Inherits GartaNiaObject

    ''' <summary>
    ''' The ActionId property is a plain Integer and this class never converts between it and this
    ''' enum.
    ''' </summary>
    Public Enum ActionIdType
      NoAction
      ObjectWasDeletedPermanently
      ObjectWasDeletedToRecycleBin
      HasAnyPermissions
    End Enum

    ''' <summary>
    ''' The Create overloads consume this value. Yes sets BeginGroup to True and No sets it to
    ''' False.
    ''' </summary>
    Public Enum ShowDividerAboveType
      No
      Yes
    End Enum

    ''' <summary>
    ''' Two Create overloads still accept this value and map Yes to DefaultItem = True. Callers that
    ''' pass it receive the compiler's obsolete warning.
    ''' </summary>
    <Obsolete("Don't use it")>
    Public Enum IsDefaultItemType
      No
      Yes
    End Enum

    'Context menus only support one level of sub items, adding another level causes the menu to pop up to the upper left of the top level menu

    Public Label As String
    ''' <summary>
    ''' This is a public field rather than a property. It is serialized as an integer under the
    ''' attribute "job".
    ''' </summary>
    Public Job As Job

    Private _Children As GartaNiaObjectList(Of ContextMenu)
    ''' <summary>
    ''' The getter creates an empty list on first access, so it never returns Nothing. If Nothing is
    ''' assigned through the setter, the next read replaces it with a fresh empty list.
    ''' </summary>
    Public Property Children As GartaNiaObjectList(Of ContextMenu)
      Get
        If (_Children Is Nothing) Then
          _Children = New GartaNiaObjectList(Of ContextMenu)()
        End If
        Return _Children
      End Get
      Set(ByVal value As GartaNiaObjectList(Of ContextMenu))
        _Children = value
      End Set
    End Property

    Private _Image As Images
    Public Property Image As Images
      Get
        Return _Image
      End Get
      Set(ByVal value As Images)
        _Image = value
      End Set
    End Property

    Private _DefaultItem As Boolean
    Public Property DefaultItem As Boolean
      Get
        Return _DefaultItem
      End Get
      Set(ByVal value As Boolean)
        _DefaultItem = value
      End Set
    End Property

    Private _BeginGroup As Boolean
    ''' <summary>
    ''' Serialized under the attribute name "isDivider", not "beginGroup". FromXml reads the same
    ''' name back.
    ''' </summary>
    Public Property BeginGroup As Boolean
      Get
        Return _BeginGroup
      End Get
      Set(ByVal value As Boolean)
        _BeginGroup = value
      End Set
    End Property

    Private _ActionId As Integer
    ''' <summary>
    ''' Defaults to 0 unless it is set through the Create overload that takes actionId or read from
    ''' XML.
    ''' </summary>
    Public Property ActionId As Integer
      Get
        Return _ActionId
      End Get
      Set(ByVal value As Integer)
        _ActionId = value
      End Set
    End Property

    Private _Enabled As Boolean
    ''' <summary>
    ''' The constructor sets this to True, so every new entry is enabled unless a caller or the XML
    ''' turns it off.
    ''' </summary>
    Public Property Enabled As Boolean
      Get
        Return _Enabled
      End Get
      Set(ByVal value As Boolean)
        _Enabled = value
      End Set
    End Property

    Private _UserDefinedTag As String
    Public Property UserDefinedTag As String
      Get
        Return _UserDefinedTag
      End Get
      Set(ByVal value As String)
        _UserDefinedTag = value
      End Set
    End Property

    Private _ShowAsDelimiter As Boolean
    ''' <summary>
    ''' CreateAsDelimiter sets this flag and leaves the other fields at their defaults.
    ''' </summary>
    Public Property ShowAsDelimiter As Boolean
      Get
        Return _ShowAsDelimiter
      End Get
      Set(ByVal value As Boolean)
        _ShowAsDelimiter = value
      End Set
    End Property

    Private _ShowIconInGreyTone As Boolean
    Public Property ShowIconInGreyTone As Boolean
      Get
        Return _ShowIconInGreyTone
      End Get
      Set(ByVal value As Boolean)
        _ShowIconInGreyTone = value
      End Set
    End Property

    Private _HotKey As Keys
    ''' <summary>
    ''' Stored as System.Windows.Forms-style Keys and serialized as its integer value. FromXml casts
    ''' that value back without range checking.
    ''' </summary>
    Public Property HotKey As Keys
      Get
        Return _HotKey
      End Get
      Set(ByVal value As Keys)
        _HotKey = value
      End Set
    End Property

    Private _DocumentExtension As String
    Public Property DocumentExtension As String
      Get
        Return _DocumentExtension
      End Get
      Set(ByVal value As String)
        _DocumentExtension = value
      End Set
    End Property

    ''' <summary>
    ''' Setting Enabled here gives the factories and FromXml a shared starting point. FromXml keeps
    ''' True when the "enabled" attribute is absent.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
      Enabled = True
    End Sub

    ''' <summary>
    ''' The resulting entry has a Nothing Label, a default Job and Image, and Enabled = True. Only
    ''' the ShowAsDelimiter flag distinguishes it.
    ''' </summary>
    Public Shared Function CreateAsDelimiter(ByVal provider As Provider) As ContextMenu
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If

      Dim newContextMenu As New ContextMenu(provider)
      newContextMenu.ShowAsDelimiter = True

      Return newContextMenu
    End Function

    ''' <summary>
    ''' Creates a new instance of the ContextMenu class. You can set the properties afterward.
    ''' </summary>
    ''' <param name="provider">The provider.</param>
    ''' <returns>a new instance of the ContextMenu class.</returns>
    Public Shared Function Create(ByVal provider As Provider) As ContextMenu
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If

      Return New ContextMenu(provider)
    End Function

    ''' <summary>
    ''' Overloads that take divider or default-item flags build on this one. ActionId stays 0 and
    ''' Enabled stays True because this overload does not assign them.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider, ByRef label As String, ByVal job As Job, ByVal image As Images,
                                  Optional ByVal userDefinedTag As String = "", Optional ByVal showIconInGreyTone As Boolean = False,
                                  Optional ByVal documentExtension As String = "") As ContextMenu
      Dim newContextMenu As ContextMenu = ContextMenu.Create(provider)

      newContextMenu.Label = label
      newContextMenu.Job = job
      newContextMenu.Image = image
      newContextMenu.UserDefinedTag = userDefinedTag
      newContextMenu.ShowIconInGreyTone = showIconInGreyTone
      newContextMenu.DocumentExtension = documentExtension

      Return newContextMenu
    End Function

    ''' <summary>
    ''' This is the only overload that sets ActionId and Enabled. Passing enabled = False produces a
    ''' greyed-out entry, while the other overloads always leave it enabled.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider, ByRef label As String, ByVal job As Job, ByVal image As Images,
                                 ByVal actionId As Integer, Optional ByVal UserDefinedTag As String = "", Optional ByVal showIconInGreyTone As Boolean = False,
                                 Optional ByVal enabled As Boolean = True, Optional ByVal documentExtension As String = "") As ContextMenu
      Dim newContextMenu As ContextMenu = ContextMenu.Create(provider)

      newContextMenu.Label = label
      newContextMenu.Job = job
      newContextMenu.Image = image
      newContextMenu.ActionId = actionId
      newContextMenu.UserDefinedTag = UserDefinedTag
      newContextMenu.ShowIconInGreyTone = showIconInGreyTone
      newContextMenu.Enabled = enabled
      newContextMenu.DocumentExtension = documentExtension

      Return newContextMenu
    End Function

    Public Shared Function Create(ByVal provider As Provider, ByRef label As String, ByVal job As Job, ByVal image As Images,
                                  ByVal showDividerAbove As ShowDividerAboveType,
                                  Optional ByVal UserDefinedTag As String = "", Optional ByVal showIconInGreyTone As Boolean = False) As ContextMenu

      ' This overload reuses the overload with label, job and image, so DocumentExtension keeps
      ' its empty-string default.
      Dim newContextMenu As ContextMenu = ContextMenu.Create(provider, label, job, image, UserDefinedTag, showIconInGreyTone)

      ' In VB the first = assigns and the second compares. For example, ShowDividerAboveType.Yes
      ' gives BeginGroup = True and No gives False.
      newContextMenu.BeginGroup = showDividerAbove = ShowDividerAboveType.Yes
      Return newContextMenu
    End Function

    Public Shared Function Create(ByVal provider As Provider, ByRef label As String, ByVal job As Job, ByVal image As Images,
                                  ByVal showDividerAbove As ShowDividerAboveType, ByVal isDefaultItem As IsDefaultItemType,
                                  Optional ByVal UserDefinedTag As String = "", Optional ByVal showIconInGreyTone As Boolean = False) As ContextMenu

      Dim newContextMenu As ContextMenu = ContextMenu.Create(provider, label, job, image, UserDefinedTag, showIconInGreyTone)

      newContextMenu.BeginGroup = showDividerAbove = ShowDividerAboveType.Yes
      ' Same pattern as BeginGroup: only IsDefaultItemType.Yes yields True.
      newContextMenu.DefaultItem = isDefaultItem = IsDefaultItemType.Yes

      Return newContextMenu
    End Function

    Public Shared Function Create(ByVal provider As Provider, ByRef label As String, ByVal job As Job, ByVal image As Images,
                                  ByVal isDefaultItem As IsDefaultItemType, Optional ByVal UserDefinedTag As String = "",
                                  Optional ByVal showIconInGreyTone As Boolean = False) As ContextMenu
      Dim newContextMenu As ContextMenu = ContextMenu.Create(provider, label, job, image, UserDefinedTag, showIconInGreyTone)

      newContextMenu.DefaultItem = isDefaultItem = IsDefaultItemType.Yes

      Return newContextMenu
    End Function

    ''' <summary>
    ''' Every argument after the provider is forwarded unchanged. parentNodeType defaults to the
    ''' NodeType value 0 when it is omitted.
    ''' </summary>
    Public Shared Function LoadContextMenu(ByVal provider As Provider, ByVal nodeType As NodeType, ByVal recordId As Integer,
                              ByVal treeType As TreeType, ByVal parentId As Integer, ByVal multipleSelectionIdList As String,
                              Optional ByVal isSelectionPublished As Boolean = False, Optional ByVal explorerIsFavouriteFolder As Boolean = False,
                              Optional ByVal explorerIsAttachment As Boolean = False, Optional ByVal isHierarchyItemExplorer As Boolean = False,
                              Optional ByVal isOfflineNode As Boolean = False, Optional ByVal isSearchModeBarVisible As Boolean = False,
                              Optional ByVal tag As String = "", Optional ByVal parentNodeType As NodeType = 0) As GartaNiaObjectList(Of ContextMenu)
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If

      Return provider.ContextMenu.LoadContextMenu(nodeType, recordId, treeType, parentId, multipleSelectionIdList, isSelectionPublished, explorerIsFavouriteFolder, explorerIsAttachment, isHierarchyItemExplorer, isOfflineNode, isSearchModeBarVisible, tag, parentNodeType)
    End Function

    ''' <summary>
    ''' The return type comes from the Objects.Menu namespace, not from the ToolStrip class in
    ''' Model.Menu.
    ''' </summary>
    Public Shared Function GetToolStrip(provider As Provider, context As Enums.Menu.ToolStrip.ToolStripContext, recordId As Integer) As Objects.Menu.ToolStrip
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If
      Return provider.ContextMenu.GetToolStrip(context, recordId)
    End Function

    ''' <summary>
    ''' An entry holds no state that can be fetched again, so reloading leaves it unchanged.
    ''' </summary>
    Public Overrides Sub Reload()
      'Do nothing
    End Sub

#Region "SERIALIZATION"
    ''' <summary>
    ''' The provider is checked before the element. currentElement must not be Nothing, because its
    ''' Name is read right away.
    ''' </summary>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As ContextMenu
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If

      ' The element's tag must equal the class name "ContextMenu". Any other tag raises an
      ' ArgumentException that reports both the expected and the actual name.
      If (currentElement.Name <> GetType(ContextMenu).Name) Then
        Throw (New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(ContextMenu).Name}. Was {currentElement.Name}."))
      End If

      Dim contextMenu As ContextMenu = New ContextMenu(provider)
      With contextMenu
        .Label = GetString(currentElement, "label")
        ' DirectCast from Integer to an enum accepts any number, including values the enum does
        ' not define.
        .Job = DirectCast(GetInteger(currentElement, "job"), Job)
        .Image = DirectCast(GetInteger(currentElement, "image"), Images)
        .BeginGroup = GetBoolean(currentElement, "isDivider")
        .DefaultItem = GetBoolean(currentElement, "defaultItem")
        .ShowAsDelimiter = GetBoolean(currentElement, "showAsDelimiter")
        .ActionId = GetInteger(currentElement, "actionId")
        ' Optional attributes: when an attribute is absent, the property keeps its constructor
        ' default. That default is Nothing for the strings, False for the grey tone, no key for
        ' HotKey and True for Enabled.
        If currentElement.Attributes("UserDefinedTag") IsNot Nothing Then
          .UserDefinedTag = GetString(currentElement, "UserDefinedTag")
        End If
        If currentElement.Attributes("showIconInGreyTone") IsNot Nothing Then
          .ShowIconInGreyTone = GetBoolean(currentElement, "showIconInGreyTone")
        End If
        If currentElement.HasAttribute("hotKey") Then
          .HotKey = DirectCast(GetInteger(currentElement, "hotKey"), Keys)
        End If
        If currentElement.HasAttribute("enabled") Then
          .Enabled = GetBoolean(currentElement, "enabled")
        End If
        If currentElement.Attributes("documentExtension") IsNot Nothing Then
          .DocumentExtension = GetString(currentElement, "documentExtension")
        End If
        ' The Children getter has just created an empty list, so Clear only guarantees that no
        ' earlier items remain before the children from XML are appended.
        .Children.Clear()
        .Children.AddRange(GartaNiaObjectList(Of ContextMenu).FromXml(provider.ContextMenu, currentElement, "children"))
      End With
      Return contextMenu
    End Function

    ''' <summary>
    ''' Every property is written on each call, so FromXml finds all of its attributes when it reads
    ''' this output back.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "label", Label)
      SetAttribute(currentElement, "job", Job)
      SetAttribute(currentElement, "image", Image)
      SetAttribute(currentElement, "isDivider", BeginGroup)
      SetAttribute(currentElement, "defaultItem", DefaultItem)
      SetAttribute(currentElement, "actionId", ActionId)
      SetAttribute(currentElement, "showAsDelimiter", ShowAsDelimiter)
      SetAttribute(currentElement, "UserDefinedTag", UserDefinedTag)
      SetAttribute(currentElement, "showIconInGreyTone", ShowIconInGreyTone)
      ' Cast to Integer so that it matches the GetInteger read and DirectCast in FromXml.
      SetAttribute(currentElement, "hotKey", CType(HotKey, Integer))
      SetAttribute(currentElement, "enabled", Enabled)
      SetAttribute(currentElement, "documentExtension", DocumentExtension)
      ' The Children getter never returns Nothing, so only the count matters. An entry without
      ' children gets no "children" element.
      If Children IsNot Nothing AndAlso Children.Count <> 0 Then
        Children.ToXml(currentElement, "children")
      End If

      Return currentElement
    End Function

#End Region

  End Class

End Namespace
