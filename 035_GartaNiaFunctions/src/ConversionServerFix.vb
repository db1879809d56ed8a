Imports System.Reflection
Imports GartaNia.Fundamentals
Imports Microsoft.Win32
Imports System.Security.AccessControl
Imports System.Security.Principal

''' <summary>
''' Temporary, until WindowsService installer will be added
''' </summary>
Public Class ConversionServerFix

    ''' <summary>
    ''' Every FixDcom method and the permission-grant method select AppID keys by checking whether
    ''' their default value starts with this text. Changing it hides keys written earlier from all
    ''' of them.
    ''' </summary>
    Public Const GENERATED_KEY_NAME = "WCF_Service generated"
    ''' <summary>
    ''' Operation log
    ''' </summary>
    Private Shared _Log As Log

#Region "COM rights constants"
    ' COM rights constants
    Private Const COM_RIGHTS_EXECUTE = 1
    ''' <summary>
    ''' Each right is a single bit, so rights combine with Or into one access mask (EXECUTE Or
    ''' ACTIVATE_LOCAL = 9).
    ''' </summary>
    Private Const COM_RIGHTS_EXECUTE_LOCAL = 2
    Private Const COM_RIGHTS_EXECUTE_REMOTE = 4
    Private Const COM_RIGHTS_ACTIVATE_LOCAL = 8
    Private Const COM_RIGHTS_ACTIVATE_REMOTE = 16
#End Region

#Region " PUBLIC: PROPERTIES"

    ''' <summary>
    ''' Operation log
    ''' </summary>
    Public Shared ReadOnly Property Log As Log
        Get
            ' The first read creates the Log, and its constructor appends a separator and a
            ' timestamp header to the log file.
            If _Log Is Nothing Then _Log = New Log
            Return _Log
        End Get
    End Property
#End Region

