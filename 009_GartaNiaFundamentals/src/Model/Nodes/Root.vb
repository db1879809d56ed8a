Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes
	''' <summary>
	''' Root node
	''' </summary>
	''' <remarks></remarks>
Public Class Root
	Inherits NodeBase

#Region "Constructor"
	''' <summary>
	''' Create a new root node
	''' </summary>
	''' <param name="provider">Current provider</param>
	''' <returns>A new Root node</returns>
	''' <remarks></remarks>
	Public Shared Function Create(ByVal provider As Provider) As Root
		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If
		Return New Root(provider)
	End Function
	''' <summary>
	''' Dont call manually, only via Create
	''' </summary>
	''' <remarks></remarks>
	Friend Sub New(ByVal provider As Provider)
		MyBase.New(provider)
		NodeType = NodeType.Root
	End Sub

#End Region

#Region "Methods"
	''' <summary>
	''' Serializes the node, including the number of the image set with SetImage
	''' </summary>
	''' <param name="parentElement"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
		Dim myData As System.Xml.XmlElement = MyBase.ToXml(parentElement)
		' Writes the image set through SetImage as its integer value. If SetImage was never
		' called, this is the enum's zero value.
		SetAttribute(myData, "image", CInt(_Image).ToString)
		Return myData
	End Function
#End Region

#Region "Properties"

	''' <summary>
	''' An empty image because root doesn't have a image.
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides ReadOnly Property Image() As Images
		Get
			' SetImage does not change this property. The chosen image only reaches the XML
			' output.
			Return Images.None
        End Get
    End Property

    Private _Image As Images

    ''' <summary>
    ''' Sets the image.
    ''' </summary>
    ''' <param name="image"></param>
    ''' <remarks></remarks>
    Public Sub SetImage(image As Images)
        ' Can be called any time before ToXml; the last call wins.
        _Image = image
    End Sub

#End Region

End Class

End Namespace
