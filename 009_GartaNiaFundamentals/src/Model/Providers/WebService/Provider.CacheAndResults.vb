' Classifies jobs for caching and response handling, starts web-service calls, and strips
' server-added trailer data out of raw response strings. ResponseIsNotCompressed, IsCachedJob and
' IsClearCacheJob are fixed Select Case lookups on the Job enum. Execute, ExecuteWCF and
' ExecuteBatch first store the job or job list on instance fields that a callback reads, then hand
' off to Execute_Execute or Execute_ExecuteWCF. ExtractResult and ExtractServerInfo take the
' response ByRef, pull out a length value or a serverinfo element, and write the response back
' without it. ExtractServerInfo uses ExtractResponse to unwrap a responsebody element. Shared
' events are declared for server-side failure conditions.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Extensions
Imports System.Web

Namespace Model.Providers.WebService
    Partial Public NotInheritable Class Provider
        Inherits Model.Provider

#Region "Public Shared"

        ''' <summary>
        ''' Job response is not compressed.
        ''' </summary>
        Public Shared Function ResponseIsNotCompressed(job As Job) As Boolean
            ' Starts as False, so any job not named in the Case below is treated as compressed.
            Dim result As Boolean = False

            Select Case job
                ' These five jobs return True. ExtractResult uses this to also require a closing
                ' '>' before parsing a response as XML. For example, an ESCIDOCQuery response
                ' "<a>x</a>|||serverLengthResult42" starts with '<' but does not end with '>', so
                ' it goes to the text-trailer branch.
                Case Job.ESCIDOCGetDetails _
                    , Job.ESCIDOCQuery _
                    , Job.ESCIDOCRetrieveResponsible _
                    , Job.MasterDataEK_GetEinheitenListen1 _
                    , Job.ESCIDOCDeleteContent

                    ' Only reached for the jobs named above.
                    result = True

            End Select

            Return result
        End Function


#End Region

#Region "Private Properties"

        ''' <summary>
        ''' Parameterized read-only property: True only for the listed read or lookup jobs, False
        ''' for every other job. None of these jobs also appears in IsClearCacheJob, so no job is
        ''' both cached and cache-clearing.
        ''' </summary>
        Private ReadOnly Property IsCachedJob(jobToCheck As Job) As Boolean
            Get
                Select Case jobToCheck
                    Case Job.BatchGetEntity _
                    , Job.BatchGetEntityByExternalIdentifier _
                    , Job.BatchGetEntityByOriginalGWGID _
                    , Job.BatchGetEntityByOriginalGWGIDENVMS _
                    , Job.CategoryGetCategoryByGuid _
                    , Job.CategoryGetCategoryByGuidWithoutUnreviewed _
                    , Job.DocumentGetDocumentByGuid _
                    , Job.DocumentGetDocumentByGuidWithoutUnreviewed _
                    , Job.GartaNiaFundamentalsGetOrganizationInfo _
                    , Job.GartaNiaFundamentalsGetServerInfo _
                    , Job.GartaNiaFundamentalsGetServerInfoWithoutException _
                    , Job.GartaNiaFundamentalsLicensingGET _
                    , Job.GartaNiaFundamentalsLicensingPOST _
                    , Job.ESCIDOCGetContent _
                    , Job.ESCIDOCGetDetails _
                    , Job.ESCIDOCQuery _
                    , Job.ESCIDOCRetrieveResponsible _
                    , Job.FindDocumentsByBarcode _
                    , Job.FolderGetFolderByGuid _
                    , Job.FolderGetFolderByGuidWithoutUnreviewed _
                    , Job.GroupGetGroupByGuid _
                    , Job.GroupGetGroupByGuidWithoutUnreviewed _
                    , Job.HoldingGetHoldingByGuid _
                    , Job.HoldingGetHoldingByGuidWithoutUnreviewed _
                    , Job.MasterDataBasicData_GetLogo _
                    , Job.MasterDataCommon_GetEinheitenListen _
                    , Job.MasterDataEK_GetEinheitenListen1 _
                    , Job.ProfileGetListById _
                    , Job.RecordScheduleGetRecordScheduleByGuid _
                    , Job.RecordSchedulePhaseGetRecordSchedulePhaseByGuid _
                    , Job.SecurityGetGuidById _
                    , Job.SecurityGetIdIdentifiers _
                    , Job.SignFile_GetTerminalAccessCode _
                    , Job.SubFileGetSubFileByGuid _
                    , Job.SubFileGetSubFileByGuidWithoutUnreviewed _
                    , Job.UserExistsUserByLogonName _
                    , Job.UserGetUserByGuid _
                    , Job.UserGetUserByGuidWithoutUnreviewed _
                    , Job.RequestTokenURL_ShowCertificate
                            ' Returning inside Case ends the getter at once, so the False below is
                            ' reached only for unlisted jobs.
                            Return True

                End Select

                ' Unlisted jobs, including any new Job member, are not cached until they are added
                ' to the Case above.
                Return False
            End Get
        End Property

        ''' <summary>
        ''' True only for the listed jobs, which create, update, move, delete, sign, check in or
        ''' queue data. Every other job returns False.
        ''' </summary>
        Private ReadOnly Property IsClearCacheJob(jobToCheck As Job) As Boolean
            Get
                Select Case jobToCheck
                    Case Job.AddFileToVirtualFileList _
                    , Job.AddFileToVirtualFileListENVMS _
                    , Job.AddFileToVirtualFileListPG _
                    , Job.AktenanlegungEinerSammelmappeLesFirstLead _
                    , Job.BasicSecurityCheckIn _
                    , Job.BasicSecurityCheckInUrlaub _
                    , Job.BasicSecurityCheckInUrlaubPG _
                    , Job.GartaNiaFundamentalsLicense _
                    , Job.Enquiry _
                    , Job.EnquiryPG _
                    , Job.External _
                    , Job.ExternalPG _
                    , Job.LegalEntity _
                    , Job.LegalEntityPG _
                    , Job.MergeDocuments _
                    , Job.MergeDocumentsPG _
                    , Job.PostJobRequestToJobCenterLES _
                    , Job.StadtCalrafenCategory _
                    , Job.Task _
                    , Job.TaskPG _
                    , Job.WBSIntegrationAddFolderToDocumentNoteEK _
                    , Job.WBSIntegrationAddFolderToDocumentNotePG _
                    , Job.WBSIntegrationAddFolderToDocumentNoteSG _
                    , Job.WBSIntegrationUpdateDocumentNoteCustomerFolder _
                    , Job.WBSIntegrationUpdateDocumentNoteCustomerFolderPG _
                    , Job.WBSIntegrationUpdateDocumentNoteCustomerFolderSG _
                    , Job.E_Rechnung _
                    , Job.DocumentStorageManagement_MoveDocumentHolding _
                    , Job.DocumentStorageManagement_MoveDocumentHoldingEK1 _
                    , Job.UpdateSW _
                    , Job.SaveDocumentFromDesigner _
                    , Job.GartaniaFundamentalsSignFile _
                    , Job.GartaniaFundamentalsSignFilesWithPDFExportInformation _
                    , Job.ESCIDOCCreateBinaryContent _
                    , Job.GartaniaFundamentalsSignOrEmail _
                    , Job.EventArchiveOfFile _
                    , Job.EventReestablishFile _
                    , Job.EventDeleteBookmark _
                    , Job.EventMoveFile _
                    , Job.SubFileMoveToVirtualFile _
                    , Job.EventDeleteRelation _
                    , Job.EventRelateFile _
                    , Job.EventCreateEventTypeFirstVisit _
                    , Job.EventCreateEventTypeSecondVisit _
                    , Job.EventCreateUrlaub _
                    , Job.EventCreateKrankheit _
                    , Job.EventCreateDienstreiseAufArbeitszeit _
                    , Job.EventCreateDienstreiseAufBereitschaftszeit _
                    , Job.EventCreateDienstreiseAufRufbereitschaftszeit _
                    , Job.EventCreateBereitschaftNormalerDienst _
                    , Job.EventCreateBereitschaftErhoehtenDienst _
                    , Job.CreateNewEventSecurityCheckIn _
                    , Job.EventCreateKrankmeldungEinesKindes _
                    , Job.ESCIDOCCreateContent _
                    , Job.ESCIDOCDeleteContent _
                    , Job.IncreaseProtocolCounter _
                    , Job.EventCreateCustomSecurityEvent _
                    , Job.ESCIDOCUpdateContent _
                    , Job.GartaNiaFundamentalsSaveServerInfo _
                    , Job.CategoryCreateNewCategory _
                    , Job.CategoryUpdateCategory _
                    , Job.CategoryDeleteCategory _
                    , Job.DeleteSignatureAndThumbnail _
                    , Job.DocumentSaveFileToDocument _
                    , Job.DocumentCheckInDocumentVersion _
                    , Job.DocumentStorageManagement_SaveDocumentToDocuManager _
                    , Job.SaveDocumentToGartaNia _
                    , Job.DocumentCreateNewDocument _
                    , Job.SaveDocumentToDocuManager _
                    , Job.DocumentUpdateDocument _
                    , Job.DocumentDeleteDocument _
                    , Job.FolderUpdateFolder _
                    , Job.FolderCreateNewFolder _
                    , Job.FolderDeleteFolder _
                    , Job.GroupCreateNewGroup _
                    , Job.GroupUpdateGroup _
                    , Job.GroupDeleteGroup _
                    , Job.HoldingCreateNewHolding _
                    , Job.HoldingUpdateHolding _
                    , Job.HoldingDeleteHolding _
                    , Job.ProfileCreateProfileFromXml _
                    , Job.SecurityLogOffUser _
                    , Job.SubFileCreateNewSubFile _
                    , Job.SubFileUpdateSubFile _
                    , Job.AddFileToVirtualFileList2 _
                    , Job.WBSIntegrationAddFolderToDocumentNoteEK2 _
                    , Job.StartFirstKIApplicationFirst6 _
                    , Job.StartFirstKIApplicationSecond6 _
                    , Job.UserCreateNewUser _
                    , Job.UserUpdateUser _
                    , Job.DOCUgateAddDocument _
                    , Job.QueueProcessFiles
                        ' Returning here skips the False below.
                        Return True

                End Select

                ' A new write-style job is not treated as cache-clearing unless it is added to the
                ' Case list.
                Return False
            End Get
        End Property

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' ProviderBaseClass.SaveString takes its arguments in the opposite order: response string
        ''' first, then job. Keep that order when editing this call.
        ''' </summary>
        Public Sub SaveString(job As Job, responseString As String)
            ProviderBaseClass.SaveString(responseString, job)
        End Sub

        ''' <summary>
        ''' Forwards to ProviderBaseClass.ClearCashe, spelled as it stands there. Renaming this call
        ''' needs a matching member on the base class.
        ''' </summary>
        Public Sub ClearCache(job As Job)
            ProviderBaseClass.ClearCashe(job)
        End Sub

        ''' <summary>
        ''' Execute_Job has to be assigned before the call, because the callback run during
        ''' Execute_Execute reads the job from that field rather than from a parameter.
        ''' </summary>
        Public Function Execute(job As Job, request As String, useProxy As Boolean, ByRef responseJob As Job) As String
            'parameters must be set for callback method
            Me.Execute_Job = job

            ' responseJob is passed on ByRef, so any value the callee assigns reaches the caller.
            Return Execute_Execute(job, request, useProxy, responseJob)
        End Function

        ''' <summary>
        ''' Same sequence as Execute, but routed to the WCF path. The field must still be set first
        ''' for the callback.
        ''' </summary>
        Public Function ExecuteWCF(job As Job, request As String, useProxy As Boolean, ByRef responseJob As Job) As String
            'parameters must be set for callback method
            Me.Execute_Job = job

            Return Execute_ExecuteWCF(job, request, useProxy, responseJob)
        End Function

        ''' <summary>
        ''' A batch is described by the jobs string stored in Execute_Jobs rather than by a single
        ''' Job value.
        ''' </summary>
        Public Function ExecuteBatch(jobs As String, request As String, Optional useProxy As Boolean = False) As String
            'parameters must be set for callback method
            Me.Execute_Jobs = jobs

            ' -1 cast to Job stands in for both job arguments. Because the responseJob argument is
            ' an expression rather than a variable, VB passes a temporary copy, and anything the
            ' callee writes to it is discarded.
            Return Execute_Execute(CType(-1, Job), request, useProxy, CType(-1, Job))
        End Function

        ''' <summary>
        ''' Extracts the <code>serverLengthResult</code> attribute from the <paramref name="response"/>.
        ''' </summary>
        ''' <param name="response">The web response. If the <code>serverLengthResult</code> attribute is present,
        ''' then the method takes over finding it and removes it from the string. Otherwise the string is left unchanged.</param>
        ''' <returns>The value of the <code>serverLengthResult</code> attribute, or <code>0</code> if it does not exist.</returns>
        <Obsolete("This method is obsolete", False)>
        Private Function ExtractResult(ByRef response As String, jobToCheck As Job) As Long
            ' The outer Try turns any exception into 0, including one thrown inside the inner
            ' Catch.
            Try
                ' Null or empty input returns 0 and leaves response untouched.
                If response Is Nothing OrElse response.Length <= 0 Then
                    Return 0
                End If

                'Die Antwort ist ein XML-String
                If response.Chars(0) <> "<"c OrElse (ResponseIsNotCompressed(jobToCheck) AndAlso response.Chars(response.Length - 1) <> ">"c) Then
                    'When the response is binary, ProxyJob adds the attribute and value after the suffix
                    '"|||serverLengthResult". There may be other information after the attribute's value in
                    'a string that begins with the prefix "^^^". Everything after it is removed.

                    Dim serverLengthResultinBytesIndex As Integer = response.LastIndexOf("|||serverLengthResult", StringComparison.[Ordinal])
                    ' This branch handles text trailers. It is entered when the response does not
                    ' start with '<', or, for the uncompressed jobs, when it does not end with
                    ' '>'. Both markers are searched from the end, so the last occurrence of each
                    ' is used.
                    Dim serverLengthResultinBytesInfoIndex As Integer = response.LastIndexOf("^^^", StringComparison.[Ordinal])

                    ' If there is no marker, the result is 0 and response is left unchanged.
                    If serverLengthResultinBytesIndex >= 0 Then
                        ' Worked example: "DATA|||serverLengthResult123^^^INFO" has the marker at
                        ' 4. startIndex is 4 + 21 = 25, and "^^^" is at 28. The value is
                        ' Substring(25, 3) = "123", and response becomes "DATA^^^INFO". The "^^^"
                        ' segment is kept. If "^^^" came before the marker, the length would be
                        ' negative, the outer Catch would return 0, and response would be
                        ' unchanged.
                        Dim startIndex As Integer = serverLengthResultinBytesIndex + "|||serverLengthResult".Length
                        Dim serverLengthResultString As String

                        'Is there anything after the serverLengthResult value?
                        If serverLengthResultinBytesInfoIndex = -1 Then
                            'Nothing, just the value before the end
                            serverLengthResultString = response.Substring(startIndex)
                            ' Without a "^^^" segment, everything from the marker onward is cut
                            ' off.
                            response = response.Substring(0, serverLengthResultinBytesIndex)
                        Else
                            'Extract it
                            serverLengthResultString = response.Substring(startIndex, serverLengthResultinBytesInfoIndex - startIndex)
                            ' Joins the text before the marker to the "^^^" segment, dropping only
                            ' the marker and its value.
                            response = response.Substring(0, serverLengthResultinBytesIndex) & response.Substring(serverLengthResultinBytesInfoIndex)
                        End If

                        'Get the value of the attribute
                        Dim serverLengthResultinBytes As Long = 0

                        ' A non-numeric value gives 0, but response has already been stripped of
                        ' the marker at this point.
                        If Long.TryParse(serverLengthResultString, serverLengthResultinBytes) Then
                            Return serverLengthResultinBytes
                        End If

                        Return 0
                    Else
                        Return 0
                    End If
                End If


                'Arbeite den XML response auf.
                Try
                    ' Reached when the response starts with '<' and, for uncompressed jobs, also
                    ' ends with '>'.
                    Dim xmlDoc As New System.Xml.XmlDocument()

                    xmlDoc.LoadXml(response)

                    If xmlDoc.HasChildNodes Then

                        ' Only the document's top-level nodes are checked here. The first matching
                        ' param node ends the method whether or not it carries the attribute.
                        For Each xmlNode As Xml.XmlNode In xmlDoc.ChildNodes
                            'Das RESULT kann als Parameter übertragen werden
                            If xmlNode.Name = "param" Then
                                ' A param node without serverLengthResult is still removed, and 0
                                ' is returned.
                                Dim xmlElement = TryCast(xmlNode, System.Xml.XmlElement)

                                If xmlElement IsNot Nothing Then
                                    Dim xmlAttribute = TryCast(xmlElement.Attributes.GetNamedItem("serverLengthResult"), System.Xml.XmlAttribute)

                                    If xmlAttribute IsNot Nothing Then
                                        ' CType throws on a non-numeric value. That exception is
                                        ' caught by the inner Catch, which falls back to the
                                        ' text-marker search.
                                        Dim result As Long = CType(xmlAttribute.Value, Long)

                                        ' Removing the node before taking OuterXml is what drops
                                        ' the param from the response the caller sees.
                                        xmlDoc.RemoveChild(xmlElement)

                                        response = xmlDoc.OuterXml

                                        Return result
                                    Else
                                        xmlDoc.RemoveChild(xmlElement)
                                        response = xmlDoc.OuterXml
                                        Return 0
                                    End If

                                End If

                            End If

                            'Das bodyResult als Parameter des Objekts übertragen werden
                            If xmlNode.Name = "object" OrElse xmlNode.Name = "response" Then

                                ' Second level: a param child directly under an object or response
                                ' node. Deeper nesting is not searched.
                                For Each xmlChildNode As Xml.XmlNode In xmlNode.ChildNodes
                                    'Das RESULT kann als Parameter übertragen werden
                                    If xmlChildNode.Name = "param" Then
                                        Dim xmlElement = TryCast(xmlChildNode, System.Xml.XmlElement)

                                        If xmlElement IsNot Nothing Then
                                            Dim xmlAttribute = TryCast(xmlElement.Attributes.GetNamedItem("serverLengthResult"), System.Xml.XmlAttribute)

                                            If xmlAttribute IsNot Nothing Then
                                                ' Same conversion rule as the top-level case: a
                                                ' non-numeric value drops into the inner Catch.
                                                Dim result As Long = CType(xmlAttribute.Value, Long)

                                                xmlNode.RemoveChild(xmlElement)

                                                response = xmlDoc.OuterXml

                                                Return result
                                            Else
                                                xmlNode.RemoveChild(xmlElement)
                                                response = xmlDoc.OuterXml
                                                Return 0
                                            End If

                                        End If

                                    End If
                                Next
                            End If
                        Next
                    End If
                Catch ex As Exception
                    ' Reached when LoadXml fails or a conversion throws. Unlike the first branch,
                    ' "^^^" is ignored here, and everything after the marker is taken as the
                    ' value.
                    Dim serverLengthResultinBytesIndex As Integer = response.LastIndexOf("|||serverLengthResult", StringComparison.[Ordinal])

                    If serverLengthResultinBytesIndex >= 0 Then
                        Dim serverLengthResultString As String = response.Substring(serverLengthResultinBytesIndex + "|||serverLengthResult".Length)

                        ' response is truncated before CLng runs. If the value is not numeric, the
                        ' outer Catch returns 0 and the truncation stays.
                        response = response.Substring(0, serverLengthResultinBytesIndex)

                        Return CLng(serverLengthResultString)
                    Else
                        Return 0
                    End If
                End Try
            Catch
                Return 0
            End Try

            ' Reached when the XML parses but has no matching param. response is returned
            ' unchanged.
            Return 0
        End Function

        ''' <summary>
        ''' Returns the parsed ServerInfo or Nothing. On success, it writes response back without
        ''' the serverinfo data.
        ''' </summary>
        Private Function ExtractServerInfo(ByRef response As String) As ServerInfo
            ' Empty or missing input gives Nothing, and response is left as is.
            If response Is Nothing OrElse response.Length = 0 Then
                Return Nothing
            End If

            'Die Antwort ist ein XML-String
            If response.Chars(0) <> "<"c Then
                ' Only responses starting with '<' are examined. Binary responses return Nothing
                ' and are left unchanged.
                Return Nothing
            End If


            'Arbeite den XML response auf:
            Dim xmlDoc As New Xml.XmlDocument()

            ' If the whole string is not valid XML, the code falls back to a trailer after the
            ' last "^^^". For example, "<r/>^^^<serverinfo a='1'/>" leaves response as "<r/>" and
            ' parses "<serverinfo a='1'/>".
            Try
                xmlDoc.LoadXml(response)
            Catch ex As Exception
                'Suche nach ServerInfo am Ende des responseStrings.
                Dim serverInfoIndex As Integer = response.LastIndexOf("^^^", StringComparison.Ordinal)

                If serverInfoIndex = -1 Then
                    Return Nothing
                Else

                    Dim serverInfoString As String = response.Substring(serverInfoIndex + "^^^".Length)

                    ' response is truncated before the trailer is parsed. A trailer that then
                    ' fails to parse still leaves response shortened.
                    response = response.Substring(0, serverInfoIndex)

                    Try
                        xmlDoc.LoadXml(serverInfoString)

                        If xmlDoc Is Nothing OrElse Not xmlDoc.HasChildNodes Then
                            Return Nothing
                        End If

                        ' The first child of the trailer document is handed to ServerInfo.FromXml.
                        Return ServerInfo.FromXml(TryCast(xmlDoc.ChildNodes.Item(0), System.Xml.XmlElement))
                    Catch ex2 As Exception
                        Return Nothing
                    End Try
                End If
            End Try

            ' Only reached when the full response parsed as XML.
            If xmlDoc Is Nothing OrElse Not xmlDoc.HasChildNodes Then
                Return Nothing
            End If

            Try
                ' First pass: a serverinfo node at the top level. This takes precedence over one
                ' nested under param or object.
                For Each xmlNode As Xml.XmlNode In xmlDoc.ChildNodes
                    Dim nodeName = xmlNode.Name

                    If xmlNode.Name = "serverinfo" Then
                        Dim xmlElement = TryCast(xmlNode, System.Xml.XmlElement)

                        If xmlElement IsNot Nothing Then
                            Dim result As ServerInfo = ServerInfo.FromXml(xmlElement)

                            'Entfernt die serverinforesult aus dem response
                            xmlDoc.RemoveChild(xmlElement)
                            ' After the removal, ExtractResponse may return just the unescaped
                            ' responsebody text rather than the whole remaining document.
                            response = ExtractResponse(xmlDoc)

                            Return result
                        End If
                    End If
                Next

                ' Second pass: serverinfo exactly one level under a top-level param or object
                ' node.
                For Each xmlNode As Xml.XmlNode In xmlDoc.ChildNodes
                    Dim nodeName = xmlNode.Name

                    If (xmlNode.Name = "param" OrElse xmlNode.Name = "object") AndAlso xmlNode.HasChildNodes Then

                        For Each xmlChildNode As Xml.XmlNode In xmlNode.ChildNodes

                            If xmlChildNode.Name = "serverinfo" Then
                                Dim xmlElement = TryCast(xmlChildNode, System.Xml.XmlElement)

                                If xmlElement IsNot Nothing Then
                                    Dim result As ServerInfo = ServerInfo.FromXml(xmlElement)

                                    ' The node is removed from its own parent, since RemoveChild
                                    ' on the document would not find a nested node.
                                    xmlNode.RemoveChild(xmlElement)
                                    response = ExtractResponse(xmlDoc)

                                    Return result
                                End If
                            End If
                        Next
                    End If
                Next

                ' No serverinfo anywhere: the result is Nothing, and response is unchanged.
                Return Nothing
            Catch
                ' Any exception, including one from ServerInfo.FromXml, gives Nothing. Because
                ' response is reassigned only after FromXml returns, a failing FromXml leaves
                ' response unchanged.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns the text of a responsebody element found directly under a top-level object node.
        ''' Otherwise it returns the whole document's markup.
        ''' </summary>
        Private Function ExtractResponse(xmlDoc As Xml.XmlDocument) As String
            ' Nothing yields an empty string rather than an exception.
            If xmlDoc Is Nothing Then
                Return String.Empty
            End If


            For Each xmlNode As Xml.XmlNode In xmlDoc.ChildNodes
                Dim nodeName = xmlNode.Name

                If xmlNode.Name = "object" AndAlso xmlNode.HasChildNodes Then

                    For Each xmlChildNode As Xml.XmlNode In xmlNode.ChildNodes

                        If xmlChildNode.Name = "responsebody" Then
                            Dim xmlElement = TryCast(xmlChildNode, System.Xml.XmlElement)

                            If xmlElement IsNot Nothing Then
                                ' InnerText unescapes the content, so
                                ' "<object><responsebody>&lt;x/&gt;</responsebody></object>"
                                ' yields "<x/>".
                                Return xmlElement.InnerText
                            End If
                        End If
                    Next
                End If
            Next

            ' Fallback when there is no object/responsebody pair, for example after a serverinfo
            ' node was removed from a param root node.
            Return xmlDoc.OuterXml
        End Function

#End Region

#Region "Events"

        ''' <summary>
        ''' The events are Shared, so handlers attach to the Provider class rather than to an
        ''' instance. They stay referenced until they are removed explicitly.
        ''' </summary>
        Public Shared Event WebServerOffline As WebServerOfflineEventHandler
        Public Shared Event SoapExceptionOccured As SoapExceptionOccuredEventHandler
        Public Shared Event UserLicenseExceeded As UserLicenseExceededEventHandler
        Public Shared Event UserExceptionOccured As UserExceptionOccuredEventHandler
        Public Shared Event SecurityExceptionOccured As SecurityExceptionOccuredEventHandler
        Public Shared Event ServerUnableToStart As ServerUnableToStartEventHandler
        Public Shared Event DocumentStoreExceptionOccured As DocumentStoreExceptionOccuredEventHandler

#End Region

    End Class

End Namespace
