' Abstract provider for document status properties. Its contract covers loading by id, loading all
' and saving, and it declares no delete member. It fixes the XML mapping and node type for every
' back end.
Option Strict On

Imports GartaNia.Fundamentals.Enums
Namespace Model.Providers

    Public MustInherit Class DocumentStatusProperty
        Inherits ProviderBase(Of Model.DocumentStatusProperty)

#Region "Constructor"

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentStatusProperty
            Return Model.DocumentStatusProperty.FromXml(Provider, currentElement)
        End Function

        Public Overrides ReadOnly Property NodeType As NodeType
            Get
                Return NodeType.DocumentStatusProperty
            End Get
        End Property

#End Region

#Region "Methods"


        Public MustOverride Function LoadById(documentStatusPropertyId As Integer) As Model.DocumentStatusProperty

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.DocumentStatusProperty)

        ''' <summary>
        ''' Save is a Sub, so unlike most Save members in these providers it returns no Integer to
        ''' the caller.
        ''' </summary>
        Public MustOverride Sub Save(documentStatusProperty As Model.DocumentStatusProperty)

#End Region

    End Class

End Namespace
