' Holds a stored image by id in two forms, a Drawing.Image and its byte array, and builds
' whichever form is missing from the other via LinkedPicture the first time it is read. Instances
' come from the Create factories or FromXml. Loading, saving and deleting go through the
' provider's CustomImage store, and Save writes a returned id back. ToXml and FromXml round-trip
' the id and the bytes as attributes.
Imports System.Drawing
Namespace Model
Public Class CustomImage
    Inherits GartaNiaObject

#Region "Consts"

    ''' <summary>
    ''' Max File Size eines Bildes in Megabytes
    ''' </summary>
    ''' <remarks></remarks>
    Public Const MAX_FILE_SIZE_MB As Integer = 2

#End Region

#Region "Variables"

    Private _CustomImageId As Integer
    Private _Image As Drawing.Image
    Private _ImageByteArray As Byte()

#End Region

#Region "Constructors"

    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As CustomImage
        Return New CustomImage(provider)
    End Function

    ''' <summary>
    ''' Both forms are set as given without checking that they match. Because neither is Nothing,
    ''' neither getter will convert the other.
    ''' </summary>
    Public Shared Function Create(provider As Provider, imageByteArray As Byte(), image As Image) As CustomImage
        Dim result = New CustomImage(provider)
        result.ImageByteArray = imageByteArray
        result.Image = image
        Return result
    End Function

#End Region

#Region "Properties"


    Public Property CustomImageId As Integer
        Get
            Return _CustomImageId
        End Get
        Set(value As Integer)
            _CustomImageId = value
        End Set
    End Property


    Public Property Image As Drawing.Image
        Get
            ' Converts only when no image is cached and bytes exist, then caches the result. A
            ' later ImageByteArray assignment does not clear this cache, so the image can then
            ' differ from the bytes.
            If _Image Is Nothing AndAlso _ImageByteArray IsNot Nothing Then _Image = LinkedPicture.BytesToImage(ImageByteArray)
            Return _Image
        End Get
        Set(value As Drawing.Image)
            _Image = value
        End Set
    End Property


    Public Property ImageByteArray As Byte()
        Get
            ' Mirror of the Image getter: bytes are built from the image once and cached.
            ' Assigning a new Image afterwards does not refresh them.
            If _ImageByteArray Is Nothing AndAlso _Image IsNot Nothing Then _ImageByteArray = LinkedPicture.ImageToBytes(_Image)
            Return _ImageByteArray
        End Get
        Set(value As Byte())
            _ImageByteArray = value
        End Set
    End Property

#End Region

#Region "FromXml"

    ''' <summary>
    ''' Throws ArgumentNullException for a null provider and ArgumentException unless the element
    ''' name equals the class name, so renaming the class stops existing XML from loading. Without
    ''' an ImageByteArray attribute, both bytes and image stay Nothing.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As CustomImage
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Dim result As CustomImage = Nothing
        If currentElement.Name <> GetType(CustomImage).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(CustomImage).Name, currentElement.Name))
        Else

            result = New CustomImage(provider)

            With result

                .CustomImageId = SerializableObject.GetInteger(currentElement, "CustomImageId")
                If currentElement.Attributes("ImageByteArray") IsNot Nothing Then .ImageByteArray = SerializableObject.GetByteArray(currentElement, "ImageByteArray")

            End With

        End If

        Return result
    End Function

    ''' <summary>
    ''' Lädt ein Objekt vom Typ CustomImage
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <param name="parentElement">Parent Node in dem nach einem ChildNode mit Namen name gesucht wird</param>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FromXml(provider As Provider, parentElement As System.Xml.XmlElement, name As String) As CustomImage
        ' Scans only the direct children of parentElement. The first one named name that has child
        ' nodes is used, and its first child is parsed as the CustomImage element. That first
        ' child must be an XmlElement, or DirectCast throws. Returns Nothing when there is no
        ' match.
        Dim Result As CustomImage = Nothing
        If parentElement.HasChildNodes Then
            For Each item As Xml.XmlNode In parentElement.ChildNodes
                If item.Name = name Then
                    Dim itemElement = TryCast(item, System.Xml.XmlElement)
                    If itemElement IsNot Nothing AndAlso itemElement.HasChildNodes Then
                        Result = CustomImage.FromXml(provider, DirectCast(itemElement.FirstChild, System.Xml.XmlElement))
                        Exit For
                    End If
                End If
            Next
        End If
        Return Result
    End Function

#End Region

#Region "Get custom xml"

    ''' <summary>
    ''' Reading ImageByteArray here converts an image-only instance to bytes and caches them. When
    ''' neither form exists, the attribute is left out, which the first FromXml overload accepts.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim el = MyBase.ToXml(parentElement)
        SetAttribute(el, "CustomImageId", CustomImageId)
        If Not ImageByteArray Is Nothing Then
            SetAttribute(el, "ImageByteArray", ImageByteArray)
        End If
        Return el
    End Function

#End Region

#Region "Methods"

    Public Shared Function LoadById(provider As Provider, customImageId As Integer) As CustomImage
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.CustomImage.LoadById(customImageId)
    End Function


    ''' <summary>
    ''' A nonzero result from the store is taken as the new id. Zero leaves CustomImageId unchanged
    ''' and is passed back to the caller.
    ''' </summary>
    Public Function Save() As Integer
        If Me.Provider Is Nothing Then Throw New ArgumentNullException("provider")
        Dim result As Integer = Me.Provider.CustomImage.Save(Me)
        If result <> 0 Then
            Me.CustomImageId = result
        End If
        Return result
    End Function


    Public Shared Sub Delete(provider As Provider, customImageId As Integer)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        provider.CustomImage.Delete(customImageId)
    End Sub


    ''' <summary>
    ''' Deletes by the current CustomImageId, so an image that was never saved passes its default 0.
    ''' </summary>
    Public Sub Delete()
        Me.Provider.CustomImage.Delete(Me.CustomImageId)
    End Sub


    ''' <summary>
    ''' Wird für CustomImage nicht benötigt
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub

#End Region

End Class
End Namespace
