''' <summary>
''' Holds a name and a status string. Both are set once by the constructor and can only be read by
''' code in the same assembly.
''' </summary>
Friend Class ActivityStatusInfo
    Private nameValue As String
    Private statusValue As String

    Friend Sub New(ByVal name As String, ByVal status As String)
        Me.nameValue = name
        Me.statusValue = status
    End Sub

    Friend ReadOnly Property Name() As String
        Get
            Return Me.nameValue
        End Get
    End Property

    Friend ReadOnly Property Status() As String
        Get
            Return Me.statusValue
        End Get
    End Property
End Class
