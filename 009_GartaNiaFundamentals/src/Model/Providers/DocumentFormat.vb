' Abstract provider for document formats. Its members follow the same shape as the extension
' provider: load all or by id, save, delete, a usage check and a name check. The XML mapping and
' node type are fixed in this base.
Option Strict On

Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers

    Public MustInherit Class DocumentFormat
        Inherits ProviderBase(Of Model.DocumentFormat)

#Region "Constructor"

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentFormat
            Return Model.DocumentFormat.FromXml(Provider, currentElement)
        End Function

        Public Overrides ReadOnly Property NodeType As NodeType
            Get
                Return NodeType.DocumentFormat
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' The loadExtensions flag is required, so each caller must state whether the extensions
        ''' should be loaded with the formats.
        ''' </summary>
        Public MustOverride Function LoadAll(loadExtensions As Boolean) As GartaNiaObjectList(Of Model.DocumentFormat)

        Public MustOverride Function LoadById(documentFormatId As Integer) As Model.DocumentFormat

        Public MustOverride Function Save(documentFormat As Model.DocumentFormat) As Integer

        Public MustOverride Sub Delete(documentFormatId As Integer)

        Public MustOverride Function InUse([extension] As String) As Boolean

        ''' <summary>
        ''' ChekName pairs a format id with an extension string and answers with a Boolean;
        ''' overrides and calls must use this exact spelling of the name.
        ''' </summary>
        Public MustOverride Function ChekName(documentFormatId As Integer, [extension] As String) As Boolean

#End Region

    End Class

End Namespace
