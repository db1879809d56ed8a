' The client's (008) shared application state as its windows read it through
' GartaNia.Client.Common.MyApplication, written from those callers: only the members they use.

Namespace Global.GartaNia.Client.Common
    Partial Public Class MyApplication
        ''' <summary>The client's own windows that are open (the main windows and the document windows).</summary>
        Public Shared ReadOnly Property GartaNiaOpenForms As New List(Of System.Windows.Forms.Form)

        ''' <summary>The documents this client has open for editing, by document id.</summary>
        Public Shared ReadOnly Property OpenedDocuments As New Dictionary(Of Integer, Global.GartaNia.Fundamentals.Model.Document)

        ''' <summary>The number of documents open for editing.</summary>
        Public Shared ReadOnly Property EditingDocumentCount As Integer
            Get
                Return OpenedDocuments.Count
            End Get
        End Property

        ''' <summary>
        ''' The window that hosts several open documents (and the one that offers no new document).
        ''' This client opens each document in a window of its own, so none is open.
        ''' </summary>
        Public Shared Property DocumentMultipleBaseHost As Object
        Public Shared Property DocumentMultipleBaseHostWithoutCreateNew As Object

        ''' <summary>Which of the OU folders and folders are in use elsewhere (filled as they are checked).</summary>
        Public Shared Property DependenceList As New Dictionary(Of Global.GartaNia.Fundamentals.Structures.DependenceEntry, Boolean)

        ''' <summary>The command line the client was started with.</summary>
        Public Shared Property CommandLines As System.Collections.ObjectModel.ReadOnlyCollection(Of String)

        ''' <summary>True when the command line chose the style (the saved style is then not applied).</summary>
        Public Shared Property StyleCommandExist As Boolean

        ''' <summary>Which program runs this code (the desktop client, an add-in, ...).</summary>
        Public Shared Property ApplicationTypeWork As Global.GartaNia.Fundamentals.Enums.ApplicationTypeWork

        ''' <summary>True while the client opens the document of a .dno shortcut.</summary>
        Public Shared Property IsDNOBeingLoaded As Boolean

        Public Shared Property ImportWizardIsOpened As Boolean
        Public Shared Property PDFComposerIsOpened As Boolean

        ''' <summary>The number of client processes of this installation that run on this machine.</summary>
        Public Shared ReadOnly Property NumberOfGartaNiaInstances As Integer
            Get
                Return Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName).Length
            End Get
        End Property

        ''' <summary>True when errors of the document store are handled (shown) by the client itself.</summary>
        Public Shared Property HandleDSExceptions As Boolean = True

        ''' <summary>The provider in use: the online one, or the offline one when the client works offline.</summary>
        Public Shared ReadOnly Property ActualProvider As Global.GartaNia.Fundamentals.Model.Provider
            Get
                If Provider Is Nothing AndAlso OfflineProvider IsNot Nothing Then Return OfflineProvider
                Return Provider
            End Get
        End Property

        ''' <summary>The ribbon of the main window.</summary>
        Public Shared Property MainRibbon As DevComponents.DotNetBar.RibbonControl

        ''' <summary>The address of the licence service (from the server's connection settings).</summary>
        Public Shared Property LicenseServiceUrl As String = String.Empty

        ''' <summary>The client of the licence service; Nothing until the client made one.</summary>
        Public Shared Property LicenseServiceClient As Global.GartaNia.Fundamentals.WebServiceClient.LicenseServiceClient

        ''' <summary>The user logged on to the client.</summary>
        Public Shared Function GetLoggedUser() As Global.GartaNia.Fundamentals.Model.Users.User
            Return LoggedUser
        End Function

        ''' <summary>Forgets the state kept for the logged user (after a log-off).</summary>
        Public Shared Sub ResetSharedProperties()
            OpenedDocuments.Clear()
            DependenceList.Clear()
            ApplicationUserPreferences = Nothing
            IsDirectoryValidated = False
        End Sub

        ''' <summary>True when a folder can be made (if missing) and written to; errorMsg tells why not.</summary>
        Public Shared Function ValidateCreate(directoryPath As String, ByRef errorMsg As String) As Boolean
            errorMsg = String.Empty
            Try
                IO.Directory.CreateDirectory(directoryPath)
                Dim probe As String = IO.Path.Combine(directoryPath, Guid.NewGuid().ToString() & ".tmp")
                IO.File.WriteAllText(probe, String.Empty)
                IO.File.Delete(probe)
                Return True
            Catch ex As Exception
                errorMsg = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Runs action and traces text with the time taken when it took longer than timeLimit_ms.</summary>
        Public Shared Sub TrackIfSlow(text As String, timeLimit_ms As Integer, action As Action)
            Dim watch As Stopwatch = Stopwatch.StartNew()
            action()
            watch.Stop()
            If watch.ElapsedMilliseconds > timeLimit_ms Then
                TrackPerformance(String.Format("{0}: {1} ms", text, watch.ElapsedMilliseconds))
            End If
        End Sub

        ''' <summary>Traces a timing of the client.</summary>
        Public Shared Sub TrackPerformance(text As String)
            Trace.WriteLine(text, "GartaNia performance")
        End Sub

        ''' <summary>
        ''' Shows the tip (feature ad, a balloon) on a feature the first time the user meets it, next to the
        ''' control that offers it; the server keeps which tips the user has seen.
        ''' </summary>
        Public Shared Sub ShowFeatureAd(feature As Global.GartaNia.Fundamentals.Model.Feature.FeatureEnum, control As Object, owner As System.Windows.Forms.IWin32Window)
            If Provider Is Nothing OrElse Not Global.GartaNia.Fundamentals.Model.Feature.Feature.NeedShowFeatureAd(Provider, feature) Then Return
            Global.GartaNia.Fundamentals.Model.Feature.Feature.MarkFeatureShown(Provider, feature)
            Dim near As System.Windows.Forms.IWin32Window = If(TryCast(control, System.Windows.Forms.Control), owner)
            If near Is Nothing Then Return
            Dim tip As New System.Windows.Forms.ToolTip() With {.IsBalloon = True, .ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info}
            tip.Show(Global.GartaNia.Fundamentals.Label.GetLabel("@Feature_" & feature.ToString()), near, 8000)
        End Sub
    End Class
End Namespace
