' Abstract provider for the links between document formats and extensions, where each link is
' addressed by a pair of ids. Implementations load the links for a format, save or delete one
' pair, or save a whole list for one format id.
Option Strict On

Namespace Model.Providers

    ''' <summary>
    ''' Base class for many-to-many relation between document formats and extensions 
    ''' </summary>
    Public MustInherit Class DocumentFormatExtension
        Inherits ProviderBase(Of Model.DocumentFormatExtension)

#Region "Constructor"

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentFormatExtension
            Return Model.DocumentFormatExtension.FromXml(Provider, currentElement)
        End Function

#End Region

#Region "Methods"

        ''' <summary>
        ''' LoadByFormat takes a Model.DocumentFormat object rather than its id, so a caller must
        ''' already hold the loaded format.
        ''' </summary>
        Public MustOverride Function LoadByFormat(format As Model.DocumentFormat) As GartaNiaObjectList(Of Model.DocumentFormatExtension)

        Public MustOverride Sub Save(documentFormatId As Integer, documentExtensionId As Integer)

        Public MustOverride Sub SaveListByFormat(documentFormatId As Integer, documentFormatExtensionList As GartaNiaObjectList(Of Model.DocumentFormatExtension))

        Public MustOverride Sub Delete(documentFormatId As Integer, documentExtensionId As Integer)

#End Region

    End Class

End Namespace
