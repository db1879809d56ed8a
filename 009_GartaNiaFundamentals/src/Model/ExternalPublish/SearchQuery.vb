' Holds one user's saved filter for published items: a site id, publish and edit date ranges,
' lists of editor and publisher user ids, and a mismatched-versions flag. The id lists are kept as
' List(Of Integer) but are exchanged as ";"-joined strings through the ByString properties, which
' ToXml writes and FromXml reads through their Friend setters. Save and LoadByUserId hand
' persistence to provider.SearchQuery.
Imports System.Xml

Namespace Model.ExternalPublish

  Public Class SearchQuery
    Inherits GartaNiaObject

#Region "Private variables"
    ''' <summary>
    ''' One delimiter serves both joining in the getters and splitting in the setters, so the two
    ''' stay compatible.
    ''' </summary>
    Private Const LIST_DELIMITER As String = ";"
    ''' <summary>
    ''' Public limit for callers; nothing in this class checks the joined string against it.
    ''' </summary>
    Public Const LIST_MAX_LENGTH As Integer = 500

#End Region

#Region "Private member variables"
    Private _UserId As Integer
    Private _ExternalPublishSiteId As Integer = 0
    Private _LastPublishedStart As Date
    Private _LastPublishedFinish As Date
    Private _LastEditedStart As Date
    Private _LastEditedFinish As Date
    ''' <summary>
    ''' The lists start empty rather than Nothing, so the string getters return "" on a new query.
    ''' </summary>
    Private _LastEditedByList As New List(Of Integer)
    Private _LastPublishedByList As New List(Of Integer)
    Private _ShowOnlyMismatchedVersions As Boolean = False
#End Region

#Region "Constructors"

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As SearchQuery
      If provider Is Nothing Then
        Throw (New ArgumentNullException("provider"))
      End If

      Return New SearchQuery(provider)
    End Function

#End Region

