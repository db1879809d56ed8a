' Holds one diagnostic event: which source raised it, its severity, a name and message, and when
' it was first created and last found. Create sets the source and severity, and the remaining
' fields are set through properties or filled by FromXml. Saving, reloading and loading all
' entries pass through the provider's event entry component. ToXml and FromXml turn an entry into
' an XML element with one attribute per field and back. Created is kept in universal time, and
' Created_LocalTime converts on each read and write.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Diagnostics
Public Class EventEntry
    Inherits GartaNiaObject

#Region " Consts "

    ''' <summary>
    ''' Limits published for callers; the Name and Message setters here store a string of any
    ''' length.
    ''' </summary>
    Public Const NameMaxLength As Integer = 50
    Public Const MessageMaxLength As Integer = 1000

#End Region

#Region " Enumerations "

    ''' <summary>
    ''' Implicit numbering gives Warning 1 and Error 2. FromXml maps a stored "eventType" of 2 back
    ''' to Error, so the order of members must not change.
    ''' </summary>
    Public Enum EventEntryType
        Information = 0
        Warning
        [Error]
    End Enum

#End Region

#Region " Field declarations "

    Private _EventEntryId As Integer
    Private _EventSource As Model.Diagnostics.Diagnostics.DiagnosticsSourceType
    Private _EventType As EventEntryType
    Private _Name As String
    Private _Message As String
    Private _Created As Date
    Private _LastFound As Date

#End Region

#Region " Creation "

    ''' <summary>
    ''' The provider must not be Nothing; Name, Message and both dates are left at their defaults.
    ''' </summary>
    Public Shared Function Create(provider As Provider, source As Model.Diagnostics.Diagnostics.DiagnosticsSourceType, eventEntryType As EventEntryType) As EventEntry
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Dim entry = New EventEntry(provider) With {
                                        .EventSource = source,
                                        .EventType = eventEntryType
                                    }

        Return entry
    End Function

#End Region

#Region " Public properties "

    Public Property EventEntryId() As Integer
        Get
            Return _EventEntryId
        End Get
        Set(ByVal value As Integer)
            _EventEntryId = value
        End Set
    End Property

    ''' <summary>
    ''' The setter is Friend, so code outside this assembly can choose the source only through
    ''' Create.
    ''' </summary>
    Public Property EventSource() As Model.Diagnostics.Diagnostics.DiagnosticsSourceType
        Get
            Return _EventSource
        End Get
        Friend Set(value As Model.Diagnostics.Diagnostics.DiagnosticsSourceType)
            _EventSource = value
        End Set
    End Property

    Public Property EventType() As EventEntryType
        Get
            Return _EventType
        End Get
        Set(ByVal value As EventEntryType)
            _EventType = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(ByVal value As String)
            _Message = value
        End Set
    End Property

    Public Property Created() As Date
        Get
            Return _Created
        End Get
        Set(ByVal value As Date)
            _Created = value
        End Set
    End Property

    ''' <summary>
    ''' Converts on each access, treating the stored value as universal time. With a local offset of
    ''' +2 hours, setting 14:00 here stores 12:00 in Created, and reading this property gives 14:00
    ''' again.
    ''' </summary>
    Public Property Created_LocalTime() As Date
        Get
            Return _Created.ToLocalTime
        End Get
        Set(ByVal value As Date)
            _Created = value.ToUniversalTime
        End Set
    End Property

    Public Property LastFound() As Date
        Get
            Return _LastFound
        End Get
        Set(value As Date)
            _LastFound = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Reload passes no entry to the provider, whereas Save passes this instance.
    ''' </summary>
    Public Overrides Sub Reload()
        Provider.EventEntry.Reload()
    End Sub

    Public Sub Save()
        Provider.EventEntry.Save(Me)
    End Sub

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of EventEntry)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.EventEntry.LoadAll()
    End Function

#Region " Serialization "

    ''' <summary>
    ''' Writes each field as an attribute under the names FromXml reads, then attaches the element
    ''' to the parent before returning it.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim element As XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(element, "eventEntryId", EventEntryId)
        SetAttribute(element, "eventSource", EventSource)
        SetAttribute(element, "eventType", EventType)
        SetAttribute(element, "name", Name)
        SetAttribute(element, "message", Message)
        SetAttribute(element, "created", Created)
        SetAttribute(element, "lastFound", LastFound)

        parentElement.AppendChild(element)

        Return element
    End Function

    ''' <summary>
    ''' Reads attributes by the names ToXml writes. The integers for source and type are converted
    ''' to the enums without a range check, so an unknown number is kept as an unnamed enum value.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As EventEntry
        Dim eventEntry As New EventEntry(provider)
        eventEntry.EventEntryId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "eventEntryId")
        eventEntry.EventSource = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "eventSource")
        eventEntry.EventType = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "eventType")
        eventEntry.Name = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "name")
        eventEntry.Message = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "message")
        eventEntry.Created = GartaNia.Fundamentals.SerializableObject.GetDate(currentElement, "created")
        eventEntry.LastFound = GartaNia.Fundamentals.SerializableObject.GetDate(currentElement, "lastFound")

        Return eventEntry
    End Function
#End Region

#Region " Constructors "

    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)

    End Sub

#End Region

End Class
End Namespace
