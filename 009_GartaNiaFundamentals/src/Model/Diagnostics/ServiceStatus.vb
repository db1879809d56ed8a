' Records one status change of a service, such as a start, stop, entry into sleep or resume,
' together with the diagnostics source, server name, running account and creation time. Create
' sets the source and status, and the other fields are filled through properties, by FromXml or by
' the provider. Saving, reloading and loading all go through the provider's service status
' component. ToXml and FromXml share one set of attribute names.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Diagnostics
''' <summary>
''' This item is tracking statuses of the service between the restarts and handles the sleep mode.
''' </summary>
Public Class ServiceStatus
    Inherits GartaNiaObject

#Region " Consts "

    ''' <summary>
    ''' Limits published for callers; the ServerName and RunningAsAccount properties store strings
    ''' of any length.
    ''' </summary>
    Public Const ServerNameMaxLength As Integer = 255
    Public Const RunningAsAccountMaxLength As Integer = 255

#End Region

#Region " Enumerations "

    ''' <summary>
    ''' Implicit numbering gives ServiceStopped 1, ServiceEnteringSleepMode 2 and
    ''' ServiceResumingFromSleep 3. FromXml reads these numbers back, so the order must not change.
    ''' </summary>
    Public Enum ServiceStatusType
        ServiceStarted = 0
        ServiceStopped
        ServiceEnteringSleepMode
        ServiceResumingFromSleep
    End Enum

#End Region

#Region " Creation "

    ''' <summary>
    ''' The provider must not be Nothing; server name, account and creation time are left unset.
    ''' </summary>
    Public Shared Function Create(provider As Provider, source As Model.Diagnostics.Diagnostics.DiagnosticsSourceType, status As ServiceStatusType) As ServiceStatus
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Dim entry As New ServiceStatus(provider) With {.Source = source,
                                                       .ServiceStatus = status
                                                       }

        Return entry
    End Function

#End Region

#Region " Public properties "

    Public Property ServiceStatusId As Integer
    Public Property ServiceStatus As ServiceStatusType
    Public Property Source As Model.Diagnostics.Diagnostics.DiagnosticsSourceType
    Public Property ServerName As String
    Public Property RunningAsAccount As String

    Public Property Created() As Date

    ''' <summary>
    ''' Created holds universal time. Reading here converts it to local time and writing converts
    ''' back, so a value set here comes back unchanged.
    ''' </summary>
    Public Property Created_LocalTime() As Date
        Get
            Return Created.ToLocalTime
        End Get
        Set(ByVal value As Date)
            Created = value.ToUniversalTime
        End Set
    End Property

#End Region

#Region " Serialization "

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim element As XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(element, "serviceStatusId", ServiceStatusId)
        SetAttribute(element, "serviceStatus", ServiceStatus)
        SetAttribute(element, "source", Source)
        SetAttribute(element, "serverName", ServerName)
        SetAttribute(element, "runningAsAccount", RunningAsAccount)
        SetAttribute(element, "created", Created)

        ' Attaches the element to the parent itself before returning it.
        parentElement.AppendChild(element)

        Return element
    End Function

    ''' <summary>
    ''' Attribute names match those ToXml writes. The integers for status and source are converted
    ''' to the enums without a range check, so an out-of-range number stays as an unnamed enum
    ''' value.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As ServiceStatus
        Dim item As New ServiceStatus(provider)
        item.ServiceStatusId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "serviceStatusId")
        item.ServiceStatus = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "serviceStatus")
        item.Source = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "source")
        item.ServerName = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "serverName")
        item.RunningAsAccount = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "runningAsAccount")
        item.Created = GartaNia.Fundamentals.SerializableObject.GetDate(currentElement, "created")

        Return item
    End Function

    Public Overrides Sub Reload()
        Provider.ServiceStatus.Reload()
    End Sub

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of ServiceStatus)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.ServiceStatus.LoadAll()
    End Function

    Public Sub Save()
        Provider.ServiceStatus.Save(Me)
    End Sub

#End Region

#Region " Constructors "

    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

#End Region

End Class
End Namespace
