' Defines a search filter whose whole query fragment is a geometry string. The filter is saved to
' and restored from XML together with its position and removable flag. The Geometry getter turns a
' null backing field into an empty string, so ToFilter, ToXml and Clear see empty rather than
' null. The user-friendly view shows one localized entry only when a geometry is set.
Imports System.Xml

Namespace Model.SearchFilter

  Public Class SearchFilterMap
    Inherits SearchFilterItem

#Region "Constructors"

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As SearchFilterMap
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return New SearchFilterMap(provider)
    End Function

#End Region

#Region "Properties"

    Private _Geometry As String
    ''' <summary>
    ''' A null value is replaced by String.Empty on read, and that replacement is written back to
    ''' the field.
    ''' </summary>
    Public Property Geometry As String
      Get
        If _Geometry Is Nothing Then
          _Geometry = String.Empty
        End If
        Return _Geometry
      End Get
      Set(ByVal value As String)
        _Geometry = value
      End Set
    End Property

#End Region 'Properties

#Region "Methods"

    Public Overrides Sub Clear()
      Me.Geometry = String.Empty
    End Sub

#End Region 'Methods

#Region "ToFilter"

    ''' <summary>
    ''' The geometry is returned unwrapped and unchanged, and both parameters are ignored. A cleared
    ''' filter therefore yields an empty string.
    ''' </summary>
    Default Public Overrides ReadOnly Property ToFilter(skipXFilter As Boolean, noiseWords As List(Of String)) As String
      Get
        Return Geometry
      End Get
    End Property

    Public Overrides ReadOnly Property ToUserFriendlyFilter As List(Of FilterItem)
      Get
        Dim ufFilters As New List(Of FilterItem)
        ' Reads the field rather than the property, so null and empty both give an empty list. Any
        ' non-empty geometry gives exactly one item.
        If Not String.IsNullOrEmpty(_Geometry) Then
          Dim newFilterItem As FilterItem = New FilterItem(Label.GetLabel("@General_Localization"), Label.GetLabel("@General_Defined"), "")
          ufFilters.Add(newFilterItem)
        End If
        Return ufFilters
      End Get
    End Property

#End Region

#Region "Serialization"

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(currentElement, "filterPosition", FilterPosition)
      SetAttribute(currentElement, "removable", Removable)
      SetAttribute(currentElement, "geometry", Geometry)
      Return currentElement
    End Function

    ''' <summary>
    ''' Missing attributes keep their defaults, so an element without geometry restores a filter
    ''' whose Geometry reads as empty.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchFilterMap
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Dim myInstance As SearchFilterMap = New SearchFilterMap(provider)
      If currentElement.Attributes("filterPosition") IsNot Nothing Then myInstance.FilterPosition = SerializableObject.GetInteger(currentElement, "filterPosition")
      If currentElement.Attributes("removable") IsNot Nothing Then myInstance.Removable = SerializableObject.GetBoolean(currentElement, "removable")
      If currentElement.Attributes("geometry") IsNot Nothing Then myInstance.Geometry = SerializableObject.GetString(currentElement, "geometry")
      Return myInstance
    End Function

#End Region

  End Class

End Namespace
