' Holds the network credentials and a random Guid that identify one session. The constructors are
' private, so instances come only from the two Create factories. Each constructor assigns a new
' Guid. The overload without arguments falls back to the process's default network credentials.
Namespace Model.Session

    Public NotInheritable Class WebServiceSession
        Inherits Session

#Region "Private variables"

        Private _NetworkCredentials As System.Net.NetworkCredential
        Private _Guid As Guid
        Private _LastUsed As DateTime

#End Region

#Region "Factory methods"
        Public Shared Function Create() As WebServiceSession
            Return New WebServiceSession()
        End Function

        Public Shared Function Create(ByVal networkCredentials As System.Net.NetworkCredential) As WebServiceSession
            Return New WebServiceSession(networkCredentials)
        End Function
#End Region

#Region "Constructors"
        Private Sub New()
            ' DefaultNetworkCredentials stands for the current security context, so no user name
            ' or password is copied into the session.
            _NetworkCredentials = System.Net.CredentialCache.DefaultNetworkCredentials
            _Guid = System.Guid.NewGuid()
        End Sub

        Private Sub New(ByVal networkCredentials As System.Net.NetworkCredential)
            ' A Nothing argument is stored as given, because no check is made here.
            _NetworkCredentials = networkCredentials
            _Guid = System.Guid.NewGuid()
        End Sub
#End Region

#Region "Properties"
        Friend ReadOnly Property NetworkCredentials() As System.Net.NetworkCredential
            Get
                Return _NetworkCredentials
            End Get
        End Property

        Public ReadOnly Property Guid() As Guid
            Get
                Return _Guid
            End Get
        End Property

        ''' <summary>
        ''' Starts at DateTime.MinValue, and nothing in this class assigns it.
        ''' </summary>
        Friend Property LastUsed() As DateTime
            Get
                Return _LastUsed
            End Get
            Set(ByVal value As DateTime)
                _LastUsed = value
            End Set
        End Property


#End Region

    End Class

End Namespace
