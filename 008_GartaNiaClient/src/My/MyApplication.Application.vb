' The program's start (MyType WindowsForms): My.Application runs MyApplication_Startup (the splash,
' the server and login checks) and then opens the main window, GartaNiaExplorer.
Namespace My

    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = True
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = New Global.GartaNia.Client.UserInterface.Forms.GartaNiaExplorer()
            If IsHiddenMode Then SetMainWindow(Me.MainForm)
        End Sub

    End Class

End Namespace
