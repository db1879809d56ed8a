' Each override packs its arguments into a Providers.WebService.Provider.Request as named
' parameters, sends it through WebServiceProvider.Execute with a Job code, and turns the Response
' back into a result. Results come back as model objects (FromXml / FromXmlString), Booleans,
' integers or raw strings. Most readers check Response.ServerReturnedNull first and map it to
' Nothing, False or 0. All calls share the provider passed to the constructor, except LoadById,
' which runs on a clone that it disposes afterwards. CreateLinkToDNO is the exception to the
' round-trip pattern: it builds its URL locally from the configured web server, though its fileId
' overload first loads the file through LoadById.
Imports GartaNia.Fundamentals.Enums
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Model.GeneralZIP
Imports System.Runtime.InteropServices

Namespace Model.Providers.WebService
''' <summary>
''' Declares no fields of its own. Every member reaches the server only through the provider held by
''' the base class.
''' </summary>
Public Class File
    Inherits Model.Providers.File



#Region "Overridden members"

    ''' <summary>
    ''' Taking a WebService.Provider here is what lets WebServiceProvider return MyBase.Provider as
    ''' that type for every Execute call below.
    ''' </summary>
    Public Sub New(ByVal provider As Providers.WebService.Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Typed view of the base Provider. Every request in this class is sent through it, so all
    ''' calls share its connection settings and logged-user state.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider As WebService.Provider
        Get
            Return MyBase.Provider
        End Get
    End Property

    ''' <summary>
    ''' Costs one server round trip before any URL is built. The flags load subjects and accounts
    ''' but not parts, part contact data or conversations, and the load is not logged. If the load
    ''' yields Nothing, the other overload returns String.Empty.
    ''' </summary>
    Public Overrides Function CreateLinkToDNO(ByVal fileId As Integer, ByVal action As Enums.TypeDNOShortcutAction, Optional ByVal shortcutId As Integer = 0) As String
        Dim file As Model.File = LoadById(fileId, False, False, True, True, False, False)
        Return CreateLinkToDNO(file, action, shortcutId)
    End Function

    ''' <summary>
    ''' Builds the link locally and never calls the service. It returns String.Empty when the file
    ''' is Nothing or no server URL is configured.
    ''' </summary>
    Public Overrides Function CreateLinkToDNO(ByVal file As Model.File, ByVal action As Enums.TypeDNOShortcutAction, Optional ByVal shortcutId As Integer = 0) As String
        If file IsNot Nothing Then
            Dim serverURL As String = ""
            ' LoggedUserUsed picks the custom web server; otherwise the default current web server
            ' supplies the base URL.
            If WebServiceProvider.LoggedUserUsed Then
                serverURL = ApplicationContext.CurrentCustomWebServer.Url
            Else
                serverURL = ApplicationContext.CurrentWebServer.Url
            End If

            ' An empty or Nothing URL skips link building and falls through to the String.Empty
            ' return.
            If Not String.IsNullOrEmpty(serverURL) Then
                Dim lastSlash As Integer = serverURL.LastIndexOf("/"c)
                Dim forwardURL As String = serverURL.Substring(0, lastSlash + 1) & "dnolink.aspx"
                ' tableId is the numeric value of TableId.File and action is written as the enum
                ' member name via ToString. shortcutId defaults to 0, so a call without it gives
                ' "...&shortcutid=0".
                Return String.Format("{0}?tableId={1}&itemNumber={2}&action={3}&shortcutid={4}", forwardURL, CInt(TableId.File).ToString(), file.Id.ToString(), action.ToString(), shortcutId.ToString())
            End If
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Update MRU
    ''' </summary>
    ''' <param name="userId"></param>
    ''' <param name="recordId"></param>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateMRU(ByVal userId As Integer, ByVal recordId As Integer)
        ' The response is discarded, so the caller learns nothing about whether the MRU update
        ' succeeded.
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("userId", userId)
        request.Parameters.Add("recordId", recordId)
        WebServiceProvider.Execute(Job.UpdateFileMRU, request)
    End Sub

    ''' <summary>
    ''' Loads files by given parameters.
    ''' </summary>
    ''' <param name="number"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function LoadFilesByNumber(number As String, ByRef isExists As Boolean) As GartaNia.Fundamentals.Model.File
        ' The reply carries a one-character existence flag in front of the file XML. 't' or 'T'
        ' sets isExists True, 'f' or 'F' sets it False, and CutString(1) is called before the rest
        ' is parsed.
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("number", number)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadFilesByNumber, request)

        ' On a null reply isExists is not assigned, so the caller's ByRef variable keeps whatever
        ' value it had before the call.
        If (response.ServerReturnedNull) Then
            Return Nothing
        Else
            ' The reply must be non-empty here: Substring(0, 1) throws ArgumentOutOfRangeException
            ' on an empty string. ToLower makes the flag case-insensitive.
            If response.ToString().Substring(0, 1).ToLower() = "t" Then
                response.CutString(1)
                isExists = True
                ' A bare "t" with nothing after it reports that the file exists but returns
                ' Nothing as the file.
                If Not String.IsNullOrEmpty(response.ToString()) Then
                    Dim file = Model.File.FromXml(Me.Provider, response.ToXmlElement())
                    Return file
                Else
                    Return Nothing
                End If
            ElseIf response.ToString().Substring(0, 1).ToLower() = "f" Then
                response.CutString(1)
                isExists = False
                If String.IsNullOrEmpty(response.ToString()) Then
                    Return Nothing
                End If
            End If
            ' Also reached when the first character is neither t nor f. Then isExists is left
            ' unchanged and the whole reply is parsed as file XML.
            Dim file2 = Model.File.FromXml(Me.Provider, response.ToXmlElement())
            Return file2
        End If
    End Function

    ''' <summary>
    ''' Gets file count which are in given parent(folder, filetype)
    ''' </summary>
    ''' <param name="parentId"></param>
    ''' <param name="parentType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetFileCountByParent(ByVal parentId As Integer, ByVal parentType As Fundamentals.Enums.NodeType) As Integer
        ' parentType is added as the enum value itself rather than through CInt, unlike some other
        ' methods here.
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("parentId", parentId)
        request.Parameters.Add("parentType", parentType)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.GetFileCountByParent, request)
        ' Null, empty and non-numeric replies all give 0. "12" gives 12, while "abc" or "" gives
        ' 0, so a count of zero cannot be told apart from a failed reply.
        If (response.ServerReturnedNull) Then
            Return 0
        Else
            Dim fileCount As Integer = 0
            If Not String.IsNullOrEmpty(response.ToString()) AndAlso Integer.TryParse(response.ToString(), fileCount) Then
                Return fileCount
            Else
                Return 0
            End If
        End If
    End Function

    Public Overrides Function LoadById(ByVal id As Integer, ByVal isLoadParts As Boolean, Optional ByVal logAction As Boolean = False, Optional ByVal loadSubjects As Boolean = True, Optional ByVal loadAccounts As Boolean = True, Optional ByVal loadPartsContactData As Boolean = False, Optional ByVal loadConversations As Boolean = False) As Model.File
        ' The seven flags go to the server unchanged. The defaults load subjects and accounts but
        ' not parts contact data or conversations, and do not log the action.
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("id", id)
        request.Parameters.Add("isLoadParts", isLoadParts)
        request.Parameters.Add("logAction", logAction)
        request.Parameters.Add("loadSubjects", loadSubjects)
        request.Parameters.Add("loadAccounts", loadAccounts)
        request.Parameters.Add("loadPartsContactData", loadPartsContactData)
        request.Parameters.Add("loadConversations", loadConversations)
        ' Runs the request on a cloned provider so this call has its own instance. If Clone
        ' returns Nothing, the shared WebServiceProvider is used instead.
        Dim serviceProvider As Providers.WebService.Provider = WebServiceProvider.Clone()
        If serviceProvider Is Nothing Then
            serviceProvider = WebServiceProvider
        End If
        Dim response As Providers.WebService.Provider.Response = Nothing
        ' Finally disposes whichever instance ran the request, whether Execute returned or threw.
        Try
            response = serviceProvider.Execute(Job.LoadFileById, request)
        Finally
            If serviceProvider IsNot Nothing Then
                serviceProvider.Dispose()
            End If
        End Try

        serviceProvider = Nothing

        ' Only reached when Execute returned normally, because an exception from Execute
        ' propagates past this point.
        If (response.ServerReturnedNull) Then
            Return Nothing
        Else
            Dim file As Model.File = Model.File.FromXml(Me.Provider, response.ToXmlElement())
            Return file
        End If
    End Function


    Public Overrides Function LoadNodeById(ByVal id As Integer) As GartaNia.Fundamentals.Model.Nodes.File
        ' Loads the lightweight tree-node form of a file rather than the full Model.File.
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("id", id)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadFileNodeById, request)

        If (response.ServerReturnedNull) Then
            Return Nothing
        Else
            ' TryCast yields Nothing when the XML parses to a node type other than
            ' Model.Nodes.File, so a non-null reply can still produce Nothing.
            Return TryCast(Model.Nodes.NodeBase.FromXml(Me.Provider, response.ToXmlElement()), Model.Nodes.File)
        End If
    End Function


    ''' <summary>
    ''' Returns a single file for the field/value pair, parsed from the reply XML. A null reply
    ''' gives Nothing.
    ''' </summary>
    Public Overrides Function LoadByMetaformField(ByVal fieldName As String, ByVal fieldValue As String) As Model.File
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fieldName", fieldName)
        request.Parameters.Add("fieldValue", fieldValue)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadFileByMetaformField, request)
        If (response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return Model.File.FromXml(Me.Provider, response.ToXmlElement())
        End If
    End Function
    Public Overrides Sub ChangeFileType(ByVal currentTypeId As Integer, ByVal newTypeId As Integer, ByVal fileId As Integer, Optional ByRef documentIds As List(Of Integer) = Nothing)
        ' Sends the current thread culture name and the current user's RealHomeDirectory. The
        ' directory is an empty string when there is no current user. The response is not read.
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("currentTypeId", currentTypeId)
        request.Parameters.Add("newTypeId", newTypeId)
        request.Parameters.Add("fileId", fileId)
        request.Parameters.Add("cultureName", System.Globalization.CultureInfo.CurrentCulture.Name)
        Dim realHomeDirectory As String = String.Empty
        If Me.Provider.CurrentUser IsNot Nothing Then
            realHomeDirectory = Me.Provider.CurrentUser.RealHomeDirectory
        End If
        request.Parameters.Add("realHomeDirectory", realHomeDirectory)
        WebServiceProvider.Execute(Job.ExecuteChangeFileType, request)
    End Sub

    ''' <summary>
    ''' Save a file
    ''' returns Fileid or new fileid
    ''' </summary>
    ''' <param name="file"></param>
    ''' <param name="isPartSave"></param>
    ''' <param name="isTaxonomySave"></param>
    ''' <param name="isKeywordSave"></param>
    ''' <param name="discardAnotherUserChanges"></param>
    ''' <param name="overrideCreated"></param>
    ''' <param name="overrideLastEdited"></param>
    ''' <param name="cultureName"></param>
    ''' <param name="documentIds"></param>
    ''' <param name="callerSource"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Save(ByVal file As Model.File, ByVal isPartSave As Boolean, ByVal isTaxonomySave As Boolean, ByVal isKeywordSave As Boolean, ByVal discardAnotherUserChanges As Boolean, ByVal overrideCreated As Boolean, ByVal overrideLastEdited As Boolean, ByVal cultureName As String, Optional ByRef documentIds As List(Of Integer) = Nothing, Optional ByVal callerSource As CallerSource = CallerSource.General) As Integer
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("file", file.ToXmlString())
        request.Parameters.Add("isPartSave", isPartSave)
        request.Parameters.Add("isTaxonomySave", isTaxonomySave)
        request.Parameters.Add("isKeywordSave", isKeywordSave)
        request.Parameters.Add("discardAnotherUserChanges", discardAnotherUserChanges)
        request.Parameters.Add("overrideCreated", overrideCreated)
        request.Parameters.Add("overrideLastEdited", overrideLastEdited)
        request.Parameters.Add("cultureName", cultureName)
        ' callerSource is sent as its numeric value in string form, for example "0" rather than
        ' the enum member name.
        request.Parameters.Add("callerSource", CInt(callerSource).ToString())
        Dim realHomeDirectory As String = String.Empty
        If Me.Provider.CurrentUser IsNot Nothing Then
            realHomeDirectory = Me.Provider.CurrentUser.RealHomeDirectory
        End If
        request.Parameters.Add("realHomeDirectory", realHomeDirectory)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.Save, request)
        ' The reply text becomes the returned file id through CInt. A numeric reply such as "57"
        ' returns 57, and an empty or non-numeric reply raises InvalidCastException instead of
        ' returning a value.
        Return CInt(response.ToString())
    End Function

    ''' <summary>
    ''' Deletes a file
    ''' </summary>
    ''' <param name="fileId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Delete(ByVal fileId As Integer, ByVal logActionType As GartaNia.Fundamentals.Model.Log.LogEntry.ActionType) As Boolean
        ' logActionType is sent as its integer value.
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)
        request.Parameters.Add("logActionType", CInt(logActionType))
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.DeleteFileById, request)

        ' Three cases count as failure without parsing: no response object, a null reply, or text
        ' that is only whitespace.
        If response Is Nothing OrElse response.ServerReturnedNull OrElse String.IsNullOrEmpty(response.ToString().Trim()) Then
            Return False
        Else
            Dim returnValue As String = response.ToString()
            Dim checkValue As Boolean = False
            ' A reply that starts with "<exception" is treated as failure, not parsed. Otherwise
            ' Boolean.TryParse decides: "True" or "true" returns True, while "False" or any other
            ' text returns False.
            If Not returnValue.StartsWith("<exception") AndAlso Boolean.TryParse(returnValue.ToString(), checkValue) Then
                Return checkValue
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Despite the method name, the request uses Job.IsFileCheckOut.
    ''' </summary>
    Public Overrides Function InUse(ByVal fileId As Integer) As Boolean
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.IsFileCheckOut, request)
        If response.ServerReturnedNull Then
            Return False
        Else
            ' VB's CType from String to Boolean accepts "True"/"False" in any case and numeric
            ' text, so "0" is False and "1" is True. Any other text throws InvalidCastException.
            ' IsChild, IsExists, IsExistsMultiple, SaveStatus and
            ' RestoreFromAutomaticDiscardingRecycleBin convert their replies the same way.
            Return CType(response.ToString(), Boolean)
        End If
    End Function

    Public Overrides Function IsChild(ByVal parentId As Integer, ByVal childId As Integer) As Boolean
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("parentId", parentId)
        request.Parameters.Add("childId", childId)
        ' Asks the server whether childId sits under parentId. A null reply gives False.
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.IsFileChild, request)
        If response.ServerReturnedNull Then
            Return False
        Else
            Return CType(response.ToString(), Boolean)
        End If
    End Function

    ''' <summary>
    ''' Used for validating number when creating a new file or editing it
    ''' splits responses by ;
    ''' response[0]=result of validation
    ''' response[1]=file by number id
    ''' response[2]=file by number source
    ''' </summary>
    ''' <param name="fileId"></param>
    ''' <param name="number"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ValidateNumber(ByVal fileId As Integer, ByVal number As String) As String()
        ' fileId identifies the file being edited, so the server can judge the number against that
        ' file.
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)
        request.Parameters.Add("number", number)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.ValidateFileNumber, request)

        If response.ServerReturnedNull Then
            Return Nothing
        Else
            ' Splits on ';' only, with no limit on parts. "ok;15;src" gives three elements, and a
            ' reply without ';' gives a one-element array, so callers must check the length before
            ' reading index 1 or 2.
            Return response.ToString().Split(CType(";", Char))
        End If
    End Function

    ''' <summary>
    ''' Move file
    ''' </summary>
    ''' <param name="moveFileId"></param>
    ''' <param name="moveToId"></param>
    ''' <param name="moveToNodeType"></param>
    ''' <param name="offlineState"></param>
    ''' <remarks></remarks>
    Public Overrides Sub Move(ByVal moveFileId As Integer, ByVal moveToId As Integer, ByVal moveToNodeType As GartaNia.Fundamentals.Enums.NodeType, ByVal offlineState As GartaNia.Fundamentals.Enums.OfflineState, Optional ByVal logEntryData As String = "")

        ' Parameter names here are all lower case, unlike most other requests. offlineState is
        ' sent as an integer and moveToNodeType as the enum value. The response is ignored.
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("movefileid", moveFileId)
        request.Parameters.Add("movetoid", moveToId)
        request.Parameters.Add("movetonodetype", moveToNodeType)
        request.Parameters.Add("offlineState", CInt(offlineState))
        request.Parameters.Add("logEntryData", logEntryData)
        WebServiceProvider.Execute(Job.ExecuteMoveFile, request)
    End Sub


    ''' <summary>
    ''' Checks a single file id. A null reply gives False, and other replies go through the CType
    ''' Boolean conversion.
    ''' </summary>
    Public Overrides Function IsExists(fileId As Integer) As Boolean

        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)

        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.IsExistsFile, request)

        If (response.ServerReturnedNull) Then

            Return False
        Else

            Return CType(response.ToString(), Boolean)
        End If
    End Function
    ''' <summary>
    ''' The whole id list travels as one string, and the server answers with a single Boolean for
    ''' the full list.
    ''' </summary>
    Public Overrides Function IsExistsMultiple(idListString As String) As Boolean
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("idListString", idListString)

        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.IsExistsMultipleFile, request)

        If (response.ServerReturnedNull) Then
            Return False
        Else
            Return CType(response.ToString(), Boolean)
        End If
    End Function

    ''' <summary>
    ''' Calls the web service to create a report from given file and report template.
    ''' </summary>
    ''' <param name="fileId"></param>
    ''' <param name="reportTemplateId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function CreateReport(fileId As Integer, reportTemplateId As Integer, ByVal cultureName As String, ByRef errorMessage As String) As Model.Document
        ' Three outcomes are possible. A null reply returns Nothing and leaves errorMessage
        ' untouched. A reply that carries parameters returns Nothing and sets errorMessage from
        ' "errormessage". Otherwise the reply is parsed as the generated document.
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)
        request.Parameters.Add("reportTemplateId", reportTemplateId)
        request.Parameters.Add("cultureName", cultureName)

        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.CreateReport, request)

        If (response.ServerReturnedNull) Then
            Return Nothing
        ElseIf response.ContainsParameters() Then
            errorMessage = response.GetStringParameter("errormessage")
            Return Nothing
        Else
            Return Model.Document.FromXml(Me.Provider, response.ToXmlElement())
        End If
    End Function

    ''' <summary>
    ''' Matches on part of a file number.
    ''' </summary>
    Public Overrides Function LoadByPartOfNumber(ByVal query As String) As GartaNiaObjectList(Of Model.File)
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("query", query)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadFilesByPartOfNumber, request)

        If (response.ServerReturnedNull) Then
            Return Nothing
        Else
            ' The empty list created here is immediately replaced by the list parsed from the
            ' reply. Me.Provider.File is passed so each item is built through the file provider.
            Dim files As New GartaNiaObjectList(Of Model.File)()
            files = GartaNiaObjectList(Of Model.File).FromXmlString(Of Model.File)(Me.Provider.File, response.ToString())
            Return files
        End If
    End Function

    Public Overrides Function ChangeChildrenByFileTypeFolderStruct(ByVal fileRolloutHistory As Model.DocumentsAndFiles.FileRolloutHistory, ByVal countExecuteByOneBatch As Integer) As Model.DocumentsAndFiles.FileRolloutResult
        Dim request As New Providers.WebService.Provider.Request()
        ' A Nothing history returns Nothing before any request is sent. The request object created
        ' just above is simply dropped.
        If fileRolloutHistory Is Nothing Then
            Return Nothing
        End If
        request.Parameters.Add("fileRolloutHistory", fileRolloutHistory.ToXmlString())
        ' countExecuteByOneBatch is forwarded unchanged, and the server applies it to the rollout.
        request.Parameters.Add("countExecuteByOneBatch", countExecuteByOneBatch)

        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.ChangeChildrenByFileTypeFolderStruct, request)
        If (response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return Model.DocumentsAndFiles.FileRolloutResult.FromXml(Me.Provider, response.ToXmlElement())
        End If
    End Function

    ''' <summary>
    ''' fileIds travels as one string. The reply text is returned verbatim, and a null reply gives
    ''' Nothing.
    ''' </summary>
    Public Overrides Function DeleteMultiple(ByVal fileIds As String) As String
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileIds", fileIds)

        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.DeleteMultipleFile, request)

        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Return response.ToString()
        End If
    End Function

    ''' <summary>
    ''' Has no ServerReturnedNull check. The reply goes straight through CType to Boolean, so text
    ''' that is not a Boolean or a number raises InvalidCastException.
    ''' </summary>
    Public Overrides Function SaveStatus(ByVal fileId As Integer, ByVal newStatus As Integer, Optional ByVal callerSource As CallerSource = CallerSource.General) As Boolean
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)
        request.Parameters.Add("newStatus", newStatus)
        request.Parameters.Add("callerSource", CInt(callerSource).ToString())

        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.SaveFileStatus, request)

        Return CType(response.ToString(), Boolean)
    End Function

    ''' <summary>
    ''' The batch overload sends callerSource as an Integer, while the single-file overload sends it
    ''' as a numeric string. The reply is parsed with FromXmlStringNew into an Integer-keyed
    ''' dictionary.
    ''' </summary>
    Public Overrides Function SaveStatus(ByVal fileIds As String, ByVal newStatusId As Integer, Optional ByVal callerSource As CallerSource = CallerSource.General) As GartaNiaDictionary(Of Integer, String)
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileIds", fileIds)
        request.Parameters.Add("newStatusId", newStatusId)
        request.Parameters.Add("callerSource", CInt(callerSource))

        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.SaveStatusFiles, request)

        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Return GartaNiaDictionary(Of Integer, String).FromXmlStringNew(response.ToString())
        End If
    End Function

    ''' <summary>
    ''' parentType is sent as its integer value. A null reply is how "not found" reaches the caller
    ''' as Nothing.
    ''' </summary>
    Public Overrides Function TryFindFileByName(ByVal parentId As Integer, ByVal parentType As GartaNia.Fundamentals.Enums.NodeType, ByVal name As String) As Model.File
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("parentId", parentId)
        request.Parameters.Add("parentType", CInt(parentType))
        request.Parameters.Add("name", name)

        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.TryFindFileByName, request)

        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Return Model.File.FromXml(Me.Provider, response.ToXmlElement())
        End If
    End Function

    ''' <summary>
    ''' Restores file from Automatic discarding recycle bin
    ''' </summary>
    ''' <param name="fileId"></param>
    ''' <param name="parentId">Sets if only one row ara affected</param>
    ''' <param name="parentType">Sets if only one row ara affected</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function RestoreFromAutomaticDiscardingRecycleBin(fileId As Integer, Optional ByVal parentId As Integer = Nothing, Optional ByVal parentType As Enums.NodeType = Nothing) As Boolean
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)

        If parentId <> Nothing Then
            request.Parameters.Add("parentId", parentId)
        End If
        If parentType <> Nothing Then
            request.Parameters.Add("parentType", CInt(parentType))
        End If

        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.RestoreFileFromAutomaticDiscardingRecycleBin, request)

        ' Has no null check, so the reply must convert to Boolean or CType throws.
        Return CType(response.ToString(), Boolean)
    End Function

    ''' <summary>
    ''' Only the file id is sent, and nothing comes back to the caller.
    ''' </summary>
    Public Overrides Sub UpdateJournalDate(fileId As Integer)
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)

        WebServiceProvider.Execute(Job.UpdateFileJournalDate, request)
    End Sub

    ''' <summary>
    ''' Sent as Job.LoadFilesByRegardingIdentity. The reply is parsed into a file list the same way
    ''' as LoadByPartOfNumber.
    ''' </summary>
    Public Overrides Function LoadByIdentity(ByVal identity As String) As GartaNiaObjectList(Of Model.File)
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("identity", identity)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadFilesByRegardingIdentity, request)

        If (response.ServerReturnedNull) Then
            Return Nothing
        Else
            Dim files As New GartaNiaObjectList(Of Model.File)()
            files = GartaNiaObjectList(Of Model.File).FromXmlString(Of Model.File)(Me.Provider.File, response.ToString())
            Return files
        End If
    End Function

    ''' <summary>
    ''' Items are parsed through Me.Provider.NodeBase, not the file provider, so the list holds
    ''' NodeBase entries. numberOfFiles is forwarded for the server to apply.
    ''' </summary>
    Public Overrides Function LoadMyOpenFiles(ByVal numberOfFiles As Integer) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("numberOfFiles", numberOfFiles)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadMyOpenFiles, request)

        If (response.ServerReturnedNull) Then
            Return Nothing
        Else


            Dim files As New GartaNiaObjectList(Of Model.Nodes.NodeBase)()

            files = GartaNiaObjectList(Of Model.Nodes.NodeBase).FromXmlString(Of Model.Nodes.NodeBase)(Me.Provider.NodeBase, response.ToString())
            Return files
        End If
    End Function
    ''' <summary>
    ''' Sends a request with no parameters.
    ''' </summary>
    Public Overrides Function LoadOthersOpenFiles() As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        Dim request As New Providers.WebService.Provider.Request()
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadOthersOpenFiles, request)

        If (response.ServerReturnedNull) Then
            Return Nothing
        Else
            Dim files As New GartaNiaObjectList(Of Model.Nodes.NodeBase)()
            files = GartaNiaObjectList(Of Model.Nodes.NodeBase).FromXmlString(Of Model.Nodes.NodeBase)(Me.Provider.NodeBase, response.ToString())
            Return files
        End If

    End Function

    ''' <summary>
    ''' groupId selects the unit. The reply is parsed into NodeBase entries as in LoadMyOpenFiles.
    ''' </summary>
    Public Overrides Function LoadFilesByOrganizationalUnit(ByVal groupId As Integer) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("groupId", groupId)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadFilesByOrganizationalUnit, request)

        If (response.ServerReturnedNull) Then
            Return Nothing
        Else


            Dim files As New GartaNiaObjectList(Of Model.Nodes.NodeBase)()

            files = GartaNiaObjectList(Of Model.Nodes.NodeBase).FromXmlString(Of Model.Nodes.NodeBase)(Me.Provider.NodeBase, response.ToString())
            Return files
        End If
    End Function

    ''' <summary>
    ''' Same shape as LoadMyOpenFiles but sent as Job.LoadDepartmentFiles.
    ''' </summary>
    Public Overrides Function LoadDepartmentFiles(ByVal numberOfFiles As Integer) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("numberOfFiles", numberOfFiles)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadDepartmentFiles, request)

        If (response.ServerReturnedNull) Then
            Return Nothing
        Else


            Dim files As New GartaNiaObjectList(Of Model.Nodes.NodeBase)()

            files = GartaNiaObjectList(Of Model.Nodes.NodeBase).FromXmlString(Of Model.Nodes.NodeBase)(Me.Provider.NodeBase, response.ToString())
            Return files
        End If
    End Function

    ''' <summary>
    ''' Success means only that the server returned something non-null. The reply content is never
    ''' inspected, so any non-null text counts as True.
    ''' </summary>
    Public Overrides Function SavePACFileToNoteRelation(fileId As Integer, noteId As Integer, publicAccessStatus As Integer) As Boolean
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)
        request.Parameters.Add("noteId", noteId)
        request.Parameters.Add("publicAccessStatus", publicAccessStatus)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.SavePACFileToNoteRelation, request)

        If response.ServerReturnedNull Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True for any non-null reply, as in the save variant.
    ''' </summary>
    Public Overrides Function DeletePACFileToNoteRelation(fileId As Integer, noteId As Integer) As Boolean
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)
        request.Parameters.Add("noteId", noteId)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.DeletePACFileToNoteRelation, request)

        If response.ServerReturnedNull Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Takes the notes as one string instead of a single noteId. Success is judged only by a
    ''' non-null reply.
    ''' </summary>
    Public Overrides Function SavePACFileToNoteRelationByIdString(fileId As Integer, noteString As String, publicAccessStatus As Integer) As Boolean
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)
        request.Parameters.Add("noteString", noteString)
        request.Parameters.Add("publicAccessStatus", publicAccessStatus)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.SavePACFileToNoteRelationByIdString, request)

        If response.ServerReturnedNull Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' String form of the delete. Any non-null reply counts as success.
    ''' </summary>
    Public Overrides Function DeletePACFileToNoteRelationByIdString(fileId As Integer, noteString As String) As Boolean
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)
        request.Parameters.Add("noteString", noteString)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.DeletePACFileToNoteRelationByIdString, request)

        If response.ServerReturnedNull Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns full Note objects parsed through Me.Provider.Note, not bare ids.
    ''' </summary>
    Public Overrides Function LoadNoteIdByPACFileId(ByVal fileId As Integer) As GartaNiaObjectList(Of Model.Note)
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadNoteIdByPACFileId, request)

        If (response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return GartaNiaObjectList(Of Model.Note).FromXmlString(Of Model.Note)(Me.Provider.Note, response.ToString())
        End If
    End Function

    Public Overrides Function PacToZip(ByVal fileId As Integer) As String

        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)
        ' Sends the current user's RealHomeDirectory, or an empty string without a user, just as
        ' ChangeFileType and Save do.
        Dim realHomeDirectory As String = String.Empty
        If Me.Provider.CurrentUser IsNot Nothing Then
            realHomeDirectory = Me.Provider.CurrentUser.RealHomeDirectory
        End If
        request.Parameters.Add("realHomeDirectory", realHomeDirectory)

        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.PacToZip, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            ' Returns the server's reply text unparsed.
            Return response.ToString()
        End If
    End Function

    ''' <summary>
    ''' Lock, Unlock and Discard each send only the file id and ignore the response.
    ''' </summary>
    Public Overrides Sub Lock(ByVal fileId As Integer)
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)
        WebServiceProvider.Execute(Job.LockFile, request)
    End Sub

    Public Overrides Sub Unlock(ByVal fileId As Integer)
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)
        WebServiceProvider.Execute(Job.UnlockFile, request)
    End Sub

    Public Overrides Sub Discard(ByVal fileId As Integer)
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)
        WebServiceProvider.Execute(Job.DiscardFile, request)
    End Sub

    ''' <summary>
    ''' The reply must be numeric. CInt converts the text and the cast maps it onto
    ''' System.ComponentModel.ListSortDirection: "0" gives Ascending and "1" gives Descending. There
    ''' is no null check.
    ''' </summary>
    Public Overrides Function GetFileSortingOrder(ByVal fileId As Integer) As ListSortDirection
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("fileId", fileId)
        Return CType(CInt(WebServiceProvider.Execute(Job.GetFileSortingOrder, request).ToString()), ListSortDirection)
    End Function

    ''' <summary>
    ''' logViewProperties defaults to True and is forwarded to the server.
    ''' </summary>
    Public Overrides Function LoadBySynchronizeIdAndSource(ByVal synchronizeSource As Integer, synchronizeId As String, Optional ByVal logViewProperties As Boolean = True) As Model.File
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("synchronizeSource", synchronizeSource)
        request.Parameters.Add("synchronizeId", synchronizeId)
        request.Parameters.Add("logViewProperties", logViewProperties)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadFileBySynchronizeIdAndSource, request)

        If (response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return Model.File.FromXml(Me.Provider, response.ToXmlElement())
        End If
    End Function

    ''' <summary>
    ''' Returns the root ZipNode parsed from the reply. includeEmptyFolders defaults to False.
    ''' </summary>
    Public Overrides Function GetPathToZIP(ByVal nodeID As Integer, ByVal nodeType As Enums.NodeType, Optional ByVal includeEmptyFolders As Boolean = False) As Model.GeneralZIP.ZipNode
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("nodeID", nodeID)
        request.Parameters.Add("nodeType", nodeType)
        request.Parameters.Add("includeEmptyFolders", includeEmptyFolders)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.GetFilesDocumentsPathToZIP, request)

        If (response.ServerReturnedNull) Then
            Return Nothing
        Else
            Dim zipPathNode As Model.GeneralZIP.ZipNode = Model.GeneralZIP.ZipNode.FromXml(Me.Provider, response.ToXmlElement())
            Return zipPathNode
        End If
    End Function

    ''' <summary>
    ''' Loads a file by number without checking permission
    ''' </summary>
    ''' <param name="number"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function LoadFileByNumberNoPermission(ByVal number As String) As Model.File
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("number", number)
        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadFilesByNumber, request)

        If (response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return Model.File.FromXml(Me.Provider, response.ToXmlElement())

        End If
    End Function


    ''' <summary>
    ''' partTableId is added as the enum value itself. The reply is parsed into a file list through
    ''' Me.Provider.File.
    ''' </summary>
    Public Overrides Function LoadByPartId(partId As Integer, partTableId As Enums.TableId, fieldId As Integer) As GartaNiaObjectList(Of Model.File)
        Dim request As New Providers.WebService.Provider.Request()
        request.Parameters.Add("partId", partId)
        request.Parameters.Add("partTableId", partTableId)
        request.Parameters.Add("fieldId", fieldId)

        Dim response As Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadFilesByPartId, request)

        If (response.ServerReturnedNull) Then
            Return Nothing
        Else
            Dim files As New GartaNiaObjectList(Of Model.File)()
            files = GartaNiaObjectList(Of Model.File).FromXmlString(Of Model.File)(Me.Provider.File, response.ToString())
            Return files
        End If
    End Function

#End Region

End Class
End Namespace
