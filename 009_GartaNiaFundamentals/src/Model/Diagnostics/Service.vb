' Describes an installed service: its names, description, the host it runs on, its location and
' version, when it was first and last reported, and whether it is obsolete. Instances come from
' Create, from FromXml or from the provider's service component. That component also handles
' saving, deleting, lookups by name or by name and host, and activity tracking. ToXml writes each
' property as an attribute, and FromXml reads the same names back after checking that the element
' is named after the class.
Imports System.Runtime.InteropServices
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Diagnostics
Public Class Service
    Inherits GartaNiaObject

#Region " Creation "

    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Rejects a Nothing provider. Every string property of the new service starts as an empty
    ''' string except ObsoleteServiceName.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As Service
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return New Service(provider)
    End Function

#End Region

#Region " Public properties "

    ''' <summary>
    ''' Initialised to empty so a new service does not hold Nothing in these fields; FromXml
    ''' replaces them with whatever GetString returns.
    ''' </summary>
    Public Property Name As String = String.Empty
    Public Property DisplayName As String = String.Empty
    Public Property Description As String = String.Empty
    Public Property Host As String = String.Empty
    ''' <summary>
    ''' This field might be removed in the future, as location can be extracted from the host and version.
    ''' 
    ''' If it is stored, service can be running as windows app which it is properly running on the host at server to get the full path
    ''' Should match the shadow copy location under ProgramData in the future, for now there is no active shadow copy so we track this as a service location.
    ''' </summary>
    Public Property Location As String = String.Empty

    Public Property Version As String = String.Empty

    Public Property FirstReportedDate As Date
    Public Property LastReportedDate As Date

    Public Property Obsolete As Boolean
    ''' <summary>
    ''' Unlike the strings above, this one starts as Nothing.
    ''' </summary>
    Public Property ObsoleteServiceName As String
#End Region

#Region " Methods "

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of Service)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.Service.LoadAll()
    End Function

    ''' <summary>
    ''' Both name and host are passed to the provider unchanged; neither is checked here.
    ''' </summary>
    Public Shared Function LoadByNameAndHost(provider As Provider, serviceName As String, host As String) As Service
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.Service.LoadByNameAndHost(serviceName, host)
    End Function

    Public Shared Function LoadByName(provider As Provider, serviceName As String) As Service
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.Service.LoadByName(serviceName)
    End Function

    ''' <summary>
    ''' Persists this instance through the provider that the constructor stored on the object.
    ''' </summary>
    Public Sub Save()
        Provider.Service.Save(Me)
    End Sub

    ''' <summary>
    ''' Deletion is left entirely to the provider; the service argument is not checked here.
    ''' </summary>
    Public Shared Sub Delete(provider As Provider, service As Service)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        provider.Service.Delete(service)
    End Sub

    ''' <summary>
    ''' Passes the service to the provider's activity tracking without checking the service
    ''' argument.
    ''' </summary>
    Public Shared Sub TrackActivity(provider As Provider, service As Service)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        provider.Service.TrackActivity(service)
    End Sub


#End Region

#Region " Serialization "

    ''' <summary>
    ''' Every property is written, including empty strings and the Obsolete flag, under the names
    ''' FromXml reads.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim element As XmlElement = MyBase.ToXml(parentElement)
        SetAttribute(element, "name", Name)
        SetAttribute(element, "displayName", DisplayName)
        SetAttribute(element, "description", Description)
        SetAttribute(element, "host", Host)
        SetAttribute(element, "location", Location)
        SetAttribute(element, "version", Version)
        SetAttribute(element, "firstReportedDate", FirstReportedDate)
        SetAttribute(element, "lastReportedDate", LastReportedDate)

        SetAttribute(element, "obsolete", Obsolete)
        SetAttribute(element, "obsoleteServiceName", ObsoleteServiceName)

        Return element
    End Function

    ''' <summary>
    ''' Shadows hides the inherited FromXml, so this version runs only when called through Service.
    ''' An element with any other tag name throws ArgumentException before any field is read.
    ''' </summary>
    Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As Service
        If currentElement.Name <> GetType(Service).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Service).Name, currentElement.Name))
        Dim entry As New Service(provider)
        entry.Name = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "name")
        entry.DisplayName = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "displayName")
        entry.Description = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "description")
        entry.Host = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "host")
        entry.Location = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "location")
        entry.Version = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "version")
        entry.FirstReportedDate = GartaNia.Fundamentals.SerializableObject.GetDate(currentElement, "firstReportedDate")
        entry.LastReportedDate = GartaNia.Fundamentals.SerializableObject.GetDate(currentElement, "lastReportedDate")
        entry.Obsolete = GartaNia.Fundamentals.SerializableObject.GetBoolean(currentElement, "obsolete")
        entry.ObsoleteServiceName = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "obsoleteServiceName")

        Return entry
    End Function

#End Region


End Class
End Namespace
