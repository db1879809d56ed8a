' The client's services as the shared application class hands them on: the general actions, the
' document processes and the explorer manager that the client (008) sets at its start.

Namespace Global.GartaNia.Client.ClientInterfaces
    ''' <summary>
    ''' Application-wide actions of the client: providers, cache, closing the main window.
    ''' </summary>
    Public Interface IGeneralActions
        Sub RecreateOfflineProvider()
        Function CanCloseMainFormApplication(switchAppMode As Boolean) As Boolean
        Sub CheckCache()
        Sub RecreateProvidersForUser(appUser As Global.GartaNia.Fundamentals.Model.Users.User, userName As String, password As String)
    End Interface

    ''' <summary>
    ''' Document processes of the client (the letter merge).
    ''' </summary>
    Public Interface IDocumentProcessManager
        Sub PerformLetterMerge(mainFileName As String, sourceFileName As String)
    End Interface
End Namespace

Namespace Global.GartaNia.Client.Common
    Partial Public Class MyApplication
        ''' <summary>The client's general actions; set by the client at its start.</summary>
        Public Shared Property GeneralActions As Global.GartaNia.Client.ClientInterfaces.IGeneralActions

        ''' <summary>The client's document processes; set by the client at its start.</summary>
        Public Shared Property DocumentProcessManager As Global.GartaNia.Client.ClientInterfaces.IDocumentProcessManager

        ''' <summary>
        ''' The client's explorer manager (its IExplorerManager, which names the client's own
        ''' windows and so lives in the client); set by the client at its start.
        ''' </summary>
        Public Shared Property ExplorerManager As Object
    End Class
End Namespace
