' Abstract provider for the response types offered by document flow types. Back ends implement
' loading per flow type and loading all, saving one or many, and deleting by response id or by a
' whole flow type. The XML mapping and the reported node type are fixed here.
Option Strict On

Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers

    Public MustInherit Class DocumentFlowResponseType
        Inherits ProviderBase(Of Model.DocumentFlowResponseType)

#Region "Contructor and Singleton"

        ''' <summary>
        ''' Base constructor of data provider.
        ''' </summary>
        ''' <param name="provider">Defines data provider.</param>
        ''' <remarks>
        ''' Has to be called by inherited child class.
        ''' </remarks>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentFlowResponseType
            Return Model.DocumentFlowResponseType.FromXml(Provider, currentElement)
        End Function

        Public Overrides ReadOnly Property NodeType As NodeType
            Get
                ' The node type is a constant, so every subclass reports the same value whatever
                ' data it serves.
                Return NodeType.DocumentFlowResponseType
            End Get
        End Property

#End Region

#Region "Methods"

        Public MustOverride Function LoadByDocumentFlowTypeId(documentFlowTypeId As Integer) As GartaNiaObjectList(Of Model.DocumentFlowResponseType)

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.DocumentFlowResponseType)

        Public MustOverride Sub Delete(responseId As Integer)

        Public MustOverride Function Save(documentFlowResponseType As Model.DocumentFlowResponseType) As Integer

        ''' <summary>
        ''' SaveAll takes the whole list and reports success as a single Boolean, so from the result
        ''' alone a caller cannot tell which item failed.
        ''' </summary>
        Public MustOverride Function SaveAll(documentFlowResponseTypeList As GartaNiaObjectList(Of Model.DocumentFlowResponseType)) As Boolean

        Public MustOverride Sub DeleteByDocumentFlowTypeId(documentFlowTypeId As Integer)

#End Region

    End Class

End Namespace
