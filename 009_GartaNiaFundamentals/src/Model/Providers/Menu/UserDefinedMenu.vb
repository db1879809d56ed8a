' Abstract provider for user-defined menus. XML elements become menu models through the model's
' FromXml. Subclasses implement persistence, lookups by id, by type, or by type id plus node type
' and style, usage and name checks, tag substitution, and access to a single global menu.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Menu
Imports System.Xml

Namespace Model.Providers.Menu

  Public MustInherit Class UserDefinedMenu
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Menu.UserDefinedMenu)

#Region " Constructor(s) "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Menu.UserDefinedMenu
      Return GartaNia.Fundamentals.Model.Menu.UserDefinedMenu.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    Public MustOverride Function Save(userDefinedMenu As GartaNia.Fundamentals.Model.Menu.UserDefinedMenu) As Integer
    Public MustOverride Function InUse(userDefinedMenuId As Integer) As Boolean
    Public MustOverride Function LoadById(userDefinedMenuId As Integer) As GartaNia.Fundamentals.Model.Menu.UserDefinedMenu
    Public MustOverride Function LoadByType(type As UserDefinedMenuType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Menu.UserDefinedMenu)
    Public MustOverride Sub Delete(userDefinedMenuId As Integer)
    ''' <summary>
    ''' Looks up one menu by three values together: a type id, a NodeType and a
    ''' UserDefinedMenuStyle.
    ''' </summary>
    Public MustOverride Function LoadByTypeIdAndType(typeId As Integer, nodeType As NodeType, menuStyle As UserDefinedMenuStyle) As GartaNia.Fundamentals.Model.Menu.UserDefinedMenu
    Public MustOverride Function CheckName(id As Integer, name As String) As Boolean
    ''' <summary>
    ''' Returns a new String built from the input and the record given by node type and id. The tag
    ''' syntax is defined by the implementation.
    ''' </summary>
    Public MustOverride Function ReplaceTagsWithCustomDataValues(stringWithTags As String, nodeType As NodeType, id As Integer) As String
    ''' <summary>
    ''' Boolean existence check paired with LoadGlobalMenu, which returns the menu object itself.
    ''' </summary>
    Public MustOverride Function GlobalMenuExists() As Boolean
    Public MustOverride Function LoadGlobalMenu() As GartaNia.Fundamentals.Model.Menu.UserDefinedMenu

  End Class

End Namespace
