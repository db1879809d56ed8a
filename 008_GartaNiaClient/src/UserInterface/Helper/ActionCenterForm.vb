' Gives the user a panel of maintenance actions: forcing a directory sync, forcing discarding,
' forcing an Entra ID sync, and re-extracting documents of one extension from a chosen date. Each
' force action asks for confirmation, saves a setting whose value is built from the
' FORCE_AD_SYNCHRONIZATION marker date, and then refreshes its own status label. The status labels
' read the stored dates back through the Get* functions. Those fall back to MIN_DATE when the
' setting is missing, unparsable or fails to load, and Check_ADSynchronizedDate then sorts each
' date into not-in-use, no-value or a normal date. Load fills the labels and starts RefreshTimer,
' whose ticks repeat the same refresh until FormClosed stops it.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.General
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Functions

Namespace UserInterface.Helper
Public Class ActionCenterForm
    Inherits GartaNiaBaseForm

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Icon = Client.Common.MyApplication.GetGartaNiaIcon

#Region "Translation"
        ForceADSynchronizationButtonX.Text = Client.GetLabel("@General_ForceADSynchronization")
        Me.Text = Client.GetLabel("@General_ActionCenter")
        ReextractButtonX.Text = Client.GetLabel("@General_ReExtract")
        ReExtractGroupPanel.Text = Client.GetLabel("@General_ReExtract")
        ActiveDirectoryGroupPanel.Text = Client.GetLabel("@CompanyDesign_ActiveDirectory")
        DocumentExtensionLabelX.Text = Client.GetLabel("@Document_Extension")
        DateFromLabelX.Text = Client.GetLabel("@General_DateFrom")
        CloseButtonX.Text = Client.GetLabel("@General_Close")
        DiscardingGroupPanel.Text = Client.GetLabel("@general_discarding")
        DiscardingButtonX.Text = Client.GetLabel("@ActionCenterForm_ForceDiscarding")
        EntraIdSyncGroupPanel.Text = "Entra ID"
        EntraIdButtonX.Text = Client.GetLabel("@EntraId_ForceSync")
