' Abstract provider for document types. Implementations load single types, lists by flow type, all
' types or only allowed types, types with mail settings, archivable types, the agenda item type,
' and registration types for a file type. They also provide usage, name, save and delete
' operations, while this base fixes the XML mapping and node type.
Option Strict On

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Nodes

Namespace Model.Providers

    Public MustInherit Class DocumentType
        Inherits ProviderBase(Of Model.DocumentType)

#Region "Constructor"

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentType
            Return Model.DocumentType.FromXml(Provider, currentElement)
        End Function

        Public Overrides ReadOnly Property NodeType As NodeType
            Get
                Return NodeType.DocumentType
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' The default of True for loadRelatedStatuses is compiled into each calling site, so
        ''' changing it here only affects callers once they are rebuilt.
        ''' </summary>
        Public MustOverride Function LoadByDocumentTypeId(documentTypeId As Integer, Optional loadRelatedStatuses As Boolean = True) As Model.DocumentType

        Public MustOverride Function LoadByDocumentFlowTypeId(documentFlowTypeId As Integer) As GartaNiaObjectList(Of Model.DocumentType)

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.DocumentType)

        ''' <summary>
        ''' LoadAllAllowed uses the same True default for its own optional flag, with the same
        ''' rebuild rule.
        ''' </summary>
        Public MustOverride Function LoadAllAllowed(Optional loadDocumentStatuses As Boolean = True) As GartaNiaObjectList(Of Model.DocumentType)

        Public MustOverride Function InUse(documentTypeId As Integer) As Boolean

        Public MustOverride Sub Delete(documentTypeId As Integer)

        Public MustOverride Function Save(documentType As Model.DocumentType) As Integer

        Public MustOverride Function CheckName(id As Integer, name As String) As Boolean

        Public MustOverride Function LoadWithMailList() As GartaNiaObjectList(Of Model.DocumentType)

        Public MustOverride Function LoadWithDailyMail() As GartaNiaObjectList(Of Model.DocumentType)

        ''' <summary>
        ''' Only those types can be displayed whose default storer is a CPR type file.
        ''' </summary>
        Public MustOverride Function LoadAllForArchiving() As GartaNiaObjectList(Of Model.DocumentType)

        Public MustOverride Function LoadAgendaItemType() As Model.DocumentType

        ''' <summary>
        ''' checkPermissions has no default, so every caller must pass it explicitly along with the
        ''' file type id.
        ''' </summary>
        Public MustOverride Function LoadDocumentRegistrationTypesByFileTypeId(fileTypeId As Integer, checkPermissions As Boolean) As GartaNiaObjectList(Of Model.DocumentType)

#End Region

    End Class

End Namespace
