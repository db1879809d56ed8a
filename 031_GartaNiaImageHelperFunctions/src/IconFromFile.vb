Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Wraps a file name and returns the icon Windows shows for that file's extension, as a Bitmap.
''' </summary>
Public Class IconFromFile

    ' https://www.pinvoke.net/default.aspx/shell32/SHGFI.html

    <StructLayout(LayoutKind.Sequential)>
    Public Structure SHFILEINFO

        ''' <summary>
        ''' Field order and the fixed 260 and 80 character lengths set the structure size passed
        ''' as cbFileInfo, so they must match the native layout.
        ''' </summary>
        Public hIcon As IntPtr

        ' : icon

        Public iIcon As Integer

        ' : icoIndex

        Public dwAttributes As Integer

        ' : SFGAO_ flags

        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
        Public szDisplayName As String

        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)>
        Public szTypeName As String

    End Structure

    ''' <summary>
    ''' Members are combined with Or. SHGFI_LARGEICON is zero, so the large icon is what you get
    ''' whenever SHGFI_SMALLICON is not set.
    ''' </summary>
    <Flags>
    Public Enum FileInformationFlags As UInteger

        ''' <summary>
        ''' Gives the flag set a named value for no flags at all.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Advanced)>
        zeor = 0

        ''' <summary>Apply the appropriate overlays to the hIcon icon. See the iIcon member for more information</summary>
        SHGFI_ADDOVERLAYS = &H20

        ''' <summary>Modify SHGFI_ATTRIBUTES to indicate that the dwAttributes member contains the specific attributes that are wanted</summary>
        SHGFI_ATTR_SPECIFIED = &H20000

        ''' <summary>SFGAO_SHARE, SFGAO_LINK, SFGAO_COMPRESSED, SFGAO_ISSLOW, SFGAO_GHOSTED and/or SFGAO_HIDDEN. The fileAttributes parameter is assumed to be 0; set this flag to indicate that the function should return the specified file attributes. To get just some attributes, include the attributes you want in the fileAttributes parameter and combine them with the flag SHGFI_ATTR_SPECIFIED; search for all attributes that start with SFGAO_ in the WinNT.h and Shlwapi.h header files</summary>
        SHGFI_ATTRIBUTES = &H800

        ''' <summary>Retrieve the display name for the file, which is the name as it appears in Windows Explorer. The name is copied to the szDisplayName member of the SHFILEINFO structure specified by psfi.The returned display name uses the long file name, if there is one, rather than the 8.3 form of the file name. Note that the display name can be affected by settings such as "Hide extensions for known file types". Calls made from a 32-bit application on a 64-bit system will not return 64-bit path names on file system redirected paths. For example, a 32-bit application making a call on a 64-bit system to retrieve the display name of a file in the %windows%\system32 folder will retrieve the path as %windows%\SysWOW64, where the 32-bit binaries are stored. All calls from a 64-bit application will return the path name as %windows%\system32.</summary>
        SHGFI_DISPLAYNAME = &H200

        ''' <summary>Retrieve the type of the executable</summary>
        SHGFI_EXETYPE = &H2000

        ''' <summary>Retrieve the handle to the icon that represents the file and the index of the icon within the system image list. The handle is copied to the hIcon member of the structure specified by psfi, and the index is copied to the iIcon member. If this flag is specified without SHGFI_SMALLICON or SHGFI_LARGEICON, the function returns the handle to the large icon by default. If both SHGFI_SMALLICON and SHGFI_LARGEICON are combined with this flag, the function returns two handles: the small icon is returned in hIcon, and the large icon is returned in hIcon2 of the SHFILEINFO structure. If SHGFI_OPENICON is also included, the function returns the handle of the open icon in hIconOpen of the SHFILEINFO structure. Do not keep the icon handle; instead,  call DestroyIcon when you are finished with it. This value cannot be combined with SHGFI_ATTRIBUTES, SHGFI_EXETYPE, SHGFI_PIDL, SHGFI_DISPLAYNAME, SHGFI_SYSICONINDEX, SHGFI_TYPENAME, or SHGFI_ICONLOCATION.</summary>
        SHGFI_ICON = &H100

        ''' <summary>Retrieve the name of the file that contains the icon representing the file specified by pszPath, as returned by the IExtractIcon::GetIconLocation method of the file's icon handler. Also retrieve the icon index within that file. The name of the file containing the icon is copied to the szDisplayName member of the SHFILEINFO structure specified by psfi. The icon's index is copied to that structure's iIcon member.</summary>
        SHGFI_ICONLOCATION = &H1000

        ''' <summary>Modify SHGFI_ICON, causing the function to retrieve the file's large icon. The SHGFI_ICON flag must also be set. This number is 32x32 by default. However, the system metrics values can be modified by the user and are not guaranteed to be any specific size.</summary>
        SHGFI_LARGEICON = &H0

        ''' <summary>Version 5.0 (not supported with Windows 95/98/Me or Windows NT4.0/2000). Apply the appropriate overlays to the file's icon. The SHGFI_ICON flag must also be set</summary>
        SHGFI_LINKOVERLAY = &H8000

        ''' <summary>Modify SHGFI_ICON, causing the function to retrieve the file's open icon. Also used to modify SHGFI_SYSICONINDEX, causing the function to return the handle to the system image list that contains the file's small open icon. A container object displays an open icon to indicate that the container is open</summary>
        SHGFI_OPENICON = &H2

        ''' <summary>Return the index of the overlay icon. The value of the overlay index is returned in the upper eight bits of the iIcon member of the structure specified by psfi. This flag requires that the SHGFI_ICON be set</summary>
        SHGFI_OVERLAYINDEX = &H40

        ''' <summary>The pszPath parameter is a pointer to an ITEMIDLIST structure rather than a path name</summary>
        SHGFI_PIDL = &H8

        ''' <summary>Blend the file's icon with the system highlight color</summary>
        SHGFI_SELECTED = &H10000

        ''' <summary>Modify SHGFI_SYSICONINDEX, causing the function to return a handle to the system image list that contains small icon images. The SHGFI_SYSICONINDEX must also be set. Small icons are typically 16x16, both by default and when this flag is set.</summary>
        SHGFI_SHELLICONSIZE = &H4

        ''' <summary>Modify SHGFI_ICON, causing the function to retrieve the file's small icon. The SHGFI_ICON flag must also be set</summary>
        SHGFI_SMALLICON = &H1

        ''' <summary>Retrieve the index of a system image list icon. If successful, the index is copied to the iIcon member of psfi. The return value is a handle to the system image list. Only those images whose indices are successfully copied to iIcon are valid. Attempting to access other images in the system image list will result in undefined behavior</summary>
        SHGFI_SYSICONINDEX = &H4000

        ''' <summary>Retrieve the string that describes the file's type. The string is copied to the szTypeName member of the structure specified by psfi</summary>
        SHGFI_TYPENAME = &H400

        ''' <summary>Indicates that the function should not attempt to access the file specified by pszPath. Rather, it should act as if the file specified by pszPath exists with the file attributes passed in dwFileAttributes. This flag cannot be combined with the SHGFI_ATTRIBUTES, SHGFI_EXETYPE, or SHGFI_PIDL flags</summary>
        SHGFI_USEFILEATTRIBUTES = &H10
    End Enum

    ''' <summary>
    ''' Passed as dwFileAttributes. With SHGFI_USEFILEATTRIBUTES the shell acts as if the path
    ''' exists with these attributes and does not read it.
    ''' </summary>
    <Flags>
    Public Enum FileAttributes As UInteger

        FILE_ATTRIBUTE_ARCHIVE = &H20
        FILE_ATTRIBUTE_COMPRESSED = &H800
        <EditorBrowsable(EditorBrowsableState.Never)>
        FILE_ATTRIBUTE_DEVICE = &H40
        FILE_ATTRIBUTE_DIRECTORY = &H10
        FILE_ATTRIBUTE_ENCRYPTED = &H4000
        FILE_ATTRIBUTE_HIDDEN = &H2
        FILE_ATTRIBUTE_NORMAL = &H80
        FILE_ATTRIBUTE_NOT_CONTENT_INDEXED = &H2000
        FILE_ATTRIBUTE_OFFLINE = &H1000
        FILE_ATTRIBUTE_READONLY = &H1
        FILE_ATTRIBUTE_REPARSE_POINT = &H400
        FILE_ATTRIBUTE_SPARSE_FILE = &H200
        FILE_ATTRIBUTE_SYSTEM = &H4
        FILE_ATTRIBUTE_TEMPORARY = &H100
        FILE_ATTRIBUTE_VIRTUAL = &H10000

    End Enum

    ''' <summary>
    ''' VBByRefStr passes the VB string by reference to the native path parameter.
    ''' </summary>
    <DllImport("shell32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function SHGetFileInfo(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszPath As String, dwFileAttributes As FileAttributes, ByRef psfi As SHFILEINFO, cbFileInfo As UInteger, uFlags As FileInformationFlags) As IntPtr
    End Function

    Private Const SHGFI_ICON As Integer = &H100

    Private Const SHGFI_LARGEICON As Integer = &H0

    Private Const SHGFI_SMALLICON As Integer = &H1

    Private Const SHGFI_TYPENAME As Integer = &H400

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Friend Shared Function DestroyIcon(handle As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Only stores the name. The file does not have to exist, because only its extension is
    ''' used.
    ''' </summary>
    Public Sub New(fileName As String)
        _FileName = fileName
    End Sub

    Dim _FileName As String

    Private _icon As Drawing.Icon

    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set
            _FileName = Value
        End Set
    End Property

    ''' <summary>
    ''' extracts a icon from the extension of a file
    ''' </summary>
    ''' <param name="szFilename">A file with an extension like .xyz</param>
    ''' <param name="is16x16">true, then 16x16 icon wanted, else 32x32</param>
    ''' <returns>Icon as Bitmap or nothing</returns>
    <Security.SecurityCritical()>
    Public Shared Function GetIcon(szFilename As String, is16x16 As Boolean) As Bitmap
        'https://www.pinvoke.net/default.aspx/shell32/SHGetFileInfo.html
        Try
            ' A new structure starts zeroed, so hIcon stays IntPtr.Zero if the shell call
            ' fills nothing in.
            Dim shfi As New SHFILEINFO

            ' The shell writes no more than this many bytes into shfi, so the value must come
            ' from the same structure that is passed.
            Dim cbFileInfo As Integer = Marshal.SizeOf(shfi)

            ' The FileInfo constructor throws on a malformed path. The Catch below turns that
            ' into Nothing.
            Dim fi = New IO.FileInfo(szFilename)

            If fi Is Nothing Then
                Return Nothing
            End If
            ' Only the extension is sent, together with SHGFI_USEFILEATTRIBUTES, so for
            ' example "C:\x\report.pdf" asks for the icon of ".pdf" and never touches the
            ' disk.
            If is16x16 Then
                SHGetFileInfo(fi.Extension, FileAttributes.FILE_ATTRIBUTE_NORMAL, shfi, CUInt(cbFileInfo), FileInformationFlags.SHGFI_ICON Or FileInformationFlags.SHGFI_SMALLICON Or FileInformationFlags.SHGFI_USEFILEATTRIBUTES)
            Else
                ' Without SHGFI_SMALLICON the shell returns the large icon. Its size follows
                ' the system metrics, 32x32 by default.
                SHGetFileInfo(fi.Extension, FileAttributes.FILE_ATTRIBUTE_NORMAL, shfi, CUInt(cbFileInfo), FileInformationFlags.SHGFI_ICON Or FileInformationFlags.SHGFI_USEFILEATTRIBUTES)
            End If

            ' Icon.FromHandle rejects a zero handle, so a failed lookup ends in the Catch and
            ' returns Nothing.
            Try
                Using i = Drawing.Icon.FromHandle(shfi.hIcon)
                    ' The bitmap takes the size of the icon the shell returned, not a size fixed
                    ' by is16x16.
                    Dim bmp = New Bitmap(i.Size.Width, i.Size.Height)
                    ' Drawing copies the pixels, so the bitmap stays valid after the Using block
                    ' disposes the Icon.
                    Using g = Graphics.FromImage(bmp)
                        g.DrawIcon(i, 0, 0)
                    End Using
                    Return bmp
                End Using
            Finally
                If shfi.hIcon <> IntPtr.Zero Then DestroyIcon(shfi.hIcon)
            End Try
        Catch ex As Exception
            ' Every failure gives Nothing, so callers must check the result before drawing it.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Default property, so instance(True) gives the small icon for FileName. Each read calls
    ''' the shell again and builds a new Bitmap.
    ''' </summary>
    Default Public ReadOnly Property Icon(is16x16 As Boolean) As Bitmap
        Get
            Return GetIcon(FileName, is16x16)
        End Get
    End Property

End Class
