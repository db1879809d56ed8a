' The start's own fields: the command-line keys and the state that the MyApplication pieces keep,
' written from their uses in those pieces.
Imports System.ComponentModel

Namespace My

    Partial Friend Class MyApplication

#Region "Command-line keys"
        ' Each key is found anywhere in an argument, without regard to case ("/key" or "/key=value").
        Private Const COMMANDLINE_KEY_SENDTO As String = "/sendto"
        Private Const COMMANDLINE_KEY_SERVER As String = "/server="
        Private Const COMMANDLINE_KEY_ADMIN As String = "/admin="
        Private Const COMMANDLINE_KEY_SCANNOTE As String = "/scannote"
        Private Const COMMANDLINE_KEY_DEBUGMODE As String = "/debug"
        Private Const COMMANDLINE_KEY_DEBUGEXTENDEDMODE As String = "/debugextended"
        Private Const COMMANDLINE_KEY_LOGMODE As String = "/logmode"
        Private Const COMMANDLINE_KEY_NOSPLASH As String = "/nosplash"
        Private Const COMMANDLINE_KEY_HIDDEN As String = "/hidden"
        Private Const COMMANDLINE_KEY_SHOW As String = "/show"
        Private Const COMMANDLINE_KEY_CONFIG As String = "/config="
        Private Const COMMANDLINE_KEY_ACCOUNT As String = "/account="
        Private Const COMMANDLINE_KEY_CONVERSION As String = "/conversion"
        Private Const COMMANDLINE_KEY_STYLE As String = "/style"
        Private Const COMMANDLINE_KEY_LOGIN As String = "/login"
        Private Const COMMANDLINE_KEY_IGNOREUPDATE As String = "/ignoreupdate"
        Private Const COMMANDLINE_KEY_CASENUMBER As String = "/casenumber="
        Private Const COMMANDLINE_KEY_LOCATECASENUMBER As String = "/locatecasenumber="
        Private Const COMMANDLINE_KEY_LOCATEFOLDERID As String = "/locatefolderid="
        Private Const COMMANDLINE_KEY_LOCATEDOCUMENTNUMBER As String = "/locatedocumentnumber="
        Private Const COMMANDLINE_KEY_SHOWPROPERTIESDOCUMENTNUMBER As String = "/showpropertiesdocumentnumber="
        Private Const COMMANDLINE_KEY_OPENDOCUMENTNUMBER As String = "/opendocumentnumber="
        Private Const COMMANDLINE_KEY_SHOWPROPERTIESCASENUMBER As String = "/showpropertiescasenumber="
        Private Const COMMANDLINE_KEY_SEARCHCASEIDENTIFIER As String = "/searchcaseidentifier="
#End Region

#Region "State"
        Private _MainFormSize As Size
        Private _MainFormMinSize As Size
        Private _MainFormLocation As Point
        Private _Icon As NotifyIcon
        Private _IsHelpMode As Boolean
        Private _IsMainFormHidden As Boolean
        Private _WasMainFormHidden As Boolean
        Private _SecurityLoginNeeded As Boolean
        Private _SecurityLoginPerformed As Boolean
        Private _CaseNumber As String
        Private _DocumentNumber As String
        Private _ApplicationTypeWork As Fundamentals.Enums.ApplicationTypeWork

        Private StoreGartaNiaVersionBackGroundWorker As BackgroundWorker
        Private SendEnvironmentalStatisticsBackGroundWorker As BackgroundWorker

        ''' <summary>The server instance named by the settings' server address.</summary>
        Private GartaNiaInstanceFromSettings As String
        Private CustomWebServerUrlFromSettings As String
        Private WasLoginKeyUsed As Boolean
        Private IsConversionMode As Boolean
        Private IsLoginFormShown As Boolean
        Public NewGartaNiaForShortcutOpened As Boolean

        ''' <summary>The number of main windows made since the start.</summary>
        Public Shared InstancesCount As Integer
#End Region

    End Class

End Namespace
