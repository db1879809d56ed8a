' Abstract data-access contract for SQLView model objects: load by id, by owning table and record,
' or all, plus save, delete, a name check and a bulk SaveList scoped to a table and record.
' Subclasses implement the MustOverride members, and the base converts XML elements to model
' objects through two parsers on SQLView.
Imports System.Xml

Namespace Model.Providers
  Public MustInherit Class SQLView
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.SQLView)
    Public MustOverride Function LoadById(ByVal sqlViewId As Integer) As GartaNia.Fundamentals.Model.SQLView
    Public MustOverride Function LoadByParent(ByVal tableId As Enums.TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SQLView)
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SQLView)
    Public MustOverride Sub Delete(ByVal sqlViewId As Integer)
    Public MustOverride Function Save(ByVal sqlView As GartaNia.Fundamentals.Model.SQLView) As Integer
    Public MustOverride Function CheckName(ByVal sqlViewId As Integer, ByVal Name As String) As Boolean
    ''' <summary>
    ''' Saves the whole list against one TableId and recordId pair, the same pair LoadByParent takes
    ''' to read it back.
    ''' </summary>
    Public MustOverride Sub SaveList(ByVal sqlViewList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SQLView), ByVal tableId As Enums.TableId, ByVal recordId As Integer)

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
    Public Overrides Function FromXml(ByVal currentElement As XmlElement) _
            As GartaNia.Fundamentals.Model.SQLView
      Return GartaNia.Fundamentals.Model.SQLView.FromXml(Provider, currentElement)
    End Function
    ''' <summary>
    ''' The version string is passed unchanged to SQLView.FromUserFriendlyXml together with the
    ''' Provider.
    ''' </summary>
    Public Overrides Function FromUserFriendlyXml(ByVal currentElement As XmlElement, ByVal version As String) As GartaNia.Fundamentals.Model.SQLView
      Return GartaNia.Fundamentals.Model.SQLView.FromUserFriendlyXml(Me.Provider, currentElement, version)
    End Function
  End Class
End Namespace
