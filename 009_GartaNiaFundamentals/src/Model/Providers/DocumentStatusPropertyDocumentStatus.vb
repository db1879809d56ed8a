' Abstract provider for the links between status properties and document statuses, with each link
' addressed by a property id and a status id. Implementations load links by status, by property or
' all together, save or delete one pair, and replace the list for one status. They also check
' whether a property is used by a status other than the given one.
Option Strict On

Imports GartaNia.Fundamentals.Enums
Namespace Model.Providers

    Public MustInherit Class DocumentStatusPropertyDocumentStatus
        Inherits ProviderBase(Of Model.DocumentStatusPropertyDocumentStatus)

#Region "Constructor"

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentStatusPropertyDocumentStatus
            Return Model.DocumentStatusPropertyDocumentStatus.FromXml(Provider, currentElement)
        End Function

        Public Overrides ReadOnly Property NodeType As NodeType
            Get
                Return NodeType.DocumentStatusPropertyDocumentStatus
            End Get
        End Property

#End Region

#Region "Methods"

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)

        Public MustOverride Function LoadByDocumentStatus(documentStatus As Model.DocumentStatus) As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)

        ''' <summary>
        ''' Save and Delete take the property id as an Integer, while InUseByOtherDocumentStatus and
        ''' LoadByDocumentStatusPropertyId take the Enums.DocumentStatusProperty enum. Passing the
        ''' enum to an Integer parameter widens implicitly. Under Option Strict On, a caller holding
        ''' an Integer needs CType to call the enum members.
        ''' </summary>
        Public MustOverride Sub Save(documentStatusPropertyId As Integer, documentStatusId As Integer)

        Public MustOverride Sub SaveListByDocumentStatus(documentStatusId As Integer, documentStatusPropertyDocumentStatusList As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus))

        Public MustOverride Sub Delete(documentStatusPropertyId As Integer, documentStatusId As Integer)

        Public MustOverride Function InUseByOtherDocumentStatus(documentStatusPropertyId As Enums.DocumentStatusProperty, documentStatusId As Integer) As Boolean

        Public MustOverride Function LoadByDocumentStatusPropertyId(documentStatusPropertyId As Enums.DocumentStatusProperty) As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)

#End Region

    End Class

End Namespace
