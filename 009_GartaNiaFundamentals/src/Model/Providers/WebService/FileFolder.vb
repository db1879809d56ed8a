' Handles file folders through the remote service. It loads, finds, saves, moves, deletes and
' syncs folders, checks what they contain, converts folders between document and email kinds, and
' stores the expand or collapse state of email groups. Nearly every method builds a
' Provider.Request of named parameters and sends it with WebServiceProvider.Execute under its own
' Job value. The response is read as XML for folders, as Boolean text for checks or as Integer
' text for Save, while the Sub methods ignore it. CreateLinkToDNO is the only method that works
' locally: it builds a link string from the current web server address and a folder id, and it
' loads the folder first when it is given only an id.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.ApplicationContext

Namespace Model.Providers.WebService

    Public Class FileFolder
        Inherits GartaNia.Fundamentals.Model.Providers.FileFolder

        ''' <summary>
        ''' The provider goes to the base constructor and is what WebServiceProvider returns for
        ''' every call below.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Resolves the id with LoadById, which sends logAction as False, and passes the folder to
        ''' the other overload. An unknown id yields Nothing there, and so an empty string here.
        ''' </summary>
        Public Overrides Function CreateLinkToDNO(ByVal fileFolderId As Integer, ByVal action As TypeDNOShortcutAction) As String
            Dim ff As Model.FileFolder = LoadById(fileFolderId)
            Return CreateLinkToDNO(ff, action)
        End Function

        ''' <summary>
        ''' LoadOnlyFoldersWithDocuments is sent as a Boolean parameter, so the service job, not
        ''' this method, decides which folders to leave out.
        ''' </summary>
        Public Overrides Function LoadByFileId(ByVal fileId As Integer, LoadOnlyFoldersWithDocuments As Boolean) As Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.FileFolder)
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("fileId", fileId)
            request.Parameters.Add("loadOnlyFoldersWithDocuments", LoadOnlyFoldersWithDocuments)

            response = WebServiceProvider.Execute(Job.FileFolder_LoadByFileId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.FileFolder).FromXmlString(Provider.FileFolder, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Builds the link string locally without a service call. A null folder, or a missing web
        ''' server address, gives String.Empty.
        ''' </summary>
        Public Overrides Function CreateLinkToDNO(ByVal fileFolder As Model.FileFolder, ByVal action As TypeDNOShortcutAction) As String
            If fileFolder IsNot Nothing Then
                Dim webServerUrl As String = ""
                ' LoggedUserUsed picks the custom web server's address over the default one; both
                ' come from the application context.
                If WebServiceProvider.LoggedUserUsed Then
                    webServerUrl = CurrentCustomWebServer.Url
                Else
                    webServerUrl = CurrentWebServer.Url
                End If
                ' Both a Nothing address and an empty address skip the link and fall through to
                ' String.Empty.
                If webServerUrl IsNot Nothing AndAlso webServerUrl <> "" Then
                    ' Everything after the last slash is dropped and replaced by dnolink.aspx. For
                    ' x/y/service.asmx the index is 3 and url becomes x/y/dnolink.aspx. With no
                    ' slash at all, LastIndexOf gives -1, index+1 is 0, and url is just
                    ' dnolink.aspx.
                    Dim index As Integer = webServerUrl.LastIndexOf("/"c)
                    Dim url As String = webServerUrl.Substring(0, index + 1) + "dnolink.aspx"
                    ' tableId is fixed at 3 for every folder link; only the item number and the
                    ' action change between links.
                    Dim tableId As Integer = 3
                    Dim itemNumber As Integer = fileFolder.Id
                    ' action.ToString gives the enum member's name, not its number, so a folder
                    ' with Id 42 yields url?tableId=3&itemNumber=42&action= followed by that
                    ' member name.
                    Dim shortcutInfo As String = String.Format("{0}?tableId={1}&itemNumber={2}&action={3}", url, tableId.ToString(), itemNumber.ToString(), action.ToString())
                    Return shortcutInfo
                End If
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' Looks up a folder by name under a parent; parentType is sent as its integer value, and
        ''' Nothing means the server returned no match.
        ''' </summary>
        Public Overrides Function TryFindFolderByName(ByVal parentId As Integer, ByVal parentType As Enums.NodeType, ByVal name As String) As Model.FileFolder
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("parentType", CInt(parentType))
            request.Parameters.Add("name", name)

            response = WebServiceProvider.Execute(Job.FileFolder_TryFindFolderByName, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.FileFolder.FromXml(Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' Returns False both when the server returns null and when the response reads False, so a
        ''' caller cannot tell these cases apart. Any other text goes through CBool, which throws
        ''' InvalidCastException if the text is neither Boolean nor numeric.
        ''' </summary>
        Public Overrides Function InUse(ByVal fileFolderId As Integer) As Boolean
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("fileFolderId", fileFolderId)

            response = WebServiceProvider.Execute(Job.FileFolder_InUse, request)

            If response.ServerReturnedNull Then
                Return False
            Else
                Return (CBool(response.ToString))
            End If
        End Function

        Public Overrides Function LoadByNameAndParentObject(name As String, parentType As NodeType, parentId As Integer) As Model.FileFolder
            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' logAction is sent on every call and defaults to False, so plain lookups such as the one
        ''' made by CreateLinkToDNO send False.
        ''' </summary>
        Public Overrides Function LoadById(ByVal id As Integer, Optional logAction As Boolean = False) As Model.FileFolder
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("id", id)
            request.Parameters.Add("logAction", logAction)
            response = WebServiceProvider.Execute(Job.FileFolder_LoadById, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.FileFolder.FromXml(Provider, response.ToXmlElement)
            End If
        End Function

        ' indeksimmuutos2023 del1
        Public Overrides Function LoadStreamsByFileId(ByVal fileId As Integer) As GartaNiaObjectList(Of Model.FileFolder)
            ' Lists the streams of a file as FileFolder objects through Job
            ' FileFolder_LoadStreams; a null result gives Nothing.
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("fileId", fileId)

            response = WebServiceProvider.Execute(Job.FileFolder_LoadStreams, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.FileFolder).FromXmlString(Provider.FileFolder, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' The response of the delete job is not read; the method returns as soon as Execute
        ''' returns.
        ''' </summary>
        Public Overrides Sub Delete(ByVal fileFolderId As Integer)
            Dim request As New Provider.Request

            request.Parameters.Add("fileFolderId", fileFolderId)

            WebServiceProvider.Execute(Job.FileFolder_Delete, request)
        End Sub

        ''' <summary>
        ''' All five values are sent on every call, including logEntryData, which defaults to an
        ''' empty string. The target node type and the offline state go as integers.
        ''' </summary>
        Public Overrides Sub Move(ByVal fileFolderId As Integer, ByVal moveToId As Integer, ByVal moveToNodeType As NodeType, ByVal offlineState As OfflineState, Optional logEntryData As String = "")
            Dim request As New Provider.Request

            request.Parameters.Add("fileFolderId", fileFolderId)
            request.Parameters.Add("moveToId", moveToId)
            request.Parameters.Add("moveToNodeType", CInt(moveToNodeType))
            request.Parameters.Add("offlineState", CInt(offlineState))
            request.Parameters.Add("logEntryData", logEntryData)

            WebServiceProvider.Execute(Job.FileFolder_Move, request)
        End Sub

        ''' <summary>
        ''' The folder travels as XML from ToXmlString, together with the two override flags and the
        ''' caller source. callerSource is turned into its integer and then into text, while the
        ''' other enums in this class are sent as integers. The response text goes straight to CInt,
        ''' so text that is not a number makes CInt throw InvalidCastException.
        ''' </summary>
        Public Overrides Function Save(ByVal fileFolder As Model.FileFolder, Optional ByVal overrideCreated As Boolean = False, Optional overrideLastEdited As Boolean = False, Optional callerSource As CallerSource = CallerSource.General) As Integer
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("fileFolder", fileFolder.ToXmlString)
            request.Parameters.Add("overrideCreated", overrideCreated)
            request.Parameters.Add("overrideLastEdited", overrideLastEdited)
            request.Parameters.Add("callerSource", CInt(callerSource).ToString)
            response = WebServiceProvider.Execute(Job.FileFolder_Save, request)
            Return CInt(response.ToString)
        End Function

        ''' <summary>
        ''' Resolves a folder from a parent and a path, with the folder kind given twice:
        ''' isImageFolder as a FolderTypes value and folderType as a FileFolderType, both sent as
        ''' integers. createFolderIfNotExist defaults to True, so calls that omit it send True.
        ''' </summary>
        Public Overrides Function GetByParentAndPath(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal path As String, ByVal isImageFolder As Model.FileFolder.FolderTypes, ByVal folderType As FileFolderType, ByVal enforceFolderType As Boolean, Optional createFolderIfNotExist As Boolean = True) As Model.FileFolder
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("parentId", parentId)
            ' parentType is added here as the NodeType value itself, whereas the other methods in
            ' this class send CInt(parentType).
            request.Parameters.Add("parentType", parentType)
            request.Parameters.Add("path", path)
            request.Parameters.Add("isImageFolder", CInt(isImageFolder))
            request.Parameters.Add("folderType", CInt(folderType))
            request.Parameters.Add("enforceFolderType", enforceFolderType)
            request.Parameters.Add("createFolderIfNotExist", createFolderIfNotExist)

            response = WebServiceProvider.Execute(Job.FileFolder_GetByParentAndPath, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.FileFolder.FromXml(Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' Sends only the folder id and the offline state as an integer; unlike Move, it gives no
        ''' target.
        ''' </summary>
        Public Overrides Sub MoveOffline(ByVal fileFolderId As Integer, ByVal offlineState As OfflineState)
            Dim request As New Provider.Request

            request.Parameters.Add("fileFolderId", fileFolderId)
            request.Parameters.Add("offlineState", CInt(offlineState))

            WebServiceProvider.Execute(Job.FileFolder_MoveOffline, request)
        End Sub

        ''' <summary>
        ''' Sends the folder id under Job FileFolder_Sync and does not read the response.
        ''' </summary>
        Public Overrides Sub Sync(ByVal fileFolderId As Integer)
            Dim request As New Provider.Request

            request.Parameters.Add("fileFolderId", fileFolderId)

            WebServiceProvider.Execute(Job.FileFolder_Sync, request)
        End Sub

        ''' <summary>
        ''' Sends an empty request, so no folder or parent id limits the job from this side.
        ''' </summary>
        Public Overrides Sub SyncEmailFolderGroupState()

            Dim request As New Provider.Request()
            WebServiceProvider.Execute(Job.FileFolder_SyncEmailFolderGroupState, request)

        End Sub


        ''' <summary>
        ''' The result comes from the response text converted with CBool, and a null result counts
        ''' as False.
        ''' </summary>
        Public Overrides Function HasAnySubFile(ByVal folderId As Integer) As Boolean
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("folderId", folderId)
            response = WebServiceProvider.Execute(Job.FileFolder_HasAnySubFile, request)

            If response.ServerReturnedNull Then
                Return False
            Else
                Return (CBool(response.ToString))
            End If
        End Function

        ''' <summary>
        ''' Runs the conversion job with no parameters, so the service decides which folders are
        ''' converted. ConvDocFol2EmailFolById is the variant that takes a list of ids.
        ''' </summary>
        Public Overrides Sub ConvDocFol2EmailFol()
            Dim request As New Provider.Request()

            WebServiceProvider.Execute(Job.FileFolder_ConvDocFol2EmailFol, request)
        End Sub

        ''' <summary>
        ''' folderIdList is passed through as one string, and its format is not checked here.
        ''' folderCouldBeEmpty is sent along with it, and a null result gives False.
        ''' </summary>
        Public Overrides Function ContainsEmailsOnly(ByVal folderIdList As String, folderCouldBeEmpty As Boolean) As Boolean
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("folderIdList", folderIdList)
            request.Parameters.Add("folderCouldBeEmpty", folderCouldBeEmpty)

            response = WebServiceProvider.Execute(Job.FileFolder_ContainsEmailsonly, request)
            If response.ServerReturnedNull Then
                Return False
            Else
                Return (CBool(response.ToString))
            End If
        End Function

        ''' <summary>
        ''' Sends the same single folderIdList string as ContainsEmailsOnly but without the
        ''' empty-folder flag; a null result gives False.
        ''' </summary>
        Public Overrides Function HasDocuments(folderIdList As String) As Boolean
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("folderIdList", folderIdList)

            response = WebServiceProvider.Execute(Job.FileFolder_HasDocuments, request)
            If response.ServerReturnedNull Then
                Return False
            Else
                Return (CBool(response.ToString))
            End If
        End Function

        ''' <summary>
        ''' Sends the id list as one string under Job FileFolder_ConvDocFol2EmailFolById and ignores
        ''' the response.
        ''' </summary>
        Public Overrides Sub ConvDocFol2EmailFolById(folderIdList As String)
            Dim request As New Provider.Request()

            request.Parameters.Add("folderIdList", folderIdList)
            WebServiceProvider.Execute(Job.FileFolder_ConvDocFol2EmailFolById, request)
        End Sub

        ''' <summary>
        ''' Has the same request shape as ConvDocFol2EmailFolById and differs only in its Job value,
        ''' FileFolder_ConvEmailFol2DocFolById.
        ''' </summary>
        Public Overrides Sub ConvEmailFol2DocFolById(folderIdList As String)
            Dim request As New Provider.Request()

            request.Parameters.Add("folderIdList", folderIdList)
            WebServiceProvider.Execute(Job.FileFolder_ConvEmailFol2DocFolById, request)

        End Sub

        ''' <summary>
        ''' Stores the expand state for one email group under a parent. All six values are sent on
        ''' every call, including retrieveGroupName and documentIdForRetrieve, and the group type is
        ''' sent as an integer.
        ''' </summary>
        Public Overrides Sub SaveEmailGroupState(parentId As Integer, emailGroupType As EmailGroupType, emailGroupName As String, expand As Boolean, retrieveGroupName As Boolean, documentIdForRetrieve As Integer)

            Dim request As New Provider.Request

            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("emailGroupType", CInt(emailGroupType))
            request.Parameters.Add("emailGroupName", emailGroupName)
            request.Parameters.Add("expand", expand)
            request.Parameters.Add("retrieveGroupName", retrieveGroupName)
            request.Parameters.Add("documentIdForRetrieve", documentIdForRetrieve)

            WebServiceProvider.Execute(Job.FileFolder_SaveEmailGroupState, request)
        End Sub

        ''' <summary>
        ''' Sends the parent id and the group type as an integer; the request is the same as in
        ''' ExpandAllGroups, and only the Job value differs.
        ''' </summary>
        Public Overrides Sub CollapseAllGroups(parentId As Integer, emailGroupType As EmailGroupType)
            Dim request As New Provider.Request

            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("emailGroupType", CInt(emailGroupType))

            WebServiceProvider.Execute(Job.FileFolder_CollapseAllGroups, request)

        End Sub

        ''' <summary>
        ''' Mirrors CollapseAllGroups with Job FileFolder_ExpandAllGroups.
        ''' </summary>
        Public Overrides Sub ExpandAllGroups(parentId As Integer, emailGroupType As EmailGroupType)
            Dim request As New Provider.Request

            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("emailGroupType", CInt(emailGroupType))

            WebServiceProvider.Execute(Job.FileFolder_ExpandAllGroups, request)

        End Sub

        ''' <summary>
        ''' documentIdList is sent as a single string, the same way the folder id lists are sent
        ''' elsewhere in this class.
        ''' </summary>
        Public Overrides Sub SaveEmailGroupStateByParentAndDocumentId(parentId As Integer, documentIdList As String, emailGroupType As EmailGroupType, expand As Boolean)

            Dim request As New Provider.Request

            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("documentIdList", documentIdList)
            request.Parameters.Add("emailGroupType", CInt(emailGroupType))
            request.Parameters.Add("expand", expand)

            WebServiceProvider.Execute(Job.FileFolder_SaveEmailGroupStateByParentAndDocumentId, request)

        End Sub

        Public Overrides Function GetSentDateGroupState(parentId As Integer, emailGroupType As EmailGroupType) As GartaNiaObjectList(Of Integer)

            Throw New NotImplementedException("Not implemented")

        End Function

        ''' <summary>
        ''' Returns the response text directly without checking ServerReturnedNull, so what a caller
        ''' gets on a null result depends on Response.ToString.
        ''' </summary>
        Public Overrides Function GetEmailGroupName(parentId As Integer, emailGroupType As EmailGroupType, documentId As Integer) As String
            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("emailGroupType", CInt(emailGroupType))
            request.Parameters.Add("documentId", documentId)

            response = WebServiceProvider.Execute(Job.FileFolder_GetEmailGroupName, request)
            Return response.ToString()

        End Function

        ''' <summary>
        ''' parentId and parentType are added only when they differ from their defaults of 0 and
        ''' NodeType.None, so RestoreFromAutomaticDiscardingRecycleBin(5) sends folderId alone. The
        ''' response text is converted with CBool.
        ''' </summary>
        Public Overrides Function RestoreFromAutomaticDiscardingRecycleBin(folderId As Integer, Optional parentId As Integer = 0, Optional parentType As NodeType = NodeType.None) As Boolean

            Dim request As New Provider.Request
            Dim response As Provider.Response

            request.Parameters.Add("folderId", folderId)
            If parentId <> 0 Then request.Parameters.Add("parentId", parentId)
            If parentType <> NodeType.None Then request.Parameters.Add("parentType", CInt(parentType))

            response = WebServiceProvider.Execute(Job.FileFolder_RestoreFromAutomaticDiscardingRecycleBin, request)
            Return CBool(response.ToString())

        End Function

        ''' <summary>
        ''' Sends only the folder id under Job FileFolder_Discard and does not read the response.
        ''' </summary>
        Public Overrides Sub Discard(folderId As Integer)

            Dim request As New Provider.Request

            request.Parameters.Add("folderId", folderId)
            WebServiceProvider.Execute(Job.FileFolder_Discard, request)

        End Sub

    End Class

End Namespace
