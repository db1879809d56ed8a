' Sends icon folder operations to the web service the same way the Icon class does, building a
' Provider.Request, executing it with a folder-specific Job and converting the response. Boolean
' and id results are parsed from response text, and folders are rebuilt from XML. When the server
' returns null, the fallback is False, 0 or Nothing. InUse and Delete are separate calls, so
' checking a folder before deleting it takes two round trips with nothing tying them together.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Icon

Namespace Model.Providers.WebService
    Public Class IconFolder
        Inherits GartaNia.Fundamentals.Model.Providers.Icon.IconFolder

        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' This cast runs on every call; a provider of another type makes CType throw
        ''' InvalidCastException.
        ''' </summary>
        Private ReadOnly Property WebServiceProvider() As WebService.Provider
            Get
                Return CType(Provider, WebService.Provider)
            End Get
        End Property

        ''' <summary>
        ''' geeft true terug als de naam uniek is
        ''' </summary>
        ''' <param name="iconFolderId"></param>
        ''' <param name="name"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function CheckName(ByVal iconFolderId As Integer, ByVal name As String, ByVal parentId As Integer) As Boolean
            ' iconFolderId, name and parentId are all sent, and the uniqueness rule itself is
            ' applied by the service.
            Dim request As New Provider.Request
            request.Parameters.Add("iconFolderId", iconFolderId)
            request.Parameters.Add("name", name)
            request.Parameters.Add("parentId", parentId)
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.IconFolder_CheckName, request)

            ' A null answer is treated as "name not unique", so saving is blocked rather than
            ' allowed when the server gives nothing.
            If resp.ServerReturnedNull Then
                Return False
            End If
            Return CBool(resp.ToString)
        End Function

        ''' <summary>
        ''' retourneerd de IconFolder met het gegeven iconFolderId
        ''' </summary>
        ''' <param name="iconFolderId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function LoadById(ByVal iconFolderId As Integer) As Model.Icon.IconFolder
            ' Only the folder id is sent to the service.
            Dim request As New Provider.Request
            request.Parameters.Add("iconFolderId", iconFolderId)
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.IconFolder_LoadById, request)
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                ' The folder is rebuilt from the response as an XmlElement and bound to the full
                ' provider.
                Return GartaNia.Fundamentals.Model.Icon.IconFolder.FromXml(Me.Provider, resp.ToXmlElement)
            End If
        End Function
        ''' <summary>
        ''' iconFolders met het parentId
        ''' </summary>
        ''' <param name="parentId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function LoadByParentId(ByVal parentId As Integer) As GartaNiaObjectList(Of Model.Icon.IconFolder)
            ' The service returns the child folders of parentId as one XML string.
            Dim request As New WebService.Provider.Request
            request.Parameters.Add("parentId", parentId)
            Dim resp As WebService.Provider.Response = WebServiceProvider.Execute(Job.IconFolder_LoadByParentId, request)
            ' Nothing is returned instead of an empty list when the server answers null.
            If resp.ServerReturnedNull Then
                Return Nothing
            End If
            Dim iconFolders As New GartaNiaObjectList(Of Model.Icon.IconFolder)
            ' Provider.IconFolder is passed in so that each rebuilt folder is tied to the folder
            ' provider.
            Return GartaNiaObjectList(Of Model.Icon.IconFolder).FromXmlString(Me.Provider.IconFolder, resp.ToString)
        End Function
        ''' <summary>
        ''' insert/update IconFolder
        ''' </summary>
        ''' <param name="iconFolder"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function Save(ByVal iconFolder As Model.Icon.IconFolder) As Integer
            Dim request As New Provider.Request
            ' The folder travels as its full XML serialization.
            request.Parameters.Add("iconFolder", iconFolder.ToXmlString)
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.IconFolder_Save, request)
            ' 0 stands for "no id returned"; otherwise CInt parses the text, so "7" gives 7.
            If resp.ServerReturnedNull Then
                Return 0
            Else
                Return CInt(resp.ToString)
            End If
        End Function
        ''' <summary>
        ''' geeft true terug indien er iconnen aan deze iconfolder hangen
        ''' </summary>
        ''' <param name="iconFolderId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function InUse(ByVal iconFolderId As Integer) As Boolean
            ' The count or check of icons under the folder is done by the service; this method
            ' only relays the Boolean.
            Dim request As New Provider.Request
            request.Parameters.Add("iconFolderId", iconFolderId)
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.IconFolder_InUse, request)
            ' A null answer reads as "not in use".
            If resp.ServerReturnedNull Then
                Return False
            Else
                Return CBool(resp.ToString)
            End If
        End Function
        ''' <summary>
        ''' verwijder de IconFolder
        ''' </summary>
        ''' <param name="iconFolderId"></param>
        ''' <remarks></remarks>
        Public Overrides Sub Delete(ByVal iconFolderId As Integer)
            ' Fire-and-forget: the service outcome is not inspected.
            Dim request As New Provider.Request
            request.Parameters.Add("iconFolderId", iconFolderId)
            WebServiceProvider.Execute(Job.IconFolder_Delete, request)
        End Sub
    End Class

End Namespace
