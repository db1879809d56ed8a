' Handles several parts of the explorer window: picking a column view for the selected tree node,
' the default-sorting button, the administration and basic-settings menu entries, signing out into
' a fresh login, and a background check that can show a server banner. Most menu handlers hide the
' preview form and then open a modal dialog. Sign-out runs a fixed sequence: it logs the event,
' saves preferences, clears the stored SID, closes the other forms and hands over to a new
' explorer instance. The worker, the version check and the OS check each assign the shared
' ServerFeatureAdControl field and then call ShowServerFeatureAd, which moves onto the UI thread
' before adding the banner to the document area.
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports GartaNia.Client.Common
Imports GartaNia.Client.Forms
Imports GartaNia.Client.RibbonMenu
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Functions.SharedInformation
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Settings
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IMessageFilter
    Implements IHiddableForm
    Implements IHotKeysDefinable

#Region "Declarations"

    ''' <summary>
    ''' Declared WithEvents, so assigning a new worker in CustomStart wires the DoWork handler below
    ''' through its Handles clause.
    ''' </summary>
    Private WithEvents CustomBackgroundWorker As System.ComponentModel.BackgroundWorker

#End Region

    ''' <summary>
    ''' Saves the clicked explorer view as the current user's choice for the selected node, then
    ''' reloads the grid. The view comes from the clicked ButtonItem's Tag. Nothing is saved when
    ''' either the view or the node is Nothing.
    ''' </summary>
    Private Sub ExplorerViewItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DefaultSortingButton.Visible = False
        Dim explorerView As ExplorerView = CType(CType(sender, ButtonItem).Tag, ExplorerView)
        Dim selectedNode As Fundamentals.Model.Nodes.NodeBase = CType(Me.OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)

        Dim explorerViewRelation As ExplorerViewUserRelation = Nothing
        If selectedNode IsNot Nothing Then
            ' The lookup is keyed by current user, node id and node type. A Nothing result means
            ' there is no stored relation, and the Else branch below builds one.
            explorerViewRelation = selectedNode.GetRelationForUserAndNode(MyApplication.Provider, MyApplication.Provider.CurrentUser.UserId, selectedNode.Id, CType(selectedNode.NodeType, Fundamentals.Enums.NodeType))
        End If

        If explorerView IsNot Nothing AndAlso selectedNode IsNot Nothing Then
            If explorerViewRelation IsNot Nothing Then
                explorerViewRelation.ExplorerViewId = explorerView.ExplorerViewId
            Else
                'create a new relation object
                explorerViewRelation = ExplorerViewUserRelation.Create(MyApplication.Provider)
                ' The new relation is filled with the same user, node id and node type values that
                ' the lookup above was given.
                explorerViewRelation.UserId = MyApplication.Provider.CurrentUser.UserId
                explorerViewRelation.ExplorerViewId = explorerView.ExplorerViewId
                explorerViewRelation.RecordId = selectedNode.Id
                explorerViewRelation.NodeTypeId = CInt(selectedNode.NodeType)
            End If

            ExplorerViewUserRelation.Save(MyApplication.Provider, explorerViewRelation)

            ' A positive id is written straight to the node's ColumnView. Zero or a negative id
            ' leaves the choice to UpdateColumnView.
            If explorerView.ExplorerViewId > 0 Then
                selectedNode.ColumnView = explorerView.ExplorerViewId
            Else
                selectedNode.UpdateColumnView()
            End If

            ' Reloads the grid for the same selected tree node with all favourites, so the chosen
            ' columns take effect at once.
            RefreshOUGrid(OUTree.SelectedNode, False, True, FavouritesListFilter.AllFavourites)
        End If
    End Sub

    ''' <summary>
    ''' Follows the flag raised with the explorer's SortingChanged event.
    ''' </summary>
    Private Sub ShowDefaultSortingButton(ByVal showDefaultSortingButton As Boolean) Handles OUTreeExplorer.SortingChanged
        Me.DefaultSortingButton.Visible = showDefaultSortingButton

        '' new code for fixing layout issue
        Me.ViewBar.RecalcSize()
        ' Size is recalculated before layout, so the bar reflows around a button that has just
        ' appeared or vanished.
        Me.ViewBar.RecalcLayout()
    End Sub

    Private Sub DefaultSortingButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefaultSortingButton.Click
        If OUTreeExplorer IsNot Nothing Then
            ' After default sorting is restored, the button is hidden until SortingChanged reports
            ' a change again.
            OUTreeExplorer.ApplyDefaultCustomColumnSorting()
            Me.DefaultSortingButton.Visible = False
        End If
    End Sub


