' Declares five abstract diagnostics providers. One loads a single Diagnostics object, one stores
' and queries tracking entries by id or user, one saves and reloads event entries, one manages
' services by name and host, and one saves and reloads service statuses. Each forwards its
' Provider to ProviderBase. All except Service also parse XML through their model's shared FromXml
' with that Provider.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Diagnostics

Namespace Model.Providers
    Public MustInherit Class Diagnostics
        Inherits ProviderBase(Of Model.Diagnostics.Diagnostics)

        ''' <summary>
        ''' Takes no arguments and returns one object, so the subclass gathers everything it reports
        ''' by itself.
        ''' </summary>
        Public MustOverride Function Load() As Model.Diagnostics.Diagnostics

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Diagnostics.Diagnostics
            Return Model.Diagnostics.Diagnostics.FromXml(Provider, currentElement)
        End Function
    End Class

    Public MustInherit Class GartaniaTracking
        Inherits ProviderBase(Of Model.Diagnostics.GartaniaTracking)

        Public MustOverride Function Save(gartaniaTracking As Model.Diagnostics.GartaniaTracking) As Integer
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.Diagnostics.GartaniaTracking)
        Public MustOverride Function LoadById(gartaniaTrackingId As Integer) As Model.Diagnostics.GartaniaTracking
        ''' <summary>
        ''' Returns a list, since one user id can match several tracking entries.
        ''' </summary>
        Public MustOverride Function LoadByUserId(userId As Integer) As GartaNiaObjectList(Of Model.Diagnostics.GartaniaTracking)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Diagnostics.GartaniaTracking
            Return Model.Diagnostics.GartaniaTracking.FromXml(Provider, currentElement)
        End Function
    End Class

    Public MustInherit Class EventEntry
        Inherits ProviderBase(Of Model.Diagnostics.EventEntry)

        ''' <summary>
        ''' This Save is a Sub, unlike GartaniaTracking's Save, which returns an Integer.
        ''' </summary>
        Public MustOverride Sub Save(eventEntry As Model.Diagnostics.EventEntry)
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.Diagnostics.EventEntry)
        ''' <summary>
        ''' Reload has no arguments or result; a subclass defines what it refreshes.
        ''' </summary>
        Public MustOverride Sub Reload()

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Diagnostics.EventEntry
            Return Model.Diagnostics.EventEntry.FromXml(Provider, currentElement)
        End Function
    End Class

    Public MustInherit Class Service
        Inherits ProviderBase(Of Model.Diagnostics.Service)

        Public MustOverride Sub Save(service As Model.Diagnostics.Service)
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Diagnostics.Service)
        Public MustOverride Sub Delete(service As Model.Diagnostics.Service)
        ''' <summary>
        ''' TrackActivity takes the whole Service object rather than an id.
        ''' </summary>
        Public MustOverride Sub TrackActivity(service As Model.Diagnostics.Service)
        ''' <summary>
        ''' This lookup narrows by both name and host, while LoadByName below uses the name alone.
        ''' </summary>
        Public MustOverride Function LoadByNameAndHost(serviceName As String, host As String) As Model.Diagnostics.Service
        Public MustOverride Function LoadByName(serviceName As String) As Model.Diagnostics.Service
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
    End Class

    Public MustInherit Class ServiceStatus
        Inherits ProviderBase(Of Model.Diagnostics.ServiceStatus)

        Public MustOverride Sub Save(serviceStatus As Model.Diagnostics.ServiceStatus)
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.Diagnostics.ServiceStatus)
        ''' <summary>
        ''' Follows the same Save, LoadAll and Reload shape as EventEntry, applied to ServiceStatus
        ''' objects.
        ''' </summary>
        Public MustOverride Sub Reload()
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Diagnostics.ServiceStatus
            Return Model.Diagnostics.ServiceStatus.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
