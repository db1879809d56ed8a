' Represents one environment statistics record for an installation and moves it between object,
' XML and provider. ToXml and FromXml write and read the same five attributes. An element produced
' by ToXml can therefore be read back by FromXml, provided the element's tag is the class name.
' Saving goes through the shared Save, which hands the item to the provider together with a
' customer name and a database name.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.LicenseManager

Public Class EnvironmentStatisticsItem
    Inherits GartaNiaObject

    #Region "Constructor"
    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Checks the provider for Nothing before calling the Friend constructor, and gives code
    ''' outside this assembly a way to get an empty instance.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As EnvironmentStatisticsItem
        
        If provider Is Nothing Then
            Throw New System.ArgumentNullException("provider")
        End If
        
        Dim newItem As EnvironmentStatisticsItem = Nothing

        newItem = New EnvironmentStatisticsItem(provider)

        Return newItem
    End Function

    Public Overrides Sub Reload()
    End Sub
    #End Region

    #Region "Properties"
    Private _StatisticsId As Integer
    Public Property StatisticsId() As Integer
        Get
            Return _StatisticsId
        End Get
        Set(ByVal value As Integer)
            _StatisticsId = value
        End Set
    End Property

    Private _ClientStatisticsId As Integer
    Public Property ClientStatisticsId() As Integer
        Get
            Return _ClientStatisticsId
        End Get
        Set(ByVal value As Integer)
            _ClientStatisticsId = value
        End Set
    End Property

    Private _SystemInfo As String
    Public Property SystemInfo() As String
        Get
            Return _SystemInfo
        End Get
        Set(ByVal value As String)
            _SystemInfo = value
        End Set
    End Property

    Private _ReportDate As DateTime
    Public Property ReportDate() As DateTime
        Get
            Return _ReportDate
        End Get
        Set(ByVal value As DateTime)
            _ReportDate = value
        End Set
    End Property

    Private _InstallationId As Integer = 0
    Public Property InstallationId() As Integer
        Get
            Return _InstallationId
        End Get
        Set(ByVal value As Integer)
            _InstallationId = value
        End Set
    End Property
    #End Region

    #Region "Serialization"

    ''' <summary>
    ''' Adds the five attributes to the element that the base class returns. The attribute names,
    ''' including the lowercase installationid, must stay identical to the ones FromXml reads.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim objectElement As XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(objectElement, "statisticsId", StatisticsId)
        SetAttribute(objectElement, "clientStatisticsId", ClientStatisticsId)
        SetAttribute(objectElement, "systemInfo", SystemInfo)
        SetAttribute(objectElement, "reportDate", ReportDate)
        SetAttribute(objectElement, "installationid", InstallationId)

        Return objectElement
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As EnvironmentStatisticsItem
        ' Rejects any element whose tag is not exactly EnvironmentStatisticsItem. For example, a
        ' tag named Other raises ArgumentException with "Expected: EnvironmentStatisticsItem. Was
        ' Other."
        If currentElement.Name <> GetType(EnvironmentStatisticsItem).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(EnvironmentStatisticsItem).Name, currentElement.Name))

        ' Each property is read with the attribute name ToXml wrote, and provider is passed to the
        ' constructor without a check.
        Dim newItem As New EnvironmentStatisticsItem(provider) With {
            .StatisticsId = GetInteger(currentElement, "statisticsId"),
            .ClientStatisticsId = GetInteger(currentElement, "clientStatisticsId"),
            .SystemInfo = GetString(currentElement, "systemInfo"),
            .ReportDate = GetDate(currentElement, "reportDate"),
            .InstallationId = GetInteger(currentElement, "installationid")
    }

        Return newItem
    End Function

    #End Region

    #Region "Database functions"

    ''' <summary>
    ''' Shared rather than an instance method. The item, customer name and database name go to the
    ''' provider together, and the provider's return value is passed back.
    ''' </summary>
    Public Shared Function Save(provider As Provider, environmentStatisticsItem As EnvironmentStatisticsItem, customerName As String, databaseName As String) As Integer
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.EnvironmentStatisticsItem.Save(environmentStatisticsItem, customerName, databaseName)
    End Function

    #End Region

End Class

End Namespace
