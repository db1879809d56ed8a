' Stands in for Windows Installer (msiexec.exe), which Setup (021) starts and this machine lacks.
' It takes the command lines that Setup gives:
'
'   msiexec /x {ProductCode} [/q|/qb]          removes an installed product
'   msiexec [/i] <package> [PROP=value ...] [/qb] installs a package into its TARGETDIR
'
' A package (made by package.sh) starts msiexec with its own path first, as Windows' file type
' for .msi does. It holds the product's properties and a zip of its files. An installed product is
' recorded where Windows keeps it, under HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall
' (Mono's registry, MONO_REGISTRY_PATH), with the files it put there; /x removes those files and
' the record. Exit codes are Windows Installer's: 0, 1605 (not installed), 1619 (package cannot be
' opened), 1639 (invalid command line).
Module Program

    Private Const UninstallKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"

    Function Main(ByVal args As String()) As Integer
        Dim properties As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim package As String = Nothing, productCode As String = Nothing
        Dim i = 0
        While i < args.Length
            Dim arg = args(i)
            If package Is Nothing AndAlso File.Exists(arg) Then
                package = arg
            ElseIf arg.StartsWith("/") OrElse arg.StartsWith("-") Then
                Select Case arg.Substring(1).ToLowerInvariant()
                    Case "i", "package"
                        i += 1 : If i < args.Length Then package = args(i)
                    Case "x", "uninstall"
                        i += 1 : If i < args.Length Then productCode = args(i)
                    Case Else
                        ' UI levels (/q, /qb, /qn) and /c: this stand-in has no windows to show.
                End Select
            ElseIf arg.Contains("=") Then
                properties(arg.Substring(0, arg.IndexOf("="c))) = arg.Substring(arg.IndexOf("="c) + 1)
            End If
            i += 1
        End While
        If productCode IsNot Nothing Then Return Remove(productCode)
        If package IsNot Nothing Then Return Install(package, properties)
        Console.Error.WriteLine("msiexec: invalid command line (/i <package> or /x <product code>)")
        Return 1639
    End Function

    Private Function Install(package As String, properties As Dictionary(Of String, String)) As Integer
        Dim bytes As Byte()
        Dim start = 0
        Try
            bytes = File.ReadAllBytes(package)
            ' The start line, then Name=Value lines up to a blank line, then the zip.
            Dim line = ReadLine(bytes, start)
            If Not line.StartsWith("#!") Then Throw New InvalidDataException("no package start line")
            line = ReadLine(bytes, start)
            While line <> ""
                Dim name = line.Substring(0, line.IndexOf("="c))
                If Not properties.ContainsKey(name) Then properties(name) = line.Substring(name.Length + 1)
                line = ReadLine(bytes, start)
            End While
        Catch ex As Exception
            Console.Error.WriteLine($"msiexec: This installation package could not be opened ({package}): {ex.Message}")
            Return 1619
        End Try
        If Not properties.ContainsKey("TARGETDIR") OrElse Not properties.ContainsKey("ProductCode") Then
            Console.Error.WriteLine("msiexec: the package names no ProductCode or no TARGETDIR was given")
            Return 1639
        End If
        Dim target = Path.GetFullPath(properties("TARGETDIR"))
        Dim installed As New List(Of String)
        Using zip As New ZipArchive(New MemoryStream(bytes, start, bytes.Length - start), ZipArchiveMode.Read)
            For Each entry In zip.Entries.Where(Function(e) e.Name <> "")
                Dim file = Path.Combine(target, entry.FullName)
                Directory.CreateDirectory(Path.GetDirectoryName(file))
                entry.ExtractToFile(file, True)
                installed.Add(entry.FullName)
            Next
        End Using
        Using key = Registry.LocalMachine.CreateSubKey(UninstallKey & "\" & properties("ProductCode"))
            key.SetValue("DisplayName", properties("ProductName"))
            key.SetValue("DisplayVersion", If(properties.ContainsKey("ProductVersion"), properties("ProductVersion"), ""))
            key.SetValue("InstallLocation", target)
            key.SetValue("UninstallString", "MsiExec.exe /X" & properties("ProductCode"))
            key.SetValue("Files", installed.ToArray(), RegistryValueKind.MultiString)
        End Using
        Console.WriteLine($"msiexec: {properties("ProductName")} installed into {target} ({installed.Count} files)")
        Return 0
    End Function

    Private Function Remove(productCode As String) As Integer
        Dim name = UninstallKey & "\" & productCode
        Dim target As String, files As String()
        Using key = Registry.LocalMachine.OpenSubKey(name)
            If key Is Nothing Then
                Console.Error.WriteLine($"msiexec: {productCode}: This action is only valid for products that are currently installed.")
                Return 1605
            End If
            target = CStr(key.GetValue("InstallLocation"))
            files = CType(key.GetValue("Files", New String() {}), String())
        End Using
        For Each file In files
            IO.File.Delete(Path.Combine(target, file))
        Next
        ' Folders the package made and that are empty now go too, deepest first.
        For Each folder In files.Select(Function(f) Path.GetDirectoryName(Path.Combine(target, f))).Distinct().OrderByDescending(Function(f) f.Length)
            If Directory.Exists(folder) AndAlso Not Directory.EnumerateFileSystemEntries(folder).Any() Then Directory.Delete(folder)
        Next
        Registry.LocalMachine.DeleteSubKeyTree(name)
        Console.WriteLine($"msiexec: {productCode} removed from {target}")
        Return 0
    End Function

    ''' <summary>The text line at start (without its line break); start moves past it.</summary>
    Private Function ReadLine(bytes As Byte(), ByRef start As Integer) As String
        Dim [end] = Array.IndexOf(bytes, CByte(10), start)
        If [end] < 0 Then Throw New InvalidDataException("no package header")
        Dim line = Text.Encoding.UTF8.GetString(bytes, start, [end] - start)
        start = [end] + 1
        Return line
    End Function

End Module
