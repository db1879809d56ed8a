Imports System.Security.AccessControl
Imports Microsoft.Win32

''' <summary>
''' Searches walk the registry depth-first and return the first match. Errors on a key are
''' swallowed and give an empty result for that branch instead of an exception.
''' </summary>
Public Class RegSearch

    Public Shared Function GetSQLBinPath() As String
        ' The recursive searches append each child name directly to this path, so the base
        ' path ends with a separator.
        Dim BasisPath As String = "SOFTWARE\\"


        'SOFTWARE\Microsoft\Microsoft SQL Server\80\Tools Directory
        'SOFTWARE\Microsoft\Microsoft SQL Server\100\Tools\ClientSetup\SQLBinRoot --> MSSQL10.MSSQLSERVER\MSSQL\Binn
        Dim BinNameValue As String = "SQLBinRoot"
        Dim NameToFind As String = "SQLPath"
        Dim TextToFind As String = "MSSQL\Binn"
        Dim ValueToFind As String = "MSSQ"

        ' First looks for a SQLBinRoot value containing MSSQL\Binn. Otherwise it takes a
        ' SQLPath value containing MSSQ, which names the folder above Binn, so \Binn is
        ' appended. Returns empty when neither is found.
        Dim foundString As String = SearchByNameAndText(BasisPath, BinNameValue, TextToFind)

        If foundString = String.Empty Then
            foundString = SearchByNameAndText(BasisPath, NameToFind, ValueToFind)
            If foundString <> String.Empty Then
                foundString = foundString + "\Binn"
            End If
        End If


        Return foundString

    End Function

    Public Shared Function GetSQLAssemblyPath() As String

        Dim BasisPath As String = "SOFTWARE\\"
        Dim assemblyName = "Microsoft.SqlServer.Smo.dll"
        Dim KeyToFind = "SQL Server Assemblies"

        ' The first value of the first key whose full name contains SQL Server Assemblies is
        ' taken as the folder of the SMO assembly. An empty result adds no file name.
        Dim foundString As String = SearchDataByKeyName(BasisPath, KeyToFind)
        If foundString <> String.Empty Then
            foundString = System.IO.Path.Combine(foundString, assemblyName)
        End If

        Return foundString

    End Function

    '' <summary>  Suche nach einem Programmpfad anhand einer Registry Id und eines Values  </summary>
    ''' <param name="serviceName">Name des Services wie er in der Registry steht</param>
    ''' <returns>Wenn der Key gefunden wurde, den Ordner, in der der Key zu finden ist </returns>
    Public Shared Function GetServicePath(serviceName As String) As String
        Dim BasisPath As String = "SYSTEM\\CurrentControlSet\\Services" + "\\" + serviceName
        Dim BinNameValue As String = "ImagePath"

        ' Trims spaces, then surrounding double quotes, then spaces again, e.g. `
        ' "C:\Svc\svc.exe" ` becomes C:\Svc\svc.exe.
        Return SearchByName(BasisPath, BinNameValue).Trim.Trim(Chr(34)).Trim

    End Function

    ''' <summary>
    ''' Sucht nach den Office Automation Keys (Excel, Powerpoint oder Word)
    ''' </summary>
    Public Shared Function GetOfficeAutomationKeys(rootKey As RegistryKey) As List(Of RegistryKey)
        ' Word, Excel and PowerPoint hits are appended in that order. Each search fills its
        ' own list, so the result is not checked for duplicates across them. The keys are left
        ' open.
        Dim keysToClean As New List(Of RegistryKey)
        keysToClean.AddRange(GetWordAutomationKeys(rootKey))
        keysToClean.AddRange(GetExcelAutomationKeys(rootKey))
        keysToClean.AddRange(GetPowerPointAutomationKeys(rootKey))
        Return keysToClean
    End Function

    ''' <summary>
    ''' Sucht nach den Word Automation Keys
    ''' </summary>
    Public Shared Function GetWordAutomationKeys(rootKey As RegistryKey) As List(Of RegistryKey)
        Dim keysToClean As New List(Of RegistryKey)
        Dim searchValue As String = "WINWORD.EXE /Automation"
        ' rootKey needs a CLSID subkey. If it is missing, OpenSubKey gives Nothing and the
        ' search returns an empty list.
        rootKey = rootKey.OpenSubKey("CLSID")
        ' Word uses the subkey variant with substring matching. A child key whose data
        ' contains the command line adds its parent, e.g. a match in CLSID\{x}\LocalServer32
        ' adds CLSID\{x}.
        SearchSubKeysByValue(rootKey, searchValue, False, keysToClean)
        If rootKey IsNot Nothing AndAlso Not keysToClean.Contains(rootKey) Then rootKey.Close()
        Return keysToClean
    End Function

    ''' <summary>
    ''' Sucht nach den Excel Automation Keys
    ''' </summary>
    Public Shared Function GetExcelAutomationKeys(rootKey As RegistryKey) As List(Of RegistryKey)
        Dim keysToClean As New List(Of RegistryKey)
        Dim searchValue As String = "Microsoft Excel Application"
        rootKey = rootKey.OpenSubKey("CLSID")
        ' Excel requires the data to equal the search string exactly, and the key holding that
        ' value is collected itself.
        SearchKeysByValue(rootKey, searchValue, True, keysToClean)
        If rootKey IsNot Nothing AndAlso Not keysToClean.Contains(rootKey) Then rootKey.Close()
        Return keysToClean
    End Function

    ''' <summary>
    ''' Sucht nach den PowerPoint Automation Keys
    ''' </summary>
    Public Shared Function GetPowerPointAutomationKeys(rootKey As RegistryKey) As List(Of RegistryKey)
        Dim keysToClean As New List(Of RegistryKey)
        Dim searchValue As String = "PowerPoint Slide"
        Dim searchValue2 As String = "Microsoft PowerPoint"
        rootKey = rootKey.OpenSubKey("CLSID")
        ' Both PowerPoint strings use substring matching and are collected into the same list
        ' in two separate passes.
        SearchKeysByValue(rootKey, searchValue, False, keysToClean)
        SearchKeysByValue(rootKey, searchValue2, False, keysToClean)
        If rootKey IsNot Nothing AndAlso Not keysToClean.Contains(rootKey) Then rootKey.Close()
        Return keysToClean
    End Function

    ''' <summary>
    ''' Liefert den Account eines Services
    ''' </summary>
    ''' <param name="serviceName">Name des Services</param>
    Public Shared Function GetServiceAccount(serviceName As String) As String
        Dim BasisPath As String = "SYSTEM\\CurrentControlSet\\Services" + "\\" + serviceName
        Dim BinNameValue As String = "ObjectName"
        ' ObjectName holds the service's logon account. Quotes and surrounding spaces are
        ' removed as for ImagePath.
        Return SearchByName(BasisPath, BinNameValue).Trim.Trim(Chr(34)).Trim
    End Function

    '' <summary>  Suche nach einem Programmpfad anhand einer Registry Id und eines Values  </summary>
    ''' <returns>Wenn der Key gefunden wurde, den Ordner, in der der Key zu finden ist </returns>
    Public Shared Function SearchByName(ByVal Path As String, ByVal SearchStr As String) As String


        Dim SubString As String = String.Empty
        Dim regkey As Microsoft.Win32.RegistryKey = Nothing

        Try

            ' Opened read-only under HKEY_LOCAL_MACHINE. The values of this key are checked
            ' before any subkey, and the first non-null value with exactly this name wins.
            regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Path, False)

            If regkey Is Nothing Then
                Return String.Empty  ' Pfad nicht gefunden
            End If

            For Each Valuename As String In regkey.GetValueNames

                Try
                    If Valuename = SearchStr Then
                        Dim Value As Object = regkey.GetValue(Valuename)
                        If Value IsNot Nothing Then
                            Return Value.ToString
                        End If
                    End If

                Catch
                    'auch wenn bei den Values keine exe in dem Pfad liegt, keine Fehlermeldung liefern
                End Try

            Next

            If regkey.SubKeyCount > 0 Then 'Wenn sich nichts zum Regkey_Name ergeben hat, dann in den Subkeys weitersuchen

                For Each SubKeyName As String In regkey.GetSubKeyNames()

                    ' The child path is Path + name + "\\", so Path has to end with a
                    ' separator for children to be reached.
                    SubString = SearchByName(Path + SubKeyName + "\\", SearchStr)

                    If SubString <> String.Empty Then
                        Return SubString
                    End If

                Next

            End If
        Catch ex As Exception
            ' A failure on this key drops only this branch. The calling level goes on with the
            ' next sibling.
            Return String.Empty
        Finally
            ' Runs on every path, including the early returns inside the loops, so each opened
            ' key is closed.
            If regkey IsNot Nothing Then regkey.Close()
        End Try

        Return SubString 'Wenn nichts gefunden wurde 
    End Function

    ''' <summary>  Suche nach einem Programmpfad anhand einer Registry Id und eines Values  </summary>
    ''' <returns>Wenn der Key gefunden wurde, den Ordner, in der der Key zu finden ist </returns>
    Public Shared Function SearchByNameAndText(ByVal Path As String, ByVal SearchStr As String, ByVal Text As String) As String

        Dim SubString As String = String.Empty
        Dim regkey As Microsoft.Win32.RegistryKey = Nothing

        Try

            ' Same walk as SearchByName, but the data must also contain Text. String.Contains
            ' compares ordinally and case-sensitively.
            regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Path, False)

            If regkey Is Nothing Then
                Return String.Empty  ' Pfad nicht gefunden
            End If

            For Each Valuename As String In regkey.GetValueNames

                Try
                    ' Every value is read, even those with other names. A failed read skips
                    ' only that value.
                    Dim Value As Object = regkey.GetValue(Valuename)
                    If Value IsNot Nothing Then
                        Dim FoundValue As String = Value.ToString
                        If Valuename = SearchStr Then
                            If FoundValue.Contains(Text) Then
                                Return FoundValue
                            End If
                        End If
                    End If
                Catch
                End Try

            Next

            If regkey.SubKeyCount > 0 Then 'Wenn sich nichts zum Regkey_Name ergeben hat, dann in den Subkeys weitersuchen

                For Each SubKeyName As String In regkey.GetSubKeyNames()

                    SubString = SearchByNameAndText(Path + SubKeyName + "\\", SearchStr, Text)

                    If SubString <> String.Empty Then
                        Return SubString
                    End If

                Next

            End If
        Catch ex As Exception
            Return String.Empty
        Finally
            If regkey IsNot Nothing Then regkey.Close()

        End Try

        Return SubString 'Wenn nichts gefunden wurde 
    End Function

    ''' <summary>  Suche nach einem Programmpfad anhand des Values  </summary>
    ''' <returns>Wenn der Wert gefunden wurde, den Namen des Wertes </returns>
    Public Shared Function SearchByValue(ByVal Path As String, ByVal SearchStr As String) As String


        Dim SubString As String = String.Empty
        Dim Regkey As Microsoft.Win32.RegistryKey = Nothing

        Try

            ' Opened read-only, so read access to the key is enough.
            Regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Path, False)  'False = Lesemodus

            If Regkey Is Nothing Then
                Return String.Empty  ' Pfad nicht gefunden
            End If

            For Each Valuename As String In Regkey.GetValueNames
                Try
                    Dim ValueS As Object = Regkey.GetValue(Valuename)
                    If ValueS IsNot Nothing Then
                        Dim s = ValueS.ToString
                        ' The string form of the data must equal SearchStr exactly. The
                        ' value's name is returned, not its data.
                        If s = SearchStr Then
                            Return Valuename
                        End If
                    End If
                Catch
                End Try

            Next

            If Regkey.SubKeyCount > 0 Then 'Wenn sich nichts ergeben hat, dann in den Subkeys weitersuchen

                For Each SubKeyName As String In Regkey.GetSubKeyNames()

                    SubString = SearchByValue(Path + SubKeyName + "\\", SearchStr)

                    If SubString <> String.Empty Then
                        Return SubString
                    End If

                Next

            End If
        Catch ex As Exception
            Return String.Empty
        Finally
            If Regkey IsNot Nothing Then Regkey.Close()
        End Try

        Return SubString 'Wenn nichts Gefunden wurde 
    End Function

    ''' <summary>  Search for the path of the directory. </summary>
    ''' <param name="Path">  Path for the search. </param>
    ''' <param name="SearchStr">  Key to search by. </param>
    ''' <returns>Path of the regkey. String.Empty if the key was not found. </returns>
    Public Shared Function SearchDataByKeyName(ByVal Path As String, ByVal SearchStr As String) As String
        'Initialization of values.

        Dim SubString As String = String.Empty

        Dim Regkey As Microsoft.Win32.RegistryKey

        Try
            'Getting the Main Key.
            Regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(Path, False)

        Catch ex As Exception

            ' Any exception while opening, such as denied access, is reported as not found.
            Return String.Empty 'Path is not found.

        End Try


        ' Regkey.Name is the full path, so SearchStr can match any ancestor segment and every
        ' key below a matching one matches too. The data of the first listed value is
        ' returned. A matching key without values continues into its subkeys.
        Try
            If Regkey Is Nothing Then

                Return String.Empty 'Path is not found.

            Else

                'Checking if the searchString is contained in key name.
                If (Not String.IsNullOrEmpty(Regkey.Name) AndAlso Regkey.Name.Contains(SearchStr)) Then

                    'Getting the value.
                    Dim nameValues As String() = Regkey.GetValueNames()
                    If Not nameValues Is Nothing AndAlso nameValues.Length > 0 Then
                        Return Regkey.GetValue(nameValues(0)).ToString()
                    End If

                End If

                'Getting subfolders.
                If Regkey.SubKeyCount > 0 Then

                    Try

                        For Each SubKeyName As String In Regkey.GetSubKeyNames()

                            SubString = SearchDataByKeyName(Path & SubKeyName & "\\", SearchStr)

                            If SubString <> String.Empty Then

                                Return SubString

                            End If

                        Next


                    Catch ex As Exception

                        ' An exception while listing or searching subkeys ends this branch with an
                        ' empty result.
                        Return String.Empty 'Key is not found in subfolders.

                    End Try

                End If

                ' Key was not found in subfolder.
                Return SubString

            End If
        Finally
            If Regkey IsNot Nothing Then Regkey.Close()
        End Try

    End Function


    ''' <summary>Sucht ab dem Parent Key nach einem Wert und liefert die gefundenen Keys zurück.</summary>
    ''' <param name="parentKey">Startpunkt der Suche.</param>
    ''' <param name="searchStr">Gesuchter Wert.</param>
    ''' <param name="searchEqual">True = Die Suche liefert den Key, dessen Wert gleich dem gesuchten Wert ist.</param>
    ''' <param name="foundKeys">Gefundene Keys.</param>
    Public Shared Sub SearchKeysByValue(parentKey As RegistryKey, searchStr As String, searchEqual As Boolean, ByRef foundKeys As List(Of RegistryKey))
        ' Returning on Nothing lets failed opens in the loop below be passed straight in.
        If parentKey Is Nothing Then
            Return
        End If
        ' Keys whose full path contains AuxUserType or DefaultExtension are skipped together
        ' with their whole subtree.
        If parentKey.Name.Contains("AuxUserType") Then
            Return
        End If
        If parentKey.Name.Contains("DefaultExtension") Then
            Return
        End If

        ' foundKeys is ByRef, so a list created here reaches the caller.
        If foundKeys Is Nothing Then
            foundKeys = New List(Of RegistryKey)
        End If

        'Checking the current key.
        If RegistryKey_HasData(parentKey, searchStr, searchEqual) AndAlso
           Not foundKeys.Contains(parentKey) Then

            foundKeys.Add(parentKey)

        End If

        'Iterating over the subfolder.
        If parentKey.SubKeyCount > 0 Then
            For Each subKeyName In parentKey.GetSubKeyNames()
                Dim subKey As RegistryKey = Nothing

                Try
                    ' A writable handle is tried first, since values can only be set through
                    ' one. Read-only is the fallback when that throws.
                    subKey = parentKey.OpenSubKey(subKeyName, True)
                Catch
                    Try
                        subKey = parentKey.OpenSubKey(subKeyName, False)
                    Catch
                    End Try
                End Try

                ' Recursion depth follows the depth of the registry tree below the starting
                ' key.
                SearchKeysByValue(subKey, searchStr, searchEqual, foundKeys)
                If subKey IsNot Nothing AndAlso Not foundKeys.Contains(subKey) Then subKey.Close()
            Next
        End If

    End Sub

    ''' <summary>Sucht die Unterkeys des Parent Keys nach einem Wert und liefert die gefundenen Subkeys zurück. Es wird nur im Subkey gesucht und nicht bei der Teststruktur selser.</summary>
    ''' <param name="parentKey">Startpunkt der Suche.</param>
    ''' <param name="searchStr">Gesuchter Wert.</param>
    ''' <param name="searchEqual">True = Die Suche liefert den Key, dessen Wert gleich dem gesuchten Wert ist.</param>
    ''' <param name="foundKeys">Gefundene Keys.</param>
    Public Shared Sub SearchSubKeysByValue(parentKey As RegistryKey, searchStr As String, searchEqual As Boolean, ByRef foundKeys As List(Of RegistryKey))
        If parentKey Is Nothing Then
            Return
        End If
        If parentKey.Name.Contains("AuxUserType") Then
            Return
        End If
        If parentKey.Name.Contains("DefaultExtension") Then
            Return
        End If

        If foundKeys Is Nothing Then
            foundKeys = New List(Of RegistryKey)
        End If

        'Iterating over the subfolder.
        If parentKey.SubKeyCount > 0 Then
            For Each subKeyName In parentKey.GetSubKeyNames()
                Dim subKey As RegistryKey = Nothing

                Try
                    subKey = parentKey.OpenSubKey(subKeyName, True)
                Catch
                    Try
                        subKey = parentKey.OpenSubKey(subKeyName, False)
                    Catch
                    End Try
                End Try

                ' The starting key's own values are never tested. A match in a child adds the
                ' parent key, not the child.
                If subKey IsNot Nothing Then

                    'Checking the current key.
                    If RegistryKey_HasData(subKey, searchStr, searchEqual) AndAlso
           Not foundKeys.Contains(parentKey) Then
                        foundKeys.Add(parentKey)
                    End If
                    SearchSubKeysByValue(subKey, searchStr, searchEqual, foundKeys)
                    If Not foundKeys.Contains(subKey) Then subKey.Close()
                End If

            Next
        End If

    End Sub

    ''' <summary>Prüft ob in einem Registry Key ein Vergleichswert gefunden wird.</summary>
    ''' <param name="key">Key.</param>
    ''' <param name="searchStr">Vergleichswert.</param>
    ''' <param name="searchEqual">True = Der Wert ist der selbe. False = Wert beinhaltet searchedValue</param>
    ''' <returns>True = Vergleichswert wird gefunden.</returns>
    Private Shared Function RegistryKey_HasData(key As RegistryKey, searchStr As String, searchEqual As Boolean) As Boolean
        If key Is Nothing Then
            Return False
        End If

        Dim foundValue As Boolean = False
        ' Every value, including the default one, is converted with ToString. Multi-string
        ' data therefore reads as System.String[] and binary data as System.Byte[], so only
        ' scalar data can match.
        Dim nameValues As String() = key.GetValueNames()
        Dim checkValue As String

        If Not nameValues Is Nothing AndAlso nameValues.Length > 0 Then
            For Each nameValue In nameValues

                Try
                    ' GetValue gives Nothing for a value that no longer exists. The resulting
                    ' exception is caught and treated as empty.
                    checkValue = key.GetValue(nameValue).ToString()
                Catch
                    checkValue = String.Empty
                End Try

                ' Empty data never matches, even when searchStr is empty.
                If Not String.IsNullOrEmpty(checkValue) Then
                    If Not searchEqual Then
                        ' Substring match, ordinal and case-sensitive.
                        foundValue = checkValue.Contains(searchStr)
                    Else
                        foundValue = checkValue = searchStr
                    End If
                    ' Stops at the first match, so later values cannot reset the result.
                    If foundValue Then
                        Exit For
                    End If
                End If

            Next
        End If

        Return foundValue
    End Function

    ''' <summary>Setzt einen Registry-Wert bei einem Key.</summary>
    ''' <param name="key">Key, bei dem der Wert hinzugefügt werden soll.</param>
    ''' <param name="valueName">Name des Wertes.</param>
    ''' <param name="value">Neuer Wert.</param>
    Public Shared Sub RegistryKey_SetValue(ByRef key As RegistryKey, valueName As String, value As Object)
        ' A missing key, an empty name or a Nothing value leaves the registry unchanged
        ' without error.
        If key Is Nothing Then
            Return
        End If
        If String.IsNullOrEmpty(valueName) Then
            Return
        End If
        If value Is Nothing Then
            Return
        End If

        Try
            ' The access rule is applied before writing. Both steps are inside the Try, so a
            ' failed write is silent and the caller gets no signal.
            RegistryKey_AllowUserToEditValue(key)
            ' The registry type follows the .NET type of value, e.g. Integer becomes DWORD and
            ' String becomes a string value.
            key.SetValue(valueName, value)
        Catch

        End Try

    End Sub

    ''' <summary>Sorgt dafür das der angemeldete User einen Key bzw. die Values davon verändern darf.</summary>
    ''' <param name="key"></param>
    ''' <remarks>Dies ist erforderlich, wenn der User kein Administrator ist und den Key bzw. die Values ändern will.</remarks>
    Public Shared Sub RegistryKey_AllowUserToEditValue(ByRef key As RegistryKey)
        Try
            Dim userName As String = Environment.UserDomainName & "\" & Environment.UserName
            Dim regSecurity As RegistrySecurity = key.GetAccessControl()
            ' InheritanceFlags.None limits the rule to this key, not its subkeys.
            regSecurity.AddAccessRule(New RegistryAccessRule(userName, RegistryRights.ReadKey Or RegistryRights.WriteKey, InheritanceFlags.None, PropagationFlags.None, AccessControlType.Allow))
            ' Failures are swallowed, so the SetValue that follows is still attempted.
            key.SetAccessControl(regSecurity)
        Catch

        End Try

    End Sub

End Class
