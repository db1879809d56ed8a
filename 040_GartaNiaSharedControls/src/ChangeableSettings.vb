''' <summary>
''' Shared class which can store settings which can be changed
''' </summary>
Public Class ChangeableSettings

#Region "Public interface"
    ''' <summary>
    ''' Return instance of the class.
    ''' </summary>
    ''' <returns>Instance.</returns>
    Public Shared ReadOnly Property GetInstance As ChangeableSettings
        Get
            ' The object is created on first access and kept in the shared field, so every later
            ' call returns that same settings object.
            If _Instance Is Nothing Then
                _Instance = New ChangeableSettings()
            End If
            Return _Instance
        End Get
    End Property

    ''' <summary>
    ''' This is Nothing until Initialize has run. There is no setter, so Initialize is the only
    ''' place that fills it.
    ''' </summary>
    Public ReadOnly Property TrackingDBConnectionString As String
        Get
            Return _TrackingDBConnectionString
        End Get
    End Property
    ''' <summary>
    ''' Polling interval
    ''' </summary>
    Public Property PollingInterval As Integer
        Get
            Return _PollingInterval
        End Get
        Set(value As Integer)
            _PollingInterval = value
        End Set
    End Property
#End Region

#Region "private members"
    Private Shared _Instance As ChangeableSettings
    Private _TrackingDBConnectionString As String = Nothing
    ''' <summary>
    ''' This is zero until Initialize or the PollingInterval setter assigns a value.
    ''' </summary>
    Private _PollingInterval As Integer
#End Region

    ''' <summary>
    ''' Call this before reading TrackingDBConnectionString. It fetches the persistence database
    ''' connection string from the web service's Shared helper and passes it through DecryptData
    ''' with an empty second argument. It then stores the result together with the polling interval.
    ''' </summary>
    Public Sub Initialize(pollingInterval As Integer)
        _TrackingDBConnectionString = GartaNia.Fundamentals.Model.LicenseManager.Installation.DecryptData(GartaNia.Workflow.ActivitiesV1.WebService.Shared.GetPersistanceDBConnectionString, "")
        _PollingInterval = pollingInterval
    End Sub
End Class
