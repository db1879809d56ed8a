' Carries form-folder operations to a remote service through the web-service provider. Each
' implemented method packs its arguments into a Provider.Request, runs the matching Job and maps
' the Response back. XML becomes a FormFolder, text is cast with CBool or CInt, and a server null
' becomes Nothing. Name checking makes no call and raises NotImplementedException.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService

    Public Class FormFolder
        Inherits Providers.FormFolder

        Public Sub New(ByVal provider As Provider)

            MyBase.New(provider) ' Can't use WebServiceProvider as this code will not compile
        End Sub

        ''' <summary>
        ''' Gives the methods the inherited Provider as the web-service type so Execute and the
        ''' nested Request and Response types are reachable.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        Public Overrides Function CheckName(formFolderId As Integer, parentId As Integer, parentType As NodeType, ByVal name As String, copyPrompt As String, ByRef candidateName As String) As Boolean

            ' Every call raises NotImplementedException with the text "CheckName", before any
            ' request is built; candidateName is left as the caller passed it.
            Throw New NotImplementedException("CheckName")
        End Function

        Public Overrides Sub Delete(formFolderId As Integer)

            Dim request As New Provider.Request
            request.Parameters.Add("formFolderId", formFolderId)
            WebServiceProvider.Execute(Job.FormFolderDelete, request)
        End Sub

        Public Overrides Function InUse(formFolderId As Integer) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("formFolderId", formFolderId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.FormFolderInUse, request)
            ' The function returns Boolean, so this Nothing converts to False and a null reply
            ' reads the same as "not in use".
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' Any other reply is parsed with CBool, so text other than a Boolean value raises
                ' InvalidCastException.
                Return CBool(response.ToString)
            End If
        End Function
        Public Overrides Function LoadById(formFolderId As Integer) As Model.WFForm.FormFolder

            Dim request As New Provider.Request
            request.Parameters.Add("formFolderId", formFolderId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.FormFolderLoad, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' A non-null reply is rebuilt into a FormFolder bound to this provider; a null
                ' reply above gives the caller Nothing.
                Dim formFolder As Model.WFForm.FormFolder = Model.WFForm.FormFolder.FromXml(Provider, response.ToXmlElement)
                Return formFolder
            End If
        End Function

        Public Overrides Sub Move(moveToId As Integer, moveToNodeType As NodeType, formFolderId As Integer)

            Dim request As New Provider.Request
            request.Parameters.Add("formFolderId", formFolderId)
            request.Parameters.Add("moveToId", moveToId)
            ' The node type is sent as its integer value, matching the FormData move request.
            request.Parameters.Add("moveToNodeType", CInt(moveToNodeType))
            WebServiceProvider.Execute(Job.FormFolderMove, request)
        End Sub

        Public Overrides Function Save(formFolder As Fundamentals.Model.WFForm.FormFolder) As Integer

            Dim request As New Provider.Request
            request.Parameters.Add("formFolder", formFolder.ToXmlString)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.FormFolderSave, request)
            ' The reply is parsed with CInt, so "7" returns 7 and non-numeric text raises
            ' InvalidCastException.
            Return CInt(response.ToString)
        End Function
    End Class

End Namespace
