' Account holds the data for an account in the signing model: an API key, an integer account
' number, a name, the time of last access, an account id, an account type and a balance of
' credits. It keeps no logic beyond plain property storage. Instances can only be made through
' Create, because the constructor is private, and Create rejects a null provider.
Namespace Model.Signing

#Region "public class Account"
    Public Class Account
        Inherits Model.GartaNiaObject

#Region "private members"

        Private _APIKey As System.Guid
        Private _Account As Integer
        Private _Name As String
        Private _LastAccess As System.DateTime
        Private _AccountId As System.Guid
        Private _AccountType As SigningEnums.AccountType
        ''' <summary>
        ''' Decimal keeps base-10 amounts exactly, so adding and subtracting credits adds no binary
        ''' rounding error.
        ''' </summary>
        Private _Credits As Decimal

#End Region

#Region "public properties"

        Public Property APIKey() As System.Guid
            Get
                Return _APIKey
            End Get
            Set(ByVal value As System.Guid)
                _APIKey = value
            End Set
        End Property

        ''' <summary>
        ''' The cph property reads and writes the _Account field. The names differ, so search for
        ''' both when tracing its use.
        ''' </summary>
        Public Property cph() As Integer
            Get
                Return _Account
            End Get
            Set(ByVal value As Integer)
                _Account = value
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

        Public Property LastAccess() As System.DateTime
            Get
                Return _LastAccess
            End Get
            Set(ByVal value As System.DateTime)
                _LastAccess = value
            End Set
        End Property

        Public Property AccountId() As System.Guid
            Get
                Return _AccountId
            End Get
            Set(ByVal value As System.Guid)
                _AccountId = value
            End Set
        End Property

        Public Property AccountType() As SigningEnums.AccountType
            Get
                Return _AccountType
            End Get
            Set(ByVal value As SigningEnums.AccountType)
                _AccountType = value
            End Set
        End Property

        Public Property Credits() As Decimal
            Get
                Return _Credits
            End Get
            Set(ByVal value As Decimal)
                _Credits = value
            End Set
        End Property

#End Region

#Region "public methods"

        ''' <summary>
        ''' The constructor is private, so Create is the only way to build an Account, and its null
        ''' check always runs.
        ''' </summary>
        Private Sub New(ByVal provider As Model.Provider)
            MyBase.New(provider)
        End Sub

        Public Shared Function Create(ByVal provider As Model.Provider) As Account
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            Else
                Return New Account(provider)
            End If
        End Function

#End Region

    End Class
#End Region

End Namespace
