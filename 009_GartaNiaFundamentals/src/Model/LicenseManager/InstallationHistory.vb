' Represents one history record of an installation, with its version text and update time, which
' is kept in UTC and also exposed as local time. Records for an installation are fetched through
' the provider's InstallationHistory loader.
Namespace Model.LicenseManager
    Public Class InstallationHistory
        Inherits GartaNiaObject

        Private _InstallationId As Integer
        ''' <summary>
        ''' Public bound that callers can check Version against; the Version setter stores any
        ''' length.
        ''' </summary>
        Public Const VersionMaxLength As Integer = 50
        Private _Version As String
        Private _UpdateDate As DateTime

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property InstallationId As Integer
            Get
                Return _InstallationId
            End Get
            Set(value As Integer)
                _InstallationId = value
            End Set
        End Property

        Public Property Version As String
            Get
                Return _Version
            End Get
            Set(value As String)
                _Version = value
            End Set
        End Property

        Public Property UpdateDate As DateTime
            Get
                Return _UpdateDate
            End Get
            Set(value As DateTime)
                _UpdateDate = value
            End Set
        End Property

        ''' <summary>
        ''' Local-time view over the UTC value: for example, in a UTC+2 zone, setting 14:00 stores
        ''' 12:00 in UpdateDate, and reading it returns 14:00.
        ''' </summary>
        Public Property UpdateDate_Local As DateTime
            Get
                Return Me.UpdateDate.ToLocalTime()
            End Get
            Set(value As DateTime)
                Me.UpdateDate = value.ToUniversalTime()
            End Set
        End Property


        Public Shared Function LoadByInstallationId(ByVal provider As Provider, ByVal installationId As Integer) As GartaNiaObjectList(Of InstallationHistory)
            ' Failing here gives ArgumentNullException rather than a NullReferenceException on the
            ' next line.
            If provider Is Nothing Then Throw New ArgumentNullException("provider") ' DW-637
            Return provider.InstallationHistory.LoadByInstallationId(installationId)
        End Function

        ''' <summary>
        ''' Empty override, so calling Reload keeps every field as it is.
        ''' </summary>
        Public Overrides Sub Reload()
            'Nothing to do
        End Sub


    End Class
End Namespace
