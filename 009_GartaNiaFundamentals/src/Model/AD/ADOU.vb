' Holds an integer id, an SId string and a filter string for a provider-bound object, and converts
' them to and from the XML attributes "id", "sid" and "filter". Instances come from Create, which
' rejects a null provider, or from FromXml, which fills the backing fields directly from the
' element.
Imports System.Xml

Namespace Model.AD
  Public Class ADOU
    Inherits GartaNiaObject

#Region "Constructors"
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As ADOU
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return New ADOU(provider)
    End Function

#End Region

#Region "Serialization"

#Region "XmlSerializable Members"
    ''' <summary>
    ''' The inherited GetInteger and GetString helpers read the attributes. The attribute names must
    ''' stay identical to the ones ToXml writes, or values are lost on a round trip.
    ''' </summary>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As ADOU
      Return New ADOU(provider) With {._Id = GetInteger(currentElement, "id"), ._SId = GetString(currentElement, "sid"), ._Filter = GetString(currentElement, "filter")}
    End Function

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As System.Xml.XmlElement
      Dim currentElement = MyBase.ToXml(parentElement)


      Me.SetAttribute(currentElement, "id", Me._Id)
      Me.SetAttribute(currentElement, "sid", Me._SId)
      Me.SetAttribute(currentElement, "filter", Me._Filter)
      Return currentElement
    End Function
#End Region

#End Region

#Region "Properties"

    Private _Id As Integer
    Public Property Id() As Integer
      Get
        Return _Id
      End Get
      Set(ByVal value As Integer)
        _Id = value
      End Set
    End Property
    Private _SId As String
    Public Property SId() As String
      Get
        Return _SId
      End Get
      Set(ByVal value As String)
        _SId = value
      End Set
    End Property
    Private _Filter As String
    Public Property Filter() As String
      Get
        Return _Filter
      End Get
      Set(ByVal value As String)
        _Filter = value
      End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' The body is empty, so calling Reload leaves Id, SId and Filter exactly as they were.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

#End Region

  End Class
End Namespace
