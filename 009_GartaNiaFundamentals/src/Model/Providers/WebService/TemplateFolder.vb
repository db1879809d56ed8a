Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Exceptions

Namespace Model.Providers.WebService
    ''' <summary>
    ''' Web-service backed TemplateFolder provider. Replies come back as text or XML and are
    ''' converted here.
    ''' </summary>
    Public Class TemplateFolder
        Inherits Model.Providers.TemplateFolder
        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return provider
            End Get
        End Property

        ''' <summary>
        ''' Checks if a template references the TemplateFolder
        ''' </summary>
        ''' <param name="templateFolderId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function InUse(templateFolderId As Integer) As Boolean
            Dim request As New Provider.Request()
            request.Parameters.Add("templateFolderId", templateFolderId)

            ' Do request
            Dim response = WebServiceProvider.Execute(Job.TemplateFolder_InUse, request)

            ' Parse results
            If response.ServerReturnedNull Then Return Nothing
            ' A null reply returns Nothing, which a Boolean function delivers as False. InUse then
            ' reports the folder as unused.
            Return CBool(response.ToString())
        End Function

        ''' <summary>
        ''' Checks if a templatefolder may be renamed into the given name
        ''' </summary>
        ''' <param name="templateFolderId"></param>
        ''' <param name="parentId"></param>
        ''' <param name="nodeType"></param>
        ''' <param name="parentType"></param>
        ''' <param name="name"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function CheckName(templateFolderId As Integer, parentId As Integer, nodeType As NodeType, parentType As NodeType, name As String) As Boolean
            Dim request As New Provider.Request()
            request.Parameters.Add("templateFolderId", templateFolderId)
            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("nodeType", nodeType)
            request.Parameters.Add("parentType", parentType)
            request.Parameters.Add("name", name)

            ' Do request
            Dim response = WebServiceProvider.Execute(Job.TemplateFolder_CheckName, request)

            ' Parse results
            If response.ServerReturnedNull Then Return Nothing
            ' As in InUse, a null reply comes back as False. Any other reply text must read as
            ' "True", "False" or a number for CBool.
            Return CBool(response.ToString())
        End Function

        ''' <summary>
        ''' Loads a templateFolder from the storage by id
        ''' </summary>
        ''' <param name="templateFolderId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function LoadById(templateFolderId As Integer) As Model.TemplateFolder
            Dim request As New Provider.Request()
            request.Parameters.Add("templateFolderId", templateFolderId)

            ' Do request
            Dim response = WebServiceProvider.Execute(Job.TemplateFolder_LoadById, request)

            ' Parse results
            If response.ServerReturnedNull Then Return Nothing
            Return Model.TemplateFolder.FromXml(Provider, response.ToXmlElement())
        End Function

        ''' <summary>
        ''' Moves a templateFolder
        ''' </summary>
        ''' <param name="templateFolderId"></param>
        ''' <param name="moveToId"></param>
        ''' <param name="moveToNodeType"></param>
        ''' <remarks></remarks>
        Public Overrides Sub Move(templateFolderId As Integer, moveToId As Integer, moveToNodeType As NodeType)
            Dim request As New Provider.Request()
            request.Parameters.Add("templateFolderId", templateFolderId)
            request.Parameters.Add("moveToId", moveToId)
            ' The node type is sent as its integer value.
            request.Parameters.Add("moveToNodeType", CInt(moveToNodeType))

            WebServiceProvider.Execute(Job.TemplateFolder_Move, request)
        End Sub

        ''' <summary>
        ''' Saves a templateFolder (create new or update existing)
        ''' </summary>
        ''' <param name="templateFolder"></param>
        ''' <returns>The id of the update record.</returns>
        ''' <remarks></remarks>
        Public Overrides Function Save(templateFolder As Model.TemplateFolder) As Integer
            ' The reply is converted with CInt without a null check, so an empty or non-numeric
            ' reply throws InvalidCastException.
            Dim request As New Provider.Request()
            request.Parameters.Add("templateFolder", templateFolder.ToXmlString())

            ' Do request
            Dim response = WebServiceProvider.Execute(Job.TemplateFolder_Save, request)

            ' Parse results
            Return CInt(response.ToString())
        End Function

        ''' <summary>
        ''' Delete a templateFolder
        ''' </summary>
        ''' <param name="templateFolderId"></param>
        ''' <remarks></remarks>
        Public Overrides Sub Delete(templateFolderId As Integer)
            ' Refuses to delete a folder a template still references. The check and the delete are
            ' separate requests, so the server's state can change between them.
            If InUse(templateFolderId) Then
                Throw New ObjectIsUsed
            End If

            Dim request As New Provider.Request()
            request.Parameters.Add("templateFolderId", templateFolderId)

            WebServiceProvider.Execute(Job.TemplateFolder_Delete, request)
        End Sub
    End Class
End Namespace
