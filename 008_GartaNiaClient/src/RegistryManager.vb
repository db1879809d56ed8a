' Writes Outlook add-in registry values under the current user, and under the local machine when
' allowed. They list the add-in in policies, set it to load at startup, and exclude it from
' resiliency disabling and notification prompts. The Outlook version comes from the CurVer class
' key and is reshaped into the "N.0" form used in the Office paths. Without a version nothing is
' written. Deployment can run on a shared BackgroundWorker, and exceptions are swallowed. Order
' matters: the Resiliency tree is deleted before the keys beneath it are recreated.
Imports Microsoft.Win32
Imports System.ComponentModel

Public Class RegistryManager

#Region "Properties"

    ''' <summary>
    ''' Read from HKEY_CLASSES_ROOT. Its default value is a ProgID whose last dot-separated part is
    ''' the version number.
    ''' </summary>
    Private Const OUTLOOK_CURRENTVERSION_KEYNAME = "Outlook.Application\CurVer"

    'mostly GartaNiaOutlookAddIn.AddinModule
    Private Const GARTANIA_ADDIN_NAME = "GartaNiaOutlookAddIn.AddinModule"

    ''' <summary>
    ''' {0} is filled with the version string. This path sits under Policies, so deleting the
    ''' Resiliency tree leaves it in place.
    ''' </summary>
    Private Const GARTANIA_OUTLOOK_ADDIN_REGISTRYKEY_POLICIES = "Software\Policies\Microsoft\Office\{0}\Outlook\Resiliency\AddinList"
    Private Const GARTANIA_OUTLOOK_ADDIN_REGISTRYKEY = "Software\Microsoft\Office\Outlook\Addins\GartaNiaOutlookAddIn.AddinModule"
    Private Const OUTLOOK_ADDIN_REGISTRYKEY = "Software\Microsoft\Office\Outlook\Addins"
    Private Const ADDIN_LOADBEHAVIOUR_VALUENAME = "LoadBehavior"
    Private Const ADDIN_NOTIFICATIONTYPE_VALUENAME = "NotificationType"
    Private Const ADDIN_SHOWNOTIFICATION_VALUENAME = "ShowNotification"

    ''' <summary>
    ''' The whole tree at this path is deleted during deployment, and the two keys below are then
    ''' recreated inside it.
    ''' </summary>
    Private Const REGISTREYKEY_OUTLOOK_RESILIENCY = "Software\Microsoft\Office\{0}\Outlook\Resiliency"
    Private Const REGISTREYKEY_OUTLOOK_DONTDISABLE_ADDINS = "Software\Microsoft\Office\{0}\Outlook\Resiliency\DoNotDisableAddinList"
    Private Const REGISTREYKEY_OUTLOOK_ADDIN_NOTIFICATIONREMINDER = "Software\Microsoft\Office\{0}\Outlook\Resiliency\NotificationReminderAddinData"

    ''' <summary>
    ''' Shared, so one process runs at most one deployment at a time, guarded by IsBusy.
    ''' </summary>
    Private Shared WithEvents DeployRegistryEntriesBackgroundWorker As BackgroundWorker

#End Region

#Region "Addin Resiliency"

    'SWA-1126
    'deploy this key => Computer\HKEY_CURRENT_USER\Software\Microsoft\Office\{outlook_version}\Outlook\Resiliency\NotificationReminderAddinData
    '                   {GartaNia Addin Name}: [QWord 2524611661]
    '                   {GartaNia Addin Name}\dtype: [Dword 00000000]
    'under {GARTANIA_OUTLOOK_ADDIN_REGISTRYKEY}
    '   add disable key 
    '   Addin\LoadBehavior: [Dword 00000003]
    'under {Software\Microsoft\Office\Outlook\Addins}
    '   add disable key
    ' {OUTLOOK_ADDIN_REGISTRYKEY}\NotificationType: [Dword 00000000]
    ' {OUTLOOK_ADDIN_REGISTRYKEY}\ShowNotification: [Dword 00000000]
    Public Shared Function GetOutlookCurrentVersionNumber() As String
        Dim registryKey As RegistryKey
        Dim currentVersion As String = String.Empty

        ' Returns an empty string when the CurVer key is absent, and callers treat that as "do
        ' nothing".
        registryKey = Registry.ClassesRoot.OpenSubKey(OUTLOOK_CURRENTVERSION_KEYNAME, False)
        If Not registryKey Is Nothing Then
            'make it match for Office 2013 -> until this version of outlook COM call to reset Addin did work. Maybe because
            'in app.manifest - more investigation is required
            Dim olkVersion As String = registryKey.GetValue(String.Empty).ToString()
            ' Example: "Outlook.Application.16" ends in "16" after the last dot, so the result is
            ' "16.0". With no dot, LastIndexOf returns -1 and the whole string is kept.
            currentVersion = olkVersion.Substring(olkVersion.LastIndexOf(".") + 1) & ".0"
            registryKey.Close()
        End If
        Return currentVersion
    End Function

    Public Shared Sub DeployRegistryForGartaNiaAddinResiliency()
        ' One Try with an empty Catch wraps every step, so any failure silently skips the
        ' remaining steps and earlier writes remain.
        Try
            Dim outLookCurrentVersionNumber As String = GetOutlookCurrentVersionNumber()
            If String.IsNullOrEmpty(outLookCurrentVersionNumber) Then
                Exit Sub
            End If

            'Register Gartania addin in the Resiliency -> no new addin found
            Dim registeryPath_Policies As String = String.Format(GARTANIA_OUTLOOK_ADDIN_REGISTRYKEY_POLICIES, outLookCurrentVersionNumber)
            Dim registerKeyPolicies As RegistryKey = Registry.CurrentUser.CreateSubKey(registeryPath_Policies)
            If Not registerKeyPolicies Is Nothing Then
                ' With RegistryValueKind.String the number 1 is stored as the text "1".
                registerKeyPolicies.SetValue(GARTANIA_ADDIN_NAME, 1, RegistryValueKind.String)
                registerKeyPolicies.Close()
            End If

            'Register Gartania addin in the Resiliency expclitely to the disabled mode, will prevent it from blocking or being disabled
            Dim GartaNia_Reg_AddinDetails As RegistryKey = Registry.CurrentUser.CreateSubKey(GARTANIA_OUTLOOK_ADDIN_REGISTRYKEY)
            If Not GartaNia_Reg_AddinDetails Is Nothing Then
                ' The same value is written under HKEY_LOCAL_MACHINE further down when access
                ' allows.
                GartaNia_Reg_AddinDetails.SetValue(ADDIN_LOADBEHAVIOUR_VALUENAME, 3, RegistryValueKind.DWord) 'Loaded, Load at startup
                GartaNia_Reg_AddinDetails.Close()
            End If

            'Forcing outlook to recheck folder - not others
            Dim registeryPath_Resiliency As String = String.Format(REGISTREYKEY_OUTLOOK_RESILIENCY, outLookCurrentVersionNumber)
            ' Opened only to test that it exists. It is closed before DeleteSubKeyTree removes
            ' every entry stored under Resiliency for this version, not only this add-in's.
            Dim registryKey_Resiliency As RegistryKey = Registry.CurrentUser.OpenSubKey(registeryPath_Resiliency, True)
            If Not registryKey_Resiliency Is Nothing Then
                registryKey_Resiliency.Close()
                Registry.CurrentUser.DeleteSubKeyTree(registeryPath_Resiliency)
                Registry.CurrentUser.Close()
            End If

            Dim registeryPath_DontDisableAddins As String = String.Format(REGISTREYKEY_OUTLOOK_DONTDISABLE_ADDINS, outLookCurrentVersionNumber)
            ' Recreated after the deletion above. Moving the delete below this step would wipe
            ' these entries.
            Dim registryKey_DontDisableAddins As RegistryKey = Registry.CurrentUser.CreateSubKey(registeryPath_DontDisableAddins)
            If Not registryKey_DontDisableAddins Is Nothing Then
                registryKey_DontDisableAddins.SetValue(GARTANIA_ADDIN_NAME, 1, RegistryValueKind.DWord)
                registryKey_DontDisableAddins.Close()
            End If

            Dim registeryPath_NotificationReminderAddinData As String = String.Format(REGISTREYKEY_OUTLOOK_ADDIN_NOTIFICATIONREMINDER, outLookCurrentVersionNumber)
            Dim registryKey_NotificationReminderAddinData As RegistryKey = Registry.CurrentUser.CreateSubKey(registeryPath_NotificationReminderAddinData)
            If Not registryKey_NotificationReminderAddinData Is Nothing Then
                registryKey_NotificationReminderAddinData.SetValue(GARTANIA_ADDIN_NAME & "\dtype", 0, RegistryValueKind.DWord)
                ' The literal is outside the Integer range, so Visual Basic types it as Long,
                ' which matches QWord.
                registryKey_NotificationReminderAddinData.SetValue(GARTANIA_ADDIN_NAME, 2524611661, RegistryValueKind.QWord)
                registryKey_NotificationReminderAddinData.Close()
            End If

            'Enforce that addin is not disabled from Local Machine
            Try
                ' Needs administrator rights. Access and security exceptions are caught here, so a
                ' standard user skips only this step and still reaches the notification values.
                Dim registerKeyLocalMachine As RegistryKey = Registry.LocalMachine.CreateSubKey(GARTANIA_OUTLOOK_ADDIN_REGISTRYKEY)
                If Not registerKeyLocalMachine Is Nothing Then
                    registerKeyLocalMachine.SetValue(ADDIN_LOADBEHAVIOUR_VALUENAME, 3, RegistryValueKind.DWord) 'Loaded, Load at startup
                    registerKeyLocalMachine.Close()
                End If
            Catch localMachineEx As UnauthorizedAccessException
            Catch localMachineSecurityEx As System.Security.SecurityException
            End Try

            ' These two values go on the parent Addins key, not on this add-in's own subkey.
            Dim gartaNiaRegistryKey_NotificationCenter As RegistryKey = Registry.CurrentUser.CreateSubKey(OUTLOOK_ADDIN_REGISTRYKEY)
            If Not gartaNiaRegistryKey_NotificationCenter Is Nothing Then
                gartaNiaRegistryKey_NotificationCenter.SetValue(ADDIN_NOTIFICATIONTYPE_VALUENAME, 0, RegistryValueKind.DWord) 'show notification
                gartaNiaRegistryKey_NotificationCenter.SetValue(ADDIN_SHOWNOTIFICATION_VALUENAME, 0, RegistryValueKind.DWord) 'show notification
                gartaNiaRegistryKey_NotificationCenter.Close()
            End If

        Catch ex As Exception

        End Try
    End Sub

#End Region

    'SWA-1126
    Public Shared Sub DeployRegistryForGartaNiaAddinResiliencyAsync()
        ' A call made while a deployment is running is ignored. Otherwise a new worker replaces
        ' the old one, and WithEvents reattaches the DoWork handler to it on assignment.
        If Not DeployRegistryEntriesBackgroundWorker Is Nothing AndAlso DeployRegistryEntriesBackgroundWorker.IsBusy Then
            Return
        End If
        DeployRegistryEntriesBackgroundWorker = New BackgroundWorker
        DeployRegistryEntriesBackgroundWorker.WorkerReportsProgress = False
        ' Returns at once. There is no completion handler, so the caller gets no result or error.
        DeployRegistryEntriesBackgroundWorker.RunWorkerAsync()
    End Sub

    Private Shared Sub DeployRegistryEntriesBackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles DeployRegistryEntriesBackgroundWorker.DoWork
        ' Runs on a background thread. Only registry work happens here, no UI.
        DeployRegistryForGartaNiaAddinResiliency()
    End Sub

End Class
