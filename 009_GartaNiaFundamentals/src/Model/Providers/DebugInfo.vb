' Abstract provider for diagnostic text that binds ProviderBase to the debug model type.
' Subclasses supply the settings summary and the web server address, and no FromXml override is
' declared here.
Imports GartaNia.Fundamentals.Model.GartaNiaDebug

Namespace Model.Providers
    ''' <summary>
    ''' Both members return plain strings.
    ''' </summary>
    Public MustInherit Class DebugInfo
        Inherits ProviderBase(Of Model.GartaNiaDebug.DebugInfo)

        Public MustOverride Function GetSettingsInfo() As String
        Public MustOverride Function GetWebServerIPAddress() As String

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
    End Class
End Namespace
