' Pairs an image with the text shown as its tooltip, for displaying a document flow's status. The
' image is turned into bytes with `LinkedPicture` for XML and converted back when read. The text
' is stored as a plain attribute.
Imports System
Imports System.Xml
Imports System.Text
Imports GartaNia.Fundamentals.Enums
Imports System.Drawing

Namespace Model

Public Class DocumentFlowDisplayStatusItem
    Inherits GartaNiaObject


#Region "Properties/Fields"

    Private _Image As Image
    Public Property Image() As Image
        Get
            Return _Image
        End Get
        Set(ByVal value As Image)
            _Image = value
        End Set
    End Property

    ''' <summary>
    ''' This text will be displayed like tooltip for this image
    ''' </summary>
    Private _Text As String
    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
        End Set
    End Property

#End Region


#Region "Constructors"
    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Passes no provider. Because `MyBase.New` is not called explicitly, the base class's
    ''' parameterless constructor runs, so this overload suits display-only items that never access
    ''' data.
    ''' </summary>
    Public Sub New(image As Image, text As String)
        Me.Image = image
        Me.Text = text
    End Sub
#End Region


#Region "Serialization"
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

        ' The attribute is written only when an image exists. `FromXml` checks for it and
        ' otherwise leaves `Image` as `Nothing`.
        If Me.Image IsNot Nothing Then
            SetAttribute(currentElement, "image", LinkedPicture.ImageToBytes(Me.Image))
        End If

        SetAttribute(currentElement, "text", Me.Text)

        Return currentElement
    End Function

    ''' <param name="provider">
    ''' Accessor to GartaNia object data (GartaNia database, in our case).
    ''' </param>
    Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DocumentFlowDisplayStatusItem
        ' The tag must match the class name, otherwise `ArgumentException` is raised before any
        ' attribute is read.
        If currentElement.Name <> GetType(DocumentFlowDisplayStatusItem).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", (GetType(DocumentFlowDisplayStatusItem).Name), currentElement.Name))
        End If

        Dim result As New DocumentFlowDisplayStatusItem(provider)

        If currentElement.HasAttribute("image") Then
            result.Image = LinkedPicture.BytesToImage(SerializableObject.GetByteArray(currentElement, "image"))
        End If

        result.Text = SerializableObject.GetString(currentElement, "text")

        Return result
    End Function
#End Region

End Class
End Namespace
