' The arguments of the licence-expiry notice the workflow studio (007) and the client (008) handle in
' their LicenseActivation_LicenseExpiresSoon methods. Written from those callers: only MinutesToGo.

Namespace Global.GartaNia.Client.UserInterface.TemporaryLicense
    ''' <summary>
    ''' Tells the handler how many minutes the temporary licence has left before it expires.
    ''' </summary>
    Public Class LicenseExpiresSoonEventArgs
        Inherits EventArgs

        Public Sub New(ByVal minutesToGo As Integer)
            Me.MinutesToGo = minutesToGo
        End Sub

        Public ReadOnly Property MinutesToGo As Integer
    End Class
End Namespace
