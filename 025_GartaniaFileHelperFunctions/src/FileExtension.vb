' Looks up a file's descriptive type name in one of two independent ways: through the shell's
' SHGetFileInfo call declared in the nested NativeMethods class, or by reading HKEY_CLASSES_ROOT
' keys. Both methods return an empty string instead of throwing, so a caller can try one and fall
' back to the other.
Imports System.IO
Imports System.Runtime.InteropServices

Public Class FileExtension


    Public Shared Function GetFileTypeViaNativeMethods(ByVal fileName As String) As String
        Dim fileType As String = ""
        Try
            Dim shinfo As New NativeMethods.SHFILEINFO()
            ' SHGFI_USEFILEATTRIBUTES makes the shell answer from the name and the given attribute
            ' alone, so fileName need not exist on disk, while SHGFI_TYPENAME asks for szTypeName
            ' to be filled.
            Dim flags As UInt32 = NativeMethods.SHGFI.SHGFI_TYPENAME Or NativeMethods.SHGFI.SHGFI_USEFILEATTRIBUTES
            Dim attr As UInt32 = NativeMethods.FILE_ATTRIBUTE.FILE_ATTRIBUTE_NORMAL


            ' The return value is not checked, so the result is judged only by what szTypeName
            ' holds afterwards.
            NativeMethods.SHGetFileInfo(fileName, attr, shinfo, CUInt(System.Runtime.InteropServices.Marshal.SizeOf(shinfo)), flags)

            fileType = shinfo.szTypeName
        Catch
            ' Shell32 is not available in server environments, 
            ' Use interrogation of registry to determine file type.

        End Try


        Return fileType
    End Function
    Public Shared Function GetFileTypeViaRegistry(ByVal fileExtension As String) As String
        Dim fileType As String = ""
        Try
            ' The lookup has two steps: the extension key's default value names a class key, and
            ' that key's default value is the readable description. For example, if the extension
            ' key's default is "abcfile" and HKCR\abcfile has no default, the result is "abcfile".
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(fileExtension)
                If key Is Nothing Then
                    Return fileType
                End If

                Dim filetypeKey As Object = key.GetValue("")
                ' A missing or empty default value means no class is registered, so the result
                ' stays empty.
                If filetypeKey Is Nothing OrElse String.IsNullOrEmpty(filetypeKey.ToString) Then
                    Return fileType
                End If

                Dim fileTypeDescription As String = filetypeKey.ToString

                Using descriptionKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(fileTypeDescription)
                    If descriptionKey IsNot Nothing Then
                        Dim nameKey As Object = descriptionKey.GetValue("")
                        If nameKey IsNot Nothing AndAlso
                                Not String.IsNullOrEmpty(nameKey.ToString) Then
                            fileType = nameKey.ToString
                        Else
                            fileType = fileTypeDescription
                        End If
                    Else
                        fileType = fileTypeDescription
                    End If
                End Using
            End Using
        Catch : End Try
        ' Any registry exception is swallowed, so the caller then gets an empty string.
        Return fileType
    End Function

    ''' <summary>
    ''' The private constructors here and in the nested classes prevent instantiation.
    ''' </summary>
    Public NotInheritable Class NativeMethods

        <DllImport("shell32.dll", EntryPoint:="SHGetFileInfo")>
        Public Shared Function SHGetFileInfo(ByVal pszPath As String,
           ByVal dwFileAttributes As UInt32,
           ByRef psfi As SHFILEINFO,
           ByVal cbSizeFileInfo As UInt32,
           ByVal uFlags As UInt32) As IntPtr
        End Function

        ''' <summary>
        ''' Field order and the fixed 260- and 80-character buffers set the size that Marshal.SizeOf
        ''' reports to the native call.
        ''' </summary>
        Public Structure SHFILEINFO
            Public hIcon As IntPtr ' : icon
            Public iIcon As Int32   ' : icoIndex
            Public dwAttributes As UInt32 ' : SFGAO_ flags
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
        End Structure

        Public NotInheritable Class SHGFI
            Public Const SHGFI_TYPENAME As UInt32 = &H400
            Public Const SHGFI_USEFILEATTRIBUTES As UInt32 = &H10

            Private Sub New()
            End Sub

        End Class

        Public NotInheritable Class FILE_ATTRIBUTE
            Public Const FILE_ATTRIBUTE_NORMAL As UInt32 = &H80

            Private Sub New()
            End Sub

        End Class

        Private Sub New()
        End Sub

    End Class
End Class
