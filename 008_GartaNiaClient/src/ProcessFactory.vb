' Opens a link target through the Windows shell. ProcessManager pairs one target string with a
' ProcessStrategy and hands the target to it on Start. All strategies share the base
' ProcessStartInfo, which is set once to shell-execute in a maximized window, and only change
' FileName before calling Process.Start. Documents and folders must exist or a labelled message is
' shown instead, URLs gain a scheme, and e-mail addresses become mailto links.
Imports System.Diagnostics
Imports GartaNia.FundamentalsClient
Imports GartaNia.Functions

''' <summary>
''' Manages the different strategies to process a link.
''' </summary>
Public Class ProcessManager

    Private _Target As String
    Private _Strategy As ProcessStrategy

    Public Sub New(ByVal target As String, ByVal strategy As ProcessStrategy)
        _Target = target
        _Strategy = strategy
    End Sub

    ''' <summary>
    ''' A null or empty target is ignored, so no strategy runs and no message appears.
    ''' </summary>
    Public Sub Start()
        If Not String.IsNullOrEmpty(_Target) Then
            _Strategy.Start(_Target)
        End If
    End Sub

End Class

#Region "ProcessStrategies"
''' <summary>
''' The main functionality of a processstrategy is  to start processing the target. 
''' For example: Open the target of document with its default application.
''' </summary>
Public Class ProcessStrategy

    Protected startInfo As ProcessStartInfo

    Public Sub New()
        startInfo = New ProcessStartInfo
        ' Shell execution lets a document, folder, URL or mailto link open with its associated
        ' application instead of being run as an executable.
        startInfo.UseShellExecute = True
        startInfo.WindowStyle = ProcessWindowStyle.Maximized
    End Sub

    Public Overridable Sub Start(ByVal target As String)
        startInfo.FileName = target
        Process.Start(startInfo)
    End Sub

End Class

Public Class ProcessDocumentStrategy
    Inherits ProcessStrategy

    ''' <summary>
    ''' This empty constructor still calls the base constructor implicitly, so startInfo is ready
    ''' before Start.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Overrides Sub Start(ByVal target As String)
        If File.FileExists(target) Then
            startInfo.FileName = target
            Process.Start(startInfo)
        Else
            ' The target is passed as a label argument so the message can name the missing file.
            Common.MyApplication.MsgBox(Client.Label.GetLabel("@ExternalDocument_ALinkDoesNotExist", New String() {target}), MsgBoxStyle.Exclamation, Nothing, Nothing, "")
        End If
    End Sub

End Class

Public Class ProcessFolderStrategy
    Inherits ProcessStrategy

    Public Sub New()
    End Sub

    Public Overrides Sub Start(ByVal target As String)
        If IO.Directory.Exists(target) Then
            startInfo.FileName = target
            Process.Start(startInfo)
        Else
            Client.Common.MyApplication.MsgBox(Client.Label.GetLabel("@ExternalDocument_LinkToFolderDoesNotExist", New String() {target}), MsgBoxStyle.Exclamation, Nothing, Nothing, "")
        End If
    End Sub

End Class

Public Class ProcessUrlStrategy
    Inherits ProcessStrategy

    Public Sub New()
    End Sub

    Public Overrides Sub Start(ByVal target As String)
        startInfo.FileName = GetUrlWithHttp(target)
        Process.Start(startInfo)
    End Sub

    Private Function GetUrlWithHttp(ByVal url As String) As String
        If Not url.StartsWith("http://", StringComparison.OrdinalIgnoreCase) AndAlso Not url.StartsWith("https://", StringComparison.OrdinalIgnoreCase) AndAlso Not url.StartsWith("ftp://", StringComparison.OrdinalIgnoreCase) Then
            Return "http://" & url
        End If
        Return url
    End Function

End Class

Public Class ProcessEmailStrategy
    Inherits ProcessStrategy

    Public Sub New()
    End Sub

    Public Overrides Sub Start(ByVal target As String)
        ' The mailto: prefix makes the shell open the default mail client addressed to the target.
        startInfo.FileName = "mailto:" & target
        Process.Start(startInfo)
    End Sub

End Class
#End Region
