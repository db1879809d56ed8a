' Abstract shortcut provider: FromXml builds shortcuts through the model's FromXml with Provider.
' Derived classes create, find, move and delete shortcuts addressed by a node (id and NodeType)
' and a record (id and TableId).
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Shortcut

Namespace Model.Providers.Shortcut

   Public MustInherit Class Shortcut
      Inherits ProviderBase(Of Model.Shortcut.Shortcut)

      Public Sub New(ByVal provider As Provider)
         MyBase.New(provider)
      End Sub

      Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Shortcut.Shortcut
         Return Model.Shortcut.Shortcut.FromXml(Provider, currentElement)
      End Function

      Public MustOverride Sub Delete(ByVal shortCutId As Integer)

      Public MustOverride Function Save(ByVal shortCut As Model.Shortcut.Shortcut) As Integer

      ''' <summary>
      ''' Takes the record ids as one string and returns a ResultCretingShortcuts value; the ByRef
      ''' notCreatedRecordIdList carries a string back to the caller as well.
      ''' </summary>
      Public MustOverride Function SaveMultiple(ByVal destNodeType As NodeType, ByVal destNodeId As Integer, ByVal tableId As TableId, ByVal recordIdList As String, ByRef notCreatedRecordIdList As String) As Model.Shortcut.Shortcut.ResultCretingShortcuts

      ''' <summary>
      ''' Exists is overloaded: one form takes a whole Shortcut, and the other takes the same four
      ''' values LoadShortCutId uses, namely node id, NodeType, record id and TableId.
      ''' </summary>
      Public MustOverride Function Exists(ByVal shortCut As Model.Shortcut.Shortcut) As Boolean

      Public MustOverride Function Exists(ByVal nodeId As Integer, ByVal nodeType As NodeType, ByVal recordId As Integer, ByVal tableId As TableId) As Boolean

      Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.Shortcut.Shortcut)

      Public MustOverride Function LoadByParent(ByVal tableId As TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of Model.Shortcut.Shortcut)

      Public MustOverride Function LoadById(ByVal shortCutId As Integer) As Model.Shortcut.Shortcut

      Public MustOverride Function LoadByNode(ByVal Id As Integer, ByVal nodeType As NodeType, ByVal parentId As Integer) As Model.Shortcut.Shortcut

      Public MustOverride Sub Move(ByVal shortCutId As Integer, ByVal moveToId As Integer, moveToNodeType As NodeType)

      Public MustOverride Function LoadShortCutId(ByVal nodeId As Integer, ByVal nodeType As NodeType, ByVal recordId As Integer, ByVal tableId As TableId) As Integer

      ''' <summary>
      ''' Deletes by a list of NodeBase objects rather than by ids.
      ''' </summary>
      Public MustOverride Sub DeleteByNodeList(ByVal nodeList As GartaNiaObjectList(Of NodeBase))

      Public MustOverride Function LoadAllByParent(ByVal nodeId As Integer, ByVal nodeType As NodeType) As GartaNiaObjectList(Of Model.Shortcut.Shortcut)

   End Class

End Namespace
