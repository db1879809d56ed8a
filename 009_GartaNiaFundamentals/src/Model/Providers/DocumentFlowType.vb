' Abstract provider for document flow types. Implementations load one type or all of them, check
' usage, name uniqueness and deletability, save and delete, and copy a type under a new name. XML
' parsing and the node type value come from this base, so they stay identical across storage back
' ends.
Option Strict On

Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers

    Public MustInherit Class DocumentFlowType
        Inherits ProviderBase(Of Model.DocumentFlowType)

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

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentFlowType
            Return Model.DocumentFlowType.FromXml(Provider, currentElement)
        End Function

        Public Overrides ReadOnly Property NodeType As NodeType
            Get
                Return NodeType.DocumentFlowType
            End Get
        End Property

#End Region

#Region "Methods"

        Public MustOverride Function LoadByDocumentFlowTypeId(documentFlowTypeId As Integer) As Model.DocumentFlowType

        ''' <summary>
        ''' The loadOnlyAllowed flag has no default, so every caller must choose explicitly which
        ''' list it wants.
        ''' </summary>
        Public MustOverride Function LoadAll(loadOnlyAllowed As Boolean) As GartaNiaObjectList(Of Model.DocumentFlowType)

        Public MustOverride Function InUse(documentFlowTypeId As Integer) As Boolean

        Public MustOverride Sub Delete(documentFlowTypeId As Integer)

        Public MustOverride Function Save(documentFlowType As Model.DocumentFlowType) As Integer

        Public MustOverride Function CheckName(id As Integer, name As String) As Boolean

        ''' <summary>
        ''' Copy returns a Model.DocumentFlowType object rather than an Integer, so a caller gets
        ''' the copy directly from the call.
        ''' </summary>
        Public MustOverride Function Copy(originalDocumentFlowTypeId As Integer, newName As String) As Model.DocumentFlowType

        Public MustOverride Function CanBeDeleted(documentFlowTypeId As Integer) As Boolean

#End Region

    End Class

End Namespace