#Region " PUBLIC: METHODS"
    ''' <summary>
    ''' Fixes an COM Permission to own PC for conversion server. The COM Permission is set for the Office automation applications
    ''' </summary>
    Public Shared Sub ConversionServer_UpdateRegistry()

        Log.WriteOperationLog("Updating registry for conversion server started...")

        'Get root CLSID key
        Dim regClsidKey As RegistryKey = ConversionServerFix.GetRootKeyForRegistryUpdate
        ' Nothing only on 64-bit Windows, when Wow6432Node cannot be opened. On 32-bit Windows the
        ' ClassesRoot hive itself is used.
        If regClsidKey Is Nothing Then
            Log.WriteOperationLog("Root key for CLSID is not found")
            Return
        End If

        Log.WriteOperationLog(String.Format("RootKey is {0}", regClsidKey.Name))


        'Get keys for Office automation
        Dim officeAutomationKeysFromCLSID As Dictionary(Of RegistryKey, String)
        Try
            officeAutomationKeysFromCLSID = ConversionServerFix.GetOfficeAutomationKeys(regClsidKey)
        Catch ex As Exception
            Log.WriteOperationLog("Searching office keys found in CLSID failed")
            ' The search failure is logged and then rethrown wrapped, so the caller gets one
            ' message with the cause as InnerException.
            Throw New Exception("Updating registry for conversion server failed", ex)
        End Try

        ' Returning here also skips the DCOM cleanup and the Desktop folder step below.
        If officeAutomationKeysFromCLSID Is Nothing OrElse officeAutomationKeysFromCLSID.Count = 0 Then
            Log.WriteOperationLog("No office keys found in CLSID")
            Return
        End If

        Log.WriteOperationLog(String.Format("{0} office keys found in CLSID:", officeAutomationKeysFromCLSID.Count.ToString))
        For Each key In officeAutomationKeysFromCLSID.Keys
            Log.WriteOperationLog(key.Name & " for " & officeAutomationKeysFromCLSID(key))
        Next

        Log.WriteOperationLog("Getting ApIds started...")

        ' Several CLSID keys can share one AppId. The first key seen keeps its type, and keys come
        ' in Word, Excel, PowerPoint order.
        Dim officeAppIdAndTypes As New Dictionary(Of String, String) 'KEY=AppId, VALUE=DocumentType
        For Each key In officeAutomationKeysFromCLSID.Keys

            ' GetValue returns Nothing when the value is absent, so only a missing AppId gets a
            ' new one.
            Dim appId As Object = key.GetValue("AppId")
            If appId Is Nothing Then

                ' Called before SetValue below, which writes into this CLSID key.
                RegSearch.RegistryKey_AllowUserToEditValue(key)

                ' Braced GUID, 38 characters: 36 from Guid.ToString plus the two braces.
                Dim keyAppId As String = "{" & Guid.NewGuid.ToString & "}"
                Try
                    key.SetValue("AppId", keyAppId)
                    Log.WriteOperationLog(String.Format("AppId {0} created in key {1}", {keyAppId, key.Name}))
                    ' The marker value stores the generated id in the CLSID key, so generated
                    ' AppIds can be told apart from ones found here.
                    key.SetValue(GENERATED_KEY_NAME, GENERATED_KEY_NAME & " Id: " & keyAppId)
                Catch ex As Exception
                    Log.WriteOperationLog("Getting ApIds failed")
                    Throw New Exception("Updating registry for conversion server failed", ex)
                End Try

                ' Keeps Add from throwing if the same AppId is seen twice.
                If Not officeAppIdAndTypes.ContainsKey(keyAppId) Then
                    officeAppIdAndTypes.Add(keyAppId, officeAutomationKeysFromCLSID(key))
                End If
            Else
                If Not officeAppIdAndTypes.ContainsKey(appId.ToString) Then
                    officeAppIdAndTypes.Add(appId.ToString, officeAutomationKeysFromCLSID(key))
                End If
                Log.WriteOperationLog(String.Format("AppId {0} found in key {1}", {appId.ToString, key.Name}))
            End If

        Next

        Log.WriteOperationLog("Updating HKEY_CLASSES_ROOT\AppID\ started...")

        Dim regAppIdKey As RegistryKey
        Try
            ' With writable True, OpenSubKey throws when write access is denied and returns
            ' Nothing when the key is absent. The two cases are handled separately.
            regAppIdKey = regClsidKey.OpenSubKey("AppId", True)
        Catch ex As Exception
            Log.WriteOperationLog("No access to key AppID")
            Throw New Exception("Updating registry for conversion server failed", ex)
        End Try

        ' An absent AppId key returns without a log entry and skips the DCOM and Desktop steps.
        If regAppIdKey Is Nothing Then Return

        Dim allSubkeys() As String = regAppIdKey.GetSubKeyNames
        If allSubkeys Is Nothing Then allSubkeys = {""}

        Dim regAppIdOfFileType As RegistryKey
        For Each appId In officeAppIdAndTypes.Keys

            ' The search ignores letter case, as registry names do, so an existing key is never
            ' given the default value written below.
            If Array.Exists(allSubkeys, Function(s) String.Equals(s, appId, StringComparison.OrdinalIgnoreCase)) Then
                regAppIdOfFileType = regAppIdKey.OpenSubKey(appId, True)
                Log.WriteOperationLog(String.Format("{0} key found in HKEY_CLASSES_ROOT\AppID\", appId))
            Else
                regAppIdOfFileType = regAppIdKey.CreateSubKey(appId, RegistryKeyPermissionCheck.ReadWriteSubTree)
                Log.WriteOperationLog(String.Format("{0} key created in HKEY_CLASSES_ROOT\AppID\", appId))
                ' Only keys created here get this default value, for example "WCF_Service
                ' generated for Word Id: {...}". Keys that already existed are skipped by the
                ' later FixDcom methods.
                regAppIdOfFileType.SetValue(Nothing, GENERATED_KEY_NAME & " for " & officeAppIdAndTypes(appId) & " Id: " & appId)
            End If

            ' Replaces LaunchPermission and AccessPermission on both found and created keys.
            ConversionServerFix.RunAsKey_SetDefaultLaunchAccessPermissions(regAppIdOfFileType)
        Next

        Dim errorMessage As String = String.Empty
        ' Errors come back through errorMessage and are not thrown, so the Desktop folder step
        ' still runs.
        ConversionServer_FixDcom(errorMessage)
        If Not String.IsNullOrEmpty(errorMessage) Then Log.WriteOperationLog(errorMessage)

        Log.WriteOperationLog("Updating registry for conversion server completed")

        Log.WriteOperationLog("Creating Desktop folder for conversion server started")
        errorMessage = ConversionServerFix.SubConversionServer_CreateDesktopFolder
        If Not String.IsNullOrEmpty(errorMessage) Then Log.WriteOperationLog(errorMessage)
        Log.WriteOperationLog("Creating Desktop folder for conversion server completed")

    End Sub

    ''' <summary>
    ''' Walks through CLassesRoot or Wow6432Node registry and removes the RunAs value from the generated DCOM keys
    ''' </summary>
    ''' <param name="errorMessage">Error message if any</param>
    ''' <remarks></remarks>
    Public Shared Sub ConversionServer_FixDcom(ByRef errorMessage As String)

        errorMessage = String.Empty

        Dim regClsidKey As RegistryKey
        ' Same root choice as GetRootKeyForRegistryUpdate. The root is opened read-only, and the
        ' AppId subkey is opened writable on its own.
        If OSInfo.IsRunningOnWin64 Then
            regClsidKey = Registry.ClassesRoot.OpenSubKey("Wow6432Node")
        Else
            regClsidKey = Registry.ClassesRoot
        End If

        If regClsidKey Is Nothing Then
            errorMessage = "Root key for CLSID is not found"
            Return
        End If

        Dim regAppIdKey As RegistryKey
        Try
            regAppIdKey = regClsidKey.OpenSubKey("AppId", True)
        Catch ex As Exception
            errorMessage = "Updating registry for conversion server failed" & vbCrLf & ex.ToString
            Return
        End Try

        If regAppIdKey Is Nothing Then Return

        Dim allSubkeys() As String = regAppIdKey.GetSubKeyNames
        If allSubkeys Is Nothing Then allSubkeys = {""}

        Dim regAppIdOfFileType As RegistryKey
        For Each appId In allSubkeys

            ' A subkey that cannot be opened gives Nothing, and GetDcomName turns that into "", so
            ' the key is skipped.
            Dim appName As String = ConversionServerFix.GetDcomName(regAppIdKey.OpenSubKey(appId))
            If Not String.IsNullOrEmpty(appName) AndAlso appName.StartsWith(GENERATED_KEY_NAME) Then
                Try
                    regAppIdOfFileType = regAppIdKey.OpenSubKey(appId, True)
                    ' Passing False means no exception when RunAs is absent.
                    regAppIdOfFileType.DeleteValue("RunAs", False)
                Catch ex As Exception
                    ' The loop continues after a failure. Each failure overwrites errorMessage, so
                    ' only the last one is reported.
                    errorMessage = "Updating registry key " & appId & " failed:" & vbCrLf & ex.ToString
                Finally
                    If regAppIdOfFileType IsNot Nothing Then regAppIdOfFileType.Close()
                End Try
            End If
        Next

    End Sub

    ''' <summary>
    ''' Walks through CLassesRoot or Wow6432Node registry and fixes DCOM permissions. Interactive User account is added instead of user account
    ''' </summary>
    ''' <param name="errorMessage">Error message if any</param>
    ''' <remarks></remarks>
    Public Shared Sub ConversionServer_FixDcomToInteractiveUser(ByRef errorMessage As String)
        ' "Interactive User" as RunAs makes COM start the server in the session of the logged-on
        ' user.
        ConversionServer_FixDcomToRunAsUser("Interactive User", errorMessage)
    End Sub

    ''' <summary>
    ''' Walks through CLassesRoot or Wow6432Node registry and fixes DCOM permissions. Changes default user account to userAccount
    ''' </summary>
    ''' <param name="userAccount">Target user account</param>
    ''' <param name="errorMessage">Error message if any</param>
    ''' <remarks></remarks>
    Public Shared Sub ConversionServer_FixDcomToRunAsUser(userAccount As String, ByRef errorMessage As String)

        errorMessage = String.Empty

        Dim regClsidKey As RegistryKey
        If OSInfo.IsRunningOnWin64 Then
            regClsidKey = Registry.ClassesRoot.OpenSubKey("Wow6432Node")
        Else
            regClsidKey = Registry.ClassesRoot
        End If

        If regClsidKey Is Nothing Then
            errorMessage = "Root key for CLSID is not found"
            Return
        End If

        Dim regAppIdKey As RegistryKey
        Try
            regAppIdKey = regClsidKey.OpenSubKey("AppId", True)
        Catch ex As Exception
            errorMessage = "Updating registry for conversion server failed" & vbCrLf & ex.ToString
            Return
        End Try

        If regAppIdKey Is Nothing Then Return

        Dim allSubkeys() As String = regAppIdKey.GetSubKeyNames
        If allSubkeys Is Nothing Then allSubkeys = {""}

        Dim regAppIdOfFileType As RegistryKey
        For Each appId In allSubkeys

            Dim appName As String = ConversionServerFix.GetDcomName(regAppIdKey.OpenSubKey(appId))
            If Not String.IsNullOrEmpty(appName) AndAlso appName.StartsWith(GENERATED_KEY_NAME) Then
                Try
                    regAppIdOfFileType = regAppIdKey.OpenSubKey(appId, True)
                    ' Overwrites any existing RunAs on the generated keys only.
                    regAppIdOfFileType.SetValue("RunAs", userAccount)
                Catch ex As Exception
                    errorMessage = "Updating registry key " & appId & " failed:" & vbCrLf & ex.ToString
                Finally
                    If regAppIdOfFileType IsNot Nothing Then regAppIdOfFileType.Close()
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Update HKEY_LOCAL_MACHINE\System\CurrentControlSet\Control\Session Manager\SubSystems on server
    ''' </summary>
    ''' <param name="errorMessage">Error message if any</param>
    ''' <remarks></remarks>
    Public Shared Function ConversionServer_UpdateSubSystemsKey(ByRef errorMessage As String) As String

        errorMessage = String.Empty
        Dim windowsKeyName As String = "Windows"
        ' Replaces the whole Windows value. The old text is saved to a file first.
        Dim windowsKeyValueNew As String = "%SystemRoot%\system32\csrss.exe ObjectDirectory=\Windows SharedSection=1024,3072,512 Windows=On SubSystemType=Windows ServerDll=basesrv,1 ServerDll=winsrv:UserServerDllInitialization,3 ServerDll=winsrv:ConServerDllInitialization,2 ProfileControl=Off MaxRequestThreads=16"


        Dim regKey As RegistryKey = ConversionServerFix.GetSubSystemsKey
        If regKey Is Nothing Then
            errorMessage = "Unable to open key HKEY_LOCAL_MACHINE\System\CurrentControlSet\Control\Session Manager\SubSystems"
            Return String.Empty
        Else
            Try
                'bakup old values
                Dim backupPath As String = ConversionServerFix.BacupRegistryValue(regKey.GetValue(windowsKeyName).ToString)
                ' The write happens only after a backup file exists, so the old value can be
                ' restored from it.
                If Not String.IsNullOrEmpty(backupPath) Then
                    regKey.SetValue(windowsKeyName, windowsKeyValueNew)
                    regKey.Close()
                    Return "Registry key HKEY_LOCAL_MACHINE\System\CurrentControlSet\Control\Session Manager\SubSystems was updated." &
                        "Old value was saved to the " & backupPath & "."
                Else
                    errorMessage = "Unable to bakup old registry key"
                    Return String.Empty
                End If

            Catch ex As Exception
                ' Any exception returns an empty string with errorMessage still empty, so the
                ' caller sees neither a result nor an error.
                Return String.Empty
            Finally
                regKey.Close()
            End Try
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Creates folder C:\WINDOWS\system32\config\systemprofile for the conversion server
    ''' </summary>
    Public Shared Function SubConversionServer_CreateDesktopFolder() As String

        Dim ret As String = String.Empty

        ' This is the system account profile. The system32 path serves 64-bit processes, and
        ' SysWOW64 serves 32-bit processes on 64-bit Windows.
        If File.FolderExists("C:\WINDOWS\system32\config\systemprofile") Then
            If File.CheckExistsOrCreateFolder("C:\WINDOWS\system32\config\systemprofile\Desktop") Then
                ret = "Folder C:\WINDOWS\system32\config\systemprofile\Desktop was created."
            Else
                ret = "Unable to create folder C:\WINDOWS\system32\config\systemprofile\Desktop."
            End If
        End If

        ' If only this folder exists, ret starts with a line break.
        If File.FolderExists("C:\WINDOWS\SysWOW64\config\systemprofile") Then
            If File.CheckExistsOrCreateFolder("C:\WINDOWS\SysWOW64\config\systemprofile\Desktop") Then
                ret &= vbCrLf & "Folder C:\WINDOWS\SysWOW64\config\systemprofile\Desktop was created."
            Else
                ret &= vbCrLf & "Unable to create folder C:\WINDOWS\SysWOW64\config\systemprofile\Desktop."
            End If
        End If

        ' Reached only when neither systemprofile folder exists.
        If String.IsNullOrEmpty(ret) Then ret = "Unable to create Desktop folder."
        Return ret

    End Function

    ''' <summary>
    ''' Clean registry
    ''' </summary>
    Public Shared Sub ConversionServer_CleanRegistry()

        Dim regClsidKey As RegistryKey
        If OSInfo.IsRunningOnWin64 Then
            regClsidKey = Registry.ClassesRoot.OpenSubKey("Wow6432Node")
        Else
            regClsidKey = Registry.ClassesRoot
        End If

        If regClsidKey Is Nothing Then
            Return
        End If

        'Get keys for Office automation
        Dim officeKeysFromCLSID As List(Of RegistryKey)
        Try
            ' Any search failure ends the cleanup silently, with no log entry.
            officeKeysFromCLSID = RegSearch.GetOfficeAutomationKeys(regClsidKey)
        Catch ex As Exception
            Return
        End Try

        'AppId
        Dim officeAppIds As New List(Of String)
        ' AppIds are collected before the values are deleted. After the deletion there is nothing
        ' left to read.
        For Each officeKey As RegistryKey In officeKeysFromCLSID
            Dim officeAppId As Object = officeKey.GetValue("AppId")
            ' Only an AppId whose marker value was written for it by UpdateRegistry is removed.
            Dim generatedMarker As Object = officeKey.GetValue(GENERATED_KEY_NAME)
            If officeAppId Is Nothing OrElse generatedMarker Is Nothing OrElse generatedMarker.ToString <> GENERATED_KEY_NAME & " Id: " & officeAppId.ToString Then Continue For
            officeAppIds.Add(officeAppId.ToString)
            ' False means an absent value does not throw.
            officeKey.DeleteValue("AppId", False)
        Next

        Dim regAppIdKey As RegistryKey
        Try
            regAppIdKey = regClsidKey.OpenSubKey("AppId", True)
        Catch ex As Exception
            Return
        End Try

        If regAppIdKey Is Nothing Then Return

        Dim allSubkeys() As String = regAppIdKey.GetSubKeyNames
        If allSubkeys Is Nothing Then allSubkeys = {""}

        For Each appId In officeAppIds
            ' DeleteSubKey with False ignores a missing key but throws if the key still has
            ' subkeys.
            If Array.IndexOf(allSubkeys, appId) >= 0 Then regAppIdKey.DeleteSubKey(appId, False)
        Next

    End Sub

    ''' <summary>
    ''' Walks through CLassesRoot or Wow6432Node registry and fixes DCOM permissions. LaunchPermission for this location has already been set to a positive value. However, if it is set to custom, reset it to default.
    ''' </summary>
    ''' <param name="errorMessage">Error message if any</param>
    ''' <remarks></remarks>
    Public Shared Sub ConversionServer_FixDcomToDefaultPermisssions(ByRef errorMessage As String)

        errorMessage = String.Empty

        Dim regClsidKey As RegistryKey
        If OSInfo.IsRunningOnWin64 Then
            regClsidKey = Registry.ClassesRoot.OpenSubKey("Wow6432Node")
        Else
            regClsidKey = Registry.ClassesRoot
        End If

        If regClsidKey Is Nothing Then
            errorMessage = "Root key for CLSID is not found"
            Return
        End If

        Dim regAppIdKey As RegistryKey
        Try
            regAppIdKey = regClsidKey.OpenSubKey("AppId", True)
        Catch ex As Exception
            errorMessage = "Updating registry for conversion server failed" & vbCrLf & ex.ToString
            Return
        End Try

        If regAppIdKey Is Nothing Then Return

        Dim allSubkeys() As String = regAppIdKey.GetSubKeyNames
        If allSubkeys Is Nothing Then allSubkeys = {""}

        Dim regAppIdOfFileType As RegistryKey
        For Each appId In allSubkeys

            Dim appName As String = ConversionServerFix.GetDcomName(regAppIdKey.OpenSubKey(appId))
            If Not String.IsNullOrEmpty(appName) AndAlso appName.StartsWith(GENERATED_KEY_NAME) Then
                Try
                    regAppIdOfFileType = regAppIdKey.OpenSubKey(appId, True)
                    ' The fixed permission bytes replace any custom permissions on generated keys.
                    ConversionServerFix.RunAsKey_SetDefaultLaunchAccessPermissions(regAppIdOfFileType)
                Catch ex As Exception
                    errorMessage = "Updating registry key " & appId & " failed:" & vbCrLf & ex.ToString
                Finally
                    If regAppIdOfFileType IsNot Nothing Then regAppIdOfFileType.Close()
                End Try
            End If
        Next

    End Sub

    ''' <summary>
    ''' Update LaunchPermission or AccessPermission that handle for launch and access right. Adding custom execute permission for the "user account".
    ''' </summary>
    ''' <param name="userAccount">Target user account</param>
    ''' <param name="errorMessage">Error message if any</param>
    ''' <remarks></remarks>
    Public Shared Sub ConversionServer_DcomGrantPermisssionsToUser(userAccount As String, ByRef errorMessage As String)

        errorMessage = String.Empty

        Dim regClsidKey As RegistryKey
        If OSInfo.IsRunningOnWin64 Then
            regClsidKey = Registry.ClassesRoot.OpenSubKey("Wow6432Node")
        Else
            regClsidKey = Registry.ClassesRoot
        End If

        If regClsidKey Is Nothing Then
            errorMessage = "Root key for CLSID is not found"
            Return
        End If

        Dim regAppIdKey As RegistryKey
        Try
            regAppIdKey = regClsidKey.OpenSubKey("AppId", True)
        Catch ex As Exception
            errorMessage = "Updating registry for conversion server failed" & vbCrLf & ex.ToString
            Return
        End Try

        If regAppIdKey Is Nothing Then Return

        Dim allSubkeys() As String = regAppIdKey.GetSubKeyNames
        If allSubkeys Is Nothing Then allSubkeys = {""}

        Dim regAppIdOfFileType As RegistryKey
        For Each appId In allSubkeys

            Dim appName As String = ConversionServerFix.GetDcomName(regAppIdKey.OpenSubKey(appId))
            If Not String.IsNullOrEmpty(appName) AndAlso appName.StartsWith(GENERATED_KEY_NAME) Then
                Try
                    regAppIdOfFileType = regAppIdKey.OpenSubKey(appId, True)
                    ' Merges an execute ACE into the existing permissions and does not replace
                    ' them.
                    ConversionServerFix.DcomGrantPermisssionsToUser(regAppIdOfFileType, userAccount)
                Catch ex As Exception
                    errorMessage = "Updating registry key " & appId & " failed:" & vbCrLf & ex.ToString
                Finally
                    If regAppIdOfFileType IsNot Nothing Then regAppIdOfFileType.Close()
                End Try
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the HKEY_LOCAL_MACHINE\System\CurrentControlSet\Control\Session Manager\SubSystems key opened for writing
    ''' </summary>
    Public Shared Function GetSubSystemsKey() As RegistryKey
        Dim regAddressConversionServerFix As String = "SYSTEM\\CurrentControlSet\\Control\\Session Manager\\SubSystems"

        Dim regKey As RegistryKey
        Try
            ' Denied access and a missing key both end up as Nothing for the caller.
            regKey = Registry.LocalMachine.OpenSubKey(regAddressConversionServerFix, True)
        Catch ex As Exception
            regKey = Nothing
        End Try

        Return regKey
    End Function

    ''' <summary>
    ''' Creates backup file and writes value there
    ''' </summary>
    ''' <param name="value">Value to be backuped</param>
    ''' <returns>Path to the backup file</returns>
    ''' <remarks></remarks>
    Private Shared Function BacupRegistryValue(value As String) As String

        ' A new GUID name per call, so a backup never overwrites an earlier one. Files go next to
        ' the running assembly.
        Dim backupFilename As String = Guid.NewGuid.ToString & ".txt"
        Dim backupPath As String = IO.Path.Combine(IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location), backupFilename)
        Try
            IO.File.WriteAllText(backupPath, value)
        Catch ex As Exception
            ' A partly written file is removed, and the empty path tells the caller the backup
            ' failed.
            File.DeleteFile(backupPath, "")
            backupPath = ""
        End Try
        Return backupPath
    End Function

    ''' <summary>
    ''' If OS(x64) ?  HKEY_CLASSES_ROOT\Wow6432Node\CLSID : HKEY_CLASSES_ROOT\CLSID
    ''' </summary>
    Public Shared Function GetRootKeyForRegistryUpdate() As RegistryKey

        Dim rootKey As RegistryKey
        ' Returns the hive root, not its CLSID subkey. Callers open AppId directly below it. The
        ' root is opened read-only.
        If OSInfo.IsRunningOnWin64 Then
            rootKey = Registry.ClassesRoot.OpenSubKey("Wow6432Node")
        Else
            rootKey = Registry.ClassesRoot
        End If

        Return rootKey
    End Function

    ''' <summary>
    ''' Gets keys
    '''  (Office 11.0 Object Library\EXCEL.APPLICATION.11);
    '''  (Microsoft Word 12.0 Object Library\WORD.APPLICATION.12); 
    '''  (Microsoft PowerPoint 14.0 Object Library\POWERPOINT.APPLICATION.14)
    ''' in CLSID\
    ''' </summary>
    ''' <param name="rootKey">CLSID or CLSID\Wow6432Node key</param>
    Public Shared Function GetOfficeAutomationKeys(rootKey As RegistryKey) As Dictionary(Of RegistryKey, String) 'KEY=Registry of key, VALUE=Type of office keys

        ' Add throws on a duplicate key. UpdateRegistry catches that and reports the Office key
        ' search as failed.
        Dim keys As New Dictionary(Of RegistryKey, String)

        ' The Word, Excel, PowerPoint order decides which type is kept when keys share an AppId.
        Dim wordKeys = RegSearch.GetWordAutomationKeys(rootKey)
        If wordKeys IsNot Nothing AndAlso wordKeys.Count > 0 Then
            For Each wKey In wordKeys
                keys.Add(wKey, "Word")
            Next
        End If

        Dim excelKeys As List(Of RegistryKey) = RegSearch.GetExcelAutomationKeys(rootKey)
        If excelKeys IsNot Nothing AndAlso excelKeys.Count > 0 Then
            For Each eKey In excelKeys
                keys.Add(eKey, "Excel")
            Next
        End If

        Dim powerPointKeys As List(Of RegistryKey) = RegSearch.GetPowerPointAutomationKeys(rootKey)
        If powerPointKeys IsNot Nothing AndAlso powerPointKeys.Count > 0 Then
            For Each pKey In powerPointKeys
                keys.Add(pKey, "PowerPoint")
            Next
        End If

        Return keys
    End Function

    ''' <summary>
    ''' Sets the default LaunchPermission and AccessPermission values on the Windows registy key
    ''' </summary>
    ''' <param name="runAsKey">key to fix</param>
    ''' <remarks></remarks>
    Public Shared Sub RunAsKey_SetDefaultLaunchAccessPermissions(runAsKey As RegistryKey)
        ' Callers pass OpenSubKey results, which can be Nothing.
        If runAsKey Is Nothing Then Return

        ' The same bytes go to both values and overwrite existing data. Nothing is merged, unlike
        ' EditOrCreateACE.
        Dim keyValue As Byte() = { _
            &H1, &H0, &H4, &H80 _
            , &H70, &H0, &H0, &H0 _
            , &H8C, &H0, &H0, &H0 _
            , &H0, &H0, &H0, &H0 _
            , &H14, &H0, &H0, &H0 _
            , &H2, &H0, &H5C, &H0 _
            , &H4, &H0, &H0, &H0 _
            , &H0, &H0, &H18, &H0 _
            , &H1F, &H0, &H0, &H0 _
            , &H1, &H2, &H0, &H0 _
            , &H0, &H0, &H0, &H5 _
            , &H20, &H0, &H0, &H0 _
            , &H20, &H2, &H0, &H0 _
            , &H0, &H0, &H14, &H0 _
            , &H1F, &H0, &H0, &H0 _
            , &H1, &H1, &H0, &H0 _
            , &H0, &H0, &H0, &H5 _
            , &H4, &H0, &H0, &H0 _
            , &H0, &H0, &H14, &H0 _
            , &H1F, &H0, &H0, &H0 _
            , &H1, &H1, &H0, &H0 _
            , &H0, &H0, &H0, &H5 _
            , &H14, &H0, &H0, &H0 _
            , &H0, &H0, &H14, &H0 _
            , &H1F, &H0, &H0, &H0 _
            , &H1, &H1, &H0, &H0 _
            , &H0, &H0, &H0, &H5 _
            , &H12, &H0, &H0, &H0 _
            , &H1, &H5, &H0, &H0 _
            , &H0, &H0, &H0, &H5 _
            , &H15, &H0, &H0, &H0 _
            , &HA0, &H5F, &H84, &H1F _
            , &H5E, &H2E, &H6B, &H49 _
            , &HCE, &H12, &H3, &H3 _
            , &HF4, &H1, &H0, &H0 _
            , &H1, &H5, &H0, &H0 _
            , &H0, &H0, &H0, &H5 _
            , &H15, &H0, &H0, &H0 _
            , &HA0, &H5F, &H84, &H1F _
            , &H5E, &H2E, &H6B, &H49 _
            , &HCE, &H12, &H3, &H3 _
            , &HF4, &H1, &H0, &H0}

        runAsKey.SetValue("LaunchPermission", keyValue, RegistryValueKind.Binary)
        runAsKey.SetValue("AccessPermission", keyValue, RegistryValueKind.Binary)

    End Sub

    ''' <summary>
    ''' Gets a product name from the Windows registy key
    ''' </summary>
    ''' <param name="runAsKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetDcomName(runAsKey As RegistryKey) As String
        Try
            ' Nothing reads the key's default value. Any failure, including a Nothing key or a
            ' failed conversion, returns "".
            Dim name As Object = runAsKey.GetValue(Nothing)
            If Not name Is Nothing Then
                Return CStr(name)
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        Finally
            If runAsKey IsNot Nothing Then runAsKey.Close()
        End Try
    End Function

    ''' <summary>
    ''' Adding custom execute permission for the "user account".
    ''' </summary>
    ''' <param name="runAsKey">key to fix</param>
    ''' <param name="userAccount">Name of the user account to grant permissions to.</param>
    ''' <remarks></remarks>
    Private Shared Sub DcomGrantPermisssionsToUser(runAsKey As RegistryKey, userAccount As String)

        ' Only the execute bit is added, and the same mask goes to both values.
        Dim comRights As Integer = COM_RIGHTS_EXECUTE

        ' The key is reopened by its full name, for example "HKEY_CLASSES_ROOT\AppId\{...}", which
        ' Registry.GetValue and SetValue accept.
        EditOrCreateACE(runAsKey.Name, "LaunchPermission", userAccount, comRights)
        EditOrCreateACE(runAsKey.Name, "AccessPermission", userAccount, comRights)
    End Sub


    ' Utility method to edit or create an ACE with the specific
    ' security identifier and access permissions.
    Private Shared Sub EditOrCreateACE(
       keyname As String, _
       valuename As String, _
       accountname As String, _
       mask As Integer)

        Dim valuedata As Byte()
        ' A missing value returns the empty default array. A value that is not binary makes
        ' DirectCast throw InvalidCastException.
        valuedata = DirectCast(Registry.GetValue(keyname, valuename, New Byte() {}), Byte())

        ' If the registry value doesn't exist, create a
        ' generic security descriptor that can be used to edit
        ' the registry value.
        Dim outputSD As RawSecurityDescriptor

        ' Otherwise instantiate our editable version of
        ' the security descriptor.
        If valuedata.Length > 0 Then
            outputSD = New RawSecurityDescriptor(valuedata, 0)
        Else
            outputSD = InitializeEmptySecurityDescriptor()
        End If

        ' Retrieve the DACL from the security descriptor
        Dim acl As RawAcl
        acl = outputSD.DiscretionaryAcl

        ' Look for an ACE with the specified security ID and
        ' ACE type. Track the index in order to possibly
        ' replace the existing ACE.
        Dim aceIndex As Integer = 0
        Dim ace As CommonAce = Nothing
        Dim accountSid As SecurityIdentifier = TryCast(New NTAccount(accountname).Translate(GetType(SecurityIdentifier)), SecurityIdentifier)
        Dim ace1 As GenericAce
        For Each ace1 In acl
            ' Deny ACEs are never edited or matched.
            If ace1.AceType <> AceType.AccessAllowed Then
                ' Skip if ace is not the type we want
                Continue For
            End If

            Dim ace_tmp As CommonAce = TryCast(ace1, CommonAce)
            ' ACEs are matched by security identifier, so only the requested account matches.
            ' The last matching ACE wins.
            If ace_tmp.SecurityIdentifier = accountSid Then
                ace = ace_tmp
            End If
            aceIndex += 1
        Next

        ' If the desired ACE is not found, create
        ' it and put it in the DACL.
        If ace Is Nothing Then

            ' Convert the friendly account name into a security identifier
            Dim securityID As SecurityIdentifier = TryCast(New NTAccount(accountname).Translate(GetType(SecurityIdentifier)), SecurityIdentifier)

            ' Create the new common ace with the input access mask and security id
            Dim newAce As New CommonAce(AceFlags.None, AceQualifier.AccessAllowed, mask, securityID, False, Nothing)

            ' Insert the common ace into the DACL at the end.
            acl.InsertAce(acl.Count, newAce)

            ' If the desired ACE is found, just add the mask
            ' to the existing ACE.
        Else
            ' Or keeps existing bits: mask 1 on an ACE with mask 2 gives 3, and on an ACE with
            ' mask 3 it stays 3.
            ace.AccessMask = ace.AccessMask Or mask
        End If

        ' Now write the DACL back to the registry
        Dim newVd As Byte() = New Byte(outputSD.BinaryLength - 1) {}
        ' The buffer is sized to BinaryLength, so the whole descriptor fits exactly.
        outputSD.GetBinaryForm(newVd, 0)
        ' A Byte() value is written as REG_BINARY.
        Registry.SetValue(keyname, valuename, newVd)

    End Sub


    ' Utility method for creating a security descriptor object.
    Private Shared Function InitializeEmptySecurityDescriptor() As RawSecurityDescriptor

        ' Create a SecurityIdentifier object for the well known SY
        ' (Local System) account.
        Dim secIdentifier As New SecurityIdentifier(WellKnownSidType.LocalSystemSid, Nothing)

        ' Create a new security descriptor that specifies a DACL,
        ' with Local System as owner and group.
        Dim outputSD As New RawSecurityDescriptor(ControlFlags.DiscretionaryAclPresent, secIdentifier, secIdentifier, Nothing, _
             New RawAcl(GenericAcl.AclRevision, 1))

        ' The DACL starts empty, so it grants nothing until EditOrCreateACE inserts an ACE.
        Return outputSD
    End Function

#End Region
End Class