#End Region

        ' The extension list is loaded once, when the form is built. The combo shows each item's
        ' Extension property, and its SelectedItem is later cast back to DocumentExtension for the
        ' re-extract call.
        Dim extensions As Model.GartaNiaObjectList(Of Model.DocumentExtension) = Model.DocumentExtension.LoadAll(Client.Common.MyApplication.Provider)
        ExtensionComboBoxEx.DataSource = extensions
        ExtensionComboBoxEx.DisplayMember = "Extension"

    End Sub

    Private Sub ForceADSynchronizationButtonX_Click(sender As Object, e As EventArgs) Handles ForceADSynchronizationButtonX.Click

        ' Only a Yes result writes the setting; any other button leaves the stored date untouched.
        If (Client.Common.MyApplication.MsgBoxCustom(Client.GetLabel("@General_ConfirmForceADSynchronization"), "GartaNia", Client.GetLabel("@offline_sync"), String.Empty, Client.GetLabel("@General_Cancel"), Me.Handle) = DialogResult.Yes) Then
            ' Stores the marker date in short-date form, which GetLastDateADSync later parses back
            ' with the current culture. The label is refreshed right after the save so it shows
            ' the newly stored value.
            Model.Setting.Value.CreateValueNew(My.MyApplication.Provider, Model.Setting.SettingEnum.ADSynchronizedDate, Model.Setting.Values.FORCE_AD_SYNCHRONIZATION.ToShortDateString, String.Empty).Save()
            SetTextToDateLastADSyncLabelX()
        End If
    End Sub

    Private Sub DiscardingButtonX_Click(sender As Object, e As EventArgs) Handles DiscardingButtonX.Click

        If MyBase.MsgBox(Client.GetLabel("@ActionCenterForm_AskToForceDiscarding"), CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, Microsoft.VisualBasic.MsgBoxStyle), Nothing) = MsgBoxResult.Yes Then
            ' The "u" format writes the date as yyyy-MM-dd HH:mm:ss with a trailing Z and does not
            ' convert it. The trailing Z is what makes GetLastDateDiscarding parse it back with
            ' Kind Utc.
            Dim dateString As String = Model.Setting.Values.FORCE_AD_SYNCHRONIZATION.ToString("u")
            Model.Setting.Value.CreateValueNew(My.MyApplication.Provider, Model.Setting.SettingEnum.LastDiscardedDate, dateString, dateString).Save()
            SetTextToDateLastDiscardingLabelX()
        End If

    End Sub

    Private Sub ReextractButtonX_Click(sender As Object, e As EventArgs) Handles ReextractButtonX.Click

        If (Client.Common.MyApplication.MsgBoxCustom(Client.GetLabel("@General_ConfirmReExtract"), "GartaNia", Client.GetLabel("@general_reextract"), String.Empty, Client.GetLabel("@General_Cancel"), Me.Handle) = DialogResult.Yes) Then

            ' The checks run in order: the extension is checked first, then the date. Only when
            ' both are set does the re-extract run and the Done message appear.
            If (ExtensionComboBoxEx.SelectedItem Is Nothing) Then
                MyBase.MsgBox(Client.GetLabel("@General_ChooseExtension"), MsgBoxStyle.OkOnly, Client.GetLabel("@General_GartaNia"))
            ElseIf DateFromDateTimeInput.Date = DateTimeHelper.MinDate Then
                MyBase.MsgBox(Client.GetLabel("@General_FillDateFromField"), MsgBoxStyle.OkOnly, Client.GetLabel("@General_GartaNia"))
            Else
                Model.Document.ReExtract(Client.Common.MyApplication.Provider, CType(ExtensionComboBoxEx.SelectedItem, Model.DocumentExtension).DocumentExtensionId, DateFromDateTimeInput.Value)
                MyBase.MsgBox(Client.GetLabel("@General_Done"), MsgBoxStyle.OkOnly, Client.GetLabel("@General_GartaNia"))
            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills all three labels once before the first timer tick, so they are not blank until the
    ''' timer fires.
    ''' </summary>
    Private Sub ActionCenterForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetTextToDateLastADSyncLabelX()
        SetTextToDateLastDiscardingLabelX()
        SetTextToDateLastEntraIdSyncLabelX()
        RefreshTimer.Start()
    End Sub

    Private Sub SetTextToDateLastADSyncLabelX()
        Dim lastDate As DateTime = GetLastDateADSync()
        Dim notInUse As Boolean = False
        Dim noValue As Boolean = False
        ' The flags are passed in as False and set by Check_ADSynchronizedDate from lastDate. Here
        ' both flags lead to the same check-service message.
        Model.Setting.Values.Check_ADSynchronizedDate(lastDate, notInUse, noValue)
        If notInUse OrElse noValue Then
            DateLastADSyncLabelX.Text = Client.GetLabel("@General_CheckADSyncService")
        Else
            DateLastADSyncLabelX.Text = Client.GetLabel("@General_LastADSync", New String() {lastDate.ToShortDateString & " " & lastDate.ToLongTimeString})
        End If
    End Sub

    Private Sub SetTextToDateLastDiscardingLabelX()
        Dim lastDate As DateTime = GetLastDateDiscarding()
        Dim notInUse As Boolean = False
        Dim noValue As Boolean = False
        ' The discarding date goes through the same classifier as the directory sync date, and
        ' either flag shows the in-process message.
        Model.Setting.Values.Check_ADSynchronizedDate(lastDate, notInUse, noValue)
        If notInUse OrElse noValue Then
            DateLastDiscardingLabelX.Text = Client.GetLabel("@ActionCenterForm_DiscardingIsInProcessInfoMessage")
        Else
            DateLastDiscardingLabelX.Text = Client.GetLabel("@ActionCenterForm_LastDiscardingRun", New String() {lastDate.ToShortDateString & " " & lastDate.ToLongTimeString})
        End If
    End Sub

    Private Sub SetTextToDateLastEntraIdSyncLabelX()
        Dim lastDate As DateTime = GetLastDateEntraIdSync()
        Dim notInUse As Boolean = False
        Dim noValue As Boolean = False
        Model.Setting.Values.Check_ADSynchronizedDate(lastDate, notInUse, noValue)
        ' Unlike the other labels, the two flags are handled apart here. No value leaves the
        ' button's Enabled state as it was, not-in-use disables the button, and a real date
        ' enables it again.
        If noValue Then
            EntraIdLabelX.Text = Client.GetLabel("@EntraId_StartSync")
        ElseIf notInUse Then
            EntraIdLabelX.Text = Client.GetLabel("@EntraId_LastSync", New String() {Client.GetLabel("@General_NotInUse")})
            EntraIdButtonX.Enabled = False
        Else
            EntraIdLabelX.Text = Client.GetLabel("@EntraId_LastSync", New String() {lastDate.ToShortDateString & " " & lastDate.ToLongTimeString})
            EntraIdButtonX.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Returns MIN_DATE unless a stored, non-empty string parses. For example, a missing setting
    ''' gives MIN_DATE, and a stored "abc" fails TryParse and also gives MIN_DATE. Any exception
    ''' from the load is swallowed and turned into MIN_DATE as well.
    ''' </summary>
    Private Function GetLastDateADSync() As DateTime
        Dim lastDate As DateTime = MIN_DATE
        Try
            Dim settingValue As Model.Setting.Value = Model.Setting.Value.LoadById(Client.Common.MyApplication.Provider, Model.Setting.SettingEnum.ADSynchronizedDate)
            If settingValue IsNot Nothing Then
                Dim dateString As String = settingValue.ValueString(Model.Setting.TypeSetting.Original, False)
                If Not String.IsNullOrEmpty(dateString) Then
                    ' TryParse overwrites lastDate even when it fails, so the reset on the next
                    ' line is needed to restore MIN_DATE rather than keep the value TryParse left.
                    If Not DateTime.TryParse(dateString.Trim(), lastDate) Then
                        lastDate = MIN_DATE
                    End If
                End If
            End If
        Catch ex As Exception
            lastDate = MIN_DATE
        End Try
        Return lastDate
    End Function

    Private Function GetLastDateDiscarding() As DateTime
        Dim lastDate As DateTime = MIN_DATE
        Try
            Dim settingValue As Model.Setting.Value = Model.Setting.Value.LoadById(Client.Common.MyApplication.Provider, Model.Setting.SettingEnum.LastDiscardedDate)
            If settingValue IsNot Nothing Then
                Dim dateString As String = settingValue.ValueString(Model.Setting.TypeSetting.Original, False)
                If Not String.IsNullOrEmpty(dateString) Then
                    ' RoundtripKind keeps the Kind from the string, so the Z written by the
                    ' discarding button yields a Utc value.
                    If Not DateTime.TryParse(dateString.Trim(), System.Globalization.CultureInfo.CurrentCulture, System.Globalization.DateTimeStyles.RoundtripKind, lastDate) Then
                        lastDate = MIN_DATE
                    ElseIf lastDate.Kind = DateTimeKind.Utc AndAlso lastDate <> Model.Setting.Values.FORCE_AD_SYNCHRONIZATION Then
                        lastDate = lastDate.ToLocalTime()
                    End If
                End If
            End If
        Catch ex As Exception
            lastDate = MIN_DATE
        End Try
        Return lastDate
    End Function

    ''' <summary>
    ''' Works the same way as GetLastDateADSync, but reads the LastEntraIdSyncDate setting.
    ''' </summary>
    Private Function GetLastDateEntraIdSync() As DateTime
        Dim lastDate As DateTime = MIN_DATE
        Try
            Dim settingValue As Model.Setting.Value = Model.Setting.Value.LoadById(Client.Common.MyApplication.Provider, Model.Setting.SettingEnum.LastEntraIdSyncDate)
            If settingValue IsNot Nothing Then
                Dim dateString As String = settingValue.ValueString(Model.Setting.TypeSetting.Original, False)
                If Not String.IsNullOrEmpty(dateString) Then
                    If Not DateTime.TryParse(dateString.Trim(), lastDate) Then
                        lastDate = MIN_DATE
                    End If
                End If
            End If
        Catch ex As Exception
            lastDate = MIN_DATE
        End Try
        Return lastDate
    End Function

    ''' <summary>
    ''' Repeats the Load refresh, so changes to the stored settings made outside this form show up
    ''' while it stays open.
    ''' </summary>
    Private Sub RefreshTimer_Tick(sender As Object, e As EventArgs) Handles RefreshTimer.Tick
        SetTextToDateLastADSyncLabelX()
        SetTextToDateLastDiscardingLabelX()
        SetTextToDateLastEntraIdSyncLabelX()
    End Sub

    Private Sub ActionCenterForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Stops the periodic refresh once the form is closed, so ticks no longer update its
        ' labels.
        RefreshTimer.Stop()
    End Sub

    ''' <summary>
    ''' Opens WPFTestHost as a modal dialog, blocking this form until it is closed.
    ''' </summary>
    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click
        Dim testHost As New WPFTestHost()
        testHost.ShowDialog()
    End Sub

    Private Sub EntraIdButtonX_Click(sender As Object, e As EventArgs) Handles EntraIdButtonX.Click
        If (Client.Common.MyApplication.MsgBoxCustom(Client.GetLabel("@EntraId_ConfirmSync"), "GartaNia", Client.GetLabel("@offline_sync"), String.Empty, Client.GetLabel("@General_Cancel"), Me.Handle) = DialogResult.Yes) Then
            ' Same write pattern as the directory sync button, storing the marker in short-date
            ' form under LastEntraIdSyncDate and then refreshing only the Entra ID label and
            ' button.
            Model.Setting.Value.CreateValueNew(My.MyApplication.Provider, Model.Setting.SettingEnum.LastEntraIdSyncDate, Model.Setting.Values.FORCE_AD_SYNCHRONIZATION.ToShortDateString, String.Empty).Save()
            SetTextToDateLastEntraIdSyncLabelX()
        End If
    End Sub
End Class
End Namespace
