' Runs a background loop that regularly asks the server how many desktop alerts are active and,
' while the explorer window is visible and there are any, shows them one after another. It also
' turns a followed alert notification into navigation to its document, contract, task or contact.
' DesktopAlertsWorkerStart creates the BackgroundWorker whose DoWork loop calls
' GetDesktopAlertsCount and then ShowDesktopAlerts, sleeping for the interval read from the
' alert-system setting between passes. FollowAlertNotification checks that the target still
' exists, is not deleted and may be viewed, and then either locates it in the explorer or opens
' its editor, depending on the notification's follow type.
#Region " Imported Namespaces "

Imports System.IO
Imports System.Threading

Imports Gartania.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Documents
Imports GartaNia.Fundamentals.Model.FileFolder
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Collections
Imports GartaNia.Fundamentals.Model.Actions
Imports GartaNia.Fundamentals.Model.Settings.Values

Imports GartaNia.Client.Common
Imports DevComponents.DotNetBar
Imports System.Configuration
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.CommonFunctions
Imports GartaNia.Client.ActionModel
Imports GartaNia.Fundamentals.Enums.Licensing
Imports Gartania.Common.Security
Imports GartaNia.Fundamentals.Model.Alert
Imports System.Runtime.InteropServices
Imports GartaNia.Fundamentals.Model.Settings
Imports GartaNia.Fundamentals.Enums.FunctionGroup

#End Region

Namespace UserInterface.Forms
#Region " Class GartaNiaExplorer "

    Partial Public Class GartaNiaExplorer
        Inherits BaseClasses.FormBase
        Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

