Imports System.Xml


Namespace Model.MapLocalization
''' <summary>
''' Shows id, name and service type in the debugger's view of an instance.
''' </summary>
<DebuggerDisplay("MapOverlayId-{MapOverlayId}; MapName-{MapName}; ServiceType-{ServiceType}")>
Public Class MapOverlay
    Inherits GartaNiaObject

#Region " TypeOfService "


    ''' <summary>
    ''' These Integer values are what ToXml writes for serviceType and what FromXml casts back, so
    ''' changing them changes how stored XML is read.
    ''' </summary>
    Public Enum TypeOfService
        WMS = 0
        WMTS = 1

    End Enum

#End Region

#Region " State data "

    Private _MapOverlayId As Integer
    Private _MapName As String

    ''' <summary>
    ''' Length limits declared for callers; the setters below store values unchanged.
    ''' </summary>
    Public Const MapNameMaxLength As Integer = 255
    Private _MapUrl As String
    Public Const MapUrlMaxLength As Integer = 1000
    ''' <summary>
    ''' New instances use WMS until ServiceType is set.
    ''' </summary>
    Private _ServiceType As TypeOfService = TypeOfService.WMS

    Private Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' The only public way to get an empty instance tied to a provider. Fields other than
    ''' ServiceType start at their type defaults.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As MapOverlay
        Dim instance As New MapOverlay(provider)
        Return instance
    End Function
#End Region

#Region " Props "

    Public Property MapOverlayId As Integer
        Get
            Return _MapOverlayId
        End Get
        Set(value As Integer)
            _MapOverlayId = value
        End Set
    End Property


    Public Property MapName As String
        Get
            Return _MapName
        End Get
        Set(value As String)
            _MapName = value
        End Set
    End Property

    Public Property MapUrl As String
        Get
            Return _MapUrl
        End Get
        Set(value As String)
            _MapUrl = value
        End Set
    End Property


    Public Property ServiceType As TypeOfService
        Get
            Return _ServiceType
        End Get
        Set(value As TypeOfService)
            _ServiceType = value
        End Set
    End Property


    Private _LayerName As String, _UserName As String, _Password As String, _Style As String, _CopyrightText As String

    Public Const LayerNameMaxLength As Integer = 1000
    Public Property LayerName As String
        Get
            Return _LayerName
        End Get
        Set(value As String)
            _LayerName = value
        End Set
    End Property


    Public Const UserNameMaxLength As Integer = 255
    Public Property UserName As String
        Get
            Return _UserName
        End Get
        Set(value As String)
            _UserName = value
        End Set
    End Property


    Public Const PasswordMaxLength As Integer = 255
    Public Property Password As String
        Get
            Return _Password
        End Get
        Set(value As String)
            _Password = value
        End Set
    End Property


    Public Const StyleMaxLength As Integer = 1000
    Public Property Style As String
        Get
            Return _Style
        End Get
        Set(value As String)
            _Style = value
        End Set
    End Property


    Public Const CopyrightTextMaxLength As Integer = 1000
    Public Property CopyrightText As String
        Get
            Return _CopyrightText
        End Get
        Set(value As String)
            _CopyrightText = value
        End Set
    End Property


    Private _IsOverlay As Boolean
    Public Property IsOverlay As Boolean
        Get
            Return _IsOverlay
        End Get
        Set(value As Boolean)
            _IsOverlay = value
        End Set
    End Property


    Private _IsDefault As Boolean
    Public Property IsDefault As Boolean
        Get
            Return _IsDefault
        End Get
        Set(value As Boolean)
            _IsDefault = value
        End Set
    End Property
#End Region

