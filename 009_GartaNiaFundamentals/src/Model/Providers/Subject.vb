' Abstract contract for subjects: save, load all or by id, match by text, delete, an in-use test,
' a name check, and save or load the set of subjects attached to a record in a given table. The
' base supplies the constructor, a fixed NodeType and XML parsing through Subject.FromXml.
Imports System.Xml

Namespace Model.Providers
  Public MustInherit Class Subject
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Subject)

    Public MustOverride Function Save(ByVal subject As GartaNia.Fundamentals.Model.Subject) As Integer
    Public MustOverride Function LoadAll(ByVal loadOnlyAllowed As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subject)
    Public MustOverride Function LoadById(ByVal subjectId As Integer) As GartaNia.Fundamentals.Model.Subject
    Public MustOverride Function LoadMatching(ByVal matchSubject As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subject)
    Public MustOverride Sub Delete(ByVal subjectId As Integer)
    ''' <summary>
    ''' The subject ids come as one String, so caller and implementation must agree on its format.
    ''' LoadSubjectListForObject reads back full Subject objects for the same recordId and tableId.
    ''' </summary>
    Public MustOverride Sub SaveSubjectListForObject(ByVal recordId As Integer, ByVal tableId As Enums.TableId, ByVal subjectIdList As String)
    Public MustOverride Function LoadSubjectListForObject(ByVal recordId As Integer, ByVal tableId As Enums.TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subject)
    Public MustOverride Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean
    Public MustOverride Function InUse(ByVal subjectId As Integer) As Boolean

    Public Overrides ReadOnly Property NodeType() As Enums.NodeType
      Get
        Return GartaNia.Fundamentals.Enums.NodeType.Subject
      End Get
    End Property

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
    Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Subject
      Return GartaNia.Fundamentals.Model.Subject.FromXml(Provider, currentElement)
    End Function
  End Class
End Namespace
