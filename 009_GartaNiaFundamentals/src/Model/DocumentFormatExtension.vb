' Links one document format to one allowed extension. XML is written as two nested child elements,
' using DocumentFormat's and DocumentExtension's named XML overloads, and each side is read back
' by name. Database work goes through Provider.DocumentFormatExtension and is keyed by the pair of
' ids. DocumentFormat.Extensions and Clone hold and copy these objects.
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.Database

Namespace Model

    ''' <summary>
    ''' A list of the extensions allowed for a specific format
    ''' </summary>
    Public Class DocumentFormatExtension : Inherits GartaNiaObject

        ''' <summary>
        ''' The format is fixed at construction. Its setter is Friend, so only code in this assembly
        ''' can change it later.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider, ByVal format As DocumentFormat)
            MyBase.New(provider)
            _Format = format
        End Sub

        Private _Format As DocumentFormat
        Public Property Format() As DocumentFormat
            Get
                Return _Format
            End Get
            Friend Set(ByVal value As DocumentFormat)
                _Format = value
            End Set
        End Property

        Private _Extension As DocumentExtension
        Public Property Extension() As DocumentExtension
            Get
                Return _Extension
            End Get
            Set(ByVal value As DocumentExtension)
                _Extension = value
            End Set
        End Property

        ''' <summary>
        ''' Either child may be missing. In that case the matching side is Nothing rather than an
        ''' error. The format read here is a new DocumentFormat object, separate from any existing
        ''' instance with the same id.
        ''' </summary>
        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As DocumentFormatExtension
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If Not currentElement.Name = GetType(DocumentFormatExtension).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DocumentFormatExtension).Name, currentElement.Name))
            End If

            Dim currentFormat As DocumentFormat = DocumentFormat.FromXml(provider, currentElement, "documentFormat")
            Dim currentExtension As DocumentExtension = DocumentExtension.FromXml(provider, currentElement, "documentExtension")
            ' Passing currentFormat through the constructor is the only way to set Format from
            ' here, because its setter is Friend.
            Dim result As New DocumentFormatExtension(provider, currentFormat)
            result.Extension = currentExtension
            Return result
        End Function

        ''' <summary>
        ''' A side that is Nothing is simply not written. FromXml then gives Nothing for that side,
        ''' so the round trip keeps it.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim result As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            If Format IsNot Nothing Then
                Format.ToXml(result, "documentFormat")
            End If
            If Extension IsNot Nothing Then
                Extension.ToXml(result, "documentExtension")
            End If
            Return result
        End Function

        ''' <summary>
        ''' Format and Extension must both be set, because the two ids are read from them to form
        ''' the saved pair.
        ''' </summary>
        Public Sub Save()
            Provider.DocumentFormatExtension.Save(Format.DocumentFormatId, Extension.DocumentExtensionId)
        End Sub

        ''' <summary>
        ''' Hands the whole list to the provider under a single format id.
        ''' </summary>
        Public Shared Sub SaveListByFormat(ByVal provider As Provider, ByVal documentFormatId As Integer, ByVal documentFormatExtensionList As GartaNiaObjectList(Of DocumentFormatExtension))
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.DocumentFormatExtension.SaveListByFormat(documentFormatId, documentFormatExtensionList)
        End Sub

        Public Shared Sub Save(ByVal provider As Provider, ByVal documentFormatId As Integer, ByVal documentExtensionId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.DocumentFormatExtension.Save(documentFormatId, documentExtensionId)
        End Sub

        Public Shared Sub Delete(ByVal provider As Provider, ByVal documentFormatId As Integer, ByVal documentExtensionId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.DocumentFormatExtension.Delete(documentFormatId, documentExtensionId)
        End Sub

        ''' <summary>
        ''' A null provider throws, but a null format returns Nothing. DocumentFormat.Extensions
        ''' calls the provider's LoadByFormat directly, not this method.
        ''' </summary>
        Public Shared Function LoadByFormat(ByVal provider As Provider, ByVal format As DocumentFormat) As GartaNiaObjectList(Of DocumentFormatExtension)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If format Is Nothing Then
                Return Nothing
            End If
            Return provider.DocumentFormatExtension.LoadByFormat(format)
        End Function

        ''' <summary>
        ''' Returns the base clone cast to this type. DocumentFormat.Clone uses this when it copies
        ''' its linked extensions.
        ''' </summary>
        Public Overloads Function Clone() As DocumentFormatExtension
            Return CType(MyBase.Clone, DocumentFormatExtension)
        End Function

        ''' <summary>
        ''' Format may be Nothing here; Save, which reads its id, needs it set.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider, ByVal format As DocumentFormat) As DocumentFormatExtension
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New DocumentFormatExtension(provider, format)
        End Function

        ''' <summary>
        ''' Does nothing: Format and Extension keep the objects they already hold.
        ''' </summary>
        Public Overrides Sub Reload()
            ' no operation
        End Sub
    End Class

End Namespace