#Region " Serialization "

    ''' <summary>
    ''' Writes each property as an attribute on the element the base class creates. ServiceType is
    ''' written as its integer value and the two flags as Booleans.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement

        Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(currentElement, "mapOverlayId", MapOverlayId)
        SetAttribute(currentElement, "mapName", MapName)
        SetAttribute(currentElement, "mapUrl", MapUrl)
        SetAttribute(currentElement, "serviceType", CInt(ServiceType))
        SetAttribute(currentElement, "layerName", LayerName)
        SetAttribute(currentElement, "userName", UserName)
        SetAttribute(currentElement, "password", Password)
        SetAttribute(currentElement, "style", Style)
        SetAttribute(currentElement, "copyrightText", CopyrightText)
        SetAttribute(currentElement, "isOverlay", IsOverlay)
        SetAttribute(currentElement, "isDefault", IsDefault)

        Return currentElement

    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As MapOverlay
        ' The element name must equal the class name, MapOverlay. Anything else raises
        ' ArgumentException before any attribute is read.
        If currentElement.Name <> GetType(MapOverlay).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(MapOverlay).Name, currentElement.Name))
        End If

        Dim instance As New MapOverlay(provider)

        instance.MapOverlayId = GetInteger(currentElement, "mapOverlayId")
        instance.MapName = GetString(currentElement, "mapName")
        instance.MapUrl = GetString(currentElement, "mapUrl")
        ' The integer read back is cast to TypeOfService, mirroring the CInt in ToXml.
        instance.ServiceType = CType(GetInteger(currentElement, "serviceType"), TypeOfService)
        instance.LayerName = GetString(currentElement, "layerName")
        instance.UserName = GetString(currentElement, "userName")
        instance.Password = GetString(currentElement, "password")
        instance.Style = GetString(currentElement, "style")
        instance.CopyrightText = GetString(currentElement, "copyrightText")

        ' isOverlay and isDefault are read only when present, so XML without them leaves both
        ' False.
        If currentElement.HasAttribute("isOverlay") Then
            instance.IsOverlay = GetBoolean(currentElement, "isOverlay")
        End If
        If currentElement.HasAttribute("isDefault") Then
            instance.IsDefault = GetBoolean(currentElement, "isDefault")
        End If


        Return instance

    End Function

#End Region


#Region " Needs to be implemented for all classes "

    ''' <summary>
    ''' Required override; it does nothing for this class.
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    ''' LoadAll, CheckName, LoadById and Delete are shared and take the provider as an argument.
    ''' Each calls CheckProvider first, so a missing provider fails with ArgumentNullException
    ''' before provider.MapOverlay is touched.
    ''' </summary>
    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of MapOverlay)
        CheckProvider(provider, "LoadAll")
        Return provider.MapOverlay.LoadAll()
    End Function

    Public Shared Function CheckName(provider As Provider, mapOverlayId As Integer, mapName As String) As Boolean
        CheckProvider(provider, "CheckName")
        Return provider.MapOverlay.CheckName(mapOverlayId, mapName)
    End Function

    ''' <summary>
    ''' Uses this instance's own Provider without calling CheckProvider. A nonzero id from the
    ''' provider is copied into MapOverlayId. A zero return leaves the current id in place and is
    ''' still returned to the caller.
    ''' </summary>
    Public Function Save() As Integer
        Dim mapOverlayId As Integer = Me.Provider.MapOverlay.Save(Me)

        If mapOverlayId <> 0 Then Me.MapOverlayId = mapOverlayId
        Return mapOverlayId
    End Function

    Public Shared Function LoadById(provider As Provider, mapOverlayId As Integer) As MapOverlay
        CheckProvider(provider, "LoadById")
        ' Ids of zero or below are rejected with ArgumentOutOfRangeException before reaching the
        ' provider; Delete applies the same rule.
        If (mapOverlayId <= 0) Then
            Throw New System.ArgumentOutOfRangeException("MapOverlayId", mapOverlayId, "The parameter has the value of 0 or below")
        End If
        Return provider.MapOverlay.LoadById(mapOverlayId)
    End Function

    Public Shared Sub Delete(provider As Provider, mapOverlayId As Integer)
        CheckProvider(provider, "Delete")
        If (mapOverlayId <= 0) Then
            Throw New System.ArgumentOutOfRangeException("mapOverlayId", mapOverlayId, "The parameter has the value of 0 or below")
        End If
        provider.MapOverlay.Delete(mapOverlayId)
    End Sub

    ''' <summary>
    ''' Shadows hides the base Clone so callers get a MapOverlay without a cast. DirectCast throws
    ''' InvalidCastException if the base copy is of another type.
    ''' </summary>
    Public Shadows Function Clone() As MapOverlay
        Return DirectCast(MyBase.Clone(), MapOverlay)
    End Function

    ''' <summary>
    ''' Throws ArgumentNullException carrying the calling method's name when provider is Nothing.
    ''' </summary>
    Private Shared Sub CheckProvider(provider As Provider, nameOfMethod As String)
        If provider Is Nothing Then

            Throw New ArgumentNullException("provider is empty in " + nameOfMethod)
        End If
    End Sub

#End Region

End Class
End Namespace
