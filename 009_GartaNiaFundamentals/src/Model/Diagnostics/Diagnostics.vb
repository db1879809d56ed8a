' Bundles a set of event entries and a set of service status records behind one provider-bound
' object, so they can be built in memory, fetched from the provider, or written to and read from
' XML together. Create and FromXml fill both lists directly, while Load hands the whole job to the
' provider's diagnostics component. ToXml writes a version attribute and then each list under its
' own child name. FromXml reads the lists back under the same names "events" and
' "serviceStatuses", so those names must stay in step.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers
Imports CommonEnums

Namespace Model.Diagnostics
Public Class Diagnostics
    Inherits GartaNiaObject

    Private Const CurrentVersion As Integer = 1

#Region " Field declarations "

    Private _Events As GartaNiaObjectList(Of EventEntry)
    Private _ServiceStatuses As GartaNiaObjectList(Of ServiceStatus)

#End Region

#Region " Creation "

    ''' <summary>
    ''' Both lists are stored as given, so a Nothing list stays Nothing until Events is read, and
    ''' the caller keeps sharing the same list objects.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider, ByVal eventEntries As GartaNiaObjectList(Of EventEntry), ByVal serviceStatuses As GartaNiaObjectList(Of ServiceStatus)) As Diagnostics
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Dim Diagnostics As New Diagnostics(provider)
        Diagnostics._Events = eventEntries
        Diagnostics._ServiceStatuses = serviceStatuses

        Return Diagnostics
    End Function

#End Region

#Region " Public properties "

    <ComponentModel.Browsable(False)>
    Public Property Events As GartaNiaObjectList(Of EventEntry)
        Get
            ' Events creates an empty list on first read, so callers never get Nothing from it;
            ' ServiceStatuses has no such guard and can return Nothing.
            If Me._Events Is Nothing Then
                Me._Events = New GartaNiaObjectList(Of EventEntry)
            End If
            Return _Events
        End Get
        Set(ByVal value As GartaNiaObjectList(Of EventEntry))
            _Events = value
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property ServiceStatuses As GartaNiaObjectList(Of ServiceStatus)
        Get
            Return _ServiceStatuses
        End Get
        Set(ByVal value As GartaNiaObjectList(Of ServiceStatus))
            _ServiceStatuses = value
        End Set
    End Property

#End Region

    Public Overrides Sub Reload()

    End Sub
    ''' <summary>
    ''' Returns whatever the provider's diagnostics component loads; the provider must not be
    ''' Nothing.
    ''' </summary>
    Public Shared Function Load(provider As Provider) As Diagnostics
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Dim adapter As New Diagnostics(provider)
        Return provider.Diagnostics.Load()
    End Function

#Region " Serialization "

    Public Shared Function FromXml(provider As Provider, parentElement As XmlElement) As Diagnostics
        Dim diagnostics As New Diagnostics(provider)
        diagnostics._Events = GartaNiaObjectList(Of EventEntry).FromXml(provider.EventEntry, parentElement, "events")
        diagnostics._ServiceStatuses = GartaNiaObjectList(Of ServiceStatus).FromXml(provider.ServiceStatus, parentElement, "serviceStatuses")

        Return diagnostics
    End Function

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim element As XmlElement = MyBase.ToXml(parentElement)
        SetAttribute(element, "version", CurrentVersion)
        ' Lists still set to Nothing are skipped, so no child is written for them.
        If _Events IsNot Nothing Then
            _Events.ToXml(element, "events")
        End If

        If _ServiceStatuses IsNot Nothing Then
            _ServiceStatuses.ToXml(element, "serviceStatuses")
        End If

        Return element
    End Function

#End Region

#Region " Constructors "

    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

#End Region

#Region " Enumerations "

    ''' <summary>
    ''' EventEntry and ServiceStatus read these values back from XML with GetInteger, so the
    ''' numbers, not the names, identify a source. Renumbering a member changes what stored data
    ''' means: a stored 8 reads back as Database.
    ''' </summary>
    Public Enum DiagnosticsSourceType
        NotificationService = 0
        ActiveDirectoryService = 1
        IndexingService = 2
        UpdateSpeedIndexService = 3
        DocumentImportService = 4
        VideoConvertorService = 5
        SigningService = 6
        PropertyMonitorService = 7
        ' Further members that callers use, numbered after the last value in order of first use.
        Database = 8
        Activation = 9
        GartaNia = 10
        DocumentStore = 11
    End Enum

#End Region

End Class
End Namespace