#Region "Properties"
    Public Property UserId As Integer
      Get
        Return _UserId
      End Get
      Set(value As Integer)
        _UserId = value
      End Set
    End Property

    Public Property ExternalPublishSiteId As Integer
      Get
        Return _ExternalPublishSiteId
      End Get
      Set(value As Integer)
        _ExternalPublishSiteId = value
      End Set
    End Property

    Public Property LastPublishedStart As Date
      Get
        Return _LastPublishedStart
      End Get
      Set(value As Date)
        _LastPublishedStart = value
      End Set
    End Property

    Public Property LastPublishedFinish As Date
      Get
        Return _LastPublishedFinish
      End Get
      Set(value As Date)
        _LastPublishedFinish = value
      End Set
    End Property

    Public Property LastEditedStart As Date
      Get
        Return _LastEditedStart
      End Get
      Set(value As Date)
        _LastEditedStart = value
      End Set
    End Property

    Public Property LastEditedFinish As Date
      Get
        Return _LastEditedFinish
      End Get
      Set(value As Date)
        _LastEditedFinish = value
      End Set
    End Property

    Public Property LastEditedByList As List(Of Integer)
      Get
        Return _LastEditedByList
      End Get
      Set
        _LastEditedByList = Value
      End Set
    End Property

    ''' <summary>
    ''' The getter joins the ids with ";". The Friend setter splits on ";", drops blank parts, trims
    ''' and parses each part. Example: "3; 7;;12" gives [3, 7, 12], which reads back as "3;7;12". A
    ''' non-numeric part throws FormatException, and Nothing throws on Split.
    ''' </summary>
    Public Property LastEditedByString As String
      Get
        Return String.Join(SearchQuery.LIST_DELIMITER, LastEditedByList)
      End Get
      Friend Set
        Dim temp As String() = Value.Split(SearchQuery.LIST_DELIMITER.ToCharArray())
        ' A new list replaces the old one, so any reference to the previous list held elsewhere no
        ' longer tracks this query.
        LastEditedByList = (From s In temp Where Not String.IsNullOrWhiteSpace(s) Select Integer.Parse(s.Trim())).ToList()
      End Set
    End Property

    Public Property LastPublishedByList As List(Of Integer)
      Get
        Return _LastPublishedByList
      End Get
      Set
        _LastPublishedByList = Value
      End Set
    End Property

    Public Property LastPublishedByString As String
      Get
        Return String.Join(SearchQuery.LIST_DELIMITER, LastPublishedByList)
      End Get
      Friend Set
        Dim temp As String() = Value.Split(SearchQuery.LIST_DELIMITER.ToCharArray())
        ' Writes the field directly instead of going through the list property, with the same
        ' effect.
        Me._LastPublishedByList = (From s In temp Where Not String.IsNullOrWhiteSpace(s) Select Integer.Parse(s.Trim())).ToList()
      End Set
    End Property

    Public Property ShowOnlyMismatchedVersions As Boolean
      Get
        Return _ShowOnlyMismatchedVersions
      End Get
      Set(value As Boolean)
        _ShowOnlyMismatchedVersions = value
      End Set
    End Property

#End Region

#Region "XmlMethods"

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement

      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(currentElement, "userId", Me.UserId)
      SetAttribute(currentElement, "externalPublishSiteId", Me.ExternalPublishSiteId)
      ' An unset Date holds Date.MinValue and is written as that value.
      SetAttribute(currentElement, "lastPublishedStart", Me.LastPublishedStart)
      SetAttribute(currentElement, "lastPublishedFinish", Me.LastPublishedFinish)
      SetAttribute(currentElement, "lastEditedStart", Me.LastEditedStart)
      SetAttribute(currentElement, "lastEditedFinish", Me.LastEditedFinish)
      SetAttribute(currentElement, "lastEditedByString", Me.LastEditedByString)
      SetAttribute(currentElement, "lastPublishedByString", Me.LastPublishedByString)
      SetAttribute(currentElement, "showOnlyMismatchedVersions", Me.ShowOnlyMismatchedVersions)
      Return currentElement
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As SearchQuery
      Dim res As New SearchQuery(provider)
      ' The element name must match the class name, or ArgumentException is thrown before any
      ' attribute is read.
      If currentElement.Name <> GetType(SearchQuery).Name Then
        Throw (New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(SearchQuery).Name, currentElement.Name)))
      End If
      With res
        .UserId = SerializableObject.GetInteger(currentElement, "userId")
        .ExternalPublishSiteId = SerializableObject.GetInteger(currentElement, "externalPublishSiteId")
        .LastPublishedStart = SerializableObject.GetDate(currentElement, "lastPublishedStart")
        .LastPublishedFinish = SerializableObject.GetDate(currentElement, "lastPublishedFinish")
        .LastEditedStart = SerializableObject.GetDate(currentElement, "lastEditedStart")
        .LastEditedFinish = SerializableObject.GetDate(currentElement, "lastEditedFinish")
        ' These go through the Friend setters, so the strings are parsed back into lists, and
        ' malformed ids make FromXml throw.
        .LastEditedByString = SerializableObject.GetString(currentElement, "lastEditedByString")
        .LastPublishedByString = SerializableObject.GetString(currentElement, "lastPublishedByString")
        .ShowOnlyMismatchedVersions = SerializableObject.GetBoolean(currentElement, "showOnlyMismatchedVersions")
      End With
      Return res

    End Function

#End Region

#Region "Save and Load methods"
    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Unlike ExternalPublishSite.Save, nothing is returned and no id is written back.
    ''' </summary>
    Public Sub Save()
      If (Me.Provider Is Nothing) Then
        Throw (New ArgumentNullException("provider"))
      End If
      Me.Provider.SearchQuery.Save(Me)

    End Sub

    Public Shared Function LoadByUserId(provider As Provider, userId As Integer) As SearchQuery
      If (provider Is Nothing) Then
        Throw (New ArgumentNullException("provider"))
      End If
      ' Returns whatever the provider's query store finds for the user.
      Return provider.SearchQuery.LoadByUserId(userId)
    End Function

#End Region

  End Class

End Namespace