#Region "Basic Settings"

    Private Sub RuntimeMFRulesButtonItem_Click() Handles AdministrationPanel.RuntimeMFRulesButtonItemClick
        ' Each administration handler hides the preview form first, then opens its editor modally.
        HidePreviewForm()
        Dim frmRuntimeMfRules As New Client.UserInterface.RuntimeMFRule.RuntimeMFRuleForm
        frmRuntimeMfRules.ShowDialog()
    End Sub

    Private Sub PropertyChangeRuleButtonItem_Click() Handles AdministrationPanel.PropertyRulesManagerButtonItemClick
        HidePreviewForm()
        Dim frmRules As New Client.UserInterface.PropertyChangeRule.PropertyChangeRuleForm
        frmRules.ShowDialog()
    End Sub

    Private Sub SearchTemplateDesignerButtonItem_Click() Handles AdministrationPanel.SearchTemplateDesignerButtonItemClick
        HidePreviewForm()
        Dim frmSearchTemplate As New Client.UserInterface.Search.SearchTemplateForm()
        frmSearchTemplate.ShowDialog()
    End Sub

    Private Sub DocumentContextMenuEditorButtonItem_Click() Handles AdministrationPanel.DocumentContextMenuEditorButtonItemClick
        HidePreviewForm()
        ' The same editor class serves documents here and file folders below; the TableId argument
        ' picks the table.
        Dim frmDocumentContextMenu As New Client.UserInterface.ContextMenu.ContextMenuEditor(TableId.Document)
        frmDocumentContextMenu.ShowDialog()
    End Sub

    Private Sub FileContextMenuEditorButtonItem_Click() Handles AdministrationPanel.FileContextMenuEditorButtonItemClick
        HidePreviewForm()
        Dim frmFileContextMenu As New Client.UserInterface.ContextMenu.ContextMenuEditor(TableId.FileFolder)
        frmFileContextMenu.ShowDialog()
    End Sub

    Private Sub AdMAppingManagerButtonItem_Click() Handles AdministrationPanel.ADSyncManagerButtonItemClick
        HidePreviewForm()
        Dim admappingForm As New Client.UserInterface.AdMapping.AdMappingForm()
        admappingForm.ShowDialog()
    End Sub

    Private Sub VersionHistoryCleanupButtonItem_Click() Handles AdministrationPanel.VersionHistoryCleanupButtonItemClick
        HidePreviewForm()
        Dim versionCleanupForm As New Client.UserInterface.DocumentVersion.VersionHistoryCleanupForm()
        versionCleanupForm.ShowDialog()
    End Sub

    Private Sub BlockedUsersButtonItem_Click() Handles AdministrationPanel.BlockedUsersButtonItemClick
        HidePreviewForm()
        Dim blockUsersForm As New Client.UserInterface.User.BlockedUsersForm()
        blockUsersForm.ShowDialog()
    End Sub

    Private Sub ButtonBasicSettingsImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonBasicSettingsImage.Click
        ' Opens the menu just below the user button in screen coordinates. Example: form Left 100,
        ' ribbon Left 0, button X 50 gives x 150; form Top 200, ribbon Top 0, button Y 10, height
        ' 24 gives y 234.
        ButtonUserBasicSettings.Popup(Me.Left + MainRibbon.Left + ButtonUserBasicSettings.DisplayRectangle.X, Me.Top + MainRibbon.Top + ButtonUserBasicSettings.DisplayRectangle.Y + ButtonUserBasicSettings.DisplayRectangle.Height)
    End Sub

    Private Sub ChangePasswordButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangePasswordLabelItem.Click
        HidePreviewForm()
        Dim editCurrentUserPasswordForm As New Client.EditCurrentUserPasswordForm
        ' The dialog opens only when the form reports that a password change is allowed; otherwise
        ' the click does nothing.
        If editCurrentUserPasswordForm.AllowToPasswordChange Then
            editCurrentUserPasswordForm.ShowDialog(My.Application.GartaNiaExplorer)
        End If
    End Sub

    Private Sub ChangeCurrrentUserImageLabelItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeCurrrentUserImageLabelItem.Click
        ' Only positive user ids get here, so the admin user (-1) cannot change a picture.
        If MyApplication.Provider.CurrentUser.UserId > 0 Then
            HidePreviewForm()

            Dim editCurrentUserPictureForm As New Client.EditCurrentUserPictureForm()
            HideBasicSettingsMenu()
            ' The popup is closed and pending messages are processed so the menu disappears before
            ' the modal dialog blocks the message loop.
            Application.DoEvents()
            editCurrentUserPictureForm.ShowDialog(My.Application.GartaNiaExplorer)
        End If
    End Sub

    ''' <summary>
    ''' Called as the first step of SwitchAccountButtonItem_Click.
    ''' </summary>
    Public Sub EntraIDLogout()
        ' The stored credential is deleted only when the interaction setting is Yes. Other
        ' values leave it in place.
        If CType(GartaNia.Fundamentals.Model.Settings.AllSettings(Fundamentals.Model.Setting.SettingEnum.stInteractionWithMicrosoftEntraID).Value, Fundamentals.Model.Setting.DropDownValueNew)(Fundamentals.Model.Setting.TypeSetting.Standard) = Fundamentals.Model.Setting.SettingDropDownItemNew.Yes Then
            CredentialManagerAPI.DeleteCredential(LoginForm.MSLoginOSAccStorageKey)
        End If
    End Sub

    Private Sub SwitchAccountButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SwitchAccountLabelItem.Click
        ' Nothing happens unless the user confirms the sign-out.
        If MsgBox(Label.GetLabel("@General_ConfirmSignOut"), MsgBoxStyle.YesNo + MsgBoxStyle.Question, Label.GetLabel("@General_GartaNia")) = MsgBoxResult.Yes Then
            EntraIDLogout()
            ' The flag is raised before CanClose and reset if closing is refused, so it stays True
            ' only when sign-out proceeds.
            IsBeingLoggedOut = True
            If CanClose() = False Then
                IsBeingLoggedOut = False
                Exit Sub
            End If

            My.MyApplication.SurveyFormCloseAtLogout()

            'logout
            Fundamentals.Model.Log.LogEntry.Log(MyApplication.Provider, 0, TableId.User, MyApplication.Provider.UserId, Fundamentals.Model.Log.LogEntry.ActionType.LoggedOut)
            UpdateApplicationUserPreferencesOnResize()
            PerformCloseActions()
            My.MyApplication.InstancesCount = 0
            CheckClibboardOnExit()
            ' Cleared after PerformCloseActions has run, marking the close actions as done.
            Me.NeedPerformCloseActions = False
            ' The SID write goes through a cloned provider, which is disposed straight afterwards.
            Dim clonedProvider As Providers.WebService.Provider = MyApplication.Provider.Clone
            Fundamentals.Model.Users.User.SaveSID(clonedProvider, MyApplication.Provider.UserId, "") 'delete SID
            If clonedProvider IsNot Nothing Then
                clonedProvider.Dispose()
            End If
            clonedProvider = Nothing
            ' Other forms are closed and this one hidden before shared properties are reset and
            ' the login form runs. The explorer reference is cleared before a new explorer is
            ' created, and only then is the old instance closed.
            CloseOpenedForms()
            Me.Hide()
            MyApplication.ResetSharedProperties()
            My.Application.LoginUsingLoginForm()
            My.Application.GartaNiaExplorer = Nothing
            My.Application.CreateGartaNiaExplorerAfterRelogin()
            CloseGartaNia() 'close already existing instance, if any
        End If
    End Sub

    ''' <summary>
    ''' Closes every tracked application form except this one. It loops over a ToList copy, so
    ''' closing forms cannot disturb the enumeration. Both loops run backwards, which restores the
    ''' original order: [A, B, Me, C] becomes [C, B, A] and then closes A, B, C. There is no Return,
    ''' so VB yields False.
    ''' </summary>
    Private Function CloseOpenedForms() As Boolean
        Dim openForms As New List(Of System.Windows.Forms.Form)
        Dim openFormsClone As List(Of Form) = MyApplication.GartaNiaOpenForms.ToList()

        For i As Integer = openFormsClone.Count - 1 To 0 Step -1
            If openFormsClone(i) IsNot Me Then
                openForms.Add(openFormsClone(i))
            End If
        Next

        If openForms.Count > 0 Then
            For i = openForms.Count - 1 To 0 Step -1
                openForms(i).Close()
            Next
        End If

        ' Points the application's explorer reference back at this form after the others are
        ' closed.
        My.Application.GartaNiaExplorer() = Me

    End Function


    ''' <summary>
    ''' The admin user (-1) never counts as having a picture. Everyone else counts only when a
    ''' thumbnail is stored for their user record.
    ''' </summary>
    Private Function CurrrentUserBasicSettingsImageExists() As Boolean
        If MyApplication.Provider.CurrentUser.UserId = -1 Then 'Admin user
            Return False
        ElseIf Fundamentals.Model.LinkedPicture.GetThumbImage(MyApplication.Provider, TableId.User, MyApplication.Provider.UserId) IsNot Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds the 24-pixel avatar for the user button, falling back to the bundled rounded icon at
    ''' every failure point.
    ''' </summary>
    Private Function GetCurrrentUserBasicSettingsImage() As System.Drawing.Image
        Dim userLogoBitmap As Bitmap = Nothing
        Dim isProportionalImage As Boolean = False

        Const logoSize = 24

        Try
            If MyApplication.Provider.CurrentUser.UserId = -1 Then 'Admin user
                Return My.Resources.UserForBasicSettingsRounded_24x24
            End If

            'User Settings is not accesible at this point
            If userLogoBitmap Is Nothing Then
                ' A non-Nothing result from FitUserImageByBounds is marked proportional, so it
                ' skips the circle crop below.
                userLogoBitmap = Imaging.FitUserImageByBounds(MyApplication.Provider, MyApplication.Provider.UserId, logoSize, My.Resources.UserForBasicSettingsRounded_24x24)
                If userLogoBitmap IsNot Nothing Then
                    isProportionalImage = True
                End If
            End If

            If userLogoBitmap Is Nothing Then
                userLogoBitmap = My.Resources.UserForBasicSettingsRounded_24x24
            End If

            ' Only the fallback bitmap reaches the circular crop.
            If (userLogoBitmap IsNot Nothing) And Not isProportionalImage Then
                userLogoBitmap = Imaging.ImageCropToCircleByAntiAlias(MyApplication.Provider, userLogoBitmap, TableId.User)
            End If

            If userLogoBitmap IsNot Nothing Then
                Return userLogoBitmap
            End If

        Catch ex As Exception
            ' Logging has its own Try, so a logging failure cannot escape and the default icon is
            ' still returned.
            Try
                Dim uniqueMsgCode As String = "13500851"
                Fundamentals.Model.Log.LogException.MultipleLog(MyApplication.Provider, uniqueMsgCode, ex.ToString, Log.ExceptionType.CodeProject, True, 3)
            Catch innerex As Exception

            End Try
        End Try

        ' Reached after an exception, or when cropping returned Nothing.
        Return My.Resources.UserForBasicSettingsRounded_24x24
    End Function

    ''' <summary>
    ''' Refreshes the user button's name, the picture and email link texts, the avatar, and any
    ''' hosted settings control.
    ''' </summary>
    Public Sub UpdateCurrentUserDataInBasicSettings()
        If MyApplication.Provider.CurrentUser.UserId = -1 Then 'Admin user
            Me.ButtonUserBasicSettings.Text = "Gartania Administrator"
        Else
            Me.ButtonUserBasicSettings.Text = MyApplication.Provider.CurrentUser.UserName
        End If

        If CurrrentUserBasicSettingsImageExists() Then
            ' The "<u>" tags underline the link text. "Edit" is offered when a thumbnail exists,
            ' "Add" otherwise.
            Me.ChangeCurrrentUserImageLabelItem.Text = "<u>" & Label.GetLabel("@General_EditProfilePicture") & "</u>"
        Else
            Me.ChangeCurrrentUserImageLabelItem.Text = "<u>" & Label.GetLabel("@General_AddProfilePicture") & "</u>"
        End If

        ' Checks the same permission that EditEmailsLabelItem_Click uses to set ReadOnly, so the
        ' label says "Show" when the dialog will be read-only.
        If CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.Function.EditEmailsAndPhoneNumbers) Then
            Me.EditEmailsLabelItem.Text = "<u>" & Label.GetLabel("@General_EditEmails") & "</u>"
        Else
            Me.EditEmailsLabelItem.Text = "<u>" & Label.GetLabel("@General_ShowEmails") & "</u>"
        End If

        Me.ButtonBasicSettingsImage.Image = GetCurrrentUserBasicSettingsImage()

        ' Refreshes the hosted control only when it is a BasicSettingsControl.
        If Me.BasicSettingsControlContainer.Control IsNot Nothing Then
            If TypeOf (Me.BasicSettingsControlContainer.Control) Is BasicSettingsControl Then
                CType(Me.BasicSettingsControlContainer.Control, BasicSettingsControl).RefreshControl()
            End If
        End If
    End Sub

    Public Sub HideBasicSettingsMenu()
        ButtonUserBasicSettings.ClosePopup()
    End Sub

    Private Sub ButtonUserBasicSettings_PopupShowing(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonUserBasicSettings.PopupShowing
        ' Opening the basic-settings menu closes any feature ad currently shown.
        MyApplication.CloseFeatureAd()
    End Sub

    Private Sub EditHDLabelItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditHDLabelItem.Click
        HidePreviewForm()
        Dim editCurrentUserHDForm As New EditCurrentUserHDForm("")
        editCurrentUserHDForm.ShowDialog(My.Application.GartaNiaExplorer)
    End Sub

    Private Sub EditEmailsLabelItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditEmailsLabelItem.Click
        HidePreviewForm()
        Dim editCurrentUserEmailsForm As New EditCurrentUserEmailsForm()
        ' With no email address types available, the user gets a message and the dialog is not
        ' shown.
        If editCurrentUserEmailsForm.EmailAddressList1.EmailAddressTypes Is Nothing OrElse editCurrentUserEmailsForm.EmailAddressList1.EmailAddressTypes.Count = 0 Then
            MsgBox(Label.GetLabel("@General_CannotEditEmailAddresses"), MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"))
            Exit Sub
        End If
        editCurrentUserEmailsForm.ReadOnly = Not CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.Function.EditEmailsAndPhoneNumbers)
        editCurrentUserEmailsForm.ShowDialog(My.Application.GartaNiaExplorer)
    End Sub

    Private Sub UserOptionsLabelItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserOptionsLabelItem.Click
        ' Reuses the options button's own click handling rather than opening the dialog here.
        OptionsNewButtonItem.RaiseClick()
    End Sub

#End Region

#Region "Picasa"

    Private Sub ImportToPicasa(ByVal selection As List(Of OUItem))
        ' Builds a document action for the picture-import job with ribbon context, then runs it
        ' through an Action wrapper.
        Dim action As New Client.ActionModel.DocumentAction(Nothing)

        action.Tree = OUTree
        action.Explorer = CurrentExplorer
        action.OpenerType = Client.ActionModel.Action.OpenerType.Ribbon
        action.Job = Fundamentals.Enums.Job.ImportPicasaPictures

        Dim actionToExecute As New Client.ActionModel.Action(action)
        actionToExecute.Execute()
    End Sub

#End Region

#Region "ServerFeatureAd"

    ''' <summary>
    ''' A new worker is created only when none exists or the previous one has finished, so a call
    ''' made while a check is running is ignored.
    ''' </summary>
    Public Sub CustomStart()
        If (CustomBackgroundWorker Is Nothing OrElse CustomBackgroundWorker.IsBusy <> True) Then
            CustomBackgroundWorker = New System.ComponentModel.BackgroundWorker
            CustomBackgroundWorker.WorkerReportsProgress = False
            CustomBackgroundWorker.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Shows the obsolete-version banner at most once per calendar day, going by the date recorded
    ''' in the shared information file. If the file cannot be read, the check still runs but nothing
    ''' is saved, so the next start checks again. If the warning was already shown today, the
    ''' function ends without a Return and yields False.
    ''' </summary>
    Private Function CheckIfNewerVersionExists(clonedprovider As Providers.WebService.Provider) As Boolean
        Dim sharedInformation As SharedGartaniaInformation = SharedGartaniaInformation.ReadFromFile(Providers.Offline.OfflineStorage.GartaniaSharedInformationPath)

        If sharedInformation Is Nothing OrElse (sharedInformation.LastShownWarning.Date <> Now.Date) Then
            'check version
            Dim appVersionInfo As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
            ' The file version is parsed into a Version; a string that does not parse throws, and
            ' the caller's Catch logs it.
            Dim appVersionStr As String = New Version(appVersionInfo.FileVersion()).ToString
            ' An empty or Nothing answer from the license service means no newer version, so False
            ' is returned.
            Dim newerVersion As String = MyApplication.LicenseServiceClient.CheckIfNewerVersionExists(appVersionStr)
            If Not String.IsNullOrEmpty(newerVersion) Then
                Dim featurecode As String = "-17"
                Dim message As String = String.Format("You are running an internal beta-version or older version of GartaNia that is obsolete, and where known bugs exist. You should upgrade to version {0} !", newerVersion)
                ServerFeatureAdControl = New Client.UserInterface.Feature.ServerFeatureAd(CInt(featurecode), message)
                Me.ServerFeatureAdControl.Dock = DockStyle.Fill
                ShowServerFeatureAd()

                If sharedInformation IsNot Nothing Then
                    sharedInformation.StoragePath = Providers.Offline.OfflineStorage.GartaniaSharedInformationPath
                    sharedInformation.LastShownWarning = Now.Date
                    sharedInformation.Save()
                End If

                Return True
            Else
                Return False
            End If
        End If
    End Function

    'the check is only done for windows vista and windows 7
    Private Sub CheckOperationSystem()
        Dim winVersion As OperatingSystem = Environment.OSVersion
        ' Matches only Windows versions 6.0 and 6.1. For example, 6.2 or 10.0 do not match.
        If winVersion IsNot Nothing AndAlso winVersion.Version IsNot Nothing AndAlso winVersion.Version.Major = 6 AndAlso winVersion.Version.Minor <= 1 Then
            ' show feature ad only for win vista (6.0), win 7 (6.1)
            Dim featurecode As String = "-17"
            Dim message As String = Label.GetLabel("@General_WinVerUnsupported")
            ServerFeatureAdControl = New Client.UserInterface.Feature.ServerFeatureAd(CInt(featurecode), message)
            Me.ServerFeatureAdControl.Dock = DockStyle.Fill
            ShowServerFeatureAd()
        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread with its own cloned provider. The Finally below disposes it on
    ''' every path, including the Exit Sub statements.
    ''' </summary>
    Private Sub CustomBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles CustomBackgroundWorker.DoWork
        Try
            Dim clonedProvider As Providers.WebService.Provider = MyApplication.Provider.Clone
            Try
                ' The version check runs only for licences whose customer name contains a fixed
                ' text but not "internal". If it shows a warning, the ad request is skipped.
                If My.Application.License.CustomerName.ToLower().Contains("tellera") AndAlso Not My.Application.License.CustomerName.ToLower.Contains("internal") AndAlso CheckIfNewerVersionExists(clonedProvider) Then Exit Sub
                Dim msg As String
                ' The server receives a SHA-1 hash of the database name's ASCII bytes, not the
                ' name itself.
                Dim hash As Byte() = System.Security.Cryptography.SHA1.Create().ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(My.Application.License.DataBaseName.ToCharArray()))
                Dim customerName As String = My.Application.License.CustomerName
                Dim languageId As Integer = My.MyApplication.Provider.CurrentUser.Language

                Try
                    msg = MyApplication.LicenseServiceClient.GetMyAds(customerName, hash, languageId)
                Catch ex As Exception
                    ' Collects customer, URL, language, database and client version details for
                    ' the log, then stops without showing an ad.
                    Dim errMsg As String = "Exception in method CustomBackgroundWorker_DoWork:" + Environment.NewLine +
                                           $"CustomerName: {customerName}" + Environment.NewLine +
                                           $"LicenseServerUrl: {MyApplication.LicenseServiceUrl}" + Environment.NewLine +
                                           $"LanguageId: {languageId}" + Environment.NewLine

                    errMsg += $"DataBaseName: {My.Application.License.DataBaseName}" + Environment.NewLine

                    Dim clientVersionStr As String = System.Diagnostics.FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly().Location).ProductVersion
                    If Not String.IsNullOrEmpty(clientVersionStr) Then
                        errMsg += $"ClientVersionStr: {clientVersionStr}" + Environment.NewLine
                    End If

                    errMsg += ex.ToString()

                    Fundamentals.Model.Log.LogException.LogFromClient(clonedProvider, errMsg, False)

                    Exit Sub
                End Try

                ' The reply is expected as "code|message". Example: "5|Line1" + vbLf + "Line2"
                ' gives code 5 and message "Line1<br/>Line2". A reply without "|" throws on index
                ' 1, and the Catch below logs it.
                If Not String.IsNullOrEmpty(msg) Then
                    Dim newline As Char = "|"
                    Dim featureCode As String = msg.Split(newline)(0)
                    Dim message As String = msg.Split(newline)(1)
                    Dim showNewAd As Boolean = True
                    If Not String.IsNullOrEmpty(message) Then
                        ' Whether an ad with this code is shown is left to NeedShowFeatureAd.
                        Dim needShow As Boolean = Fundamentals.Model.Feature.Feature.NeedShowFeatureAd(clonedProvider, CInt(featureCode))
                        If showNewAd AndAlso needShow Then
                            message = message.Replace(vbLf, "<br/>")
                            ServerFeatureAdControl = New Client.UserInterface.Feature.ServerFeatureAd(CInt(featureCode), message)
                            Me.ServerFeatureAdControl.Dock = DockStyle.Fill
                            ShowServerFeatureAd()
                        End If
                    End If
                End If
            Catch ex As Exception
                Fundamentals.Model.Log.LogException.LogFromClient(clonedProvider, ex, False)
            Finally
                If clonedProvider IsNot Nothing Then
                    clonedProvider.Dispose()
                End If

                clonedProvider = Nothing
            End Try
        Catch ex As Exception
            ' Swallows failures outside the inner Try, such as cloning the provider, where no
            ' provider exists to log with.
            Exit Sub
        End Try
    End Sub

    Private Delegate Sub ShowServerFeatureAdCallback()

    ' If the calling thread doesn't own the control's underlying window handle, this method asynchronously calls itself on the 
    ' thread that does. It calls Control.InvokeRequired, and if it returns true then it is accessing the control from a thread that 
    ' is not the UI thread. If it returns false, the current thread is the UI thread and it is safe to access the control.
    Private Sub ShowServerFeatureAd()
        If Me.InvokeRequired Then
            ' Calls ShowServerFeatureAd() on the UI thread.
            Dim d As New ShowServerFeatureAdCallback(AddressOf ShowServerFeatureAd)
            Me.Invoke(d, New Object() {})
        Else
            ' The banner goes into cell (0, 0) spanning two columns, and only if it is not already
            ' in the panel. Failures while adding it are ignored.
            If Not DocumentAreaTableLayoutPanel.Controls.Contains(ServerFeatureAdControl) Then
                Try
                    DocumentAreaTableLayoutPanel.Controls.Add(ServerFeatureAdControl, 0, 0)
                    DocumentAreaTableLayoutPanel.SetColumnSpan(ServerFeatureAdControl, 2)
                Catch ex As Exception
                End Try
            End If

            ' Wires the banner's CloseMessage event to HideServerAd.
            AddHandler ServerFeatureAdControl.CloseMessage, AddressOf HideServerAd
        End If
    End Sub


#End Region


End Class
End Namespace
