' Describes a built-in location control: which localization types and geometry types a user may
' use, the preselected type, and the initial boundaries. Both type sets are stored as
' ';'-separated id strings. Shared EnumsHelper instances, one per enum and created on first use,
' turn those strings into lists, display names, or the string of all ids. FromXml checks each id
' string through the matching helper and falls back to all ids when the check fails, while ToXml
' writes the strings as they stand. The names-string properties are computed for display and
' ignore any value assigned to them.
Imports GartaNia.Fundamentals.Enums.Designer
Imports System.Xml
Imports GartaNia.Fundamentals.Functions
Namespace Model.Designer
Public Class Localization
    Inherits BuiltInControl

    Public Const PROPERTYNAME_INITIALBOUNDARIES As String = "InitialBoundaries"
    Private _InitialBoundaries As String = String.Empty
    ''' <summary>
    ''' Separates ids in the stored strings; NAMES_DELIMITER separates the readable names built from
    ''' them.
    ''' </summary>
    Public Const LOCALIZATIONIDS_DELIMITER As String = ";"
    Public Const NAMES_DELIMITER As String = "; "
    Public Const PROPERTYNAME_LOCALIZATIONTYPE As String = "LocalizationType"
    ''' <summary>
    ''' Id string of the allowed localization types, not a single type, although it is a String; it
    ''' is empty until set or loaded.
    ''' </summary>
    Private _LocalizationType As String = String.Empty
    Public Const PROPERTYNAME_LOCALIZATIONTYPENAMESSTRING As String = "LocalizationTypeNamesString"
    Public Const PROPERTYNAME_DEFAULTLOCALIZATIONTYPE As String = "DefaultLocalizationType"
    ''' <summary>
    ''' Preselected type, Address unless set or loaded; it is kept separately from LocalizationType
    ''' and is not checked against it.
    ''' </summary>
    Private _DefaultLocalizationType As LocalizationTypes = LocalizationTypes.Address
    Private Shared _LocalizationTypesEnumsHelper As EnumsHelper
    ''' <summary>
    ''' Cache of the all-ids string, filled on first read and shared by every instance.
    ''' </summary>
    Private Shared _LocalizationTypeDefaultAllItems As String = String.Empty
    Public Const PROPERTYNAME_ALLOWEDGEOMETRIES As String = "AllowedGeometries"
    ''' <summary>
    ''' Starts as Nothing, unlike the other strings, until it is set or loaded.
    ''' </summary>
    Private _AllowedGeometries As String
    Private Shared _GeometryTypesEnumsHelper As EnumsHelper
    Private Shared _AllowedGeometriesDefaultAllItems As String = String.Empty
    Public Const PROPERTYNAME_ALLOWEDGEOMETRIESNAMESSTRING As String = "AllowedGeometriesNamesString"

    ''' <summary>
    ''' Address is 0 and the other types are negative; ToXml writes these numbers, not the names,
    ''' for DefaultLocalizationType. Each member carries a label key through LabelAttribute.
    ''' </summary>
    Public Enum LocalizationTypes
        <LabelAttribute("@UserSync_Address")>
        Address = 0
        <LabelAttribute("@General_LandParcel")>
        LandParcel = -1
        <LabelAttribute("@General_AddressOnMap")>
        AddressOnMap = -2
        <LabelAttribute("@General_Drawing")>
        Drawing = -3
    End Enum
    Public Enum GeometryTypes
        <LabelAttribute("@General_Polygon")>
        Polygon = 0
        <LabelAttribute("@General_Rectangle")>
        Rectangle = 1
        <LabelAttribute("@General_Line")>
        Line = 2
        <LabelAttribute("@General_Point")>
        Point = 3
    End Enum
    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub


    Public Property InitialBoundaries As String
        Get
            Return _InitialBoundaries
        End Get
        Set(value As String)
            _InitialBoundaries = value
        End Set
    End Property
    Public Property LocalizationType As String
        Get
            Return _LocalizationType
        End Get
        Set(value As String)
            _LocalizationType = value
        End Set
    End Property
    ''' <summary>
    ''' The getter converts the stored ids to names joined by "; ". When the result equals the fixed
    ''' marker text checked below, a localized label for all types is returned instead. The setter
    ''' is empty, so assigning to this property has no effect.
    ''' </summary>
    Public Property LocalizationTypeNamesString As String
        Get
            Dim namesString = LocalizationTypesEnumsHelper.IntegerItemsStringToNamesString(Me.LocalizationType, LOCALIZATIONIDS_DELIMITER, NAMES_DELIMITER, True)
            If namesString = "2,718281828 All items of current enum 3,1415926535" Then
                ' the answer was "all items" of the enum
                namesString = Fundamentals.Label.GetLabel("@General_AllLocalizationTypes")
            End If
            Return namesString
        End Get
        Set(value As String)
        End Set
    End Property
    Public Property DefaultLocalizationType As LocalizationTypes
        Get
            Return _DefaultLocalizationType
        End Get
        Set(value As LocalizationTypes)
            _DefaultLocalizationType = value
        End Set
    End Property
    Public Shared ReadOnly Property LocalizationTypeDefaultAllItems As String
        Get
            If String.IsNullOrEmpty(_LocalizationTypeDefaultAllItems) Then
                ' Computed once; every later read returns the cached string.
                _LocalizationTypeDefaultAllItems = LocalizationTypesEnumsHelper.GetAllItemsIdsString(LOCALIZATIONIDS_DELIMITER)
            End If
            Return _LocalizationTypeDefaultAllItems
        End Get
    End Property

    Public Property AllowedGeometries As String
        Get
            Return _AllowedGeometries
        End Get
        Set(ByVal value As String)
            _AllowedGeometries = value
        End Set
    End Property
    ''' <summary>
    ''' Works the same way as LocalizationTypeNamesString, but for AllowedGeometries, and its setter
    ''' likewise does nothing.
    ''' </summary>
    Public Property AllowedGeometriesNamesString As String
        Get
            Dim namesString = GeometryTypesEnumsHelper.IntegerItemsStringToNamesString(Me.AllowedGeometries, LOCALIZATIONIDS_DELIMITER, NAMES_DELIMITER, True)
            If namesString = "2,718281828 All items of current enum 3,1415926535" Then
                ' the answer was "all items" of the enum
                namesString = Fundamentals.Label.GetLabel("@General_AllGeometryTypes")
            End If
            Return namesString
        End Get
        Set(value As String)
        End Set
    End Property
    Public Property AllowedGeometriesList As List(Of GeometryTypes)
        Get
            ' Parses the stored ids and casts each one to GeometryTypes; a Nothing or empty result
            ' gives an empty list, and ids outside the enum are cast without a check.
            Dim enumIds As List(Of Integer) = GeometryTypesEnumsHelper.StringToIntegerList(Me.AllowedGeometries, LOCALIZATIONIDS_DELIMITER)
            Dim list As New List(Of GeometryTypes)
            If enumIds IsNot Nothing AndAlso enumIds.Count > 0 Then
                list.AddRange(enumIds.ConvertAll(Of GeometryTypes)(Function(en) CType(en, GeometryTypes)))
            End If
            Return list
        End Get
        Set(value As List(Of GeometryTypes))
            ' The list is converted to integers and joined with ';'; it must not be Nothing,
            ' because ConvertAll is called on it directly.
            Me.AllowedGeometries = GeometryTypesEnumsHelper.IntegerListToString(value.ConvertAll(Function(en) CInt(en)), LOCALIZATIONIDS_DELIMITER)
        End Set
    End Property
    Public Shared ReadOnly Property AllowedGeometriesDefaultAllItems As String
        Get
            If String.IsNullOrEmpty(_AllowedGeometriesDefaultAllItems) Then
                _AllowedGeometriesDefaultAllItems = GeometryTypesEnumsHelper.GetAllItemsIdsString(LOCALIZATIONIDS_DELIMITER)
            End If
            Return _AllowedGeometriesDefaultAllItems
        End Get
    End Property

    ''' <summary>
    ''' Creates the helper for LocalizationTypes on first access and returns the same instance
    ''' afterwards; GeometryTypesEnumsHelper below does the same for GeometryTypes.
    ''' </summary>
    Private Shared ReadOnly Property LocalizationTypesEnumsHelper As EnumsHelper
        Get
            If _LocalizationTypesEnumsHelper Is Nothing Then
                _LocalizationTypesEnumsHelper = New EnumsHelper(GetType(LocalizationTypes))
            End If
            Return _LocalizationTypesEnumsHelper
        End Get
    End Property
    Private Shared ReadOnly Property GeometryTypesEnumsHelper As EnumsHelper
        Get
            If _GeometryTypesEnumsHelper Is Nothing Then
                _GeometryTypesEnumsHelper = New EnumsHelper(GetType(GeometryTypes))
            End If
            Return _GeometryTypesEnumsHelper
        End Get
    End Property
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim xElement = MyBase.ToXml(parentElement)
        Me.BaseToXml(xElement)
        ' These attribute names are the lowercase ones that FromXml reads, not the PROPERTYNAME_
        ' constants.
        SetAttribute(xElement, "initialBoundaries", Me.InitialBoundaries)
        SetAttribute(xElement, "localizationType", Me.LocalizationType)
        SetAttribute(xElement, "defaultLocalizationType", CInt(Me.DefaultLocalizationType))
        SetAttribute(xElement, "allowedGeometries", Me.AllowedGeometries)
        Return xElement
    End Function
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As XmlElement) As Localization

        If currentElement.Name <> GetType(Localization).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Localization).Name, currentElement.Name))
        End If

        Dim item As New Localization(provider)
        ' BaseFromXml fills the common control attributes before the attributes of this class are
        ' read.
        XamlControl.BaseFromXml(provider, currentElement, item)
        If currentElement.HasAttribute("initialBoundaries") Then
            item.InitialBoundaries = SerializableObject.GetString(currentElement, "initialBoundaries")
        End If
        If currentElement.HasAttribute("localizationType") Then
            Dim localizationTypesString = SerializableObject.GetString(currentElement, "localizationType")
            ' An id string the helper rejects is replaced by the string of all localization-type
            ' ids, so a bad value widens the choice to every type instead of failing the load.
            If LocalizationTypesEnumsHelper.CheckValidItemsIdsString(localizationTypesString, LOCALIZATIONIDS_DELIMITER) Then
                item.LocalizationType = localizationTypesString
            Else
                item.LocalizationType = LocalizationTypesEnumsHelper.GetAllItemsIdsString(LOCALIZATIONIDS_DELIMITER)
            End If
        End If
        If currentElement.HasAttribute("defaultLocalizationType") Then
            ' The integer is cast without a check, so a number outside the enum is kept as it is.
            item.DefaultLocalizationType = CType(SerializableObject.GetInteger(currentElement, "defaultLocalizationType"), LocalizationTypes)
        End If
        If currentElement.HasAttribute("allowedGeometries") Then
            Dim allowedGeometriesString = SerializableObject.GetString(currentElement, "allowedGeometries")
            ' Geometries follow the same rule: a rejected string becomes the string of all
            ' geometry ids.
            If GeometryTypesEnumsHelper.CheckValidItemsIdsString(allowedGeometriesString, LOCALIZATIONIDS_DELIMITER) Then
                item.AllowedGeometries = allowedGeometriesString
            Else
                item.AllowedGeometries = GeometryTypesEnumsHelper.GetAllItemsIdsString(LOCALIZATIONIDS_DELIMITER)
            End If
        End If
        Return item
    End Function
End Class
End Namespace