#Region " Methods "


        ''' <summary>
        ''' Used in following events
        ''' 1) NotificationUserTaskFolderExplorer_NodeDoubleClick: to follow task (open explorer with task selected, focus moved to task tab)
        ''' 2) DeskAlertHandler: to follow Document and Contact (open explorer with Document or Contact selected, focus moved to Document/Contact tab)
        ''' </summary>
        Private Function FollowAlertNotification(ByVal alertItem As Fundamentals.Model.Alert.Alert) As Boolean
            ' Only AlertNotification instances can be followed; Nothing or any other Alert type
            ' returns False with no message.
            If (alertItem Is Nothing) OrElse (Not TypeOf alertItem Is AlertNotification) Then
                Return False
            End If

            Dim notification As AlertNotification = CType(alertItem, AlertNotification)
            ' A record id of zero or less gives nothing to resolve, so the method returns False
            ' silently before loading anything.
            If notification.EventRecordId <= 0 Then
                Return False
            End If

            ' When the object cannot be loaded, documents, contracts and contacts each get their
            ' own not-found message and return False; other node types return False without a
            ' message.
            Dim notificationObject As GartaNiaObject = notification.NotificationObject(True)
            If notificationObject Is Nothing Then
                Select Case alertItem.EventNodeType
                    Case NodeType.Document
                        MyApplication.MsgBoxCustom(GetLabel("@general_documentnotfound"), GetLabel("@general_documentnotfound"), "", "", "", Nothing)
                        Return False
                    Case NodeType.Contract
                        MyApplication.MsgBoxCustom(GetLabel("@contract_filewasnotfound"), GetLabel("@contract_filewasnotfound"), "", "", "", Nothing)
                        Return False
                    Case NodeType.Company, NodeType.Person
                        MyApplication.MsgBoxCustom(GetLabel("@cus_contactnotfound"), GetLabel("@cus_contactnotfound"), "", "", "", Nothing)
                        Return False
                    Case Else
                        Return False
                End Select
            End If

            'Checking for Permissions after checking object not Deleted.
            Select Case alertItem.EventNodeType
                ' The deleted check comes before the view check, so a deleted document reports who
                ' deleted it and when instead of any permission message.
                Case NodeType.Document
                    Dim documentItem As Fundamentals.Model.Document = CType(notificationObject, Fundamentals.Model.Document)

                    If documentItem.Deleted Then
                        Dim deletedBy As String = String.Empty,
                            deletedDate As String
                        ' The deleter's name comes from the loaded DeletedBy user if present,
                        ' otherwise from the user cache by DeletedById; if neither resolves, the
                        ' name stays an empty string in the message.
                        If documentItem.DeletedBy IsNot Nothing Then
                            deletedBy = documentItem.DeletedBy.DisplayName
                        ElseIf documentItem.DeletedById > 0 Then
                            Dim userInfo As Fundamentals.Model.Users.UserInformation = Gartania.CacheHelperFunctions.UserCache.UserInformationCache_LoadById(MyApplication.Provider, documentItem.DeletedById)
                            If userInfo IsNot Nothing Then
                                deletedBy = userInfo.DisplayName
                            End If
                        End If

                        ' Produces the long local date, a space, then the 24-hour time, for
                        ' example a long date followed by "14:05".
                        deletedDate = documentItem.DeletedDate_LocalTime.ToLongDateString & " " & documentItem.DeletedDate_LocalTime.ToString("HH:mm")

                        ' The label placeholders are filled in this order: lowercased document
                        ' label, title, deleter name, date string. This message box is parented to
                        ' the alert panel's handle, unlike the other messages here.
                        Dim parms As String() = New String() {GetLabel("@General_Document").ToLower, documentItem.Title, deletedBy, deletedDate}
                        MyApplication.MsgBoxCustom(GetLabel("@general_documentdeteletedbyuser", parms), GetLabel("@documentaction_documentwasdeleted"), "", "", "", AlertNotificationPanelEx.Handle)

                        Return False
                    End If

                    ' Only the Permission and ConversationPermission results let the method go on;
                    ' every other result goes to ShowMessageForNotAllowedDocument and returns
                    ' False.
                    Dim reason As ActionModel.DocumentAction.ReasonForbiddenShow = GartaNia.Client.ActionModel.DocumentAction.CanViewDocument(CType(notificationObject, Fundamentals.Model.Document))
                    Select Case reason
                        Case ActionModel.DocumentAction.ReasonForbiddenShow.Permission, ActionModel.DocumentAction.ReasonForbiddenShow.ConversationPermission
                            'nothing. CanViewDocument show message about that.
                        Case Else
                            ShowMessageForNotAllowedDocument(CType(notificationObject, Fundamentals.Model.Document), reason)
                            Return False
                    End Select

                Case NodeType.Contract
                    ' A contract is viewable only if the permission set returned by FilePermission
                    ' for the file's Id, cast to PermissionHashTable, contains View_File.
                    If Not CType(FilePermission(CType(notificationObject, Fundamentals.Model.File).Id), PermissionHashTable).HasPermission(Function_File.View_File) Then
                        MyApplication.MsgBoxCustom(GetLabel("@General_NoPermissionsViewFile"), GetLabel("@General_GartaNia"), "", "", "", Nothing)
                        Return False
                    End If
                Case NodeType.Company, NodeType.Person
                    Dim contactItem As GartaNia.Fundamentals.Model.AddressBook.Contact = CType(notificationObject, GartaNia.Fundamentals.Model.AddressBook.Contact)
                    ' Access is refused if any one holds: no ViewContact right for the contact
                    ' type; the follow type is not locate and LocateContact is missing; or the
                    ' contact is disabled and ViewDisabledContact is missing.
                    If (Not ActionModel.ContactAction.HasABPermission(contactItem.ContactTypeId, Function_AB.ViewContact) OrElse (Not notification.IsFolowTypeLocate AndAlso Not ActionModel.ContactAction.HasABPermission(contactItem.ContactTypeId, Function_AB.LocateContact)) OrElse (contactItem.Disabled AndAlso Not ActionModel.ContactAction.HasABPermission(contactItem.ContactTypeId, Function_AB.ViewDisabledContact))) Then
                        MyApplication.MsgBoxCustom(GetLabel("@General_NoPermissionsToViewContactX", New String() {CType(notificationObject, GartaNia.Fundamentals.Model.AddressBook.Contact).DisplayName}), GetLabel("@General_GartaNia"), "", "", "", Nothing)
                        Return False
                    End If

            End Select

            ' result stays False unless a branch below completes. In locate mode only LocateItem's
            ' return value sets it, so the task and contact locate branches return False even when
            ' they succeed.
            Dim result As Boolean = False
            If notification.IsFolowTypeLocate Then
                Select Case alertItem.EventNodeType
                    Case NodeType.Document, NodeType.Contract
                        Try

                            ' Selects the item in the explorer by node type and record id; the
                            ' other arguments are fixed values.
                            result = Me.LocateItem(alertItem.EventNodeType, alertItem.EventRecordId, True, -1, False, 0, Nothing)

                            ' When ActivateTabWithConversation is set, locating is followed by
                            ' opening the contract's properties or the document's editor.
                            If GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase.ActivateTabWithConversation Then
                                If (alertItem.EventNodeType = NodeType.Contract) Then
                                    Dim contractObject As Fundamentals.Model.File = CType(notificationObject, Fundamentals.Model.File)

                                    If contractObject IsNot Nothing Then
                                        Me.LoadFileDNO_ShowProperties(contractObject)
                                    End If
                                End If

                                If (alertItem.EventNodeType = NodeType.Document) Then
                                    Dim DocumentObject As Fundamentals.Model.Document = CType(notificationObject, Fundamentals.Model.Document)

                                    If DocumentObject IsNot Nothing Then
                                        ' In locate mode the document editor opens with
                                        ' TemplateExplorer as owner and
                                        ' My.Application.OfficeDocumentSleep, in loadcontact mode.
                                        Document_Edit(DocumentObject, GartaNia.Client.CommonFunctions.TemplateExplorer, My.Application.OfficeDocumentSleep, False, False, Nothing, True, False, Nothing, Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.loadcontact, False, False, Nothing, False)
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            ' Failures while locating or opening are shown as a warning dialog and
                            ' not rethrown; result keeps the value it had before the failure.
                            Dim exf As New GartaNia.Client.Forms.ExceptionMessage(ex, GartaNia.Client.Forms.ExceptionMessageDialogImage.Warning)
                            exf.ShowDialog()
                        End Try
                    Case NodeType.Task
                        ' Tasks are located by record id only; the loaded object is used here only
                        ' for the earlier not-found check.
                        Me.LocateTaskItem(alertItem.EventRecordId)

                        If GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase.ActivateTabWithConversation Then
                            ' Runs the Task_Edit job through a context-menu Runtime bound to the
                            ' current notification folder explorer, opening the task after it has
                            ' been located.
                            Call New GartaNia.Client.Menu.ContextMenu.Runtime(GartaNia.Fundamentals.Enums.Job.Task_Edit, alertItem.EventRecordId, NodeType.Task, 0, Nothing, Me.CurrentNotificationFolderExplorer, Client.ActionModel.Action.OpenerType.Other, Nothing, Nothing, "", 0, "", Nothing, "", 0, 0, False, False, False, Nothing).Execute()
                        End If

                    Case NodeType.Company, NodeType.Person
                        If (Not CType(notificationObject, GartaNia.Fundamentals.Model.AddressBook.Contact) Is Nothing) Then
                            Try
                                ' Contacts are located through ExplorerManager rather than
                                ' LocateItem, and the editor for a person or company opens only
                                ' when ActivateTabWithConversation is set.
                                MyApplication.ExplorerManager.AB_LocateContact(CType(notificationObject, GartaNia.Fundamentals.Model.AddressBook.Contact))

                                If GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase.ActivateTabWithConversation Then
                                    If (alertItem.EventNodeType = NodeType.Person) Then
                                        ActionModel.ContactAction.EditPerson(CType(notificationObject, Person))
                                    End If

                                    If (alertItem.EventNodeType = NodeType.Company) Then
                                        Dim companyObject As Company = CType(notificationObject, Company)
                                        Dim formWasCreated = False
                                        ActionModel.ContactAction.EditCompany(companyObject, formWasCreated)
                                    End If
                                End If
                            Catch ex As Exception
                                Dim exf As New GartaNia.Client.Forms.ExceptionMessage(ex, GartaNia.Client.Forms.ExceptionMessageDialogImage.Warning)
                                exf.ShowDialog()
                            End Try
                        End If
                    Case Else

                End Select
            Else
                ' Follow mode other than locate opens the object's editor directly without
                ' selecting it in any tree.
                If (notificationObject IsNot Nothing) Then
                    Select Case alertItem.EventNodeType
                        Case NodeType.Document
                            Try
                                ' Unlike the locate path, the document opens with this form as
                                ' owner and a sleep value of 0.
                                Document_Edit(CType(notificationObject, GartaNia.Fundamentals.Model.Document), Me, 0, False, False, Nothing, True, False, Nothing, Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.loadcontact, False, False, Nothing, False)
                                result = True
                            Catch ex As Exception
                                Dim exf As New GartaNia.Client.Forms.ExceptionMessage(ex, GartaNia.Client.Forms.ExceptionMessageDialogImage.Warning)
                                exf.ShowDialog()
                            End Try
                        Case NodeType.Contract
                            If notificationObject IsNot Nothing Then
                                Try
                                    Dim contractObject As Fundamentals.Model.File = CType(notificationObject, Fundamentals.Model.File)
                                    If contractObject IsNot Nothing Then
                                        ' Contract editing goes through a FileAction set up as an
                                        ' OUTree opener with job Contract_Edit, the contract's
                                        ' RefNodeId as parent and the loaded file as CurrentFile,
                                        ' then wrapped in an Action and executed.
                                        Dim contractFileAction As New ActionModel.FileAction()
                                        contractFileAction.Job = Job.Contract_Edit
                                        contractFileAction.Tree = Me.OUTree
                                        contractFileAction.Explorer = Me.OUTreeExplorer
                                        contractFileAction.OpenerType = ActionModel.Action.OpenerType.OUTree
                                        contractFileAction.Id = contractObject.Id
                                        contractFileAction.Type = NodeType.Contract
                                        contractFileAction.Name = contractObject.Title
                                        contractFileAction.ParentId = contractObject.RefNodeId
                                        contractFileAction.CurrentFile = contractObject

                                        Dim fileAction_A As New ActionModel.Action(contractFileAction)
                                        fileAction_A.Execute()
                                    End If
                                    result = True
                                Catch ex As Exception
                                    Dim exf As New GartaNia.Client.Forms.ExceptionMessage(ex, GartaNia.Client.Forms.ExceptionMessageDialogImage.Warning)
                                    exf.ShowDialog()
                                End Try
                            End If
                        Case NodeType.Company
                            Dim contactInfo As Company

                            Try
                                contactInfo = CType(notificationObject, Company)

                                ' The company form design is loaded by the contact type's
                                ' CompanyDesignId; if it is missing, a message names the company
                                ' and the method returns False.
                                Dim metaForm As Fundamentals.Model.MetaForms.Form = Fundamentals.Model.MetaForms.Form.LoadById(MyApplication.Provider, contactInfo.ContactType.CompanyDesignId)

                                If (metaForm Is Nothing) Then
                                    MsgBox(GetLabel("@General_UnableFindMetaform", New String() {contactInfo.DisplayName}), MsgBoxStyle.Exclamation, GetLabel("@General_GartaNia"), Nothing)
                                    Return False
                                End If

                                ' Designs that are not new-style return True without opening any
                                ' form here.
                                If Not metaForm.IsNewDesign Then
                                    Return True
                                End If

                                Dim formOpenMode As GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode = Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.loadcontact

                                Using frmCompanyProperties As New Client.UserInterface.Designer.CompanyFormDesign(contactInfo, metaForm, formOpenMode)
                                    ' The form is read-only when the user lacks EditContact for
                                    ' the contact type or the company is disabled.
                                    frmCompanyProperties.ReadOnly = (Not ActionModel.ContactAction.HasABPermission(contactInfo.ContactTypeId, Function_AB.EditContact)) OrElse (contactInfo.Disabled)

                                    Dim formName As String = "NewCompanyFormDesign"
                                    Dim filePath As String = String.Empty

                                    ' The form is handed to OpenGartaniaObjectDocument inside a
                                    ' Using block, so it is disposed as soon as that call returns.
                                    MyApplication.OpenGartaniaObjectDocument(formName, frmCompanyProperties, filePath, Me, Client.ActionModel.Action.OpenerType.Other, Nothing, Nothing, False, Nothing, Nothing, Nothing)
                                End Using

                                result = True
                            Catch ex As Exception
                                Dim exf As New GartaNia.Client.Forms.ExceptionMessage(ex, GartaNia.Client.Forms.ExceptionMessageDialogImage.Warning)
                                exf.ShowDialog()
                            End Try
                        Case NodeType.Person
                            Dim personItem As Person

                            Try
                                personItem = CType(notificationObject, Person)

                                ' Same flow as for companies, but the design comes from the
                                ' contact type's PersonDesignId.
                                Dim personForm As Fundamentals.Model.MetaForms.Form = Fundamentals.Model.MetaForms.Form.LoadById(MyApplication.Provider, personItem.ContactType.PersonDesignId)

                                If (personForm Is Nothing) Then
                                    MsgBox(GetLabel("@General_UnableFindMetaform", New String() {personItem.DisplayName}), MsgBoxStyle.Exclamation, GetLabel("@General_GartaNia"), Nothing)
                                    Return False
                                End If

                                If Not personForm.IsNewDesign Then
                                    Return True
                                End If

                                Dim formOpenMode As GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode = Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.loadcontact

                                Using frmPersonProperties As New Client.UserInterface.Designer.PersonFormDesign(personItem, personForm, formOpenMode, False)
                                    ' Read-only under the same rule as companies: no EditContact
                                    ' right for the type, or a disabled person.
                                    frmPersonProperties.ReadOnly = (Not ActionModel.ContactAction.HasABPermission(personItem.ContactTypeId, Function_AB.EditContact)) OrElse (personItem.Disabled)

                                    Dim formName As String = "NewPersonFormDesign"
                                    Dim filePath As String = String.Empty

                                    MyApplication.OpenGartaniaObjectDocument(formName, frmPersonProperties, filePath, Me, Client.ActionModel.Action.OpenerType.Other, Nothing, Nothing, False, Nothing, Nothing, Nothing)
                                End Using

                                result = True
                            Catch ex As Exception
                                Dim exf As New GartaNia.Client.Forms.ExceptionMessage(ex, GartaNia.Client.Forms.ExceptionMessageDialogImage.Warning)
                                exf.ShowDialog()
                            End Try
                    End Select
                End If
            End If

            ' True means the target was located or its editor opened without an exception; early
            ' returns above have already handled the failure and old-design cases.
            Return result
        End Function

#End Region

#Region " Properties "

        ''' <summary>
        ''' The setting value is multiplied by 60 to give seconds; for example a setting of 2 gives
        ''' 120, which DoWork turns into a 120000 ms sleep. With no SharedProvider the value is 0,
        ''' so the loop does not wait between passes.
        ''' </summary>
        Private ReadOnly Property DesktopAlertsWorkerTimeoutSeconds() As Integer
            Get
                Dim timeout_s As Integer = 0

                If Fundamentals.Model.Settings.SharedProvider IsNot Nothing Then

                    'Do not call web service if web server is offline.
                    Dim tmpWebServerOfflineEventAllowed As Boolean = DirectCast(Fundamentals.Model.Settings.SharedProvider, Fundamentals.Model.Providers.WebService.Provider).WebServerOfflineEventAllowed
                    ' The current flag is saved, cleared for the setting read, and restored in
                    ' Finally so the shared provider keeps its value even if the read throws.
                    DirectCast(Fundamentals.Model.Settings.SharedProvider, Fundamentals.Model.Providers.WebService.Provider).WebServerOfflineEventAllowed = False
                    Try
                        timeout_s = Fundamentals.Model.Setting.Values.GetSettingAlertSystem_ShowDesktopAlertsSleep * 60
                    Finally
                        DirectCast(Fundamentals.Model.Settings.SharedProvider, Fundamentals.Model.Providers.WebService.Provider).WebServerOfflineEventAllowed = tmpWebServerOfflineEventAllowed
                    End Try
                End If

                Return timeout_s
            End Get
        End Property

        ''' <summary>
        ''' Always 0, so the per-alert pause in ShowDesktopAlerts works out to (0 + 5) * 1000 = 5000
        ''' ms.
        ''' </summary>
        Private ReadOnly Property DesktopAlertsPauseSeconds() As Integer
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' The getter creates an empty list on first use; if the setter assigns Nothing, the next
        ''' get creates a new empty list.
        ''' </summary>
        Public Property DesktopAlerts() As GartaNiaObjectList(Of Alert.AlertDesktopItem)
            Get
                If _DesktopAlerts Is Nothing Then
                    _DesktopAlerts = New GartaNiaObjectList(Of Alert.AlertDesktopItem)()
                End If
                Return _DesktopAlerts
            End Get
            Set(ByVal value As GartaNiaObjectList(Of Alert.AlertDesktopItem))
                _DesktopAlerts = value
            End Set
        End Property

        ''' <summary>
        ''' Declared WithEvents so the DoWork handler is attached to each new worker assigned to
        ''' this field.
        ''' </summary>
        Private WithEvents DesktopAlertsWorker As System.ComponentModel.BackgroundWorker

