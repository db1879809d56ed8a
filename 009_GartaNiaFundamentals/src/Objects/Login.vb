' Records a login with a user id, a GUID and a client IP, keeping the IP both as text and as a
' number computed at construction. FirstPing and LastPing are public fields for callers to update.
' The XML methods add nothing beyond what the base class reads and writes.
Namespace Objects

    Public Class Login
        Inherits Objects.ObjectBase

        Private _Ip As Int64
        Private _IpString As String
        Private _UserId As Integer
        Private _GUID As Guid
        Public FirstPing As Date
        Public LastPing As Date

        Public ReadOnly Property Ip() As Long
            Get
                Return _Ip
            End Get
        End Property

        Public ReadOnly Property UserId() As Integer
            Get
                Return _UserId
            End Get
        End Property

        Public ReadOnly Property Guid() As Guid
            Get
                Return _GUID
            End Get
        End Property

        Public Sub New(iPString As String, userId As Integer, gUID As System.Guid)
            _IpString = iPString
            _UserId = userId
            _GUID = gUID
            _Ip = IpToNumber(_IpString)
        End Sub
        Public Sub New(xmlElement As System.Xml.XmlElement)
            Me.FromXml(xmlElement)
        End Sub

        Private Function IpToNumber(ip As String) As Int64
            ' Function to convert IP addresses to a numeric value
            Try

                Dim ips() As String = ip.Split(CChar(".")) ' split the ip address

                For i As Integer = 0 To ips.Length - 1 Step 1
                    ' Each dotted part is converted from text and weighted by a power of 256 set
                    ' by its distance from the fourth part. Parts a.b.c.d give a*16777216 +
                    ' b*65536 + c*256 + d.
                    IpToNumber = IpToNumber + ips(i) * (256 ^ (Math.Abs(i - 3)))
                Next
            Catch ex As Exception
                ' Any failure, such as a non-numeric part or a Nothing input, yields 0 instead of
                ' an exception.
                IpToNumber = 0
            End Try
        End Function

        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Return MyBase.ToXml(parentElement)
        End Function

        Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
            MyBase.FromXml(currentElement)
        End Sub
    End Class

End Namespace
