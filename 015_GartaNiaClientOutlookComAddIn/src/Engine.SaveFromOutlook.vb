' Saves Outlook mail into GartaNia from either the selection in the active explorer or the item in
' the active inspector, and runs the archiving wizard for what it finds. Send-and-file of an
' unsent mail is split in two: SaveOpenedEmail marks the item with a yes/no flag and the current
' user id, then sends it, and _SaveFolderItems_ItemAdd files it later when it arrives in the
' watched folder with both properties matching. Suggested contacts are written to a folder whose
' path contains "Suggested Contacts", found by a depth-first search, either inline or on a
' BackgroundWorker depending on a user setting. A shared NeedDelete flag links the deleted-items
' handler and _DeleteFolderItems_Delete. Outlook COM objects are released explicitly with
' Marshal.ReleaseComObject throughout.
Imports System.Xml.Serialization
Imports GartaNia.Client
Imports GartaNia.Client.Common
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Providers
Imports EmailHelperFunctions
Imports StringHelperFunctions
Imports System.Security.Permissions
Imports Microsoft.Office.Interop.Outlook
Imports OutlookFolder = Microsoft.Office.Interop.Outlook.Folder
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports System.ServiceModel
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core


Partial Public Class Engine



    ''' <summary>
    ''' Declared WithEvents so the DoWork handler below is attached automatically;
    ''' SaveSuggestedContactList assigns a new worker on each call, and VB moves the handler to each
    ''' newly assigned instance.
    ''' </summary>
    Private WithEvents SugegstedContactsSaveBackgroundWorker As System.ComponentModel.BackgroundWorker


    ''' <summary>
    '''   Reads users selection and saves it into GartaNia.
    ''' </summary>
    Private Sub SaveFromOutlook(ByVal windowState As OlWindowState, ByVal isOpenedEmail As Boolean, ByVal isSend As Boolean, ByVal isCancelEmptyAddress As Boolean, ByVal separateThread As Boolean)
        Track("SaveFromOutlook")
        ' The flags are kept in class fields; only isSend and isOpenedEmail are also passed on as
        ' arguments below, so the other flags reach other code only through these fields.
        _WindowState = windowState
        _IsOpenedEmail = isOpenedEmail
        _IsSend = isSend
        _IsCancelEmptyAddress = isCancelEmptyAddress

        _SeparateThread = separateThread

        Dim explorer As Microsoft.Office.Interop.Outlook.Explorer = Nothing
        Dim selection As Microsoft.Office.Interop.Outlook.Selection = Nothing

        ' When the button carries the load-error caption, the stored Error is shown and nothing is
        ' saved; if Error is Nothing in that case the call does nothing at all, and Logout at the
        ' end is not reached.
        If _AddinModule.SaveToDNButton.Caption = "Error loading add-in" Then
            If [Error] IsNot Nothing Then
                MsgBox_OldStyle([Error].ToString(), MsgBoxStyle.Critical, "GartaNia")
                Exit Sub
            End If
        Else
            Try
                'Detect if there is opened an e-mail
                If isOpenedEmail Then
                    ' An open e-mail window takes the inspector path; the explorer selection is
                    ' not read in that case.
                    SaveOpenedEmail(isSend)
                Else
                    Dim gartaniaObjectList As New GartaNiaObjectList(Of OutlookMail)

                    Try
                        ' A failure to reach the explorer is reported as "no supported objects"
                        ' and logged; the Exit Sub skips Logout, but the outer Finally still
                        ' releases whatever was obtained.
                        explorer = OutlookApp.ActiveExplorer()

                        If explorer IsNot Nothing Then
                            selection = explorer.Selection
                        End If
                    Catch ex As System.Exception
                        MsgBox_OldStyle(GetLabel("@GartaNia_NoObjectsOfSupportedTypes"), MsgBoxStyle.Information, "GartaNia")
                        GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString, True)

                        Exit Sub
                    End Try




                    'Select the e-mails to archive
                    Try
                        If selection IsNot Nothing Then

                            ' The whole selection is refused, not truncated. For example, with a
                            ' limit of 1 and 3 selected items the message is formatted with {0}=3
                            ' and {1}=1 and nothing is archived.
                            If selection.Count > ArchiveEmailLimitationNumber Then
                                MsgBox_OldStyle(String.Format(GetLabel("@Engine_ArchivingOneEmailOnly"), selection.Count, ArchiveEmailLimitationNumber), MsgBoxStyle.OkOnly, Nothing)
                                Exit Sub
                            End If

                            ' Outlook collections are 1-based, so the loop runs from 1 to Count;
                            ' items of unsupported types are skipped without a message.
                            For i As Integer = 1 To selection.Count
                                If OutlookMail.IsTypeOfItemValid(selection(i)) Then
                                    Dim mailItem As New OutlookMail(selection(i), isSend)
                                    mailItem.Recipients = OutlookMail.ParseRecipients(selection(i), OutlookApp)
                                    gartaniaObjectList.Add(mailItem)
                                End If
                            Next
                        End If

                        If selection IsNot Nothing Then
                            ' Released early and set to Nothing so the outer Finally does not
                            ' release the same selection a second time.
                            Marshal.ReleaseComObject(selection)
                            selection = Nothing
                        End If

                        ' The wizard starts only when IsAtLeastOneEmailSelected reports a
                        ' selection; otherwise the same "no supported objects" message is shown as
                        ' for an unreachable explorer.
                        If IsAtLeastOneEmailSelected() Then

                            'Start archiving wizard
                            StartMultipleEmails(gartaniaObjectList, isOpenedEmail)

                            ' Reached only when the wizard returns without throwing, so the
                            ' connection state is marked restored after a successful run.
                            ConnectionCheck.ConnectionRestored()
                        Else
                            MsgBox_OldStyle(GetLabel("@GartaNia_NoObjectsOfSupportedTypes"), MsgBoxStyle.Information, "GartaNia")
                        End If
                    Catch ex As System.Exception
                        ' An authentication failure of type UserNotFoundException is not shown or
                        ' logged; it triggers a synchronous connection check instead.
                        If ex.InnerException IsNot Nothing AndAlso
                            ex.InnerException.ToString.Contains("WebService.PerformAuthentication") AndAlso
                            ex.InnerException.ToString.Contains("UserNotFoundException") Then

                            Track("StartCheckProcess called: SaveFromOutlook")

                            StartCheckProcess(ConnectionCheckMode.Sync)
                        Else

                            ' Communication failures mark the connection as lost before the
                            ' message is chosen, so the server-unresponsive text and the lost
                            ' state go together.
                            If ConnectionCheck.IsCommunicationException(ex) Then
                                ConnectionCheck.ConnectionLost()
                            End If

                            ' The server counts as unresponsive if the inner exception is
                            ' EndpointNotFoundException or the exception text names a WCF
                            ' communication failure or the service contract; any other error shows
                            ' its raw message.
                            If (ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is EndpointNotFoundException) OrElse
                                ex.ToString.Contains("The web service call encountered a Communication exception") OrElse
                                ex.ToString.Contains("GartaNiaWcfService.ServiceSoap") Then

                                Track("SaveFromOutlook: " & ex.ToString)
                                MsgBox_OldStyle(GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
                            Else
                                MsgBox_OldStyle(ex.Message, MsgBoxStyle.Critical, Nothing)
                            End If

                            GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString, True)
                        End If
                    Finally
                        'Dispose the objects in order to clear unmanaged resources
                        For i As Integer = gartaniaObjectList.Count - 1 To 0 Step -1
                            gartaniaObjectList(i).Dispose()
                        Next
                    End Try
                End If
            Catch ex As System.Exception
                ' Errors outside the inner handlers are only logged; no message is shown for them.
                GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString, True)
            Finally
                ' Still non-null only if the early release above was not reached; the explorer is
                ' always released here.
                If selection IsNot Nothing Then
                    Marshal.ReleaseComObject(selection)
                End If
                If explorer IsNot Nothing Then
                    Marshal.ReleaseComObject(explorer)
                End If
            End Try

            ' Runs after every pass through this branch except the Exit Sub paths above.
            Logout()
        End If
    End Sub

    ''' <summary>
    ''' Two user-level settings decide whether contacts are saved at all and on which thread;
    ''' DirectCast throws if the stored setting is not a BooleanValue.
    ''' </summary>
    Private Sub SaveSuggestedContactList(emailList As List(Of String))
        Track("SaveSuggestedContactList - START")

        Dim isOutlookSuggestedContact As Boolean = DirectCast(GartaNia.Fundamentals.Model.Setting.Value.GetValueNew(GartaNia.Client.Common.MyApplication.Provider, GartaNia.Fundamentals.Model.Setting.SettingEnum.Email_OutlookSuggestedContact), GartaNia.Fundamentals.Model.Setting.BooleanValue).Value(GartaNia.Fundamentals.Model.Setting.TypeSetting.UserSetting)
        Dim isOutlookSuggestedContactInProcessMainThread As Boolean = DirectCast(GartaNia.Fundamentals.Model.Setting.Value.GetValueNew(GartaNia.Client.Common.MyApplication.Provider, GartaNia.Fundamentals.Model.Setting.SettingEnum.Email_OutlookSuggestedContactInProcessMainThread), GartaNia.Fundamentals.Model.Setting.BooleanValue).Value(GartaNia.Fundamentals.Model.Setting.TypeSetting.UserSetting)

        If isOutlookSuggestedContact Then

            Track("SaveSuggestedContactList - Before Worker START")

            If isOutlookSuggestedContactInProcessMainThread Then


                Track("SaveSuggestedContactList - SaveSuggestedContactsInMainThread START")

                SaveSuggestedContactsInMainThread(emailList)
            Else


                Track("SaveSuggestedContactList - SaveSuggestedContactsInSEPARATEThread START")


                ' A new worker is created for every call and receives the caller's list as its
                ' argument; no progress is reported.
                SugegstedContactsSaveBackgroundWorker = New System.ComponentModel.BackgroundWorker()
                SugegstedContactsSaveBackgroundWorker.WorkerReportsProgress = False

                SugegstedContactsSaveBackgroundWorker.RunWorkerAsync(emailList)

            End If

            Track("SaveSuggestedContactList - END")

        End If


    End Sub


    ''' <summary>
    ''' Each address is passed as both full name and e-mail, so an existing contact matches if
    ''' either field equals the address.
    ''' </summary>
    Private Sub SaveSuggestedContactsInMainThread(emailList As List(Of String))

        If emailList IsNot Nothing Then
            For Each item In emailList
                SaveSuggestedContact(item, item)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Runs on a worker thread; TryCast yields Nothing for any argument that is not a List(Of
    ''' String), and then nothing is saved.
    ''' </summary>
    Private Sub SugegstedContactsSaveBackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles SugegstedContactsSaveBackgroundWorker.DoWork

        Dim userEmailList As List(Of String) = TryCast(e.Argument, List(Of String))

        If userEmailList IsNot Nothing Then

            For Each item In userEmailList
                SaveSuggestedContact(item, item)
            Next

        End If

    End Sub


    ''' <summary>
    ''' Searches one top-level folder at a time and stops at the first one whose descendants contain
    ''' a match; top-level folders themselves are never tested by name. The returned folder is not
    ''' released here, so the caller owns it.
    ''' </summary>
    Private Function GetSuggestedFolder(ByVal outlookNameSpace As Microsoft.Office.Interop.Outlook.NameSpace) As MAPIFolder

        Dim subFolder As MAPIFolder = Nothing
        Dim outlookFolders As Folders = outlookNameSpace.Folders

        For Each folder As MAPIFolder In outlookFolders

            subFolder = ProcessSubFolders(folder)

            If folder IsNot Nothing Then
                Marshal.ReleaseComObject(folder)
            End If

            If subFolder IsNot Nothing Then
                Exit For
            End If

        Next

        If outlookFolders IsNot Nothing Then
            Marshal.ReleaseComObject(outlookFolders)
        End If

        Return subFolder

    End Function

    ''' <summary>
    ''' Depth-first search. subFolder is untyped, so FolderPath and Folders are resolved late-bound.
    ''' The test is a substring of the full path. After a deeper match is found, later siblings are
    ''' still visited but not searched below; a later sibling whose own path matches replaces the
    ''' deeper result.
    ''' </summary>
    Private Function ProcessSubFolders(ByVal folder As MAPIFolder) As MAPIFolder

        Dim foundFolder As MAPIFolder = Nothing
        Dim outlookFolders As Folders = folder.Folders

        For Each subFolder In outlookFolders

            If subFolder.FolderPath.Contains("Suggested Contacts") Then
                ' Exit For skips the release below, which keeps the matched folder alive for the
                ' caller.
                foundFolder = subFolder
                Exit For
            End If

            If foundFolder Is Nothing Then
                foundFolder = ProcessSubFolders(subFolder)
            End If

            If subFolder IsNot Nothing Then
                ' Releases the sibling that was just searched; a folder found deeper down is a
                ' different object and stays alive.
                Marshal.ReleaseComObject(subFolder)
            End If

        Next

        If outlookFolders IsNot Nothing Then
            Marshal.ReleaseComObject(outlookFolders)
        End If

        Return foundFolder

    End Function

    ''' <summary>
    ''' Looks for an existing contact in the suggested folder and creates one only when none
    ''' matches. An item in that folder that is not a ContactItem makes the typed For Each throw,
    ''' which ends the call in the Catch below.
    ''' </summary>
    Private Sub SaveSuggestedContact(fullName As String, email As String)
        Try
            Track("SaveSuggestedContact - START")

            Dim outlookNameSpace As Microsoft.Office.Interop.Outlook.NameSpace = OutlookApp.GetNamespace("MAPI")


            Dim suggestedFolder As MAPIFolder = GetSuggestedFolder(outlookNameSpace)

            If suggestedFolder IsNot Nothing Then

                Dim suggestedItems As Items = suggestedFolder.Items

                Dim isOutlookContactExists As Boolean = False

                For Each outContact As ContactItem In suggestedItems

                    ' Empty arguments never match, so a contact is looked up only by the fields
                    ' the caller actually supplied.
                    If (Not String.IsNullOrEmpty(fullName) AndAlso outContact.FullName = fullName) OrElse
              (Not String.IsNullOrEmpty(email) AndAlso outContact.Email1Address = email) Then
                        isOutlookContactExists = True

                        If outContact IsNot Nothing Then
                            Marshal.ReleaseComObject(outContact)
                        End If

                        Exit For
                    End If

                    If Not outContact Is Nothing Then
                        Marshal.ReleaseComObject(outContact)
                    End If

                Next

                If Not isOutlookContactExists Then

                    ' The contact is created in the default location, saved, then moved into the
                    ' suggested folder. Its FullName is left empty, so later calls that pass the
                    ' address as the name can match it only through Email1Address.
                    Dim outlookContact As ContactItem = OutlookApp.CreateItem(OlItemType.olContactItem)
                    outlookContact.FullName = String.Empty
                    outlookContact.Email1Address = email

                    outlookContact.Save()

                    outlookContact.Move(suggestedFolder)

                    If outlookContact IsNot Nothing Then
                        Marshal.ReleaseComObject(outlookContact)
                    End If

                End If

                If Not suggestedItems Is Nothing Then
                    Marshal.ReleaseComObject(suggestedItems)
                End If

            End If

            If Not suggestedFolder Is Nothing Then
                Marshal.ReleaseComObject(suggestedFolder)
            End If

            If Not outlookNameSpace Is Nothing Then
                Marshal.ReleaseComObject(outlookNameSpace)
            End If
        Catch ex As System.Exception
            Track("SaveSuggestedContact. Error: " & ex.ToString())
            GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString, True)
        End Try

        Track("SaveSuggestedContact - END")


    End Sub

    ''' <summary>
    ''' Takes the item from the active inspector. An unsent mail with isSend set is marked and sent
    ''' without starting the wizard; every other valid item is saved and then passed to the wizard.
    ''' With no open inspectors, nothing happens and no message is shown.
    ''' </summary>
    Private Sub SaveOpenedEmail(ByVal isSend As Boolean)
        Dim omInspector As Microsoft.Office.Interop.Outlook.Inspector = Nothing
        Dim omInspectors As Microsoft.Office.Interop.Outlook.Inspectors = Nothing

        Try
            omInspectors = OutlookApp.Inspectors

            If omInspectors.Count > 0 Then
                omInspector = OutlookApp.ActiveInspector

                ' With no explorer window open, an Inbox explorer is opened and activated; if that
                ' fails the error is only logged and the save continues.
                If OutlookApp.ActiveExplorer Is Nothing Then
                    Try
                        OutlookApp.Explorers.Add(OutlookApp.Session.GetDefaultFolder(OlDefaultFolders.olFolderInbox), OlFolderDisplayMode.olFolderDisplayNormal).Activate()
                    Catch ex As System.Exception
                        GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString, True)
                    End Try
                End If


                If OutlookMail.IsTypeOfItemValid(omInspector.CurrentItem) Then
                    Dim gartaniaItem As OutlookMail = Nothing

                    Try
                        gartaniaItem = New OutlookMail(omInspector.CurrentItem, isSend)
                        ' Saved before Sent is read and before any user properties are added, so
                        ' the item is stored first.
                        gartaniaItem.Save()

                        If gartaniaItem IsNot Nothing Then
                            Dim isSent As Boolean = gartaniaItem.Sent

                            ' Send-and-file of an unsent mail does not file it now. The item
                            ' is marked with SaveToGartania and the current UserId, then sent,
                            ' and _SaveFolderItems_ItemAdd files it when it reaches the
                            ' watched folder.
                            If isSend And Not isSent Then

                                Try
                                    Dim OutlookUserProperties As UserProperties = gartaniaItem.UserProperties

                                    If OutlookUserProperties IsNot Nothing Then
                                        ' A yes/no flag and a numeric user id are added;
                                        ' _SaveFolderItems_ItemAdd later compares these with True
                                        ' and with Provider.UserId.
                                        Dim outlookSaveToGartaNiaUserProperty As UserProperty = OutlookUserProperties.Add(SAVE_TO_GARTANIA_USER_PROPERTY, OlUserPropertyType.olYesNo)
                                        Dim outlookUserIdUserProperty As UserProperty = OutlookUserProperties.Add(USER_ID_USER_PROPERTY, OlUserPropertyType.olNumber)

                                        If outlookSaveToGartaNiaUserProperty IsNot Nothing AndAlso outlookUserIdUserProperty IsNot Nothing Then
                                            outlookSaveToGartaNiaUserProperty.Value = 1
                                            outlookUserIdUserProperty.Value = Provider.UserId

                                            ' Saved again so both properties are stored on the
                                            ' item before Send.
                                            gartaniaItem.Save()


                                            If Not outlookSaveToGartaNiaUserProperty Is Nothing Then
                                                Marshal.ReleaseComObject(outlookSaveToGartaNiaUserProperty)
                                            End If

                                            If Not outlookUserIdUserProperty Is Nothing Then
                                                Marshal.ReleaseComObject(outlookUserIdUserProperty)
                                            End If
                                        End If

                                        If OutlookUserProperties IsNot Nothing Then
                                            Marshal.ReleaseComObject(OutlookUserProperties)
                                        End If
                                    End If


                                    ' Send is inside the same Try as the property setup, so any
                                    ' failure while marking the item also skips sending, and one
                                    ' of the messages below is shown.
                                    gartaniaItem.Send()
                                Catch ex As System.Exception
                                    GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString, False)

                                    ' The text matched here is the access-violation message.
                                    ' It is shown as a refusal by Outlook, not as a GartaNia
                                    ' error.
                                    If ex.ToString.Contains("Attempted to read or write protected memory. This is often an indication that other memory is corrupt.") Then
                                        MsgBox_OldStyle("Outlook doesn't allow sending this email! Sometimes the rule can be applied to emails initiated from other applications.", MsgBoxStyle.Information, "Microsoft Office")
                                    Else
                                        ' Any other send failure shows a generic could-not-send
                                        ' message combined with a hint to check the settings.
                                        MsgBox_OldStyle(GetLabel("@General_EmailCouldNOteBeSend") & " " & GetLabel("@OutlookAddin_CheckSettings"), MsgBoxStyle.Exclamation, GetLabel("@general_gartania"))
                                    End If
                                End Try

                                ' Leaves after the send attempt whether or not it succeeded, so
                                ' the wizard never starts on this path; the Finally below still
                                ' disposes the item.
                                Exit Sub
                            End If

                            ' Opened mail that is already sent, or is saved without sending, goes
                            ' straight to the wizard with True; the folder handler passes False.
                            StartSingleEmail(gartaniaItem, True)
                        End If
                    Catch ex As System.Exception

                        ' Same server-unresponsive test as in SaveFromOutlook, but shown with the
                        ' critical icon.
                        If (ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is EndpointNotFoundException) OrElse
                            ex.ToString.Contains("The web service call encountered a Communication exception") OrElse
                            ex.ToString.Contains("GartaNiaWcfService.ServiceSoap") Then

                            Track("SaveOpenedEmail: " & ex.ToString)

                            MsgBox_OldStyle(GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Critical, "GartaNia")
                        Else
                            MsgBox_OldStyle(ex.Message, MsgBoxStyle.Critical, "GartaNia")
                        End If

                        GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString, True)

                    Finally
                        If gartaniaItem IsNot Nothing Then
                            gartaniaItem.Dispose()
                        End If
                    End Try
                End If

            End If
        Finally
            ' Each release has its own empty Try so one failed release cannot skip the other or
            ' the wait below.
            Try
                If Not omInspectors Is Nothing Then
                    Marshal.ReleaseComObject(omInspectors)
                End If
            Catch
            End Try

            Try
                If Not omInspector Is Nothing Then
                    Marshal.ReleaseComObject(omInspector)
                End If
            Catch
            End Try

            ' Blocks until finalizers already queued have run before the method returns.
            GC.WaitForPendingFinalizers()
        End Try

    End Sub


    ''' <summary>
    ''' Files a newly arrived item only when its flag is set and its stored user id equals the
    ''' current Provider.UserId, so items marked under another user id are left alone. The flag is
    ''' cleared before the wizard starts.
    ''' </summary>
    Private Sub _SaveFolderItems_ItemAdd(ByVal item As Object) Handles _SaveFolderItems.ItemAdd
        Dim SaveToGartaNia As Boolean = False
        Dim UserIdMatches As Boolean = False

        Track("SaveFolderItems.ItemAdd event fired")

        If OutlookMail.IsTypeOfItemValid(item) Then

            Track("Item type is valid")

            Dim gartaniaItem As OutlookMail = Nothing

            Try
                gartaniaItem = New OutlookMail(item, False)

                Track("Checking message properties")

                Dim OutlookUserProperties As UserProperties = gartaniaItem.UserProperties

                If OutlookUserProperties IsNot Nothing Then
                    Dim outlookSaveToGartaNiaUserProperty As UserProperty = OutlookUserProperties.Find(SAVE_TO_GARTANIA_USER_PROPERTY)

                    If outlookSaveToGartaNiaUserProperty IsNot Nothing Then
                        ' The flag was written as 1 into a yes/no property, so it reads back as
                        ' True here.
                        If outlookSaveToGartaNiaUserProperty.Value = True Then
                            SaveToGartaNia = True
                        End If

                        If Not outlookSaveToGartaNiaUserProperty Is Nothing Then
                            Marshal.ReleaseComObject(outlookSaveToGartaNiaUserProperty)
                        End If
                    End If

                    Dim outlookUserIdUserProperty As UserProperty = OutlookUserProperties.Find(USER_ID_USER_PROPERTY)

                    If outlookUserIdUserProperty IsNot Nothing Then
                        ' IsNumeric guards CInt; for example, a stored 42 matches when
                        ' Provider.UserId is 42, and a non-numeric value simply leaves
                        ' UserIdMatches False.
                        If IsNumeric(outlookUserIdUserProperty.Value) AndAlso
                    CInt(outlookUserIdUserProperty.Value) = Provider.UserId Then
                            UserIdMatches = True
                        End If

                        If Not outlookUserIdUserProperty Is Nothing Then
                            Marshal.ReleaseComObject(outlookUserIdUserProperty)
                        End If
                    End If
                End If

                Track(String.Format("SaveToGartaNia: {0}", SaveToGartaNia.ToString))
                Track(String.Format("UserIdMatches: {0}", UserIdMatches.ToString))

                If SaveToGartaNia Then
                    If UserIdMatches Then

                        'Reset message property
                        'Get the user property again in order to keep the status of the property in case the previous call returns an exception
                        If OutlookUserProperties IsNot Nothing Then
                            Dim outlookSaveToGartaNiaUserProperty As UserProperty = OutlookUserProperties.Find(SAVE_TO_GARTANIA_USER_PROPERTY)

                            If outlookSaveToGartaNiaUserProperty IsNot Nothing Then
                                ' Clearing the flag means that if this item is added to the
                                ' watched folder again, it is not filed a second time.
                                outlookSaveToGartaNiaUserProperty.Value = False

                                If Not outlookSaveToGartaNiaUserProperty Is Nothing Then
                                    Marshal.ReleaseComObject(outlookSaveToGartaNiaUserProperty)
                                End If
                            End If
                        End If


                        Track("Starting archiving wizard")

                        StartSingleEmail(gartaniaItem, False)
                    End If
                End If

                If OutlookUserProperties IsNot Nothing Then
                    Marshal.ReleaseComObject(OutlookUserProperties)
                End If

            Catch ex As System.Exception
                ' On a communication-type failure, the details and both decisions are written to
                ' the event log, and a flagged item for this user gets one retry after the
                ' provider is reinitialised. An exception from that retry is not caught here,
                ' though the Finally still runs.
                If (ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is EndpointNotFoundException) OrElse
                    ex.ToString.Contains("The web service call encountered a Communication exception") OrElse
                    ex.ToString.Contains("GartaNiaWcfService.ServiceSoap") Then

                    Track("ItemAdd: " & ex.ToString)
                    WriteToLog(String.Format("GartaNia Outlook Add-In exception during Send & Save: {0}", ex.ToString), EventLogEntryType.Error, OUTLOOK_TRYING_TO_CONNECT_TO_URL_EVENTID, OUTLOOK_SUCCESSFUL_STARTED_EVENTID)
                    WriteToLog(String.Format("SaveToGartaNia {0}, UserIdMatches {1}", SaveToGartaNia.ToString, UserIdMatches.ToString), EventLogEntryType.Error, OUTLOOK_TRYING_TO_CONNECT_TO_URL_EVENTID, OUTLOOK_SUCCESSFUL_STARTED_EVENTID)

                    If SaveToGartaNia Then
                        If UserIdMatches Then
                            InitializeProviderAndHideSplash()

                            StartSingleEmail(gartaniaItem, False)
                        End If
                    End If
                Else
                    ' Any other failure shows only a connection message and is not logged.
                    MsgBox_OldStyle(GetLabel("@Engine_ConnectionCannotBeEstablished"), MsgBoxStyle.OkOnly, Nothing)
                End If

            Finally
                ' This Save runs on every path, so the reset SaveToGartania flag is kept
                ' whether or not the wizard succeeded.
                If gartaniaItem IsNot Nothing Then
                    ' Saving here also persists a flag reset made before a failure.
                    gartaniaItem.Save()

                    gartaniaItem.Dispose()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deletes an item arriving in the deleted-items folder when its delete-permanently flag is
    ''' set, or when NeedDelete is pending. For example, a flagged item sets NeedDelete to True and
    ''' is deleted; the next valid item that arrives, flagged or not, clears NeedDelete and is
    ''' deleted too.
    ''' </summary>
    Private Sub _DeletedFolderItems_ItemAdd(ByVal item As Object)

        If OutlookMail.IsTypeOfItemValid(item) Then

            Dim gartaniaItem As OutlookMail = Nothing

            Try
                gartaniaItem = New OutlookMail(item, False)

                Dim DeletePermanently = False
                Dim result As UserProperties = gartaniaItem.UserProperties

                If result IsNot Nothing Then

                    Dim outlookDeletePermanentlyUserProperty As UserProperty = result.Find(DELETE_PERMANENTLY_USER_PROPERTY)

                    If outlookDeletePermanentlyUserProperty IsNot Nothing Then

                        If outlookDeletePermanentlyUserProperty.Value = True Then
                            DeletePermanently = True
                        End If
                        If Not outlookDeletePermanentlyUserProperty Is Nothing Then
                            Marshal.ReleaseComObject(outlookDeletePermanentlyUserProperty)
                        End If
                    End If
                End If


                If DeletePermanently OrElse NeedDelete Then

                    If Not NeedDelete Then
                        ' The flag is set before Delete, so if Delete throws, NeedDelete stays
                        ' True and the empty Catch below hides the error.
                        NeedDelete = True
                        gartaniaItem.Email.Delete()
                    Else
                        NeedDelete = False
                        Try
                            gartaniaItem.Email.Delete()
                        Catch ex As System.Exception
                            ' A failed second delete re-arms the flag so the next arriving item is
                            ' deleted instead.
                            NeedDelete = True
                        End Try
                    End If
                End If

                If result IsNot Nothing Then
                    Marshal.ReleaseComObject(result)
                End If

            Catch
            Finally
                If gartaniaItem IsNot Nothing Then
                    gartaniaItem.Dispose()
                End If
            End Try
        End If
    End Sub

    Private Sub _DeleteFolderItems_Delete()
        ' Clears a pending NeedDelete, so the next arriving item is deleted only if it carries the
        ' flag itself.
        NeedDelete = False

    End Sub
    ''' <summary>
    ''' The body is empty, so calling it changes no state.
    ''' </summary>
    Private Sub AddinModule_ChangeButtonsState(enabled As Boolean)

    End Sub


End Class