#End Region

#Region " Methods "

        Public Sub DesktopAlertsWorkerStart()
            ' A new worker is created only when none exists or the previous one has finished.
            ' DoWork leaves its loop only when the form is disposed, so once a worker is running,
            ' later calls do nothing.
            If DesktopAlertsWorker Is Nothing OrElse Not DesktopAlertsWorker.IsBusy Then
                ' Cancellation support is what makes CancellationPending meaningful in the DoWork
                ' loop; progress reporting is not used.
                DesktopAlertsWorker = New System.ComponentModel.BackgroundWorker()
                DesktopAlertsWorker.WorkerReportsProgress = False
                DesktopAlertsWorker.WorkerSupportsCancellation = True
                DesktopAlertsWorker.RunWorkerAsync()
            End If
        End Sub

        Private Sub DesktopAlertsWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles DesktopAlertsWorker.DoWork
            ' Waits 5 seconds after starting before the first poll.
            Thread.Sleep(5000)
            ' Reads cancellation from sender rather than the field, so the loop follows the worker
            ' that is running it even if the field is later reassigned.
            While Not DirectCast(sender, System.ComponentModel.BackgroundWorker).CancellationPending
                ' While the form is hidden no server call is made; the loop only sleeps for the
                ' interval and checks again.
                If Me.Visible Then
                    Try
                        ' Because of AndAlso, the server count is requested only when
                        ' NeedToShowDesktopAlerts returns True, and alerts are shown only for a
                        ' count above zero.
                        If GartaNia.Client.CommonFunctions.NeedToShowDesktopAlerts() AndAlso GetDesktopAlertsCount() > 0 Then
                            ShowDesktopAlerts()
                        End If
                    Catch ex As Exception
                        ' A failure while logging is swallowed so the polling loop keeps running.
                        Try
                            Fundamentals.Model.Log.LogException.LogFromClient(MyApplication.Provider, ex.ToString(), True)
                        Catch
                        End Try
                    Finally
                        ' Sleeping in Finally keeps the interval between passes whether the pass
                        ' succeeded or threw; the interval is read again each pass, so setting
                        ' changes take effect without restarting the worker.
                        Thread.Sleep(DesktopAlertsWorkerTimeoutSeconds * 1000)
                    End Try
                Else
                    Thread.Sleep(DesktopAlertsWorkerTimeoutSeconds * 1000)
                End If
            End While
        End Sub

        Private Function GetDesktopAlertsCount() As Integer
            Dim count As Integer
            Try
                ' Uses its own clone of the application provider with offline events disabled, and
                ' disposes it in Finally whether the count call succeeds or throws.
                Dim alertProvider As Fundamentals.Model.Providers.WebService.Provider = MyApplication.Provider.Clone()
                Try
                    alertProvider.WebServerOfflineEventAllowed = False
                    count = Fundamentals.Model.Alert.Alert.GetActiveDesktopAlertsCount(alertProvider)
                Finally
                    If alertProvider IsNot Nothing Then
                        alertProvider.Dispose()
                    End If
                    alertProvider = Nothing
                End Try
            Catch ex As Exception
                ' Any failure counts as zero alerts, so that pass shows nothing. Failures whose
                ' text contains EndpointNotFoundException, meaning the server was not reached, are
                ' not logged; the text search also matches inner exceptions.
                count = 0
                If Not ex.ToString().Contains("System.ServiceModel.EndpointNotFoundException") Then
                    Try
                        ' Logging uses a second clone, also with offline events disabled, and any
                        ' failure during logging is swallowed.
                        Dim logProvider As Fundamentals.Model.Providers.WebService.Provider = MyApplication.Provider.Clone()
                        logProvider.WebServerOfflineEventAllowed = False
                        Fundamentals.Model.Log.LogException.LogFromClient(logProvider, ex.ToString(), True)
                        If logProvider IsNot Nothing Then
                            logProvider.Dispose()
                        End If
                        logProvider = Nothing
                    Catch
                    End Try
                End If
            End Try
            Return count
        End Function

        Private Sub ShowDesktopAlerts()
            SyncLock New Object()
                Try
                    ' The list is reloaded before each display pass, then each alert is shown with
                    ' a 5 second pause after it, so for example 3 alerts keep this pass busy about
                    ' 15 seconds before the worker's interval sleep begins.
                    ReloadDesktopAlerts()
                    If DesktopAlerts.Count > 0 Then
                        For Each desktopAlert As Alert.AlertDesktopItem In DesktopAlerts
                            Worker_ShowDesktopAlert(desktopAlert)
                            Thread.Sleep((DesktopAlertsPauseSeconds + 5) * 1000)
                        Next
                    End If
                Catch ex As Exception
                    Try
                        ' Errors from reloading or showing alerts are logged through the
                        ' application provider and not rethrown, so the worker loop continues.
                        Fundamentals.Model.Log.LogException.LogFromClient(MyApplication.Provider, ex.ToString(), True)
                    Catch
                    End Try
                End Try
            End SyncLock
        End Sub

#End Region

#Region " Controls "

#End Region

    End Class

#End Region

End Namespace
