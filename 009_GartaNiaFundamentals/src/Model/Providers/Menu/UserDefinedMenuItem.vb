' Abstract provider for items of user-defined menus. It converts XML through the model's FromXml.
' It declares saving, lookup by id, loading the items under a parent menu id, deletion, and
' loading the items that have a hot key.
Imports GartaNia.Fundamentals.Model.Menu
Imports System.Xml

Namespace Model.Providers.Menu

  Public MustInherit Class UserDefinedMenuItem
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Menu.UserDefinedMenuItem)

#Region " Constructor(s) "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Menu.UserDefinedMenuItem
      Return GartaNia.Fundamentals.Model.Menu.UserDefinedMenuItem.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    Public MustOverride Function Save(userDefinedMenuItem As GartaNia.Fundamentals.Model.Menu.UserDefinedMenuItem) As Integer
    Public MustOverride Function LoadById(userDefinedMenuItemId As Integer) As GartaNia.Fundamentals.Model.Menu.UserDefinedMenuItem
    ''' <summary>
    ''' Items are looked up by their parent menu id, so this returns the items of one menu as a
    ''' list.
    ''' </summary>
    Public MustOverride Function LoadByParent(parentMenuId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Menu.UserDefinedMenuItem)
    Public MustOverride Sub Delete(userDefinedMenuItemId As Integer)
    ''' <summary>
    ''' Takes no arguments, so the hot-key list is not limited to one parent menu.
    ''' </summary>
    Public MustOverride Function LoadAllWithHotKey() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Menu.UserDefinedMenuItem)
  End Class

End Namespace
