' Records one tracking entry: a tracking job number, a user, a table and record pair, a date and
' free-text custom information, all held as plain fields behind simple properties. Shared methods
' route saving and loading (all entries, by id, or by user) through the provider's tracking
' component, each rejecting a Nothing provider first. ToXml writes every field as an attribute.
' FromXml reads the same attribute names back after confirming the element is named after the
' class, so the two must change together.
Imports GartaNia.Fundamentals.Model.Providers
Imports System.Xml

Namespace Model.Diagnostics
Public Class GartaniaTracking
    Inherits GartaNiaObject

#Region " Constructors "

    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Backing fields for the properties below; ToXml reads these fields directly rather than going
    ''' through the properties.
    ''' </summary>
    Private _GartaniaTrackingId As Integer
    Private _TrackingJob As Integer
    Private _UserId As Integer
    Private _TableId As Integer
    Private _RecordId As Integer
    Private _TrackingDate As DateTime
    Private _CustomInfo As String

    Public Property GartaniaTrackingId() As Integer
        Get
            Return Me._GartaniaTrackingId
        End Get
        Set(ByVal value As Integer)
            Me._GartaniaTrackingId = value
        End Set
    End Property

    Public Property TrackingJob() As Integer
        Get
            Return Me._TrackingJob
        End Get
        Set(ByVal value As Integer)
            Me._TrackingJob = value
        End Set
    End Property

    Public Property UserId() As Integer
        Get
            Return Me._UserId
        End Get
        Set(ByVal value As Integer)
            Me._UserId = value
        End Set
    End Property

    Public Property TableId() As Integer
        Get
            Return Me._TableId
        End Get
        Set(ByVal value As Integer)
            Me._TableId = value
        End Set
    End Property

    Public Property RecordId() As Integer
        Get
            Return Me._RecordId
        End Get
        Set(ByVal value As Integer)
            Me._RecordId = value
        End Set
    End Property

    Public Property TrackingDate() As DateTime
        Get
            Return Me._TrackingDate
        End Get
        Set(ByVal value As DateTime)
            Me._TrackingDate = value
        End Set
    End Property

    Public Property CustomInfo() As String
        Get
            Return Me._CustomInfo
        End Get
        Set(ByVal value As String)
            Me._CustomInfo = value
        End Set
    End Property

#End Region

#Region " Serialization "

    ''' <summary>
    ''' Attribute names here must match those read in FromXml. The date and custom info are written
    ''' in a different order from the properties, which makes no difference for attributes.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim element As XmlElement = MyBase.ToXml(parentElement)
        SetAttribute(element, "gartaniaTrackingId", Me._GartaniaTrackingId)
        SetAttribute(element, "trackingJob", Me._TrackingJob)
        SetAttribute(element, "userId", Me._UserId)
        SetAttribute(element, "trackingDate", Me._TrackingDate)
        SetAttribute(element, "tableId", Me._TableId)
        SetAttribute(element, "recordId", Me._RecordId)
        SetAttribute(element, "customInfo", Me._CustomInfo)
        Return element
    End Function

    ''' <summary>
    ''' Shadows hides any inherited member named FromXml, so this version runs only when called
    ''' through GartaniaTracking.
    ''' </summary>
    Public Shared Shadows Function FromXml(provider As Provider, currentElement As XmlElement) As GartaniaTracking
        ' Rejects any element not named "GartaniaTracking".
        If currentElement.Name <> GetType(GartaniaTracking).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(GartaniaTracking).Name, currentElement.Name))
        ' Each property is filled from the attribute ToXml wrote for it, in the same order.
        Dim gartaniaTracking As New GartaniaTracking(provider)
        gartaniaTracking.GartaniaTrackingId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "gartaniaTrackingId")
        gartaniaTracking.TrackingJob = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "trackingJob")
        gartaniaTracking.UserId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "userId")
        gartaniaTracking.TrackingDate = GartaNia.Fundamentals.SerializableObject.GetDate(currentElement, "trackingDate")
        gartaniaTracking.TableId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "tableId")
        gartaniaTracking.RecordId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "recordId")
        gartaniaTracking.CustomInfo = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "customInfo")
        Return gartaniaTracking
    End Function

#End Region

#Region " Methods "

    Public Overrides Sub Reload()
        ' dummy
    End Sub

    ''' <summary>
    ''' Returns the integer produced by the provider's tracking component for the saved record.
    ''' </summary>
    Public Shared Function Save(provider As Provider, gartaniaTracker As GartaniaTracking) As Integer
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.GartaniaTracking.Save(gartaniaTracker)
    End Function

    ''' <summary>
    ''' Returns the provider's full list of tracking entries.
    ''' </summary>
    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of GartaniaTracking)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.GartaniaTracking.LoadAll()
    End Function

    ''' <summary>
    ''' An id of 0 means no record, and Nothing is returned before the provider is even checked, so
    ''' LoadById(Nothing, 0) does not throw. Any other id needs a provider. A negative id such as -3
    ''' throws ArgumentOutOfRangeException under the parameter name "gartaniaTrackingId".
    ''' </summary>
    Public Shared Function LoadById(provider As Provider, id As Integer) As GartaniaTracking
        If id = 0 Then
            Return Nothing
        Else
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            If id <= 0 Then Throw New ArgumentOutOfRangeException("gartaniaTrackingId", id, "The parameter has the value of 0 or below")
            Return provider.GartaniaTracking.LoadById(id)
        End If
    End Function

    ''' <summary>
    ''' The user id is not checked; any value, including 0 or a negative number, is passed to the
    ''' provider as is.
    ''' </summary>
    Public Shared Function LoadByUserId(provider As Provider, userId As Integer) As GartaNiaObjectList(Of GartaniaTracking)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.GartaniaTracking.LoadByUserId(userId)
    End Function

#End Region

End Class
End Namespace
