''' <summary>
''' Holds one mail recipient's display name, address, parsed address and numeric type; each string
''' property turns Nothing into an empty string on read, so readers never receive Nothing.
''' </summary>
Public Class OutlookRecipient
    Private _Name As String
    Private _Address As String
    Private _ParsedAddress As String
    Public Type As Integer
    Property Name() As String
        Get
            ' The substitution is stored, so after the first read the field itself holds an empty
            ' string.
            If _Name Is Nothing Then
                _Name = String.Empty
            End If
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property
    Property Address() As String
        Get
            If _Address Is Nothing Then
                _Address = String.Empty
            End If
            Return _Address
        End Get
        Set(ByVal Value As String)
            _Address = Value
        End Set
    End Property

    Property ParsedAddress() As String
        Get
            If _ParsedAddress Is Nothing Then
                _ParsedAddress = String.Empty
            End If
            Return _ParsedAddress
        End Get
        Set(ByVal Value As String)
            _ParsedAddress = Value
        End Set
    End Property
    Sub New()
    End Sub

    ''' <summary>
    ''' The recipientAddress argument, not address, becomes Address; type is stored without any
    ''' range check.
    ''' </summary>
    Sub New(name As String, recipientAddress As String, address As String, type As Int32)
        Me.Name = name
        Me.Address = recipientAddress
        ' ParsedAddress starts from the address argument and can be set separately later.
        Me.ParsedAddress = address
        Me.Type = type
    End Sub
End Class
