' Declares the abstract provider that loads the history entries for one installation.
Namespace Model.Providers
Public MustInherit Class InstallationHistory
    Inherits ProviderBase(Of Model.LicenseManager.InstallationHistory)

    ''' <summary>
    ''' Entries are selected by installation id and come back as a list.
    ''' </summary>
    Public MustOverride Function LoadByInstallationId(ByVal installationId As Integer) As GartaNiaObjectList(Of Model.LicenseManager.InstallationHistory)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

End Class
End Namespace
