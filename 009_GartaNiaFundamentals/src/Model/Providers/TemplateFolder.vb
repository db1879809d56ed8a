' Abstract contract for template folders: in-use test, name check, load by id, move, save and
' delete, with XML parsing delegated to TemplateFolder.FromXml.
Namespace Model.Providers
  Public MustInherit Class TemplateFolder
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.TemplateFolder)
    Public MustOverride Function InUse(ByVal templateFolderId As Integer) As Boolean
    ''' <summary>
    ''' Besides the name, takes the parent id and the NodeType of both folder and parent. Its
    ''' parameters omit ByVal, which Visual Basic applies by default.
    ''' </summary>
    Public MustOverride Function CheckName(templateFolderId As Integer, parentId As Integer, nodeType As Enums.NodeType, parentType As Enums.NodeType, name As String) As Boolean
    Public MustOverride Function LoadById(ByVal templateFolderId As Integer) As GartaNia.Fundamentals.Model.TemplateFolder
    Public MustOverride Sub Move(ByVal templateFolderId As Integer, ByVal moveToId As Integer, ByVal moveToNodeType As GartaNia.Fundamentals.Enums.NodeType)
    Public MustOverride Function Save(ByVal templateFolder As GartaNia.Fundamentals.Model.TemplateFolder) As Integer
    Public MustOverride Sub Delete(ByVal templateFolderId As Integer)

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.TemplateFolder
      Return GartaNia.Fundamentals.Model.TemplateFolder.FromXml(Provider, currentElement)
    End Function
  End Class
End Namespace
