Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
Public Class OUFolder
    Inherits Model.Providers.OUFolder

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return DirectCast(Me.Provider, Provider)
        End Get
    End Property
    ''' <summary>
    ''' Returns String.Empty in two cases: when the folder cannot be loaded, or when the chosen
    ''' server URL is null or empty. The folder is loaded with logAction False, and its OUFolderId,
    ''' not the argument, is written into the link.
    ''' </summary>
    Public Overrides Function CreateLinkToDNO(OUFolderId As Integer, action As TypeDNOShortcutAction) As String
        Dim OUFolder As Model.OUFolder = Me.LoadById(OUFolderId, False)
        If OUFolder IsNot Nothing Then
            Dim webServerUrl As String = ""
            ' LoggedUserUsed decides which web server's URL is the base. When it is true, the
            ' custom web server is used; otherwise the current web server is used.
            If WebServiceProvider.LoggedUserUsed Then
                webServerUrl = ApplicationContext.CurrentCustomWebServer.Url
            Else
                webServerUrl = ApplicationContext.CurrentWebServer.Url
            End If
            If Not String.IsNullOrEmpty(webServerUrl) Then
                ' Everything after the last slash is replaced by dnolink.aspx, so a URL ending in
                ' a/b/service.asmx gives a/b/dnolink.aspx. If the URL has no slash, LastIndexOf
                ' returns -1 and Substring(0, 0) is empty, so the path is just dnolink.aspx.
                Dim indexOfLastDevider As Integer = webServerUrl.LastIndexOf("/"c)
                Dim pathToStandardRequest As String = webServerUrl.Substring(0, indexOfLastDevider + 1) & "dnolink.aspx"
                ' The table id is that of the OU folders; the action is sent by its enum name.
                Return String.Format("{0}?tableId={1}&itemNumber={2}&action={3}", pathToStandardRequest, CInt(TableId.OUFolder).ToString(), OUFolder.OUFolderId.ToString, action.ToString)
            End If
        End If
        Return String.Empty
    End Function
    Public Overrides Sub Delete(ouFolderId As Integer)
        Dim request As New Provider.Request
        request.Parameters.Add("ouFolderId", ouFolderId)
        WebServiceProvider.Execute(Job.DeleteOUFolder, request)
    End Sub
    Public Overrides Function InUse(id As Integer) As Boolean
        Dim request As New Provider.Request
        request.Parameters.Add("organizationalUnitFolderId", id)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.CheckIfOUFolderIsInUse, request)
        ' A null reply from the server counts as not in use. Any other reply text goes through
        ' CBool, so it must convert to a Boolean.
        If response.ServerReturnedNull Then Return False
        Return CBool(response.ToString)
    End Function
    Public Overrides Function SearchByTitle(searchString As String) As GartaNiaObjectList(Of Model.OUFolder)
        Dim request As New Provider.Request
        request.Parameters.Add("searchString", searchString)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.SearchByTitleOUFolder, request)
        If response.ServerReturnedNull Then Return Nothing
        Dim OUFolders As New GartaNiaObjectList(Of Model.OUFolder)
        OUFolders = GartaNiaObjectList(Of Model.OUFolder).FromXmlString(Me.Provider.OUFolder, response.ToString())
        Return OUFolders
    End Function
    Public Overrides Function LoadById(ByVal id As Integer, Optional logAction As Boolean = True) As Model.OUFolder
        Dim request As New Provider.Request()
        request.Parameters.Add("ouFolderId", id)
        ' The logAction flag is sent to the server as it is. CreateLinkToDNO uses this to load
        ' without logging.
        request.Parameters.Add("logAction", logAction)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadByIdOUFolder, request)
        If response.ServerReturnedNull Then Return Nothing
        Return Model.OUFolder.FromXml(Me.Provider, response.ToXmlElement())
    End Function
    Public Overrides Sub Move(ouFolderId As Integer, moveToId As Integer, moveToNodeType As NodeType, Optional logEntryData As String = "")

        Dim request As New Provider.Request()
        request.Parameters.Add("ouFolderId", ouFolderId)
        request.Parameters.Add("moveToId", moveToId)
        ' The node type is sent as its integer value, not its name.
        request.Parameters.Add("moveToNodeType", CInt(moveToNodeType))
        request.Parameters.Add("logEntryData", logEntryData)
        WebServiceProvider.Execute(Job.MoveOUFolder, request)
    End Sub
    ''' <summary>
    ''' The folder travels as XML, and the returned text must convert with CInt, or CInt throws. The
    ''' caller source is sent as the string form of its integer value.
    ''' </summary>
    Public Overrides Function Save(ByVal OUFolder As Model.OUFolder, Optional ByVal callerSource As CallerSource = CallerSource.General) As Integer
        Dim request As New Provider.Request()
        request.Parameters.Add("ouFolder", OUFolder.ToXmlString)
        request.Parameters.Add("callerSource", CInt(callerSource).ToString)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveOUFolder, request)
        Return CInt(response.ToString)
    End Function
    ''' <summary>
    ''' Works like Save, but runs the import job and sends no caller source.
    ''' </summary>
    Public Overrides Function SaveImport(OUFolder As Model.OUFolder) As Integer
        Dim request As New Provider.Request
        request.Parameters.Add("ouFolder", OUFolder.ToXmlString)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveImportOUFolder, request)
        Return CInt(response.ToString)
    End Function
End Class
End Namespace
