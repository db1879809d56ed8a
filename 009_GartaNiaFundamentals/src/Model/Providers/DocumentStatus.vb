' Abstract provider for document statuses. Implementations load statuses by id, by document type,
' by flow type or all together, check usage and name uniqueness, save and delete, and work out
' which statuses a given document may take. The XML mapping and node type stay fixed in this base.
Option Strict On

Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers

    Public MustInherit Class DocumentStatus
        Inherits ProviderBase(Of Model.DocumentStatus)

#Region "Constructor"

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentStatus
            Return Model.DocumentStatus.FromXml(Provider, currentElement)
        End Function

        Public Overrides ReadOnly Property NodeType As NodeType
            Get
                Return NodeType.DocumentStatus
            End Get
        End Property

#End Region

#Region "Methods"

        Public MustOverride Function LoadById(documentStatusId As Integer) As Model.DocumentStatus

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.DocumentStatus)

        Public MustOverride Function InUse(documentStatusId As Integer) As Boolean

        Public MustOverride Function CheckName(documentStatusId As Integer, status As String) As Boolean

        Public MustOverride Function Save(documentStatus As Model.DocumentStatus) As Integer

        Public MustOverride Sub Delete(documentStatusId As Integer)

        ''' <summary>
        ''' LoadAvailableStatusList receives the whole Model.Document, so an implementation can draw
        ''' on any of its properties, not only an id.
        ''' </summary>
        Public MustOverride Function LoadAvailableStatusList(document As Model.Document) As GartaNiaObjectList(Of Model.DocumentStatus)

        ''' <summary>
        ''' Enums.DocumentStatusProperty is qualified because Model.Providers declares a provider
        ''' class of that name, which would otherwise shadow the imported enum.
        ''' </summary>
        Public MustOverride Sub ResetUniqueStatus(documentStatusPropertyId As Enums.DocumentStatusProperty)

        Public MustOverride Function LoadByDocumentTypeId(documentTypeId As Integer) As GartaNiaObjectList(Of Model.DocumentStatus)

        Public MustOverride Function LoadByDocumentFlowTypeId(documentFlowTypeId As Integer) As GartaNiaObjectList(Of Model.DocumentStatus)

#End Region

    End Class

End Namespace
