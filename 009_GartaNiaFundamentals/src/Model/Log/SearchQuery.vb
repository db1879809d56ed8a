' Holds the filter and paging settings for a log search and turns them into XML attributes and
' back. Each of the three id lists is exposed both as a typed list and as a delimited string.
' ToXml writes only the string forms, and FromXml reads them back through their Friend setters.
' The list getters create an empty list on first read, so they never return Nothing. FromXml
' checks the element's tag name before it reads any attribute.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums

Namespace Model.Log
  Public Class SearchQuery
    Inherits GartaNiaObject

#Region " Class variables "

    ''' <summary>
    ''' One separator is shared by all three string properties, so Join in ToXml and Split in
    ''' FromXml agree; XML written with a different value would not split the same way.
    ''' </summary>
    Private Const LIST_DELIMITER = ";"

#End Region

#Region " Constructor "

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' The constructor is Friend, so outside code builds queries here, and a Nothing provider is
    ''' rejected before it reaches the base constructor.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As SearchQuery
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New SearchQuery(provider)
    End Function

#End Region

#Region " Instance variables "

    ''' <summary>
    ''' Defaults are TableId Patient, ids of 0, a page size of 100 and the first page at index 0;
    ''' StartDate and FinishDate start at Date's default value.
    ''' </summary>
    Private _TableId As TableId = TableId.Patient
    Private _RecordId As Integer = 0
    Private _ActionIdList As List(Of GartaNia.Fundamentals.Model.Log.LogEntry.ActionType)
    Private _UserIdList As List(Of Integer)
    Private _TableIdList As List(Of Integer)
    Private _StartDate As Date
    Private _FinishDate As Date
    Private _ReferenceRecordId As Integer = 0
    Private _ItemsPerPage As Integer = 100
    Private _PageIndex As Integer = 0

#End Region

#Region " Properties "

    Public Property TableId As TableId
      Get
        Return _TableId
      End Get
      Set(value As TableId)
        _TableId = value
      End Set
    End Property

    Public Property RecordId As Integer
      Get
        Return _RecordId
      End Get
      Set(value As Integer)
        _RecordId = value
      End Set
    End Property

    ''' <summary>
    ''' The list is created on first read, so callers can Add to it directly; if Nothing is
    ''' assigned, the next read replaces it with a new empty list.
    ''' </summary>
    Public Property ActionIdList As List(Of GartaNia.Fundamentals.Model.Log.LogEntry.ActionType)
      Get
        If _ActionIdList Is Nothing Then
          _ActionIdList = New List(Of GartaNia.Fundamentals.Model.Log.LogEntry.ActionType)
        End If

        Return _ActionIdList
      End Get
      Set
        _ActionIdList = Value
      End Set
    End Property

    ''' <summary>
    ''' The getter reads through ActionIdList, so an unset list is joined as an empty list. The
    ''' Friend setter swaps in a new list instance, so a list reference taken earlier no longer
    ''' belongs to this query.
    ''' </summary>
    Public Property ActionIdString As String
      Get
        Return Functions.String(Of GartaNia.Fundamentals.Model.Log.LogEntry.ActionType).Join(ActionIdList, LIST_DELIMITER)
      End Get
      Friend Set(value As String)
        ActionIdList = Functions.String(Of GartaNia.Fundamentals.Model.Log.LogEntry.ActionType).Split(value, LIST_DELIMITER)
      End Set
    End Property

    Public Property UserIdList As List(Of Integer)
      Get
        If _UserIdList Is Nothing Then
          _UserIdList = New List(Of Integer)
        End If

        Return _UserIdList
      End Get
      Set
        _UserIdList = Value
      End Set
    End Property

    ''' <summary>
    ''' Follows the same join and split pattern as ActionIdString, with integer user ids.
    ''' </summary>
    Public Property UserIdString As String
      Get
        Return Functions.String(Of Integer).Join(UserIdList, LIST_DELIMITER)
      End Get
      Friend Set(value As String)
        UserIdList = Functions.String(Of Integer).Split(value, LIST_DELIMITER)
      End Set
    End Property

    Public Property TableIdList As List(Of Integer)
      Get
        If _TableIdList Is Nothing Then
          _TableIdList = New List(Of Integer)
        End If

        Return _TableIdList
      End Get
      Set
        _TableIdList = Value
      End Set
    End Property

    ''' <summary>
    ''' This list of integers is separate from the single TableId enum property, and both are
    ''' written to the XML.
    ''' </summary>
    Public Property TableIdString As String
      Get
        Return Functions.String(Of Integer).Join(TableIdList, LIST_DELIMITER)
      End Get
      Friend Set(value As String)
        TableIdList = Functions.String(Of Integer).Split(value, LIST_DELIMITER)
      End Set
    End Property

    Public Property StartDate As Date
      Get
        Return _StartDate
      End Get
      Set(value As Date)
        _StartDate = value
      End Set
    End Property

    Public Property FinishDate As Date
      Get
        Return _FinishDate
      End Get
      Set(value As Date)
        _FinishDate = value
      End Set
    End Property

    Public Property ReferenceRecordId As Integer
      Get
        Return _ReferenceRecordId
      End Get
      Set(value As Integer)
        _ReferenceRecordId = value
      End Set
    End Property

    Public Property ItemsPerPage As Integer
      Get
        Return _ItemsPerPage
      End Get
      Set(value As Integer)
        _ItemsPerPage = value
      End Set
    End Property

    Public Property PageIndex As Integer
      Get
        Return _PageIndex
      End Get
      Set(value As Integer)
        _PageIndex = value
      End Set
    End Property

    Public Overrides Sub Reload()
    End Sub

#End Region

#Region " Serialization "

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

      ' The enum is stored as its integer value and cast back with CType in FromXml, so
      ' renumbering the enum members changes what a stored query means.
      SetAttribute(currentElement, "tableId", DirectCast(TableId, Integer))
      SetAttribute(currentElement, "recordId", RecordId)
      SetAttribute(currentElement, "actionIdString", ActionIdString)
      SetAttribute(currentElement, "userIdString", UserIdString)
      SetAttribute(currentElement, "tableIdString", TableIdString)
      SetAttribute(currentElement, "startDate", StartDate)
      SetAttribute(currentElement, "finishDate", FinishDate)
      SetAttribute(currentElement, "referenceRecordId", ReferenceRecordId)
      SetAttribute(currentElement, "itemsPerPage", ItemsPerPage)
      SetAttribute(currentElement, "pageIndex", PageIndex)

      Return currentElement
    End Function

    Public Shared Shadows Function FromXml(provider As Provider, currentElement As XmlElement) As SearchQuery
      Dim query = New SearchQuery(provider)

      ' The tag must equal the class name, "SearchQuery"; any other element throws an
      ' ArgumentException before any attribute is read.
      If currentElement.Name <> GetType(SearchQuery).Name Then
        Throw New ArgumentException(
          $"The tag name of the current element in the XML is not correct. Expected: {GetType(SearchQuery).Name}. Was {currentElement.Name}.")
      End If

      ' The initializer assigns through the property setters, so each string attribute is split
      ' into a fresh list in the new query.
      Return New SearchQuery(provider) With {
        .TableId = CType(GetInteger(currentElement, "tableId"), TableId),
        .RecordId = GetInteger(currentElement, "recordId"),
        .ActionIdString = GetString(currentElement, "actionIdString"),
        .UserIdString = GetString(currentElement, "userIdString"),
        .TableIdString = GetString(currentElement, "tableIdString"),
        .StartDate = GetDate(currentElement, "startDate"),
        .FinishDate = GetDate(currentElement, "finishDate"),
        .ReferenceRecordId = GetInteger(currentElement, "referenceRecordId"),
        .ItemsPerPage = GetInteger(currentElement, "itemsPerPage"),
        .PageIndex = GetInteger(currentElement, "pageIndex")
      }
    End Function

#End Region

  End Class
End Namespace
