' Holds a user's address-book list settings: which contact kinds to show, the search text and the
' letter-mailing filter. PackXml writes these, with id and userid, as attributes inside an
' "object" wrapper in the inherited Xml string. UnPackXml reads them back, treating every
' attribute as optional. LoadByUserId returns at most one stored instance per user.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.LetterMailing.LetterMailingList
Imports GartaNia.CommonEnums

Namespace Model.Preferences
Public Class AddressBookUserPreferences : Inherits UserPreferences

    ''' <summary>
    ''' Defaults to 0, which is none of the named FilterOptions values, until it is set or unpacked.
    ''' </summary>
    Private _FilterOption As FilterOptions
    Private _SearchFor As String
    Private _LetterMailingFilter As FilterType = FilterType.All

    ''' <summary>
    ''' PackXml stores these as raw integers through CInt, so renumbering a member changes how
    ''' existing saved XML is read.
    ''' </summary>
    Enum FilterOptions
        Companies = 8
        Persons = 7
        Both = 99
    End Enum

    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        Me.Type = UserPreferencesEnum.AddressBookPreferences
    End Sub

    ''' <summary>
    ''' Unlike the search preferences, this also writes userid. The enums are written as integers,
    ''' for example Both as "99".
    ''' </summary>
    Public Overrides Sub PackXml()
        Dim xmlDoc As New XmlDocument()
        Dim objectNode As XmlElement = xmlDoc.CreateElement("object")
        Dim node As XmlElement = objectNode.OwnerDocument.CreateElement(Me.GetType().Name)
        objectNode.AppendChild(node)
        xmlDoc.AppendChild(objectNode)
        SetAttribute(node, "id", Me.Id)
        SetAttribute(node, "userid", Me.UserId)
        SetAttribute(node, "filterOption", CInt(Me.FilterOption))
        SetAttribute(node, "searchFor", Me.SearchFor)
        SetAttribute(node, "letterMailingFilter", CInt(Me.LetterMailingFilter))
        Xml = xmlDoc.OuterXml
    End Sub

    ''' <summary>
    ''' Each attribute is read only when present, so a missing one leaves the current value, for
    ''' example LetterMailingFilter stays All.
    ''' </summary>
    Public Overrides Sub UnPackXml()
        Dim xmlDoc As New XmlDocument()
        xmlDoc.LoadXml(Xml)

        Dim node As XmlElement = TryCast(xmlDoc.SelectSingleNode("object"), XmlElement)
        Dim userPreferencesNode As XmlElement

        If node IsNot Nothing AndAlso node.HasChildNodes AndAlso node.ChildNodes.Count > 0 Then
            userPreferencesNode = TryCast(node.ChildNodes.Item(0), XmlElement)
        Else
            userPreferencesNode = TryCast(xmlDoc.SelectSingleNode("/*"), XmlElement)
        End If

        If userPreferencesNode IsNot Nothing Then
            If userPreferencesNode.HasAttribute("userid") Then
                Me.UserId = GetInteger(userPreferencesNode, "userid")
            End If
            If userPreferencesNode.HasAttribute("id") Then
                Me.Id = GetInteger(userPreferencesNode, "id")
            End If
            If userPreferencesNode.HasAttribute("filterOption") Then
                ' CType does not check the number, so an unknown value such as 5 is kept as an
                ' unnamed FilterOptions value.
                Me.FilterOption = CType(GetInteger(userPreferencesNode, "filterOption"), FilterOptions)
            End If
            If userPreferencesNode.HasAttribute("searchFor") Then
                Me.SearchFor = GetString(userPreferencesNode, "searchFor")
            End If
            If userPreferencesNode.HasAttribute("letterMailingFilter") Then
                Me.LetterMailingFilter = CType(GetInteger(userPreferencesNode, "letterMailingFilter"), FilterType)
            End If
        End If
    End Sub

#Region "Property bag"

    Property FilterOption() As FilterOptions
        Get
            Return _FilterOption
        End Get
        Set(ByVal Value As FilterOptions)
            _FilterOption = Value
        End Set
    End Property

    Property SearchFor() As String
        Get
            Return _SearchFor
        End Get
        Set(ByVal Value As String)
            _SearchFor = Value
        End Set
    End Property

    ''' <summary>
    ''' Comparing an enum to Nothing tests for 0. The getter therefore turns a zero value into
    ''' FilterType.All and stores it, so an unpacked or assigned 0 always reads back as All.
    ''' </summary>
    Public Property LetterMailingFilter() As FilterType
        Get
            If _LetterMailingFilter = Nothing Then
                _LetterMailingFilter = FilterType.All
            End If
            Return _LetterMailingFilter
        End Get
        Set(value As FilterType)
            _LetterMailingFilter = value
        End Set
    End Property

#End Region

#Region "Shared methods"

    Public Shared Function Create(ByVal provider As Provider) As AddressBookUserPreferences
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New AddressBookUserPreferences(provider)
    End Function

    ''' <summary>
    ''' Returns only the first stored entry, or Nothing when there are none. Any further entries are
    ''' ignored, and CType throws if the first entry is not this type.
    ''' </summary>
    Public Shared Function LoadByUserId(ByVal provider As Provider, ByVal userId As Integer) As AddressBookUserPreferences
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Dim preferences As GartaNiaObjectList(Of UserPreferences) = provider.UserPreferences.LoadByUserIdNew(userId, UserPreferencesEnum.AddressBookPreferences)
        If Not preferences Is Nothing AndAlso preferences.Count > 0 Then
            Return CType(preferences(0), AddressBookUserPreferences)
        Else
            Return Nothing
        End If
    End Function

#End Region

End Class
End Namespace
